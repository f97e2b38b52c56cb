''' <summary>
''' Runs a data-entry dialog that edits one kind of finite-element input: element material numbers,
''' nodal constraints, nodal loads, surface loads, springs or sloped constraints, chosen by
''' KmouseDset. In the single-element mode (KDrawDatMod = 0), a *setCheck routine collects the
''' records that touch element KmouseElem into KDset and Ndata. A *DatDisp routine then fills Dtx
''' with those rows plus a blank row for appending, and on OK the matching *DatStore routine reads
''' Dtx back by position. In the bulk mode, a *DatDispS routine shows one row of values, and
''' *DatStoreS either appends one record per selected point, element or side (OK) or removes the
''' records on them (Button3). Because every routine reads or writes the same shared global arrays
''' and counts, each Disp/Store pair must keep the same column layout.
''' </summary>
Public Class FEM2DDraw2

    ''' <summary>
    ''' Number of existing records listed in the grid. Because the Disp routines write those rows
    ''' first, it is also the zero-based index of the blank append row in Dtx.
    ''' </summary>
    Dim Ndata As Integer
    ''' <summary>
    ''' One-based list of record indices: KDset(k) is the index into the global arrays for grid row
    ''' k-1, and index 0 is unused. It is filled by the *setCheck routines and read by both Disp and
    ''' Store.
    ''' </summary>
    Dim KDset() As Integer
    ''' <summary>
    ''' Table bound to DataGrid1, replaced by every Disp routine. The Store routines read edits back
    ''' from it by row and column position.
    ''' </summary>
    Dim Dtx As New DataTable


    ''' <summary>
    ''' Builds the constraint grid: one row per KDset entry, then a blank row. Column 0 is the
    ''' record index, column 1 is the node, and for each degree of freedom i the flag is at 2i and
    ''' the prescribed value at 2i+1. For example, with Ndim = 2 the X flag is column 2, δX column
    ''' 3, the Y flag column 4 and δY column 5.
    ''' </summary>
    Private Sub BDatDisp()
        Dim i As Integer
        Dim j As Integer
        Dim jq As Integer
        Dim Nb As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow
        Dim Acol(), Acol2() As String

        Label1.Text = "拘束節点データの入力"
        Label2.Text = "［拘束区分］0:自由   1:固定（強制変位も可）"
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Label4.Visible = True

        ' Room for the listed rows plus the blank append row.
        Dst.MinimumCapacity = Ndata + 1
        Dst.Columns.Add("拘束番号", GetType(String))
        Dst.Columns.Add("節点番号", GetType(String))

        ' Index 0 is unused. The Ntype 3 branch writes index 3, so that case needs Ndim of at
        ' least 3, while the other branches fill indices 1 and 2.
        ReDim Acol(Ndim)
        ReDim Acol2(Ndim)

        Select Case Ntype
            Case Is < 3
                Acol(1) = "X拘束"
                Acol(2) = "Y拘束"
                Acol2(1) = "δX"
                Acol2(2) = "δY"
            Case 3
                Acol(1) = "W拘束"
                Acol(2) = "θX拘束"
                Acol(3) = "θY拘束"
                Acol2(1) = "δW"
                Acol2(2) = "θX(ﾗｼﾞｱﾝ)"
                Acol2(3) = "θY(ﾗｼﾞｱﾝ)"
            Case 4
                Acol(1) = "R拘束"
                Acol(2) = "Z拘束"
                Acol2(1) = "δR"
                Acol2(2) = "δZ"
        End Select
        ' Adding the flag column and then the value column for each degree of freedom, in order,
        ' is what makes the 2i and 2i+1 positions hold.
        For i = 1 To Ndim
            Dst.Columns.Add(Acol(i), GetType(String))
            Dst.Columns.Add(Acol2(i), GetType(String))
        Next


        '  ﾃﾞｰﾀ表示
        If Ndata > 0 Then
            For j = 1 To Ndata
                Row = Dst.NewRow
                ' Nb is a record index into Nrest, Jdirect and Vdirect. Column 0 shows that index,
                ' and column 1 shows the node the record constrains.
                Nb = KDset(j)

                ' Str puts a leading blank before non-negative numbers, and Val skips that blank
                ' when BDatStore reads the cell back.
                Row(0) = Str(Nb)
                Row(1) = Str(Nrest(Nb))

                For i = 1 To Ndim
                    jq = 2 * i
                    Row(jq) = Str(Jdirect(Nb, i))
                    Row(jq + 1) = Str(Vdirect(Nb, i))
                Next

                Dst.Rows.Add(Row)
            Next
        End If

        '  空行表示
        Row = Dst.NewRow

        ' The blank row carries the number the next appended record would get. Its node stays 0
        ' unless the user types one, and BDatStore appends only when that node is positive.
        Nb = Nbound + 1

        Row(0) = Str(Nb)
        Row(1) = Str(0)

        For i = 1 To Ndim
            jq = 2 * i
            Row(jq) = Str(0)
            Row(jq + 1) = Str(0)
        Next

        Dst.Rows.Add(Row)

        ' The table is kept in Dtx so the OK handler can read the edited cells.
        Dtx = Dst
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Bulk-mode constraint grid with a single row and no record or node columns. The flag and
    ''' value for degree of freedom i therefore sit at 2(i-1) and 2(i-1)+1; with Ndim = 3 they fill
    ''' columns 0 to 5, the same positions BDatStoreS reads.
    ''' </summary>
    Private Sub BDatDispS()
        Dim i As Integer
        Dim jq As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow
        Dim Acol(), Acol2() As String

        Label1.Text = "拘束節点データの入力"
        Label2.Text = "［拘束区分］0:自由   1:固定（強制変位も可）"
        Label3.Text = ""
        Label4.Visible = False

        ' One row only: these values are applied to every selected point.
        Dst.MinimumCapacity = 1

        ReDim Acol(Ndim)
        ReDim Acol2(Ndim)

        Select Case Ntype
            Case Is < 3
                Acol(1) = "X拘束"
                Acol(2) = "Y拘束"
                Acol2(1) = "δX"
                Acol2(2) = "δY"
            Case 3
                Acol(1) = "W拘束"
                Acol(2) = "θX拘束"
                Acol(3) = "θY拘束"
                Acol2(1) = "δW"
                Acol2(2) = "θX(ﾗｼﾞｱﾝ)"
                Acol2(3) = "θY(ﾗｼﾞｱﾝ)"
            Case 4
                Acol(1) = "R拘束"
                Acol(2) = "Z拘束"
                Acol2(1) = "δR"
                Acol2(2) = "δZ"
        End Select
        For i = 1 To Ndim
            Dst.Columns.Add(Acol(i), GetType(String))
            Dst.Columns.Add(Acol2(i), GetType(String))
        Next

        ' データ表示
        Row = Dst.NewRow
        ' Starting everything at 0 means an untouched grid adds free constraints with zero
        ' prescribed values.
        For i = 1 To Ndim
            jq = 2 * (i - 1)
            Row(jq) = Str(0)
            Row(jq + 1) = Str(0)
        Next
        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Works in three passes, in order: write the edited rows back, append a record from the blank
    ''' row, then drop records whose node is negative. Typing -1 in an existing row stores -1 in
    ''' Nrest in the first pass, and the last pass removes it. Appending before compaction means a
    ''' new record is included in the survivor count.
    ''' </summary>
    Private Sub BDatStore()
        Dim j As Integer
        Dim i As Integer
        Dim jq As Integer
        Dim Nb As Integer
        Dim Nbnew As Integer
        Dim i1 As Integer

        '
        '     節点ﾃﾞｰﾀを改める
        '

        If Ndata > 0 Then
            ' Grid row j-1 belongs to record KDset(j), the order BDatDisp used. This holds only
            ' while KDset and Ndata are unchanged since display.
            For j = 1 To Ndata
                i = j - 1
                Nb = KDset(j)
                Nrest(Nb) = Val(Dtx.Rows(i)(1))
                For i1 = 1 To Ndim
                    jq = 2 * i1
                    Jdirect(Nb, i1) = Val(Dtx.Rows(i)(jq))
                    Vdirect(Nb, i1) = Val(Dtx.Rows(i)(jq + 1))
                Next
            Next
        End If

        ' Row Ndata is the blank row. Val returns 0 for text that is not a number, so a blank or
        ' non-numeric node adds nothing, and a negative node is not appended either.
        Nbnew = Val(Dtx.Rows(Ndata)(1))

        '
        '     行追加と追加節点ﾃﾞｰﾀの設定
        '

        If Nbnew > 0 Then

            ' ReDim without Preserve discards the contents, so the records are saved to temporary
            ' arrays, the arrays are reallocated one larger and the records are copied back. For
            ' example, with Nbound = 4 and node 17 entered, Nrest(5) = 17 and Nbound becomes 5.
            Dim Jdire2(,), KrestN() As Integer
            Dim Vdire2(,) As Single

            ReDim KrestN(Nbound), Jdire2(Nbound, Ndim), Vdire2(Nbound, Ndim)

            For i = 1 To Nbound
                KrestN(i) = Nrest(i)
                For j = 1 To Ndim
                    Jdire2(i, j) = Jdirect(i, j)
                    Vdire2(i, j) = Vdirect(i, j)
                Next
            Next

            Nb = Nbound + 1
            ReDim Nrest(Nb), Jdirect(Nb, Ndim), Vdirect(Nb, Ndim)

            For i = 1 To Nbound
                Nrest(i) = KrestN(i)
                For j = 1 To Ndim
                    Jdirect(i, j) = Jdire2(i, j)
                    Vdirect(i, j) = Vdire2(i, j)
                Next
            Next

            ' The new record takes its flags and values from the same 2j and 2j+1 columns of the
            ' blank row.
            Nrest(Nb) = Nbnew
            For j = 1 To Ndim
                jq = 2 * j
                Jdirect(Nb, j) = Val(Dtx.Rows(Ndata)(jq))
                Vdirect(Nb, j) = Val(Dtx.Rows(Ndata)(jq + 1))
            Next
            ' Nboundb is set equal to Nbound wherever this file changes the count.
            Nbound = Nb
            Nboundb = Nb
        End If

        '
        '     負値のﾃﾞｰﾀを削除し前詰めする
        '

        Nb = 0
        ' Only strictly negative node numbers are dropped here. A node of 0 survives, unlike
        ' BDatStoreS(1), where 0 is the removal mark.
        For i = 1 To Nbound
            If Nrest(i) >= 0 Then
                Nb = Nb + 1
            End If
        Next

        ' Arrays are rebuilt only when at least one record is negative; otherwise they are left as
        ' they are.
        If Nb < Nbound Then

            Dim Jdire2(,), KrestN() As Integer
            Dim Vdire2(,) As Single

            ReDim KrestN(Nbound), Jdire2(Nbound, Ndim), Vdire2(Nbound, Ndim)

            For i = 1 To Nbound
                KrestN(i) = Nrest(i)
                For j = 1 To Ndim
                    Jdire2(i, j) = Jdirect(i, j)
                    Vdire2(i, j) = Vdirect(i, j)
                Next
            Next
            ' The arrays shrink to the survivor count, and the survivors are copied in their
            ' original order. For example, nodes 3, -1, 8 become 3, 8 with Nbound = 2.
            ReDim Nrest(Nb), Jdirect(Nb, Ndim), Vdirect(Nb, Ndim)

            Nb = 0
            For i = 1 To Nbound
                If KrestN(i) >= 0 Then
                    Nb = Nb + 1
                    Nrest(Nb) = KrestN(i)
                    For j = 1 To Ndim
                        Jdirect(Nb, j) = Jdire2(i, j)
                        Vdirect(Nb, j) = Vdire2(i, j)
                    Next
                End If
            Next

            Nbound = Nb
            Nboundb = Nb
        End If

    End Sub

    ''' <summary>
    ''' kind 0 (OK in bulk mode) appends one constraint with the grid's values for every point whose
    ''' KAppPoint is positive. Any other kind (Button3) removes the constraints whose node is one of
    ''' those points.
    ''' </summary>
    Private Sub BDatStoreS(ByVal kind As Integer)
        Dim i, j, iz As Integer
        Dim jq As Integer
        Dim Nb As Integer
        ' Sized to Ndim with index 0 unused, matching the one-based degree-of-freedom loops.
        Dim JrestA(Ndim) As Integer
        Dim Vrest(Ndim) As Single

        If kind = 0 Then
            For j = 1 To Ndim
                jq = 2 * (j - 1)
                JrestA(j) = Val(Dtx.Rows(0)(jq))
                Vrest(j) = Val(Dtx.Rows(0)(jq + 1))
            Next

            ' The first pass only counts, to size the arrays. For example, with Nbound = 3 and
            ' points 5 and 9 flagged, iz = 5, and records 4 and 5 get nodes 5 and 9.
            iz = Nbound
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then iz = iz + 1
            Next

            Dim Jdire2(,), KrestN() As Integer
            Dim Vdire2(,) As Single

            ReDim KrestN(Nbound), Jdire2(Nbound, Ndim), Vdire2(Nbound, Ndim)

            For i = 1 To Nbound
                KrestN(i) = Nrest(i)
                For j = 1 To Ndim
                    Jdire2(i, j) = Jdirect(i, j)
                    Vdire2(i, j) = Vdirect(i, j)
                Next
            Next
            ReDim Nrest(iz), Jdirect(iz, Ndim), Vdirect(iz, Ndim)

            For i = 1 To Nbound
                Nrest(i) = KrestN(i)
                For j = 1 To Ndim
                    Jdirect(i, j) = Jdire2(i, j)
                    Vdirect(i, j) = Vdire2(i, j)
                Next
            Next

            iz = Nbound
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    iz = iz + 1
                    ' The point index itself is stored as the node number.
                    Nrest(iz) = i
                    For j = 1 To Ndim
                        Jdirect(iz, j) = JrestA(j)
                        Vdirect(iz, j) = Vrest(j)
                    Next
                End If
            Next

            Nbound = iz
            Nboundb = iz

            ' Appending does not look at existing records, so the enlarged list may hold a point
            ' twice before BoundDupCheck is called.
            Call BoundDupCheck(Nb)

        Else
            '
            '      節点を指定する場合
            '
            For i = 1 To Npoint
                ' Each record on a flagged point gets node 0 as a removal mark.
                If KAppPoint(i) > 0 Then
                    For j = 1 To Nbound
                        If i = Nrest(j) Then
                            Nrest(j) = 0
                        End If
                    Next
                End If
            Next

            ' Compacts in place, keeping nodes above 0. iz never passes i, so each copy reads a
            ' slot not yet overwritten. The arrays keep their length; only Nbound and Nboundb
            ' shrink, and slots past the new count keep their old contents.
            iz = 0
            For i = 1 To Nbound
                If Nrest(i) > 0 Then
                    iz = iz + 1
                    Nrest(iz) = Nrest(i)
                    For j = 1 To Ndim
                        Jdirect(iz, j) = Jdirect(i, j)
                        Vdirect(iz, j) = Vdirect(i, j)
                    Next
                End If
            Next

            Nbound = iz
            Nboundb = iz

        End If

    End Sub

    ''' <summary>
    ''' Lists constraint records whose node is in any of the 8 node slots of element KmouseElem. The
    ''' first pass counts them to size KDset, and the second pass fills it in ascending record
    ''' order. Exit For makes a record count once even if its node appears in more than one slot.
    ''' </summary>
    Private Sub BsetCheck()


        Dim j, i As Integer
        Dim kt As Integer

        kt = 0
        If Nbound > 0 Then
            For j = 1 To Nbound
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = Nrest(j) Then
                        kt = kt + 1
                        Exit For
                    End If
                Next
            Next
        End If

        Ndata = kt

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            kt = 0
            For j = 1 To Nbound
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = Nrest(j) Then
                        kt = kt + 1
                        KDset(kt) = j
                        Exit For
                    End If
                Next
            Next

        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' One-row grid of element number and material number. A stored material of 0 is shown as 1, so
    ''' that is the value written back if the user changes nothing.
    ''' </summary>
    Private Sub EDatDisp()
        Dim j As Integer
        Dim i As Integer
        Dim Nderta As String
        Dim Dst As New DataTable
        Dim Row As DataRow

        Nderta = ""

        Label1.Text = "要素の材料番号の入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1

        ' EDatStore reads the material back from column 1.
        Dst.Columns.Add("要素番号", GetType(String))
        Dst.Columns.Add("材料番号", GetType(String))

        Row = Dst.NewRow

        For i = 0 To 1
            Select Case i
                Case 0
                    j = KmouseElem
                    Nderta = Str(j)

                Case 1
                    j = NumMat(KmouseElem)
                    If j = 0 Then
                        j = 1
                    End If
                    Nderta = Str(j)

            End Select
            Row(i) = Nderta
        Next

        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Bulk material grid with a single column starting at 0. EDatStoreS rejects 0, so the user
    ''' must type a material number.
    ''' </summary>
    Private Sub EDatDispS()

        Dim Dst As New DataTable
        Dim Row As DataRow

        Label1.Text = "要素の材料番号の入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1

        Dst.Columns.Add("材料番号", GetType(String))

        Row = Dst.NewRow


        Row(0) = Str(0)
        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Writes the material from row 0, column 1. A number above Nmat grows DataMat through MDatSet2
    ''' so the new material has a row, and then raises Nmat. For example, with Nmat = 2 and 4
    ''' entered, rows 3 and 4 are added as zeros and Nmat becomes 4.
    ''' </summary>
    Private Sub EDatStore()

        Dim ke As Integer
        Dim nm As Integer
        '
        '     要素ﾃﾞｰﾀを改める
        '

        ke = KmouseElem

        NumMat(ke) = Val(Dtx.Rows(0)(1))

        If NumMat(ke) > Nmat Then
            nm = NumMat(ke)
            Call MDatSet2(Mprop, Nmat, nm)
            Nmat = nm
        End If

    End Sub

    ''' <summary>
    ''' kh returns 0 on success or -1 when the material is 0. On -1, Button1 exits without closing,
    ''' and the selection in KdrawElem is left in place for another try.
    ''' </summary>
    Private Sub EDatStoreS(ByRef kh As Integer)
        Dim i As Integer
        Dim msg As String
        Dim m As Integer

        m = Val(Dtx.Rows(0)(0))

        kh = 0

        If m = 0 Then
            msg = "材料番号が間違っています！"
            MsgBox(msg, , "入力エラー")
            kh = -1
            Exit Sub
        End If

        ' Selected elements get material m. In the same loop KdrawElem is restored from
        ' KdrawElemOld for every element, clearing the selection.
        For i = 1 To Nelem
            If KdrawElem(i) > 0 Then
                NumMat(i) = m
            End If
            KdrawElem(i) = KdrawElemOld(i)
        Next

        ' Same DataMat growth as EDatStore, using the bulk value.
        If m > Nmat Then
            Call MDatSet2(Mprop, Nmat, m)
            Nmat = m
        End If

    End Sub

    ''' <summary>
    ''' Nodal-load grid: column 0 is the record index, column 1 the node, and columns 2 to Ndim+1
    ''' the components, so column i shows Force(Np, i-1). With Ndim = 2, the first component is
    ''' column 2 and the second column 3. Unlike constraints, the values are not interleaved with
    ''' flags.
    ''' </summary>
    Private Sub FDatDisp()
        Dim j As Integer
        Dim i As Integer
        Dim Np As Integer
        Dim buf As String
        Dim Dst As New DataTable
        Dim Row As DataRow

        '  見出しを変更

        Label1.Text = "節点荷重ﾃﾞｰﾀの入力"
        Label2.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
        Label4.Visible = True

        Dst.MinimumCapacity = Ndata + 1
        Dst.Columns.Add("荷重番号", GetType(String))
        Dst.Columns.Add("節点番号", GetType(String))
        Select Case Ntype
            Case Is < 3
                Dst.Columns.Add("X方向荷重", GetType(String))
                Dst.Columns.Add("Y方向荷重", GetType(String))
            Case 3
                Dst.Columns.Add("W方向荷重", GetType(String))
                Dst.Columns.Add("θXﾓｰﾒﾝﾄ", GetType(String))
                Dst.Columns.Add("θYﾓｰﾒﾝﾄ", GetType(String))
            Case 4
                Dst.Columns.Add("R方向荷重", GetType(String))
                Dst.Columns.Add("Z方向荷重", GetType(String))
        End Select

        '  ﾃﾞｰﾀ表示
        If Ndata > 0 Then
            For j = 1 To Ndata
                Row = Dst.NewRow
                Np = KDset(j)

                ' Column 0 and column 1 come from the record, and every later column is a load
                ' component.
                For i = 0 To Ndim + 1
                    Select Case i
                        Case 0
                            buf = Str(Np)
                        Case 1
                            buf = Str(KPforce(Np))
                        Case Else
                            buf = Str(Force(Np, i - 1))
                    End Select
                    Row(i) = buf
                Next

                Dst.Rows.Add(Row)
            Next
        End If

        '  空行表示
        Row = Dst.NewRow

        ' The blank row is numbered Nforce+1 with all other fields 0, so nothing is appended
        ' unless a node is typed.
        Np = Nforce + 1

        For i = 0 To Ndim + 1

            If i = 0 Then
                buf = Str(Np)
            Else
                buf = Str(0)
            End If
            Row(i) = buf

        Next

        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Bulk load grid with one row of Ndim components in columns 0 to Ndim-1, read back by
    ''' FDatStoreS as column j-1.
    ''' </summary>
    Private Sub FDatDispS()
        Dim i As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow

        '  見出しを変更

        Label1.Text = "節点荷重ﾃﾞｰﾀの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1
        Select Case Ntype
            Case Is < 3
                Dst.Columns.Add("X方向荷重", GetType(String))
                Dst.Columns.Add("Y方向荷重", GetType(String))
            Case 3
                Dst.Columns.Add("W方向荷重", GetType(String))
                Dst.Columns.Add("θXﾓｰﾒﾝﾄ", GetType(String))
                Dst.Columns.Add("θYﾓｰﾒﾝﾄ", GetType(String))
            Case 4
                Dst.Columns.Add("R方向荷重", GetType(String))
                Dst.Columns.Add("Z方向荷重", GetType(String))
        End Select


        Row = Dst.NewRow
        For i = 0 To Ndim - 1
            Row(i) = Str(0)
        Next
        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Follows the same three passes as BDatStore on KPforce and Force: update, append from the
    ''' blank row, drop negative nodes. Nforceb is kept equal to Nforce.
    ''' </summary>
    Private Sub FDatStore()
        Dim i As Integer
        Dim j As Integer
        Dim Np As Integer
        Dim Npin As Integer
        Dim Npnew As Integer
        Dim j1 As Integer


        '
        '     荷重ﾃﾞｰﾀを改める
        '

        If Ndata > 0 Then
            For j = 1 To Ndata
                i = j - 1
                ' Grid row j-1 maps to load record KDset(j), as laid out by FDatDisp.
                Np = KDset(j)
                KPforce(Np) = Val(Dtx.Rows(i)(1))
                For j1 = 1 To Ndim
                    ' Component j1 is read from column j1+1, the inverse of FDatDisp's i-1
                    ' mapping.
                    Force(Np, j1) = Val(Dtx.Rows(i)(j1 + 1))
                Next
            Next
        End If

        ' The node in the blank row decides whether a load is appended; 0 or a negative value
        ' appends nothing.
        Npin = Val(Dtx.Rows(Ndata)(1))

        If Npin > 0 Then

            Dim KPN() As Integer
            Dim ForceO(,) As Single

            ' The contents are saved before ReDim clears them. For example, with Nforce = 6 and
            ' node 12 entered, record 7 gets node 12 and the blank row's components.
            ReDim KPN(Nforce), ForceO(Nforce, Ndim)

            For i = 1 To Nforce
                KPN(i) = KPforce(i)
                For j = 1 To Ndim
                    ForceO(i, j) = Force(i, j)
                Next
            Next

            Npnew = Nforce + 1
            ReDim KPforce(Npnew), Force(Npnew, Ndim)

            For i = 1 To Nforce
                KPforce(i) = KPN(i)
                For j = 1 To Ndim
                    Force(i, j) = ForceO(i, j)
                Next
            Next

            KPforce(Npnew) = Npin
            For j1 = 1 To Ndim
                Force(Npnew, j1) = Val(Dtx.Rows(Ndata)(j1 + 1))
            Next
            Nforceb = Npnew
            Nforce = Npnew

        End If

        '
        '     負値ﾃﾞｰﾀを削除し前詰めする
        '


        Npnew = 0
        ' Counts loads whose node is not negative. A -1 typed into an existing row in the first
        ' pass is what gets removed here.
        For i = 1 To Nforce
            If KPforce(i) >= 0 Then
                Npnew = Npnew + 1
            End If
        Next

        If Npnew < Nforce Then

            Dim KPN() As Integer
            Dim ForceO(,) As Single

            ReDim KPN(Nforce), ForceO(Nforce, Ndim)
            For i = 1 To Nforce
                KPN(i) = KPforce(i)
                For j = 1 To Ndim
                    ForceO(i, j) = Force(i, j)
                Next
            Next

            ' The arrays shrink to the survivor count, and the survivors are copied back in their
            ' original order.
            ReDim KPforce(Npnew), Force(Npnew, Ndim)
            Npnew = 0
            For i = 1 To Nforce
                If KPN(i) >= 0 Then
                    Npnew = Npnew + 1
                    KPforce(Npnew) = KPN(i)
                    For j = 1 To Ndim
                        Force(Npnew, j) = ForceO(i, j)
                    Next
                End If
            Next

            Nforceb = Npnew
            Nforce = Npnew
        End If

    End Sub

    ''' <summary>
    ''' Mirrors BDatStoreS for loads. kind 0 appends the grid's components, read from columns 0 to
    ''' Ndim-1, for every flagged point and then calls ForceDupCheck. Any other kind zeroes the node
    ''' of loads on flagged points and compacts in place, keeping nodes above 0.
    ''' </summary>
    Private Sub FDatStoreS(ByVal kind As Integer)
        Dim i, j, iz As Integer
        Dim Np As Integer
        Dim Forcei(Ndim) As Single

        If kind = 0 Then
            For j = 1 To Ndim
                Forcei(j) = Val(Dtx.Rows(0)(j - 1))
            Next

            iz = Nforce
            For i = 1 To Npoint
                ' A counting pass sizes the arrays: Nforce plus the number of flagged points.
                If KAppPoint(i) > 0 Then iz = iz + 1
            Next

            Dim KPN() As Integer
            Dim ForceO(,) As Single

            ReDim KPN(Nforce), ForceO(Nforce, Ndim)
            For i = 1 To Nforce
                KPN(i) = KPforce(i)
                For j = 1 To Ndim
                    ForceO(i, j) = Force(i, j)
                Next
            Next

            ReDim KPforce(iz), Force(iz, Ndim)
            For i = 1 To Nforce
                KPforce(i) = KPN(i)
                For j = 1 To Ndim
                    Force(i, j) = ForceO(i, j)
                Next
            Next

            iz = Nforce
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    iz = iz + 1
                    ' The point index is stored as the load's node.
                    KPforce(iz) = i
                    For j = 1 To Ndim
                        Force(iz, j) = Forcei(j)
                    Next
                End If
            Next

            Nforceb = iz
            Nforce = iz

            Call ForceDupCheck(Np)

        Else
            '
            '      節点を指定する場合
            '
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    For j = 1 To Nforce
                        If i = KPforce(j) Then
                            ' Node 0 marks the load for removal by the compaction below.
                            KPforce(j) = 0
                        End If
                    Next
                End If
            Next

            iz = 0
            ' In-place compaction, safe because iz never passes i. The array length is unchanged;
            ' only the counts shrink.
            For i = 1 To Nforce
                If KPforce(i) > 0 Then
                    iz = iz + 1
                    KPforce(iz) = KPforce(i)
                    For j = 1 To Ndim
                        Force(iz, j) = Force(i, j)
                    Next
                End If
            Next
            Nforceb = iz
            Nforce = iz

        End If


    End Sub

    ''' <summary>
    ''' Lists load records whose node is one of the 8 node slots of KmouseElem, counting first to
    ''' size KDset and then filling it.
    ''' </summary>
    Private Sub FsetCheck()

        Dim j, i As Integer
        Dim kt As Integer

        kt = 0
        If Nforce > 0 Then
            For j = 1 To Nforce
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = KPforce(j) Then
                        kt = kt + 1
                        Exit For
                    End If
                Next
            Next
        End If

        Ndata = kt

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            kt = 0
            For j = 1 To Nforce
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = KPforce(j) Then
                        kt = kt + 1
                        KDset(kt) = j
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Surface-load grid with two layouts. For Ntype 3, a record is keyed by element: number,
    ''' element, normal load (Nd = 2). Otherwise it lists the three nodes of a side, then the normal
    ''' and tangential loads (Nd = 5). Column 2 therefore means the normal load in the element
    ''' layout but the second node in the side layout.
    ''' </summary>
    Private Sub HDatDisp()
        Dim i As Integer
        Dim Nderta As String
        Dim Nd As Integer
        Dim Ns As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow

        Nderta = ""

        '  見出しを変更

        Label1.Text = "表面分布荷重データの入力"
        Label2.Text = "［辺の節点順］要素を左側に見る順序"
        ' The delete hint names the key column, which is the field HDatStore tests for a negative
        ' value.
        If Ntype = 3 Then
            Label3.Text = "要素番号に-1を入力すると、その行を削除・前詰めします。"
        Else
            Label3.Text = "節点1 番号に-1を入力すると、その行を削除・前詰めします。"
        End If
        Label4.Visible = True

        Dst.MinimumCapacity = Ndata + 1

        Dst.Columns.Add("荷重番号", GetType(String))
        If Ntype = 3 Then
            Nd = 2
            Dst.Columns.Add("要素番号", GetType(String))
            Dst.Columns.Add("垂直分布荷重", GetType(String))
        Else
            Nd = 5
            Dst.Columns.Add("節点1 番号", GetType(String))
            Dst.Columns.Add("節点2 番号", GetType(String))
            Dst.Columns.Add("節点3 番号", GetType(String))
            Dst.Columns.Add("垂直分布荷重", GetType(String))
            Dst.Columns.Add("接線分布荷重", GetType(String))
        End If

        '  ﾃﾞｰﾀ表示
        Dim k As Integer
        If Ndata > 0 Then
            For k = 1 To Ndata
                Ns = KDset(k)
                Row = Dst.NewRow

                For i = 0 To Nd
                    Select Case i
                        Case 0
                            Nderta = Str(Ns)
                        Case 1
                            Nderta = Str(KPsurf(Ns, 1))
                        Case 2
                            If Ntype = 3 Then
                                Nderta = Str(Pnorm(Ns))
                            Else
                                Nderta = Str(KPsurf(Ns, 2))
                            End If
                        Case 3
                            Nderta = Str(KPsurf(Ns, 3))
                        Case 4
                            Nderta = Str(Pnorm(Ns))
                        Case 5
                            Nderta = Str(Ptang(Ns))
                    End Select

                    Row(i) = Nderta
                Next

                Dst.Rows.Add(Row)
            Next
        End If


        '  空行表示
        Row = Dst.NewRow

        ' The blank row is numbered Nsurf+1. Its key stays 0 unless the user types one.
        Ns = Nsurf + 1

        For i = 0 To Nd

            If i = 0 Then
                Nderta = Str(Ns)
            Else
                Nderta = Str(0)
            End If
            Row(i) = Nderta

        Next

        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Bulk surface-load grid: one normal-load column for Ntype 3, or normal and tangential columns
    ''' otherwise. Nd is the last column index.
    ''' </summary>
    Private Sub HDatDispS()
        Dim i As Integer
        Dim Nd As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow

        '  見出しを変更
        Label1.Text = "表面分布荷重データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1

        If Ntype = 3 Then
            Nd = 0
            Dst.Columns.Add("垂直分布荷重", GetType(String))
        Else
            Nd = 1
            Dst.Columns.Add("垂直分布荷重", GetType(String))
            Dst.Columns.Add("接線分布荷重", GetType(String))
        End If

        Row = Dst.NewRow

        For i = 0 To Nd
            Row(i) = Str(0)
        Next
        Dst.Rows.Add(Row)


        Dtx = Dst
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Follows the same three passes as the other Store routines on KPsurf, Pnorm and Ptang. The
    ''' key for both append and deletion is KPsurf(,1), which is the element number for Ntype 3 and
    ''' the first node otherwise.
    ''' </summary>
    Private Sub HDatStore()
        Dim i As Integer
        Dim j As Integer
        Dim Nd As Integer
        Dim Ns As Integer
        Dim Ndnew As Integer
        Dim j1 As Integer
        Dim cellText As String


        '
        '     荷重ﾃﾞｰﾀを改める
        '

        If Ntype = 3 Then
            Nd = 2
        Else
            Nd = 5
        End If
        If Ndata > 0 Then
            For j = 1 To Ndata
                i = j - 1
                Ns = KDset(j)
                ' The column-to-array mapping here is the inverse of the Select in HDatDisp and
                ' must stay in step with it.
                For j1 = 1 To Nd
                    cellText = Dtx.Rows(i)(j1)
                    Select Case j1
                        Case 1
                            KPsurf(Ns, 1) = Val(cellText)
                        Case 2
                            If Ntype = 3 Then
                                Pnorm(Ns) = Val(cellText)
                            Else
                                KPsurf(Ns, 2) = Val(cellText)
                            End If
                        Case 3
                            KPsurf(Ns, 3) = Val(cellText)
                        Case 4
                            Pnorm(Ns) = Val(cellText)
                        Case 5
                            Ptang(Ns) = Val(cellText)
                    End Select
                Next
            Next
        End If

        ' Ndnew first holds the key typed in the blank row. Below it is reused as the new record
        ' index, so the key is read again from the cell in the fill loop.
        Ndnew = Val(Dtx.Rows(Ndata)(1))

        If Ndnew > 0 Then
            Dim KsurfO(,) As Integer
            Dim PnormO(), PtangO() As Single

            ' KPsurf keeps three node columns even in element mode, where only column 1 is used.
            ReDim KsurfO(Nsurf, 3), PnormO(Nsurf), PtangO(Nsurf)

            For i = 1 To Nsurf
                For j = 1 To 3
                    KsurfO(i, j) = KPsurf(i, j)
                Next
                PnormO(i) = Pnorm(i)
                PtangO(i) = Ptang(i)
            Next

            Ndnew = Nsurf + 1

            ReDim KPsurf(Ndnew, 3), Pnorm(Ndnew), Ptang(Ndnew)

            For i = 1 To Nsurf
                For j = 1 To 3
                    KPsurf(i, j) = KsurfO(i, j)
                Next
                Pnorm(i) = PnormO(i)
                Ptang(i) = PtangO(i)
            Next

            ' The new record is filled through the same column mapping as the update loop.
            For j1 = 1 To Nd

                cellText = CStr(Dtx.Rows(Ndata)(j1))

                Select Case j1

                    Case 1
                        KPsurf(Ndnew, 1) = Val(cellText)
                    Case 2
                        If Ntype = 3 Then
                            Pnorm(Ndnew) = Val(cellText)
                        Else
                            KPsurf(Ndnew, 2) = Val(cellText)
                        End If
                    Case 3
                        KPsurf(Ndnew, 3) = Val(cellText)
                    Case 4
                        Pnorm(Ndnew) = Val(cellText)
                    Case 5
                        Ptang(Ndnew) = Val(cellText)
                End Select
            Next

            Nsurfb = Ndnew
            Nsurf = Ndnew

        End If

        '
        '     負値ﾃﾞｰﾀを削除し前詰めする
        '

        Ndnew = 0
        ' Counts surface loads whose key in column 1 is not negative.
        For i = 1 To Nsurf
            If KPsurf(i, 1) >= 0 Then
                Ndnew = Ndnew + 1
            End If
        Next

        If Ndnew < Nsurf Then

            Dim KsurfO(,) As Integer
            Dim PnormO(), PtangO() As Single

            ReDim KsurfO(Nsurf, 3), PnormO(Nsurf), PtangO(Nsurf)

            For i = 1 To Nsurf
                For j = 1 To 3
                    KsurfO(i, j) = KPsurf(i, j)
                Next
                PnormO(i) = Pnorm(i)
                PtangO(i) = Ptang(i)
            Next

            ' The arrays shrink to the survivor count, and the survivors are copied in order.
            ReDim KPsurf(Ndnew, 3), Pnorm(Ndnew), Ptang(Ndnew)

            Ndnew = 0
            For i = 1 To Nsurf
                If KsurfO(i, 1) >= 0 Then
                    Ndnew = Ndnew + 1
                    For j = 1 To 3
                        KPsurf(Ndnew, j) = KsurfO(i, j)
                    Next
                    Pnorm(Ndnew) = PnormO(i)
                    Ptang(Ndnew) = PtangO(i)
                End If
            Next

            Nsurfb = Ndnew
            Nsurf = Ndnew
        End If

    End Sub

    ''' <summary>
    ''' kind 0 appends one surface load per target with the grid's values. For Ntype 3 the targets
    ''' are elements with KdrawElem &gt; 0; otherwise they are element sides j = 1 to 4 with
    ''' KAppSide(i, j) &gt; 0. Any other kind removes the loads on those targets.
    ''' </summary>
    Private Sub HDatStoreS(ByVal kind As Integer)
        Dim i, j, iz As Integer
        Dim jq As Integer
        Dim Nd As Integer
        Dim Idupl As Integer
        Dim JsurfA(3), j0, j2, i3, k2 As Integer
        Dim Ptangen(1) As Single


        If Ntype = 3 Then
            Nd = 0
        Else
            Nd = 1
        End If

        If kind = 0 Then

            ' Ptangen(0) is the normal load and, when Nd = 1, Ptangen(1) is the tangential load.
            For j = 0 To Nd
                Ptangen(j) = Val(Dtx.Rows(0)(j))
            Next

            iz = Nsurf

            ' A counting pass sizes the arrays: Nsurf plus one per selected element or side.
            If Ntype = 3 Then
                For i = 1 To Nelem
                    If KdrawElem(i) > 0 Then
                        iz = iz + 1
                    End If
                Next
            Else
                For i = 1 To Nelem
                    For j = 1 To 4
                        If KAppSide(i, j) > 0 Then iz = iz + 1
                    Next
                Next
            End If

            Dim KsurfO(,) As Integer
            Dim PnormO(), PtangO() As Single

            ReDim KsurfO(Nsurf, 3), PnormO(Nsurf), PtangO(Nsurf)

            For i = 1 To Nsurf
                For j = 1 To 3
                    KsurfO(i, j) = KPsurf(i, j)
                Next
                PnormO(i) = Pnorm(i)
                PtangO(i) = Ptang(i)
            Next

            ReDim KPsurf(iz, 3), Pnorm(iz), Ptang(iz)

            For i = 1 To Nsurf
                For j = 1 To 3
                    KPsurf(i, j) = KsurfO(i, j)
                Next
                Pnorm(i) = PnormO(i)
                Ptang(i) = PtangO(i)
            Next

            iz = Nsurf

            If Ntype = 3 Then
                For i = 1 To Nelem
                    If KdrawElem(i) > 0 Then
                        iz = iz + 1
                        KPsurf(iz, 1) = i
                        Pnorm(iz) = Ptangen(0)
                    End If
                    ' The selection is restored from KdrawElemOld for every element during the
                    ' same scan.
                    KdrawElem(i) = KdrawElemOld(i)
                Next
            Else

                For i = 1 To Nelem
                    For j = 1 To 4
                        If KAppSide(i, j) > 0 Then
                            iz = iz + 1
                            ' Side j takes node slots 2j-1, 2j and 2j+1, with 9 wrapping to 1. For
                            ' example, side 1 uses slots 1, 2, 3 and side 4 uses 7, 8, 1, so the
                            ' middle entry of every side is an even slot.
                            jq = 2 * j - 1
                            KPsurf(iz, 1) = NNelem(i, jq)
                            jq = jq + 1
                            KPsurf(iz, 2) = NNelem(i, jq)
                            jq = jq + 1
                            If jq > 8 Then jq = 1
                            KPsurf(iz, 3) = NNelem(i, jq)
                            Pnorm(iz) = Ptangen(0)
                            Ptang(iz) = Ptangen(1)
                        End If
                    Next
                Next
            End If

            Nsurfb = iz
            Nsurf = iz

            ' Appending does not check existing records before HLoadDupCheck is called.
            Call HLoadDupCheck(Idupl)

        Else

            '
            '     辺を指定する場合
            '

            If Ntype = 3 Then
                '
                '        要素の場合
                '
                For i = 1 To Nelem
                    ' Loads whose element is selected get element 0 as a removal mark, and the
                    ' selection is restored in the same loop.
                    If KdrawElem(i) > 0 Then
                        For j = 1 To Nsurf
                            If i = KPsurf(j, 1) Then
                                KPsurf(j, 1) = 0
                            End If
                        Next
                    End If
                    KdrawElem(i) = KdrawElemOld(i)
                Next

                ' Compacts in place, keeping elements above 0. Only column 1 and Pnorm are moved,
                ' the fields the element layout uses.
                iz = 0
                For i = 1 To Nsurf
                    If KPsurf(i, 1) > 0 Then
                        iz = iz + 1
                        KPsurf(iz, 1) = KPsurf(i, 1)
                        Pnorm(iz) = Pnorm(i)
                    End If
                Next
            Else

                '
                '        辺の場合
                '
                For i = 1 To Nelem
                    For j0 = 1 To 4
                        If KAppSide(i, j0) > 0 Then
                            ' Rebuilds the selected side's three nodes with the same slot rule as
                            ' the append branch.
                            j2 = 2 * j0 - 1
                            JsurfA(1) = NNelem(i, j2)
                            j2 = j2 + 1
                            JsurfA(2) = NNelem(i, j2)
                            j2 = j2 + 1
                            If j2 > 8 Then j2 = 1
                            JsurfA(3) = NNelem(i, j2)

                            ' A load matches only if all three nodes are equal in the same order;
                            ' a side listed in reverse order is kept. A matching load is marked by
                            ' setting its second node to 0.
                            For k2 = 1 To Nsurf
                                i3 = 0
                                For j = 1 To 3
                                    If JsurfA(j) <> KPsurf(k2, j) Then
                                        i3 = 1
                                        Exit For
                                    End If
                                Next
                                If i3 = 0 Then
                                    KPsurf(k2, 2) = 0
                                End If
                            Next
                        End If
                    Next
                Next

                iz = 0
                For i = 1 To Nsurf
                    ' Survivors are kept by the second node, the field the matching step zeroed,
                    ' rather than by column 1.
                    If KPsurf(i, 2) > 0 Then
                        iz = iz + 1
                        For j = 1 To 3
                            KPsurf(iz, j) = KPsurf(i, j)
                        Next
                        Pnorm(iz) = Pnorm(i)
                        Ptang(iz) = Ptang(i)
                    End If
                Next
            End If

            Nsurfb = iz
            Nsurf = iz

        End If


    End Sub

    ''' <summary>
    ''' Lists surface loads on KmouseElem. For Ntype 3 it matches the record's element. Otherwise it
    ''' matches the record's second node against element slots 2, 4, 6 and 8, the even slots that
    ''' HDatStoreS puts in the middle of each side.
    ''' </summary>
    Private Sub HsetCheck()
        Dim j, i As Integer
        Dim kt As Integer

        kt = 0

        If Nsurf > 0 Then
            For j = 1 To Nsurf
                If Ntype = 3 Then
                    If KmouseElem = KPsurf(j, 1) Then
                        kt = kt + 1
                    End If
                Else
                    For i = 2 To 8 Step 2
                        If NNelem(KmouseElem, i) = KPsurf(j, 2) Then
                            kt = kt + 1
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

        Ndata = kt

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            kt = 0
            For j = 1 To Nsurf
                If Ntype = 3 Then
                    If KmouseElem = KPsurf(j, 1) Then
                        kt = kt + 1
                        KDset(kt) = j
                    End If
                Else
                    For i = 2 To 8 Step 2
                        If NNelem(KmouseElem, i) = KPsurf(j, 2) Then
                            kt = kt + 1
                            KDset(kt) = j
                            Exit For
                        End If
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Grows DataMat from nm1 to nm2 material rows while keeping mpropb property columns. It copies
    ''' rows 1 to nm1 out, reallocates (ReDim discards contents), and copies them back, leaving rows
    ''' nm1+1 to nm2 at zero. The copy back runs to nm1, so it needs nm2 &gt;= nm1; both callers
    ''' call it only when the new number exceeds Nmat.
    ''' </summary>
    Private Sub MDatSet2(ByVal mpropb As Integer, ByVal nm1 As Integer, ByVal nm2 As Integer)
        '     材料数が増えた時に配列添字を変更する
        '     nm1:元の材料数,nm2;変更後の材料数

        Dim Datmato(,) As Single
        Dim i, j As Integer

        ReDim Datmato(nm1, mpropb)
        For i = 1 To nm1
            For j = 1 To mpropb
                Datmato(i, j) = DataMat(i, j)
            Next
        Next

        ReDim DataMat(nm2, mpropb)
        For i = 1 To nm1
            For j = 1 To mpropb
                DataMat(i, j) = Datmato(i, j)
            Next
        Next

        Exit Sub
    End Sub

    ''' <summary>
    ''' Sloped-constraint grid: record index, node, and angle (the header says degrees), followed by
    ''' a blank row for appending.
    ''' </summary>
    Private Sub SDatDisp()
        Dim j, i As Integer
        Dim Np As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow

        '  見出しを変更

        Label1.Text = "傾斜拘束節点データの入力"
        Label5.Text = ""
        Label2.Text = ""
        Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"

        Dst.MinimumCapacity = Ndata + 1
        Dst.Columns.Add("傾斜拘束番号", GetType(String))
        Dst.Columns.Add("節点番号", GetType(String))
        Dst.Columns.Add("傾斜角度(°)", GetType(String))

        '  ﾃﾞｰﾀ表示
        If Ndata > 0 Then
            For j = 1 To Ndata
                i = KDset(j)

                ' A new DataRow is created for each record because every row added to a table must
                ' be distinct.
                Dim Row2 As DataRow = Dst.NewRow()
                Row2(0) = Str(i)
                Row2(1) = Str(Nsrest(i))
                Row2(2) = Str(SAngle(i))
                Dst.Rows.Add(Row2)
            Next
        End If

        '  空行表示
        Row = Dst.NewRow
        ' The blank row is numbered Nslope+1 with node and angle 0.
        Np = Nslope + 1

        Row(0) = Str(Np)
        Row(1) = Str(0)
        Row(2) = Str(0)

        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Bulk sloped-constraint grid with a single angle cell, read by SDatStoreS as row 0, column 0.
    ''' </summary>
    Private Sub SDatDispS()
        Dim Dst As New DataTable
        Dim Row As DataRow

        Label1.Text = "傾斜拘束節点データの入力"
        Label2.Text = ""
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1
        Dst.Columns.Add("傾斜角度(°)", GetType(String))

        Row = Dst.NewRow
        Row(0) = Str(0)
        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx
    End Sub

    ''' <summary>
    ''' Follows the same three passes as BDatStore on Nsrest and SAngle. Angles are converted with
    ''' CSng(Val()), and Nslopeb is kept equal to Nslope.
    ''' </summary>
    Private Sub SDatStore()
        Dim i As Integer
        Dim j As Integer
        Dim Nb As Integer
        Dim Nbnew As Integer

        '
        '     節点ﾃﾞｰﾀを改める
        '

        If Ndata > 0 Then
            For j = 1 To Ndata
                i = j - 1
                Nb = KDset(j)
                Nsrest(Nb) = Val(Dtx.Rows(i)(1))
                SAngle(Nb) = CSng(Val(Dtx.Rows(i)(2)))
            Next
        End If

        ' The node in the blank row decides whether a record is appended.
        Nbnew = Val(Dtx.Rows(Ndata)(1))

        '
        '     行追加と追加節点ﾃﾞｰﾀの設定
        '

        If Nbnew > 0 Then
            Dim Nso() As Integer
            Dim SAngo() As Single

            ' The records are saved before ReDim clears the arrays, then copied back with one
            ' extra slot for the new record.
            ReDim Nso(Nslope), SAngo(Nslope)

            For i = 1 To Nslope
                Nso(i) = Nsrest(i)
                SAngo(i) = SAngle(i)
            Next

            Nb = Nslope + 1
            ReDim Nsrest(Nb), SAngle(Nb)

            For i = 1 To Nslope
                Nsrest(i) = Nso(i)
                SAngle(i) = SAngo(i)
            Next

            Nsrest(Nb) = Nbnew
            SAngle(Nb) = CSng(Val(Dtx.Rows(Ndata)(2)))
            Nslope = Nb
            Nslopeb = Nb

        End If

        '
        '     負値のﾃﾞｰﾀを削除し前詰めする
        '

        Nb = 0
        ' Counts records whose node is not negative; -1 typed in an existing row is removed here.
        For i = 1 To Nslope
            If Nsrest(i) >= 0 Then
                Nb = Nb + 1
            End If
        Next

        If Nb < Nslope Then

            Dim Nso() As Integer
            Dim SAngo() As Single

            ReDim Nso(Nslope), SAngo(Nslope)

            For i = 1 To Nslope
                Nso(i) = Nsrest(i)
                SAngo(i) = SAngle(i)
            Next

            ReDim Nsrest(Nb), SAngle(Nb)

            Nb = 0
            For i = 1 To Nslope
                If Nso(i) >= 0 Then
                    Nb = Nb + 1
                    Nsrest(Nb) = Nso(i)
                    SAngle(Nb) = SAngo(i)
                End If
            Next

            Nslopeb = Nb
            Nslope = Nb
        End If

    End Sub

    ''' <summary>
    ''' kind 0 appends one sloped constraint at the grid's angle for every flagged point and then
    ''' calls SlopeDupCheck. Any other kind zeroes the node of records on flagged points and
    ''' compacts in place, keeping nodes above 0.
    ''' </summary>
    Private Sub SDatStoreS(ByVal kind As Integer)
        Dim i, j, iz As Integer
        Dim Sang As Single
        Dim Idupl As Integer

        If kind = 0 Then

            Sang = CSng(Val(Dtx.Rows(0)(0)))

            iz = Nslope
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    iz = iz + 1
                End If
            Next

            Dim Nso() As Integer
            Dim SAngo() As Single

            ReDim Nso(Nslope), SAngo(Nslope)

            For i = 1 To Nslope
                Nso(i) = Nsrest(i)
                SAngo(i) = SAngle(i)
            Next

            ReDim Nsrest(iz), SAngle(iz)

            For i = 1 To Nslope
                Nsrest(i) = Nso(i)
                SAngle(i) = SAngo(i)
            Next

            iz = Nslope
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    iz = iz + 1
                    ' The point index is stored as the node number.
                    Nsrest(iz) = i
                    SAngle(iz) = Sang
                End If
            Next

            Nslope = iz
            Nslopeb = iz

            Call SlopeDupCheck(Idupl)

        Else
            '
            '      節点を指定する場合
            '
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    For j = 1 To Nslope
                        If i = Nsrest(j) Then
                            Nsrest(j) = 0
                        End If
                    Next
                End If
            Next

            iz = 0
            ' In-place compaction, safe because iz never passes i; only the counts shrink.
            For i = 1 To Nslope
                If Nsrest(i) > 0 Then
                    iz = iz + 1
                    Nsrest(iz) = Nsrest(i)
                    SAngle(iz) = SAngle(i)
                End If
            Next

            Nslope = iz
            Nslopeb = iz

        End If

    End Sub

    ''' <summary>
    ''' Lists sloped constraints whose node is one of the 8 node slots of KmouseElem, counting first
    ''' and then filling KDset.
    ''' </summary>
    Private Sub SsetCheck()
        Dim j, i As Integer
        Dim kt As Integer

        kt = 0
        If Nslope > 0 Then
            For j = 1 To Nslope
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = Nsrest(j) Then
                        kt = kt + 1
                        Exit For
                    End If
                Next
            Next
        End If

        Ndata = kt

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            kt = 0
            For j = 1 To Nslope
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = Nsrest(j) Then
                        kt = kt + 1
                        KDset(kt) = j
                        Exit For
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Spring grid: column 0 is the record index, then Nd node columns (1 for Ntype 3, 2
    ''' otherwise), then for each degree of freedom i a stiffness at 2i+Nd-1 and an initial force at
    ''' 2i+Nd. For example, with Nd = 2 and Ndim = 2, Kx is column 3, Fsx 4, Ky 5 and Fsy 6. With Nd
    ''' = 1 and Ndim = 3, Kz is column 2 and Fsyr column 7.
    ''' </summary>
    Private Sub SpDatDisp()
        Dim i As Integer
        Dim Nderta As String
        Dim Nd As Integer
        Dim Np As Integer
        Dim kq As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow

        '  見出しを変更

        Label1.Text = "バネ支持データの入力"
        Nderta = "節点間バネの場合、節点番号1と節点番号2を入力し、"
        ' Label5 gets the between-nodes note only for Ntype other than 3. For Ntype 3 only Label2
        ' is set, so Label5 keeps the empty text set in Load.
        Select Case Ntype
            Case 3
                Nderta = "［Ｋz等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = Nderta + "   ［Ｆsz等］初期バネ力（正方向の力）"
            Case 4
                Label5.Text = Nderta + "バネ物性はＫrとＦsrに入力（節点番号1基準）。"
                Nderta = "［Ｋr等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = Nderta + "   ［Ｆsr等］初期バネ力（正方向の力）"
            Case Else
                Label5.Text = Nderta + "バネ物性はＫxとＦsxに入力（節点番号1基準）。"
                Nderta = "［Ｋx等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = Nderta + "   ［Ｆsx等］初期バネ力（正方向の力）"
        End Select

        Dst.MinimumCapacity = Ndata + 1
        Dst.Columns.Add("No.", GetType(String))
        If Ntype = 3 Then
            Label3.Text = "節点番号に-1を入力すると、その行を削除・前詰めします。"
            Dst.Columns.Add("節点番号", GetType(String))
            Nd = 1
        Else
            Label3.Text = "節点番号1に-1を入力すると、その行を削除・前詰めします。"
            Dst.Columns.Add("節点番号1", GetType(String))
            Dst.Columns.Add("節点番号2", GetType(String))
            Nd = 2
        End If
        Select Case Ntype
            Case 3
                Dst.Columns.Add("Ｋz", GetType(String))
                Dst.Columns.Add("Ｆsz", GetType(String))
                Dst.Columns.Add("Ｋxr", GetType(String))
                Dst.Columns.Add("Ｆsxr", GetType(String))
                Dst.Columns.Add("Ｋyr", GetType(String))
                Dst.Columns.Add("Ｆsyr", GetType(String))
            Case 4
                Dst.Columns.Add("Ｋr", GetType(String))
                Dst.Columns.Add("Ｆsr", GetType(String))
                Dst.Columns.Add("Ｋz", GetType(String))
                Dst.Columns.Add("Ｆsz", GetType(String))
            Case Else
                Dst.Columns.Add("Ｋx", GetType(String))
                Dst.Columns.Add("Ｆsx", GetType(String))
                Dst.Columns.Add("Ｋy", GetType(String))
                Dst.Columns.Add("Ｆsy", GetType(String))
        End Select

        '  ﾃﾞｰﾀ表示
        Dim k As Integer
        If Ndata > 0 Then
            For k = 1 To Ndata
                Row = Dst.NewRow
                Np = KDset(k)
                Row(0) = Str(Np)

                ' KPspring columns 1 to Nd map directly to grid columns 1 to Nd.
                For i = 1 To Nd
                    Row(i) = Str(KPspring(Np, i))
                Next

                For i = 1 To Ndim
                    kq = 2 * i + Nd - 1
                    Row(kq) = Str(Cspring(Np, i))
                    Row(kq + 1) = Str(Fspring(Np, i))
                Next

                Dst.Rows.Add(Row)
            Next
        End If

        '  空行表示
        Row = Dst.NewRow
        ' The blank row is numbered Nspring+1 with every other cell 0.
        Np = Nspring + 1
        Row(0) = Str(Np)

        For i = 1 To Nd
            Row(i) = Str(0)
        Next

        For i = 1 To Ndim
            kq = 2 * i + Nd - 1
            Row(kq) = Str(0)
            Row(kq + 1) = Str(0)
        Next

        Dst.Rows.Add(Row)

        Dtx = Dst
        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Bulk spring grid with no record or node columns, so the pair for degree of freedom i is at
    ''' 2(i-1) and 2(i-1)+1, the positions SpDatStoreS reads.
    ''' </summary>
    Private Sub SpDatDispS()
        Dim i As Integer
        Dim kq As Integer
        Dim Dst As New DataTable
        Dim Row As DataRow
        Dim nderta As String

        '  見出しを変更

        Label1.Text = "バネ支持データの入力"
        ' This note explains why the bulk grid has no node columns.
        Label5.Text = "節点間バネは一括入力できません。"
        Select Case Ntype
            Case 3
                nderta = "［Ｋz等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = nderta + "   ［Ｆsz等］初期バネ力（正方向の力）"
            Case 4
                nderta = "［Ｋr等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = nderta + "   ［Ｆsr等］初期バネ力（正方向の力）"
            Case Else
                nderta = "［Ｋx等］バネ定数（正方向単位変位当たりの力で負数）"
                Label2.Text = nderta + "   ［Ｆsx等］初期バネ力（正方向の力）"
        End Select
        Label3.Text = ""
        Label4.Visible = False

        Dst.MinimumCapacity = 1
        Select Case Ntype
            Case 3
                Dst.Columns.Add("Ｋz", GetType(String))
                Dst.Columns.Add("Ｆsz", GetType(String))
                Dst.Columns.Add("Ｋxr", GetType(String))
                Dst.Columns.Add("Ｆsxr", GetType(String))
                Dst.Columns.Add("Ｋyr", GetType(String))
                Dst.Columns.Add("Ｆsyr", GetType(String))
            Case 4
                Dst.Columns.Add("Ｋr", GetType(String))
                Dst.Columns.Add("Ｆsr", GetType(String))
                Dst.Columns.Add("Ｋz", GetType(String))
                Dst.Columns.Add("Ｆsz", GetType(String))
            Case Else
                Dst.Columns.Add("Ｋx", GetType(String))
                Dst.Columns.Add("Ｆsx", GetType(String))
                Dst.Columns.Add("Ｋy", GetType(String))
                Dst.Columns.Add("Ｆsy", GetType(String))
        End Select

        Row = Dst.NewRow

        For i = 1 To Ndim
            kq = 2 * (i - 1)
            Row(kq) = Str(0)
            Row(kq + 1) = Str(0)
        Next

        Dst.Rows.Add(Row)

        Dtx = Dst

        DataGrid1.DataSource = Dtx

    End Sub

    ''' <summary>
    ''' Follows the same three passes as the other Store routines on KPspring, Cspring and Fspring,
    ''' with m equal to the number of node columns (Nd in SpDatDisp). KPspring has two node columns
    ''' and Cspring and Fspring have three component columns, fixed widths that every resize here
    ''' keeps.
    ''' </summary>
    Private Sub SpDatStore()
        Dim j As Integer
        Dim i As Integer
        Dim m As Integer
        Dim kq As Integer
        Dim Np As Integer
        Dim Npin As Integer
        Dim Npnew As Integer
        Dim j1 As Integer

        '
        '     バネﾃﾞｰﾀを改める
        '

        If Ntype = 3 Then
            m = 1
        Else
            m = 2
        End If
        If Ndata > 0 Then
            For j = 1 To Ndata
                i = j - 1
                Np = KDset(j)
                For j1 = 1 To m
                    KPspring(Np, j1) = Val(Dtx.Rows(i)(j1))
                Next
                For j1 = 1 To Ndim
                    ' The same 2j1+m-1 offset as SpDatDisp; with m = 2 and j1 = 1 this is column
                    ' 3.
                    kq = 2 * j1 + m - 1
                    Cspring(Np, j1) = Val(Dtx.Rows(i)(kq))
                    Fspring(Np, j1) = Val(Dtx.Rows(i)(kq + 1))
                Next
            Next
        End If

        ' Node 1 in the last row decides whether a new spring is appended; node 2, where the grid
        ' has it, is read only when it is.
        Npin = Val(Dtx.Rows(Ndata)(1))

        If Npin > 0 Then
            Dim KPspo(,) As Integer
            Dim CspringO(,), Fspro(,) As Single

            ' Temporary arrays use the same fixed widths as the globals so every column survives
            ' the reallocation.
            ReDim KPspo(Nspring, 2), CspringO(Nspring, 3), Fspro(Nspring, 3)

            For i = 1 To Nspring
                For j = 1 To 2
                    KPspo(i, j) = KPspring(i, j)
                Next
                For j = 1 To Ndim
                    CspringO(i, j) = Cspring(i, j)
                    Fspro(i, j) = Fspring(i, j)
                Next
            Next

            Npnew = Nspring + 1
            ReDim KPspring(Npnew, 2), Cspring(Npnew, 3), Fspring(Npnew, 3)

            For i = 1 To Nspring
                For j = 1 To 2
                    KPspring(i, j) = KPspo(i, j)
                Next
                For j = 1 To Ndim
                    Cspring(i, j) = CspringO(i, j)
                    Fspring(i, j) = Fspro(i, j)
                Next
            Next

            KPspring(Npnew, 1) = Npin
            ' A plate's grid has no node 2 column; its column 2 is Kz.
            If m > 1 Then KPspring(Npnew, 2) = Val(Dtx.Rows(Ndata)(2))

            For j1 = 1 To Ndim
                kq = 2 * j1 + m - 1
                Cspring(Npnew, j1) = Val(Dtx.Rows(Ndata)(kq))
                Fspring(Npnew, j1) = Val(Dtx.Rows(Ndata)(kq + 1))
            Next

            Nspringb = Npnew
            Nspring = Npnew

        End If

        '
        '     負値ﾃﾞｰﾀを削除し前詰めする
        '

        Npnew = 0
        ' Counts springs whose first node is not negative; that node is the deletion key.
        For i = 1 To Nspring
            If KPspring(i, 1) >= 0 Then
                Npnew = Npnew + 1
            End If
        Next

        If Npnew < Nspring Then

            Dim KPspo(,) As Integer
            Dim CspringO(,), Fspro(,) As Single

            ReDim KPspo(Nspring, 2), CspringO(Nspring, 3), Fspro(Nspring, 3)
            For i = 1 To Nspring
                For j = 1 To 2
                    KPspo(i, j) = KPspring(i, j)
                Next
                For j = 1 To Ndim
                    CspringO(i, j) = Cspring(i, j)
                    Fspro(i, j) = Fspring(i, j)
                Next
            Next

            ' The arrays shrink to the survivor count, and the survivors are copied in order with
            ' both node columns.
            ReDim KPspring(Npnew, 2), Cspring(Npnew, 3), Fspring(Npnew, 3)

            Npnew = 0
            For i = 1 To Nspring
                If KPspo(i, 1) >= 0 Then
                    Npnew = Npnew + 1
                    For j = 1 To 2
                        KPspring(Npnew, j) = KPspo(i, j)
                    Next
                    For j = 1 To Ndim
                        Cspring(Npnew, j) = CspringO(i, j)
                        Fspring(Npnew, j) = Fspro(i, j)
                    Next
                End If
            Next

            Nspringb = Npnew
            Nspring = Npnew
        End If

        ' SpringCheck2 runs for Ntype other than 3, after both the append and the compaction.
        If Ntype <> 3 Then
            Call SpringCheck2()
        End If

    End Sub

    ''' <summary>
    ''' kind 0 appends a spring with the grid's stiffnesses and initial forces for every flagged
    ''' point. Any other kind zeroes the first node of springs on flagged points and compacts in
    ''' place, keeping first nodes above 0.
    ''' </summary>
    Private Sub SpDatStoreS(ByVal kind As Integer)
        Dim i, j, iz As Integer
        Dim jq As Integer
        Dim Cspri(Ndim), Fspri(Ndim) As Single
        Dim idupl As Integer

        If kind = 0 Then
            For j = 1 To Ndim
                jq = 2 * (j - 1)
                Cspri(j) = Val(Dtx.Rows(0)(jq))
                Fspri(j) = Val(Dtx.Rows(0)(jq + 1))
            Next

            iz = Nspring
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then iz = iz + 1
            Next

            Dim KPspo(,) As Integer
            Dim CspringO(,), Fspro(,) As Single

            ReDim KPspo(Nspring, 2), CspringO(Nspring, 3), Fspro(Nspring, 3)
            For i = 1 To Nspring
                For j = 1 To 2
                    KPspo(i, j) = KPspring(i, j)
                Next
                For j = 1 To Ndim
                    CspringO(i, j) = Cspring(i, j)
                    Fspro(i, j) = Fspring(i, j)
                Next
            Next

            ReDim KPspring(iz, 2), Cspring(iz, 3), Fspring(iz, 3)
            For i = 1 To Nspring
                For j = 1 To 2
                    KPspring(i, j) = KPspo(i, j)
                Next
                For j = 1 To Ndim
                    Cspring(i, j) = CspringO(i, j)
                    Fspring(i, j) = Fspro(i, j)
                Next
            Next

            iz = Nspring
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    iz = iz + 1
                    KPspring(iz, 1) = i
                    ' Bulk springs get second node 0, matching the note in SpDatDispS that
                    ' between-nodes springs cannot be entered in bulk.
                    KPspring(iz, 2) = 0
                    For j = 1 To Ndim
                        Cspring(iz, j) = Cspri(j)
                        Fspring(iz, j) = Fspri(j)
                    Next
                End If
            Next

            Nspringb = iz
            Nspring = iz

            ' Appending does not check existing springs before SpringDupCheck is called, and for
            ' Ntype other than 3 SpringCheck2 runs after it.
            Call SpringDupCheck(idupl)

            If Ntype <> 3 Then
                Call SpringCheck2()
            End If

        Else
            '
            '      節点を指定する場合
            '
            For i = 1 To Npoint
                If KAppPoint(i) > 0 Then
                    For j = 1 To Nspring
                        ' Only the first node is compared, so a spring whose second node is the
                        ' flagged point is kept.
                        If i = KPspring(j, 1) Then
                            KPspring(j, 1) = 0
                        End If
                    Next
                End If
            Next

            iz = 0
            ' Compacts in place, safe because iz never passes i, moving both node columns and all
            ' components.
            For i = 1 To Nspring
                If KPspring(i, 1) > 0 Then
                    iz = iz + 1
                    For j = 1 To 2
                        KPspring(iz, j) = KPspring(i, j)
                    Next
                    For j = 1 To Ndim
                        Cspring(iz, j) = Cspring(i, j)
                        Fspring(iz, j) = Fspring(i, j)
                    Next
                End If
            Next

            Nspringb = iz
            Nspring = iz

        End If


    End Sub

    ''' <summary>
    ''' Lists springs whose first node is one of the 8 node slots of KmouseElem. A spring attached
    ''' to the element only by its second node is not listed.
    ''' </summary>
    Private Sub SPsetCheck()


        Dim j, i As Integer
        Dim kt As Integer

        kt = 0
        If Nspring > 0 Then
            For j = 1 To Nspring
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = KPspring(j, 1) Then
                        kt = kt + 1
                        Exit For
                    End If
                Next
            Next

        End If
        Ndata = kt

        If Ndata > 0 Then
            ReDim KDset(Ndata)
            kt = 0
            For j = 1 To Nspring
                For i = 1 To 8
                    If NNelem(KmouseElem, i) = KPspring(j, 1) Then
                        kt = kt + 1
                        KDset(kt) = j
                        Exit For
                    End If
                Next
            Next
        End If


    End Sub

    ''' <summary>
    ''' OK button. KDrawDatMod selects the single-element store routines or the bulk kind 0
    ''' routines. KmouseDset selects the data kind: 1 material, 2 constraint, 3 nodal load, 4
    ''' surface load, 5 spring, 6 sloped constraint.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '
        '      OKボタン
        '
        Dim Kerr As Integer

        If KDrawDatMod = 0 Then
            'データ変更前の簡易データの処理
            Select Case KmouseDset
                Case 1
                    Call EDatStore()
                Case 2
                    Call BDatStore()
                Case 3
                    Call FDatStore()
                Case 4
                    Call HDatStore()
                Case 5
                    Call SpDatStore()
                Case 6
                    Call SDatStore()
            End Select
        Else
            '
            '      データ配置必要の場合のデータ処理
            '
            Select Case KmouseDset
                Case 1
                    Call EDatStoreS(Kerr)
                    ' A rejected material number returns before the message and Close, leaving the
                    ' dialog open for correction.
                    If Kerr < 0 Then Exit Sub
                Case 2
                    Call BDatStoreS(0)
                Case 3
                    Call FDatStoreS(0)
                Case 4
                    Call HDatStoreS(0)
                Case 5
                    Call SpDatStoreS(0)
                Case 6
                    Call SDatStoreS(0)
            End Select
        End If

        MsgBox("データ変更を終了しました。", , "処理終了")

        ' KmouseDchange is set to 1 only here and in Button3. Cancel closes without setting it.
        KmouseDchange = 1

        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel restores KdrawElem from KdrawElemOld in the bulk modes that use the element selection
    ''' (material, and surface loads for Ntype 3). Those modes' store routines, which would
    ''' otherwise restore it, do not run.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '
        '      中止ボタン
        '

        Dim i As Integer

        If KDrawDatMod > 0 Then
            Select Case KmouseDset
                Case 1
                    For i = 1 To Nelem
                        KdrawElem(i) = KdrawElemOld(i)
                    Next
                Case 4
                    If Ntype = 3 Then
                        For i = 1 To Nelem
                            KdrawElem(i) = KdrawElemOld(i)
                        Next
                    End If
            End Select
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' In single-element mode each kind's *setCheck must run before its Disp routine, because the
    ''' Disp routine sizes and fills the grid from Ndata and KDset.
    ''' </summary>
    Private Sub FEM2DDraw2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        '      データ編集ルーチン
        '

        ' Cleared first, so the notes that the spring displays write in it stay.
        Label5.Text = ""
        If KDrawDatMod = 0 Then
            'データ変更前の簡易データの処理
            Select Case KmouseDset
                Case 1
                    Call EDatDisp()
                Case 2
                    Call BsetCheck()
                    Call BDatDisp()
                Case 3
                    Call FsetCheck()
                    Call FDatDisp()
                Case 4
                    Call HsetCheck()
                    Call HDatDisp()
                Case 5
                    Call SPsetCheck()
                    Call SpDatDisp()
                Case 6
                    Call SsetCheck()
                    Call SDatDisp()

            End Select
            ' The remove button exists only in bulk mode, and even there it is hidden for
            ' materials, which have nothing to remove.
            Button3.Enabled = False
            Button3.Visible = False
        Else

            Select Case KmouseDset
                Case 1
                    Call EDatDispS()
                    Button3.Enabled = False
                    Button3.Visible = False
                Case 2
                    Call BDatDispS()
                Case 3
                    Call FDatDispS()
                Case 4
                    Call HDatDispS()
                Case 5
                    Call SpDatDispS()
                Case 6
                    Call SDatDispS()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Any mouse release on the grid sets KdataChange to 1, whether or not a cell value changed.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        KdataChange = 1
    End Sub

    ''' <summary>
    ''' Removes the records on the current selection through the kind 1 branches. There is no
    ''' material case because this button is hidden for materials. It also sets KdataChange, which
    ''' the OK button does not set.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Select Case KmouseDset
            Case 2
                Call BDatStoreS(1)
            Case 3
                Call FDatStoreS(1)
            Case 4
                Call HDatStoreS(1)
            Case 5
                Call SpDatStoreS(1)
            Case 6
                Call SDatStoreS(1)
        End Select

        MsgBox("データ変更を終了しました。", , "処理終了")
        KmouseDchange = 1
        KdataChange = 1
        Me.Close()

    End Sub
End Class
