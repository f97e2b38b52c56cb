''' <summary>
''' 体積計算の実行: reads the saved model file again, checks it, and integrates each element's
''' volume and weight over 3 × 3 Gauss points, with the weighting FEM2Cal3 uses for body forces.
''' </summary>
Public Class FEM2Vol

    ''' <summary>
    ''' 8-node shape functions and their derivatives at (s, t) into Shape, Ds and Dt.
    ''' </summary>
    Private Sub ShapeDeriv(ByVal s As Double, ByVal t As Double)
        Dim sn() As Double = {0, -1, 0, 1, 1, 1, 0, -1, -1}
        Dim tn() As Double = {0, -1, -1, -1, 0, 1, 1, 1, 0}
        Dim i As Integer
        Dim a, b As Double
        For i = 1 To 8
            a = 1 + s * sn(i)
            b = 1 + t * tn(i)
            If i Mod 2 = 1 Then
                ' Corners: (1 + s·si)(1 + t·ti)(s·si + t·ti − 1) / 4.
                Shape(i) = a * b * (s * sn(i) + t * tn(i) - 1) / 4
                Ds(i) = sn(i) * b * (2 * s * sn(i) + t * tn(i)) / 4
                Dt(i) = tn(i) * a * (s * sn(i) + 2 * t * tn(i)) / 4
            ElseIf sn(i) = 0 Then
                Shape(i) = (1 - s * s) * b / 2
                Ds(i) = -s * b
                Dt(i) = tn(i) * (1 - s * s) / 2
            Else
                Shape(i) = a * (1 - t * t) / 2
                Ds(i) = sn(i) * (1 - t * t) / 2
                Dt(i) = -t * a
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh, num, ie, i, j, k, m, node As Integer
        Dim d1, d2, d3, d4, r, dj, v, vol, wgt As Double
        Dim pg() As Double = {0, -0.7745967, 0, 0.7745967}
        Dim wg() As Double = {0, 5 / 9, 8 / 9, 5 / 9}
        Dim s As String

        Fm = TextBox1.Text
        Call DfileRead(Fm, kh)
        If kh < 0 Then Exit Sub
        Call DataCheck(0, num)
        If num > 0 Then Exit Sub
        For ie = 1 To Nelem
            m = NumMat(ie)
            For i = 1 To 3
                For j = 1 To 3
                    Call ShapeDeriv(pg(i), pg(j))
                    d1 = 0 : d2 = 0 : d3 = 0 : d4 = 0 : r = 0
                    For k = 1 To 8
                        node = NNelem(ie, k)
                        d1 += Ds(k) * X(node)
                        d2 += Ds(k) * Y(node)
                        d3 += Dt(k) * X(node)
                        d4 += Dt(k) * Y(node)
                        r += Shape(k) * X(node)
                    Next
                    dj = d1 * d4 - d2 * d3
                    If dj <= 0 Then
                        MsgBox("要素" & LTrim(Str(ie)) & "でヤコビアン面積が負か０になりました。", , "計算エラー")
                        Exit Sub
                    End If
                    v = dj * wg(i) * wg(j)
                    ' The axisymmetric body is the full ring; its specific weight is column 3.
                    If Ntype = 4 Then
                        v *= Dpai * r
                        wgt += v * DataMat(m, 3)
                    Else
                        v *= DataMat(m, 3)
                        wgt += v * DataMat(m, 4)
                    End If
                    vol += v
                Next
            Next
        Next
        s = "体積 =" & Str(vol) & vbCrLf & "重量 =" & Str(wgt)
        If Ntype = 4 Then s = s & vbCrLf & "（軸対称体の全周）"
        MsgBox(s, , "体積計算")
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
        End If
    End Sub

    Private Sub FEM2Vol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
