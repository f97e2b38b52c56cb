Public Class FEM2Post
    ''' <summary>
    ''' Reads the result file Fy and builds CalcRes from its second line plus the block that starts
    ''' at the maximum-value marker line. It shows that text in a Yes/No box and copies it to the
    ''' clipboard on Yes. Nrow is how many lines after the marker belong to the block for each
    ''' element type. An Ntype outside 1 to 4 leaves Nrow at 0, so only the marker line is shown.
    ''' </summary>
    Private Sub ResDataKeyDisp()
        Dim s As String = ""
        Dim Nrow, ib As Integer
        Dim sr As System.IO.StreamReader

        Select Case Ntype
            Case 1  '８節点アイソパラメトリック要素（平面応力）
                Nrow = 11
            Case 2  '８節点アイソパラメトリック要素（平面歪み）
                Nrow = 12
            Case 3  '８節点アイソパラメトリック要素（板の曲げ）
                Nrow = 14
            Case 4  '８節点アイソパラメトリック要素（軸対称体）
                Nrow = 12
        End Select
        sr = New System.IO.StreamReader(Fy)
        s = sr.ReadLine
        Title = sr.ReadLine
        CalcRes = Title
        ' The first line is skipped, and the second line is the title that starts the displayed
        ' text. Without the marker the loop stops at end of file, and the reads after it join as
        ' empty text.
        Do
            s = sr.ReadLine
        Loop Until s Is Nothing OrElse s = "＜最大値データ＞"
        ' The marker line is the first line of the block, so Ntype 1 shows 1 + 11 = 12 lines after
        ' the title.
        CalcRes = CalcRes & Cr & s
        For ib = 1 To Nrow
            s = sr.ReadLine
            CalcRes = CalcRes & Cr & s
        Next
        CalcRes = CalcRes & Cr
        sr.Close()
        ' The question and two extra line breaks go only into the message, so the clipboard gets
        ' CalcRes alone.
        s = CalcRes & Cr & Cr & "クリップボードにコピーしますか？"
        If MsgBox(s, MsgBoxStyle.YesNo, "解析結果の主要値表示") = MsgBoxResult.Yes Then
            Clipboard.SetData(DataFormats.Text, CalcRes)        ' クリップボードにデータを渡す
        End If
    End Sub

    ''' <summary>
    ''' Copies result file fyy to fxx line by line. Header lines pass through unchanged, and each
    ''' numeric value in the known sections is rewritten after RoundTreat. kind and nx are indexed 1
    ''' to 5 as filled by ResDataTreat: 1 and 2 for reaction columns, 3 and 4 for displacement-type
    ''' columns, and 5 for the second per-node section. Every skipped-line count here must match the
    ''' file layout, because a count that is off by one shifts every later section.
    ''' </summary>
    Private Sub ResFileMakeU(ByVal fyy As String, ByVal fxx As String, _
                             ByVal kind() As Integer, ByVal nx() As Integer)
        Dim s As String = ""
        Dim iline, ix, i, nd1d, nd, ib, nrow, n As Integer
        Dim mm As Integer
        Dim dd As Single
        Dim br() As String
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter

        '"Fy" → "Fx" に端数処理コピーを行う．
        sr = New System.IO.StreamReader(fyy)
        sw = New System.IO.StreamWriter(fxx)
        ' Everything up to and including the marker is copied verbatim, and the one line after it
        ' is a header that is also copied.
        Do
            s = sr.ReadLine
            sw.WriteLine(s)
        Loop Until s Is Nothing OrElse s = "＊＊ 変位等の出力 ＊＊"
        s = sr.ReadLine
        sw.WriteLine(s)
        ' nd1d splits each node's Ndim columns into two groups. Columns up to nd1d take the
        ' kind(3) setting and the rest take kind(4). For Ntype 3 only column 1 is in the first
        ' group; for other types columns 1 and 2 are.
        If Ntype = 3 Then
            nd1d = 1
        Else
            nd1d = 2
        End If
        For n = 1 To Npoint
            s = sr.ReadLine
            br = s.Split(","c)
            ' Column 0 is discarded and the node number is rewritten from n, so this section must
            ' list nodes 1 to Npoint in order. Str adds a leading space to non-negative numbers.
            s = Str(n)
            For nd = 1 To Ndim
                ' The field is converted to Single implicitly, so a blank or non-numeric field
                ' throws, and Button1_Click then reports the result file as unreadable.
                dd = br(nd)
                If nd <= nd1d Then
                    RoundTreat(kind(3), nx(3), dd)
                Else
                    RoundTreat(kind(4), nx(4), dd)
                End If
                s = s & ",  " & Str(dd)
            Next
            sw.WriteLine(s)
        Next
        For iline = 1 To 3
            s = sr.ReadLine
            sw.WriteLine(s)
        Next
        ' nrow is the number of value columns per node in the second section.
        Select Case Ntype
            Case 1  '４節点アイソパラメトリック要素（軸対称）
                nrow = 8
            Case 3
                nrow = 12
            Case Else
                nrow = 9
        End Select
        For n = 1 To Npoint
            s = sr.ReadLine
            br = s.Split(","c)
            s = Str(n)
            For ix = 1 To nrow
                dd = br(ix)
                ' For example, with nrow 9, columns 1 to 8 use kind(5) and nx(5), while column 9
                ' always uses the fixed arguments 1 and 3.
                If ix < nrow Then
                    RoundTreat(kind(5), nx(5), dd)
                Else
                    RoundTreat(1, 3, dd)
                End If
                s = s & ",  " & Str(dd)
            Next
            sw.WriteLine(s)
        Next
        For iline = 1 To 3
            s = sr.ReadLine
            sw.WriteLine(s)
        Next
        For ib = 1 To Nbound
            s = sr.ReadLine
            br = s.Split(","c)
            ' Boundary rows keep their own node number from column 0, because only the Nbound
            ' restrained nodes are listed.
            mm = br(0)
            s = Str(mm)
            For nd = 1 To Ndim
                dd = br(nd)
                If nd <= nd1d Then
                    RoundTreat(kind(1), nx(1), dd)
                Else
                    RoundTreat(kind(2), nx(2), dd)
                End If
                s = s & ",  " & Str(dd)
            Next
            sw.WriteLine(s)
        Next
        ' Not applies only to the comparison, so this reads (Ntype <> 3) And (Nslope > 0). When it
        ' is false, both the three header lines and the slope rows are left for the next reads.
        If Not Ntype = 3 And Nslope > 0 Then
            For iline = 1 To 3
                s = sr.ReadLine
                sw.WriteLine(s)
            Next
            For ib = 1 To Nslope
                s = sr.ReadLine
                br = s.Split(","c)
                mm = br(0)
                s = Str(mm)
                dd = br(1)
                RoundTreat(kind(1), nx(1), dd)
                s = s & ",  " & Str(dd)
                sw.WriteLine(s)
            Next
        End If
        For iline = 1 To 4
            s = sr.ReadLine
            sw.WriteLine(s)
        Next
        Select Case Ntype
            Case 3
                nrow = 3
            Case Else
                nrow = 2
        End Select
        For i = 1 To nrow
            s = sr.ReadLine
            br = s.Split(","c)
            dd = br(1)
            If i <= nd1d Then
                RoundTreat(kind(3), nx(3), dd)
            Else
                RoundTreat(kind(4), nx(4), dd)
            End If
            mm = br(2)
            ' The label is padded so the value starts at column 11 and mm at column 31. A label of
            ' eight or more characters makes a Space argument negative, which throws.
            s = br(0) & ",  "
            s = s & Space(10 - Len(s)) & Str(dd) & ",  "
            s = s & Space(30 - Len(s)) & Str(mm)
            sw.WriteLine(s)
        Next
        ' These row counts match the ones ResDataTreat uses for the same block. An Ntype outside 1
        ' to 4 keeps nrow at 2 or 3 from the previous Select.
        Select Case Ntype
            Case 1  '４節点アイソパラメトリック要素（軸対称）
                nrow = 7
            Case 2
                nrow = 8
            Case 3
                nrow = 9
            Case 4  '６節点アイソパラメトリック要素（平板の曲げ）
                nrow = 8
        End Select
        For i = 1 To nrow
            s = sr.ReadLine
            br = s.Split(","c)
            dd = br(1)
            RoundTreat(kind(5), nx(5), dd)
            mm = br(2)
            s = br(0) & ",  "
            s = s & Space(10 - Len(s)) & Str(dd) & ",  "
            s = s & Space(30 - Len(s)) & Str(mm)
            sw.WriteLine(s)
        Next
        ' Only one trailing line is copied, so anything after it in fyy is not written to fxx.
        s = sr.ReadLine
        sw.WriteLine(s)
        sr.Close()
        sw.Close()
    End Sub

    ''' <summary>
    ''' Finds the largest absolute value in each column group of the reaction section and of the
    ''' maximum-value block of Fy. It scales each maximum by rd and passes it to RoundPrep to fill
    ''' kind and nx. The user then picks an output file, which ResFileMakeU writes. Example: a
    ''' largest reaction of 25000 gives rmax 0.025 for kind(1) and nx(1).
    ''' </summary>
    Private Sub ResDataTreat()
        Dim s, fbuf, fx As String
        Dim ix, n, nd1d, nrow, i As Integer
        Dim kind(5), nx(5), np As Integer
        Dim d, rd, rmax As Single
        Dim rb(5) As Single
        Dim bb() As String
        Dim sr As System.IO.StreamReader

        rd = 0.000001
        s = ""
        If Ntype = 3 Then
            nd1d = 1
            np = 3
        Else
            nd1d = 2
            np = 2
        End If
        Select Case Ntype
            Case 1  '４節点アイソパラメトリック要素（軸対称）
                nrow = 7
            Case 3
                nrow = 9
            Case Else
                nrow = 8
        End Select
        sr = New System.IO.StreamReader(Fy)
        Do
            s = sr.ReadLine
        Loop Until s Is Nothing OrElse s = "＊＊ 拘束節点の反力 ＊＊"
        s = sr.ReadLine
        rb(1) = 0.0
        rb(2) = 0.0
        For ix = 1 To Nbound
            s = sr.ReadLine
            bb = s.Split(","c)
            For n = 1 To Ndim
                d = Math.Abs(CSng(bb(n)))
                If n <= nd1d Then
                    If d > rb(1) Then rb(1) = d
                Else
                    If d > rb(2) Then rb(2) = d
                End If
            Next
        Next
        ' kind(2) and nx(2) are prepared only for Ntype 3. For other types they stay 0 from the
        ' Dim, although ResFileMakeU still passes them for columns past nd1d.
        rmax = rb(1) * rd
        RoundPrep(kind(1), nx(1), rmax)
        If Ntype = 3 Then
            rmax = rb(2) * rd
            RoundPrep(kind(2), nx(2), rmax)
        End If
        Do
            s = sr.ReadLine
        Loop Until s Is Nothing OrElse s = "＜最大値データ＞"
        ' The two lines after the marker are skipped, and each following row carries its value in
        ' column 1.
        s = sr.ReadLine
        s = sr.ReadLine
        rb(3) = 0.0
        rb(4) = 0.0
        For i = 1 To np
            s = sr.ReadLine
            bb = s.Split(","c)
            d = Math.Abs(CSng(bb(1)))
            If i <= nd1d Then
                If d > rb(3) Then rb(3) = d
            Else
                If d > rb(4) Then rb(4) = d
            End If
        Next
        rb(5) = 0.0
        For i = 1 To nrow
            s = sr.ReadLine
            bb = s.Split(","c)
            d = Math.Abs(CSng(bb(1)))
            If d > rb(5) Then rb(5) = d
        Next
        sr.Close()
        ' i = 3 and i = 5 are prepared for every type, and i = 4 only for Ntype 3. Only then is np
        ' greater than nd1d, so rb(4) gets values.
        For i = 3 To 5
            If i <> 4 Or (i = 4 And Ntype = 3) Then
                rmax = rb(i) * rd
                RoundPrep(kind(i), nx(i), rmax)
            End If
        Next
        ' Only SaveFileDialog1_FileOk sets KfileOK to 1, so a cancelled dialog writes nothing.
        KfileOK = 0
        s = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        SaveFileDialog1.Filter = s & "rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            fx = SaveFileDialog1.FileName
            'ファイルをコピーする
            fbuf = DirOpen & "\ResFileBuf.dat"
            Call ResFileMakeU(Fy, fbuf, kind, nx)
            If System.IO.File.Exists(fx) Then
                System.IO.File.Delete(fx)
            End If
            System.IO.File.Copy(fbuf, fx)
            System.IO.File.Delete(fbuf)
            s = "端数処理した解析結果のファイル出力が終了しました。"
            MsgBox(s, MsgBoxStyle.OkOnly, "ファイル出力理完了")
        End If
    End Sub

    ''' <summary>
    ''' Checks that both files open, reads the input through DfileInputU, and calls TmpFileOut.
    ''' KindPost 1 and 2 then load displacements into Tdisp and open a drawing form, while 3 and 4
    ''' run ResDataTreat or ResDataKeyDisp. The form closes only when every step succeeds.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim ss, st As String
        Dim i As Integer

        ss = ""
        Fm = TextBox1.Text
        Fy = TextBox2.Text
        ' Each file is opened and closed at once only to test it. The message names which one
        ' failed, and Exit Sub leaves this form open for another choice.
        For i = 1 To 2
            If i = 1 Then
                st = Fm
            Else
                st = Fy
            End If
            Try
                Dim sr As New System.IO.StreamReader(st)
                sr.Close()
            Catch
                If i = 1 Then
                    ss = "入力"
                Else
                    ss = "結果"
                End If
                KfileOK = 0
                ss = ss & "データファイルが開けません！"
                MsgBox(ss, , "オープンエラー")
                Exit Sub
            End Try
        Next
        ' i is reused as a flag that becomes -1 when the input read throws.
        i = 0
        Try
            Call DfileInputU(Fm)    '入力データの入力処理
        Catch ex As Exception
            i = -1
        End Try
        If i < 0 Then
            KfileOK = 0
            ss = "入力データファイルを読み込めません！"
            MsgBox(ss, , "ファイルエラー")
            Exit Sub
        End If
        Call TmpFileOut()
        ' A result file that ends before one of its markers stops the reads below with an
        ' exception, reported like an unreadable input file.
        Try
            If KindPost < 3 Then
                ' The arrays are sized only after the input file has been read, since they depend
                ' on Npoint.
                ReDim Tdisp(Npoint, 2)
                ReDim Tu(Npoint)
                If Ntype <> 3 Then
                    Call Elem2DPrep()
                    Call CfileDispU(Fy, Tdisp)
                Else
                    Call Elem3DPrep()
                    Call CfileDispSU(Fy, Tdisp)
                End If
            End If

            Select Case KindPost
                Case 1      '等高線図の作成（KindPost = 1）
                    Dim F As New FEM2Pos1
                    F.Show()
                Case 2
                    If Ntype <> 3 Then
                        Dim F As New FEM2Pos6
                        F.Show()
                    Else
                        Dim F As New FEM2Pos4
                        F.Show()
                    End If
                Case 3
                    Call ResDataTreat()
                Case 4
                    Call ResDataKeyDisp()
            End Select
        Catch ex As Exception
            KfileOK = 0
            MsgBox("結果データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        ' Any failure path exits before this line, so the form stays open.
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Picks the input file and replaces the result name with FileName's output plus ".rep",
    ''' overwriting whatever TextBox2 held.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim s As String = ""

        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fm
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fm = OpenFileDialog1.FileName
            TextBox1.Text = Fm
            If Fm <> "" Then
                Call FileName(Fm, s)
                Fy = s & ".rep"
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim s As String = ""

        KfileOK = 0
        s = "すべてのファイル(*.*)|*.*|計算結果ファイル(*."
        OpenFileDialog1.Filter = s & "rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        If TextBox2.Text <> "" Then
            OpenFileDialog1.FileName = TextBox2.Text
        End If
        OpenFileDialog1.ShowDialog()
        If KfileOK > 0 Then
            Fy = OpenFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    ''' <summary>
    ''' Sets the caption from KindPost and falls back to TmpFileIn when Fm is empty. Fy is derived
    ''' only when it is empty, so a result file chosen earlier is kept.
    ''' </summary>
    Private Sub FEM2Post_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String = ""

        Select Case KindPost
            Case 1
                Label1.Text = "等高線図の作成"
            Case 2
                Label1.Text = "変位図の作成"
            Case 3
                Label1.Text = "解析結果の端数処理"
            Case 4
                Label1.Text = "解析結果の主要値表示"
        End Select
        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
        If Fm <> "" And Fy = "" Then
            Call FileName(Fm, s)
            Fy = s & ".rep"
        End If
        TextBox2.Text = Fy
    End Sub

    ''' <summary>
    ''' This handler and the one below are the only places KfileOK becomes 1. Each caller resets it
    ''' to 0 before ShowDialog and tests it afterwards.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

End Class
