''' <summary>
''' 固定境界の一括設定: fixes the ticked directions of every node inside an X range and a Y range
''' (ends included; equal ends mean a line), merged with the existing restraints.
''' </summary>
Public Class FEM2Dat3
    ''' <summary>
    ''' Tolerance of the range, small against the model's size.
    ''' </summary>
    Dim Tol As Single

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, k, nb, nd, n0 As Integer
        Dim x1, x2, y1, y2 As Single
        Dim fix(3) As Integer

        x1 = CSng(Val(TextBox1.Text))
        x2 = CSng(Val(TextBox2.Text))
        y1 = CSng(Val(TextBox3.Text))
        y2 = CSng(Val(TextBox4.Text))
        If CheckBox1.Checked Then fix(1) = 1
        If CheckBox2.Checked Then fix(2) = 1
        If CheckBox3.Checked And Ndim = 3 Then fix(3) = 1
        If fix(1) + fix(2) + fix(3) = 0 Then
            MsgBox("固定する方向を指定してください！", , "データエラー")
            Exit Sub
        End If
        Dim inside(Npoint) As Integer
        nb = 0
        For i = 1 To Npoint
            If X(i) >= x1 - Tol And X(i) <= x2 + Tol And Y(i) >= y1 - Tol And Y(i) <= y2 + Tol Then
                inside(i) = 1
                nb += 1
            End If
        Next
        If nb = 0 Then
            MsgBox("指定した範囲に節点がありません！", , "データエラー")
            Exit Sub
        End If
        n0 = Nbound
        Nbound = n0 + nb
        Call ModelResize()
        For i = 1 To Npoint
            If inside(i) > 0 Then
                n0 += 1
                Nrest(n0) = i
                For k = 1 To Ndim
                    Jdirect(n0, k) = fix(k)
                    Vdirect(n0, k) = 0
                Next
            End If
        Next
        Call BoundDupCheck(nd)
        KdataChange = 1
        MsgBox(LTrim(Str(nb)) & "節点を固定しました。" & Cr & "入力データファイルへの保存が必要です!", MsgBoxStyle.OkOnly, "固定境界の一括設定終了")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The check boxes carry the restraint grid's direction names for the problem type, and the
    ''' ranges start at the model's extent.
    ''' </summary>
    Private Sub FEM2Dat3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim xmin, xmax, ymin, ymax As Single
        xmin = X(1) : xmax = X(1) : ymin = Y(1) : ymax = Y(1)
        For i = 1 To Npoint
            xmin = Math.Min(xmin, X(i)) : xmax = Math.Max(xmax, X(i))
            ymin = Math.Min(ymin, Y(i)) : ymax = Math.Max(ymax, Y(i))
        Next
        Tol = 0.00001 * Math.Max(xmax - xmin, ymax - ymin)
        Select Case Ntype
            Case 3
                CheckBox1.Text = "W"
                CheckBox2.Text = "θX"
                CheckBox3.Text = "θY"
            Case 4
                Label2.Text = "R座標"
                Label3.Text = "Z座標"
                CheckBox1.Text = "R"
                CheckBox2.Text = "Z"
        End Select
        CheckBox3.Visible = (Ndim = 3)
        TextBox1.Text = Str(xmin)
        TextBox2.Text = Str(xmax)
        TextBox3.Text = Str(ymin)
        TextBox4.Text = Str(ymax)
    End Sub
End Class
