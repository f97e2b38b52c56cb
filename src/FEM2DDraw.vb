' Draws a two-dimensional mesh of eight-node elements into an off-screen bitmap and shows it in
' PictureBox1, with optional node, element and material numbers and markers for boundary, load and
' spring data. Every full render goes through InitDrawExe, ReDrawExe or ResizeEnd into
' DrawExecute. DrawExecute reads the checkbox settings, draws each element flagged in KdrawElem,
' and saves the display state into history slot Nstore; the back button restores that history.
' Mouse input changes what is shown: a left drag selects an area to zoom into, the middle button
' pans, the wheel scales, and a right click picks an element. Pan and zoom are kept as an offset
' (Xmove, Ymove) and a factor (DrawRatio) applied when PicImage is painted onto the control.
Imports System.Math

Public Class FEM2DDraw
    ''' <summary>
    ''' Off-screen picture of the whole model at scale 1; pan and zoom only change how it is painted
    ''' onto the control, so it is rebuilt whenever the picture box size changes.
    ''' </summary>
    Dim PicImage As Bitmap
    ''' <summary>
    ''' When InitFlag is 0, the next DrawExecute recomputes the axis range. The Kdisp flags are 0 or
    ''' 1 copies of the checkboxes.
    ''' </summary>
    Dim InitFlag, KdispBound As Integer, KdispENum As Integer, KdispLoad As Integer, KdispMNum As Integer
    ''' <summary>
    ''' KmouseDrag is 1 after a left press and 2 while a reversible frame is on screen. KspecR is -1
    ''' after a rectangle zoom.
    ''' </summary>
    Dim KdispPNum As Integer, KdispSpring As Integer, KeyCtrl As Integer, KmouseDrag As Integer, KspecR As Integer
    ''' <summary>
    ''' Index of the current history slot. It runs from 0 to 8, and DrawExecute shifts the slots
    ''' down when it would pass 8.
    ''' </summary>
    Dim Nstore As Integer
    ''' <summary>
    ''' Zoom factor applied when PicImage is painted. InitDrawExe resets it to 1 and the wheel
    ''' multiplies it by 1.1 or 0.9.
    ''' </summary>
    Dim DrawRatio As Single
    ''' <summary>
    ''' Xm0/Ym0 is the middle-button press point and Xm1/Ym1 the last pan preview point. Xmb/Ymb is
    ''' the last left-drag point. Xmove/Ymove is the pixel offset of the painted bitmap.
    ''' </summary>
    Dim Xm0, Ym0, Xm1, Ym1, Xmb, Ymb, Xmove, Ymove As Single
    Dim XYfocus As Rectangle
    ''' <summary>
    ''' Visibility flags of every element for each history slot, sized (8, Nelem) in Load, so there
    ''' are nine slots numbered 0 to 8.
    ''' </summary>
    Dim KdrawStore(,) As Integer
    ''' <summary>
    ''' Per-slot copies of the element range, display flags, picked element, number size and KspecR.
    ''' Each array has nine entries, 0 to 8, matching KdrawStore.
    ''' </summary>
    Dim KE1Store(8), KE2Store(8), KdispBStore(8), KdispEStore(8), KdispLStore(8), KdispMStore(8) As Integer
    Dim KdispPStore(8), KdispSpStore(8), KmouseEStore(8), KRStore(8), KsizeStore(8) As Integer
    ''' <summary>
    ''' Marker tables rebuilt by BoundReset. KpointBound is indexed by node, KsideLoad by element
    ''' and side 1 to 4, and KelemLoad by element.
    ''' </summary>
    Dim KpointBound() As Integer, KpointLoad() As Integer, KsideLoad(,) As Integer, KelemLoad() As Integer
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Printing runs through PrintDocument1_PrintPage, which copies the current picture box
        ' image.
        PrintDocument1.Print()
        Application.DoEvents()
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Shows every element again. The extra history slot keeps the previous view reachable with
        ' the back button.
        KE1 = 1 : KE2 = Nelem
        For n = 1 To Nelem : KdrawElem(n) = 1 : Next n
        Nstore += 1
        ' InitFlag 0 makes AxisCheck fit the axes to all elements again. KspecR 0 lets the centre
        ' line be drawn again.
        InitFlag = 0 : KspecR = 0
        InitDrawExe()
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Redraws with the current settings and records them as a new history entry, keeping the
        ' current axis range.
        Nstore += 1
        InitDrawExe()
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Slot Nstore holds the state being shown, so stepping back one slot restores the view
        ' before it. At slot 0 nothing happens.
        If Nstore > 0 Then
            Nstore -= 1
            KE1 = KE1Store(Nstore) : KE2 = KE2Store(Nstore)
            KdispENum = KdispEStore(Nstore) : KdispPNum = KdispPStore(Nstore) : KdispMNum = KdispMStore(Nstore)
            KmouseElem = KmouseEStore(Nstore) : KnumSize = KsizeStore(Nstore) : KspecR = KRStore(Nstore)
            KdispBound = KdispBStore(Nstore) : KdispLoad = KdispLStore(Nstore) : KdispSpring = KdispSpStore(Nstore)
            ' ParamDisp must run before the redraw: DrawExecute calls ParamInp, which reads the
            ' checkboxes and would otherwise overwrite the restored flags.
            ParamDisp()
            ' Only elements KE1 to KE2 are copied back. Flags outside that range keep their
            ' current values.
            For k = KE1 To KE2 : KdrawElem(k) = KdrawStore(Nstore, k) : Next k
            InitFlag = 0
            InitDrawExe()
        End If
    End Sub
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Toggles between the full working area and a fixed 808 by 595 window.
        If Kscreen = 0 Then Kscreen = 1 Else Kscreen = 0
        OptFileOut()
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 808, 595)
            PictureBox1.Size = New Size(600, 450)
        End If
        DrawAreaSet()
        ' The bitmap must match the new picture box size, because DrawAreaSet has just set the
        ' drawing limits from that size.
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
    End Sub
    Private Sub AreaCalc(ByRef area As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single,
    ByVal y2 As Single, ByVal xb As Single, ByVal yb As Single)
        ' Gives twice the signed area of triangle (x1,y1),(x2,y2),(xb,yb), positive for
        ' counter-clockwise order. For (0,0),(1,0),(0,1): 0 - 0 + 1·1 - 0 + 0 - 0 = 1, twice the
        ' area of 0.5.
        area = x1 * y2 - y1 * x2 + x2 * yb - y2 * xb + xb * y1 - yb * x1
        Exit Sub
    End Sub
    Private Sub BoundReset()
        ' ReDim zeroes the arrays, so marks from earlier data are gone before CondSet sets them
        ' again. KpointLoad is only reallocated when point forces exist.
        ReDim KpointBound(Npoint) : If Nforce > 0 Then ReDim KpointLoad(Npoint)
        If Nsurf > 0 Then
            ' Ntype 3 marks loaded elements. The other types mark loaded element sides, four per
            ' element.
            If Ntype = 3 Then ReDim KelemLoad(Nelem) Else ReDim KsideLoad(Nelem, 4)
        End If
        CondSet()
        Exit Sub
    End Sub
    Private Sub CondSet()
        Dim na, nb, nc, P As Integer, ns1, ns2, ns3, num, nsig As Integer
        If Nbound > 0 Then
            ' Fixed and slope-restrained nodes both get mark 1.
            For k = 1 To Nbound : P = Nrest(k) : KpointBound(P) = 1 : Next k
        End If
        If Nslope > 0 Then
            For k = 1 To Nslope : P = Nsrest(k) : KpointBound(P) = 1 : Next k
        End If
        If Nspring > 0 Then
            ' Springs are handled after the restraints, so a node that is both restrained and a
            ' spring end ends up with mark 2 and is drawn as a spring.
            For k = 1 To Nspring : P = KPspring(k, 1) : KpointBound(P) = 2 : Next k
        End If

        If Nforce > 0 Then
            For k = 1 To Nforce : P = KPforce(k) : KpointLoad(P) = 1 : Next k
        End If

        If Nsurf > 0 Then
            If Ntype = 3 Then
                ' For Ntype 3 the first column of KPsurf is read as an element number, not a node.
                For k = 1 To Nsurf : P = KPsurf(k, 1) : KelemLoad(P) = 1 : Next k
            Else
                '   面荷重節点番号の要素面番号（KsideLoad）への変換
                For k = 1 To Nsurf
                    ' A loaded side is given as three nodes, corner, midside, corner, and must
                    ' match an element side in the same order. A reversed side matches nothing and
                    ' is not marked.
                    ns1 = KPsurf(k, 1) : ns2 = KPsurf(k, 2) : ns3 = KPsurf(k, 3) : nsig = 0
                    For Pe = 1 To Nelem
                        num = 1
                        Do
                            na = NNelem(Pe, num) : nb = NNelem(Pe, num + 1)
                            ' Sides start at nodes 1, 3, 5 and 7. The side starting at node 7 ends
                            ' at node 1.
                            If num = 7 Then
                                nc = NNelem(Pe, 1)
                            Else
                                nc = NNelem(Pe, num + 2)
                            End If
                            If ns1 = na And ns2 = nb And ns3 = nc Then
                                ' num 1, 3, 5, 7 gives side Int((num+1)/2) = 1, 2, 3, 4. nsig -1
                                ' then ends the element search, so only the first matching element
                                ' is marked.
                                nsig = Int((num + 1) / 2) : KsideLoad(Pe, nsig) = 1 : nsig = -1 : Exit Do
                            End If
                            num += 2
                        Loop While num <= 7
                        If nsig < 0 Then Exit For
                    Next Pe
                Next k
            End If
        End If
        Application.DoEvents()
        Exit Sub
    End Sub
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If CheckBox1.Checked = True Then KdispENum = 1 Else KdispENum = 0
    End Sub
    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        If CheckBox2.Checked = True Then KdispPNum = 1 Else KdispPNum = 0
    End Sub
    Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
        If CheckBox3.Checked = True Then KdispMNum = 1 Else KdispMNum = 0
    End Sub
    Private Sub DrawAreaSet()
        ' Leaves a 40-pixel margin on each side. A 600 by 450 box gives X from 40 to 560 and Y
        ' from 40 to 410.
        Xlower = 40 : Xupper = PictureBox1.Width - 40 : Ylower = 40 : Yupper = PictureBox1.Height - 40
        Exit Sub
    End Sub
    Private Sub DrawExecute(ByRef GR As Graphics) ' 描画実行
        Dim na As Integer, Pe As Integer, Ns As Integer
        Dim XYp As Point, XYm As Point
        Dim sstr As String
        Dim sx, sy, xdp, ydp, Rate, r1, Diam As Single
        Dim Sx1, Sy1, Sxs, Sys, Xp, Yp As Single
        Dim node8 As Integer
        Dim Kax As Integer, Na1 As Integer

        Dim S, T, Sxe, Sye, Sxb, Syb As Single
        Dim shape(8), shapeb(8) As Single
        Dim col As Color

        ' Boundary and load tables are rebuilt only when KmouseDchange reports that the data
        ' changed.
        If KmouseDchange > 0 Then : BoundReset() : KmouseDchange = 0 : End If
        ParamInp()

        ' An empty or non-numeric size box gives 0 from Val, so the size falls back to 8.
        If KnumSize < 1 Then KnumSize = 8
        ' The bold font for element and material numbers is 1.2 times the node font plus 0.5,
        ' which gives 10.1 for size 8.
        KnumSb = KnumSize * 1.2 + 0.5
        Dim fontS As New Font("ＭＳ ゴシック", KnumSize)
        Dim fontSb As New Font("ＭＳ ゴシック", KnumSb, FontStyle.Bold)
        Dim fontT As New Font("ＭＳ ゴシック", 10)
        Dim blackBrush As Brush = New SolidBrush(Color.Black)
        Dim numBrush As Brush = New SolidBrush(Color.Violet)
        Dim penR As Pen = New Pen(Color.Black, 3)

        sx = GR.DpiX : sy = GR.DpiY : ydp = Yupper - Ylower : xdp = Xupper - Xlower
        ' KspecR is -1 after a rectangle zoom, so the centre line is not drawn until the whole
        ' model is drawn again.
        Kax = KspecR
        ' KspecR is set to -1 after a rectangle zoom, so the centre line is not drawn until the
        ' whole model is drawn again.
        If Ntype = 4 And Kax >= 0 Then CenterLine(GR, Kaxis)
        ' The axis range is recomputed only when InitFlag is 0. Later redraws after a pan, wheel
        ' zoom or right click keep the same mapping, so pixel positions stay valid.
        If InitFlag = 0 Then
            Rate = 1.2
            AxisCheck(Kax, KE1, KE2, Rate, XaxisMin, XaxisMax, YaxisMin, YaxisMax, X, Y)
        End If
        DrawScale(Kaxis, sx, sy, xdp, ydp, XaxisMin, XaxisMax, YaxisMin, YaxisMax)
        If Ntype < 4 Then
            sstr = "X座標 " + Str(XaxisMin) + "～" + Str(XaxisMax)
            sstr = sstr + "    Y座標 " + Str(YaxisMin) + "～" + Str(YaxisMax)
        Else
            sstr = "R座標 " + Str(XaxisMin) + "～" + Str(XaxisMax)
            sstr = sstr + "    Z座標 " + Str(YaxisMin) + "～" + Str(YaxisMax)
        End If
        If Kaxis > 0 Then sstr = sstr + "      ＜右直角回転で表示＞"
        GR.DrawString(sstr, fontT, blackBrush, 10, 10)

        For Pe = KE1 To KE2

            If KdrawElem(Pe) > 0 Then
                If KdispENum > 0 Then
                    ' Element numbers are placed at local point (-0.3, 0.3) and material numbers
                    ' at (0.3, -0.3), so the two labels do not overlap.
                    S = -0.3 : T = 0.3
                    ShapeFuncS(S, T, shape)
                End If
                If KdispMNum > 0 Then
                    S = 0.3 : T = -0.3
                    ShapeFuncS(S, T, shapeb)
                End If

                ' Material 1 is never filled. Other materials cycle through six colours by
                ' (NumMat-1) Mod 7: material 2 gives 1 (light blue), and materials 8, 15 and so on
                ' give 0, which has no case and stays unfilled.
                If Nmat > 1 And NumMat(Pe) > 1 Then
                    For num = 1 To 8
                        na = NNelem(Pe, num) : Xdraw(num) = X(na) : Ydraw(num) = Y(na)
                        Call XYCalc2(Kaxis, Xdraw(num), Ydraw(num))
                    Next num
                    Select Case (NumMat(Pe) - 1) Mod 7
                        Case 1
                            PaintExe(GR, 8, Color.LightBlue, 0)
                        Case 2
                            PaintExe(GR, 8, Color.LightGreen, 0)
                        Case 3
                            PaintExe(GR, 8, Color.LightCyan, 0)
                        Case 4
                            PaintExe(GR, 8, Color.LightPink, 0)
                        Case 5
                            PaintExe(GR, 8, Color.LightYellow, 0)
                        Case 6
                            PaintExe(GR, 8, Color.LightGray, 0)
                    End Select
                End If
                ' The fill comes before the outline loop, so element edges are drawn on top of it.
                If Ntype = 3 And KdispLoad > 0 And Nsurf > 0 Then
                    If KelemLoad(Pe) > 0 Then
                        For num = 1 To 8
                            na = NNelem(Pe, num) : Xdraw(num) = X(na) : Ydraw(num) = Y(na)
                            Call XYCalc2(Kaxis, Xdraw(num), Ydraw(num))
                        Next num
                        col = Color.FromArgb(255, 0, 0)
                        PaintExe(GR, 8, col, 1)
                    End If
                End If
                Sxe = 0 : Sxb = 0 : Sye = 0 : Syb = 0
                ' The outline starts from node 8, so the first segment, 8 to 1, closes the
                ' element. Each pass draws from the previous node to the current one, through the
                ' midside nodes.
                node8 = NNelem(Pe, 8) : Sx1 = X(node8) : Sy1 = Y(node8)
                Call XYCalc2(Kaxis, Sx1, Sy1)
                For num = 1 To 8
                    na = NNelem(Pe, num)
                    If KdispENum > 0 Then
                        ' The shape function weights sum to 1, so the weighted node sums give a
                        ' point inside the element for the label.
                        Sxe += shape(num) * X(na) : Sye += shape(num) * Y(na)
                    End If
                    If KdispMNum > 0 Then
                        Sxb += shapeb(num) * X(na) : Syb += shapeb(num) * Y(na)
                    End If
                    Sxs = X(na) : Sys = Y(na)
                    Call XYCalc2(Kaxis, Sxs, Sys)
                    '節点番号表示
                    If KdispPNum > 0 Then GR.DrawString(LTrim(na), fontS, blackBrush, Sxs, Sys)
                    If KdispBound > 0 Then
                        If KpointBound(na) = 1 Then
                            r1 = 4.00 : Diam = 2 * r1
                            GR.DrawEllipse(Pens.Green, Sxs - r1, Sys - r1, Diam, Diam)
                        End If
                    End If
                    GR.DrawLine(Pens.Black, Sx1, Sy1, Sxs, Sys)
                    If KdispLoad > 0 Then
                        If Nforce > 0 Then
                            If KpointLoad(na) > 0 Then
                                r1 = 6.00 : Diam = 2 * r1
                                GR.DrawEllipse(Pens.Red, Sxs - r1, Sys - r1, Diam, Diam)
                            End If
                        End If
                        If Ntype <> 3 And Nsurf > 0 Then
                            ' Segment (previous node, num) belongs to side Int((Ns+1)/2). num 1
                            ' gives 8→1, side 4; num 2 gives 1→2, side 1; num 3 gives 2→3, side 1;
                            ' num 8 gives 7→8, side 4. This matches the side numbers set in
                            ' CondSet.
                            If num = 1 Then
                                Ns = 8
                            Else
                                Ns = num - 1
                            End If
                            Ns = Int((Ns + 1) / 2)
                            If KsideLoad(Pe, Ns) > 0 Then
                                penR.Color = Color.FromArgb(255, 0, 0)
                                GR.DrawLine(penR, Sx1, Sy1, Sxs, Sys)
                            End If
                        End If
                    End If
                    If KdispSpring > 0 Then
                        If KpointBound(na) = 2 Then
                            r1 = 4.00 : Diam = 2 * r1
                            ' r1 stays at 8 after the outer circle, so the first circle at the
                            ' connected node is the large one. r1 is then reset to 4 for the small
                            ' one.
                            GR.DrawEllipse(Pens.Blue, Sxs - r1, Sys - r1, Diam, Diam) : r1 = 8.00 : Diam = 2 * r1
                            GR.DrawEllipse(Pens.Blue, Sxs - r1, Sys - r1, Diam, Diam)
                            For k = 1 To Nspring
                                ' Only the first spring listed for this node is followed. A second
                                ' node number of 0 draws no connecting line.
                                If KPspring(k, 1) = na Then
                                    If KPspring(k, 2) > 0 Then
                                        Na1 = KPspring(k, 2) : Xp = X(Na1) : Yp = Y(Na1)
                                        Call XYCalc2(Kaxis, Xp, Yp)
                                        XYp.X = Sxs : XYp.Y = Sys : XYm.X = Xp : XYm.Y = Yp
                                        GR.DrawLine(Pens.Blue, XYp, XYm)
                                        GR.DrawEllipse(Pens.Blue, Xp - r1, Yp - r1, Diam, Diam)
                                        r1 = 4.00 : Diam = 2 * r1
                                        GR.DrawEllipse(Pens.Blue, Xp - r1, Yp - r1, Diam, Diam)
                                    End If
                                    Exit For
                                End If
                            Next k
                        End If
                    End If
                    Sx1 = Sxs : Sy1 = Sys
                Next num
                '要素番号，材料番号表示
                If KdispENum > 0 Then
                    Call XYCalc2(Kaxis, Sxe, Sye)
                    GR.DrawString(LTrim(Pe), fontSb, blackBrush, Sxe, Sye)
                End If
                If KdispMNum > 0 Then
                    Call XYCalc2(Kaxis, Sxb, Syb)
                    GR.DrawString(LTrim(NumMat(Pe)), fontSb, numBrush, Sxb, Syb)
                End If

            End If

        Next Pe
        ' The picked element is drawn again after the loop, with all its node, element and
        ' material numbers, whatever the checkboxes say, so it stands out on top.
        If KE1 <= KmouseElem And KmouseElem <= KE2 Then
            Pe = KmouseElem
            If KdrawElem(Pe) > 0 Then
                S = -0.3 : T = 0.3
                ShapeFuncS(S, T, shape)
                S = 0.3 : T = -0.3
                ShapeFuncS(S, T, shapeb)
                Sxe = 0 : Sxb = 0 : Sye = 0 : Syb = 0
                node8 = NNelem(Pe, 8)
                For num = 1 To 8
                    na = NNelem(Pe, num)
                    Sxe += shape(num) * X(na) : Sye += shape(num) * Y(na)
                    Sxb += shapeb(num) * X(na) : Syb += shapeb(num) * Y(na)
                    Sxs = X(na) : Sys = Y(na)
                    Call XYCalc2(Kaxis, Sxs, Sys)
                    GR.DrawString(LTrim(na), fontS, blackBrush, Sxs, Sys)
                Next num
                '要素番号，材料番号表示
                Call XYCalc2(Kaxis, Sxe, Sye)
                GR.DrawString(LTrim(Pe), fontSb, blackBrush, Sxe, Sye)
                Call XYCalc2(Kaxis, Sxb, Syb)
                GR.DrawString(LTrim(NumMat(Pe)), fontSb, numBrush, Sxb, Syb)
            End If
        End If
        ' These load markers are placed at stored coordinates, not at node positions.
        If NforceA > 0 And KdispLoad > 0 Then
            For nf = 1 To NforceA
                Sxs = XFA(nf) : Sys = YFA(nf)
                Call XYCalc2(Kaxis, Sxs, Sys)
                r1 = 6.00 : Diam = 2 * r1
                GR.DrawEllipse(Pens.Red, Sxs - r1, Sys - r1, Diam, Diam)
            Next nf
        End If
        ' Keeps at most nine slots. The oldest slot 0 is dropped and slots 1 to 8 move down one,
        ' so the current state is then saved into slot 8.
        If Nstore > 8 Then
            Nstore = 8
            For k = 1 To Nstore
                Ns = k - 1
                For Pe = 1 To Nelem : KdrawStore(Ns, Pe) = KdrawStore(k, Pe) : Next Pe
                KE1Store(Ns) = KE1Store(k) : KE2Store(Ns) = KE2Store(k)
                KdispEStore(Ns) = KdispEStore(k) : KdispPStore(Ns) = KdispPStore(k)
                KdispMStore(Ns) = KdispMStore(k) : KmouseEStore(Ns) = KmouseEStore(k) : KsizeStore(Ns) = KsizeStore(k)
                KRStore(Ns) = KRStore(k) : KdispBStore(Ns) = KdispBStore(k) : KdispLStore(Ns) = KdispLStore(k)
                KdispSpStore(Ns) = KdispSpStore(k)
            Next k
        End If
        ' Every draw saves its state into slot Nstore. Callers that want a new history step raise
        ' Nstore first; otherwise the current slot is overwritten.
        For k = KE1 To KE2 : KdrawStore(Nstore, k) = KdrawElem(k) : Next k
        KE1Store(Nstore) = KE1 : KE2Store(Nstore) = KE2
        KdispEStore(Nstore) = KdispENum : KdispPStore(Nstore) = KdispPNum
        KdispMStore(Nstore) = KdispMNum : KmouseEStore(Nstore) = KmouseElem : KsizeStore(Nstore) = KnumSize
        KRStore(Nstore) = KspecR : KdispBStore(Nstore) = KdispBound : KdispLStore(Nstore) = KdispLoad
        KdispSpStore(Nstore) = KdispSpring
        fontS.Dispose() : fontSb.Dispose() : fontT.Dispose() : blackBrush.Dispose() : numBrush.Dispose() : penR.Dispose()
        Application.DoEvents()
        Exit Sub
    End Sub
    Private Sub DrawFocusRect2()
        Dim rcStart As Point, rcEnd As Point, rcMap As Rectangle
        ' The corners are sorted because the drag may go in any direction, and the frame needs a
        ' top-left start and a positive size.
        If Xmouse(1) <= Xmouse(2) Then
            rcStart.X = Xmouse(1) : rcEnd.X = Xmouse(2)
        Else
            rcStart.X = Xmouse(2) : rcEnd.X = Xmouse(1)
        End If
        If Ymouse(1) <= Ymouse(2) Then
            rcStart.Y = Ymouse(1) : rcEnd.Y = Ymouse(2)
        Else
            rcStart.Y = Ymouse(2) : rcEnd.Y = Ymouse(1)
        End If
        ' DrawReversibleFrame works in screen coordinates. Drawing the same frame a second time
        ' erases it.
        rcStart = PictureBox1.PointToScreen(rcStart) : rcEnd = PictureBox1.PointToScreen(rcEnd)
        rcMap.X = rcStart.X : rcMap.Y = rcStart.Y : rcMap.Width = rcEnd.X - rcStart.X
        rcMap.Height = rcEnd.Y - rcStart.Y
        ControlPaint.DrawReversibleFrame(rcMap, Color.DarkGray, FrameStyle.Dashed)
    End Sub
    Private Sub InitDrawExe()
        PictureBox1.Image = PicImage
        Dim GR As Graphics = Graphics.FromImage(PictureBox1.Image)
        GR.Clear(Color.White)
        DrawExecute(GR)
        ' Setting InitFlag 1 makes later redraws keep this axis range. The zoom and pan reset
        ' matches a fresh bitmap shown at scale 1.
        DrawRatio = 1.0 : InitFlag = 1
        Xmove = 0 : Ymove = 0
        GR.Dispose()
        Application.DoEvents()
        Exit Sub
    End Sub
    Private Sub ParamDisp()
        TextBox1.Text = Str(KnumSize)
        If KdispENum = 0 Then CheckBox1.Checked = False Else CheckBox1.Checked = True
        If KdispPNum = 0 Then CheckBox2.Checked = False Else CheckBox2.Checked = True
        ' In a single-line If, everything after Else on the line belongs to the Else branch, so
        ' KdispENum is cleared only when material numbers are shown.
        If KdispMNum = 0 Then CheckBox3.Checked = False Else CheckBox3.Checked = True : KdispENum = 0
        If KdispBound = 0 Then CheckBox4.Checked = False Else CheckBox4.Checked = True
        If KdispLoad = 0 Then CheckBox5.Checked = False Else CheckBox5.Checked = True
        If KdispSpring = 0 Then CheckBox7.Checked = False Else CheckBox7.Checked = True
        Exit Sub
    End Sub
    Private Sub ParamInp()
        ' Val gives 0 for empty text. DrawExecute then replaces a size below 1 with 8.
        KnumSize = Val(TextBox1.Text)
        If CheckBox1.Checked = True Then KdispENum = 1 Else KdispENum = 0
        If CheckBox2.Checked = True Then KdispPNum = 1 Else KdispPNum = 0
        If CheckBox3.Checked = True Then KdispMNum = 1 Else KdispMNum = 0
        If CheckBox4.Checked = True Then KdispBound = 1 Else KdispBound = 0
        If CheckBox5.Checked = True Then KdispLoad = 1 Else KdispLoad = 0
        If CheckBox7.Checked = True Then KdispSpring = 1 Else KdispSpring = 0
        Exit Sub
    End Sub
    Private Sub ReDrawExe()
        ' Unlike InitDrawExe, this keeps DrawRatio, Xmove and Ymove and paints the new bitmap
        ' straight onto the control at the current pan and zoom.
        PictureBox1.Image = PicImage
        Dim GR As Graphics = Graphics.FromImage(PictureBox1.Image)
        GR.Clear(Color.White)
        DrawExecute(GR) : GR.Dispose()
        Dim GR2 As Graphics = PictureBox1.CreateGraphics()
        Dim x As Integer = DrawRatio * PicImage.Width
        Dim y As Integer = DrawRatio * PicImage.Height
        GR2.Clear(Color.White)
        GR2.DrawImage(PicImage, Xmove, Ymove, x, y)
        GR2.Dispose() : Application.DoEvents()
        Exit Sub
    End Sub
    '   シェイプファンクション
    Friend Shared Sub ShapeFuncS(ByVal s As Single, ByVal t As Single, ByRef shapeb() As Single)
        ' Quadratic eight-node functions on the square from -1 to 1. Nodes go counter-clockwise
        ' from corner (-1,-1): node 2 at (0,-1), node 3 at (1,-1), node 5 at (1,1), node 8 at
        ' (-1,0). Each function is 1 at its own node and 0 at the other seven. For example,
        ' shapeb(1) at (-1,-1) gives (-1+1+1+1+1+1)/4 = 1.
        Dim s2 As Single = s * s, t2 As Single = t * t, st As Single = s * t
        Dim s2t As Single = s2 * t, st2 As Single = s * t2
        shapeb(1) = (-1 + st + s2 + t2 - s2t - st2) / 4
        shapeb(2) = (1 - t - s2 + s2t) / 2
        shapeb(3) = (-1 - st + s2 + t2 - s2t + st2) / 4
        shapeb(4) = (1 + s - t2 - st2) / 2
        shapeb(5) = (-1 + st + s2 + t2 + s2t + st2) / 4
        shapeb(6) = (1 + t - s2 - s2t) / 2
        shapeb(7) = (-1 - st + s2 + t2 + s2t - st2) / 4
        shapeb(8) = (1 - s - t2 + st2) / 2
    End Sub
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Pecm As Integer, x As Single, y As Single, Xc As Single, Yc As Single
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' A click with no move is a frame of no size, not one left by an earlier drag.
                    Xmb = e.X : Ymb = e.Y : Xmouse(1) = Xmb : Ymouse(1) = Ymb : Xmouse(2) = Xmb : Ymouse(2) = Ymb
                    KmouseDrag = 1
                End If
            Case Windows.Forms.MouseButtons.Middle
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' The last preview point starts here too, so a release with no move pans by 0.
                    Xm0 = e.X : Ym0 = e.Y : Xm1 = e.X : Ym1 = e.Y
                End If
            Case Windows.Forms.MouseButtons.Right
                ' Undoes pan and zoom to get a bitmap pixel. With DrawRatio 2, Xmove -50 and e.X
                ' 150, Xc = (150+50)/2 = 100.
                Xc = (e.X - Xmove) / DrawRatio : Yc = (e.Y - Ymove) / DrawRatio
                MouseCalc(Xc, x, Yc, y)
                MouseElemSearch(KE1, KE2, Pecm, x, y)
                If Pecm <> 0 Then
                    ' Picking an element adds a history step and redraws at the current pan and
                    ' zoom with that element highlighted.
                    KmouseElem = Pecm : Nstore += 1 : ReDrawExe()
                    If CheckBox6.Checked = True Then : KDrawDatMod = 0 : Dim FEM2DDraw1 = New FEM2DDraw1 : FEM2DDraw1.Show() : End If
                End If
        End Select
        Exit Sub
    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Select()
    End Sub
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        Dim kc As Integer, Xp As Single, Yp As Single
        If e.Button = MouseButtons.Left Then
            If e.X <> Xmb Or e.Y <> Ymb Then
                If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                    ' The frame is reversible, so the old one is drawn again to erase it before
                    ' the new one is drawn.
                    If KmouseDrag > 1 Then DrawFocusRect2() : KmouseDrag = 1
                    ' Xmouse(1) and Ymouse(1) stay at the press point, so the frame runs from the
                    ' smaller to the larger of each pair whichever way the mouse goes.
                    Xmb = e.X : Ymb = e.Y : Xmouse(2) = Xmb : Ymouse(2) = Ymb
                    XYfocus.X = Math.Min(Xmouse(1), Xmouse(2)) : XYfocus.Y = Math.Min(Ymouse(1), Ymouse(2))
                    XYfocus.Width = Math.Abs(Xmouse(2) - Xmouse(1)) : XYfocus.Height = Math.Abs(Ymouse(2) - Ymouse(1))
                    DrawFocusRect2() : KmouseDrag = 2
                End If
            End If
        ElseIf e.Button = MouseButtons.Middle Then
            kc = 5
            ' Preview repaints happen only after a move of more than 5 pixels from the press point
            ' and from the last preview. Xmove and Ymove are not changed until the button is
            ' released.
            If Abs(e.X - Xm0) > kc Or Abs(e.Y - Ym0) > kc Then
                If Abs(e.X - Xm1) > kc Or Abs(e.Y - Ym1) > kc Then
                    If e.X > 0 And e.Y > 0 And e.X < PictureBox1.Width And e.Y < PictureBox1.Height Then
                        Xm1 = e.X : Ym1 = e.Y : Xp = Xmove + Xm1 - Xm0 : Yp = Ymove + Ym1 - Ym0 : Dim x As Integer, y As Integer
                        Dim GR As Graphics = PictureBox1.CreateGraphics()
                        x = DrawRatio * PicImage.Width : y = DrawRatio * PicImage.Height
                        GR.Clear(Color.White) : GR.DrawImage(PicImage, Xp, Yp, x, y)
                        GR.Dispose()
                    End If
                End If
            End If
        Else
            Exit Sub
        End If
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim k1 As Integer, K11 As Integer, K12 As Integer, KG As Integer, Kdr() As Integer, kmc As MsgBoxResult
        Dim x1, x2, y1, y2 As Single
        Const msg = "選択領域を拡大しますか？"

        If e.Button = MouseButtons.Left Then
            Dim GR As Graphics = PictureBox1.CreateGraphics() : KG = 0
            ' MouseCalc2 and the searches take the smaller corner first.
            DrawFocusRect(GR) : x1 = Math.Min(Xmouse(1), Xmouse(2)) : y1 = Math.Min(Ymouse(1), Ymouse(2))
            x2 = Math.Max(Xmouse(1), Xmouse(2)) : y2 = Math.Max(Ymouse(1), Ymouse(2))
            ' Each corner is mapped back from the screen to bitmap pixels by removing the pan
            ' offset and dividing by the zoom.
            Xmouse(1) = (x1 - Xmove) / DrawRatio : Ymouse(1) = (y1 - Ymove) / DrawRatio
            Xmouse(2) = (x2 - Xmove) / DrawRatio : Ymouse(2) = (y2 - Ymove) / DrawRatio
            MouseCalc2()
            K11 = KE1 : K12 = KE2
            ' With Ctrl held, the selection goes to FEM2DDraw1 for editing instead of zooming.
            ' KdrawElemOld keeps the flags from before the selection.
            If KeyCtrl > 0 Then
                For k1 = K11 To K12 : KdrawElemOld(k1) = KdrawElem(k1) : Next k1
                KDrawDatMod = 1 : Dim FEM2DDraw1 = New FEM2DDraw1 : FEM2DDraw1.Show() : KeyCtrl = 0
            Else
                ' Kdr keeps the visibility flags so they can be restored if the zoom search finds
                ' no element.
                ReDim Kdr(Nelem)
                For k1 = K11 To K12 : Kdr(k1) = KdrawElem(k1) : Next k1
                kmc = MsgBox(msg, vbYesNo, "画像の拡大")
                If kmc = MsgBoxResult.Yes Then
                    ElemSearch2(KE1, KE2, X, Y)
                    If KE1 < 1 Then
                        MsgBox("拡大する要素がありません！", vbOKOnly, "操作エラー")
                        KE1 = K11 : KE2 = K12
                        For k1 = K11 To K12 : KdrawElem(k1) = Kdr(k1) : Next k1
                    Else
                        KG = 1
                    End If
                End If
                If KG = 0 Then
                    ReDrawExe()
                Else
                    ' A successful zoom redraws from scratch: InitFlag 0 refits the axes to the
                    ' selected elements, and a new bitmap is made at the current box size.
                    KspecR = -1 : Nstore += 1 : KmouseDrag = 0 : InitFlag = 0
                    PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                    InitDrawExe()
                End If
                KmouseDrag = 0
            End If
            GR.Dispose()
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then
            ' The pan commits the offset of the last preview, not the release point, so the image
            ' stays where it was last shown.
            Xmove = Xmove + Xm1 - Xm0 : Ymove = Ymove + Ym1 - Ym0
        End If
    End Sub
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseWheel
        Dim x As Integer, y As Integer, Dx As Integer, Dy As Integer
        If e.Delta <> 0 Then
            Dx = (e.X - Xmove) : Dy = (e.Y - Ymove)
            Dim GR As Graphics = PictureBox1.CreateGraphics(), Ps As Single
            If e.Delta > 0 Then Ps = 1.1 Else Ps = 0.9
            ' Zooms about the cursor: the bitmap point under the cursor stays put. With Xmove 0,
            ' e.X 100 and Ps 1.1, Xmove becomes 100 - 110 = -10, and bitmap pixel 100 lands at -10
            ' + 1.1·100 = 100.
            DrawRatio = Ps * DrawRatio : Xmove = e.X - Ps * Dx : Ymove = e.Y - Ps * Dy
            x = DrawRatio * PicImage.Width : y = DrawRatio * PicImage.Height
            GR.Clear(Color.White) : GR.DrawImage(PicImage, Xmove, Ymove, x, y)
            GR.Dispose()
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(sender As Object, e As Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        Dim GR As Graphics = e.Graphics, Fontp As New Font("ＭＳ ゴシック", 12), Brush = New SolidBrush(Color.Black)
        GR.DrawString(Title, Fontp, Brush, 20, 20)
        ' The current image is printed at a fixed 600 by 450 size under the title, whatever the
        ' zoom on screen.
        GR.DrawImage(PictureBox1.Image, 20, 60, 600, 450)
        Fontp.Dispose() : Brush.Dispose()
    End Sub

    Private Sub FEM2DDraw_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Both statements after Then belong to the condition. A new history step is added only
        ' after the data was changed elsewhere, but the markers are rebuilt and the view redrawn
        ' on every activation.
        If KmouseDchange > 0 Or KDrawDatMod > 0 Then Nstore += 1 : KDrawDatMod = 0
        BoundReset() : KmouseDchange = 0
        InitDrawExe()
    End Sub

    Private Sub FEM2DDraw_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyCtrl is read by the left-button MouseUp and cleared on any key release.
        If e.Modifiers And Keys.Control Then KeyCtrl = 1
    End Sub

    Private Sub FEM2DDraw_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress

        ' Escape clears the picked element and redraws without the highlight.
        If e.KeyChar = Chr(27) And KmouseElem > 0 Then KmouseElem = 0 : ReDrawExe()

    End Sub

    Private Sub FEM2DDraw_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        KeyCtrl = 0
    End Sub

    Private Sub FEM2DDraw_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Index 1 holds the press point and index 2 the drag point. Index 0 is not used.
        ReDim Xmouse(2), Ymouse(2)
        ReDim KAppPoint(Npoint), KAppSide(Nelem, 4), KdrawElemOld(Nelem)
        If Kscreen = 0 Then
            Me.DesktopBounds = Screen.PrimaryScreen.WorkingArea
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 104)
        Else
            Me.SetDesktopBounds(0, 0, 808, 595)
            PictureBox1.Size = New Size(600, 450)
        End If

        Label1.Text = Title : ParamDisp()
        ReDim KdrawStore(8, Nelem) : Nstore = 0
        ' KmouseDchange 1 makes the first DrawExecute build the marker tables. InitFlag 0 fits the
        ' axes to the model.
        KmouseDchange = 1 : KmouseElem = 0 : KmouseDrag = 0 : InitFlag = 0
        DrawAreaSet()
        PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        InitDrawExe()
        Exit Sub
    End Sub

    Private Sub FEM2DDraw_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' The resize is handled only after a completed draw, so resizes during the startup drawing
        ' are ignored.
        If InitFlag > 0 Then
            If Me.Width < 808 Then Me.Width = 808
            If Me.Height < 595 Then Me.Height = 595
            PictureBox1.Size = New Size(Me.ClientSize.Width - 192, Me.ClientSize.Height - 104)
            ' Does the same steps as InitDrawExe, but sets the new drawing limits before drawing
            ' and does not add a history step.
            InitFlag = 0 : PicImage = New Bitmap(PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = PicImage
            Dim GR As Graphics = Graphics.FromImage(PictureBox1.Image)
            DrawAreaSet() : GR.Clear(Color.White) : DrawExecute(GR)
            DrawRatio = 1.0 : Xmove = 0 : Ymove = 0 : GR.Dispose() : InitFlag = 1
        Else
            Exit Sub
        End If
    End Sub

End Class
