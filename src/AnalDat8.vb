''' <summary>
''' 構造モデルの移動: shifts every node and every positional-load point of the model in memory.
''' </summary>
Public Class AnalDat8

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim dx, dy As Single

        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        dx = CSng(Val(TextBox1.Text))
        dy = CSng(Val(TextBox2.Text))
        For i = 1 To Npoint
            X(i) += dx
            Y(i) += dy
        Next
        ' Positional loads are placed by their coordinates at calculation time, so they move too.
        For i = 1 To NforceA
            XFA(i) += dx
            YFA(i) += dy
        Next
        KdataChange = 1
        MsgBox("構造モデルを移動しました。" & Cr & "入力データファイルへの保存が必要です!", MsgBoxStyle.OkOnly, "構造モデルの移動終了")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub AnalDat8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Ntype = 4 Then
            Label2.Text = "R方向移動量"
            Label3.Text = "Z方向移動量"
        End If
        TextBox1.Text = Str(0)
        TextBox2.Text = Str(0)
    End Sub
End Class
