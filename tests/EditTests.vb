''' <summary>
''' The model-editing items of 解析データ: move, combine, delete elements, fix nodes, the plate's
''' distributed loads and the data check, through the menu items and the forms' controls.
''' </summary>
Public Class EditTests

    ''' <summary>
    ''' Opens a fresh menu with the named data file read in.
    ''' </summary>
    Private Shared Function Model(ByVal name As String) As FEM2Menu
        Dim m As FEM2Menu = Menu()
        ReadModel(m, name)
        Return m
    End Function

    ''' <summary>
    ''' DataCheck(0, num) leaves the number of errors found in num, and 0 means the model passes.
    ''' </summary>
    Private Shared Function Check() As Integer
        Dim num As Integer
        DataCheck(0, num)
        Return num
    End Function

    <Fact>
    Public Sub MoveShiftsNodesAndPositionalLoads()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("cant.dat")
                   ' A single positional load at (5, 1) shows that the move carries positional
                   ' loads along with the nodes.
                   NforceA = 1 : ReDim XFA(1), YFA(1), ForceA(1, 2)
                   XFA(1) = 5 : YFA(1) = 1 : ForceA(1, 2) = -1
                   m.MenuFile6.PerformClick()
                   Dim f As AnalDat8 = Opened(Of AnalDat8)()
                   f.TextBox1.Text = "2"
                   f.Button1.PerformClick()
                   ' Index 0 stays 0. Nodes 1..5, at x = 0, 2.5, 5, 7.5, 10, each move by 2, and
                   ' the load at x = 5 moves to 7.
                   Assert.Equal({0.0F, 2, 4.5, 7, 9.5, 12}, X.Take(6).ToArray())
                   Assert.Equal(7.0F, XFA(1))
                   Assert.Equal(1, KdataChange)
                   Assert.Equal(0, Check())
               End Sub)
    End Sub

    <Fact>
    Public Sub CombineJoinsTheSharedEdge()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("cant.dat")
                   ' Builds a copy lifted by 2 with a different material, saves it as upper.dat,
                   ' then reloads the original to combine it with.
                   For i As Integer = 1 To Npoint
                       Y(i) += 2
                   Next
                   DataMat(1, 1) = 100000
                   DfileOutU(Data("upper.dat"))
                   ReadModel(m, "cant.dat")
                   m.MenuFile7.PerformClick()
                   Dim f As FEM2Dat9 = Opened(Of FEM2Dat9)()
                   f.TextBox1.Text = Data("upper.dat")
                   f.Button1.PerformClick()
                   ' The copy's bottom edge lies on the original's top edge, so 5 nodes are
                   ' shared: 13 + 13 − 5 = 21. The elements add up, 2 + 2 = 4. The differing
                   ' materials stay as 2.
                   Assert.Equal({4, 21, 2, 5}, {Nelem, Npoint, Nmat, Nbound})
                   Assert.Equal(100000.0F, DataMat(2, 1))
                   Assert.Equal({0, 1, 6, 9, 14, 17}, Nrest)
                   ' The copy's elements 3 and 4 are built on the original's top-edge nodes 9 to
                   ' 13.
                   Assert.Equal({9, 10, 11, 12, 13}, {NNelem(3, 1), NNelem(3, 2), NNelem(3, 3), NNelem(4, 2), NNelem(4, 3)})
                   Assert.Equal(2, Nforce)
                   Assert.Equal("片持ち梁", Title)
                   ' The title and file name stay those of the model combined into.
                   Assert.Equal(Data("cant.dat"), Fm)
                   Assert.Equal(0, Check())
                   ' A plate can't be combined with a plane-stress model.
                   m.MenuFile7.PerformClick()
                   f = Opened(Of FEM2Dat9)()
                   f.TextBox1.Text = Data("plate.dat")
                   f.Button1.PerformClick()
                   Assert.Contains("問題のタイプが違います！", Boxes.Last())
                   ' A refused combine leaves the type and the counts as they were, and the model
                   ' still checks clean.
                   Assert.Equal({1, 4, 21}, {Ntype, Nelem, Npoint})
                   Assert.Equal(0, Check())
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteCompactsTheModel()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("cant.dat")
                   m.MenuFile11.PerformClick()
                   Dim f As FEM2Del1 = Opened(Of FEM2Del1)()
                   ' The range 1 to 2 is refused with the input-error message and nothing is
                   ' deleted. The range 2 to 2 then removes element 2.
                   f.TextBox1.Text = "1"
                   f.TextBox2.Text = "2"
                   f.Button1.PerformClick()
                   Assert.Contains("データ入力が間違っています！", Boxes.Last())
                   Assert.Equal(2, Nelem)
                   f.TextBox1.Text = "2"
                   f.Button1.PerformClick()
                   ' One element is left with 8 nodes after the unused ones are dropped. The 3
                   ' fixed-end restraints remain, and the load is gone with element 2.
                   Assert.Equal({1, 8, 3, 0}, {Nelem, Npoint, Nbound, Nforce})
                   Assert.Equal({0, 1, 4, 6}, Nrest)
                   ' The remaining nodes are renumbered 1 to 8, so element 1's connectivity and
                   ' the restraint list Nrest both change numbers.
                   Assert.Equal({1, 2, 3, 5, 8, 7, 6, 4}, Enumerable.Range(1, 8).Select(Function(j) NNelem(1, j)).ToArray())
                   Assert.Equal(5.0F, X(5))
                   Assert.Equal(0, Check())
               End Sub)
    End Sub

    <Fact>
    Public Sub FixRestrainsTheNodesOnALineOnce()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("cant.dat")
                   ' Starts with no restraints, so the list holds only what the two passes below
                   ' add.
                   Nbound = 0 : ReDim Nrest(0), Jdirect(0, 2), Vdirect(0, 2)
                   For k As Integer = 1 To 2
                       m.MenuItem7.PerformClick()
                       Dim f As FEM2Dat3 = Opened(Of FEM2Dat3)()
                       f.TextBox2.Text = "0"
                       ' The second pass fixes the same line again without CheckBox1. The node
                       ' list stays 1, 6, 9 with no duplicates, and the direction-1 flag set by
                       ' the first pass is kept.
                       f.CheckBox1.Checked = (k = 1)
                       f.CheckBox2.Checked = True
                       f.Button1.PerformClick()
                       Assert.Equal({0, 1, 6, 9}, Nrest)
                   Next
                   Assert.Equal({0, 1, 1}, {Jdirect(1, 0), Jdirect(1, 1), Jdirect(1, 2)})
                   Assert.Equal(0, Check())
                   m.MenuItem7.PerformClick()
                   Dim g As FEM2Dat3 = Opened(Of FEM2Dat3)()
                   ' The range 20..30 holds no nodes, so the message shows and the count stays at
                   ' 3.
                   g.TextBox1.Text = "20"
                   g.TextBox2.Text = "30"
                   g.CheckBox1.Checked = True
                   g.Button1.PerformClick()
                   Assert.Contains("指定した範囲に節点がありません！", Boxes.Last())
                   Assert.Equal(3, Nbound)
               End Sub)
    End Sub

    <Fact>
    Public Sub RectangularLoadOnAPlateBecomesPositionalLoads()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("plate.dat")
                   m.MenuItem5.PerformClick()
                   Dim f As FEM2Dat5 = Opened(Of FEM2Dat5)()
                   Assert.Equal(New System.Drawing.Size(241, 198), f.PictureBox1.Image.Size)
                   ' Three corners at (0.5,0.5), (1.5,0.5) and (1.5,1.5), with 2 × 2 divisions and
                   ' 4 in TextBox12, give four loads. They sit at the cell centres 0.75 and 1.25.
                   ' Each cell of area 0.5 × 0.5 = 0.25 carries 0.25 × 4 = 1.
                   f.TextBox1.Text = "0.5" : f.TextBox2.Text = "0.5"
                   f.TextBox4.Text = "1.5" : f.TextBox5.Text = "0.5"
                   f.TextBox7.Text = "1.5" : f.TextBox8.Text = "1.5"
                   f.TextBox15.Text = "2" : f.TextBox16.Text = "2" : f.TextBox12.Text = "4"
                   f.Button1.PerformClick()
                   Assert.Equal(4, NforceA)
                   Assert.Equal({0, 0.75F, 0.75F, 1.25F, 1.25F}, XFA)
                   Assert.Equal({0, 0.75F, 1.25F, 0.75F, 1.25F}, YFA)
                   Assert.Equal(1.0F, ForceA(4, 1))
                   Assert.Equal(1, KdataChange)
               End Sub)
    End Sub

    <Fact>
    Public Sub CircularLoadOnAPlateAndItsCheckedMistake()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("plate.dat")
                   m.MenuItem6.PerformClick()
                   Dim f As FEM2Dat6 = Opened(Of FEM2Dat6)()
                   Assert.Contains("円形分布荷重", f.Label1.Text)
                   ' Points left at 0 are refused like unequal radii: the message and the form closes.
                   f.Button1.PerformClick()
                   Assert.Contains("点座標が正しく設定されていません！", Boxes.Last())
                   Assert.False(f.Visible)
                   Boxes.Clear()
                   m.MenuItem6.PerformClick()
                   f = Opened(Of FEM2Dat6)()
                   ' The two points lie 0.5 and 0.8 from (1, 1). The unequal distances are refused
                   ' with a single message, and no load is made.
                   f.TextBox1.Text = "1.5" : f.TextBox2.Text = "1"
                   f.TextBox4.Text = "1" : f.TextBox5.Text = "1.8"
                   f.TextBox7.Text = "1" : f.TextBox8.Text = "1"
                   f.TextBox15.Text = "2" : f.TextBox12.Text = "1"
                   f.Button1.PerformClick()
                   Assert.Contains("点座標が正しく設定されていません！", Boxes.Last())
                   Assert.Single(Boxes)
                   Assert.Equal(0, NforceA)
                   m.MenuItem6.PerformClick()
                   f = Opened(Of FEM2Dat6)()
                   ' The reopened form keeps the earlier entries. Changing only TextBox5 from 1.8
                   ' to 1.5 makes both distances 0.5, and four loads are made.
                   f.TextBox5.Text = "1.5"
                   f.Button1.PerformClick()
                   Assert.Equal(4, NforceA)
                   ' The first quarter's point is its centre mapped through the circle's edge.
                   Assert.Equal(1.32766, XFA(1), 4)
                   ' The four quarters' loads together total 1.
                   Assert.Equal(1.0F, Enumerable.Range(1, 4).Sum(Function(i) ForceA(i, 1)), 4)
                   Assert.Contains("円形分布荷重の換算処理終了", Boxes.Last())
                   Assert.Equal(1, KdataChange)
               End Sub)
    End Sub

    <Fact>
    Public Sub DataCheckFromTheMenu()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Model("cant.dat")
                   m.MenuFile8.PerformClick()
                   Assert.Contains("データのエラーチェックが終了しました！", Boxes.Last())
                   ' Pointing element 1 at node 99 leaves node 2 unused. The check reports both
                   ' faults in one message.
                   NNelem(1, 2) = 99
                   m.MenuFile8.PerformClick()
                   Assert.Contains("節点番号 99は定義されていません！", Boxes.Last())
                   Assert.Contains("節点番号 2が使われていません！", Boxes.Last())
               End Sub)
    End Sub
End Class
