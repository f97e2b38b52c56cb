''' <summary>
''' Draws a perspective view of an 8-node element mesh, with the undeformed outline in black when
''' Kstruct is on and the deformed outline in blue, where model Z is offset by DispRatio times the
''' first column of Tdisp. Each button and mouse handler sets the mode flags (InitFlag, KmouseDrag,
''' KparamChange, KindRot) and then calls InitDrawExe or ReDrawExe. Both render into the bitmap
''' PicImage through DrawExecute, which rebuilds model coordinates, projects them, fits the scale,
''' draws, and records an undo entry. Middle-drag panning and wheel zooming only re-blit that
''' bitmap, while left-drag zooms to the framed elements, Shift+left-drag rotates, and right-click
''' marks a node. Up to nine view states are kept in the store arrays for Button6 to step back
''' through.
''' </summary>
Public Class FEM2Pos4

    Dim PicImage As Bitmap
    Dim LabBuf As String
    ''' <summary>
    ''' InitFlag 0 makes DrawExecute recentre and rebuild the model coordinates, and 2 keeps them.
    ''' KparamChange 1 resets the eye height before reprojecting, 2 reprojects only, and 0 skips
    ''' projection. Nonzero KindRot or Kbackward stops the draw from being stored.
    ''' </summary>
    Dim InitFlag, Kbackward, KeyShift, KindRot, KmouseDrag, KparamChange As Integer
    Dim Kstruct, LineWidth, Nstore As Integer
    ''' <summary>
    ''' DrawRatio, Xmove and Ymove are the zoom and offset used to blit PicImage onto the picture
    ''' box. They are reset to 1 and 0 by every InitDrawExe.
    ''' </summary>
    Dim DrawRatio, Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    Dim XYfocus As Rectangle      'マウス指示の枠内
    ''' <summary>
    ''' History rows 0 to 8 hold the KdrawElem flags of each stored view, indexed by Nstore. The
    ''' four arrays below hold the element range, drag mode and line width of each row.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    Dim KE1Store(8), KE2Store(8), KMDragStore(8), LineWStore(8) As Integer
    ''' <summary>
    ''' Deformed-shape counterparts of the shared model, view and screen arrays, sized 0..Npoint in
    ''' Load and used from index 1.
    ''' </summary>
    Dim Xmodel2(), Ymodel2(), Zmodel2(), Xscreen2(), Yscreen2(), Xview2(), Yview2(), Zview2() As Single

    ''' <summary>
    ''' Maps model coordinates of the deformed shape to view coordinates: model X stays, model Z
    ''' becomes view Y, and model Y plus rlenb becomes depth. With Ymodel2 = -5 and rlenb = 30,
    ''' Zview2 is 25.
    ''' </summary>
    Private Sub CoordiChange2(ByVal rlenb As Single)
        Dim nd As Integer

        '   視点座標系への変換
        For nd = 1 To Npoint
            Xview2(nd) = Xmodel2(nd)
            Yview2(nd) = Zmodel2(nd)
            Zview2(nd) = Ymodel2(nd) + rlenb
        Next nd
    End Sub

    ''' <summary>
    ''' Returns in deltamax the largest absolute first-column displacement over the 8 nodes of each
    ''' drawn element between k1 and k2. For nodes at -0.3 and 0.2 it gives 0.3, and it stays 0 when
    ''' no element in the range is drawn.
    ''' </summary>
    Private Sub DispRange(ByVal k1 As Integer, ByVal k2 As Integer, ByRef deltamax As Single)
        Dim i, ke, kb As Integer
        Dim deltaz As Single

        deltamax = 0.0F
        For ke = k1 To k2
            If KdrawElem(ke) > 0 Then
                For i = 1 To 8
                    kb = NNelem(ke, i)
                    deltaz = Math.Abs(Tdisp(kb, 1))
                    If deltaz > deltamax Then
                        deltamax = deltaz
                    End If
                Next i
            End If
        Next ke
    End Sub

    ''' <summary>
    ''' Leaves a 40-pixel margin on each side; a 600-pixel-wide box gives Xlower 40 and Xupper 560.
    ''' </summary>
    Private Sub DrawAreaSet()
        Xlower = 40.0F
        Xupper = PictureBox1.Width - 40
        Ylower = 40.0F
        Yupper = PictureBox1.Height - 40
    End Sub

    ''' <summary>
    ''' Renders one full frame into gr. It reads the line width, rebuilds the model when InitFlag is
    ''' 0, reprojects when KparamChange is set, draws, and stores the view for undo. Xlower to
    ''' Yupper must already be set by DrawAreaSet, because the draw size is taken from them first.
    ''' </summary>
    Private Sub DrawExecute(ByRef gr As Graphics)
        Dim i, k, nst As Integer
        Dim wscr, rlen, rrmax, deltamax As Single
        Dim xminb, xmaxb, yminb, ymaxb As Single
        Dim dpix, dpiy, wdraw, hdraw As Single

        dpix = gr.DpiX
        dpiy = gr.DpiY

        wdraw = Xupper - Xlower
        hdraw = Yupper - Ylower

        ' The line width is read from its text box on every draw, so a typed width takes effect at
        ' the next redraw.
        ParamInp()

        If InitFlag = 0 Then
            AxisCheck2(KE1, KE2, rlen, X, Y)
            ' Rlenmax is fixed by the first draw after Load zeroes it, so later zooms keep the
            ' same eye distance and scale reference.
            If Rlenmax = 0.0F Then
                Rlenmax = rlen
            End If
            ' KmouseDrag 0 recentres on the axis range; a zoom sets it to 1 so the current rotated
            ' model is kept and only the element range changes.
            If KmouseDrag = 0 Then
                For i = 1 To 2
                    CenterPos(i) = 0.5 * (AxisMin(i) + AxisMax(i))
                Next i

                For k = 1 To Npoint
                    Xmodel(k) = X(k) - CenterPos(1)
                    Ymodel(k) = Y(k) - CenterPos(2)
                    Zmodel(k) = 0.0F
                Next k
            End If

            DispRange(KE1, KE2, deltamax)
            LabBuf = "変位図    δZmax＝" + Str(deltamax)

            Label1.Text = Title + vbCrLf + LabBuf

            If KmouseDrag = 0 Then
                wscr = DispRatio
                For nst = 1 To Npoint
                    Xmodel2(nst) = Xmodel(nst)
                    Ymodel2(nst) = Ymodel(nst)
                    ' The deformed node moves along model Z opposite to its first displacement
                    ' component, scaled by DispRatio. Both shapes then get the same ZRotate
                    ' rotation so they stay aligned.
                    Zmodel2(nst) = Zmodel(nst) - wscr * Tdisp(nst, 1)
                Next nst

                ' With the Load defaults HFactor 2 and DistFactor 3, Rlenmax 10 gives Eyeh 20 here
                ' and Rlenmodel 30 below.
                Eyeh = Rlenmax * HFactor
                TmatrixCalD(0.0F, 0.0F, ZRotate, TransMat)
                ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
            End If
        End If

        ' KparamChange 2, set after a Shift rotation, keeps the current Eyeh; 1 resets it from
        ' Rlenmax.
        If KparamChange > 0 Then

            If KparamChange = 1 Then
                Eyeh = Rlenmax * HFactor      'グローバル高さ
            End If
            Rlenmodel = Rlenmax * DistFactor
            CoordiChange(Rlenmodel)
            CoordiChange2(Rlenmodel)

            rrmax = 0.8 * Rlenmax
            PerspecCalc(KE1, KE2, rrmax, Xview, Yview, Zview, Xscreen, Yscreen)
            PerspecCalc(KE1, KE2, rrmax, Xview2, Yview2, Zview2, Xscreen2, Yscreen2)

            ' The screen bounds of both shapes are merged so that DrawScale fits the undeformed
            ' and deformed outlines in the same frame.
            AxisCheckS(KE1, KE2, XaxisMin, XaxisMax, YaxisMin, YaxisMax, Xscreen, Yscreen)
            AxisCheckS(KE1, KE2, xminb, xmaxb, yminb, ymaxb, Xscreen2, Yscreen2)
            If xminb < XaxisMin Then XaxisMin = xminb
            If xmaxb > XaxisMax Then XaxisMax = xmaxb
            If yminb < YaxisMin Then YaxisMin = yminb
            If ymaxb > YaxisMax Then YaxisMax = ymaxb
            DrawScale(0, dpix, dpiy, wdraw, hdraw, XaxisMin, XaxisMax, YaxisMin, YaxisMax)

        End If

        '--<<描画局所処理系>>-----------------------------------------------------------

        If Kstruct > 0 Then
            SurfaceDraw(gr, KE1, KE2)
        End If
        SurfaceDraw2(gr, KE1, KE2)
        ' KmousePoint holds the node chosen by right-click; its marker uses the deformed screen
        ' coordinates.
        If KmousePoint > 0 Then
            MousePointDisp(gr, Xscreen2, Yscreen2)
        End If

        '--<<描画回復のための格納処理>>------------------------------------------------

        If KindRot = 0 And Kbackward = 0 And KmousePoint = 0 Then
            ' When the counter passes 8, rows 1..8 move down to 0..7, dropping row 0. For example,
            ' Nstore 9 becomes 8 and the new view then overwrites row 8.
            If Nstore > 8 Then
                Nstore = 8
                For nst = 1 To Nstore
                    k = nst - 1
                    For i = 1 To Nelem
                        KdrawStore(k, i) = KdrawStore(nst, i)
                    Next i
                    KE1Store(k) = KE1Store(nst)
                    KE2Store(k) = KE2Store(nst)
                    KMDragStore(k) = KMDragStore(nst)
                    LineWStore(k) = LineWStore(nst)
                Next nst
            End If
            ' Only the flags of elements KE1..KE2 are saved; Button6 restores the same range.
            For i = KE1 To KE2
                KdrawStore(Nstore, i) = KdrawElem(i)
            Next
            KE1Store(Nstore) = KE1
            KE2Store(Nstore) = KE2
            KMDragStore(Nstore) = KmouseDrag
            LineWStore(Nstore) = LineWidth
        End If

        ' Clearing these flags means a later plain redraw reuses the current projection unless a
        ' handler sets them again.
        KparamChange = 0
        KindRot = 0
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws the drag frame between the two mouse points as a dashed reversible frame. Drawing it a
    ''' second time at the same corners removes it, which MouseMove relies on. Press at (200,150)
    ''' and drag to (120,90) gives a frame at (120,90), 80 wide and 60 high.
    ''' </summary>
    Private Sub DrawFocusRect2()
        Dim r As Rectangle
        Dim ptul As Point                       'マウス座標左上隅
        Dim pbrc As Point                       'マウス座標右下隅

        If Xmouse(1) <= Xmouse(2) Then
            ptul.X = Xmouse(1) : pbrc.X = Xmouse(2)
        Else
            ptul.X = Xmouse(2) : pbrc.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            ptul.Y = Ymouse(1) : pbrc.Y = Ymouse(2)
        Else
            ptul.Y = Ymouse(2) : pbrc.Y = Ymouse(1)
        End If

        ' DrawReversibleFrame works in screen coordinates, so both corners are converted from
        ' picture-box coordinates first.
        ptul = PictureBox1.PointToScreen(ptul)  '画面座標に変換
        pbrc = PictureBox1.PointToScreen(pbrc)  '   //

        '         長方形の設定
        '    (a-1) 長方形の左上端座標を作る
        r.X = ptul.X
        r.Y = ptul.Y
        '    (a-2) 長方形の幅と高さ
        r.Width = pbrc.X - ptul.X
        r.Height = pbrc.Y - ptul.Y
        System.Windows.Forms.ControlPaint.DrawReversibleFrame(r, Color.DarkGray, FrameStyle.Dashed)
    End Sub

    ''' <summary>
    ''' Draws a fresh frame into PicImage and resets zoom and pan, so the result appears at full
    ''' size at the origin.
    ''' </summary>
    Private Sub InitDrawExe()
        Dim gr As Graphics

        PictureBox1.Image = PicImage

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)

        DrawRatio = 1.0F
        ' InitFlag 2 keeps the rebuilt model for later draws until a handler sets it back to 0.
        InitFlag = 2
        Xmove = 0.0F
        Ymove = 0.0F
        gr.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Applies the top three rows of TransMat to each deformed node as a 3x3 product plus the
    ''' column-4 translation.
    ''' </summary>
    Private Sub ModelTrans2(ByVal nb As Integer)
        Dim i, j, k As Integer
        Dim zt, xb(3) As Single

        For i = 1 To nb
            ' The point is copied first so that the new X does not feed into the Y and Z rows.
            xb(1) = Xmodel2(i)
            xb(2) = Ymodel2(i)
            xb(3) = Zmodel2(i)

            For k = 1 To 3
                zt = 0.0F
                For j = 1 To 3
                    zt = zt + TransMat(k, j) * xb(j)
                Next j
                zt = zt + TransMat(k, 4)    '   スルー処理
                Select Case k
                Case 1 : Xmodel2(i) = zt
                Case 2 : Ymodel2(i) = zt
                Case 3 : Zmodel2(i) = zt
                End Select
            Next k
        Next i
    End Sub


    '
    '    +-------------------------------------------+
    '    ! MOUSE POINT　DISPLAY                     !
    '    +-------------------------------------------+
    '
    Private Sub MousePointDisp(ByRef gr As Graphics, ByRef xsb() As Single, ByRef ysb() As Single)
        Dim nk, nlen As Integer
        Dim diam, xcenter, ycenter, xb, yb, dnode As Single
        Dim purplePen As Pen = New Pen(Color.Purple)
        Dim strb As String

        purplePen.Width = 3
        ' The marked node's displacement is shown next to a purple circle of radius 8, drawn 3
        ' pixels wide.
        nk = KmousePoint
        dnode = Tdisp(nk, 1)

        xcenter = xsb(nk)
        ycenter = ysb(nk)
        XYCalc2(0, xcenter, ycenter)
        diam = 8.0F
        xb = 2.0F * diam
        gr.DrawEllipse(purplePen, xcenter - diam, ycenter - diam, xb, xb)

        xcenter = xcenter - diam
        ' Near the right edge the label is pulled left by about 7 pixels per character plus 3. A
        ' 7-character value gives Xupper - 70 when that is left of the circle.
        If Xupper - xcenter < 100.0F + 21.0F Then
            nlen = Len(Str(dnode))
            xb = Xupper - 7 * (3 + nlen)
            If xb < xcenter Then xcenter = xb
        End If

        ' The label goes above the node when the node lies above the centre of the axis range and
        ' below it otherwise. It flips side when it would pass 10 pixels from the top or 20 pixels
        ' from Yupper.
        xb = 0.5 * (XaxisMax + XaxisMin)
        yb = 0.5 * (YaxisMax + YaxisMin)
        XYCalc2(Kaxis, xb, yb)
        xb = ycenter
        If ycenter < yb Then
            ycenter = xb - diam - 17
            If ycenter < 10.0F Then
                ycenter = xb + diam + 5
            End If
        Else
            ycenter = xb + diam + 5
            If Yupper < ycenter + 20.0F Then
                ycenter = xb - diam - 17
            End If
        End If

        strb = "δZ" + Str(dnode)
        DrawNodeVar(gr, strb, xcenter, ycenter)
        purplePen.Dispose()
    End Sub

    Private Sub ParamDisp()
        TextDispAll()
    End Sub

    Private Sub ParamInp()
        TextInputAll()
    End Sub

    ''' <summary>
    ''' Projects each deformed node of the drawn elements from k1 to k2 once, scaling view X and Y
    ''' by rlenscreen over depth. Rlenscreen 24 and depth 30 give a factor of 0.8.
    ''' </summary>
    Private Sub PerspecCalc2(ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single)
        Dim i, k, nd As Integer
        Dim k_status() As Integer
        Dim alpha As Single

        ' Per-node flags stop nodes shared by adjacent elements from being projected twice; ReDim
        ' clears them on each call.
        ReDim k_status(Npoint)

        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For i = 1 To 8
                    nd = NNelem(k, i)
                    If k_status(nd) = 0 Then
                        alpha = rlenscreen / Zview2(nd)
                        Xscreen2(nd) = alpha * Xview2(nd)
                        Yscreen2(nd) = alpha * Yview2(nd)
                        k_status(nd) = 1
                    End If
                Next i
            End If
        Next k
    End Sub

    ''' <summary>
    ''' Redraws the bitmap, then blits it onto the control with the current DrawRatio and offsets.
    ''' Pan and zoom survive here, unlike in InitDrawExe.
    ''' </summary>
    Private Sub ReDrawExe()
        Dim gr As Graphics
        Dim wbuf, lbuf As Integer

        PictureBox1.Image = PicImage

        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        DrawExecute(gr)
        gr.Dispose()

        gr = PictureBox1.CreateGraphics()
        lbuf = DrawRatio * PicImage.Width
        wbuf = DrawRatio * PicImage.Height
        gr.Clear(Color.White)
        gr.DrawImage(PicImage, Xmove, Ymove, lbuf, wbuf)
        gr.Dispose()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Draws the undeformed outline of each selected element as a closed 8-segment loop through its
    ''' nodes in stored order.
    ''' </summary>
    Private Sub SurfaceDraw(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim i, k, kran, n1, n2 As Integer
        Dim x1, y1, x2, y2 As Single
        Dim blackPen As Pen = New Pen(Color.Black)

        kran = 0
        blackPen.Width = LineWidth
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                ' Starting from node 8 makes the first segment 8 to 1, which closes the loop
                ' without an extra line after node 8.
                n1 = NNelem(k, 8)
                x1 = Xscreen(n1)
                y1 = Yscreen(n1)
                XYCalc2(kran, x1, y1)
                For i = 1 To 8
                    n2 = NNelem(k, i)
                    x2 = Xscreen(n2)
                    y2 = Yscreen(n2)
                    XYCalc2(kran, x2, y2)
                    gr.DrawLine(blackPen, x1, y1, x2, y2)
                    x1 = x2
                    y1 = y2
                Next i
            End If
        Next k
        blackPen.Dispose()
    End Sub

    ''' <summary>
    ''' Same closed 8-segment loop as SurfaceDraw, but from the deformed screen coordinates in blue.
    ''' </summary>
    Private Sub SurfaceDraw2(ByRef gr As Graphics, ByVal k1 As Integer, ByVal k2 As Integer)
        Dim i, k, kran, n1, n2 As Integer
        Dim x1, y1, x2, y2 As Single
        Dim bluePen As Pen = New Pen(Color.Blue)

        bluePen.Width = LineWidth
        kran = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                n1 = NNelem(k, 8)
                x1 = Xscreen2(n1)
                y1 = Yscreen2(n1)
                XYCalc2(kran, x1, y1)
                For i = 1 To 8
                    n2 = NNelem(k, i)
                    x2 = Xscreen2(n2)
                    y2 = Yscreen2(n2)
                    XYCalc2(kran, x2, y2)
                    gr.DrawLine(bluePen, x1, y1, x2, y2)
                    x1 = x2
                    y1 = y2
                Next i
            End If
        Next k
        bluePen.Dispose()
        Application.DoEvents()
    End Sub

    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(LineWidth))
    End Sub

    ''' <summary>
    ''' Val gives 0 for non-numeric text, so an empty box yields width 1, and a value such as 5 is
    ''' clamped to 3.
    ''' </summary>
    Private Sub TextInputAll()
        LineWidth = Val(TextBox1.Text)
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If
    End Sub

    ''' <summary>
    ''' Builds TransMat from degree angles as the product T(-s) times T(s) times Rx times Ry times
    ''' Rz, using 4x4 arrays indexed from 1 whose other entries start at zero.
    ''' </summary>
    Private Sub TmatrixCalB(ByVal xs As Single, ByVal ys As Single, ByVal zs As Single,
                        ByVal xr As Single, ByVal yr As Single, ByVal zr As Single)
        Dim i, j, k As Integer
        Dim wr, zt, wxr, wyr, wzr, wij(4, 4), zw1(4, 4), zw2(4, 4), zw3(4, 4) As Single

        ReDim TransMat(4, 4)

        ' Degrees-to-radians factor; 30 degrees becomes about 0.5236 rad.
        wr = 0.017453294#
        wxr = xr * wr
        wyr = yr * wr
        wzr = zr * wr

        For i = 1 To 4                                                              '   単位行列に初期化
            wij(i, i) = 1.0#
        Next i

        wij(1, 4) = xs                                                              '   平行移動操作
        wij(2, 4) = ys
        wij(3, 4) = zs

        zt = Math.Cos(wxr)                                                          '   X軸回りの回転
        wr = Math.Sin(wxr)
        zw1(1, 1) = 1.0#
        zw1(2, 2) = zt
        zw1(2, 3) = -wr
        zw1(3, 2) = wr
        zw1(3, 3) = zt
        zw1(4, 4) = 1.0#

        zt = Math.Cos(wyr)                                                          '   Y軸回りの回転
        wr = Math.Sin(wyr)
        zw2(1, 1) = zt
        zw2(1, 3) = wr
        zw2(2, 2) = 1.0#
        zw2(3, 1) = -wr
        zw2(3, 3) = zt
        zw2(4, 4) = 1.0#

        zt = Math.Cos(wzr)                                                          '   Z軸回りの回転
        wr = Math.Sin(wzr)
        zw3(1, 1) = zt
        zw3(1, 2) = -wr
        zw3(2, 1) = wr
        zw3(2, 2) = zt
        zw3(3, 3) = 1.0#
        zw3(4, 4) = 1.0#

        For i = 1 To 4                                                              '   TransMat=wij * zw1
            For j = 1 To 4
                zt = 0.0#
                For k = 1 To 4
                    zt = zt + wij(i, k) * zw1(k, j)
                Next k
                TransMat(i, j) = zt
            Next j
        Next i

        For i = 1 To 4                                                              '   wij=TransMat * zw2
            For j = 1 To 4
                zt = 0.0#
                For k = 1 To 4
                    zt = zt + TransMat(i, k) * zw2(k, j)
                Next k
                wij(i, j) = zt
            Next j
        Next i

        For i = 1 To 4                                                              '   geo-mat =wij * zw3
            For j = 1 To 4
                zt = 0.0#
                For k = 1 To 4
                    zt = zt + wij(i, k) * zw3(k, j)
                Next k
                zw1(i, j) = zt
            Next j
        Next i

        ' The working matrix is reset to identity before the negative translation is loaded,
        ' because it still holds the partial product.
        For i = 1 To 4
            For j = 1 To 4
                wij(i, j) = 0.0#
            Next j
        Next i
        For i = 1 To 4                                                              '   単位行列に初期化
            wij(i, i) = 1.0#
        Next i
        wij(1, 4) = -xs                                                             '   平行移動操作
        wij(2, 4) = -ys
        wij(3, 4) = -zs

        For i = 1 To 4                                                              '   m-inv =wij * zw1
            For j = 1 To 4
                zt = 0.0#
                For k = 1 To 4
                    zt = zt + wij(i, k) * zw1(k, j)
                Next k
                TransMat(i, j) = zt
            Next j
        Next i
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores every element and the default 30-degree view, fully rebuilt, and advances the
    ''' history counter so this view gets a new row.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i As Integer
        KE1 = 1 : KE2 = Nelem
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i

        Nstore = Nstore + 1
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 0
        KparamChange = 1

        ZRotate = 30.0F       '   回転角度
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' InitFlag 2 keeps the current model, and KparamChange is already 0 after the last draw. This
    ''' redraws the current projection with the text-box line width and stores it as a new history
    ''' row.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        InitFlag = 2
        ZRotate = 0.0F
        Nstore = Nstore + 1
        KmouseDrag = 0
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Only resets the text box; the width is applied at the next draw.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        LineWidth = 1
        TextDispAll()
    End Sub

    ''' <summary>
    ''' Steps back one stored view. Kbackward stays -1 during the redraw so that the restored view
    ''' is not stored again.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim nk, ioption As Integer

        If Nstore > 0 Then
            Kbackward = -1
            ' The drag mode of the entry being left decides the redraw. An entry made by a zoom
            ' (1) needs a full rebuild at 30 degrees, while other entries keep the current model.
            ioption = KMDragStore(Nstore)
            Nstore = Nstore - 1
            KE1 = KE1Store(Nstore)
            KE2 = KE2Store(Nstore)
            LineWidth = LineWStore(Nstore)
            ParamDisp()
            For nk = KE1 To KE2
                KdrawElem(nk) = KdrawStore(Nstore, nk)
            Next nk

            KmouseDrag = 0
            KindRot = 0
            If ioption > 0 Then
                InitFlag = 0
                ZRotate = 30.0F
            Else
                InitFlag = 2
                ZRotate = 0.0F
            End If
            KparamChange = 1

            InitDrawExe()
            Kbackward = 0
        End If
    End Sub

    ''' <summary>
    ''' Toggles between the full working area and a fixed 790x635 window, then makes a new bitmap to
    ''' match the new picture-box size before redrawing.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If

        OptFileOut()                '   '標準OPTION-FileOut

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 174, ClientSize.Height - 144)
        Else
            Me.SetDesktopBounds(0, 0, 790, 635)     'ディスクトップ相対画面座標
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        InitFlag = 2
        KmouseDrag = 0
        ' KindRot 1 keeps a resize redraw out of the undo history.
        KindRot = 1
        KparamChange = 1
        ZRotate = 0.0F                          '   回転角度

        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Restores the default 30-degree orientation for the current elements without recording it in
    ''' history.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ZRotate = 30.0F
        InitFlag = 0
        KmouseDrag = 0
        KindRot = 1
        KparamChange = 1

        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Left starts either a rotation drag (Shift) or a zoom frame, middle starts a pan, and right
    ''' picks a node.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If KeyShift > 0 Then        '   Shift＋LeftMouse
                    ' Strict bounds ignore presses on the outermost pixel row and column.
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                Else                        '   ドラッグ操作
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(1) = Xmb
                        Ymouse(1) = Ymb
                        ' A click with no move is a frame of no size, not one left by an earlier drag.
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                        KmouseDrag = 1                          '   ドラッグコマンド開始
                    End If
                End If

            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' The last preview point starts here too, so a release with no move pans by 0.
                    Xm0 = e.X
                    Ym0 = e.Y
                    Xm1 = e.X
                    Ym1 = e.Y
                End If

            Case Windows.Forms.MouseButtons.Right       '########## Program_Addition ##########

                Dim x, y As Single
                Dim xs, ys As Single
                Dim nk As Integer

                ' Undoes the pan and zoom to reach bitmap pixels; e.X 300 with Xmove 100 and
                ' DrawRatio 2 gives 100.
                x = (e.X - Xmove) / DrawRatio
                y = (e.Y - Ymove) / DrawRatio

                MouseCalc(x, xs, y, ys)
                ' The search runs on the deformed screen coordinates, so the pick matches the blue
                ' outline and the marker position.
                MousePointSearch(KE1, KE2, nk, xs, ys, Xscreen2, Yscreen2)              ' part_b.vb
                KmousePoint = nk
                ReDrawExe()
        End Select
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()
    End Sub

    ''' <summary>
    ''' Tracks the zoom frame or rotation endpoint during a left drag, and previews a middle-button
    ''' pan.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim i As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then    '   Shift＋LeftMouse
                If e.X <> Xmb Or e.Y <> Ymb Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xmb = e.X
                        Ymb = e.Y
                        Xmouse(2) = Xmb
                        Ymouse(2) = Ymb
                    End If
                End If
            ElseIf e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' KmouseDrag 2 means a frame is already on screen, so drawing it again at the
                    ' old corners erases it before the new one is drawn.
                    If KmouseDrag > 1 Then
                        DrawFocusRect2()
                        KmouseDrag = 1
                    End If
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    ' Xmouse(1) and Ymouse(1) stay at the press point, so the frame runs from the
                    ' smaller to the larger of each pair whichever way the mouse goes.
                    XYfocus.X = Math.Min(Xmouse(1), Xmouse(2))
                    XYfocus.Y = Math.Min(Ymouse(1), Ymouse(2))
                    XYfocus.Width = Math.Abs(Xmouse(2) - Xmouse(1))
                    XYfocus.Height = Math.Abs(Ymouse(2) - Ymouse(1))
                    DrawFocusRect2()
                    KmouseDrag = 2
                End If
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan preview waits until the mouse is more than 5 pixels from the press point and
            ' from the last preview point. This limits repaints.
            i = 5
            If Math.Abs(e.X - Xm0) > i Or Math.Abs(e.Y - Ym0) > i Then
                If Math.Abs(e.X - Xm1) > i Or Math.Abs(e.Y - Ym1) > i Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Dim gr As Graphics
                        Dim xshift, yshift As Single
                        Dim wbuf, lbuf As Integer

                        Xm1 = e.X
                        Ym1 = e.Y

                        ' The preview offset is not saved in Xmove; MouseUp commits it.
                        xshift = Xmove + Xm1 - Xm0
                        yshift = Ymove + Ym1 - Ym0

                        gr = PictureBox1.CreateGraphics()
                        lbuf = DrawRatio * PicImage.Width
                        wbuf = DrawRatio * PicImage.Height
                        gr.Clear(Color.White)

                        gr.DrawImage(PicImage, xshift, yshift, lbuf, wbuf)
                        gr.Dispose()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finishes a Shift rotation, a zoom frame or a pan.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim gr As Graphics
        Dim xs1, ys1, xs2, ys2 As Single

        Dim ic, rotmode, l1, l2, ke1b, ke2b As Integer
        Dim rmax, rmin As Single
        Dim rrmin, rrmax, rs As Single
        Dim wmat(4, 4) As Single

        gr = PictureBox1.CreateGraphics()

        '            左開始、移動、クリック終了処理
        '            --------------------------------

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If KeyShift > 0 Then
                '            Shift＋LeftMoue=ドラッグ処理
                KindRot = 1
                InitFlag = 2

                l1 = Xmouse(2) - Xmouse(1)                                      '   ドラッグ移動量
                l2 = Ymouse(2) - Ymouse(1)
                ' Drags of 50 pixels or less in both directions do nothing and leave the start
                ' point in place.
                If Math.Abs(l1) > 50 Or Math.Abs(l2) > 50 Then              '   移動域の判定
                    rrmin = 0.2 * PictureBox1.Width
                    rrmax = 0.8 * PictureBox1.Width
                    rmin = 0.2 * PictureBox1.Height
                    rmax = 0.8 * PictureBox1.Height

                    ' Both endpoints in the top or bottom 20 percent select rotation from
                    ' horizontal movement, at 3 units per 50 pixels (a 100-pixel drag gives 6).
                    ' Both in the left or right band use vertical movement instead.
                    If Ymouse(1) < rmin And Ymouse(2) < rmin Or
                       Ymouse(1) > rmax And Ymouse(2) > rmax Then               '   画面ｘ軸まわりの回転
                        rrmax = 3.0 * l1 / 50.0
                        TmatrixCalD(0.0F, 0.0F, rrmax, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                    ElseIf Xmouse(1) < rrmin And Xmouse(2) < rrmin Or
                           Xmouse(1) > rrmax And Xmouse(2) > rrmax Then         '   画面ｙ軸周りの回転
                        rrmax = 3.0 * l2 / 50.0
                        TmatrixCalD(rrmax, 0.0F, 0.0F, TransMat)
                        ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                        ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)

                    Else                                                        '   視線軸の回転
                        ' Summed X and Y are compared with the full width and height, which tests
                        ' the drag midpoint against the centre. On a 600-pixel-wide box, X of 100
                        ' and 250 sum to 350 and pick the left side.
                        rrmin = (Xmouse(1) + Xmouse(2))
                        If Ymouse(1) + Ymouse(2) < PictureBox1.Height Then      '   上画面
                            If rrmin < PictureBox1.Width Then
                                rotmode = 2                                     '   左上画面
                            Else
                                rotmode = 1                                     '   右上画面
                            End If
                        Else                                                    '   下画面
                            If rrmin < PictureBox1.Width Then
                                rotmode = 3                                     '   左下画面
                            Else
                                rotmode = 4                                     '   右下画面
                            End If
                        End If

                        RotateCalc(rotmode, rs)
                        If rotmode > 0 Then                                      '   ドラッグの有効時
                            ' Eye elevation in degrees from eye height over eye distance; Eyeh 20
                            ' and Rlenmodel 30 give about 33.7. The rs rotation is bracketed
                            ' between tilts of 90 - EyeAngle and EyeAngle - 90 before both shapes
                            ' are transformed.
                            EyeAngle = Math.Atan(Eyeh / Rlenmodel) * 180.0 / 3.141593F
                            TmatrixCalE(90.0F - EyeAngle, 0.0F, 0.0F, TransMat)
                            TmatrixCalD(0.0F, 0.0F, rs, wmat)
                            TmatMulti(TransMat, wmat)
                            TmatrixCalE(EyeAngle - 90.0F, 0.0F, 0.0F, TransMat)
                            TmatMulti(wmat, TransMat)
                            ModelTrans(Npoint, Xmodel, Ymodel, Zmodel)
                            ModelTrans(Npoint, Xmodel2, Ymodel2, Zmodel2)
                        End If
                    End If
                    ' Reprojects without resetting Eyeh. InitFlag 2 and KindRot 1 keep the rotated
                    ' model and skip history.
                    KparamChange = 2
                    InitDrawExe()

                    ' The next Shift drag is measured from where this one ended.
                    Xmouse(1) = Xmouse(2)                               '   リセット処理
                    Ymouse(1) = Ymouse(2)
                End If
            Else
                ic = 0
                KindRot = 0
                DrawFocusRect(gr)
                ' The zoom conversion and ElemSearch take the smaller corner first.
                xs1 = Math.Min(Xmouse(1), Xmouse(2)) : ys1 = Math.Min(Ymouse(1), Ymouse(2))
                xs2 = Math.Max(Xmouse(1), Xmouse(2)) : ys2 = Math.Max(Ymouse(1), Ymouse(2))
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    l1 = MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大")

                    If l1 = vbYes Then
                        ' The frame corners are converted from displayed pixels back to bitmap
                        ' pixels before MouseCalc2 and the element search.
                        Xmouse(1) = (xs1 - Xmove) / DrawRatio
                        Ymouse(1) = (ys1 - Ymove) / DrawRatio
                        Xmouse(2) = (xs2 - Xmove) / DrawRatio
                        Ymouse(2) = (ys2 - Ymove) / DrawRatio

                        MouseCalc2()

                        ke1b = KE1
                        ke2b = KE2
                        ' A copy of the drawn-element flags lets a failed search, which reports
                        ' KE1 below 1, restore the previous selection and range.
                        Dim KdrawElemSv() As Integer = New Integer(Nelem) {}

                        For i As Integer = ke1b To ke2b
                            KdrawElemSv(i) = KdrawElem(i)
                        Next

                        ElemSearch(KE1, KE2, Xscreen2, Yscreen2)                       ' part_b.vb
                        If KE1 < 1 Then
                            MsgBox("拡大する要素がありません！", vbOKOnly, "操作エラー")
                            KE1 = ke1b : KE2 = ke2b
                            For i As Integer = ke1b To ke2b
                                KdrawElem(i) = KdrawElemSv(i)
                            Next
                        Else
                            ic = 1
                        End If
                    End If
                End If

                If ic = 0 Then
                    ReDrawExe()
                Else
                    Nstore = Nstore + 1
                    ' KmouseDrag stays 1 through the redraw, so the stored entry is marked as a
                    ' zoom for Button6 and the model is not recentred.
                    KmouseDrag = 1
                    InitFlag = 0
                    KparamChange = 1
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

                    InitDrawExe()
                End If
                ' Cleared after the redraw so that later draws recentre again.
                KmouseDrag = 0
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            '        中クリック   画像の移動量の確定
            KindRot = 0
            ' Commits the pan shown during the drag; a press with no move adds 0.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Zooms by 10 percent per wheel step about the cursor, keeping the bitmap pixel under it
    ''' fixed. At e.X 200 with Xmove 0, one step in gives a factor of 1.1 and Xmove -20.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        If e.Delta <> 0 Then
            '   拡大・縮小処理
            Dim gr As Graphics
            Dim wbuf, lbuf As Integer
            Dim xb, yb As Integer
            Dim dr As Single

            xb = e.X - Xmove
            yb = e.Y - Ymove
            gr = PictureBox1.CreateGraphics()
            If e.Delta > 0 Then
                dr = 1.1
            Else
                dr = 0.9
            End If
            DrawRatio = dr * DrawRatio
            Xmove = e.X - dr * xb
            Ymove = e.Y - dr * yb

            lbuf = DrawRatio * PicImage.Width
            wbuf = DrawRatio * PicImage.Height
            gr.Clear(Color.White)
            gr.DrawImage(PicImage, Xmove, Ymove, lbuf, wbuf)
            gr.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Prints the title, the displacement label and the scale factor, then the bitmap scaled to
    ''' 600x450. The print always uses the full-size render, whatever the on-screen pan and zoom.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim grs As Graphics = e.Graphics
        Dim buf, strb As String
        Dim font1 As New Font("ＭＳ ゴシック", 12)
        Dim font2 As New Font("ＭＳ ゴシック", 10)
        Dim blackBrush As New SolidBrush(Color.Black)

        grs.DrawString(Title, font1, blackBrush, 20.0F, 20.0F)

        buf = LabBuf

        grs.DrawString(buf, font2, blackBrush, 20.0F, 40.0F)
        strb = "変位作画の倍率" + Str(DispRatio)

        grs.DrawString(strb, font2, blackBrush, 20.0F, 60.0F)
        grs.DrawImage(PictureBox1.Image, 20, 80, 600, 450)
        font1.Dispose()
        font2.Dispose()
        blackBrush.Dispose()
    End Sub

    ''' <summary>
    ''' KeyShift selects rotation instead of zoom for left drags; it is cleared on release of any
    ''' key.
    ''' </summary>
    Private Sub FEM2Pos4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.Modifiers And Keys.Shift) = Keys.Shift Then
            KeyShift = 1
        End If
    End Sub

    Private Sub FEM2Pos4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Escape (27) clears the node marker and redraws with pan and zoom kept.
        If e.KeyChar = ChrW(27) And KmousePoint > 0 Then
            KmousePoint = 0
            ReDrawExe()
        End If
    End Sub

    Private Sub FEM2Pos4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        KeyShift = 0
    End Sub

    ''' <summary>
    ''' Sizes the working arrays, fixes the window layout, sets defaults, and draws the first view.
    ''' PicImage must exist before InitDrawExe, which assigns it to the picture box.
    ''' </summary>
    Private Sub FEM2Pos4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ReDim Xmouse(2) : ReDim Ymouse(2)

        ReDim Xmodel2(Npoint)
        ReDim Ymodel2(Npoint)
        ReDim Zmodel2(Npoint)
        ReDim Xscreen2(Npoint)
        ReDim Yscreen2(Npoint)
        ReDim Xview2(Npoint)
        ReDim Yview2(Npoint)
        ReDim Zview2(Npoint)

        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 174, ClientSize.Height - 144)
        Else
            Me.SetDesktopBounds(0, 0, 790, 635)     'ディスクトップ相対画面座標
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If

        Kaxis = 0
        Label1.Text = Title
        ' Zero forces the first DrawExecute to take the reference length from AxisCheck2.
        Rlenmax = 0.0F                  '   幾何学データの最大矢印寸法
        ' The defaults are applied only while DistFactor is still 0, so values set before this
        ' form opens are kept.
        If DistFactor = 0.0F Then
            DistFactor = 3.0F
            HFactor = 2.0F
        End If
        LineWidth = 1
        ParamDisp()
        ' Nine history rows (0 to 8) by element number; the counter starts at row 0.
        ReDim KdrawStore(8, Nelem)
        Nstore = 0
        ' The displacement scale left in DispRatio after this call is shown in the text box as the
        ' editable default.
        DispRateSetS(DispRatio, Tdisp)
        TextBox2.Text = Str(DispRatio)          '   変位の倍率の標準設定

        Kstruct = 1
        Button11.Text = "構造図消去"
        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F                         '   回転角度
        KmousePoint = 0

        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)

        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Ignored before the first draw; afterwards it keeps at least the fixed-mode size and
    ''' re-renders at full size with the model unchanged.
    ''' </summary>
    Private Sub FEM2Pos4_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim gr As Graphics

        If InitFlag > 0 Then                    '   初期起動を区別
            If Me.Width < 790 Then Me.Width = 790
            If Me.Height < 635 Then Me.Height = 635

            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 174, ClientSize.Height - 144)

            InitFlag = 2
            KparamChange = 1

            KindRot = 1                         '   有効性をチェックしない
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage

            gr = Graphics.FromImage(PictureBox1.Image)
            ' The draw area must follow the new bitmap and come before DrawExecute, which reads it
            ' first.
            DrawAreaSet()                       '   作画エリアと倍率の設定
            gr.Clear(Color.White)
            DrawExecute(gr)

            DrawRatio = 1.0F
            Xmove = 0.0F
            Ymove = 0.0F
            gr.Dispose()
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click      '    説明

        ' Opens the MouseShiftP form modelessly, so the drawing stays usable while it is open.
        Dim id2 As New MouseShiftP()
        id2.Show()

    End Sub

    ''' <summary>
    ''' Val turns non-numeric text into 0, which draws the deformed shape on top of the undeformed
    ''' one. The view is fully rebuilt at 30 degrees and stored into the current history row without
    ''' advancing it.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        DispRatio = Val(TextBox2.Text)        '   新設定

        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F
        KmousePoint = 0
        InitDrawExe()
    End Sub

    ''' <summary>
    ''' Toggles the black undeformed outline and rebuilds the default view; the blue deformed
    ''' outline is always drawn.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If Kstruct = 0 Then
            Kstruct = 1
            Button11.Text = "構造図消去"
        Else
            Kstruct = 0
            Button11.Text = "構造図作画"
        End If

        KmouseDrag = 0
        InitFlag = 0
        KparamChange = 1
        KindRot = 0
        ZRotate = 30.0F
        KmousePoint = 0
        InitDrawExe()
    End Sub
End Class
