''' <summary>
''' 構造の作画 (FEM2DDraw) and its data-setting mode (FEM2DDraw1, FEM2DDraw2), through the
''' drawing's own mouse and key handlers.
''' </summary>
Public Class DrawTests

    ''' <summary>
    ''' The drawing of the cantilever, and the picture point of a model point.
    ''' </summary>
    Private Shared Function Draw() As FEM2DDraw
        Dim m As FEM2Menu = Menu()
        ReadModel(m, "cant.dat")
        m.MenuFile5.PerformClick()
        Return Opened(Of FEM2DDraw)()
    End Function

    Private Shared Function At(ByVal x As Single, ByVal y As Single) As System.Drawing.PointF
        XYCalc2(Kaxis, x, y)
        Return New System.Drawing.PointF(x, y)
    End Function

    Private Shared Sub Mouse(ByVal d As Form, ByVal name As String, ByVal b As MouseButtons, ByVal p As System.Drawing.PointF)
        Invoke(d, "PictureBox1_Mouse" & name, Nothing, New MouseEventArgs(b, 1, CInt(p.X), CInt(p.Y), 0))
    End Sub

    ''' <summary>
    ''' A left drag from the bottom-right corner of the picture box to its top-left, back by two
    ''' pixels at the end: the frame stays on the press point, so it holds the whole picture.
    ''' </summary>
    Friend Shared Sub BackDrag(ByVal d As Form, ByVal box As PictureBox)
        Mouse(d, "Down", MouseButtons.Left, New System.Drawing.PointF(box.Width - 3, box.Height - 3))
        Mouse(d, "Move", MouseButtons.Left, New System.Drawing.PointF(3, 3))
        Mouse(d, "Move", MouseButtons.Left, New System.Drawing.PointF(5, 5))
        Mouse(d, "Up", MouseButtons.Left, New System.Drawing.PointF(5, 5))
    End Sub

    ''' <summary>
    ''' A middle drag by (50, 30), then a middle click elsewhere: the pan offset after each.
    ''' </summary>
    Friend Shared Function Pans(ByVal d As Form) As Single()
        Dim f As System.Reflection.FieldInfo = d.GetType().GetField("Xmove", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        Dim x0 As Single = CSng(f.GetValue(d))
        Mouse(d, "Down", MouseButtons.Middle, New System.Drawing.PointF(100, 100))
        Mouse(d, "Move", MouseButtons.Middle, New System.Drawing.PointF(150, 130))
        Mouse(d, "Up", MouseButtons.Middle, New System.Drawing.PointF(150, 130))
        Dim x1 As Single = CSng(f.GetValue(d))
        Mouse(d, "Down", MouseButtons.Middle, New System.Drawing.PointF(300, 200))
        Mouse(d, "Up", MouseButtons.Middle, New System.Drawing.PointF(300, 200))
        Return {x1 - x0, CSng(f.GetValue(d)) - x0}
    End Function

    ''' <summary>
    ''' A left drag over the model rectangle x1..x2, y1..y2, with Ctrl held when ctrl is set.
    ''' </summary>
    Friend Shared Sub Drag(ByVal d As FEM2DDraw, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal ctrl As Boolean)
        If ctrl Then Invoke(d, "FEM2DDraw_KeyDown", d, New KeyEventArgs(Keys.ControlKey Or Keys.Control))
        Mouse(d, "Down", MouseButtons.Left, At(x1, y2))
        Mouse(d, "Move", MouseButtons.Left, At(x2, y1))
        Mouse(d, "Up", MouseButtons.Left, At(x2, y1))
    End Sub

    ''' <summary>
    ''' Chooses the kind in FEM2DDraw1 and types one row into FEM2DDraw2's grid, then 設定.
    ''' </summary>
    Private Shared Sub SetData(ByVal kind As Integer, ByVal row As Integer, ParamArray values() As String)
        Dim g As FEM2DDraw2 = Nothing
        Handlers("FEM2DDraw2") = Sub(f As Form)
                                     g = CType(f, FEM2DDraw2)
                                     Dim t As DataTable = CType(g.DataGrid1.DataSource, DataTable)
                                     For c As Integer = 0 To values.Length - 1
                                         If values(c) IsNot Nothing Then t.Rows(row)(c) = values(c)
                                     Next
                                     g.Button1.PerformClick()
                                 End Sub
        Dim d1 As FEM2DDraw1 = Opened(Of FEM2DDraw1)()
        CType(d1.Controls("RadioButton" & kind), RadioButton).Checked = True
        d1.Button1.PerformClick()
        Assert.True(g.IsDisposed)
    End Sub

    <Fact>
    Public Sub DrawingZoomsToTheDraggedElementAndGoesBack()
        Ui.Run(Sub()
                   Dim d As FEM2DDraw = Draw()
                   Dim b As System.Drawing.Bitmap = CType(d.PictureBox1.Image, System.Drawing.Bitmap)
                   Dim p As System.Drawing.PointF = At(0, 1)
                   Assert.NotEqual(System.Drawing.Color.White.ToArgb(), b.GetPixel(CInt(p.X) + 20, CInt(p.Y) + 50).ToArgb() And b.GetPixel(CInt(p.X), CInt(p.Y)).ToArgb())
                   Drag(d, 4.9, -0.1, 10.1, 2.1, False)
                   Assert.Contains("選択領域を拡大しますか？", Boxes.Last())
                   Assert.Equal({2, 2}, {KE1, KE2})
                   d.Button5.PerformClick()
                   Assert.Equal({1, 2}, {KE1, KE2})
                   Drag(d, 20, 20, 30, 30, False)
                   Assert.Contains("拡大する要素がありません！", Boxes.Last())
                   Assert.Equal({1, 2}, {KE1, KE2})
                   ' Dragged up and left, then back a little: the frame still holds the model.
                   BackDrag(d, d.PictureBox1)
                   Assert.Contains("選択領域を拡大しますか？", Boxes.Last())
                   ' A middle click after a pan leaves the view where the pan put it.
                   Assert.Equal({50.0F, 50.0F}, Pans(d))
               End Sub)
    End Sub

    ''' <summary>
    ''' コピー印刷 goes to the default printer; .ci/run sets up CUPS with a PDF printer, which
    ''' writes the page to ~/PDF.
    ''' </summary>
    <Fact>
    Public Sub PrintSendsThePageToThePrinter()
        Ui.Run(Sub()
                   Dim pdf As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
                   Directory.CreateDirectory(pdf)
                   Dim start As DateTime = DateTime.Now.AddSeconds(-1)
                   Dim printed As Func(Of Boolean) = Function() Directory.GetFiles(pdf).Any(Function(f) File.GetLastWriteTime(f) >= start)
                   Draw().Button1.PerformClick()
                   For i As Integer = 1 To 300
                       If printed() Then Exit For
                       Threading.Thread.Sleep(100)
                   Next
                   Assert.True(printed())
               End Sub)
    End Sub

    <Fact>
    Public Sub RightClickAddsANodalLoadToThePickedElement()
        Ui.Run(Sub()
                   Dim d As FEM2DDraw = Draw()
                   d.CheckBox6.Checked = True
                   Mouse(d, "Down", MouseButtons.Right, At(7.5, 1))
                   Assert.Equal(2, KmouseElem)
                   SetData(3, 1, Nothing, "5", "0", "-50")
                   Assert.Equal(2, Nforce)
                   Assert.Equal({0, 13, 5}, KPforce)
                   Assert.Equal(-50.0F, Force(2, 2))
               End Sub)
    End Sub

    <Fact>
    Public Sub CtrlDragRestrainsTheNodesOfTheFreeEnd()
        Ui.Run(Sub()
                   Dim d As FEM2DDraw = Draw()
                   Drag(d, 9.9, -0.1, 10.1, 2.1, True)
                   SetData(2, 0, "1", "0", "1", "0")
                   Assert.Equal(6, Nbound)
                   Assert.Equal({0, 1, 6, 9, 5, 8, 13}, Nrest)
                   Assert.Equal(1, Jdirect(6, 2))
                   ' The bulk delete of the fixed end's restraints marks the model changed.
                   Assert.Equal(0, KdataChange)
                   Drag(d, -0.1, -0.1, 0.1, 2.1, True)
                   Handlers("FEM2DDraw2") = Sub(f As Form) CType(f, FEM2DDraw2).Button3.PerformClick()
                   Opened(Of FEM2DDraw1)().RadioButton2.Checked = True
                   Opened(Of FEM2DDraw1)().Button1.PerformClick()
                   Assert.Equal({0, 5, 8, 13}, Nrest.Take(Nbound + 1))
                   Assert.Equal(1, KdataChange)
               End Sub)
    End Sub

    <Fact>
    Public Sub CtrlDragSetsTheMaterialOfThePickedElementOnly()
        Ui.Run(Sub()
                   Dim d As FEM2DDraw = Draw()
                   Drag(d, 4.9, -0.1, 10.1, 2.1, True)
                   SetData(1, 0, "2")
                   Assert.Equal({0, 1, 2}, NumMat)
                   Assert.Equal(2, Nmat)
                   ' An empty area: the message and no editor.
                   Drag(d, 20, 20, 30, 30, True)
                   Opened(Of FEM2DDraw1)().RadioButton1.Checked = True
                   Opened(Of FEM2DDraw1)().Button1.PerformClick()
                   Assert.Contains("選択範囲に要素がありません！", Boxes.Last())
                   Assert.Equal({0, 1, 2}, NumMat)
                   Assert.Equal({0, 1, 1}, KdrawElem)
               End Sub)
    End Sub

    ''' <summary>
    ''' A later nodal load on the same node replaces the earlier one, downward loads included.
    ''' </summary>
    <Fact>
    Public Sub CtrlDragReplacesTheLoadOnTheNode()
        Ui.Run(Sub()
                   Dim d As FEM2DDraw = Draw()
                   Drag(d, 9.9, 1.9, 10.1, 2.1, True)
                   SetData(3, 0, "0", "-50")
                   Assert.Equal(1, Nforce)
                   Assert.Equal(-50.0F, Force(1, 2))
               End Sub)
    End Sub
End Class
