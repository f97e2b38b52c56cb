' Runs the step-by-step grid editor for finite element input data. Each stage, from elements
' (KStage 0) to gravity multipliers (9), has a display routine and a store routine: the display
' routine builds a string DataTable from the model arrays and binds it to DataGrid1 as Dtx, and
' the store routine parses Dtx back into those arrays with Val. Button1 stores the current stage
' when Kchange shows the grid was touched, then moves KStage on to the next stage that has data
' and displays it, handing control to FEM2Dat1 after stage 9. The store routines for restraints,
' loads, springs and slope restraints drop rows carrying a deletion mark and shrink the arrays and
' counts, so a display must follow such a store before grid rows and array entries line up again.
' Paste and bulk edit each store first, change the arrays and redisplay, with Inum and Jnum
' carrying the scroll position across every rebuild.
Option Explicit On 
Public Class FEM2Dat2
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナーで生成されたコード "

    ''' <summary>
    ''' Text snapshot of the grid that PasteTreat takes just before writing pasted values, indexed
    ''' (column, row) with data columns 1..Ncol and 0-based rows 0..Nrow. CancelTreat writes it back
    ''' to undo that paste.
    ''' </summary>
    Dim DataBuf(,) As String
    ''' <summary>
    ''' Inum and Jnum are the grid row and column that every display routine scrolls to and that
    ''' paste and undo put the current cell on. Kchange is nonzero once the grid has been keyed,
    ''' clicked, pasted into, undone or bulk-edited since the last stage change, and only then does
    ''' Button1 store the grid. KStageP holds KStage + 1 from the last paste, so it stays 0 until a
    ''' paste happens.
    ''' </summary>
    Dim Inum, Jnum, Kchange, KStageP As Integer
    ''' <summary>
    ''' Table currently bound to DataGrid1. Every store routine reads it by position: row I0 holds
    ''' array entry I0 + 1, and column 0 holds only the row number.
    ''' </summary>
    Dim Dtx As New DataTable

#End Region
    ''' <summary>
    ''' Builds the restraint table from Nrest, Jdirect and Vdirect: column 1 is the node number,
    ''' then for each of the Ndim directions a restraint-flag column at 2 × IDR followed by its
    ''' prescribed displacement at 2 × IDR + 1. With Ndim = 2 that gives X flag 2, δX 3, Y flag 4,
    ''' δY 5, the same layout BDatStore, PasteTreat and CancelTreat assume.
    ''' </summary>
    Private Sub BDatDisp() ' 拘束データの表示
        Dim IB, IDR As Integer
        Dim Dt As New DataTable

        Label1.Text = "拘束節点データの入力"
        Label2.Text = "［拘束区分］0:自由   1:固定（強制変位も可）"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = Nbound
        Dt.Columns.Add("拘束番号", GetType(System.String))
        Dt.Columns.Add("節点番号", GetType(System.String))
        Dim SX(Ndim), SC(Ndim) As String
        ' Ntype picks the direction labels: below 3 X and Y, 3 the deflection W with two rotations
        ' given in radians, 4 R and Z. The loop below reads only the first Ndim labels.
        Select Case Ntype
            Case Is < 3
                SX(1) = "X拘束"
                SX(2) = "Y拘束"
                SC(1) = "δX"
                SC(2) = "δY"
            Case 3
                SX(1) = "W拘束"
                SX(2) = "θX拘束"
                SX(3) = "θY拘束"
                SC(1) = "δW"
                SC(2) = "θX(ﾗｼﾞｱﾝ)"
                SC(3) = "θY(ﾗｼﾞｱﾝ)"
            Case 4
                SX(1) = "R拘束"
                SX(2) = "Z拘束"
                SC(1) = "δR"
                SC(2) = "δZ"
        End Select

        For IDR = 1 To Ndim
            Dt.Columns.Add(SX(IDR), GetType(System.String))
            Dt.Columns.Add(SC(IDR), GetType(System.String))
        Next

        ' Str puts a leading space before non-negative numbers; Val in the store routines skips
        ' it, so the round trip keeps the values.
        For IB = 1 To Nbound
            Dim Dr = Dt.NewRow()
            Dr(0) = Str(IB)
            Dr(1) = Str(Nrest(IB))
            Dim JB As Integer
            For IDR = 1 To Ndim
                JB = 2 * IDR
                Dr(JB) = Str(Jdirect(IB, IDR))
                Dr(JB + 1) = Str(Vdirect(IB, IDR))
            Next
            Dt.Rows.Add(Dr)
        Next

        ' The previous table's columns are cleared before Dtx is pointed at the new table and
        ' rebound. The scroll position is then set from Inum and Jnum, which must lie inside the
        ' new table; Button3_Click resets Inum to 0 when it falls outside the stage's rows.
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum

    End Sub
    ''' <summary>
    ''' Parses every restraint row back into the arrays, then removes rows whose node number is
    ''' negative and keeps the rest in order. Example: node numbers 5, -1, 7, 9 with Nbound = 4 give
    ''' N1 = 3, the arrays end up holding 5, 7, 9, and Nbound and Nboundb both become 3. Dtx is left
    ''' unchanged, so the grid still shows the marked row until a display routine runs.
    ''' </summary>
    Private Sub BDatStore() ' 拘束データの記憶
        Dim N1, I, IDR, JB As Integer
        N1 = 0
        For I = 1 To Nbound
            Dim I0 As Integer = I - 1
            ' Val reads the leading number in the cell text and gives 0 for text that does not
            ' start with one, so a mistyped node number keeps the row as node 0 rather than
            ' deleting it.
            Nrest(I) = Val(Dtx.Rows(I0).Item(1))
            If Nrest(I) >= 0 Then N1 += 1
            For IDR = 1 To Ndim
                JB = 2 * IDR
                Jdirect(I, IDR) = Val(Dtx.Rows(I0).Item(JB))
                Vdirect(I, IDR) = Val(Dtx.Rows(I0).Item(JB + 1))
            Next
        Next
        ' Any negative node number counts as a deletion mark, not only the -1 named in the label.
        If N1 < Nbound Then  ' ゼロ要素は削除
            ' ReDim without Preserve empties the arrays, so every row is first copied into these
            ' temporaries sized to the old count.
            Dim NB(Nbound), NBD(Nbound, Ndim) As Integer
            Dim VBD(Nbound, Ndim) As Single
            For I = 1 To Nbound
                NB(I) = Nrest(I)
                For IDR = 1 To Ndim
                    NBD(I, IDR) = Jdirect(I, IDR)
                    VBD(I, IDR) = Vdirect(I, IDR)
                Next
            Next
            ' The arrays are resized to the surviving count and refilled from the temporaries in
            ' the original order, skipping marked rows.
            ReDim Nrest(N1), Jdirect(N1, Ndim), Vdirect(N1, Ndim)
            N1 = 0
            For I = 1 To Nbound
                If NB(I) >= 0 Then
                    N1 += 1
                    Nrest(N1) = NB(I)
                    For IDR = 1 To Ndim
                        Jdirect(N1, IDR) = NBD(I, IDR)
                        Vdirect(N1, IDR) = VBD(I, IDR)
                    Next
                End If
            Next
            Nbound = N1 : Nboundb = N1
        End If
    End Sub
    ''' <summary>
    ''' kind 0 hides Button3 to Button6; kind 1 shows the copy, paste and undo buttons (4 to 6) but
    ''' hides Button3; kind 2 shows all four. Elements and materials use 1, gravity multipliers 0,
    ''' and every other stage 2.
    ''' </summary>
    Private Sub ButtonDisp(ByVal kind As Integer)
        If kind < 2 Then
            Button3.Visible = False
            Button3.Enabled = False

        Else
            Button3.Visible = True
            Button3.Enabled = True
        End If

        If kind = 0 Then
            Button4.Visible = False
            Button4.Enabled = False
            Button5.Visible = False
            Button5.Enabled = False
            Button6.Visible = False
            Button6.Enabled = False
        Else
            Button4.Visible = True
            Button4.Enabled = True
            Button5.Visible = True
            Button5.Enabled = True
            Button6.Visible = True
            Button6.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Undoes the last paste by writing the DataBuf snapshot back. For element, node, restraint and
    ''' load stages it parses the text into the arrays and redisplays; for the others it puts the
    ''' text back into grid cells. The snapshot was taken after PasteTreat's store and redisplay, so
    ''' rows that store deleted stay deleted.
    ''' </summary>
    Private Sub CancelTreat()
        Dim ic, JC, KC, Nrow, Ncol, i1, i2 As Integer
        Dim StrB As String
        ' KStageP - 1 is the stage of the last paste. Before any paste KStageP is 0, so for stages
        ' 0 to 9 this check fails and the error box is shown; the same happens after moving on to
        ' another stage.
        If KStage <> KStageP - 1 Then
            StrB = "貼り付けたデータ種類が異なります！"
            MsgBox(StrB, MsgBoxStyle.OkOnly, "操作エラー")
            Exit Sub
        End If

        ' Nrow and Ncol are needed only for the stages written back through the grid in Case Else,
        ' and match the sizes PasteTreat used. For springs Ncol is 2 × Ndim + 1 under type 3 and 2
        ' × Ndim + 2 otherwise, one or two node columns before the stiffness/force pairs.
        Select Case KStage
            Case 3
                Nrow = Nmat - 1
                Ncol = Mprop
            Case 7
                Nrow = Nspring - 1
                If Ntype = 3 Then i2 = 1 Else i2 = 2
                Ncol = 2 * Ndim + i2
            Case 8
                Nrow = Nslope - 1
                Ncol = 2
        End Select

        Select Case KStage
            Case 0
                ' DataBuf column 1 is the material and columns 2 to 9 the eight element nodes,
                ' mirroring the grid columns.
                For ic = 1 To Nelem ' 要素データの書き込み
                    JC = ic - 1
                    NumMat(ic) = Val(DataBuf(1, JC))
                    For KC = 1 To 8
                        NNelem(ic, KC) = Val(DataBuf(KC + 1, JC))
                    Next
                Next
                EDatDisp()
            Case 1
                For ic = 1 To Npoint ' 節点データの書き込み
                    JC = ic - 1
                    X(ic) = Val(DataBuf(1, JC))
                    Y(ic) = Val(DataBuf(2, JC))
                Next
                PDatDisp()
            Case 2
                ' DataBuf columns 2 × KC hold restraint flags and the column after each its
                ' displacement, as laid out by BDatDisp.
                For ic = 1 To Nbound ' 拘束データの書き込み
                    JC = ic - 1
                    Nrest(ic) = Val(DataBuf(1, JC))
                    For KC = 1 To Ndim
                        i1 = 2 * KC
                        Jdirect(ic, KC) = Val(DataBuf(i1, JC))
                        Vdirect(ic, KC) = Val(DataBuf(i1 + 1, JC))
                    Next
                Next
                BDatDisp()
            Case 4
                For ic = 1 To Nforce ' 節点荷重データの書き込み
                    JC = ic - 1
                    KPforce(ic) = Val(DataBuf(1, JC))
                    For KC = 1 To Ndim
                        Force(ic, KC) = Val(DataBuf(KC + 1, JC))
                    Next
                Next
                FDatDisp()
            Case 5
                For ic = 1 To NforceA ' 座標位置荷重データの書き込み
                    JC = ic - 1
                    XFA(ic) = Val(DataBuf(1, JC))
                    YFA(ic) = Val(DataBuf(2, JC))
                    For KC = 1 To Ndim
                        ForceA(ic, KC) = Val(DataBuf(KC + 2, JC))
                    Next
                Next
                FADatDisp()
            Case 6
                ' Surface loads have two data columns under type 3 (element number, normal load)
                ' and five otherwise (three nodes, normal, tangential load), so column 2 is the
                ' normal load under type 3 and the second node otherwise.
                If Ntype = 3 Then
                    Ncol = 2
                Else
                    Ncol = 5
                End If
                For ic = 1 To Nsurf ' 表面荷重データの書き込み
                    JC = ic - 1
                    For KC = 1 To Ncol
                        StrB = DataBuf(KC, JC)
                        Select Case KC
                            Case 1
                                KPsurf(ic, 1) = Val(StrB)
                            Case 2
                                If Ntype = 3 Then
                                    Pnorm(ic) = Val(StrB)
                                Else
                                    KPsurf(ic, 2) = Val(StrB)
                                End If
                            Case 3
                                KPsurf(ic, 3) = Val(StrB)
                            Case 4
                                Pnorm(ic) = Val(StrB)
                            Case 5
                                Ptang(ic) = Val(StrB)
                        End Select
                    Next
                Next
                HDatDisp()
            ' Materials, springs and slope restraints get no array write here: the saved text goes
            ' straight back into the grid cells and is parsed when the stage is next stored.
            Case Else
                For ic = 0 To Nrow
                    For KC = 1 To Ncol
                        DataGrid1(KC, ic).Value = DataBuf(KC, ic)
                    Next
                Next
        End Select
        ' Puts the current cell back where the paste started; the DataGridView indexer takes the
        ' column first, then the row.
        Me.DataGrid1.CurrentCell = Me.DataGrid1(Jnum, Inum)
    End Sub
    ''' <summary>
    ''' Builds the element table: column 1 is the material number and columns 2 to 9 the eight node
    ''' numbers NNelem(Ie, 1..8). A material number of 0 is shown as 1, and because EDatStore reads
    ''' the cell back, storing turns it into 1 in NumMat.
    ''' </summary>
    Private Sub EDatDisp() ' 要素データの表示
        Dim Ie, ID, IM As Integer
        Dim Dt As New DataTable
        Dim SX As String

        Label1.Text = "要素データの入力"
        Label3.Text = ""
        ButtonDisp(1)

        Dt.MinimumCapacity = Nelem
        Dt.Columns.Add("要素番号", GetType(System.String))
        Dt.Columns.Add("材料番号", GetType(System.String))
        Label2.Text = "［要素の節点順］頂点節点が最初で、要素を左側に見る順序"
        For ID = 1 To 8
            SX = "節点順" & Str(ID)
            Dt.Columns.Add(SX, GetType(System.String))
        Next

        For Ie = 1 To Nelem
            Dim Dr = Dt.NewRow()
            ' ID covers all ten columns; node column ID holds node position ID - 1, so column 2 is
            ' node 1 and column 9 is node 8.
            For ID = 0 To 9
                Select Case ID
                    Case 0
                        SX = Str(Ie)
                    Case 1
                        IM = NumMat(Ie)
                        If IM = 0 Then IM = 1
                        SX = Str(IM)
                    Case Else
                        SX = Str(NNelem(Ie, ID - 1))
                End Select
                Dr(ID) = SX
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads every element row back without deleting any; Nelem is never changed on this form.
    ''' </summary>
    Private Sub EDatStore() ' 要素データの記憶
        Dim Ie, I0, ID As Integer

        For Ie = 1 To Nelem
            I0 = Ie - 1
            NumMat(Ie) = Val(Dtx.Rows(I0).Item(1))
            For ID = 1 To 8
                NNelem(Ie, ID) = Val(Dtx.Rows(I0).Item(ID + 1))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Builds the table of loads placed at coordinates: columns 1 and 2 hold the position (X and Y,
    ''' or R and Z under type 4), followed by Ndim load columns where column ID holds ForceA(If1, ID
    ''' - 2). A row is deleted by -999 in the first coordinate rather than by any negative value, so
    ''' negative coordinates stay usable.
    ''' </summary>
    Private Sub FADatDisp() ' 座標位置荷重データの表示
        Dim If1, ID As Integer
        Dim Dt As New DataTable
        Dim SX As String

        Label1.Text = "座標位置荷重ﾃﾞｰﾀの入力"
        Label2.Text = ""
        Label3.Text = "最初の座標に-999を入力すると、その行を削除・前詰めします。"
        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = NforceA

        Dt.Columns.Add("荷重番号", GetType(System.String))
        ' The coordinate labels switch only for type 4; the load labels follow the same three
        ' Ntype cases as the restraint grid.
        If Ntype < 4 Then
            Dt.Columns.Add("X座標", GetType(System.String))
            Dt.Columns.Add("Y座標", GetType(System.String))
        Else
            Dt.Columns.Add("R座標", GetType(System.String))
            Dt.Columns.Add("Z座標", GetType(System.String))
        End If
        Select Case Ntype
            Case Is < 3
                Dt.Columns.Add("X方向荷重", GetType(System.String))
                Dt.Columns.Add("Y方向荷重", GetType(System.String))
            Case 3
                Dt.Columns.Add("W方向荷重", GetType(System.String))
                Dt.Columns.Add("θXﾓｰﾒﾝﾄ", GetType(System.String))
                Dt.Columns.Add("θYﾓｰﾒﾝﾄ", GetType(System.String))
            Case 4
                Dt.Columns.Add("R方向荷重", GetType(System.String))
                Dt.Columns.Add("Z方向荷重", GetType(System.String))
        End Select
        For If1 = 1 To NforceA
            Dim Dr = Dt.NewRow()
            For ID = 0 To Ndim + 2
                Select Case ID
                    Case 0
                        SX = Str(If1)
                    Case 1
                        SX = Str(XFA(If1))
                    Case 2
                        SX = Str(YFA(If1))
                    Case Else
                        SX = Str(ForceA(If1, ID - 2))
                End Select
                Dr(ID) = SX
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Parses the position-load rows and drops rows whose X value is exactly -999. Example: X
    ''' values 0.5, -999, -2 keep the first and third rows, so NforceA becomes 2 and -2 survives as
    ''' an ordinary coordinate.
    ''' </summary>
    Private Sub FADatStore() ' 座標位置荷重データの記憶
        Dim N1, If1, I0, ID As Integer
        N1 = 0
        For If1 = 1 To NforceA
            I0 = If1 - 1
            XFA(If1) = Val(Dtx.Rows(I0).Item(1))
            ' The comparison is exact: "-999.0" reads as -999 and marks the row, while -999.5 does
            ' not.
            If XFA(If1) <> -999 Then N1 += 1
            YFA(If1) = Val(Dtx.Rows(I0).Item(2))
            For ID = 1 To Ndim
                ForceA(If1, ID) = Val(Dtx.Rows(I0).Item(ID + 2))
            Next
        Next
        If N1 < NforceA Then  ' ゼロ要素は削除
            ' Temporaries hold every row because the ReDim below discards the array contents.
            Dim XF(NforceA), YF(NforceA), FA(NforceA, Ndim) As Single
            For If1 = 1 To NforceA
                XF(If1) = XFA(If1)
                YF(If1) = YFA(If1)
                For ID = 1 To Ndim
                    FA(If1, ID) = ForceA(If1, ID)
                Next
            Next
            ReDim XFA(N1), YFA(N1), ForceA(N1, Ndim)
            N1 = 0
            For If1 = 1 To NforceA
                If XF(If1) <> -999 Then
                    N1 += 1
                    XFA(N1) = XF(If1)
                    YFA(N1) = YF(If1)
                    For ID = 1 To Ndim
                        ForceA(N1, ID) = FA(If1, ID)
                    Next
                End If
            Next
            NforceA = N1
        End If
    End Sub
    ''' <summary>
    ''' Builds the nodal load table: column 1 is the loaded node, then Ndim load columns where
    ''' column ID holds Force(If1, ID - 1).
    ''' </summary>
    Private Sub FDatDisp() ' 節点荷重データの表示
        Dim If1, ID As Integer
        Dim Dt As New DataTable
        Dim SX As String

        Label1.Text = "節点荷重ﾃﾞｰﾀの入力"
        Label2.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = Nforce
        Dt.Columns.Add("荷重番号", GetType(System.String))
        Dt.Columns.Add("節点番号", GetType(System.String))
        Select Case Ntype
            Case Is < 3
                Dt.Columns.Add("X方向荷重", GetType(System.String))
                Dt.Columns.Add("Y方向荷重", GetType(System.String))
            Case 3
                Dt.Columns.Add("W方向荷重", GetType(System.String))
                Dt.Columns.Add("θXﾓｰﾒﾝﾄ", GetType(System.String))
                Dt.Columns.Add("θYﾓｰﾒﾝﾄ", GetType(System.String))
            Case 4
                Dt.Columns.Add("R方向荷重", GetType(System.String))
                Dt.Columns.Add("Z方向荷重", GetType(System.String))
        End Select
        For If1 = 1 To Nforce
            Dim Dr = Dt.NewRow()
            For ID = 0 To Ndim + 1
                Select Case ID
                    Case 0
                        SX = Str(If1)
                    Case 1
                        SX = Str(KPforce(If1))
                    Case Else
                        SX = Str(Force(If1, ID - 1))
                End Select
                Dr(ID) = SX
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Parses nodal load rows and drops rows with a negative node number, keeping the order of the
    ''' rest; Nforce and Nforceb both become the surviving count.
    ''' </summary>
    Private Sub FDatStore() ' 節点荷重データの記憶
        Dim N1, If1, I0, ID As Integer
        N1 = 0
        For If1 = 1 To Nforce
            I0 = If1 - 1
            KPforce(If1) = Val(Dtx.Rows(I0).Item(1))
            If KPforce(If1) >= 0 Then N1 += 1
            For ID = 1 To Ndim
                Force(If1, ID) = Val(Dtx.Rows(I0).Item(ID + 1))
            Next
        Next
        If N1 < Nforce Then ' 節点番号-1のデータは削除
            ' Copies taken before the ReDim below, which clears KPforce and Force.
            Dim KP1(Nforce) As Integer, F1(Nforce, Ndim) As Single
            For If1 = 1 To Nforce
                KP1(If1) = KPforce(If1)
                For ID = 1 To Ndim
                    F1(If1, ID) = Force(If1, ID)
                Next
            Next
            ReDim KPforce(N1), Force(N1, Ndim)
            N1 = 0
            For If1 = 1 To Nforce
                If KP1(If1) >= 0 Then
                    N1 += 1
                    KPforce(N1) = KP1(If1)
                    For ID = 1 To Ndim
                        Force(N1, ID) = F1(If1, ID)
                    Next
                End If
            Next
            Nforceb = N1
            Nforce = N1
        End If
    End Sub
    ''' <summary>
    ''' Shows one row of gravity multipliers: a single column under type 3 (W) or type 4 (Z), two
    ''' columns (X, Y) for any other type, filled from GravMulti(1..ID2).
    ''' </summary>
    Private Sub GDatDisp() ' 自重倍率の表示
        Dim ID As Integer
        Dim Dt As New DataTable

        Label1.Text = "自重倍率データの入力"
        Label2.Text = ""
        Label3.Text = ""
        ButtonDisp(0)

        Dt.MinimumCapacity = 1
        Dt.Columns.Add("項目", GetType(System.String))
        Dim ID2 As Integer
        Select Case Ntype
            Case 3
                ID2 = 1
                Dt.Columns.Add("Ｗ方向", GetType(System.String))
            Case 4
                ID2 = 1
                Dt.Columns.Add("Ｚ方向", GetType(System.String))
            Case Else
                ID2 = 2
                Dt.Columns.Add("Ｘ方向", GetType(System.String))
                Dt.Columns.Add("Ｙ方向", GetType(System.String))
        End Select
        Dim Dr = Dt.NewRow()
        Dr(0) = "自重倍率"
        For ID = 1 To ID2
            Dr(ID) = Str(GravMulti(ID))
        Next
        Dt.Rows.Add(Dr)
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads two multipliers back for types below 3 and one for every other type, always from row
    ''' 0.
    ''' </summary>
    Private Sub GDatStore() ' 自重倍率の記憶
        Dim ID, ID2 As Integer
        If Ntype < 3 Then ID2 = 2 Else ID2 = 1
        For ID = 1 To ID2
            GravMulti(ID) = Val(Dtx.Rows(0).Item(ID))
        Next
    End Sub
    ''' <summary>
    ''' Builds the surface load table. Under type 3 each row is an element number in KPsurf(, 1) and
    ''' a normal load; otherwise it is three edge nodes in KPsurf(, 1..3), then normal and
    ''' tangential loads. ID2 is the last data column, 2 or 5.
    ''' </summary>
    Private Sub HDatDisp() ' 表面分布荷重の表示
        Dim If11, ID2, ID As Integer
        Dim Dt As New DataTable
        Dim SX As String

        SX = ""
        Label1.Text = "表面分布荷重データの入力"
        If Ntype = 3 Then
            Label2.Text = "［荷重の向き］ｗ変位方向（下向き）が正"
            Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"
        Else
            Label2.Text = "［辺の節点順］要素を左側に見る順序"
            Label3.Text = "節点1 番号に-1を入力すると、その行を削除・前詰めします。"
        End If

        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = Nsurf
        Dt.Columns.Add("荷重番号", GetType(System.String))
        If Ntype = 3 Then
            ID2 = 2
            Dt.Columns.Add("要素番号", GetType(System.String))
            Dt.Columns.Add("垂直分布荷重", GetType(System.String))
        Else
            ID2 = 5
            Dt.Columns.Add("節点1 番号", GetType(System.String))
            Dt.Columns.Add("節点2 番号", GetType(System.String))
            Dt.Columns.Add("節点3 番号", GetType(System.String))
            Dt.Columns.Add("垂直分布荷重", GetType(System.String))
            Dt.Columns.Add("接線分布荷重", GetType(System.String))
        End If

        ' Column ID maps to the arrays in the same way as in HDatStore, PasteTreat and
        ' CancelTreat, with column 2 switching between the normal load and the second node by
        ' type.
        For If11 = 1 To Nsurf

            Dim Dr = Dt.NewRow()
            For ID = 0 To ID2
                Select Case ID
                    Case 0
                        SX = Str(If11)
                    Case 1
                        SX = Str(KPsurf(If11, 1))
                    Case 2
                        If Ntype = 3 Then
                            SX = Str(Pnorm(If11))
                        Else
                            SX = Str(KPsurf(If11, 2))
                        End If
                    Case 3
                        SX = Str(KPsurf(If11, 3))
                    Case 4
                        SX = Str(Pnorm(If11))
                    Case 5
                        SX = Str(Ptang(If11))
                End Select
                Dr(ID) = SX
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Parses surface load rows with the same column mapping as HDatDisp and drops rows whose
    ''' column 1 value, the element or the first node, is negative. Nsurf and Nsurfb both become the
    ''' surviving count.
    ''' </summary>
    Private Sub HDatStore() ' 表面分布荷重の記憶
        Dim ID2, If1, ID, N1 As Integer
        Dim StrB As String

        If Ntype = 3 Then
            ID2 = 2
        Else
            ID2 = 5
        End If
        N1 = 0
        For If1 = 1 To Nsurf
            Dim I0 As Integer = If1 - 1
            For ID = 1 To ID2
                StrB = Dtx.Rows(I0).Item(ID)
                Select Case ID
                    Case 1
                        KPsurf(If1, 1) = Val(StrB)
                        ' The deletion count is taken from column 1 only, whichever of element or
                        ' node it holds.
                        If KPsurf(If1, 1) >= 0 Then N1 += 1
                    Case 2
                        If Ntype = 3 Then
                            Pnorm(If1) = Val(StrB)
                        Else
                            KPsurf(If1, 2) = Val(StrB)
                        End If
                    Case 3
                        KPsurf(If1, 3) = Val(StrB)
                    Case 4
                        Pnorm(If1) = Val(StrB)
                    Case 5
                        Ptang(If1) = Val(StrB)
                End Select
            Next
        Next
        If N1 < Nsurf Then ' 節点番号-1データは削除
            ' All three KPsurf columns and both load arrays are carried through compaction
            ' whatever the type, so entries the type does not use keep their values.
            Dim Ks(Nsurf, 3) As Integer, Ps(Nsurf), Pt(Nsurf) As Single

            For If1 = 1 To Nsurf
                For ID = 1 To 3
                    Ks(If1, ID) = KPsurf(If1, ID)
                Next
                Ps(If1) = Pnorm(If1)
                Pt(If1) = Ptang(If1)
            Next
            ReDim KPsurf(N1, 3), Pnorm(N1), Ptang(N1)
            N1 = 0
            For If1 = 1 To Nsurf
                If Ks(If1, 1) >= 0 Then
                    N1 += 1
                    For ID = 1 To 3
                        KPsurf(N1, ID) = Ks(If1, ID)
                    Next
                    Pnorm(N1) = Ps(If1)
                    Ptang(N1) = Pt(If1)
                End If
            Next
            Nsurfb = N1
            Nsurf = N1
        End If
    End Sub
    ''' <summary>
    ''' Builds the material table. DataMat(I, 1..Mprop) fills columns 1..Mprop, so the header list
    ''' must give Mprop + 1 columns: Young's modulus, Poisson's ratio, thickness and unit weight
    ''' below type 4, the same without thickness for type 4.
    ''' </summary>
    Private Sub MDatDisp() ' 材料の表示
        Dim I, ID As Integer
        Dim Dt As New DataTable

        Label1.Text = "材料データの入力"
        Label2.Text = ""
        Label3.Text = ""
        ButtonDisp(1)

        Dt.MinimumCapacity = Nmat
        Dt.Columns.Add("材料番号", GetType(System.String))
        Dt.Columns.Add("ヤング率", GetType(System.String))
        Dt.Columns.Add("ポアソン比", GetType(System.String))
        If Ntype < 4 Then
            Dt.Columns.Add("厚さ", GetType(System.String))
        End If
        Dt.Columns.Add("比重量", GetType(System.String))
        For I = 1 To Nmat
            Dim Dr = Dt.NewRow()
            Dr(0) = Str(I)
            For ID = 1 To Mprop
                Dr(ID) = Str(DataMat(I, ID))
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads every material row back without deleting any; Nmat is not changed.
    ''' </summary>
    Private Sub MDatStore() ' 材料の記憶
        Dim I, IDM As Integer
        For I = 1 To Nmat
            For IDM = 1 To Mprop
                DataMat(I, IDM) = Val(Dtx.Rows(I - 1).Item(IDM))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Pastes clipboard text into the current stage starting at the current cell. The order
    ''' matters: store the grid so the arrays hold every edit and deletion, rebuild the grid if rows
    ''' were deleted, snapshot it into DataBuf for undo, then write the pasted values and redisplay.
    ''' Pasting never adds rows: lines past the last row and items outside data columns 1..Ncol are
    ''' ignored.
    ''' </summary>
    Private Sub PasteTreat() ' 貼り付け処理
        Dim Ia, Nd, Ir, Nrow, Nline, Jf, I2, Jc, Ncol, J0, I0, Jh As Integer
        Dim Vm As Single
        Dim Lines(), Items() As String
        ' CR LF and CR are turned into line feeds and lines are split on line feed, so CR LF, CR
        ' and LF line ends all work. Columns are split on tab or comma, which covers the grid's
        ' own copy and comma-separated text.
        Dim SepRow() As Char = {ControlChars.Lf}
        Dim SepCol() As Char = {ControlChars.Tab, ","c}

        ' Pasting is refused unless the clipboard holds text.
        If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
            MsgBox("クリップボードのデータ形式が違います！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If
        Lines = Clipboard.GetText().Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(SepRow)
        Nline = Lines.Length
        ' Text ending in a line break leaves an empty last piece after Split, which is dropped.
        ' Example: "1<Tab>2<CR><LF>3<Tab>4<CR><LF>" becomes "1<Tab>2", "3<Tab>4" and "", so Nline
        ' goes from 3 to 2. Empty clipboard text gives one empty piece and Nline 0, so nothing is
        ' pasted.
        If Lines(Nline - 1) = "" Then Nline -= 1
        J0 = DataGrid1.CurrentCell.ColumnIndex
        I0 = DataGrid1.CurrentCell.RowIndex
        Inum = I0
        Jnum = J0
        ' Lets CancelTreat check that it is still on the stage of this paste.
        KStageP = KStage + 1

        ' After each store, Nrow is the last 0-based grid row and Ncol the last data column;
        ' column 0 holds the row number and is never written. A stage not listed here leaves both
        ' at 0.
        Select Case KStage ' 現在のデータを記憶
            Case 0
                EDatStore()
                Nrow = Nelem - 1
                Ncol = 9
            Case 1
                PDatStore()
                Nrow = Npoint - 1
                Ncol = 2
            Case 2
                BDatStore()
                Nrow = Nbound - 1
                Ncol = 2 * Ndim + 1
            Case 3
                MDatStore()
                Nrow = Nmat - 1
                Ncol = Mprop
            Case 4
                FDatStore()
                Nrow = Nforce - 1
                Ncol = Ndim + 1
            Case 5
                FADatStore()
                Nrow = NforceA - 1
                Ncol = Ndim + 2
            Case 6
                HDatStore()
                Nrow = Nsurf - 1
                If Ntype = 3 Then
                    Ncol = 2
                Else
                    Ncol = 5
                End If
            Case 7
                SpDatStore()
                Nrow = Nspring - 1
                If Ntype = 3 Then
                    I2 = 1
                Else
                    I2 = 2
                End If
                Ncol = 2 * Ndim + I2
            Case 8
                SDatStore()
                Nrow = Nslope - 1
                Ncol = 2
        End Select
        ' A store that deleted marked rows leaves the grid behind the arrays, so the grid is
        ' rebuilt from them. The paste start moves up by the marked rows above it (a number below
        ' 0 in column 1, or X = -999 for positional loads) and so stays on the row chosen.
        If Nrow + 1 < Dtx.Rows.Count Then
            ' Example: the paste started on row 3 and rows 0 and 2 hold -1 in column 1, so I0
            ' drops from 3 to 1, the new position of the row the user chose. Dtx is still the
            ' pre-store table here, so its marks are still visible.
            For Ia = 0 To Inum - 1
                Vm = Val(Dtx.Rows(Ia).Item(1))
                If Vm < 0 And (KStage <> 5 Or Vm = -999) Then I0 -= 1
            Next
            Inum = I0
            ' Only the stages whose store can delete rows are rebuilt; the element, node, material
            ' and gravity stores never shrink their arrays.
            Select Case KStage
                Case 2 : BDatDisp()
                Case 4 : FDatDisp()
                Case 5 : FADatDisp()
                Case 6 : HDatDisp()
                Case 7 : SpDatDisp()
                Case 8 : SDatDisp()
            End Select
        End If

        ' The snapshot is read as text from the freshly displayed grid, columns 1..Ncol and rows
        ' 0..Nrow, after any compaction.
        ReDim DataBuf(Ncol, Nrow) ' 取り消し用に保存
        For Ia = 0 To Nrow
            For Jf = 1 To Ncol
                DataBuf(Jf, Ia) = CStr(DataGrid1(Jf, Ia).Value)
            Next
        Next

        Select Case KStage
            Case 0
                For Ia = 0 To Nline - 1 ' 要素データの貼り付け
                    Ir = I0 + Ia
                    ' A line beyond the last existing row ends the paste; no rows are added.
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        ' Grid column 1 is the material and columns 2 to 9 node positions 1 to 8,
                        ' hence Jc - 1. Example: with the cursor on column 0, the line
                        ' "7<Tab>2<Tab>11<Tab>12" drops 7, sets material 2 and gives node
                        ' positions 1 and 2 the values 11 and 12.
                        If Jc <= Ncol And Jc > 0 Then
                            If Jc = 1 Then
                                NumMat(Nd) = Val(Items(Jf))
                            Else
                                NNelem(Nd, Jc - 1) = Val(Items(Jf))
                            End If
                        End If
                    Next
                Next
                EDatDisp()
            Case 1
                For Ia = 0 To Nline - 1 ' 節点データの貼り付け
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        ' Example: with the cursor on column 0 of the node grid, the line
                        ' "5<Tab>1.2<Tab>3.4" drops 5 and sets X = 1.2 and Y = 3.4.
                        If Jc <= Ncol And Jc > 0 Then
                            If Jc = 1 Then
                                X(Nd) = Val(Items(Jf))
                            Else
                                Y(Nd) = Val(Items(Jf))
                            End If
                        End If
                    Next
                Next
                PDatDisp()
            Case 2
                For Ia = 0 To Nline - 1 ' 拘束データの貼り付け
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        If Jc <= Ncol And Jc > 0 Then
                            If Jc = 1 Then
                                Nrest(Nd) = Val(Items(Jf))
                            Else
                                ' Jc is reused for the direction index and is recomputed from J0 +
                                ' Jf on the next pass. Example: grid column 5 gives direction
                                ' Int(5 / 2) = 2 and, being odd, sets Vdirect(Nd, 2); column 4
                                ' sets the flag Jdirect(Nd, 2).
                                Jh = Jc
                                Jc = Int(Jh / 2)
                                If Jh Mod 2 = 0 Then
                                    Jdirect(Nd, Jc) = Val(Items(Jf))
                                Else
                                    Vdirect(Nd, Jc) = Val(Items(Jf))
                                End If
                            End If
                        End If
                    Next
                Next
                BDatDisp()
            Case 4
                For Ia = 0 To Nline - 1 ' 節点荷重データの貼り付け
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        If Jc <= Ncol And Jc > 0 Then
                            If Jc = 1 Then
                                KPforce(Nd) = Val(Items(Jf))
                            Else
                                Force(Nd, Jc - 1) = Val(Items(Jf))
                            End If
                        End If
                    Next
                Next
                FDatDisp()
            Case 5
                For Ia = 0 To Nline - 1 ' 座標位置荷重データの貼り付け
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        If Jc <= Ncol And Jc > 0 Then
                            ' Columns 1 and 2 are the coordinates, and column 3 onward load
                            ' component Jc - 2.
                            Select Case Jc
                                Case 1
                                    XFA(Nd) = Val(Items(Jf))
                                Case 2
                                    YFA(Nd) = Val(Items(Jf))
                                Case Else
                                    ForceA(Nd, Jc - 2) = Val(Items(Jf))
                            End Select
                        End If
                    Next
                Next
                FADatDisp()
            Case 6
                For Ia = 0 To Nline - 1 ' 表面荷重データの貼り付け
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Nd = Ir + 1
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        If Jc <= Ncol And Jc > 0 Then
                            ' Same column mapping as HDatStore: column 2 is the normal load under
                            ' type 3 and the second node otherwise.
                            Select Case Jc
                                Case 1
                                    KPsurf(Nd, 1) = Val(Items(Jf))
                                Case 2
                                    If Ntype = 3 Then
                                        Pnorm(Nd) = Val(Items(Jf))
                                    Else
                                        KPsurf(Nd, 2) = Val(Items(Jf))
                                    End If
                                Case 3
                                    KPsurf(Nd, 3) = Val(Items(Jf))
                                Case 4
                                    Pnorm(Nd) = Val(Items(Jf))
                                Case 5
                                    Ptang(Nd) = Val(Items(Jf))
                            End Select
                        End If
                    Next
                Next
                HDatDisp()
            ' Materials, springs and slope restraints receive the raw text in their grid cells
            ' without Val; the arrays take it when the stage is next stored. For gravity
            ' multipliers Nrow and Ncol stay 0, so nothing is written.
            Case Else
                For Ia = 0 To Nline - 1
                    Ir = I0 + Ia
                    If Ir > Nrow Then Exit For
                    Items = Lines(Ia).Split(SepCol)
                    For Jf = 0 To Items.Length - 1
                        Jc = J0 + Jf
                        If Jc <= Ncol And Jc > 0 Then
                            DataGrid1(Jc, Ir).Value = Items(Jf)
                        End If
                    Next
                Next
        End Select
        ' The current cell goes back to the paste start, whose row was shifted up past any deleted
        ' rows.
        Me.DataGrid1.CurrentCell = Me.DataGrid1(Jnum, Inum)
    End Sub
    ''' <summary>
    ''' Builds the node coordinate table, labelled X and Y or R and Z under type 4; on this stage
    ''' Button3 is the bulk multiply rather than the bulk copy.
    ''' </summary>
    Private Sub PDatDisp() ' 節点データの表示
        Dim In1 As Integer
        Dim Dt As New DataTable
        Dim X1, Y1 As String

        Label1.Text = "節点データの入力"
        Label2.Text = ""
        Label3.Text = ""
        ButtonDisp(2)
        Button3.Text = "一括定数掛算"

        Dt.MinimumCapacity = Npoint
        Dt.Columns.Add("節点番号", GetType(System.String))
        If Ntype < 4 Then
            X1 = "Ｘ座標" : Y1 = "Ｙ座標"
        Else
            X1 = "Ｒ座標" : Y1 = "Ｚ座標"
        End If
        Dt.Columns.Add(X1, GetType(System.String))
        Dt.Columns.Add(Y1, GetType(System.String))

        For In1 = 1 To Npoint
            Dim Dr = Dt.NewRow()
            Dr(0) = Str(In1)
            Dr(1) = Str(X(In1))
            Dr(2) = Str(Y(In1))
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt

        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Reads every coordinate row back without deleting any; Npoint is not changed.
    ''' </summary>
    Private Sub PDatStore() ' 節点データの記憶
        Dim In1 As Integer
        For In1 = 1 To Npoint
            X(In1) = Val(Dtx.Rows(In1 - 1).Item(1))
            Y(In1) = Val(Dtx.Rows(In1 - 1).Item(2))
        Next
    End Sub
    ''' <summary>
    ''' Builds the slope restraint table of node number and angle in degrees. Label4 is cleared,
    ''' removing any note SpDatDisp left there.
    ''' </summary>
    Private Sub SDatDisp() ' 傾斜拘束データの表示
        Dim I As Integer
        Dim Dt As New DataTable

        Label1.Text = "傾斜拘束節点データの入力"
        Label4.Text = ""
        Label2.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = Nslope
        Dt.Columns.Add("傾斜拘束番号", GetType(System.String))
        Dt.Columns.Add("節点番号", GetType(System.String))
        Dt.Columns.Add("傾斜角度(°)", GetType(System.String))

        For I = 1 To Nslope
            Dim Dr = Dt.NewRow()
            Dr(0) = Str(I)
            Dr(1) = Str(Nsrest(I))
            Dr(2) = Str(SAngle(I))
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Parses slope restraint rows and drops rows with a negative node number, keeping order;
    ''' Nslope and Nslopeb both become the surviving count.
    ''' </summary>
    Private Sub SDatStore() ' 傾斜拘束データの記憶
        Dim I, N1 As Integer
        N1 = 0
        For I = 1 To Nslope
            Nsrest(I) = Val(Dtx.Rows(I - 1).Item(1))
            If Nsrest(I) >= 0 Then N1 += 1
            SAngle(I) = Val(Dtx.Rows(I - 1).Item(2))
        Next
        If N1 < Nslope Then  ' ゼロ要素は削除
            ' Copies taken before the ReDim below, which clears Nsrest and SAngle.
            Dim NS(Nslope) As Integer, SA(Nslope) As Single
            For I = 1 To Nslope
                NS(I) = Nsrest(I)
                SA(I) = SAngle(I)
            Next
            ReDim Nsrest(N1), SAngle(N1)

            N1 = 0
            For I = 1 To Nslope
                If NS(I) >= 0 Then
                    N1 += 1
                    Nsrest(N1) = NS(I)
                    SAngle(N1) = SA(I)
                End If
            Next
            Nslopeb = N1
            Nslope = N1
        End If
    End Sub
    ''' <summary>
    ''' Builds the spring table. Type 3 has one node column, other types two, given by NC.
    ''' Stiffness/force pair ID10 sits at columns J5 = 2 × ID10 + NC - 1 and J5 + 1: with NC = 2 the
    ''' pairs are at 3-4 and 5-6, and with NC = 1 at 2-3, 4-5 and 6-7. The header lists give three
    ''' pairs under type 3 and two otherwise, which the Ndim pairs filled below must match.
    ''' </summary>
    Private Sub SpDatDisp() ' バネ支持データの表示
        Dim SP1 As String
        Dim In1, NC, ID10, J5 As Integer
        Dim Dt As New DataTable

        Label1.Text = "バネ支持データの入力"
        SP1 = "節点間バネの場合、節点番号1と節点番号2を入力し、"
        ' SP1 is reused: first as the note for springs between two nodes, then as the
        ' constant-and-force explanation, and finally as the name of the column whose -1 deletes a
        ' row. Label4 is not set under type 3.
        Select Case Ntype
            Case 3
                SP1 = "［Ｋz等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = SP1 & "   ［Ｆsz等］初期バネ力（正方向の力）"
                SP1 = "節点番号"
            Case 4
                Label4.Text = SP1 & "バネ物性はＫrとＦsrに入力（節点番号1基準）。"
                SP1 = "［Ｋr等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = SP1 & "   ［Ｆsr等］初期バネ力（正方向の力）"
                SP1 = "節点番号1"
            Case Else
                Label4.Text = SP1 & "バネ物性はＫxとＦsxに入力（節点番号1基準）。"
                SP1 = "［Ｋx等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = SP1 & "   ［Ｆsx等］初期バネ力（正方向の力）"
                SP1 = "節点番号1"
        End Select
        Label3.Text = SP1 & "に-1を入力すると、その行を削除・前詰めします。"

        ButtonDisp(2)
        Button3.Text = "一括コピー"

        Dt.MinimumCapacity = Nspring
        Dt.Columns.Add("No.", GetType(System.String))
        If Ntype = 3 Then
            Dt.Columns.Add("節点番号", GetType(System.String))
            NC = 1
        Else
            Dt.Columns.Add("節点番号1", GetType(System.String))
            Dt.Columns.Add("節点番号2", GetType(System.String))
            NC = 2
        End If
        Select Case Ntype
            Case 3
                Dt.Columns.Add("Ｋz", GetType(System.String))
                Dt.Columns.Add("Ｆsz", GetType(System.String))
                Dt.Columns.Add("Ｋxr", GetType(System.String))
                Dt.Columns.Add("Ｆsxr", GetType(System.String))
                Dt.Columns.Add("Ｋyr", GetType(System.String))
                Dt.Columns.Add("Ｆsyr", GetType(System.String))
            Case 4
                Dt.Columns.Add("Ｋr", GetType(System.String))
                Dt.Columns.Add("Ｆsr", GetType(System.String))
                Dt.Columns.Add("Ｋz", GetType(System.String))
                Dt.Columns.Add("Ｆsz", GetType(System.String))
            Case Else
                Dt.Columns.Add("Ｋx", GetType(System.String))
                Dt.Columns.Add("Ｆsx", GetType(System.String))
                Dt.Columns.Add("Ｋy", GetType(System.String))
                Dt.Columns.Add("Ｆsy", GetType(System.String))
        End Select

        For In1 = 1 To Nspring
            Dim Dr = Dt.NewRow()
            Dr(0) = Str(In1)
            For ID10 = 1 To NC
                Dr(ID10) = Str(KPspring(In1, ID10))
            Next
            For ID10 = 1 To Ndim
                J5 = 2 * ID10 + NC - 1
                Dr(J5) = Str(Cspring(In1, ID10))
                Dr(J5 + 1) = Str(Fspring(In1, ID10))
            Next
            Dt.Rows.Add(Dr)
        Next
        Dtx.Columns.Clear()
        Dtx = Dt
        Me.DataGrid1.DataSource = Dtx
        Me.DataGrid1.FirstDisplayedScrollingRowIndex = Inum
        Me.DataGrid1.FirstDisplayedScrollingColumnIndex = Jnum
    End Sub
    ''' <summary>
    ''' Parses spring rows with the same column layout and drops rows whose first node is negative.
    ''' Under type 3 only one node column is read, so KPspring(, 2) keeps its previous value. The
    ''' compaction moves two node slots and Ndim pairs into arrays resized to two nodes and three
    ''' directions, which requires Ndim to be at most 3.
    ''' </summary>
    Private Sub SpDatStore() ' バネ支持データの記憶
        Dim In1, NC, ID10, J5 As Integer
        Dim N0 As Integer
        If Ntype = 3 Then
            NC = 1
        Else
            NC = 2
        End If
        N0 = 0
        For In1 = 1 To Nspring
            Dim I0 As Integer = In1 - 1
            For ID10 = 1 To NC
                KPspring(In1, ID10) = Val(Dtx.Rows(I0).Item(ID10))
            Next
            If KPspring(In1, 1) >= 0 Then N0 += 1
            For ID10 = 1 To Ndim
                J5 = 2 * ID10 + NC - 1
                Cspring(In1, ID10) = Val(Dtx.Rows(I0).Item(J5))
                Fspring(In1, ID10) = Val(Dtx.Rows(I0).Item(J5 + 1))
            Next
        Next
        If N0 < Nspring Then  ' 節点番号-1のデータは削除
            Dim Ks(Nspring, 2) As Integer
            Dim Kb(Nspring, 3) As Single, Fb(Nspring, 3) As Single
            For In1 = 1 To Nspring
                For J5 = 1 To 2
                    Ks(In1, J5) = KPspring(In1, J5)
                Next
                For J5 = 1 To Ndim
                    Kb(In1, J5) = Cspring(In1, J5)
                    Fb(In1, J5) = Fspring(In1, J5)
                Next
            Next
            ReDim KPspring(N0, 2), Cspring(N0, 3), Fspring(N0, 3)
            N0 = 0
            For In1 = 1 To Nspring
                If Ks(In1, 1) >= 0 Then
                    N0 += 1
                    For J5 = 1 To 2
                        KPspring(N0, J5) = Ks(In1, J5)
                    Next
                    For J5 = 1 To Ndim
                        Cspring(N0, J5) = Kb(In1, J5)
                        Fspring(N0, J5) = Fb(In1, J5)
                    Next
                End If
            Next
            Nspringb = N0 : Nspring = N0
        End If
        ' SpringCheck2 runs after every store for types other than 3, whether or not rows were
        ' deleted.
        If Ntype <> 3 Then SpringCheck2()
    End Sub
    ''' <summary>
    ''' Moves to the next input stage. The grid is stored only when Kchange is set, so an untouched
    ''' grid is never parsed again. The loop then skips stages with nothing to edit: nodes when
    ''' Koption(3) is 0, and restraints, loads, springs and slope restraints when their count is 0.
    ''' Materials are always shown, and gravity only when KindGrav is nonzero. Example: from
    ''' materials with Nforce = 0, NforceA = 0 and Nsurf = 2, the loop passes stages 4 and 5 and
    ''' stops on 6.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Itr As Integer

        If Kchange > 0 Then
            Select Case KStage
                Case 0 : EDatStore()
                Case 1 : PDatStore()
                Case 2 : BDatStore()
                Case 3 : MDatStore()
                Case 4 : FDatStore()
                Case 5 : FADatStore()
                Case 6 : HDatStore()
                Case 7 : SpDatStore()
                Case 8 : SDatStore()
                Case 9 : GDatStore()
            End Select
        End If

        KStage += 1
        ' When gravity is skipped the loop leaves KStage at 10, which opens FEM2Dat1 below; stage
        ' 10 reached straight from 9 skips the loop.
        If KStage < 10 Then
            Itr = 0
            Do
                Select Case KStage
                    Case 1 ' 節点座標
                        If Koption(3) = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 2 ' 拘束条件
                        If Nbound = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 3 ' 材料
                        Itr = 1
                    Case 4 ' 節点荷重
                        If Nforce = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 5 ' 座標位置荷重
                        If NforceA = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 6 ' 表面分布荷重
                        If Nsurf = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 7 ' バネ支持データ
                        If Nspring = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 8 ' 傾斜拘束データ
                        If Nslope = 0 Then
                            KStage += 1
                        Else
                            Itr = 1
                        End If
                    Case 9   ' 自重倍率データ
                        If KindGrav = 0 Then
                            KStage += 1
                        End If
                        Itr = 1
                End Select
            Loop Until Itr = 1
        End If

        ' A new stage starts scrolled to the top-left and marked unchanged.
        Inum = 0
        Jnum = 0
        Kchange = 0
        Select Case KStage
            Case 1 : PDatDisp()
            Case 2 : BDatDisp()
            Case 3 : MDatDisp()
            Case 4 : FDatDisp()
            Case 5 : FADatDisp()
            Case 6 : HDatDisp()
            Case 7 : SpDatDisp()
            Case 8 : SDatDisp()
            Case 9 : GDatDisp()
            Case 10
                Dim NewForm As New FEM2Dat1 ' 入力終了
                NewForm.Show()
                Me.Close()
        End Select
    End Sub
    ''' <summary>
    ''' Returns to FEM2Dat1 without storing, so cell edits made since the last store, paste or bulk
    ''' edit are not written to the arrays.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim NewForm As New FEM2Dat1 ' 戻る
        NewForm.Show()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Bulk edit for the current stage: on the node grid it multiplies every coordinate by one
    ''' factor; on the restraint, load, spring and slope stages it copies one row's values into a
    ''' range of rows. The grid is stored first, so NumM is the row count after any deletion.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Kj(3) As Integer
        Dim StrB, StrM, Str1, StrC, StrD, StrE, StrI As String
        Dim NumM, If1, Itr, KM, Nstart, Nend As Integer
        Dim VX As Single

        StrB = ""
        StrE = "データ入力が間違っています！"
        StrD = vbCrLf : Itr = 0
        Select Case KStage
            Case 1 ' 節点座標の一括掛算処理
                PDatStore()
            Case 2
                BDatStore() : StrB = "拘束番号" : NumM = Nbound
            Case 4
                FDatStore() : StrB = "荷重番号" : NumM = Nforce
            Case 5
                FADatStore() : StrB = "荷重番号" : NumM = NforceA
            Case 6
                HDatStore() : StrB = "荷重番号" : NumM = Nsurf
            Case 7
                SpDatStore() : StrB = "バネ支持番号" : NumM = Nspring
            Case 8
                SDatStore() : StrB = "傾斜拘束番号" : NumM = Nslope
        End Select

        If KStage = 1 Then
            Str1 = "座標値に一括掛算する定数値を入力してください。"
            Try
                StrI = InputBox(Str1, "一括定数掛算", , -1, -1)
                ' Cancel and an empty answer both give ""; a factor that Val reads as 0 also
                ' leaves the coordinates unchanged. These three returns skip the redisplay at
                ' LAST.
                If StrI = "" Then Exit Sub
                VX = Val(StrI)
            Catch
                Exit Sub
            End Try
            If VX = 0 Then Exit Sub
            For If1 = 1 To Npoint
                X(If1) = VX * X(If1)
                Y(If1) = VX * Y(If1)
            Next
            ' Nstart = 1 makes LAST scroll back to row 0.
            Nstart = 1
        Else
            StrM = "次の３項目を入力します。"
            StrM = StrM & StrD & "  1)コピー元の" & StrB
            StrM = StrM & StrD & "  2)コピー先の開始" & StrB
            StrM = StrM & StrD & "  3)コピー先の終了" & StrB
            StrM = StrM & StrD & "先ず、コピー元の" & StrB & "を入力してください。"
            StrM = StrM & StrD & "終了させる場合は、-1を入れてください。"
            StrM = StrM & StrD
            StrC = "データをコピーしました。"
            StrC = StrC & StrD
            ' Each pass asks for a source row and the first and last target rows; once a copy has
            ' been made, the next prompt begins with the confirmation text StrC.
            Do
                If Itr = 0 Then
                    Str1 = StrM & StrD
                Else
                    Str1 = StrC & StrM
                End If
                Str1 = Str1 & StrD
                Try
                    StrI = InputBox(Str1, "一括コピー", , -1, -1)
                    If StrI = "" Then Exit Do
                    Kj(1) = Val(StrI)
                Catch
                    Exit Do
                End Try
                ' A negative source number, like an empty answer or Cancel at any of the three
                ' prompts, ends the loop and goes on to redisplay what the store and copies left.
                If Kj(1) < 0 Then Exit Do ' 終了

                Str1 = "次に、コピー先の開始" & StrB & "を入力してください。"
                Try
                    StrI = InputBox(Str1, "一括コピー", , -1, -1)
                    If StrI = "" Then Exit Do
                    Nstart = Val(StrI) : Kj(2) = Nstart
                Catch
                    Exit Do
                End Try

                Str1 = "最後に、コピー先の終了" & StrB & "を入力してください。"
                Try
                    StrI = InputBox(Str1, "一括コピー", , -1, -1)
                    If StrI = "" Then Exit Do
                    Nend = Val(StrI) : Kj(3) = Nend
                Catch
                    Exit Do
                End Try

                For If1 = 1 To 3
                    Select Case If1
                        Case 1 : KM = Kj(1)
                        Case 2 : KM = Kj(2)
                        Case 3 : KM = Kj(3)
                    End Select
                    ' Each of the three numbers must be a row number from 1 to NumM; an
                    ' out-of-range one jumps to LAST, ending the loop like the other exits.
                    If KM < 1 Or KM > NumM Then
                        MsgBox(StrE, MsgBoxStyle.OkOnly, "データエラー")
                        GoTo LAST
                    End If
                Next
                ' A reversed range also ends the loop without copying.
                If Nend < Nstart Then
                    MsgBox(StrE, MsgBoxStyle.OkOnly, "データエラー")
                    Exit Do
                End If

                ' Only value columns are copied; node numbers, coordinates and element numbers
                ' stay as they were. Example: source 2 with the range 5 to 7 on the restraint grid
                ' gives rows 5, 6 and 7 the flags and displacements of row 2.
                Select Case KStage ' データのコピー
                    Case 2
                        For If1 = Nstart To Nend
                            For KM = 1 To Ndim
                                Jdirect(If1, KM) = Jdirect(Kj(1), KM)
                                Vdirect(If1, KM) = Vdirect(Kj(1), KM)
                            Next
                        Next
                    Case 4
                        For If1 = Nstart To Nend
                            For KM = 1 To Ndim
                                Force(If1, KM) = Force(Kj(1), KM)
                            Next
                        Next
                    Case 5
                        For If1 = Nstart To Nend
                            For KM = 1 To Ndim
                                ForceA(If1, KM) = ForceA(Kj(1), KM)
                            Next
                        Next
                    Case 6
                        For If1 = Nstart To Nend
                            Pnorm(If1) = Pnorm(Kj(1))
                            If Ntype <> 3 Then
                                Ptang(If1) = Ptang(Kj(1))
                            End If
                        Next
                    Case 7
                        For If1 = Nstart To Nend
                            For KM = 1 To Ndim
                                Cspring(If1, KM) = Cspring(Kj(1), KM)
                                Fspring(If1, KM) = Fspring(Kj(1), KM)
                            Next
                        Next
                    Case 8
                        For If1 = Nstart To Nend
                            SAngle(If1) = SAngle(Kj(1))
                        Next
                End Select
                Itr = 1
            Loop
        End If
' Every path except the three early returns of the multiply prompt reaches this point, marking the
' data changed and redisplaying the stage.
LAST:
        KdataChange = 1 : Kchange = 1
        Inum = Nstart - 1 : Jnum = Me.DataGrid1.FirstDisplayedScrollingColumnIndex
        ' Example: cancelling the first copy prompt leaves Nstart at 0, so Inum = -1 and is reset
        ' to 0. On the node grid NumM stays 0, so Inum always ends as 0 there.
        If Inum < 0 Or Inum >= NumM Then Inum = 0
        Select Case KStage
            Case 1 : PDatDisp()
            Case 2 : BDatDisp()
            Case 4 : FDatDisp()
            Case 5 : FADatDisp()
            Case 6 : HDatDisp()
            Case 7 : SpDatDisp()
            Case 8 : SDatDisp()
        End Select
    End Sub
    ''' <summary>
    ''' Picks the first stage: elements when Koption(2) is positive, otherwise nodes when Koption(3)
    ''' is positive, otherwise restraints. Restraints are shown here even when Nbound is 0, unlike
    ''' in Button1's skip loop.
    ''' </summary>
    Private Sub FEM2Dat2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Koption(2) > 0 Then
            KStage = 0
            EDatDisp()             ' 要素データ
        ElseIf Koption(3) > 0 Then
            KStage = 1
            PDatDisp()             ' 節点データ
        Else
            KStage = 2
            BDatDisp()             ' 拘束データ
        End If
        Label4.Text = ""
    End Sub
    ''' <summary>
    ''' Ctrl+V runs PasteTreat; any key, paste or not, marks the grid changed so Button1 will store
    ''' it.
    ''' </summary>
    Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
        If (e.Modifiers And Keys.Control) = Keys.Control AndAlso e.KeyCode = Keys.V Then
            PasteTreat()
        End If
        KdataChange = 1 : Kchange = 1
    End Sub
    ''' <summary>
    ''' Any click on the grid is treated as a possible edit.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1 : Kchange = 1
    End Sub
    ''' <summary>
    ''' GetClipboardContent gives the selected cells as a data object whose text form is
    ''' tab-separated, which PasteTreat splits back on tabs.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click ' コピー
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click ' 貼り付け
        PasteTreat()
        KdataChange = 1 : Kchange = 1
    End Sub
    ''' <summary>
    ''' Kchange is set even when CancelTreat refused, so the next Button1 stores the grid as it
    ''' stands.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click ' 取り消し
        CancelTreat()
        KdataChange = 1 : Kchange = 1
    End Sub
End Class
