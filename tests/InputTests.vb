''' <summary>
''' データ入力・修正: FEM2Dat1's counts, then FEM2Dat2's grids, from the menu item.
''' </summary>
Public Class InputTests

    ''' <summary>
    ''' Types rows into the grid's cells from column 1, as the user does, and presses 設定.
    ''' </summary>
    Private Shared Sub Grid(ByVal f As FEM2Dat2, ParamArray rows() As String)
        ' The grid's DataSource is a DataTable, and each text row goes into the table row with the
        ' same index, one comma-separated value per column from column 1 on, so column 0 is never
        ' written; for example "5,0,-10" fills columns 1, 2 and 3 of row 0.
        Dim t As DataTable = CType(f.DataGrid1.DataSource, DataTable)
        For r As Integer = 0 To rows.Length - 1
            Dim v() As String = rows(r).Split(","c)
            For c As Integer = 0 To v.Length - 1
                t.Rows(r)(c + 1) = v(c)
            Next
        Next
        ' The form's mouse-up handler is called by reflection with two Nothing arguments, as a
        ' mouse release in the grid would call it, so that it runs before Button1 stores the grid.
        Invoke(f, "DataGrid1_MouseUp", Nothing, Nothing)
        f.Button1.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens FEM2Dat1 from MenuFile1 and fills TextBox1, TextBox2 and so on in the order of values.
    ''' A Nothing entry leaves its box as the form filled it, so Counts(m, Nothing, "5") changes
    ''' only TextBox2, and Counts(m) confirms the counts unchanged. The form's Button1 is pressed at
    ''' the end.
    ''' </summary>
    Private Shared Function Counts(ByVal m As FEM2Menu, ParamArray values() As String) As FEM2Dat1
        m.MenuFile1.PerformClick()
        Dim f As FEM2Dat1 = Opened(Of FEM2Dat1)()
        For i As Integer = 0 To values.Length - 1
            ' Value i goes to the control named TextBox(i + 1), looked up by name among the form's
            ' own controls.
            If values(i) IsNot Nothing Then f.Controls("TextBox" & (i + 1)).Text = values(i)
        Next
        f.Button1.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub TypedSquareChecksDrawsAndSaves()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ' The six numbers after the first text come back in the same order as Ntype,
                   ' Npoint, Nelem, Nbound, Nmat and Nforce in the final assertion.
                   Counts(m, "正方形", "1", "8", "1", "2", "1", "1")
                   Dim g As FEM2Dat2 = Opened(Of FEM2Dat2)()
                   Assert.Equal(2, Ndim)
                   Assert.Equal(4, Mprop)
                   ' Five Grid calls, one for each stage of FEM2Dat2, each stored by its own 設定.
                   ' The cant.dat tests show the order: elements first, then nodes, then
                   ' restraints.
                   Grid(g, "1,1,2,3,4,5,6,7,8")
                   ' Row i holds node i, so node 5 sits at (1,1), which the reread Y(5) checks.
                   Grid(g, "0,0", "0.5,0", "1,0", "1,0.5", "1,1", "0.5,1", "0,1", "0,0.5")
                   Grid(g, "1,1,0,1,0", "7,1,0,0,0")
                   Grid(g, "1000,0.3,1,0")
                   ' The load row is node 5 with components 0 and -10, read back later as Force(1,
                   ' 2) = -10.
                   Grid(g, "5,0,-10")
                   ' After the last stage FEM2Dat2 hands back to a new FEM2Dat1.
                   Assert.Equal(" 1", Opened(Of FEM2Dat1)().TextBox4.Text)
                   Dim num As Integer
                   ' num counts the mistakes DataCheck finds. Zero here, while KdataChange stays 1
                   ' because the typed model is not yet saved.
                   DataCheck(0, num)
                   Assert.Equal(0, num)
                   Assert.Equal(1, KdataChange)
                   m.MenuFile5.PerformClick()
                   Assert.NotNull(Opened(Of FEM2DDraw)().PictureBox1.Image)
                   ' The model is saved to square.dat through AnalDat6 and then read back with
                   ' DfileInputU, so the assertions check the file rather than the values typed in
                   ' memory.
                   m.MenuFile3.PerformClick()
                   Dim s As AnalDat6 = Opened(Of AnalDat6)()
                   s.TextBox1.Text = Data("square.dat")
                   s.Button1.PerformClick()
                   DfileInputU(Data("square.dat"))
                   Assert.Equal({1, 8, 1, 2, 1, 1}, {Ntype, Npoint, Nelem, Nbound, Nmat, Nforce})
                   Assert.Equal(1.0F, Y(5))
                   Assert.Equal(-10.0F, Force(1, 2))
               End Sub)
    End Sub

    <Fact>
    Public Sub RaisedCountKeepsRowsAndBadCountsAreRefused()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   ' cant.dat has Ntype 1. A 5 in TextBox2 is refused with the error box, and
                   ' Ntype keeps its value.
                   Counts(m, Nothing, "5")
                   Assert.Contains("データ入力が間違っています！", Boxes.Last())
                   Assert.Equal(1, Ntype)
                   ' The refused form is closed so the next Counts finds only its own FEM2Dat1.
                   Opened(Of FEM2Dat1)().Close()
                   ' A negative count in TextBox5 leaves Nbound at its file value of 3.
                   Counts(m, Nothing, Nothing, Nothing, Nothing, "-1")
                   Assert.Equal(3, Nbound)
                   Opened(Of FEM2Dat1)().Close()
                   ' Raising Nbound from 3 to 4 keeps the three read restraints and their
                   ' directions and adds a fourth, zeroed row: Nrest becomes {0,1,6,9,0}.
                   Counts(m, Nothing, Nothing, Nothing, Nothing, "4")
                   Assert.Equal(4, Nbound)
                   Assert.Equal({0, 1, 6, 9, 0}, Nrest)
                   Assert.Equal(1, Jdirect(3, 2))
                   Assert.Equal(0, Jdirect(4, 1))
               End Sub)
    End Sub

    ''' <summary>
    ''' 一括コピー stores the grid first, deleting a marked row; Cancel then still shows the rest.
    ''' </summary>
    <Fact>
    Public Sub BulkCopyCancelledAfterADeletion()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   Counts(m)
                   Dim g As FEM2Dat2 = Opened(Of FEM2Dat2)()
                   ' Two presses of 設定 step past the element and node stages to the restraint
                   ' grid.
                   g.Button1.PerformClick()
                   g.Button1.PerformClick()
                   ' A -1 in column 1 of the first row marks restraint 1 for deletion.
                   CType(g.DataGrid1.DataSource, DataTable).Rows(0)(1) = "-1"
                   Invoke(g, "DataGrid1_MouseUp", Nothing, Nothing)
                   ' The key "Form" matches any modal form whose type name contains it. Ui hands
                   ' that form over once, and here it is closed as cancelled.
                   Handlers("Form") = Sub(f As Form)
                                          f.DialogResult = DialogResult.Cancel
                                          f.Close()
                                      End Sub
                   g.Button3.PerformClick()
                   g.Button1.PerformClick()
                   ' Restraint 1 (node 1) is gone, so three restraints become two, {0,6,9} with
                   ' index 0 unused, even though the bulk copy was cancelled.
                   Assert.Equal({0, 6, 9}, Nrest)
               End Sub)
    End Sub

    <Fact>
    Public Sub PastedRowsAreKeptAndUndone()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   ' Nodes 1 and 2, copied by the grid itself, pasted at node 3, then undone.
                   Counts(m)
                   Dim n As FEM2Dat2 = Opened(Of FEM2Dat2)()
                   ' One 設定 reaches the node grid.
                   n.Button1.PerformClick()
                   n.DataGrid1.ClearSelection()
                   ' Columns 1 and 2 of rows 0 and 1 are the coordinates of nodes 1 and 2, (0,0)
                   ' and (2.5,0) in cant.dat. Button4 copies them.
                   For Each c As DataGridViewCell In {n.DataGrid1(1, 0), n.DataGrid1(2, 0), n.DataGrid1(1, 1), n.DataGrid1(2, 1)}
                       c.Selected = True
                   Next
                   n.Button4.PerformClick()
                   n.DataGrid1.CurrentCell = n.DataGrid1(1, 2)
                   ' Pasting at row 2 overwrites nodes 3 and 4, which held (5,0) and (7.5,0) until
                   ' Button6 undoes the paste.
                   n.Button5.PerformClick()
                   Assert.Equal({0, 0, 2.5F, 0}, {X(3), Y(3), X(4), Y(4)})
                   n.Button6.PerformClick()
                   Assert.Equal({5.0F, 0, 7.5F, 0}, {X(3), Y(3), X(4), Y(4)})
                   ' Restraint 1 marked for deletion, then node 13 pasted on restraint 3 (node 9).
                   n.Button1.PerformClick()
                   CType(n.DataGrid1.DataSource, DataTable).Rows(0)(1) = "-1"
                   Clipboard.SetText("13")
                   n.DataGrid1.CurrentCell = n.DataGrid1(1, 2)
                   n.Button5.PerformClick()
                   ' The paste stores the grid first, so the marked restraint 1 is deleted and
                   ' node 9 becomes 13. Undo then brings back all three rows, {0,6,9}.
                   Assert.Equal({0, 6, 13}, Nrest)
                   n.Button6.PerformClick()
                   Assert.Equal({0, 6, 9}, Nrest)
                   n.Close()
                   ' With both options toggled, one 設定 leads to a grid whose first cell is stored
                   ' as DataMat(1, 1) by the next 設定.
                   m.MenuOpt2.PerformClick()
                   m.MenuOpt3.PerformClick()
                   Counts(m)
                   Dim g As FEM2Dat2 = Opened(Of FEM2Dat2)()
                   g.Button1.PerformClick()
                   Clipboard.SetText("123")
                   g.DataGrid1.CurrentCell = g.DataGrid1(1, 0)
                   g.Button5.PerformClick()
                   g.Button1.PerformClick()
                   Assert.Equal(123.0F, DataMat(1, 1))
               End Sub)
    End Sub
End Class
