''' <summary>
''' 構造解析の実行 (FEM2Calc, FEM2Cal3) and 体積計算の実行 (FEM2Vol), from the 計算 menu.
''' </summary>
Public Class CalcTests

    ''' <summary>
    ''' Saves the model in memory as name, then runs the analysis on it from the menu.
    ''' </summary>
    Friend Shared Sub Analyse(ByVal m As FEM2Menu, ByVal name As String, Optional ByVal passes As String = Nothing)
        ' Saves the current in-memory model under name and clears KdataChange after the save. It
        ' then opens FEM2Calc from the menu. When passes is given, it ticks CheckBox1 and types
        ' passes into TextBox3 before running.
        DfileOutU(Data(name))
        KdataChange = 0
        Fm = Data(name)
        m.MenuCal.PerformClick()
        Dim f As FEM2Calc = Opened(Of FEM2Calc)()
        If passes IsNot Nothing Then
            f.CheckBox1.Checked = True
            f.TextBox3.Text = passes
        End If
        f.Button1.PerformClick()
    End Sub

    ''' <summary>
    ''' The rows of a block of the result file: the lines after its marker and header, as numbers.
    ''' </summary>
    Friend Shared Function Block(ByVal marker As String) As List(Of Single())
        Dim rows As New List(Of Single())
        Dim lines() As String = File.ReadAllLines(Fy)
        ' Rows begin two lines after the marker, which skips its header. They end at a line
        ' starting with "-" or at the end of the file. Val turns any non-numeric field into 0.
        Dim i As Integer = Array.IndexOf(lines, marker) + 2
        Do While i < lines.Length AndAlso Not lines(i).StartsWith("-")
            rows.Add(lines(i).Split(","c).Select(Function(s) CSng(Val(s))).ToArray())
            i += 1
        Loop
        Return rows
    End Function

    <Fact>
    Public Sub UniformTensionGivesTheExactStretchAndStress()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   ' Clears direction 2 of restraints 2 and 3, so only restraint 1 still holds the
                   ' fixed end in that direction.
                   Jdirect(2, 2) = 0 : Jdirect(3, 2) = 0
                   Nforce = 3 : ReDim KPforce(3), Force(3, 2)
                   KPforce(1) = 5 : KPforce(2) = 8 : KPforce(3) = 13
                   ' Loads of 200/6, 800/6 and 200/6 (ratio 1:4:1) on the three free-end nodes
                   ' total 200. This is the end's share for a uniform pull on an 8-node edge. On
                   ' an end of height 2, it gives the stress of 100 checked below.
                   Force(1, 1) = 200 / 6 : Force(2, 1) = 800 / 6 : Force(3, 1) = 200 / 6
                   Analyse(m, "patch.dat")
                   Assert.Contains("計算が終了しました。", Boxes.Last())
                   Assert.Equal(Path.Combine(Work, "patch.rep"), Fy)
                   Dim d As List(Of Single()) = Block("＊＊ 変位等の出力 ＊＊")
                   ' There are 13 rows, one per node of the two 8-node elements: 8 + 8 − 3 shared
                   ' nodes.
                   Assert.Equal(13, d.Count)
                   ' The stretch grows linearly along x. Row 13 at the free end moves 0.005, and
                   ' row 3 moves half that, 0.0025.
                   Assert.Equal(0.005, d(12)(1), 5)
                   Assert.Equal(0.0025, d(2)(1), 5)
                   For Each r As Single() In Block("＊＊ 節点応力の出力 ＊＊")
                       Assert.Equal(100, r(1), 2)
                   Next
               End Sub)
    End Sub

    ''' <summary>
    ''' Choosing the data file also names its result file.
    ''' </summary>
    <Fact>
    Public Sub ChosenDataFileNamesItsResultFile()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   m.MenuCal.PerformClick()
                   Dim f As FEM2Calc = Opened(Of FEM2Calc)()
                   ' Stands in for the dialog: it sets the chosen file and KfileOK as a confirmed
                   ' dialog would, then closes it.
                   Handlers("DialogForm") = Sub(d As Form)
                                                f.OpenFileDialog1.FileName = Data("plate.dat")
                                                KfileOK = 1
                                                d.Close()
                                            End Sub
                   f.Button3.PerformClick()
                   Assert.Equal(Data("plate.dat"), f.TextBox1.Text)
                   Assert.Equal(Path.Combine(Work, "plate.rep"), f.TextBox2.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub CantileverDeflectsAsABeam()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   Analyse(m, "beam.dat")
                   ' Column 2 of row 13 is the free end's movement in direction 2. It is checked
                   ' against a range, not an exact value.
                   Dim tip As Single = Block("＊＊ 変位等の出力 ＊＊")(12)(2)
                   Assert.InRange(tip, -0.27F, -0.22F)
               End Sub)
    End Sub

    <Fact>
    Public Sub LargeDeformationRunConverges()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   Analyse(m, "large.dat", "10")
                   Assert.Contains("繰返し計算回数", Boxes.Last())
                   Dim text As String = File.ReadAllText(Fy)
                   Assert.Contains("大変形計算を適用", text)
                   Assert.Contains("収束計算回数,", text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ModelWithErrorsOrAnOutsideLoadIsNotRun()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   ' Restraint 2 pointing at node 0 makes the data check report an undefined node.
                   ' No result file is then written. Setting it back to 6 restores the saved
                   ' model.
                   Nrest(2) = 0
                   Analyse(m, "bad.dat")
                   Assert.Contains("は定義されていません！", Boxes.Last())
                   Assert.False(File.Exists(Data("bad.rep")))
                   Nrest(2) = 6
                   NforceA = 1 : ReDim XFA(1), YFA(1), ForceA(1, 2)
                   ' x = 50 lies beyond the model's 0..10 span, so the run is refused before
                   ' FEM2Cal3 shows.
                   XFA(1) = 50 : ForceA(1, 2) = -1
                   Analyse(m, "outside.dat")
                   Assert.Contains("座標位置荷重の座標が構造外にあります！", Boxes.Last())
                   Assert.False(Application.OpenForms.OfType(Of FEM2Cal3)().Any(Function(f) f.Visible))
                   Assert.True(m.Visible)
                   ' Just above the top edge of element 1 is near enough to be taken as on it.
                   XFA(1) = 2.6 : YFA(1) = 2.01
                   Analyse(m, "edge.dat")
                   Assert.Contains("計算が終了しました。", Boxes.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub VolumeOfPlaneAndAxisymmetricModels()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   DfileInputU(Data("cant.dat"))
                   ' Nmat is raised and ModelResize is called before material 2's row is written.
                   ' Element 2 then takes it.
                   Nmat = 2 : ModelResize()
                   DataMat(2, 1) = 1000 : DataMat(2, 3) = 2 : DataMat(2, 4) = 0.5F
                   NumMat(2) = 2
                   DfileOutU(Data("two.dat"))
                   For Each name As String In {"two.dat", "ring.dat"}
                       Fm = Data(name)
                       m.MenuVolume.PerformClick()
                       Opened(Of FEM2Vol)().Button1.PerformClick()
                   Next
                   ' The message before last is two.dat's. Each element covers 5 × 2 = 10. Element
                   ' 2 adds 10 × 2 = 20 of volume and 20 × 0.5 = 10 of weight. A total of 30 and
                   ' 10 therefore leaves material 1 with column 3 = 1 and column 4 = 0.
                   Assert.Contains("体積 = 30|", Boxes(Boxes.Count - 2).Replace(vbCrLf, "|"))
                   Assert.Contains("重量 = 10|", Boxes(Boxes.Count - 2).Replace(vbCrLf, "|"))
                   Assert.Contains("体積 = 4.71238", Boxes.Last())
                   Assert.Contains("全周", Boxes.Last())
               End Sub)
    End Sub
End Class
