''' <summary>
''' 説明 of FEM2Pos4: how Shift + mouse turns the plate's 3-D displacement picture, as its mouse
''' handlers and RotateCalc do it.
''' </summary>
Public Class MouseShiftP

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub MouseShiftP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As String
        s = "Shiftキーを押したまま、マウスの左ボタンでドラッグして離すと回転します。" & vbCrLf
        s &= "ドラッグが50ピクセルに満たないときは回転しません。" & vbCrLf
        s &= "回転角は50ピクセルのドラッグにつき3°です。" & vbCrLf & vbCrLf
        s &= "・作画領域の上下1/5の中でドラッグ：鉛直軸まわりに回転" & vbCrLf
        s &= "・左右1/5の中でドラッグ：水平軸まわりに回転" & vbCrLf
        s &= "・それ以外（中央のまわり）でドラッグ：視線軸まわりに回転" & vbCrLf
        s &= "　（時計回りのドラッグで時計回りに回転）" & vbCrLf & vbCrLf
        s &= "ホーム：鉛直軸まわりに30°回転した表示に戻ります。"
        Label1.Text = s
    End Sub
End Class
