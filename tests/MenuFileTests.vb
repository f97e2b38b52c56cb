''' <summary>
''' Start, reading, saving, options, Therm2D input, recent files and 終了, through FEM2Menu's menu
''' items and AnalDat6.
''' </summary>
Public Class MenuFileTests

    ''' <summary>
    ''' Calls the recent-files menu's protected OnPopup, as opening the menu would, so its item
    ''' texts are rebuilt before they are checked.
    ''' </summary>
    Private Shared Sub Popup(ByVal m As FEM2Menu)
        Invoke(m.UseFileB, "OnPopup", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub StartLoadsOptionsAndRecentFiles()
        Ui.Run(Sub()
                   ' FEM2Menu.tmp holds the option states, with 0 unchecking MenuOpt1 and 1
                   ' checking MenuOpt2. FEM2UFileB.tmp lists one recent file, so only the first
                   ' item is enabled.
                   File.WriteAllLines(Path.Combine(Application.StartupPath, "FEM2Menu.tmp"), {"0", "1", "1", "1", "0"})
                   File.WriteAllLines(Path.Combine(Application.StartupPath, "FEM2UFileB.tmp"), {Data("cant.dat")})
                   Dim m As FEM2Menu = Menu()
                   Assert.False(m.MenuOpt1.Checked)
                   Assert.True(m.MenuOpt2.Checked)
                   Assert.Equal("1: " & Data("cant.dat"), m.UseFileB1.Text)
                   Assert.False(m.UseFileB2.Enabled)
               End Sub)
    End Sub

    <Fact>
    Public Sub ReadListsTheFileOnceAndSetsTheResultName()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ' Fy is preset so the assertion shows that reading replaces it with the model's
                   ' name ending in .rep, in the work folder.
                   Fy = "old.rep"
                   ReadModel(m, "cant.dat")
                   Assert.Equal(13, Npoint)
                   Assert.Equal(Data("cant.dat"), Fm)
                   Assert.Equal(Path.Combine(Work, "cant.rep"), Fy)
                   Popup(m)
                   Assert.Equal("1: " & Data("cant.dat"), m.UseFileB1.Text)
                   ' Reading the same file again adds no second entry, so UseFileB2 stays
                   ' disabled.
                   ReadModel(m, "cant.dat")
                   Popup(m)
                   Assert.False(m.UseFileB2.Enabled)
                   ' The next start finds the names.
                   Assert.Equal({Data("cant.dat"), Fy}, File.ReadAllLines(Path.Combine(Application.StartupPath, "FEM2D.tmp")))
               End Sub)
    End Sub

    <Fact>
    Public Sub AFileThatIsNotModelDataChangesNothing()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   ' therm.dat is refused as model data, and the model, Fm and the recent-file
                   ' list all keep their earlier values.
                   ReadModel(m, "therm.dat")
                   Assert.Contains("データファイルが違います！", Boxes.Last())
                   Assert.Equal(13, Npoint)
                   Assert.Equal(1, Ntype)
                   Assert.Equal(Data("cant.dat"), Fm)
                   Assert.Equal("", UFileB(2))
                   ReadModel(m, "missing.dat")
                   Assert.Contains("入力データファイルが開けません！", Boxes.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheModelAndABackupWhileTheOptionIsOn()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   Dim target As String = Data("saved.dat")
                   ' Two saves to one target, with X(5) set to 11 and then 12. The second save
                   ' backs up the first file, so saved.bak holds " 11," while the target reads
                   ' back 12.
                   For i As Integer = 1 To 2
                       m.MenuFile3.PerformClick()
                       Dim f As AnalDat6 = Opened(Of AnalDat6)()
                       f.TextBox1.Text = target
                       X(5) = 10 + i
                       f.Button1.PerformClick()
                   Next
                   ' A save clears KdataChange and makes the target the current model file.
                   Assert.Equal(0, KdataChange)
                   Assert.Equal(target, Fm)
                   Assert.Contains(" 11,", File.ReadAllText(Data("saved.bak")))
                   DfileInputU(target)
                   Assert.Equal(12.0F, X(5))
                   ' Option off: no new backup.
                   m.MenuOpt1.PerformClick()
                   File.Delete(Data("saved.bak"))
                   m.MenuFile3.PerformClick()
                   Opened(Of AnalDat6)().Button1.PerformClick()
                   Assert.False(File.Exists(Data("saved.bak")))
               End Sub)
    End Sub

    <Fact>
    Public Sub OptionsAreKeptAcrossRestarts()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ' Closing the menu keeps the option states for the next Menu(). The other
                   ' options are at their defaults, because Reset deleted the settings files.
                   m.MenuOpt3.PerformClick()
                   m.Close()
                   m = Menu()
                   Assert.True(m.MenuOpt1.Checked)
                   Assert.False(m.MenuOpt3.Checked)
                   Assert.Equal(0, Koption(3))
               End Sub)
    End Sub

    <Fact>
    Public Sub Therm2DMeshBecomesAnUnsavedPlaneStressModel()
        Ui.Run(Sub()
                   Dim m As FEM2Menu = Menu()
                   ReadModel(m, "cant.dat")
                   ' The Therm2D input box opens empty, not with cant.dat. The mesh read replaces
                   ' the model and has no restraints, loads or material values.
                   m.MenuFile9.PerformClick()
                   Dim f As AnalDat6 = Opened(Of AnalDat6)()
                   Assert.Equal("", f.TextBox1.Text)
                   f.TextBox1.Text = Data("therm.dat")
                   f.Button1.PerformClick()
                   Assert.Equal({1, 13, 2, 0, 1, 0}, {Ntype, Npoint, Nelem, Nbound, Nmat, Nforce})
                   Assert.Equal("伝熱モデル", Title)
                   Assert.Equal(11, NNelem(2, 5) - 2)
                   Assert.Equal(0.0F, DataMat(1, 1))
                   ' Fm is cleared, so the converted mesh counts as unsaved and 終了 asks before
                   ' quitting.
                   Assert.Equal("", Fm)
                   Dim num As Integer
                   DataCheck(0, num)
                   Assert.Contains("拘束節点数が 0", Boxes.Last())
                   Assert.Contains("ヤング率", Boxes.Last())
                   ' 終了 warns of unsaved data; No keeps the program running.
                   Answer = MsgBoxResult.No
                   m.MenuEnd.PerformClick()
                   Assert.Contains("保存なしでよいですか？", Boxes.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub RecentFileItemReopensTheFile()
        Ui.Run(Sub()
                   ' Two recent files, plate first. Opening the second moves cant.dat to the top
                   ' of the list.
                   File.WriteAllLines(Path.Combine(Application.StartupPath, "FEM2UFileB.tmp"), {Data("plate.dat"), Data("cant.dat")})
                   Dim m As FEM2Menu = Menu()
                   m.UseFileB2.PerformClick()
                   Opened(Of AnalDat6)().Button1.PerformClick()
                   Assert.Equal(13, Npoint)
                   Popup(m)
                   Assert.Equal("1: " & Data("cant.dat"), m.UseFileB1.Text)
                   Assert.Equal("2: " & Data("plate.dat"), m.UseFileB2.Text)
                   ' Unsaved changes: the warning first, and No keeps them.
                   X(5) = 99 : KdataChange = 1
                   ' With unsaved edits, answering No to the warning opens no AnalDat6 and keeps
                   ' X(5).
                   Answer = MsgBoxResult.No
                   m.UseFileB2.PerformClick()
                   Assert.Contains("保存なしでよいですか？", Boxes.Last())
                   Assert.Empty(Application.OpenForms.OfType(Of AnalDat6)())
                   Assert.Equal(99.0F, X(5))
               End Sub)
    End Sub
End Class
