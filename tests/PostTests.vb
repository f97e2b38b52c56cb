''' <summary>
''' 後処理: contours (FEM2Pos1, FEM2Pos2), displacement pictures (FEM2Pos6, FEM2Pos4 and its help
''' MouseShiftP), rounding and key values, through FEM2Post after a run of the analysis.
''' </summary>
Public Class PostTests

    ''' <summary>
    ''' Reads the model file directly with DfileInputU and hands the menu to CalcTests.Analyse with
    ''' run.dat.
    ''' </summary>
    Private Shared Function Analysed(ByVal name As String) As FEM2Menu
        Dim m As FEM2Menu = Menu()
        DfileInputU(Data(name))
        CalcTests.Analyse(m, "run.dat")
        Return m
    End Function

    ''' <summary>
    ''' Clicks a post-processing item and confirms FEM2Post with the file names it proposes.
    ''' </summary>
    Private Shared Sub Post(ByVal item As MenuItem)
        item.PerformClick()
        Opened(Of FEM2Post)().Button1.PerformClick()
    End Sub

    ''' <summary>
    ''' Radio button kind on FEM2Pos1 picks the value to draw. With cant.dat, 1 is σx and 7 is
    ''' σmises; with plate.dat, 7 is σmax(裏).
    ''' </summary>
    Private Shared Function Contour(ByVal kind As Integer) As FEM2Pos2
        Dim p As FEM2Pos1 = Opened(Of FEM2Pos1)()
        CType(p.Controls("RadioButton" & kind), RadioButton).Checked = True
        p.Button1.PerformClick()
        Return Opened(Of FEM2Pos2)()
    End Function

    <Fact>
    Public Sub ContourShowsTheChosenStressWithItsExtremes()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Analysed("cant.dat")
                   Post(m.MenuContour)
                   ' Column 0 of each row is the node number, and column k holds the value that
                   ' radio button k selects. Str puts a leading space before non-negative numbers,
                   ' as the label does.
                   Dim rows As List(Of Single()) = CalcTests.Block("＊＊ 節点応力の出力 ＊＊")
                   For Each k As Integer In {1, 7}
                       Dim f As FEM2Pos2 = Contour(k)
                       Dim col As Integer = k
                       Dim expect As String = "最大＝" & Str(rows.Max(Function(r) r(col))) & "    最小＝" & Str(rows.Min(Function(r) r(col)))
                       Assert.Contains(If(k = 1, "σx", "σmises"), f.Label1.Text)
                       Assert.Contains(expect, f.Label1.Text)
                       ' Contour lines in colour, blue to red, over the black outlines.
                       Dim b As System.Drawing.Bitmap = CType(f.PictureBox1.Image, System.Drawing.Bitmap)
                       Dim red As Boolean = False, blue As Boolean = False
                       ' Every second pixel is sampled. Both a strong red and a strong blue must
                       ' appear for the colour range to count as drawn.
                       For x As Integer = 0 To b.Width - 1 Step 2
                           For y As Integer = 0 To b.Height - 1 Step 2
                               Dim c As System.Drawing.Color = b.GetPixel(x, y)
                               If c.R > 200 And c.B < 60 Then red = True
                               If c.B > 200 And c.R < 60 Then blue = True
                           Next
                       Next
                       Assert.True(red And blue)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub PlateContourTakesItsOwnColumn()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("plate.dat"))
                   ' The load moved off the centre to node 12 (element 2), so the plate's halves differ.
                   KPforce(1) = 12
                   CalcTests.Analyse(m, "run.dat")
                   Post(m.MenuContour)
                   ' RadioButton11 is visible for the plate model.
                   Assert.True(Opened(Of FEM2Pos1)().RadioButton11.Visible)
                   Dim rows As List(Of Single()) = CalcTests.Block("＊＊ 節点応力の出力 ＊＊")
                   Dim f As FEM2Pos2 = Contour(7)
                   Assert.Contains("σmax(裏)", f.Label1.Text)
                   Assert.Contains("最小＝" & Str(rows.Min(Function(r) r(7))), f.Label1.Text)
                   ' A zoom on elements 1 and 3 leaves element 2 between them undrawn; the extremes
                   ' then come from the drawn elements' nodes, at x ≤ 1.
                   m.MenuFile5.PerformClick()
                   ' The dragged frame covers x from -0.05 to 1.05, so only elements 1 and 3 are
                   ' marked in KdrawElem.
                   DrawTests.Drag(Opened(Of FEM2DDraw)(), -0.05, -0.05, 1.05, 2.05, False)
                   Assert.Equal({0, 1, 0, 1, 0}, KdrawElem)
                   ' Rows are kept when their node, X(CInt(r(0))), lies at x ≤ 1, matching the
                   ' drawn elements.
                   rows = rows.Where(Function(r) X(CInt(r(0))) <= 1).ToList()
                   f = Contour(7)
                   Assert.Contains("最大＝" & Str(rows.Max(Function(r) r(7))) & "    最小＝" & Str(rows.Min(Function(r) r(7))), f.Label1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DisplacementPictures()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   ' With no load nothing moves, and the picture is drawn at a magnification of 1.
                   Nforce = 0
                   CalcTests.Analyse(m, "still.dat")
                   Post(m.MenuDisp)
                   Assert.Equal(1.0F, DispRatio)
                   m = Analysed("cant.dat")
                   Post(m.MenuDisp)
                   Dim d As FEM2Pos6 = Opened(Of FEM2Pos6)()
                   Assert.Contains("変位図", d.Label1.Text)
                   ' A frame dragged up and left stays on its press point; a middle click keeps the pan.
                   DrawTests.BackDrag(d, d.PictureBox1)
                   Assert.Contains("選択領域を拡大しますか？", Boxes.Last())
                   Assert.Equal({50.0F, 50.0F}, DrawTests.Pans(d))
                   ' The plate result is shown in FEM2Pos4, while cant.dat uses FEM2Pos6.
                   m = Analysed("plate.dat")
                   Post(m.MenuDisp)
                   Dim p As FEM2Pos4 = Opened(Of FEM2Pos4)()
                   DrawTests.BackDrag(p, p.PictureBox1)
                   Assert.Contains("選択領域を拡大しますか？", Boxes.Last())
                   ' Button9 shows the MouseShiftP help, and its Button1 hides it rather than
                   ' leaving it visible.
                   p.Button9.PerformClick()
                   Dim h As MouseShiftP = Opened(Of MouseShiftP)()
                   Assert.Contains("50ピクセル", h.Label1.Text)
                   h.Button1.PerformClick()
                   Assert.False(h.Visible)
                   ' A factor typed in TextBox2 and applied with Button10 becomes DispRatio.
                   p.TextBox2.Text = "200"
                   p.Button10.PerformClick()
                   Assert.Equal(200.0F, DispRatio)
               End Sub)
    End Sub

    ''' <summary>
    ''' A model file given as the result file has none of the result's markers.
    ''' </summary>
    <Fact>
    Public Sub AResultFileWithoutItsMarkersIsReported()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ' A model file is given as both the model name and the result name. The first
                   ' three jobs must report the unreadable result, but MenuPostKD gives no such
                   ' report.
                   For Each job As Tuple(Of String, MenuItem) In {Tuple.Create("cant.dat", m.MenuDisp), Tuple.Create("plate.dat", m.MenuDisp), Tuple.Create("cant.dat", m.MenuPostM), Tuple.Create("cant.dat", m.MenuPostKD)}
                       job.Item2.PerformClick()
                       Dim f As FEM2Post = Opened(Of FEM2Post)()
                       f.TextBox1.Text = Data(job.Item1)
                       f.TextBox2.Text = Data(job.Item1)
                       f.Button1.PerformClick()
                       If job.Item2 IsNot m.MenuPostKD Then Assert.Contains("結果データファイルを読み込めません！", Boxes.Last())
                   Next
                   ' The last box comes from the key-value job and holds its heading and 片持ち梁.
                   Assert.Contains("解析結果の主要値表示", Boxes.Last())
                   Assert.Contains("片持ち梁", Boxes.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub KeyValuesOfAPlateEndWithMises()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Analysed("plate.dat")
                   Post(m.MenuPostKD)
                   ' Trailing whitespace is trimmed before splitting on CRLF, so the last element
                   ' is the last text line, and CalcRes is also put on the clipboard.
                   Dim lines() As String = CalcRes.TrimEnd().Split({vbCrLf}, StringSplitOptions.None)
                   Assert.StartsWith("σmises", lines.Last())
                   Assert.Equal(CalcRes, Clipboard.GetText())
               End Sub)
    End Sub

    <Fact>
    Public Sub RoundingWritesACopyBesideTheResult()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Analysed("cant.dat")
                   Dim target As String = Data("round.rep")
                   m.MenuPostM.PerformClick()
                   Dim f As FEM2Post = Opened(Of FEM2Post)()
                   ' Matches a modal form whose type name contains DialogForm. The handler sets
                   ' the save dialog's file name, sets KfileOK to 1 and closes the form, running
                   ' inside that form's own loop.
                   Handlers("DialogForm") = Sub(d As Form)
                                                f.SaveFileDialog1.FileName = target
                                                KfileOK = 1
                                                d.Close()
                                            End Sub
                   f.Button1.PerformClick()
                   Assert.Contains("端数処理した解析結果のファイル出力が終了しました。", Boxes.Last())
                   ' The rounded copy has as many lines as the result file Fy.
                   Assert.Equal(File.ReadAllLines(Fy).Length, File.ReadAllLines(target).Length)
               End Sub)
    End Sub
End Class
