''' <summary>
''' Contour picture of the nodal stress chosen in FEM2Pos1. Kvalue is the field number in the rows
''' of the 節点応力 block of the result file Fy; it is kept as it was when the form opened.
''' </summary>
Public Class FEM2Pos2
    Dim PicImage As Bitmap
    Dim Kv As Integer
    Dim Vname As String
    Dim Vmax, Vmin As Single
    ''' <summary>
    ''' Nodal values of the chosen stress, indexed by node.
    ''' </summary>
    Dim Sval() As Single

    ''' <summary>
    ''' Reads field Kv of every row after the 節点応力 marker and its header, up to the line of
    ''' dashes. The variable's name is field Kv of the header.
    ''' </summary>
    Private Sub StressRead()
        Dim s As String
        Dim items() As String
        Dim sr As New System.IO.StreamReader(Fy)
        ReDim Sval(Npoint)
        Do
            s = sr.ReadLine()
        Loop Until s Is Nothing OrElse s = "＊＊ 節点応力の出力 ＊＊"
        s = sr.ReadLine()
        Vname = s.Trim("＜"c, "＞"c).Split("、"c)(Kv)
        Do
            s = sr.ReadLine()
            If s Is Nothing OrElse s.StartsWith("-") Then Exit Do
            items = s.Split(","c)
            Sval(CInt(items(0))) = CSng(items(Kv))
        Loop
        sr.Close()
    End Sub

    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim ie, j, k, n, i1, i2, m, a, b As Integer
        Dim ratio, s, t, lv, sx, sy As Single
        Dim shape(8) As Single
        Const nd As Integer = 6
        Dim gx(nd, nd), gy(nd, nd), gv(nd, nd) As Single
        Dim tx(3), ty(3), tv(3) As Single
        Dim px(2), py(2) As Single

        Xlower = 40 : Xupper = PictureBox1.Width - 40 : Ylower = 40 : Yupper = PictureBox1.Height - 40
        ratio = 1.2
        Kaxis = 0
        AxisCheck(Kaxis, KE1, KE2, ratio, XaxisMin, XaxisMax, YaxisMin, YaxisMax, X, Y)
        DrawScale(Kaxis, gr.DpiX, gr.DpiY, Xupper - Xlower, Yupper - Ylower, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        For ie = KE1 To KE2
            If KdrawElem(ie) > 0 Then
                ' Outline, closed from node 8.
                sx = X(NNelem(ie, 8)) : sy = Y(NNelem(ie, 8))
                XYCalc2(Kaxis, sx, sy)
                For j = 1 To 8
                    s = X(NNelem(ie, j)) : t = Y(NNelem(ie, j))
                    XYCalc2(Kaxis, s, t)
                    gr.DrawLine(Pens.Black, sx, sy, s, t)
                    sx = s : sy = t
                Next
                If Vmax = Vmin Then Continue For
                ' Position and value on an nd × nd grid of the element's (s, t) square.
                For i1 = 0 To nd
                    For i2 = 0 To nd
                        FEM2DDraw.ShapeFuncS(-1 + 2 * i1 / nd, -1 + 2 * i2 / nd, shape)
                        gx(i1, i2) = 0 : gy(i1, i2) = 0 : gv(i1, i2) = 0
                        For j = 1 To 8
                            n = NNelem(ie, j)
                            gx(i1, i2) += shape(j) * X(n)
                            gy(i1, i2) += shape(j) * Y(n)
                            gv(i1, i2) += shape(j) * Sval(n)
                        Next
                        XYCalc2(Kaxis, gx(i1, i2), gy(i1, i2))
                    Next
                Next
                ' Two triangles per grid cell; a level that separates a triangle's corners is drawn
                ' as the straight segment between the two crossed edges.
                For i1 = 0 To nd - 1
                    For i2 = 0 To nd - 1
                        For m = 0 To 1
                            tx(0) = gx(i1, i2) : ty(0) = gy(i1, i2) : tv(0) = gv(i1, i2)
                            tx(1) = gx(i1 + 1, i2 + 1) : ty(1) = gy(i1 + 1, i2 + 1) : tv(1) = gv(i1 + 1, i2 + 1)
                            tx(2) = gx(i1 + m, i2 + 1 - m) : ty(2) = gy(i1 + m, i2 + 1 - m) : tv(2) = gv(i1 + m, i2 + 1 - m)
                            For k = 0 To 10
                                lv = Vmin + k * (Vmax - Vmin) / 10
                                n = 0
                                For j = 0 To 2
                                    a = j : b = (j + 1) Mod 3
                                    If (tv(a) >= lv) <> (tv(b) >= lv) And n < 2 Then
                                        s = (lv - tv(a)) / (tv(b) - tv(a))
                                        px(n) = tx(a) + s * (tx(b) - tx(a))
                                        py(n) = ty(a) + s * (ty(b) - ty(a))
                                        n += 1
                                    End If
                                Next
                                ' Blue at the minimum to red at the maximum.
                                If n = 2 Then
                                    Dim pen As New Pen(Color.FromArgb(CInt(25.5 * k), 0, CInt(255 - 25.5 * k)))
                                    gr.DrawLine(pen, px(0), py(0), px(1), py(1))
                                    pen.Dispose()
                                End If
                            Next
                        Next
                    Next
                Next
            End If
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FEM2Pos2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ie, j, n As Integer
        Dim s As String
        Kv = Kvalue
        StressRead()
        ' The extremes are taken over the drawn elements only, from a node of the first of them.
        n = 0
        For ie = KE1 To KE2
            If KdrawElem(ie) <= 0 Then Continue For
            If n = 0 Then n = NNelem(ie, 1) : Vmax = Sval(n) : Vmin = Sval(n)
            For j = 1 To 8
                n = NNelem(ie, j)
                If Sval(n) > Vmax Then Vmax = Sval(n)
                If Sval(n) < Vmin Then Vmin = Sval(n)
            Next
        Next
        s = "等高線図    " & Vname & "    最大＝" & Str(Vmax) & "    最小＝" & Str(Vmin)
        If Vmax = Vmin Then s &= "    （最大と最小が等しいため等高線なし）"
        Label1.Text = Title & vbCrLf & s
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.Image = PicImage
        Dim gr As Graphics = Graphics.FromImage(PicImage)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()
    End Sub
End Class
