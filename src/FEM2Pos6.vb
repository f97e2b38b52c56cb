''' <summary>
''' Draws a finite element model's displaced shape, and optionally its undeformed outline, into an
''' off-screen bitmap, then shows that bitmap in a picture box. The user can zoom with the wheel,
''' pan with a middle drag, zoom into a region with a left drag, and right-click to mark a node and
''' read its displacement. DrawExecute is the one rendering path, reached from InitDrawExe,
''' ReDrawExe and ResizeEnd, and it always draws at identity scale into PicImage. DrawRatio, Xmove
''' and Ymove then place that bitmap on screen as screen = bitmap * DrawRatio + move, and mouse
''' handlers invert this to get bitmap coordinates. Printing reuses the label text and the bitmap.
''' </summary>
Public Class FEM2Pos6
    ''' <summary>
    ''' Every render draws into this bitmap, and the picture box image points at it. Wheel and pan
    ''' previews blit a scaled copy of it straight onto the control. Whenever the picture box
    ''' changes size it is replaced, before InitDrawExe or DrawExecute runs.
    ''' </summary>
    Private PicImage As Bitmap
    ''' <summary>
    ''' Holds the displacement-maximum text that DrawExecute builds, and that the print header
    ''' prints again.
    ''' </summary>
    Dim LabBuf As String
    ''' <summary>
    ''' At 0, the next DrawExecute refits the axis limits through AxisDoubleCheck. InitDrawExe sets
    ''' it to 1 afterwards, so plain redraws keep the limits. ResizeEnd only acts when it is 1.
    ''' </summary>
    Dim InitFlag As Integer
    ''' <summary>
    ''' KmouseDrag is 0 with no drag, 1 once the left button is down, and 2 while a reversible frame
    ''' is on screen and must be erased before the next one is drawn. KspecR becomes -1 after a
    ''' rubber-band zoom, and 0 again when the whole model is drawn.
    ''' </summary>
    Dim KmouseDrag, KspecR, Kstruct As Integer
    ''' <summary>
    ''' Sets the pen width of the displaced shape. It is read from TextBox1 and clamped to 1..3 on
    ''' every render.
    ''' </summary>
    Dim LineWidth As Integer
    ''' <summary>
    ''' Screen zoom factor applied only when the bitmap is blitted. It is 1 after InitDrawExe or
    ''' ResizeEnd, and each wheel notch multiplies it by 1.1 or 0.9.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0/Ym0 are where a middle drag began and Xm1/Ym1 its last accepted preview point. Xmb/Ymb
    ''' are the last left-button point.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb As Single  'マウスドラッグの座標
    ''' <summary>
    ''' Pixel offset of the bitmap's top-left corner on the control. Middle-drag releases and wheel
    ''' zooms change it.
    ''' </summary>
    Dim Xmove, Ymove As Single               'マウスドラッグによる移動距離
    ''' <summary>
    ''' Set to the ordered frame rectangle during a left drag, in picture box coordinates.
    ''' </summary>
    Dim XYfocus As Rectangle                 'フォーカス画面
    '
    Private Sub AxisDoubleCheck(ByRef icheck As Integer, ByRef k1 As Integer, ByRef k2 As Integer, ByRef ratio As Single, _
                                ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single)
        '最適方向チェック・・・図面が縦長の場合、プリントした時に縦長となるため、図を横に寝かせた図示する
        '　icheck=0のとき変化なし、initを１にしてコールする
        'icheck<0のとき、最適軸のチェックのみを行う
        Dim lcnt, k, nd, jj As Integer
        ' Builds a bounding box over all 8 nodes of each drawn element in k1..k2, from both
        ' original X/Y and displaced Xnew/Ynew, so both shapes fit. It then sets icheck to 1 when
        ' height/width exceeds ratio. For example, a width of 10 and a height of 15 with ratio 1.2
        ' gives 1.5 > 1.2, so icheck is 1. If no element in range is drawn, the limits keep their
        ' incoming values.
        Dim xx, yy, Xl, Yl As Single
        lcnt = 0
        For k = k1 To k2
            If KdrawElem(k) > 0 Then
                For nd = 1 To 8
                    jj = NNelem(k, nd)
                    ' The first node seen seeds all four limits, so no starting sentinel values
                    ' are needed.
                    If lcnt = 0 Then
                        lcnt = 1
                        xmin = X(jj)
                        xmax = xmin
                        ymin = Y(jj)
                        ymax = ymin
                    Else
                        ' ElseIf is enough because xmin <= xmax holds after seeding, so a value
                        ' can't pass both tests.
                        If X(jj) < xmin Then
                            xmin = X(jj)
                        ElseIf X(jj) > xmax Then
                            xmax = X(jj)
                        End If
                        If Y(jj) < ymin Then
                            ymin = Y(jj)
                        ElseIf Y(jj) > ymax Then
                            ymax = Y(jj)
                        End If
                    End If
                Next nd
                ' The displaced coordinates only widen the box; the first loop has already seeded
                ' it.
                For nd = 1 To 8
                    jj = NNelem(k, nd)
                    xx = Xnew(jj)
                    yy = Ynew(jj)
                    If xx < xmin Then
                        xmin = xx
                    ElseIf xx > xmax Then
                        xmax = xx
                    End If
                    If yy < ymin Then
                        ymin = yy
                    ElseIf yy > ymax Then
                        ymax = yy
                    End If
                Next nd
            End If
        Next k
        ' With Ntype 4 the x range is pinned to start at 0 unless icheck is negative. For example,
        ' a computed xmin of 5 becomes 0 and the width grows by 5.
        If Ntype = 4 And icheck >= 0 Then xmin = 0.0!

        Xl = xmax - xmin
        Yl = ymax - ymin
        ' A zero width would divide by zero, so it is treated as no rotation.
        If Xl = 0.0! Then
            icheck = 0
        ElseIf Yl / Xl > ratio Then
            icheck = 1
        Else
            icheck = 0
        End If
    End Sub
    Private Sub DispCompare(ByRef dxb As Single, ByVal dxnew As Single, ByRef dyb As Single, ByVal dynew As Single)
        'dxb，dybは，この前との変位比較によりデータを変更する

        Dim xx As Single
        ' Keeps a running maximum of absolute values. The caller must start dxb/dyb at 0; for
        ' example, dxb 0.3 and dxnew -0.5 give 0.5.
        xx = Math.Abs(dxnew)
        If xx > dxb Then
            dxb = xx
        End If

        xx = Math.Abs(dynew)
        If xx > dyb Then
            dyb = xx
        End If
    End Sub
    Private Sub DispDraw(ByVal gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer, ByRef dxb As Single, ByRef dyb As Single)
        'icheck=0のとき軸変化なし，icheck=1のとき90°回転する
        Dim jj0, lcnt, j, jj, jj1 As Integer
        ' Draws each drawn element as a closed polyline through its 8 displaced nodes, mapped
        ' through XYCalc2. It also collects the largest absolute displacement components into
        ' dxb/dyb for the label.
        Dim dux, duy As Single
        Dim xx, yy, xs, ys As Single
        Dim pen As New Pen(Color.Blue)
        pen.Width = LineWidth
        ' Reset first, because DispCompare can only raise these values.
        dxb = 0.0#
        dyb = 0.0#
        For lcnt = k1 To k2
            If KdrawElem(lcnt) > 0 Then
                ' Starting at node 8 makes the first segment run 8 to 1, which closes the outline.
                jj0 = NNelem(lcnt, 8)
                dux = Tdisp(jj0, 1)
                duy = Tdisp(jj0, 2)
                Call DispCompare(dxb, dux, dyb, duy)
                xx = Xnew(jj0)
                yy = Ynew(jj0)
                Call XYCalc2(Kaxis, xx, yy)
                jj1 = 1
                For j = 1 To 8
                    jj = NNelem(lcnt, jj1)
                    dux = Tdisp(jj, 1)
                    duy = Tdisp(jj, 2)
                    Call DispCompare(dxb, dux, dyb, duy)

                    xs = Xnew(jj)
                    ys = Ynew(jj)
                    Call XYCalc2(Kaxis, xs, ys)
                    ' Each segment starts where the previous one ended, which xx/yy carry forward.
                    gr.DrawLine(pen, xx, yy, xs, ys)   '変位図
                    xx = xs
                    yy = ys
                    jj1 = jj1 + 1
                Next j
            End If
        Next lcnt
        pen.Dispose()
    End Sub
    Private Sub DispScale(ByVal k1 As Integer, ByVal k2 As Integer, ByVal dmax As Single, ByRef ratio As Single)
        ' Finds the largest absolute component in Tu over the nodes of the drawn elements and
        ' returns ratio = dmax / that value. Node jj's two components sit at 2*(jj-1)+1 and +2, so
        ' node 3 reads Tu(5) and Tu(6). With dmax 20 and a largest value of 0.5, ratio is 40; all
        ' zeros give 0.
        Dim ku, lcnt, Lp, jj, kp As Integer
        Dim dus, duatmp As Single
        dus = 0.0!
        For lcnt = k1 To k2
            If KdrawElem(lcnt) > 0 Then
                For Lp = 1 To 8
                    jj = NNelem(lcnt, Lp)
                    kp = 2 * (jj - 1)
                    For ku = 1 To 2
                        duatmp = Math.Abs(Tu(kp + ku))
                        If duatmp > dus Then dus = duatmp
                    Next ku
                Next Lp
            End If
        Next lcnt
        If dus > 0.0! Then
            ratio = dmax / dus
        Else
            ratio = 0.0!
        End If
    End Sub
    Private Sub DrawAreaSet()
        ' Leaves a 40-pixel margin on each side. For example, a 600x450 box gives x 40..560 and y
        ' 40..410.
        Xlower = 40.0
        Xupper = PictureBox1.Width - 40
        Ylower = 40.0
        Yupper = PictureBox1.Height - 40
    End Sub
    Private Sub DrawExecute(ByRef gr As Graphics)
        ' Renders one full frame in a fixed order: line width, then the centre line, then axis
        ' limits if InitFlag is 0, then DrawScale, then the undeformed and displaced shapes, the
        ' label, and last the node marker. Xlower..Yupper must already match the picture box,
        ' which is why DrawAreaSet runs before it.
        Dim xt, yt As String
        Dim scalex, scaley As Single
        Dim ibuf As Integer
        Dim Lx, Ly As Single
        Dim dxb, dyb As Single
        Dim ratio As Single
        Call TextInputAll()
        ' The device resolution goes to DrawScale along with the drawing extent.
        scalex = gr.DpiX
        scaley = gr.DpiY

        Lx = Xupper - Xlower
        Ly = Yupper - Ylower
        ' ibuf is a copy, so the ByRef result of AxisDoubleCheck leaves KspecR unchanged. After a
        ' zoom (KspecR -1), the centre line is skipped and xmin is not pinned to 0.
        ibuf = KspecR
        If Ntype = 4 And ibuf >= 0 Then
            Call CenterLine(gr, Kaxis)
        End If
        'kaxis=0の時；Dx=0，Kaxis=1の時；Dx=800.5
        If InitFlag = 0 Then 'アスペクト1.2のとき最適軸に90°回転する
            ratio = 1.2
            Call AxisDoubleCheck(ibuf, KE1, KE2, ratio, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
            'Xmin,Xmaxは初期関数，X軸最小、最大
            'Ymin,Ymaxは初期関数，Y軸最小、最大
        End If
        '画面図示するスケール、原点を算定
        Call DrawScale(Kaxis, scalex, scaley, Lx, Ly, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        '                               Lx,Ly…作図範囲
        'Kaxis  タイプ番号，0では(1,2,3)，1では(2,1,3)
        'dxr,dyr  枚数/cm
        'kaxis=0の時；Dx=0，Kaxis=1の時；Dx=800.5

        If Kstruct > 0 Then
            Call InitialDraw(gr, Kaxis, KE1, KE2) '変位前構造図
        End If

        ' The displaced shape is drawn after the undeformed one so it lies on top.
        Call DispDraw(gr, Kaxis, KE1, KE2, dxb, dyb)

        ' Ntype 3 and above use the R/Z labels, matching the cylindrical case in MousePointDisp.
        If Ntype < 3 Then '変位図
            xt = "δXmax＝"
            yt = "δYmax＝"
        Else
            xt = "δRmax＝"
            yt = "δZmax＝"
        End If
        LabBuf = "変位図    " & xt & Str(dxb)
        LabBuf = LabBuf & "    " & yt & Str(dyb)
        Label1.Text = Title & vbCrLf & LabBuf

        ' The marker is drawn last so no element line covers it.
        If KmousePoint > 0 Then
            Call MousePointDisp(gr)
        End If
        Application.DoEvents()
    End Sub
    Private Sub DrawFocusRect2()
        ' Orders the two corners so width and height are non-negative, then converts them to
        ' screen coordinates, which DrawReversibleFrame uses. Drawing the same frame twice erases
        ' it, so MouseMove calls this once with the old corner before changing it. For example, a
        ' press at (100,80) and a move to (60,120) give a 40x40 frame from (60,80).
        Dim XY1, XY2 As Point 'ローカル座標
        Dim XY3, XY4 As Point 'スクリーン座標
        Dim Rec1 As Rectangle
        If Xmouse(1) <= Xmouse(2) Then
            XY1.X = Xmouse(1)
            XY2.X = Xmouse(2)
        Else
            XY1.X = Xmouse(2)
            XY2.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            XY1.Y = Ymouse(1)
            XY2.Y = Ymouse(2)
        Else
            XY1.Y = Ymouse(2)
            XY2.Y = Ymouse(1)
        End If
        'ローカル座標をスクリーンへ変換
        XY3 = PictureBox1.PointToScreen(XY1)
        XY4 = PictureBox1.PointToScreen(XY2)
        Rec1.X = XY3.X
        Rec1.Y = XY3.Y
        Rec1.Width = XY4.X - XY3.X
        Rec1.Height = XY4.Y - XY3.Y
        ControlPaint.DrawReversibleFrame(Rec1, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    Private Sub InitDrawExe()
        ' The image is re-pointed because callers may have just made a new PicImage. InitFlag
        ' becomes 1 only after DrawExecute, so a render that callers start with InitFlag 0 still
        ' refits the limits. Zoom and pan are reset to match the fresh bitmap.
        PictureBox1.Image = PicImage
        Dim gr As Graphics
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        DrawRatio = 1.0!
        InitFlag = 1
        Xmove = 0.0!
        Ymove = 0.0!
        gr.Dispose()
        Application.DoEvents()
    End Sub
    Private Sub InitialDraw(ByRef gr As Graphics, ByVal icheck As Integer, ByVal k1 As Integer, ByVal k2 As Integer)
        'icheck=0のとき軸変化なし，icheck=1のとき90°回転する
        'kaxis=0の時；Dx=0，Kaxis=1の時；Dx=800.5
        Dim k, j0, j, jj As Integer
        ' Draws the undeformed outline in black from the original X/Y, in the same node order
        ' 8,1..8 as DispDraw.
        Dim Xx, Yy, Xs, Ys As Single
        For k = k1 To k2
            If KdrawElem(k) > 0 Then   '変形前の図示
                j0 = NNelem(k, 8)
                Xx = X(j0)
                Yy = Y(j0)
                'kaxis=0の時；Xx=Yy，Yy=760-Xx
                'kaxis=1の時；Xx=760-Yy，Yy=Xx　　
                Call XYCalc2(icheck, Xx, Yy)
                For j = 1 To 8
                    jj = NNelem(k, j)
                    Xs = X(jj)
                    Ys = Y(jj)
                    Call XYCalc2(icheck, Xs, Ys)
                    gr.DrawLine(Pens.Black, Xx, Yy, Xs, Ys)
                    Xx = Xs
                    Yy = Ys
                Next
            End If
        Next
    End Sub
    Private Sub MousePointDisp(ByRef gr As Graphics)
        ' Marks node KmousePoint with a purple circle of radius 8 at its displaced position. It
        ' then writes the total and component displacements beside it, moved so the text stays
        ' inside the draw area.
        Dim kp, kdm, kk As Integer
        Dim ddm As Integer
        Dim dis1, xx, yy, d1, d2, xtmp, ytmp, xlo As Single
        Dim dmm(2) As Single
        Dim ba, ka, ki As String
        Dim pen As New Pen(Color.Purple)
        pen.Width = 3.0!
        kp = KmousePoint

        For kk = 1 To 2
            dmm(kk) = Tdisp(kp, kk)
        Next kk
        xtmp = Xnew(kp)
        ytmp = Ynew(kp)
        Call XYCalc2(Kaxis, xtmp, ytmp)
        d1 = 8.0!
        d2 = 2.0! * d1
        gr.DrawEllipse(pen, xtmp - d1, ytmp - d1, d2, d2)
        xtmp = xtmp - d1
        '文字列を全体表示する位置へ移動する
        If Xupper - xtmp < 121.0! Then
            kdm = Len(Str(dmm(1)))
            ddm = Len(Str(dmm(2)))  '桁数の長い方を取得する
            If ddm > kdm Then kdm = ddm
            'ITEM3 、ITEM1  の文字列の座標をXtmpに設定する
            xlo = Xupper - 7 * (3 + kdm)
            If xlo < xtmp Then xtmp = xlo
        End If
        'マウスの座標点を軸の原点にする
        xx = 0.5 * (XaxisMax + XaxisMin)
        yy = 0.5 * (YaxisMax + YaxisMin)
        Call XYCalc2(Kaxis, xx, yy)
        'ITEM3と、マウスの座標値を比較し、小さい方をば・マウス座標とする
        xx = ytmp
        ' A node above the centre gets its text 50 pixels above it, or 13 below if that would pass
        ' y 10. For example, a node at y 30 gives -20, so the text goes to 43. A lower node gets
        ' its text below, unless that comes within 40 of Yupper.
        If ytmp < yy Then
            'ITEM2 がマウス座標より小さい　従って上に表示 する
            ytmp = xx - d1 - 42.0! '文字列の座標を高さ３行分　上にする
            If ytmp < 10.0! Then ytmp = xx + d1 + 5.0!
        Else
            ytmp = xx + d1 + 5.0! '4行文字列を表示する
            'yupper　より　高い場合　上に変える　ITEM3が一番上になるような表示をする
            If Yupper < ytmp + 40.0! Then ytmp = xx - d1 - 42.0!
        End If
        ' Total displacement is the vector length; components 3 and 4 give 5.
        dis1 = Math.Sqrt(dmm(1) ^ 2 + dmm(2) ^ 2)
        ba = "全δ" & Str(dis1) & vbCrLf
        If Ntype < 3 Then
            ka = "δX " '直角座標の時
            ki = "δY "
        Else
            ka = "δR " '円筒座標の時
            ki = "δZ "
        End If
        ba = ba & ka & Str(dmm(1)) & vbCrLf
        ba = ba & ki & Str(dmm(2))
        Call DrawNodeVar(gr, ba, xtmp, ytmp)
        pen.Dispose()
    End Sub
    Private Sub ReDrawExe()
        ' Re-renders the bitmap at identity and then blits it with the current DrawRatio and
        ' offset, so the view stays where the user left it. Unlike InitDrawExe it leaves InitFlag
        ' alone, so the axis limits are not refitted.
        Dim ht, wd As Integer
        PictureBox1.Image = PicImage
        Dim gr, gr1 As Graphics
        gr = Graphics.FromImage(PictureBox1.Image)
        gr.Clear(Color.White)
        Call DrawExecute(gr)
        gr.Dispose()
        gr1 = PictureBox1.CreateGraphics 'グラフィックスオブジェクトを宣言する
        wd = DrawRatio * PicImage.Width '拡大後の幅
        ht = DrawRatio * PicImage.Height '拡大後の高さ
        gr1.Clear(Color.White) '画面のクリア
        gr1.DrawImage(PicImage, Xmove, Ymove, wd, ht) '画像を描画する
        gr1.Dispose()
        Application.DoEvents()
    End Sub
    Private Sub TextDispAll()
        TextBox1.Text = LTrim(Str(LineWidth))
    End Sub
    Private Sub TextInputAll()
        ' Val gives 0 for non-numeric text, which is clamped to 1. A value such as 2.7 converts to
        ' the Integer 3.
        LineWidth = Val(TextBox1.Text)
        If LineWidth < 1 Then
            LineWidth = 1
        ElseIf LineWidth > 3 Then
            LineWidth = 3
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The page content comes from PrintDocument1_PrintPage.
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim lcnt As Integer
        ' Restores the full element range and marks every element drawn, undoing a rubber-band
        ' zoom.
        KE1 = 1
        KE2 = Nelem
        For lcnt = 1 To Nelem
            KdrawElem(lcnt) = 1
        Next lcnt
        InitFlag = 0
        ' The whole model is shown as at first, with its centre line and fit, not as a zoom.
        KspecR = 0
        Call InitDrawExe()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Toggles between the working-area and fixed 792x603 window sizes. A new bitmap of the new
        ' picture box size must exist before InitDrawExe.
        If Kscreen = 0 Then
            Kscreen = 1
        Else
            Kscreen = 0
        End If
        Call OptFileOut()
        If Kscreen = 0 Then 'スクリーン全体
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 112)
        Else
            SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height) 'Creates the Bitmap object
        Call InitDrawExe()
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PictureBox1.MouseDown
        ' A left press inside the box starts a frame. A middle press records the pan start. A
        ' right press picks a node and redraws with its marker. Clicks on the edge pixels are
        ' ignored by the strict bounds.
        Dim kpt2 As Integer
        Select Case e.Button
            Case System.Windows.Forms.MouseButtons.Left
                If (e.X > 0 And e.Y > 0) _
                   And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    Xmb = e.X
                    Ymb = e.Y
                    Xmouse(1) = Xmb
                    Ymouse(1) = Ymb
                    ' A click with no move is a frame of no size, not one left by an earlier drag.
                    Xmouse(2) = Xmb
                    Ymouse(2) = Ymb
                    KmouseDrag = 1
                End If
            Case System.Windows.Forms.MouseButtons.Middle
                If (e.X > 0 And e.Y > 0) _
                   And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                    ' The last preview point starts here too, so a release with no move pans by 0.
                    Xm0 = e.X
                    Ym0 = e.Y
                    Xm1 = e.X
                    Ym1 = e.Y
                End If
            Case System.Windows.Forms.MouseButtons.Right
                Dim xtmp, ytmp As Single
                ' Undoes the blit transform to get bitmap coordinates. For example, e.X 300 with
                ' Xmove 50 and DrawRatio 2 gives 125.
                Call MouseCalc(((e.X - Xmove) / DrawRatio), xtmp, ((e.Y - Ymove) / DrawRatio), ytmp)
                Call MousePointSearch(KE1, KE2, kpt2, xtmp, ytmp, Xnew, Ynew)
                KmousePoint = kpt2
                Call ReDrawExe()
        End Select
    End Sub
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.MouseEnter
        ' Giving the picture box focus on entry lets it receive wheel events.
        PictureBox1.Select()
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PictureBox1.MouseMove
        Dim Lp As Integer
        ' A left drag first erases any frame on screen by drawing it again, then moves the far
        ' corner and draws the new frame. Nothing happens unless the point changed and is inside
        ' the box.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If ((e.X <> Xmb) Or (e.Y <> Ymb)) And (e.X > 0 And e.Y > 0) _
               And (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                If KmouseDrag > 1 Then
                    Call DrawFocusRect2()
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
                Call DrawFocusRect2()
                KmouseDrag = 2
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Middle Then 'マウスボタン中が押された場合
            ' A middle drag previews the pan only after moving more than 5 pixels from both the
            ' press point and the last preview point. Xmove is not changed until release. For
            ' example, Xmove 10, Xm0 100 and Xm1 130 preview the image at x 40.
            Lp = 5
            If (Math.Abs(e.X - Xm0) > Lp Or Math.Abs(e.Y - Ym0) > Lp) _
            And (Math.Abs(e.X - Xm1) > Lp Or Math.Abs(e.Y - Ym1) > Lp) _
            And (e.X > 0 And e.Y > 0) And _
            (e.X < PictureBox1.Width And e.Y < PictureBox1.Height) Then
                Xm1 = e.X
                Ym1 = e.Y
                'グラフィックスオブジェクトを宣言する
                Dim xmtmp, ymtmp As Single
                Dim wd, ht As Integer
                xmtmp = Xmove + Xm1 - Xm0
                ymtmp = Ymove + Ym1 - Ym0
                Dim gr As Graphics = PictureBox1.CreateGraphics
                wd = DrawRatio * PicImage.Width '拡大後の幅
                ht = DrawRatio * PicImage.Height '拡大後の高さ
                gr.Clear(Color.White) '画面のクリア
                gr.DrawImage(PicImage, xmtmp, ymtmp, wd, ht) '画像を描画する
                gr.Dispose()
            End If
        End If
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PictureBox1.MouseUp
        ' On a left release the frame corners are ordered and, if the user confirms, converted
        ' back to bitmap coordinates for MouseCalc2 and ElemSearch2. KE1/KE2 and the KdrawElem
        ' flags are saved first, so a search that returns KE1 < 1 restores the previous view.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim gr1 As Graphics = PictureBox1.CreateGraphics()
            Dim kflag As Integer
            Dim x1, y1, x3, y3 As Single
            Dim keSave1, keSave2, lp As Integer
            Dim k() As Integer
            'マウスドラッグ終了
            kflag = 0
            Call DrawFocusRect(gr1)
            ' The zoom conversion and ElemSearch2 take the smaller corner first.
            x1 = Math.Min(Xmouse(1), Xmouse(2))
            y1 = Math.Min(Ymouse(1), Ymouse(2))
            x3 = Math.Max(Xmouse(1), Xmouse(2))
            y3 = Math.Max(Ymouse(1), Ymouse(2))

            If MsgBox("選択領域を拡大しますか？", MsgBoxStyle.YesNo, "画像の拡大") = MsgBoxResult.Yes Then
                Xmouse(1) = (x1 - Xmove) / DrawRatio
                Ymouse(1) = (y1 - Ymove) / DrawRatio
                Xmouse(2) = (x3 - Xmove) / DrawRatio
                Ymouse(2) = (y3 - Ymove) / DrawRatio
                Call MouseCalc2()
                keSave1 = KE1
                keSave2 = KE2
                ReDim k(Nelem)
                For lp = keSave1 To keSave2
                    k(lp) = KdrawElem(lp)
                Next lp
                Call ElemSearch2(KE1, KE2, Xnew, Ynew)
                If KE1 < 1 Then
                    MsgBox("拡大する要素がありません！", MsgBoxStyle.OkOnly, "操作エラー")
                    KE1 = keSave1
                    KE2 = keSave2
                    For lp = keSave1 To keSave2
                        KdrawElem(lp) = k(lp)
                    Next lp
                Else
                    kflag = 1
                End If
            End If
            ' Declining or failing repaints over the frame. A successful zoom refits the limits to
            ' the selected elements on a fresh bitmap.
            If kflag = 0 Then
                Call ReDrawExe()
            Else
                KspecR = -1
                KmouseDrag = 0
                InitFlag = 0
                PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                Call InitDrawExe()
            End If
            KmouseDrag = 0
            gr1.Dispose()
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Middle Then 'マウスボタン中が押された場合
            ' The pan is committed from the last preview point, not the release point, so the view
            ' matches what was last shown.
            Xmove = Xmove + Xm1 - Xm0
            Ymove = Ymove + Ym1 - Ym0
        End If
    End Sub
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles PictureBox1.MouseWheel
        If e.Delta <> 0 Then
            Dim dratio As Single
            Dim ht, wd As Integer
            Dim Xi, Yi As Integer
            ' Zooms about the cursor, keeping the bitmap point under it fixed. For example, e.X
            ' 200, Xmove 0 and DrawRatio 1 zoomed in give DrawRatio 1.1 and Xmove -20, and -20 +
            ' 200*1.1 = 200. One notch in and one out leave 0.99 of the scale, not 1.
            Xi = e.X - Xmove
            Yi = e.Y - Ymove
            Dim gr1 As Graphics = PictureBox1.CreateGraphics() 'グラフィックスオブジェクトを宣言する
            If e.Delta > 0 Then dratio = 1.1 Else dratio = 0.9
            DrawRatio = dratio * DrawRatio

            Xmove = e.X - dratio * Xi
            Ymove = e.Y - dratio * Yi

            wd = DrawRatio * PicImage.Width '拡大後の幅
            ht = DrawRatio * PicImage.Height '拡大後の高さ
            gr1.Clear(Color.White) '画面のクリア
            gr1.DrawImage(PicImage, Xmove, Ymove, wd, ht) '画像を描画する
            gr1.Dispose()
        End If
    End Sub
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
    Handles PrintDocument1.PrintPage
        ' Prints the title, the displacement label, a rotation note when Kaxis > 0 and the
        ' displacement scale. It then prints the rendered bitmap, stretched to 600x450 at (20,100)
        ' whatever its own aspect.
        Dim g As Graphics
        g = e.Graphics

        Dim f1 As New Font("ＭＳ ゴシック", 12)
        Dim f2 As New Font("ＭＳ ゴシック", 10)
        Dim b As Brush = New SolidBrush(Color.Black)
        '                   Title  　e.graphicsにタイトルと改行文字を描画する
        g.DrawString(Title, f1, b, 20.0!, 20.0!)
        g.DrawString(LabBuf, f2, b, 20.0!, 40.0!)
        Dim xx, yy As String
        If Kaxis > 0 Then
            xx = "    ＜右直角回転で表示＞"
            g.DrawString(xx, f2, b, 20.0!, 60.0!)
        End If
        xx = "変位作画の倍率"
        yy = xx & Str(DispRatio)
        g.DrawString(yy, f2, b, 20.0!, 80.0!)
        g.DrawImage(PictureBox1.Image, 20, 100, 600, 450)

        f1.Dispose()
        f2.Dispose()
        b.Dispose()
    End Sub
    Private Sub FEM2Pos6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Esc clears the selected node and redraws without its marker.
        If e.KeyChar = Chr(&H1B) And KmousePoint > 0 Then   'escキーが押された
            KmousePoint = 0
            Call ReDrawExe()
        End If
    End Sub
    Private Sub FEM2Pos6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Xmouse/Ymouse are sized before any mouse event can index them. Xnew/Ynew are sized to
        ' Npoint before AxisSet, and every drawing routine reads them. The draw area and bitmap
        ' follow the final picture box size, and then the first render runs.
        ReDim Xmouse(2), Ymouse(2)
        If Kscreen = 0 Then 'スクリーン全体
            DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 112)
        Else
            SetDesktopBounds(0, 0, 792, 603)
            PictureBox1.Size = New System.Drawing.Size(600, 450)
        End If
        Label1.Text = Title
        If Kaxis > 0 Then
            Label3.Visible = True
        Else
            Label3.Visible = False
        End If
        LineWidth = 1
        Call TextDispAll()
        Call DispRateSet(DispRatio, Tdisp)
        TextBox2.Text = Str(DispRatio)
        ReDim Xnew(Npoint), Ynew(Npoint)
        Call AxisSet(Tdisp)
        Kstruct = 1 '構造図作成
        Button7.Text = "構造図消去"
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        Call InitDrawExe()

    End Sub
    Private Sub FEM2Pos6_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' The InitFlag guard skips a resize that ends before the first render. The window is kept
        ' at least 792x603. InitFlag is 0 during the render so the limits refit to the new area,
        ' while KspecR is left so a zoomed view stays zoomed.
        If InitFlag > 0 Then
            If Me.Width < 792 Then Me.Width = 792
            If Me.Height < 603 Then Me.Height = 603
            PictureBox1.Size = New System.Drawing.Size(ClientSize.Width - 176, ClientSize.Height - 112)
            If Kaxis > 0 Then
                Label3.Visible = True
            Else
                Label3.Visible = False
            End If
            InitFlag = 0
            PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim gr As Graphics
            gr = Graphics.FromImage(PictureBox1.Image)
            Call DrawAreaSet()
            gr.Clear(Color.White)
            Call DrawExecute(gr)
            DrawRatio = 1.0!
            Xmove = 0.0!
            Ymove = 0.0!
            gr.Dispose()
            InitFlag = 1
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Redraws with zoom and pan reset. InitFlag stays 1, so the current limits are kept.
        Call InitDrawExe()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Reads the new displacement scale and runs AxisSet again, then renders with InitFlag 0 so
        ' the limits refit to the rescaled shape.
        DispRatio = Val(TextBox2.Text)
        Call AxisSet(Tdisp)
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Toggles drawing of the undeformed outline; the button text names the next action.
        If Kstruct = 0 Then
            Kstruct = 1
            Button7.Text = "構造図消去"
        Else
            Kstruct = 0
            Button7.Text = "構造図作画"
        End If
        KmouseDrag = 0
        InitFlag = 0
        KmousePoint = 0
        Call InitDrawExe()
    End Sub
End Class
