''' <summary>
''' 構造解析の実行: reads the saved model file again, checks it, sets the run's mode and starts
''' FEM2Cal3, whose Load handler runs the analysis and writes the result file Fy.
''' </summary>
Public Class FEM2Calc

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh, num As Integer

        Fm = TextBox1.Text
        Fy = TextBox2.Text
        Call DfileRead(Fm, kh)
        If kh < 0 Then Exit Sub
        ' The solver checks nothing itself, so a model with errors is not run.
        Call DataCheck(0, num)
        If num > 0 Then Exit Sub
        Call TmpFileOut()
        ' More than one pass needs the large-deformation mode, where FEM2Cal3 allocates Tfx.
        If CheckBox1.Checked Then
            KindDPL = 1
            NKmax = CInt(Val(TextBox3.Text))
            EpsCalc = CSng(Val(TextBox4.Text))
        Else
            KindDPL = 0
            NKmax = 1
        End If
        ' FEM2Cal3 calls DoEvents while it runs, so a second click must not start a second run.
        Button1.Enabled = False
        Dim F As New FEM2Cal3
        F.Show()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim s As String = FileAsk(OpenFileDialog1, Fm)

        If s <> "" Then
            Fm = s
            TextBox1.Text = Fm
            Call FileName(Fm, s)
            Fy = s & ".rep"
            TextBox2.Text = Fy
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        TextBox3.Enabled = CheckBox1.Checked
        TextBox4.Enabled = CheckBox1.Checked
    End Sub

    Private Sub FEM2Calc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String = ""

        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
        Call FileName(Fm, s)
        Fy = s & ".rep"
        TextBox2.Text = Fy
        TextBox3.Text = "10"
        TextBox4.Text = "0.0001"
        TextBox3.Enabled = False
        TextBox4.Enabled = False
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
