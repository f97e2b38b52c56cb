''' <summary>
''' 体積計算の実行: reads the saved model file again, checks it, and integrates each element's
''' volume and weight over 3 × 3 Gauss points, with the weighting FEM2Cal3 uses for body forces.
''' </summary>
Public Class FEM2Vol

    ''' <summary>
    ''' Reads the file named in TextBox1 through DfileRead and stops without a message when kh comes
    ''' back negative. It also stops when DataCheck counts any error. Otherwise it integrates over
    ''' every element with 3 × 3 Gauss points, then shows the volume and the weight and closes the
    ''' form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh, num, ie, i, j, k, m, node As Integer
        Dim d1, d2, d3, d4, r, dj, v, vol, wgt As Double
        ' Both arrays are indexed from 1, so element 0 is never read. ±0.7745967 with weights 5/9,
        ' 8/9, 5/9 is the three-point Gauss–Legendre rule, and the weights in each direction sum
        ' to 2. For example, a parallelogram of area A has dj = A/4 at every point, and the nine
        ' products wg(i)·wg(j) sum to 4, so the element contributes exactly A.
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
                    ' The sums below read Ds, Dt and Shape, so the shape functions are set at
                    ' (pg(i), pg(j)) before the loop over the 8 nodes.
                    Call FEM2Cal3.ShapeFunc(pg(i), pg(j))
                    d1 = 0 : d2 = 0 : d3 = 0 : d4 = 0 : r = 0
                    For k = 1 To 8
                        node = NNelem(ie, k)
                        d1 += Ds(k) * X(node)
                        d2 += Ds(k) * Y(node)
                        d3 += Dt(k) * X(node)
                        d4 += Dt(k) * Y(node)
                        r += Shape(k) * X(node)
                    Next
                    ' This is the Jacobian determinant x,s·y,t − y,s·x,t. A zero or negative value
                    ' ends the whole run with the element's number, and no volume is shown.
                    dj = d1 * d4 - d2 * d3
                    If dj <= 0 Then
                        MsgBox("要素" & LTrim(Str(ie)) & "でヤコビアン面積が負か０になりました。", , "計算エラー")
                        Exit Sub
                    End If
                    v = dj * wg(i) * wg(j)
                    ' The axisymmetric body is the full ring; its specific weight is column 3.
                    If Ntype = 4 Then
                        ' r is x interpolated by the shape functions at this point, so each
                        ' point's area is swept around the axis.
                        v *= Dpai * r
                        wgt += v * DataMat(m, 3)
                    Else
                        ' Outside Ntype 4, column 3 scales the area, and column 4 turns that
                        ' volume into weight.
                        v *= DataMat(m, 3)
                        wgt += v * DataMat(m, 4)
                    End If
                    vol += v
                Next
            Next
        Next
        ' vol and wgt start at 0 as Double locals and collect all elements' points.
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
        ' TmpFileIn is called only when no model file name is set yet.
        If Fm = "" Then Call TmpFileIn()
        TextBox1.Text = Fm
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' A confirmed dialog is reported through the shared KfileOK flag.
        KfileOK = 1
    End Sub
End Class
