''' <summary>
''' Lets the user pick which stress component to show for the current analysis type, and shows the
''' maximum-value section of the result file. On load, Ntype sets the button labels and hides unused
''' buttons, then the shared Kvalue is clamped and its button is checked. Button1 writes the checked
''' index back to Kvalue before opening FEM2Pos2. Button3 reads the maximum-value block from Fy
''' through ResMaxDataU once and keeps it in Res for later clicks. Button2 closes the form.
''' </summary>
Public Class FEM2Pos1
    ''' <summary>
    ''' In VB an unset String equals "", so Button3 treats Res as empty until ResMaxDataU has filled
    ''' it.
    ''' </summary>
    Dim Res As String
    Private Sub ResMaxDataU()
        Dim Lin As String
        Dim ii, jpos, NumType As Integer

        Dim myReader As StreamReader
        myReader = New StreamReader(Fy)
        ' Worked case: Ntype 2 keeps the 2 header lines plus 8 lines, a 10-line message. Any Ntype
        ' outside 1 to 4 leaves both counts at 0, so only the two header lines are kept.
        Select Case Ntype
            Case 1
                jpos = 2  '  数値データの最大値(変数数）
                NumType = 7  '  ファイルの行数
            Case 2  '  2次元平面
                jpos = 2  '  数値データの最大値(変数数）
                NumType = 8  '  ファイルの行数
            Case 3
                jpos = 3  '  数値データの最大値(変数数）
                NumType = 9  '  ファイルの行数
            Case 4  '  軸対称初場
                jpos = 2  '  数値データの最大値(変数数）
                NumType = 8  '  ファイルの行数
        End Select
        ' The loop also stops at end of file. If the marker is missing, every later ReadLine
        ' returns Nothing, which & joins as empty text, so Res holds only the Cr joins.
        Do
            Lin = myReader.ReadLine()
        Loop Until Lin Is Nothing OrElse Lin = "＜最大値データ＞"
        ' The two lines right after the marker are always kept as the start of the message.
        Lin = myReader.ReadLine()
        Res = Lin
        Lin = myReader.ReadLine()
        Res = Res & Cr & Lin
        ' These jpos lines are read and dropped and never reach Res. Type 3 skips 3 lines and
        ' keeps 9; the other types skip 2 and keep 7 or 8.
        For ii = 1 To jpos
            Lin = myReader.ReadLine()
        Next ii
        For ii = 1 To NumType
            Lin = myReader.ReadLine()
            Res = Res & Cr & Lin
        Next ii

        myReader.Close()                                               '  ファイルを閉じる

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Reset first so a value left from an earlier click or form cannot open FEM2Pos2 when no
        ' button is checked.
        Kvalue = 0
        If RadioButton1.Checked Then
            Kvalue = 1
        ElseIf RadioButton2.Checked Then
            Kvalue = 2
        ElseIf RadioButton3.Checked Then
            Kvalue = 3
        ElseIf RadioButton4.Checked Then
            Kvalue = 4
        ElseIf RadioButton5.Checked Then
            Kvalue = 5
        ElseIf RadioButton6.Checked Then
            Kvalue = 6
        ElseIf RadioButton7.Checked Then
            Kvalue = 7
        ElseIf RadioButton8.Checked Then
            Kvalue = 8
        ElseIf RadioButton9.Checked Then
            Kvalue = 9
        ElseIf RadioButton10.Checked Then
            Kvalue = 10
        ElseIf RadioButton11.Checked Then
            Kvalue = 11
        End If

        ' Kvalue is set before the new FEM2Pos2 is created and shown. Each click makes a new
        ' instance, so several can be open at once.
        If Kvalue > 0 Then
            Dim data As New FEM2Pos2
            data.Show()
        Else
            MsgBox("変数を選択してください。", 0, "変数選択エラー")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The file is read only on the first click. Later clicks reuse Res even if Fy or Ntype has
        ' changed since then.
        If Res = "" Then ResMaxDataU()
        MsgBox(Res, 0, "最大値データ")
    End Sub

    Private Sub FEM2Pos1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Visible buttons per type: 7 for type 1, 8 for types 2 and 4, and 9 or 11 for type 3
        ' depending on Kversion.
        Select Case Ntype
            Case 1
                RadioButton1.Text = "σx"
                RadioButton2.Text = "σy"
                RadioButton3.Text = "τxy"
                RadioButton4.Text = "σmax"
                RadioButton5.Text = "σmin"
                RadioButton6.Text = "τmax"
                RadioButton7.Text = "σmises"
                RadioButton8.Enabled = False
                RadioButton8.Visible = False
                RadioButton9.Enabled = False
                RadioButton9.Visible = False
                RadioButton10.Visible = False
                RadioButton10.Enabled = False
                RadioButton11.Visible = False
                RadioButton11.Enabled = False
                ' Clamp example: a Kvalue of 10 left over from a type 3 session becomes 1, so the
                ' check below never lands on a hidden button.
                If Kvalue > 7 Then Kvalue = 1

            Case 2
                RadioButton1.Text = "σx"
                RadioButton2.Text = "σy"
                RadioButton3.Text = "σz"
                RadioButton4.Text = "τxy"
                RadioButton5.Text = "σmax"
                RadioButton6.Text = "σmin"
                RadioButton7.Text = "τmax"
                RadioButton8.Text = "σmises"
                RadioButton9.Enabled = False
                RadioButton9.Visible = False
                RadioButton10.Visible = False
                RadioButton10.Enabled = False
                RadioButton11.Visible = False
                RadioButton11.Enabled = False
                If Kvalue > 8 Then Kvalue = 1

            Case 3
                RadioButton1.Text = "σx"
                RadioButton2.Text = "σy"
                RadioButton3.Text = "τxy"
                RadioButton4.Text = "τxz"
                RadioButton5.Text = "τyz"
                If Kversion = 2 Then
                    RadioButton6.Text = "σmax"
                    RadioButton7.Text = "σmin"
                    RadioButton8.Text = "τmax"
                    RadioButton9.Text = "σmises"
                    RadioButton10.Visible = False
                    RadioButton10.Enabled = False
                    RadioButton11.Visible = False
                    RadioButton11.Enabled = False
                    If Kvalue > 9 Then Kvalue = 1
                Else
                    RadioButton6.Text = "σmax"
                    RadioButton7.Text = "σmax(裏)"
                    RadioButton8.Text = "σmin"
                    RadioButton9.Text = "σmin(裏)"
                    RadioButton10.Text = "τmax"
                    RadioButton11.Text = "σmises"
                End If

            Case 4
                RadioButton1.Text = "σr"
                RadioButton2.Text = "σz"
                RadioButton3.Text = "σθ"
                RadioButton4.Text = "τrz"
                RadioButton5.Text = "σmax"
                RadioButton6.Text = "σmin"
                RadioButton7.Text = "τmax"
                RadioButton8.Text = "σmises"
                RadioButton9.Visible = False
                RadioButton9.Enabled = False
                RadioButton10.Visible = False
                RadioButton10.Enabled = False
                RadioButton11.Visible = False
                RadioButton11.Enabled = False
                If Kvalue > 8 Then Kvalue = 1
        End Select
        ' This catches 0 or negative values. For Ntype 1 to 4, Kvalue now lies between 1 and that
        ' type's visible button count. For other Ntype values there is no upper clamp, so a Kvalue
        ' above 11 checks nothing.
        If Kvalue < 1 Then Kvalue = 1
        ' The button checked here is what Button1 reads back if the user accepts the default.
        Select Case Kvalue
            Case 1
                RadioButton1.Checked = True
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
            Case 4
                RadioButton4.Checked = True
            Case 5
                RadioButton5.Checked = True
            Case 6
                RadioButton6.Checked = True
            Case 7
                RadioButton7.Checked = True
            Case 8
                RadioButton8.Checked = True
            Case 9
                RadioButton9.Checked = True
            Case 10
                RadioButton10.Checked = True
            Case 11
                RadioButton11.Checked = True
        End Select
    End Sub

End Class
