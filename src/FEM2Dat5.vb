' Converts a total load spread over a parallelogram into equal point loads at mesh cell centers
' and can append them to the shared coordinate-load arrays. The parallelogram is given by three
' vertices, and the fourth is derived. Button1 runs the steps in order: SpecSet reads and checks
' the form, the inputs are saved for next time, and MeshGene builds the nodes. PlaneCheck then
' tests every node, and FADatSet2 appends the loads only if the user agrees. The module-level
' arrays are one-based and are shared by these steps.
Option Explicit On 

Public Class FEM2Dat5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Temp file holding the last inputs, one value per line. The Load handler reads the values in
    ''' the same order that Button1 writes them.
    ''' </summary>
    Dim Fx As String          '仮入力データファイル名

    ''' <summary>
    ''' One node per mesh cell, so Nfp = Mesh(1) * Mesh(2).
    ''' </summary>
    Dim Nfp As Integer        '節点数
    ''' <summary>
    ''' Each node carries an equal share: Fsum / Nfp. For example, 100 over a 10 x 10 mesh gives 1
    ''' per node.
    ''' </summary>
    Dim Fpoint As Single      '１点集中荷重
    Dim Fsum As Single        '合計等分布荷重
    Dim XL As Single          'X方向長さ
    Dim YL As Single          'Y方向長さ

    Dim Mesh(2) As Integer    '分割数
    Dim Cx(2) As Single       'X軸方向単位ベクトル
    Dim Cy(2) As Single       'Y軸方向単位ベクトル
    Dim XPL() As Single       '面内局所座標（X）
    Dim YPL() As Single       '面内局所座標（Y）
    Dim Xfp() As Single       '全体座標系（X）
    Dim Yfp() As Single       '全体座標系（Y）
    ''' <summary>
    ''' Vertices 1 to 3 come from the form. Vertex 4 is computed in MeshGene.
    ''' </summary>
    Dim Xvert(4) As Single    '頂点座標（X）
    Dim YVert(4) As Single    '頂点座標（Y）
    '==================================================================
    Private Sub DataSize()
        '-------------------------------------------------------------------
        '機能：内部変数の領域を節点数により求める
        '入力：Nfp
        '処理：Nfp by XPL、YPL、Xfp、Yfp
        '出力：XPL、YPL、Xfp、Yfp
        '-------------------------------------------------------------------
        Nfp = Mesh(1) * Mesh(2)                 '節点数
        ' Index 0 is left unused, because every loop runs from 1 to Nfp.
        ReDim XPL(Nfp)                          'XL座標値
        ReDim YPL(Nfp)                          'YL座標値
        ReDim Xfp(Nfp)                          'X座標値
        ReDim Yfp(Nfp)                          'Y座標値
    End Sub
    '==================================================================
    Private Sub Debug1()
        'デバッグルーチン１
        '==================
        Dim Str1 As String
        Dim I As Integer

        Dim Fdebug1 As String = DirOpen & "\FEM2Dat5debug1.dat"
        ' Writes the in-plane local coordinates, then Stop pauses execution when a debugger is
        ' attached.
        Dim SW1 As StreamWriter = New StreamWriter(Fdebug1)   'デバッグルーチン１
        Str1 = "XY座標値（No.、X、Y）"
        SW1.WriteLine(Str1)
        For I = 1 To Nfp
            Str1 = Str(I)
            Str1 = Str1 & ",  " & Str(XPL(I))
            Str1 = Str1 & ",  " & Str(YPL(I))
            SW1.WriteLine(Str1)
        Next I
        SW1.Close()
        Stop
    End Sub
    '==================================================================
    Private Sub Debug2()
        'デバッグルーチン２
        '==================
        Dim Str1 As String
        Dim I As Integer

        Dim Fdebug2 As String = DirOpen & "\FEM2Dat5debug2.dat"
        ' Writes the global coordinates of each node, then pauses the same way as Debug1.
        Dim SW1 As StreamWriter = New StreamWriter(Fdebug2)   'デバッグルーチン２
        Str1 = "全体座標値（No.、X、Y、Z）"
        SW1.WriteLine(Str1)
        For I = 1 To Nfp
            Str1 = Str(I)
            Str1 = Str1 & ",  " & Str(Xfp(I))
            Str1 = Str1 & ",  " & Str(Yfp(I))
            SW1.WriteLine(Str1)
        Next I
        SW1.Close()
        Stop
    End Sub
    '==================================================================
    Private Sub FADatSet2()
        Dim I, K As Integer

        '仮の配列を作成して既設定の座標値荷重を移す
        Dim In1 As Integer = NforceA
        ' Temporary copies are needed because the ReDim below runs without Preserve, which clears
        ' the existing loads.
        Dim XFA1(In1) As Single
        Dim YFA1(In1) As Single
        Dim ForceA1(In1, Ndim) As Single
        For I = 1 To NforceA
            XFA1(I) = XFA(I)
            YFA1(I) = YFA(I)
            For K = 1 To Ndim
                ForceA1(I, K) = ForceA(I, K)
            Next
        Next I

        '配列の大きさを節点数分大きく設定する
        NforceA = In1 + Nfp
        ReDim XFA(NforceA)
        ReDim YFA(NforceA)
        ' After these ReDims, every slot is zero until the old values are copied back.
        ReDim ForceA(NforceA, Ndim)

        '仮の配列から持ってきた値を設定する
        For I = 1 To In1
            XFA(I) = XFA1(I)
            YFA(I) = YFA1(I)
            For K = 1 To Ndim
                ForceA(I, K) = ForceA1(I, K)
            Next
        Next I

        '新しい節点荷重を追加設定する
        For I = 1 To Nfp
            ' New loads go after the existing ones. In1 starts at the old count, so no existing
            ' entry is overwritten.
            In1 = In1 + 1
            XFA(In1) = Xfp(I)
            YFA(In1) = Yfp(I)
            ' Only the first load component is set. The other components keep the zero left by
            ' ReDim.
            ForceA(In1, 1) = Fpoint
        Next I

    End Sub

    '==================================================================
    Private Sub MeshGene()
        'メッシュの分割を座標データ計算する
        Xvert(4) = Xvert(1) + (Xvert(3) - Xvert(2))
        YVert(4) = YVert(1) + (YVert(3) - YVert(2))
        'XY平面の把握
        XYPlane()
        'データサイズの設定
        DataSize()
        'XY座標位置計算
        XYPosCalc()
        '座標変換する
        PosTrans()
        '節点荷重値
        Fpoint = Fsum / Nfp
    End Sub
    '==================================================================
    Private Sub PlaneCheck(ByRef kh As Integer)
        '面を含んでいるかをチェックする
        Dim I As Integer
        Dim ki As Integer
        Dim Xtemp As Single
        Dim Ytemp As Single

        ' kh stays 0 only if every node passes. The first failure shows a message and stops the
        ' check.
        kh = 0
        For I = 1 To Nfp
            Xtemp = Xfp(I)
            Ytemp = Yfp(I)
            ' ElemFA reports through ki, and a zero is treated as the point lying outside the
            ' structure.
            Call ElemFA(ki, Xtemp, Ytemp)  '特異面内にあるか
            If ki = 0 Then
                MsgBox("座標位置荷重の座標が構造外にあります！", MsgBoxStyle.OkOnly, "データエラー")
                kh = -1
                Exit Sub
            End If
        Next I
    End Sub
    '==================================================================
    Private Sub PosTrans()
        Dim I As Integer
        Dim X1 As Single
        Dim Y1 As Single

        For I = 1 To Nfp
            ' Maps local coordinates onto the global plane along the two edge directions, measured
            ' from V1. In the example above, local (1, 1.5) maps to global (1, 1.5).
            X1 = XPL(I) * Cx(1) + YPL(I) * Cy(1)
            Y1 = XPL(I) * Cx(2) + YPL(I) * Cy(2)
            Xfp(I) = X1 + Xvert(1)
            Yfp(I) = Y1 + YVert(1)
        Next I
    End Sub
    '==================================================================
    Private Sub SpecSet(ByRef kh As Integer)
        Dim I As Integer

        '画面座標のデータをコモンに設定する
        Xvert(1) = CSng(Val(TextBox1.Text))
        YVert(1) = CSng(Val(TextBox2.Text))
        Xvert(2) = CSng(Val(TextBox4.Text))
        YVert(2) = CSng(Val(TextBox5.Text))
        Xvert(3) = CSng(Val(TextBox7.Text))
        YVert(3) = CSng(Val(TextBox8.Text))

        ' CInt rounds the parsed value. A non-numeric or zero entry becomes 0 and is rejected by
        ' the check below.
        Mesh(1) = CInt(Val(TextBox15.Text))
        Mesh(2) = CInt(Val(TextBox16.Text))
        Fsum = CSng(Val(TextBox12.Text))

        'データのチェック
        kh = 0
        ' Only the mesh counts are validated. Vertices and the load are accepted as typed.
        For I = 1 To 2
            If Mesh(I) <= 0 Then
                MsgBox("分割数が間違っています！", MsgBoxStyle.OkOnly, "データエラー")
                kh = -1
                Exit Sub
            End If
        Next I

    End Sub

    '==================================================================
    Private Sub XYPlane()
        Dim X, Y As Single

        'X軸方向単位ベクトルを求める
        X = Xvert(2) - Xvert(1)
        Y = YVert(2) - YVert(1)
        ' XL is the length of edge V1 to V2, and Cx is its unit direction.
        XL = Math.Sqrt(X * X + Y * Y)
        Cx(1) = X / XL  'X軸方向単位ベクトル（X）
        Cx(2) = Y / XL  'X軸方向単位ベクトル（Y）

        'Y軸方向単位ベクトル
        X = Xvert(4) - Xvert(1)
        Y = YVert(4) - YVert(1)
        YL = Math.Sqrt(X * X + Y * Y)
        Cy(1) = X / YL 'Y軸方向単位ベクトル（X）
        Cy(2) = Y / YL 'Y軸方向単位ベクトル（Y）
    End Sub
    '==================================================================
    Private Sub XYPosCalc()
        'XY面内局所座標値を求める
        '=======================
        Dim I, J, K1 As Integer
        Dim X, Y As Single
        Dim X1, Y1 As Single

        'メッシュ幅
        X1 = XL / Mesh(1)
        Y1 = YL / Mesh(2)
        K1 = 0
        ' Starting half a cell back puts each node at a cell center. With XL=10 and Mesh(1)=5, the
        ' local x values are 1, 3, 5, 7, 9.
        Y = -0.5 * X1
        For I = 1 To Mesh(1)
            Y = Y + X1
            X = -0.5 * Y1
            For J = 1 To Mesh(2)
                X = X + Y1
                ' Node numbers run fastest along the local y axis: node = (I-1)*Mesh(2) + J.
                K1 = K1 + 1
                XPL(K1) = Y
                YPL(K1) = X
            Next J
        Next I
    End Sub

    Private Sub FEM2Dat5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Integer

        Fx = DirOpen & "\FEM2Dat5.tmp"

        '前回データの読み込み
        Try
            ' Any missing file or bad line is silently ignored, leaving whatever values were read
            ' up to that point.
            Using StR As StreamReader = New StreamReader(Fx)
                For I = 1 To 3
                    Xvert(I) = CSng(StR.ReadLine)
                    YVert(I) = CSng(StR.ReadLine)
                Next I
                Mesh(1) = CInt(StR.ReadLine)
                Mesh(2) = CInt(StR.ReadLine)
                Fsum = CSng(StR.ReadLine)
            End Using
        Catch
        End Try

        '前回データの確認
        If Mesh(1) = 0 Then
            ' A zero count means no previous data was loaded, so a 10 x 10 mesh is offered.
            Mesh(1) = 10
            Mesh(2) = 10
        End If

        '初期値の表示
        TextBox1.Text = Str(Xvert(1))               '座標位置１
        TextBox2.Text = Str(YVert(1))
        TextBox4.Text = Str(Xvert(2))               ' 〃 ２
        TextBox5.Text = Str(YVert(2))
        TextBox7.Text = Str(Xvert(3))               ' 〃 ３
        TextBox8.Text = Str(YVert(3))
        TextBox15.Text = Str(Mesh(1))               '分割数１
        TextBox16.Text = Str(Mesh(2))               '分割数２
        TextBox12.Text = Str(Fsum)                  '全体荷重（W方向）
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '設定ボタン
        Dim I As Integer
        Dim kh As Integer

        '画面座標のデータをコモンに設定する
        SpecSet(kh)
        ' On a failed check, nothing is saved and no mesh is built.
        If kh < 0 Then Exit Sub

        '次回データの準備
        Dim SW As StreamWriter = New StreamWriter(Fx)
        For I = 1 To 3
            SW.WriteLine(Xvert(I))
            SW.WriteLine(YVert(I))
        Next I

        SW.WriteLine(Mesh(1))
        SW.WriteLine(Mesh(2))
        SW.WriteLine(Fsum)
        SW.Close()

        'メッシュの分割を座標データ計算する
        MeshGene()

        '面を含んでいるかをチェックする
        PlaneCheck(kh)
        If kh < 0 Then
            ' PlaneCheck has already shown its own message, so the user sees two messages in a
            ' row.
            MsgBox("面内にない座標値点が設定されました！", MsgBoxStyle.OkOnly, "座標エラー")
            Exit Sub
        End If

        '新しい節点データをコモンに設定する
        Dim myAnswer As Integer
        myAnswer = MsgBox("新しい座標値荷重を入力データに追加しますか？", MsgBoxStyle.YesNo, "計算終了確認")
        ' Loads are appended only on Yes. KdataChange is set so other code can tell the input data
        ' has changed.
        If myAnswer = MsgBoxResult.Yes Then
            '座標位置荷重をコモンに追加する
            FADatSet2()
            KdataChange = 1
            MsgBox("新しい座標値荷重を入力データに追加しました。" & Cr & "入力データファイルへの保存が必要です!", MsgBoxStyle.OkOnly, _
                "矩形分布荷重の換算処理終了")
        End If

        ' The form closes whether or not the loads were added.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the form without saving inputs or changing any load data.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '中止ボタン
        Me.Close()
    End Sub
End Class
