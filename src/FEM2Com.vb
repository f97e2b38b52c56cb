''' <summary>
''' Keeps the whole model and view state in module-level variables and provides the routines around
''' it: reading and writing the comma-separated model file, validating the data, merging repeated
''' restraint, load and spring records, and the geometry that maps model coordinates to the picture
''' and back. The counts such as Npoint, Nelem and Nbound size the model arrays, which are indexed
''' from 1, so DfileInputU or ModelResize has to run before routines that index them. For drawing,
''' AxisCheck and DrawScale set XaxisMin, YaxisMin, XYscale and Cfix, which XYCalc and XYCalc2 use
''' to turn model points into pixels and MouseCalc and MouseCalc2 use to turn pixels back, so
''' DrawScale must run before either. KdrawElem marks which elements take part; the bounds,
''' displacement, picking and projection routines skip the others, and ElemSearch narrows it to a
''' dragged rectangle. For the 3D view, TmatrixCalD builds a 4-by-4 rotation that ModelTrans applies
''' to coordinate arrays and PerspecCalc projects by depth.
''' </summary>
Module FEM2Com
    ''' <summary>
    ''' Fm and Fy are the two names that TmpFileOut stores in FEM2D.tmp and TmpFileIn restores; Fm
    ''' also names the file in the unsaved-changes warning of DataStoreCheck.
    ''' </summary>
    Public Cr, Fm, Fy As String
    ''' <summary>
    ''' The three settings files are found by appending a backslash and a fixed file name to this
    ''' folder.
    ''' </summary>
    Public DirOpen As String 'Default Folder
    Public Title As String 'Problem Title
    Public Kversion As Integer
    '------ Header common
    Public Nall As Integer 'Integer Total Valiable Number
    Public Ngaus As Integer 'Integer The number of Gauss Point
    Public Nmat As Integer 'Integer The number of Material Type
    Public Nelem As Integer 'Integer The number of Element
    Public Npoint As Integer 'Integer The Total Pointer Number
    Public Ndim As Integer 'Integer The Deflection Number/Node
    Public Mprop As Integer 'Integer The Property Number
    ''' <summary>
    ''' DataCheck accepts 1 to 4. The code treats 3 as the case with single-node springs and surface
    ''' loads given by element number, and 4 as the case where AxisCheck pins xmin to 0 and the file
    ''' headers name the coordinates R and Z.
    ''' </summary>
    Public Ntype As Integer '1:Plane Stress, 2:plane Strail
    Public Nbound As Integer 'The Boundary Nodes Number
    ''' <summary>
    ''' Each ...b count is set equal to its count whenever ModelResize or a DupCheck routine
    ''' rebuilds the matching arrays.
    ''' </summary>
    Public Nboundb As Integer
    Public Kcomp() As Integer 'Component Valiable Number(Npointx2)
    Public Nstress As Integer 'Integer The stress or strain number
    Public Nforce As Integer
    Public Nforceb As Integer
    Public Nslope As Integer
    Public Nslopeb As Integer
    Public Nspringb As Integer
    Public Nsurfb As Integer
    Public NDisp As Integer

    Public KnumSize As Integer 'Number Drawing Size
    Public KnumSb As Integer
    Public KcontourPoint As Integer 'Contour Line Drawing Point Select by Mouse 
    ''' <summary>
    ''' Indexed 1 to Npoint; slot 0 is not used by any routine here.
    ''' </summary>
    Public X(), Y() As Single 'The Pointer Coordination
    ''' <summary>
    ''' Filled by AxisSet with the coordinates moved by the magnified displacements.
    ''' </summary>
    Public Xnew(), Ynew() As Single
    Public XaxisMin, XaxisMax As Single
    Public YaxisMin, YaxisMax As Single
    Public VdispMin As Single 'Verctor Disp Min
    Public VdispMax As Single 'Verctor Disp Max
    ''' <summary>
    ''' AxisCheck2 fills slots 1 (x) and 2 (y) with the bounds of the drawn elements.
    ''' </summary>
    Public AxisMax(3), AxisMin(3) As Single
    Public CenterPos(3) As Single
    Public Xmodel() As Single
    Public Ymodel() As Single
    Public Zmodel() As Single
    Public NPrefer() As Integer
    Public Eyeh As Single 'EyePoint Height
    Public EyeAngle As Single 'EyePoint Angle
    Public Xscreen() As Single
    Public Yscreen() As Single
    Public Xsect() As Single
    Public Ysect() As Single
    Public Zsect() As Single
    Public Xview() As Single
    Public Yview() As Single
    Public Zview() As Single
    Public HFactor As Single 'Height Factor

    Public DispRatio As Single 'Disp Magnification Ratio
    Public EpsCalc As Single
    ''' <summary>
    ''' Sized Nelem by Elem2DPrep, Elem3DPrep and AxisValueTreat, which set every entry to 1;
    ''' ElemSearch and ElemSearch2 then clear the entries of elements outside a rectangle.
    ''' </summary>
    Public KdrawElem() As Integer 'Draw Element Number Check(0:Un Draw)
    Public KdrawElemOld() As Integer 'Pre Draw Element Number Check(0:Un Draw)
    Public Kvalue As Integer 'Character Data Number
    Public Fadd As String 'Drawing Add File Name
    Public VarName As String 'Deflection Name(X,Y,W,R,Z)
    Public Kfile As Integer 'Data File Number
    Public KfileOK As Integer
    Public CalcRes As String 'D or S

    Public DistFactor As Single 'Distance Factor for 3D
    Public Kscreen As Integer 'Screen View Number
    Public KcomSide As Integer
    Public KDrawDatMod As Integer
    Public KStage As Integer
    Public InOut As Integer

    Public KdataChange As Integer 'Data Change Check

    Public KindPost As Integer 'PostMode check 1:Rotate 2:Mouse Pointer
    Public KmouseDset As Integer 'Mouse Down Set 1:Mouse Down Check
    Public KmouseDchange As Integer 'Mouse Down and Move
    Public KmousePoint As Integer 'Take Point Number
    Public KmouseElem As Integer 'Take Element Number

    Public NKmax As Integer
    Public NumMat() As Integer
    ''' <summary>
    ''' Elem2DPrep and Elem3DPrep set these to 1 and Nelem; DispRateSet and DispRateSetS take the
    ''' element range from them.
    ''' </summary>
    Public KE1, KE2 As Integer 'Draw Start and End Element Number
    ''' <summary>
    ''' (Nelem, 8) node numbers in order around the element: odd positions hold the corner nodes and
    ''' even positions the midside node between the two corners around it, which is how SideSearch,
    ''' OutSideCheck, ElemSearch3 and DataCheck read it.
    ''' </summary>
    Public NNelem(,) As Integer 'Element Node kind
    Public XE(8), YE(8) As Single
    ''' <summary>
    ''' PointSearch writes entries 1 to Npoint, so it must already be sized to at least Npoint.
    ''' </summary>
    Public KAppPoint() As Integer 'Append Point(1) 
    ''' <summary>
    ''' (Nelem, 4) set by OutSideCheck: 1 when the midside node of that side also appears as a
    ''' midside node of another drawn element.
    ''' </summary>
    Public KEInside(,) As Integer 'Element Side kind (Inside Side Check)
    ''' <summary>
    ''' (Nelem, 4) set by ElemSearch3: 1 for an outer side whose three nodes all lie in the
    ''' selection rectangle.
    ''' </summary>
    Public KAppSide(,) As Integer 'Append Side(1)
    Public KRcomp() As Integer 'Flag for NonZero Reaction Force
    '----- Mouse Point Selection
    Public Xmouse(2), Ymouse(2) As Single 'Mouse Screem Coordination
    ''' <summary>
    ''' DrawScale sets this to the vertical over the horizontal resolution; XYCalc, XYCalc2 and the
    ''' MouseCalc routines use it to keep model lengths equal on both screen axes.
    ''' </summary>
    Public Cfix As Single 'Screen Correction Constant
    Public Kaxis As Integer '0:Ture, 1:Change
    ''' <summary>
    ''' Pixels per model unit, chosen by DrawScale so the model fits the drawing area.
    ''' </summary>
    Public XYscale As Single
    Public Ds(8), Dt(8), Dx(8), Dy(8), Shape(8) As Double
    Public WeightG(3), PosGaus(3) As Single
    ''' <summary>
    ''' TransMat rows and columns 1 to 4 are used: ModelTrans reads rows 1 to 3, with column 4 as
    ''' the shift. Tr is filled by TrSet.
    ''' </summary>
    Public Tr(8, 9), TransMat(4, 4), GravMulti(2) As Single
    ''' <summary>
    ''' (Nbound, Ndim): a nonzero flag restrains that direction of node Nrest(i), and Vdirect holds
    ''' the value given with it in the file.
    ''' </summary>
    Public Jdirect(,) As Integer 'Pointer Node-Direction Flag
    Public Vdirect(,) As Single 'Pointer Node-Direction Coordination
    Public Xdraw(8) As Single
    Public Ydraw(8) As Single

    Public Nrest() As Integer  'Nrest(1..Nbound)Boudary Node
    Public Nvar As Integer  '1:D,2:S,3:DS

    '*** READ DATAFILE COMMON ***
    Public KindRevF As Integer 'Eisin Velocity Kind
    Public Ndel As Integer
    Public Kdel() As Integer

    Public Nsurf As Integer
    Public Pnorm() As Single
    Public Ptang() As Single
    Public Rlenmodel As Single
    Public Rlenmax As Single

    Public SAngle() As Single
    Public Tu() As Single
    Public Nsrest() As Integer

    ''' <summary>
    ''' (Nmat, Mprop). By DfileOutU's header the columns are Young's modulus, Poisson's ratio,
    ''' thickness (left out for Ntype 4) and specific weight.
    ''' </summary>
    Public DataMat(,) As Single
    Public KPforce() As Integer
    Public Force(,) As Single
    Public Tdisp(,) As Single

    Public KindDPL As Integer ' 0: No Dot Plane  1: Dot Plane
    Public KindGrav As Integer ' 0:NO, 1:YES
    Public Nspring As Integer 'Nspring Point
    ''' <summary>
    ''' (Nspring, 2): column 1 is the spring's node, column 2 a second node or 0 for none. Cspring
    ''' and Fspring always have 3 columns, of which Ndim are used.
    ''' </summary>
    Public KPspring(,) As Integer
    Public Cspring(,), Fspring(,) As Single
    Public NforceA As Integer 'Arb Point Number
    ''' <summary>
    ''' Loads placed at coordinates (XFA, YFA) instead of at a node; ForceA holds Ndim components
    ''' each.
    ''' </summary>
    Public XFA(), YFA(), ForceA(,) As Single

    ''' <summary>
    ''' Pixel bounds of the drawing area: XYCalc puts XaxisMin at Xlower and YaxisMin at Yupper,
    ''' because screen y grows downward.
    ''' </summary>
    Public Xlower, Ylower, Xupper, Yupper As Single
    Public Const Dpai As Single = 6.283185F
    Public Const Pai As Single = 3.141593F

    Public ZRotate As Single
    Public YRotate As Single
    Public XRotate As Single
    Public RevPS As Single 'Round per Second
    Public AccGrav As Single

    Public Timst As DateTime
    Public Kcolorfill As Integer
    ''' <summary>
    ''' (Nsurf, 3): corner, midside and corner node of a loaded side, except for Ntype 3, where
    ''' column 1 holds an element number and the rest are unused.
    ''' </summary>
    Public KPsurf(,) As Integer

    ''' <summary>
    ''' Slots 1 to 3 are saved to and read from FEM2Menu.tmp together with Kscreen and KcomSide.
    ''' </summary>
    Public Koption(3) As Integer
    ''' <summary>
    ''' Slot 0 takes a new name for UFileAddB; slots 1 to 6 are the list written to FEM2UFileB.tmp.
    ''' </summary>
    Public UFileB(6) As String
    Public KnewUFileB As Integer

    Public ArrText As New ArrayList 'String Array Class

    ''' <summary>
    ''' Turns ratio = maximum displacement / model size into a magnification that makes the largest
    ''' drawn displacement about 5% of the model size, keeping only two or three leading digits. The
    ''' result is never below 1. Examples: ratio 0.001 gives 50, ratio 0.00004 gives 1200, ratio 0.1
    ''' gives 1, and so does no displacement at all (ratio 0, or NaN for a model of no size).
    ''' </summary>
    Public Sub AdjustRatio(ByRef ratio As Single)
        Dim n As Integer
        Dim r As Single = 0.05F / ratio
        ' Not ratio > 0 is true for NaN as well as for zero and negatives; a ratio of 0 makes r
        ' infinite, which is not below 1, so this second test is what catches it.
        If r < 1 Or Not ratio > 0 Then
            ratio = 1
            Return
        End If
        Dim v As Single
        ' From 1 to below 10 one decimal is kept: r = 2.5 gives Int(25) / 10 = 2.5, r = 3.47 gives
        ' 3.4.
        If r < 10 Then
            v = r * 10
            ratio = Int(v) / 10.0
            Return
        End If
        v = r
        n = 0
        ' Divides until v is below 10, counting the steps in n: for r = 250, v goes 25 then 2.5
        ' and n ends at 2.
        Do
            v /= 10
            n += 1
        Loop Until v < 10
        ' Times 10 and cut keeps two leading digits: r = 250 leaves v = Int(25) = 25.
        v = Int(v * 10)
        ' n = 1 means r was from 10 to below 100, and the two digits are the result as they stand:
        ' r = 12.5 gives v = 1.25, then Int(12.5) = 12.
        If n < 2 Then
            ratio = v
            Return
        End If
        ' Larger values get their scale back with n - 1 powers of ten: r = 250 gives 25 * 10 =
        ' 250, r = 1234 gives n = 3, v = 12 and 1200.
        ratio = v * 10.0 ^ (n - 1)
    End Sub

    ''' <summary>
    ''' Gives twice the signed area of the triangle (x1,y1), (x2,y2), (xb,yb): positive when the
    ''' three run counterclockwise with y upward, zero when they are collinear. For (0,0), (1,0),
    ''' (0,1) the result is 1.
    ''' </summary>
    Public Sub AreaCalc(ByRef area As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal xb As Single, ByVal yb As Single)
        area = x1 * y2 - y1 * x2 + x2 * yb - y2 * xb + xb * y1 - yb * x1
    End Sub

    ''' <summary>
    ''' Finds the x and y range of the nodes of drawn elements k1 to k2 in xd and yd, and sets
    ''' icheck to 1 when the range is taller than ratio times its width, otherwise 0. When no
    ''' element in the range is drawn, the bounds keep the values passed in.
    ''' </summary>
    Public Sub AxisCheck(ByRef icheck As Integer, ByRef k1 As Integer, ByRef k2 As Integer, ByRef ratio As Single, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single, ByRef xd() As Single, ByRef yd() As Single)
        Dim node, ie As Integer
        ' The first node visited sets all four bounds, so later nodes only widen them.
        Dim first As Integer = 0
        Dim j As Integer
        Dim xLen, yLen As Single
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If first = 0 Then
                        first = 1
                        xmin = xd(node)
                        xmax = xmin
                        ymin = yd(node)
                        ymax = ymin
                    Else
                        ' ElseIf is enough because bounds start at a real node value, so one value
                        ' can't be both below the minimum and above the maximum.
                        If xd(node) < xmin Then
                            xmin = xd(node)
                        ElseIf xd(node) > xmax Then
                            xmax = xd(node)
                        End If
                        If yd(node) < ymin Then
                            ymin = yd(node)
                        ElseIf yd(node) > ymax Then
                            ymax = yd(node)
                        End If
                    End If
                Next
            End If
        Next
        ' For Ntype 4 the range always starts at x = 0 unless the caller passes a negative icheck.
        If Ntype = 4 And icheck >= 0 Then
            xmin = 0
        End If
        xLen = xmax - xmin
        yLen = ymax - ymin
        ' A zero width would make the ratio test divide by zero, so a model with no width is
        ' reported as not tall.
        If xLen = 0 Then
            icheck = 0
            Return
        End If
        ' With ratio 1.2, a model 10 wide and 15 tall gives 1.5 > 1.2 and icheck = 1; 10 wide and
        ' 11 tall gives 1.1 and icheck = 0.
        If yLen / xLen > ratio Then
            icheck = 1
            Return
        End If
        icheck = 0
    End Sub

    ''' <summary>
    ''' Same bounds walk as AxisCheck, but the result goes into AxisMin and AxisMax slots 1 and 2,
    ''' and rlenmax is the larger of the two extents, for example 8 for a model 8 wide and 3 tall.
    ''' </summary>
    Public Sub AxisCheck2(ByVal k1 As Integer, ByVal k2 As Integer, ByRef rlenmax As Single, ByRef xd() As Single, ByRef yd() As Single)
        Dim ie, k As Integer
        Dim first As Integer = 0
        Dim j, node As Integer
        Dim v As Single
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If first = 0 Then
                        first = 1
                        AxisMin(1) = xd(node)
                        AxisMin(2) = yd(node)
                        For k = 1 To 2
                            AxisMax(k) = AxisMin(k)
                        Next
                    Else
                        For k = 1 To 2
                            Select Case k
                                Case 1
                                    v = xd(node)
                                Case 2
                                    v = yd(node)
                            End Select
                            If v < AxisMin(k) Then
                                AxisMin(k) = v
                            ElseIf v > AxisMax(k) Then
                                AxisMax(k) = v
                            End If
                        Next
                    End If
                Next
            End If
        Next
        rlenmax = AxisMax(1) - AxisMin(1)
        v = AxisMax(2) - AxisMin(2)
        If v > rlenmax Then
            rlenmax = v
        End If
    End Sub

    ''' <summary>
    ''' Bounds only, without the height test or the Ntype 4 adjustment. When no element in the range
    ''' is drawn, the four bounds keep the values passed in.
    ''' </summary>
    Public Sub AxisCheckS(ByVal k1 As Integer, ByRef k2 As Integer, ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single, ByRef xdb() As Single, ByRef ydb() As Single)
        Dim node, ie As Integer
        Dim first As Integer = 0
        Dim j As Integer
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If first = 0 Then
                        first = 1
                        xmin = xdb(node)
                        xmax = xmin
                        ymin = ydb(node)
                        ymax = ymin
                    Else
                        If xdb(node) < xmin Then
                            xmin = xdb(node)
                        ElseIf xdb(node) > xmax Then
                            xmax = xdb(node)
                        End If
                        If ydb(node) < ymin Then
                            ymin = ydb(node)
                        ElseIf ydb(node) > ymax Then
                            ymax = ydb(node)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds DispRatio times displacement components 1 and 2 to each node's coordinates: X = 10, tdb
    ''' = 0.002 and DispRatio = 500 give Xnew = 11.
    ''' </summary>
    Public Sub AxisSet(ByRef tdb(,) As Single)
        Dim i As Integer
        For i = 1 To Npoint
            Xnew(i) = X(i) + DispRatio * tdb(i, 1)
            Ynew(i) = Y(i) + DispRatio * tdb(i, 2)
        Next
    End Sub

    ''' <summary>
    ''' Marks every element drawn, sets XaxisMin, YaxisMin and Kaxis through AxisCheck, then copies
    ''' X and Y into xbuf and ybuf rounded to a step tied to the model size. The buffers must
    ''' already hold at least Npoint + 1 entries.
    ''' </summary>
    Public Sub AxisValueTreat(ByRef xbuf() As Single, ByRef ybuf() As Single)
        ReDim KdrawElem(Nelem)
        Dim i, ie As Integer
        Dim kind, nb As Integer
        Dim xLen, yLen, xmax, ymax, ratio As Single
        For ie = 1 To Nelem
            KdrawElem(ie) = 1
        Next
        ' AxisCheck with ratio 1.2 sets Kaxis to 1 when the model is more than 1.2 times taller
        ' than wide.
        ratio = 1.2F
        Kaxis = 0
        AxisCheck(Kaxis, 1, Nelem, ratio, XaxisMin, xmax, YaxisMin, ymax, X, Y)
        xLen = xmax - XaxisMin
        yLen = ymax - YaxisMin
        If yLen > xLen Then
            xLen = yLen
        End If
        ' The rounding step is the larger extent times 0.00002: for a model 1000 long that is
        ' 0.02, RoundPrep then gives kind 1 and nb 2, and RoundTreat keeps two decimals.
        yLen = xLen * 0.00002
        RoundPrep(kind, nb, yLen)
        For i = 1 To Npoint
            xbuf(i) = X(i)
            ybuf(i) = Y(i)
        Next
        For i = 1 To Npoint
            ' Zero coordinates are skipped; rounding would leave them 0 anyway.
            If xbuf(i) <> 0 Then
                RoundTreat(kind, nb, xbuf(i))
            End If
            If ybuf(i) <> 0 Then
                RoundTreat(kind, nb, ybuf(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets mb to Ndim times (the largest gap in kcbuf numbers between two nodes of one element or
    ''' of one two-node spring, plus 1). kcbuf is indexed by node number.
    ''' </summary>
    Public Sub BandWidth2(ByRef mb As Integer, ByVal kcbuf() As Integer)
        Dim n1, ie, j, n2, k, diff, p1, p2 As Integer
        Dim maxDiff As Integer = 0
        For ie = 1 To Nelem
            ' Every pair of the 8 nodes is compared once: j from 1 to 7 against k above it.
            For j = 1 To 7
                n1 = NNelem(ie, j)
                For k = j + 1 To 8
                    n2 = NNelem(ie, k)
                    diff = Math.Abs(kcbuf(n1) - kcbuf(n2))
                    If diff > maxDiff Then
                        maxDiff = diff
                    End If
                Next
            Next
        Next
        If Nspring > 0 Then
            For n2 = 1 To Nspring
                p1 = KPspring(n2, 1)
                p2 = KPspring(n2, 2)
                ' A spring with no second node (0) joins nothing, so it adds no gap.
                If p2 > 0 Then
                    diff = Math.Abs(kcbuf(p1) - kcbuf(p2))
                    If diff > maxDiff Then
                        maxDiff = diff
                    End If
                End If
            Next
        End If
        ' With Ndim = 2 and a largest gap of 5, mb = 2 * 6 = 12.
        mb = Ndim * (maxDiff + 1)
    End Sub

    ''' <summary>
    ''' Merges restraint records that name the same node into the first of them, drops the later
    ''' ones, and returns in nd how many were dropped. Nbound and Nboundb shrink by nd; with nd = 0
    ''' nothing is rebuilt.
    ''' </summary>
    Public Sub BoundDupCheck(ByRef nd As Integer)
        Dim i, j, k, n As Integer
        Dim dup(Nbound) As Integer
        nd = 0
        ' Records already marked as duplicates are skipped as first records, so each node is
        ' merged into its first occurrence only; three records for one node give nd = 2.
        For i = 1 To Nbound - 1
            If dup(i) = 0 Then
                For j = i + 1 To Nbound
                    If Nrest(i) = Nrest(j) Then
                        nd += 1
                        dup(j) = -1
                        For k = 1 To Ndim
                            ' Only nonzero flags of the later record move over, with their values:
                            ' records (1,0) and (0,1) for the same node merge to (1,1). When
                            ' several later records set one direction, the last of them wins.
                            If Jdirect(j, k) > 0 Then
                                Jdirect(i, k) = Jdirect(j, k)
                                Vdirect(i, k) = Vdirect(j, k)
                            End If
                        Next
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            ' The old contents are copied aside because ReDim below clears Nrest, Jdirect and
            ' Vdirect.
            Dim nrestB(Nbound) As Integer
            Dim jdirB(Nbound, Ndim) As Integer
            Dim vdirB(Nbound, Ndim) As Single
            For i = 1 To Nbound
                nrestB(i) = Nrest(i)
                For k = 1 To Ndim
                    jdirB(i, k) = Jdirect(i, k)
                    vdirB(i, k) = Vdirect(i, k)
                Next
            Next
            n = Nbound - nd
            ' Each array shrinks to Nbound - nd records, filled from the unmarked records in their
            ' old order.
            ReDim Nrest(n)
            ReDim Jdirect(n, Ndim)
            ReDim Vdirect(n, Ndim)
            n = 0
            For i = 1 To Nbound
                If dup(i) = 0 Then
                    n += 1
                    Nrest(n) = nrestB(i)
                    For k = 1 To Ndim
                        Jdirect(n, k) = jdirB(i, k)
                        Vdirect(n, k) = vdirB(i, k)
                    Next
                End If
            Next
            Nbound = n
            Nboundb = n
        End If
    End Sub

    ''' <summary>
    ''' Draws a dash-dot line along the left edge of the drawing area when icheck is 0 or along its
    ''' top edge when icheck is 1; other values draw nothing.
    ''' </summary>
    Public Sub CenterLine(ByVal gr As Graphics, ByVal icheck As Integer)
        Dim pen As New Pen(Color.Black)
        pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
        Select Case icheck
            Case 0
                gr.DrawLine(pen, Xlower, Ylower, Xlower, Yupper)
            Case 1
                gr.DrawLine(pen, Xlower, Ylower, Xupper, Ylower)
        End Select
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Reads displacement components 1 and 2 of each node from a result file: it skips to the
    ''' marker line, skips the line after it, then reads Npoint lines whose fields 1 and 2 become
    ''' tfbuf(i, 1) and tfbuf(i, 2).
    ''' </summary>
    Public Sub CfileDispU(ByVal fxx As String, ByRef tfbuf(,) As Single)
        Dim line As String
        Dim i, j As Integer
        Dim sr As New System.IO.StreamReader(fxx)
        ' Stops at the marker or at end of file; without the marker, the reads below return
        ' Nothing and line.Split throws NullReferenceException.
        Do
            line = sr.ReadLine()
        Loop Until line Is Nothing OrElse line = "＊＊ 変位等の出力 ＊＊"
        line = sr.ReadLine()
        Dim items() As String
        For i = 1 To Npoint
            line = sr.ReadLine()
            ' Field 0 of each line is not read; the nodes are taken in line order as 1 to Npoint.
            items = line.Split(","c)
            For j = 1 To 2
                tfbuf(i, j) = CSng(items(j))
            Next
        Next
        sr.Close()
    End Sub

    ''' <summary>
    ''' Same walk as CfileDispU, but only field 1 of each node line is read, into tfbuf(i, 1).
    ''' </summary>
    Public Sub CfileDispSU(ByVal fxx As String, ByRef tfbuf(,) As Single)
        Dim line As String
        Dim i As Integer
        Dim sr As New System.IO.StreamReader(fxx)
        Do
            line = sr.ReadLine()
        Loop Until line Is Nothing OrElse line = "＊＊ 変位等の出力 ＊＊"
        line = sr.ReadLine()
        Dim items() As String
        For i = 1 To Npoint
            line = sr.ReadLine()
            items = line.Split(","c)
            tfbuf(i, 1) = CSng(items(1))
        Next
        sr.Close()
    End Sub

    ''' <summary>
    ''' Builds the view coordinates from the model ones: model y becomes view depth shifted by
    ''' rlenb, and model z becomes view height.
    ''' </summary>
    Public Sub CoordiChange(ByVal rlenb As Single)
        Dim i As Integer
        For i = 1 To Npoint
            Xview(i) = Xmodel(i)
            Yview(i) = Zmodel(i)
            Zview(i) = Ymodel(i) + rlenb
        Next
    End Sub

    ''' <summary>
    ''' Runs every consistency test on the model in memory and collects the messages in errMsg. When
    ''' the tenth error is found it shows the ten with a line saying the check was stopped and
    ''' returns; otherwise it shows all errors at the end, or an OK box when none were found and
    ''' kdisp = 1. num returns the error count.
    ''' </summary>
    Public Sub DataCheck(ByVal kdisp As Integer, ByRef num As Integer)
        Dim flag, elemS, sideS As Integer
        Dim valueText, msg, head, tail As String
        Dim idx, comp, ie, im, ip, kn, nodeNo, ncomp, kk, node2, n1, n2, n3, nno, other As Integer
        Dim vx, vy As Single
        ' Slots 1 to 10 are used; num is tested against 10 after every addition from the element
        ' loop on, so it never goes past 10.
        Dim errMsg(10) As String
        msg = ""
        tail = "になっています！"
        num = 0
        ' The header tests below can add at most seven errors before the first limit test, which
        ' stays inside the ten slots.
        If Ntype < 1 Or Ntype > 4 Then
            num += 1
            head = "Error" & LTrim(Str(num))
            errMsg(num) = head & "  問題のタイプの番号が間違っています！"
        End If
        If Npoint < 8 Then
            num += 1
            head = "Error" & LTrim(Str(num))
            errMsg(num) = head & "  節点数が不足です！"
        End If
        If Nelem < 1 Then
            num += 1
            head = "Error" & LTrim(Str(num))
            errMsg(num) = head & "  要素数が" & Str(Nelem) & tail
        End If
        If Nbound < 1 Then
            num += 1
            head = "Error" & LTrim(Str(num))
            errMsg(num) = head & "  拘束節点数が 0" & tail
        End If
        If Nmat < 1 Then
            num += 1
            head = "Error" & LTrim(Str(num))
            errMsg(num) = head & "  材料データ数が" & Str(Nmat) & tail
        End If
        ' Speed and gravity are only required when rotation loading is on.
        If KindRevF > 0 Then
            If RevPS <= 0 Then
                num += 1
                head = "Error" & LTrim(Str(num))
                errMsg(num) = head & "  回転数が" & Str(RevPS) & tail
            End If
            If AccGrav = 0 Then
                num += 1
                head = "Error" & LTrim(Str(num))
                errMsg(num) = head & "  重力加速度が" & Str(AccGrav) & tail
            End If
        End If
        Dim used() As Integer
        For ie = 1 To Nelem
            nno = NumMat(ie)
            If nno < 1 Or nno > Nmat Then
                num += 1
                head = "Error" & LTrim(Str(num))
                head = head & "  要素番号" & Str(ie) & "で"
                errMsg(num) = head & " 材料番号が" & Str(nno) & tail
                ' At the tenth error the list is shown with the stop line and the rest of the
                ' checks are skipped.
                If num = 10 Then
                    ErrorDisp(1, num, errMsg)
                    Return
                End If
            End If
            For kn = 1 To 8
                nno = NNelem(ie, kn)
                If nno < 1 Or nno > Npoint Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  要素番号" & Str(ie) & "の"
                    head = head & " 節点番号" & Str(nno)
                    errMsg(num) = head & "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
                ' Each pair of positions is compared once, so an element listing one node three
                ' times gives three errors.
                If kn < 8 Then
                    For kk = kn + 1 To 8
                        other = NNelem(ie, kk)
                        If nno = other Then
                            num += 1
                            head = "Error" & LTrim(Str(num))
                            head = head & "  要素番号" & Str(ie) & "で"
                            errMsg(num) = head & " ２つの節点番号が" & Str(nno) & tail
                            If num = 10 Then
                                ErrorDisp(1, num, errMsg)
                                Return
                            End If
                        End If
                    Next
                End If
            Next
        Next
        ' Compares every pair of nodes, Npoint * (Npoint - 1) / 2 tests; only exact equality of
        ' both coordinates counts.
        For ip = 1 To Npoint - 1
            For kn = ip + 1 To Npoint
                vx = X(ip) - X(kn)
                vy = Y(ip) - Y(kn)
                If vx = 0 And vy = 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  節点番号" & Str(ip) & "、" & Str(kn) & "が"
                    errMsg(num) = head & " 同じ座標位置" & tail
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        Next
        ' Out-of-range node numbers were reported above and are ignored here so they can't index
        ' past the array.
        ReDim used(Npoint)
        For ie = 1 To Nelem
            For kn = 1 To 8
                nno = NNelem(ie, kn)
                If nno >= 1 And nno <= Npoint Then used(nno) = 1
            Next
        Next
        For ip = 1 To Npoint
            If used(ip) = 0 Then
                num += 1
                head = "Error" & LTrim(Str(num))
                errMsg(num) = head & "  節点番号" & Str(ip) & "が使われていません！"
                If num = 10 Then
                    ErrorDisp(1, num, errMsg)
                    Return
                End If
            End If
        Next
        ' Marks nodes used at odd positions of any element, so a node that sits at an even
        ' position anywhere else is reported below.
        ReDim used(Npoint)
        For ie = 1 To Nelem
            For kn = 1 To 7 Step 2
                idx = NNelem(ie, kn)
                If idx >= 1 And idx <= Npoint Then used(idx) = 1
            Next
        Next
        For ie = 1 To Nelem
            For kn = 2 To 8 Step 2
                idx = NNelem(ie, kn)
                If idx >= 1 And idx <= Npoint AndAlso used(idx) > 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    errMsg(num) = head & "  節点番号" & Str(idx) & "が頂点と中間節点に使われています！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        Next
        ' fixedDir collects, over all restraint records, which directions are restrained at some
        ' node.
        If Nbound > 0 Then
            Dim fixedDir(3) As Integer
            For idx = 1 To Nbound
                nno = Nrest(idx)
                If nno < 1 Or nno > Npoint Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  拘束番号" & Str(idx) & "の"
                    errMsg(num) = head & " 節点番号" & Str(nno) & "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
                ' A record must restrain at least one direction.
                flag = 0
                For comp = 1 To Ndim
                    If Jdirect(idx, comp) <> 0 Then
                        flag = 1
                        fixedDir(comp) = 1
                    End If
                Next
                If flag = 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  拘束番号" & Str(idx) & "で"
                    errMsg(num) = head & " 拘束がありません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
            ' Ntype 3 needs direction 1 restrained somewhere, Ntype 4 direction 2, and the other
            ' types both directions 1 and 2.
            flag = 1
            Select Case Ntype
                Case 3
                    If fixedDir(1) = 0 Then
                        flag = 0
                        msg = "Z方向が拘束されていません！"
                    End If
                Case 4
                    If fixedDir(2) = 0 Then
                        flag = 0
                        msg = "Z方向が拘束されていません！"
                    End If
                Case Else
                    If fixedDir(1) = 0 Or fixedDir(2) = 0 Then
                        flag = 0
                        msg = ""
                        If fixedDir(1) = 0 Then
                            msg = "X方向が拘束されていません！"
                        End If
                        If fixedDir(2) = 0 Then
                            If msg = "" Then
                                msg = "Y方向が拘束されていません！"
                            Else
                                msg = "X,Yの両方向が拘束されていません！"
                            End If
                        End If
                    End If
            End Select
            If flag = 0 Then
                num += 1
                head = "Error" & LTrim(Str(num))
                errMsg(num) = head & "  " & msg
                If num = 10 Then
                    ErrorDisp(1, num, errMsg)
                    Return
                End If
            End If
        End If
        ' Each property from 1 to Mprop must be positive, except property 2, which is never
        ' tested.
        For im = 1 To Nmat
            For kn = 1 To Mprop
                vx = DataMat(im, kn)
                If vx <= 0 And Not (kn = 2) Then
                    ' These Exit For only run when the value is not positive: for Ntype 4 a
                    ' property 3 of 0 or less is accepted when neither gravity nor rotation is on,
                    ' for the other types a property 4 of 0 or less when gravity is off, and the
                    ' later properties of that material are then not tested.
                    If Ntype = 4 Then
                        If kn = 3 AndAlso (KindGrav = 0 And KindRevF = 0) Then
                            Exit For
                        End If
                    ElseIf kn = 4 AndAlso KindGrav = 0 Then
                        Exit For
                    End If
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  材料番号" & Str(im) & "で"
                    valueText = Str(vx) & tail
                    Select Case kn
                        Case 1
                            msg = " ヤング率が"
                        Case 3
                            If Ntype = 4 Then
                                msg = " 比重量が"
                            Else
                                msg = " 厚さが"
                            End If
                        Case 4
                            msg = " 比重量が"
                    End Select
                    errMsg(num) = head & msg & valueText
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        Next
        ' Each nodal load must name an existing node and have at least one nonzero component among
        ' Ndim.
        If Nforce > 0 Then
            For idx = 1 To Nforce
                nno = KPforce(idx)
                If nno < 1 Or nno > Npoint Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  荷重節点の荷重番号" & Str(idx) & "の"
                    errMsg(num) = head & " 節点番号" & Str(nno) & "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
                flag = 0
                For comp = 1 To Ndim
                    If Force(idx, comp) <> 0 Then
                        flag = 1
                        Exit For
                    End If
                Next
                If flag = 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  荷重節点の荷重番号" & Str(idx) & "で"
                    errMsg(num) = head & " 荷重がありません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        End If
        ' Loads at coordinates have no node to check; they only need a nonzero component.
        If NforceA > 0 Then
            For idx = 1 To NforceA
                flag = 0
                For comp = 1 To Ndim
                    If ForceA(idx, comp) <> 0 Then
                        flag = 1
                        Exit For
                    End If
                Next
                If flag = 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  座標位置荷重の荷重番号" & Str(idx) & "で"
                    errMsg(num) = head & " 荷重がありません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        End If
        If Nsurf > 0 Then
            ' For Ntype 3 the load names an element in KPsurf(idx, 1) and only Pnorm is used.
            If Ntype = 3 Then
                For idx = 1 To Nsurf
                    nodeNo = KPsurf(idx, 1)
                    If nodeNo < 1 Or nodeNo > Nelem Then
                        num += 1
                        head = "Error" & LTrim(Str(num))
                        head = head & "  表面分布荷重の番号" & Str(idx) & "の"
                        errMsg(num) = head & " 要素番号" & Str(nodeNo) & "は定義されていません！"
                        If num = 10 Then
                            ErrorDisp(1, num, errMsg)
                            Return
                        End If
                    End If
                    If Pnorm(idx) = 0 Then
                        num += 1
                        head = "Error" & LTrim(Str(num))
                        head = head & "  表面分布荷重の番号" & Str(idx) & "で"
                        errMsg(num) = head & " 荷重がありません！"
                        If num = 10 Then
                            ErrorDisp(1, num, errMsg)
                            Return
                        End If
                    End If
                Next
            Else
                ' inner(ie, kn) becomes 1 when the half-side from position kn - 1 (position 8 for
                ' kn = 1) to kn is shared with another element, in either direction, so loads on
                ' inner sides can be reported.
                Dim prevA, curA, je, prevB, curB, kb As Integer
                Dim inner(Nelem, 8) As Integer
                For ie = 1 To Nelem
                    ' Starting from position 8 makes the first half-side the one from node 8 to
                    ' node 1.
                    prevA = NNelem(ie, 8)
                    For kn = 1 To 8
                        curA = NNelem(ie, kn)
                        For je = ie + 1 To Nelem
                            prevB = NNelem(je, 8)
                            For kb = 1 To 8
                                curB = NNelem(je, kb)
                                NumCheck(flag, prevA, curA, prevB, curB)
                                If flag = 1 Then
                                    inner(ie, kn) = 1
                                    inner(je, kb) = 1
                                End If
                                prevB = curB
                            Next
                        Next
                        prevA = curA
                    Next
                Next
                ' Each of the three nodes must exist and differ from the other two.
                For idx = 1 To Nsurf
                    For kn = 1 To 3
                        nodeNo = KPsurf(idx, kn)
                        If nodeNo < 1 Or nodeNo > Npoint Then
                            num += 1
                            head = "Error" & LTrim(Str(num))
                            head = head & "  表面分布荷重の番号" & Str(idx) & "の"
                            errMsg(num) = head & " 節点番号" & Str(nodeNo) & "は定義されていません！"
                            If num = 10 Then
                                ErrorDisp(1, num, errMsg)
                                Return
                            End If
                        End If
                        If kn < 3 Then
                            For kk = kn + 1 To 3
                                node2 = KPsurf(idx, kk)
                                If nodeNo = node2 Then
                                    num += 1
                                    head = "Error" & LTrim(Str(num))
                                    head = head & "  表面分布荷重の番号" & Str(idx) & "で"
                                    errMsg(num) = head & " 節点番号" & Str(nodeNo) & "が重複しています！"
                                    If num = 10 Then
                                        ErrorDisp(1, num, errMsg)
                                        Return
                                    End If
                                End If
                            Next
                        End If
                    Next
                    n1 = KPsurf(idx, 1)
                    n2 = KPsurf(idx, 2)
                    n3 = KPsurf(idx, 3)
                    ' SideSearch needs corner, midside and next corner in element order; it
                    ' returns the element and the even position of the midside node, which indexes
                    ' the half-side from that corner in inner.
                    SideSearch(elemS, sideS, n1, n2, n3)
                    If elemS = 0 Then
                        num += 1
                        head = "Error" & LTrim(Str(num))
                        head = head & "  表面分布荷重の番号" & Str(idx) & "で"
                        errMsg(num) = head & " 辺の指定が間違っています！"
                        If num = 10 Then
                            ErrorDisp(1, num, errMsg)
                            Return
                        End If
                    ElseIf inner(elemS, sideS) = 1 Then
                        num += 1
                        head = "Error" & LTrim(Str(num))
                        head = head & "  表面分布荷重の番号" & Str(idx) & "で"
                        errMsg(num) = head & " 内部辺が指定されています！"
                        If num = 10 Then
                            ErrorDisp(1, num, errMsg)
                            Return
                        End If
                    End If
                    ' A side load needs a nonzero normal or tangential value.
                    If Pnorm(idx) = 0 And Ptang(idx) = 0 Then
                        num += 1
                        head = "Error" & LTrim(Str(num))
                        head = head & "  表面分布荷重の番号" & Str(idx) & "で"
                        errMsg(num) = head & " 荷重がありません！"
                        If num = 10 Then
                            ErrorDisp(1, num, errMsg)
                            Return
                        End If
                    End If
                Next
            End If
        End If
        ' Ntype 3 springs have one node; for the others a second node is tested too.
        If Nspring > 0 Then
            Dim nsp As Integer
            If Ntype = 3 Then
                nsp = 1
            Else
                nsp = 2
            End If
            For idx = 1 To Nspring
                For kn = 1 To nsp
                    nno = KPspring(idx, kn)
                    If kn = 1 Then
                        If nno < 1 Or nno > Npoint Then
                            num += 1
                            head = "Error" & LTrim(Str(num))
                            head = head & "  バネ支持No." & Str(idx) & "で"
                            errMsg(num) = head & " 節点番号が" & Str(nno) & tail
                            If num = 10 Then
                                ErrorDisp(1, num, errMsg)
                                Return
                            End If
                        End If
                    ElseIf nno > 0 Then
                        If nno < 1 Or nno > Npoint Then
                            num += 1
                            head = "Error" & LTrim(Str(num))
                            head = head & "  バネ支持No." & Str(idx) & "で"
                            errMsg(num) = head & " 節点番号2が" & Str(nno) & tail
                            If num = 10 Then
                                ErrorDisp(1, num, errMsg)
                                Return
                            End If
                        ElseIf nno = KPspring(idx, 1) Then
                            num += 1
                            head = "Error" & LTrim(Str(num))
                            head = head & "  バネ支持No." & Str(idx) & "で"
                            errMsg(num) = head & " 節点番号1、2共" & Str(nno) & tail
                            If num = 10 Then
                                ErrorDisp(1, num, errMsg)
                                Return
                            End If
                        End If
                    End If
                Next
                ' At least one of the Ndim spring constants must be nonzero.
                flag = 0
                For kn = 1 To Ndim
                    If Cspring(idx, kn) <> 0 Then
                        flag = 1
                        Exit For
                    End If
                Next
                If flag = 0 Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  バネ支持No." & Str(idx) & "で"
                    errMsg(num) = head & " バネ定数がありません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        End If
        If Nslope > 0 Then
            For idx = 1 To Nslope
                nno = Nsrest(idx)
                If nno < 1 Or nno > Npoint Then
                    num += 1
                    head = "Error" & LTrim(Str(num))
                    head = head & "  傾斜拘束番号" & Str(idx) & "の"
                    errMsg(num) = head & " 節点番号" & Str(nno) & "は定義されていません！"
                    If num = 10 Then
                        ErrorDisp(1, num, errMsg)
                        Return
                    End If
                End If
            Next
        End If
        ' Gravity needs a nonzero multiplier: both components are tested for Ntype 1 and 2, only
        ' the first for Ntype 3 and 4.
        If KindGrav > 0 Then
            If Ntype < 3 Then
                ncomp = 2
            Else
                ncomp = 1
            End If
            flag = 0
            For kn = 1 To ncomp
                If GravMulti(kn) <> 0 Then
                    flag = 1
                    Exit For
                End If
            Next
            If flag = 0 Then
                num += 1
                head = "Error" & LTrim(Str(num))
                errMsg(num) = head & "  自重倍率が設定されていません！"
                If num = 10 Then
                    ErrorDisp(1, num, errMsg)
                    Return
                End If
            End If
        End If
        ' With errors below ten, the list is shown without the stop line; with none, the OK box
        ' only appears when kdisp = 1.
        If num = 0 Then
            If kdisp = 1 Then
                head = "データのエラーチェックが終了しました！"
                MsgBox(head, MsgBoxStyle.OkOnly, "データＯＫ")
                Return
            End If
        Else
            ErrorDisp(0, num, errMsg)
        End If
    End Sub

    ''' <summary>
    ''' ix is 0 when nothing changed; otherwise it is the MsgBox answer. Yes discards the changes
    ''' and clears the flag.
    ''' </summary>
    Public Sub DataStoreCheck(ByRef ix As Integer)
        ix = 0
        If KdataChange > 0 Then
            Dim msg As String = Fm & "ファイルが変更されていますが、保存なしでよいですか？"
            ' MsgBox returns a MsgBoxResult; for No, ix is that nonzero value and KdataChange
            ' stays set.
            ix = MsgBox(msg, MsgBoxStyle.YesNo, "データ変更の警告")
            If ix = MsgBoxResult.Yes Then
                KdataChange = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the UTF-8 data file written by DfileOutU, and the line order here must match it
    ''' exactly. Every header line is "label,value" and only field 1 is used. A wrong first line
    ''' returns before any global is touched, with kh = -1. A malformed later line throws from CInt
    ''' or CSng after earlier globals have already been replaced.
    ''' </summary>
    Public Sub DfileInputU(ByVal fxx As String, Optional ByRef kh As Integer = 0)
        Dim i, j, k, d As Integer
        ' kh stays -1 until both header fields match, so a caller can tell a foreign file from a
        ' read model.
        kh = -1
        Dim sr As New System.IO.StreamReader(fxx)
        ' For an empty file ReadLine returns Nothing and Split throws, with kh still -1.
        Dim items() As String = sr.ReadLine().Split(","c)
        If items(0) <> "プログラム名" Then
            MsgBox("本ソフトのUTF-8データファイルとは違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Return
        End If
        If items(1) <> "FEM2D" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Return
        End If
        ' From here on the globals are overwritten in file order.
        kh = 0
        Title = sr.ReadLine()
        items = sr.ReadLine().Split(","c)
        Ntype = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Npoint = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nelem = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nbound = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nmat = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nforce = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        NforceA = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nsurf = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nspring = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Nslope = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        KindGrav = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        KindRevF = CInt(items(1))
        ' Speed and gravity lines are present only when rotation loading is on, matching
        ' DfileOutU.
        If KindRevF > 0 Then
            items = sr.ReadLine().Split(","c)
            RevPS = CSng(items(1))
            items = sr.ReadLine().Split(","c)
            AccGrav = CSng(items(1))
        Else
            RevPS = 0
            AccGrav = 0
        End If
        items = sr.ReadLine().Split(","c)
        Ngaus = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Ndim = CInt(items(1))
        items = sr.ReadLine().Split(","c)
        Mprop = CInt(items(1))
        ' ReDim with the new counts discards the old model arrays, so nothing of the previous
        ' model survives.
        ReDim NNelem(Nelem, 8)
        ReDim NumMat(Nelem)
        ReDim X(Npoint)
        ReDim Y(Npoint)
        ReDim Nrest(Nbound)
        ReDim Jdirect(Nbound, Ndim)
        ReDim Vdirect(Nbound, Ndim)
        ReDim DataMat(Nmat, Mprop)
        ReDim KPforce(Nforce)
        ReDim Force(Nforce, Ndim)
        ReDim ForceA(NforceA, Ndim)
        ReDim XFA(NforceA)
        ReDim YFA(NforceA)
        ReDim KPsurf(Nsurf, 3)
        ReDim Pnorm(Nsurf)
        ReDim Ptang(Nsurf)
        ReDim KPspring(Nspring, 2)
        ReDim Cspring(Nspring, 3)
        ReDim Fspring(Nspring, 3)
        ReDim Nsrest(Nslope)
        ReDim SAngle(Nslope)
        ' Each section starts with a header line that is read and ignored, except the boundary
        ' header below.
        sr.ReadLine()
        For i = 1 To Nelem
            items = sr.ReadLine().Split(","c)
            NumMat(i) = CInt(items(1))
            For k = 1 To 8
                ' Element lines are "element, material, 8 nodes": the material is field 1 and the
                ' nodes fields 2 to 9.
                NNelem(i, k) = CInt(items(k + 1))
            Next
        Next
        sr.ReadLine()
        For i = 1 To Npoint
            items = sr.ReadLine().Split(","c)
            X(i) = CSng(items(1))
            Y(i) = CSng(items(2))
        Next
        ' This line is the boundary header and only its length is used: DfileOutU writes a long
        ' header, so its files take the one-line branch, while a header under 10 characters
        ' selects the two-line layout.
        If Len(sr.ReadLine()) < 10 Then
            For i = 1 To Nbound
                ' Two-line layout: the node number is field 3 of the first line; the second line
                ' has four fields per direction, flag at 4(k - 1) + 1 and value at 4(k - 1) + 3,
                ' so fields 5 and 7 for k = 2.
                items = sr.ReadLine().Split(","c)
                Nrest(i) = CInt(items(3))
                items = sr.ReadLine().Split(","c)
                For k = 1 To Ndim
                    d = 4 * (k - 1)
                    Jdirect(i, k) = CInt(items(d + 1))
                    Vdirect(i, k) = CSng(items(d + 3))
                Next
            Next
        Else
            ' One-line layout "record, node, flag1, value1, flag2, value2, ...": for Ndim = 2 the
            ' fields are 2, 3, 4 and 5.
            For i = 1 To Nbound
                items = sr.ReadLine().Split(","c)
                Nrest(i) = CInt(items(1))
                For k = 1 To Ndim
                    d = 2 * k
                    Jdirect(i, k) = CInt(items(d))
                    Vdirect(i, k) = CSng(items(d + 1))
                Next
            Next
        End If
        sr.ReadLine()
        For i = 1 To Nmat
            items = sr.ReadLine().Split(","c)
            For k = 1 To Mprop
                DataMat(i, k) = CSng(items(k))
            Next
        Next
        ' Optional sections are present only when their count is above 0, in the order DfileOutU
        ' writes them.
        If Nforce > 0 Then
            sr.ReadLine()
            For i = 1 To Nforce
                items = sr.ReadLine().Split(","c)
                KPforce(i) = CInt(items(1))
                For j = 1 To Ndim
                    Force(i, j) = CSng(items(j + 1))
                Next
            Next
        End If
        If NforceA > 0 Then
            sr.ReadLine()
            For i = 1 To NforceA
                items = sr.ReadLine().Split(","c)
                XFA(i) = CSng(items(1))
                YFA(i) = CSng(items(2))
                For j = 1 To Ndim
                    ForceA(i, j) = CSng(items(j + 2))
                Next
            Next
        End If
        If Nsurf > 0 Then
            sr.ReadLine()
            ' Ntype 3 side loads are "record, element, normal"; the others "record, three nodes,
            ' normal, tangential".
            If Ntype = 3 Then
                For i = 1 To Nsurf
                    items = sr.ReadLine().Split(","c)
                    KPsurf(i, 1) = CInt(items(1))
                    Pnorm(i) = CSng(items(2))
                Next
            Else
                For i = 1 To Nsurf
                    items = sr.ReadLine().Split(","c)
                    KPsurf(i, 1) = CInt(items(1))
                    KPsurf(i, 2) = CInt(items(2))
                    KPsurf(i, 3) = CInt(items(3))
                    Pnorm(i) = CSng(items(4))
                    Ptang(i) = CSng(items(5))
                Next
            End If
        End If
        If Nspring > 0 Then
            sr.ReadLine()
            ' Ntype 3 spring lines have one node, so constant k is field 2k and its force value
            ' field 2k + 1.
            If Ntype = 3 Then
                For i = 1 To Nspring
                    items = sr.ReadLine().Split(","c)
                    KPspring(i, 1) = CInt(items(1))
                    For k = 1 To Ndim
                        d = 2 * k - 1
                        Cspring(i, k) = CSng(items(d + 1))
                        Fspring(i, k) = CSng(items(d + 2))
                    Next
                Next
            Else
                For i = 1 To Nspring
                    items = sr.ReadLine().Split(","c)
                    For k = 1 To 2
                        KPspring(i, k) = CInt(items(k))
                    Next
                    For k = 1 To Ndim
                        ' Two-node springs: constant k is field 2k + 1 and its force value 2k + 2,
                        ' so fields 3, 4, 5 and 6 for Ndim = 2.
                        d = 2 * k
                        Cspring(i, k) = CSng(items(d + 1))
                        Fspring(i, k) = CSng(items(d + 2))
                    Next
                Next
            End If
        End If
        If Nslope > 0 Then
            sr.ReadLine()
            For i = 1 To Nslope
                items = sr.ReadLine().Split(","c)
                Nsrest(i) = CInt(items(1))
                SAngle(i) = CSng(items(2))
            Next
        End If
        ' The multiplier line has no record number, so the values start at field 0.
        If KindGrav > 0 Then
            sr.ReadLine()
            items = sr.ReadLine().Split(","c)
            GravMulti(1) = CSng(items(0))
            If Ntype < 3 Then
                GravMulti(2) = CSng(items(1))
            End If
        End If
        sr.Close()
    End Sub

    ''' <summary>
    ''' Writes the model in the exact line order DfileInputU reads, then confirms with a message
    ''' box. Str puts a blank before non-negative numbers, which CInt and CSng in DfileInputU
    ''' accept.
    ''' </summary>
    Public Sub DfileOutU(ByVal fxx As String)
        Dim line As String
        Dim i, j, im, k As Integer
        Dim sw As New System.IO.StreamWriter(fxx)
        line = "プログラム名,FEM2D"
        sw.WriteLine(line)
        sw.WriteLine(Title)
        line = "問題のタイプ," & Str(Ntype)
        sw.WriteLine(line)
        line = "節点数," & Str(Npoint)
        sw.WriteLine(line)
        line = "要素数," & Str(Nelem)
        sw.WriteLine(line)
        line = "拘束節点数," & Str(Nbound)
        sw.WriteLine(line)
        line = "材料データ数," & Str(Nmat)
        sw.WriteLine(line)
        line = "荷重節点数," & Str(Nforce)
        sw.WriteLine(line)
        line = "座標位置荷重数, " & Str(NforceA)
        sw.WriteLine(line)
        line = "表面分布荷重数," & Str(Nsurf)
        sw.WriteLine(line)
        line = "バネ支持個数," & Str(Nspring)
        sw.WriteLine(line)
        line = "傾斜拘束節点数," & Str(Nslope)
        sw.WriteLine(line)
        line = "自重の有無（0:なし、1:あり）," & Str(KindGrav)
        sw.WriteLine(line)
        line = "回転遠心力の有無（0:なし、1:あり）," & Str(KindRevF)
        sw.WriteLine(line)
        ' Speed and gravity lines are only written when rotation loading is on, the same condition
        ' DfileInputU tests.
        If KindRevF > 0 Then
            line = "  回転数（単位時間当り）," & Str(RevPS)
            sw.WriteLine(line)
            line = "  重力加速度," & Str(AccGrav)
            sw.WriteLine(line)
        End If
        line = "ガウス積分点数," & Str(Ngaus)
        sw.WriteLine(line)
        line = "１節点当り変数の数," & Str(Ndim)
        sw.WriteLine(line)
        line = "材料データの成分数," & Str(Mprop)
        sw.WriteLine(line)
        line = "要素データ (要素番号、材料番号、8節点番号)"
        sw.WriteLine(line)
        For i = 1 To Nelem
            ' Lines are "element, material, 8 nodes", with the fields DfileInputU takes from
            ' position 1.
            line = Str(i) & ",   " & Str(NumMat(i))
            For k = 1 To 8
                line = line & ",   " & Str(NNelem(i, k))
            Next
            sw.WriteLine(line)
        Next
        If Ntype = 4 Then
            line = "節点データ（節点番号、Ｒ座標、Ｚ座標）"
        Else
            line = "節点データ（節点番号、Ｘ座標、Ｙ座標）"
        End If
        sw.WriteLine(line)
        For i = 1 To Npoint
            line = Str(i) & ",   " & Str(X(i)) & ",   " & Str(Y(i))
            sw.WriteLine(line)
        Next
        ' This header is far longer than 10 characters, so DfileInputU reads the records below in
        ' its one-line layout.
        line = "拘束節点データ（拘束番号、節点番号、"
        Select Case Ntype
            Case Is < 3
                line &= "X拘束、δX、Y拘束、δY）"
            Case 3
                line &= "W拘束、δW、θX拘束、θX、θY拘束、θY）"
            Case 4
                line &= "R拘束、δR、Z拘束、δZ）"
        End Select
        sw.WriteLine(line)
        ' Writes "record, node" and then a flag and value pair per direction.
        For i = 1 To Nbound
            line = Str(i) & "," & Str(Nrest(i))
            For k = 1 To Ndim
                line = line & "," & Str(Jdirect(i, k)) & "," & Str(Vdirect(i, k))
            Next
            sw.WriteLine(line)
        Next
        line = "材料データ (材料番号、ヤング率、ポアソン比"
        If Ntype < 4 Then
            line &= "、厚さ"
        End If
        line &= "、比重量)"
        sw.WriteLine(line)
        For im = 1 To Nmat
            line = Str(im)
            For k = 1 To Mprop
                line = line & ",   " & Str(DataMat(im, k))
            Next
            sw.WriteLine(line)
        Next
        If Nforce > 0 Then
            line = "荷重節点 (荷重番号、節点番号､"
            Select Case Ntype
                Case Is < 3
                    line &= "X方向荷重、Y方向荷重)"
                Case 3
                    line &= "W方向荷重、θX方向ﾓｰﾒﾝﾄ、θY方向ﾓｰﾒﾝﾄ)"
                Case 4
                    line &= "R方向荷重、Z方向荷重)"
            End Select
            sw.WriteLine(line)
            For i = 1 To Nforce
                line = Str(i) & ",  " & Str(KPforce(i))
                For j = 1 To Ndim
                    line = line & ",   " & Str(Force(i, j))
                Next
                sw.WriteLine(line)
            Next
        End If
        If NforceA > 0 Then
            line = "座標位置荷重 (荷重番号、"
            Select Case Ntype
                Case Is < 3
                    line &= "X座標、Y座標、X方向荷重、Y方向荷重)"
                Case 3
                    line &= "X座標、Y座標、W方向荷重、θX方向ﾓｰﾒﾝﾄ、θY方向ﾓｰﾒﾝﾄ)"
                Case 4
                    line &= "R座標、Z座標、R方向荷重、Z方向荷重)"
            End Select
            sw.WriteLine(line)
            For i = 1 To NforceA
                line = Str(i) & ",  " & Str(XFA(i)) & ",  " & Str(YFA(i))
                For j = 1 To Ndim
                    line = line & ",   " & Str(ForceA(i, j))
                Next
                sw.WriteLine(line)
            Next
        End If
        If Nsurf > 0 Then
            If Ntype <> 3 Then
                line = "表面分布荷重（表面荷重番号、３節点番号、"
                line &= "垂直方向分布荷重、接線方向分布荷重）"
                sw.WriteLine(line)
                For i = 1 To Nsurf
                    line = Str(i)
                    For k = 1 To 3
                        line = line & ",   " & Str(KPsurf(i, k))
                    Next
                    line = line & ",   " & Str(Pnorm(i))
                    line = line & ",   " & Str(Ptang(i))
                    sw.WriteLine(line)
                Next
            Else
                line = "表面分布荷重（表面荷重番号、要素番号、"
                line &= "W方向分布荷重）"
                sw.WriteLine(line)
                For i = 1 To Nsurf
                    line = Str(i)
                    line = line & ",   " & Str(KPsurf(i, 1))
                    line = line & ",   " & Str(Pnorm(i))
                    sw.WriteLine(line)
                Next
            End If
        End If
        ' Two-node spring lines always write two constants and two force values, whatever Ndim is.
        If Nspring > 0 Then
            If Ntype <> 3 Then
                line = "バネ支持データ（No.、節点番号1、節点番号2、"
                If Ntype = 4 Then
                    line &= "Ｋr、Ｆsr、Ｋz、Ｆsz）"
                Else
                    line &= "Ｋx、Ｆsx、Ｋy、Ｆsy）"
                End If
                sw.WriteLine(line)
                For i = 1 To Nspring
                    line = Str(i) & ",  " & Str(KPspring(i, 1)) & ",  " & Str(KPspring(i, 2))
                    For k = 1 To 2
                        line = line & ",  " & Str(Cspring(i, k))
                        line = line & ",  " & Str(Fspring(i, k))
                    Next
                    sw.WriteLine(line)
                Next
            Else
                ' Ntype 3 spring lines write all three constant and force pairs.
                line = "バネ支持データ（No.、節点番号、Ｋz、Ｆsz、Ｋxr、Ｆsxr、Ｋyr、Ｆsyr）"
                sw.WriteLine(line)
                For i = 1 To Nspring
                    line = Str(i) & ",  " & Str(KPspring(i, 1))
                    For k = 1 To 3
                        line = line & ",  " & Str(Cspring(i, k))
                        line = line & ",  " & Str(Fspring(i, k))
                    Next
                    sw.WriteLine(line)
                Next
            End If
        End If
        If Nslope > 0 Then
            line = "傾斜拘束節点データ (拘束番号、節点番号、傾斜角度）"
            sw.WriteLine(line)
            For i = 1 To Nslope
                line = Str(i)
                line = line & ",   " & Str(Nsrest(i))
                line = line & ",   " & Str(SAngle(i))
                sw.WriteLine(line)
            Next
        End If
        ' Ntype 3 and 4 have one multiplier and the others two, matching the fields DfileInputU
        ' reads.
        If KindGrav > 0 Then
            Select Case Ntype
                Case 3
                    sw.WriteLine("自重のW方向の倍率")
                    ' WriteLine of the Single writes its plain text without Str's leading blank;
                    ' DfileInputU reads field 0 either way.
                    sw.WriteLine(GravMulti(1))
                Case 4
                    sw.WriteLine("自重のZ方向の倍率")
                    sw.WriteLine(GravMulti(1))
                Case Else
                    sw.WriteLine("自重のX、Y方向の倍率")
                    line = Str(GravMulti(1)) & ",  " & Str(GravMulti(2))
                    sw.WriteLine(line)
            End Select
        End If
        sw.Close()
        line = "データをファイルへ保存しました。"
        MsgBox(line, MsgBoxStyle.OkOnly, "ファイル保存完了")
    End Sub

    ''' <summary>
    ''' Reads the model file fxx with DfileInputU, with FEM2Post's messages for a file that can't
    ''' be opened or read. kh = -1 when no model was read, also for a file that isn't FEM2D data.
    ''' </summary>
    Public Sub DfileRead(ByVal fxx As String, ByRef kh As Integer)
        kh = -1
        ' Opening and closing first separates a file that can't be opened from one whose contents
        ' fail to read, so each gets its own message.
        Try
            Dim sr As New System.IO.StreamReader(fxx)
            sr.Close()
        Catch
            MsgBox("入力データファイルが開けません！", , "オープンエラー")
            Return
        End Try
        ' Any exception while reading, such as a bad number or a missing line, ends with kh = -1,
        ' though globals replaced before the failure keep their new values.
        Try
            DfileInputU(fxx, kh)
        Catch ex As Exception
            kh = -1
            MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest absolute value of components 1 and 2 over the nodes of drawn elements k1
    ''' to k2, or 0 when none is drawn. Nodes shared by several elements are simply tested again.
    ''' </summary>
    Public Function DispMax(ByVal k1 As Integer, ByRef k2 As Integer, ByRef tdb(,) As Single) As Single
        Dim node, ie, j, k As Integer
        Dim v As Single
        Dim vmax As Single = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    For k = 1 To 2
                        v = Math.Abs(tdb(node, k))
                        If v > vmax Then
                            vmax = v
                        End If
                    Next
                Next
            End If
        Next
        Return vmax
    End Function

    ''' <summary>
    ''' Same as DispMax for component 1 only.
    ''' </summary>
    Public Function DispMaxS(ByVal k1 As Integer, ByRef k2 As Integer, ByRef tdb(,) As Single) As Single
        Dim node, ie, j As Integer
        Dim v As Single
        Dim vmax As Single = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    v = Math.Abs(tdb(node, 1))
                    If v > vmax Then
                        vmax = v
                    End If
                Next
            End If
        Next
        Return vmax
    End Function

    ''' <summary>
    ''' Sets ratio to the drawing magnification for components 1 and 2: the largest displacement
    ''' over the larger extent of the undeformed drawn model, passed through AdjustRatio. A model
    ''' 100 long with a largest displacement of 0.05 gives about 0.0005, which AdjustRatio turns
    ''' into 100.
    ''' </summary>
    Public Sub DispRateSet(ByRef ratio As Single, ByVal tfdb(,) As Single)
        Dim yLen, xLen, dmax, xmax, xmin, ymax, ymin As Single
        ' Bounds come from the undeformed X and Y of elements KE1 to KE2, so Elem2DPrep or
        ' Elem3DPrep must have set the range.
        AxisCheckS(KE1, KE2, xmin, xmax, ymin, ymax, X, Y)
        xLen = xmax - xmin
        yLen = ymax - ymin
        If yLen > xLen Then
            xLen = yLen
        End If
        dmax = DispMax(KE1, KE2, tfdb)
        ' A model of no size gives a division by zero here; AdjustRatio turns the NaN or infinity
        ' into 1.
        ratio = dmax / xLen
        AdjustRatio(ratio)
    End Sub

    ''' <summary>
    ''' Same as DispRateSet with only component 1 of the displacements.
    ''' </summary>
    Public Sub DispRateSetS(ByRef ratio As Single, ByVal tfdb(,) As Single)
        Dim yLen, xLen, dmax, xmax, xmin, ymax, ymin As Single
        AxisCheckS(KE1, KE2, xmin, xmax, ymin, ymax, X, Y)
        xLen = xmax - xmin
        yLen = ymax - ymin
        If yLen > xLen Then
            xLen = yLen
        End If
        dmax = DispMaxS(KE1, KE2, tfdb)
        ratio = dmax / xLen
        AdjustRatio(ratio)
    End Sub

    ''' <summary>
    ''' Draws the rubber-band rectangle between the two mouse corners in pixels, whatever the drag
    ''' direction.
    ''' </summary>
    Public Sub DrawFocusRect(ByRef gr As Graphics)
        Dim rect As Rectangle
        Dim p1, p2 As Point
        ' The corners are sorted so the width and height come out non-negative.
        If Xmouse(1) <= Xmouse(2) Then
            p1.X = CInt(Xmouse(1))
            p2.X = CInt(Xmouse(2))
        Else
            p1.X = CInt(Xmouse(2))
            p2.X = CInt(Xmouse(1))
        End If
        If Ymouse(1) <= Ymouse(2) Then
            p1.Y = CInt(Ymouse(1))
            p2.Y = CInt(Ymouse(2))
        Else
            p1.Y = CInt(Ymouse(2))
            p2.Y = CInt(Ymouse(1))
        End If
        rect.X = p1.X
        rect.Y = p1.Y
        rect.Width = p2.X - p1.X
        rect.Height = p2.Y - p1.Y
        gr.DrawRectangle(Pens.DarkGray, rect)
    End Sub

    ''' <summary>
    ''' Writes aa at (xb, yb) in purple over four white copies shifted one pixel left, right, up and
    ''' down, which gives the text a white border on any background.
    ''' </summary>
    Public Sub DrawNodeVar(ByRef gr As Graphics, ByVal aa As String, ByVal xb As Single, ByVal yb As Single)
        Dim px, py As Single
        Dim fnt As New Font("ＭＳ ゴシック", 10.0F, FontStyle.Bold)
        px = xb - 1
        py = yb
        gr.DrawString(aa, fnt, Brushes.White, px, py)
        px = xb + 1
        gr.DrawString(aa, fnt, Brushes.White, px, py)
        px = xb
        py = yb - 1
        gr.DrawString(aa, fnt, Brushes.White, px, py)
        py = yb + 1
        gr.DrawString(aa, fnt, Brushes.White, px, py)
        ' The purple copy is drawn last so it sits on top of the white ones.
        gr.DrawString(aa, fnt, Brushes.Purple, xb, yb)
        fnt.Dispose()
    End Sub

    ''' <summary>
    ''' Sets Cfix from the two resolutions and XYscale so a model range of xmin to xmax by ymin to
    ''' ymax fits an area xlen by ylen pixels. icheck 1 lays model y along the screen width and
    ''' model x along the height.
    ''' </summary>
    Public Sub DrawScale(ByVal icheck As Integer, ByVal dpixb As Single, ByVal dpiyb As Single, ByVal xlen As Single, ByVal ylen As Single, ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, ByVal ymax As Single)
        ' Cfix below 1 divides the vertical scale by it; otherwise the horizontal scale is
        ' multiplied by it, so XYCalc can apply the same correction the other way.
        Cfix = dpiyb / dpixb
        Dim xr As Single = xmax - xmin
        Dim yr As Single = ymax - ymin
        Dim sx, sy As Single
        ' For Cfix = 1, an area 600 by 400 and a model 10 by 5 give sx = 60 and sy = 80, and the
        ' smaller, 60, is taken so both directions fit.
        Select Case icheck
            Case 0
                If Cfix < 1 Then
                    If xr <> 0 Then
                        sx = xlen / xr
                    End If
                    If yr <> 0 Then
                        sy = ylen / yr / Cfix
                    End If
                Else
                    If xr <> 0 Then
                        sx = Cfix * xlen / xr
                    End If
                    If yr <> 0 Then
                        sy = ylen / yr
                    End If
                End If
                ' A zero extent on one axis leaves that scale at 0, so the other scale is used;
                ' with both extents zero XYscale ends at 0.
                If xr = 0 Then
                    XYscale = sy
                    Return
                End If
                If yr = 0 Then
                    XYscale = sx
                    Return
                End If
                ' The smaller scale is taken so the model fits in both directions.
                If sy < sx Then
                    XYscale = sy
                    Return
                End If
                XYscale = sx
            ' Same steps with the model extents swapped, since model y runs along the screen width
            ' in this layout.
            Case 1
                If Cfix < 1 Then
                    If yr <> 0 Then
                        sx = xlen / yr
                    End If
                    If xr <> 0 Then
                        sy = ylen / xr / Cfix
                    End If
                Else
                    If yr <> 0 Then
                        sx = Cfix * xlen / yr
                    End If
                    If xr <> 0 Then
                        sy = ylen / xr
                    End If
                End If
                If yr = 0 Then
                    XYscale = sy
                    Return
                End If
                If xr = 0 Then
                    XYscale = sx
                    Return
                End If
                If sy < sx Then
                    XYscale = sy
                    Return
                End If
                XYscale = sx
        End Select
    End Sub

    ''' <summary>
    ''' Prepares a full 2D drawing: every element drawn, range 1 to Nelem, bounds and Kaxis from
    ''' AxisCheck and the shared-side flags from OutSideCheck.
    ''' </summary>
    Public Sub Elem2DPrep()
        ReDim KdrawElem(Nelem)
        KE1 = 1
        KE2 = Nelem
        KnumSize = 8
        Dim ie As Integer
        Dim xmax, ymax, ratio As Single
        ' KdrawElem has to be set first, because AxisCheck and OutSideCheck skip elements whose
        ' entry is 0.
        For ie = KE1 To KE2
            KdrawElem(ie) = 1
        Next
        ratio = 1.2F
        Kaxis = 0
        AxisCheck(Kaxis, 1, Nelem, ratio, XaxisMin, xmax, YaxisMin, ymax, X, Y)
        OutSideCheck()
    End Sub

    ''' <summary>
    ''' Sizes the 3D coordinate arrays to Npoint, marks every element drawn and zeroes Rlenmax and
    ''' DistFactor for the 3D view.
    ''' </summary>
    Public Sub Elem3DPrep()
        ReDim KdrawElem(Nelem)
        ReDim Xmodel(Npoint)
        ReDim Ymodel(Npoint)
        ReDim Zmodel(Npoint)
        ReDim Xscreen(Npoint)
        ReDim Yscreen(Npoint)
        ReDim Xview(Npoint)
        ReDim Yview(Npoint)
        ReDim Zview(Npoint)
        KE1 = 1
        KE2 = Nelem
        Dim ie As Integer
        For ie = KE1 To KE2
            KdrawElem(ie) = 1
        Next
        Rlenmax = 0
        DistFactor = 0
    End Sub

    ''' <summary>
    ''' Returns in ke the first element whose outline contains point (xb, yb), or 0. Each element is
    ''' cut into 8 triangles, each from two neighbouring nodes to the mean of the 8 nodes, and the
    ''' point is tested against each.
    ''' </summary>
    Public Sub ElemFA(ByRef ke As Integer, ByVal xb As Single, ByVal yb As Single)
        Dim ie, outside, iv, nxt, side, n1, n2 As Integer
        Dim area, tol, sumX, x1, x2, sumY, y1, y2 As Single
        Dim tx(3) As Single
        Dim ty(3) As Single
        ke = 0
        For ie = 1 To Nelem
            sumX = 0
            sumY = 0
            For side = 1 To 8
                XE(side) = X(NNelem(ie, side))
                YE(side) = Y(NNelem(ie, side))
                sumX += XE(side)
                sumY += YE(side)
            Next
            ' Slot 3 of the triangle is the mean of the 8 nodes, shared by all 8 triangles of the
            ' element.
            tx(3) = sumX / 8
            ty(3) = sumY / 8
            For side = 1 To 8
                Select Case side
                    Case 1
                        n1 = 1
                        n2 = 2
                    Case 2
                        n1 = 2
                        n2 = 3
                    Case 3
                        n1 = 3
                        n2 = 4
                    Case 4
                        n1 = 4
                        n2 = 5
                    Case 5
                        n1 = 5
                        n2 = 6
                    Case 6
                        n1 = 6
                        n2 = 7
                    Case 7
                        n1 = 7
                        n2 = 8
                    Case 8
                        n1 = 8
                        n2 = 1
                End Select
                tx(1) = XE(n1)
                ty(1) = YE(n1)
                tx(2) = XE(n2)
                ty(2) = YE(n2)
                outside = 0
                ' A point counts as inside a triangle when none of the three areas is negative,
                ' which holds for triangles whose nodes run counterclockwise.
                For iv = 1 To 3
                    x1 = tx(iv)
                    y1 = ty(iv)
                    nxt = iv + 1
                    If nxt > 3 Then
                        nxt = 1
                    End If
                    x2 = tx(nxt)
                    y2 = ty(nxt)
                    AreaCalc(area, x1, y1, x2, y2, xb, yb)
                    If area < 0 Then
                        outside = -1
                        Exit For
                    End If
                Next
                ' The first triangle that holds the point decides, so on a shared side the element
                ' with the lower number wins.
                If outside = 0 Then
                    ke = ie
                    Return
                End If
            Next
        Next
        ' The second pass still accepts signed areas down to -tol, a tenth of the element's first
        ' triangle, so points just outside an element's edge are also assigned to it.
        If ke = 0 Then
            For ie = 1 To Nelem
                sumX = 0
                sumY = 0
                For side = 1 To 8
                    XE(side) = X(NNelem(ie, side))
                    YE(side) = Y(NNelem(ie, side))
                    sumX += XE(side)
                    sumY += YE(side)
                Next
                sumX /= 8
                sumY /= 8
                AreaCalc(area, XE(1), YE(1), XE(2), YE(2), sumX, sumY)
                ' For a first triangle with AreaCalc value 4, tol is 0.4, so areas down to -0.4
                ' still count as inside.
                tol = 0.1 * area
                tx(3) = sumX
                ty(3) = sumY
                For side = 1 To 8
                    Select Case side
                        Case 1
                            n1 = 1
                            n2 = 2
                        Case 2
                            n1 = 2
                            n2 = 3
                        Case 3
                            n1 = 3
                            n2 = 4
                        Case 4
                            n1 = 4
                            n2 = 5
                        Case 5
                            n1 = 5
                            n2 = 6
                        Case 6
                            n1 = 6
                            n2 = 7
                        Case 7
                            n1 = 7
                            n2 = 8
                        Case 8
                            n1 = 8
                            n2 = 1
                    End Select
                    tx(1) = XE(n1)
                    ty(1) = YE(n1)
                    tx(2) = XE(n2)
                    ty(2) = YE(n2)
                    outside = 0
                    For iv = 1 To 3
                        x1 = tx(iv)
                        y1 = ty(iv)
                        nxt = iv + 1
                        If nxt > 3 Then
                            nxt = 1
                        End If
                        x2 = tx(nxt)
                        y2 = ty(nxt)
                        AreaCalc(area, x1, y1, x2, y2, xb, yb)
                        If area < -tol Then
                            outside = -1
                            Exit For
                        End If
                    Next
                    If outside = 0 Then
                        ke = ie
                        Return
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps drawn only those drawn elements whose 8 nodes all lie in the mouse rectangle in the
    ''' xsb, ysb frame, and returns the lowest and highest such element numbers in k1 and k2. When
    ''' none is found k1 and k2 return 0 and KdrawElem is put back as it was.
    ''' </summary>
    Public Sub ElemSearch(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xsb() As Single, ByRef ysb() As Single)
        Dim kmin, kmax As Integer
        Dim found, ie, j, node As Integer
        Dim dv, du, dw As Single
        ' The copy lets an empty selection restore the earlier drawing set.
        Dim saved(Nelem) As Integer
        found = 0
        For ie = 1 To Nelem
            saved(ie) = KdrawElem(ie)
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    du = xsb(node) - Xmouse(1)
                    dv = xsb(node) - Xmouse(2)
                    ' The test takes Xmouse(1) as the left edge and Ymouse(2) as the lower edge,
                    ' so the corners must come in that order.
                    If du >= 0 And dv <= 0 Then
                        dw = ysb(node) - Ymouse(2)
                        dv = ysb(node) - Ymouse(1)
                        If dw >= 0 And dv <= 0 Then
                            ' Only reaching node 8 without leaving the rectangle keeps the
                            ' element.
                            If j = 8 Then
                                KdrawElem(ie) = 1
                                If found = 0 Then
                                    found = 1
                                    kmin = ie
                                    kmax = ie
                                ElseIf ie < kmin Then
                                    kmin = ie
                                ElseIf ie > kmax Then
                                    kmax = ie
                                End If
                            End If
                        Else
                            ' One node outside is enough to hide the element and stop testing its
                            ' other nodes.
                            KdrawElem(ie) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(ie) = 0
                        Exit For
                    End If
                Next
            End If
        Next
        k1 = kmin
        k2 = kmax
        ' kmin is never set when nothing is found, so it is still 0.
        If k1 = 0 Then
            For ie = 1 To Nelem
                KdrawElem(ie) = saved(ie)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same selection as ElemSearch, but the y test follows Kaxis, since MouseCalc2 swaps which
    ''' mouse value maps to model y when the axes are exchanged.
    ''' </summary>
    Public Sub ElemSearch2(ByRef k1 As Integer, ByRef k2 As Integer, ByRef xmb() As Single, ByRef ymb() As Single)
        Dim kmax, kmin As Integer
        Dim node, found, ie, j As Integer
        Dim du, dv As Single
        Dim saved(Nelem) As Integer
        found = 0
        For ie = 1 To Nelem
            saved(ie) = KdrawElem(ie)
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    du = xmb(node) - Xmouse(1)
                    dv = xmb(node) - Xmouse(2)
                    If du >= 0 And dv <= 0 Then
                        ' For Kaxis = 0 model y runs up the screen, so the lower y limit is
                        ' Ymouse(2); otherwise Ymouse(1) is the lower limit.
                        If Kaxis = 0 Then
                            du = ymb(node) - Ymouse(2)
                            dv = ymb(node) - Ymouse(1)
                        Else
                            du = ymb(node) - Ymouse(1)
                            dv = ymb(node) - Ymouse(2)
                        End If
                        If du >= 0 And dv <= 0 Then
                            If j = 8 Then
                                KdrawElem(ie) = 1
                                If found = 0 Then
                                    found = 1
                                    kmin = ie
                                    kmax = ie
                                ElseIf ie < kmin Then
                                    kmin = ie
                                ElseIf ie > kmax Then
                                    kmax = ie
                                End If
                            End If
                        Else
                            KdrawElem(ie) = 0
                            Exit For
                        End If
                    Else
                        KdrawElem(ie) = 0
                        Exit For
                    End If
                Next
            End If
        Next
        k1 = kmin
        k2 = kmax
        If k1 = 0 Then
            For ie = 1 To Nelem
                KdrawElem(ie) = saved(ie)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Flags the outer sides of drawn elements k1 to k2 whose three nodes all lie in the mouse
    ''' rectangle, using model X and Y, and returns their count in nb. Flags of all elements are
    ''' cleared first.
    ''' </summary>
    Public Sub ElemSearch3(ByVal k1 As Integer, ByVal k2 As Integer, ByRef nb As Integer)
        Dim node, ie, side, j, iv As Integer
        Dim du, dv As Single
        Dim sn(3) As Integer
        nb = 0
        For ie = 1 To Nelem
            For side = 1 To 4
                KAppSide(ie, side) = 0
            Next
        Next
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For side = 1 To 4
                    ' Only sides not shared with another element, as marked by OutSideCheck, are
                    ' tested, so OutSideCheck must run before this.
                    If KEInside(ie, side) = 0 Then
                        ' Side s runs from corner 2s - 1 over midside 2s to the next corner; for
                        ' side 4 that is nodes 7, 8 and, after wrapping, 1.
                        j = 2 * side - 1
                        sn(1) = NNelem(ie, j)
                        sn(2) = NNelem(ie, j + 1)
                        j = j + 2
                        If j > 8 Then
                            j = 1
                        End If
                        sn(3) = NNelem(ie, j)
                        For iv = 1 To 3
                            node = sn(iv)
                            du = X(node) - Xmouse(1)
                            dv = X(node) - Xmouse(2)
                            If Not (du >= 0 And dv <= 0) Then
                                Exit For
                            End If
                            If Kaxis = 0 Then
                                du = Y(node) - Ymouse(2)
                                dv = Y(node) - Ymouse(1)
                            Else
                                du = Y(node) - Ymouse(1)
                                dv = Y(node) - Ymouse(2)
                            End If
                            If Not (du >= 0 And dv <= 0) Then
                                Exit For
                            End If
                            ' Reaching the third node means all three passed.
                            If iv = 3 Then
                                KAppSide(ie, side) = 1
                                nb += 1
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows errMsg 1 to num in one message box, one per line; kind above 0 adds a line saying the
    ''' check was stopped.
    ''' </summary>
    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)
        Dim msg As String
        msg = ""
        Dim i As Integer
        For i = 1 To num
            msg = msg & abuf(i) & vbCrLf
        Next
        If kind > 0 Then
            msg &= "データチェックを打切りました！！"
        End If
        MsgBox(msg, MsgBoxStyle.OkOnly, "データエラー")
    End Sub

    ''' <summary>
    ''' Cuts fxx at its first dot: "a.b.dat" gives "a", and a name without a dot is returned whole.
    ''' </summary>
    Public Sub FileName(ByVal fxx As String, ByRef fxb As String)
        Dim pos As Integer = InStr(fxx, ".")
        If pos > 0 Then
            fxb = Left(fxx, pos - 1)
            Return
        End If
        fxb = fxx
    End Sub

    ''' <summary>
    ''' Opens dlg on the name fxx with the data-file filter and gives the chosen name, or "" when
    ''' the dialog is cancelled: the caller's FileOk handler sets KfileOK = 1.
    ''' </summary>
    Public Function FileAsk(ByVal dlg As FileDialog, ByVal fxx As String) As String
        KfileOK = 0
        dlg.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        ' FilterIndex counts from 1, so 2 selects the *.dat entry.
        dlg.FilterIndex = 2
        dlg.FileName = fxx
        dlg.ShowDialog()
        If KfileOK > 0 Then Return dlg.FileName
        Return ""
    End Function

    ''' <summary>
    ''' Same merge for nodal loads: each nonzero component of a later record replaces the first
    ''' record's value. Zero later components are dropped along with their record.
    ''' </summary>
    Public Sub ForceDupCheck(ByRef nd As Integer)
        Dim i, k, j, n As Integer
        Dim dup(Nforce) As Integer
        nd = 0
        For i = 1 To Nforce - 1
            If dup(i) = 0 Then
                For j = i + 1 To Nforce
                    If KPforce(i) = KPforce(j) Then
                        nd += 1
                        dup(j) = -1
                        ' Example: records (5, 0) and (0, 3) for one node merge to (5, 3); a later
                        ' (7, 0) then gives (7, 3).
                        For k = 1 To Ndim
                            If Force(j, k) <> 0 Then
                                Force(i, k) = Force(j, k)
                            End If
                        Next
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            ' The old records are copied aside because ReDim below clears KPforce and Force.
            Dim kpB(Nforce) As Integer
            Dim forceB(Nforce, Ndim) As Single
            For i = 1 To Nforce
                kpB(i) = KPforce(i)
                For k = 1 To Ndim
                    forceB(i, k) = Force(i, k)
                Next
            Next
            n = Nforce - nd
            ReDim KPforce(n)
            ReDim Force(n, Ndim)
            n = 0
            For i = 1 To Nforce
                If dup(i) = 0 Then
                    n += 1
                    KPforce(n) = kpB(i)
                    For k = 1 To Ndim
                        Force(n, k) = forceB(i, k)
                    Next
                End If
            Next
            Nforceb = n
            Nforce = n
        End If
    End Sub

    ''' <summary>
    ''' Merges surface-load records that share column 1, their first node, or for Ntype 3 their
    ''' element, into the first of them, and removes the later ones; nd returns how many were
    ''' removed. Records whose other two nodes differ still count as the same record here.
    ''' </summary>
    Public Sub HLoadDupCheck(ByRef nd As Integer)
        Dim i, j, k, n As Integer
        Dim dup(Nsurf) As Integer
        nd = 0
        For i = 1 To Nsurf - 1
            If dup(i) = 0 Then
                For j = i + 1 To Nsurf
                    If KPsurf(i, 1) = KPsurf(j, 1) Then
                        nd += 1
                        dup(j) = -1
                        ' For Ntype 3 a later normal value always replaces the first; for the
                        ' others only nonzero later values replace.
                        If Ntype = 3 Then
                            Pnorm(i) = Pnorm(j)
                        Else
                            If Pnorm(j) <> 0 Then
                                Pnorm(i) = Pnorm(j)
                            End If
                            If Ptang(j) <> 0 Then
                                Ptang(i) = Ptang(j)
                            End If
                        End If
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            Dim kpB(Nsurf, 3) As Integer
            Dim pnormB(Nsurf) As Single
            Dim ptangB(Nsurf) As Single
            For i = 1 To Nsurf
                For k = 1 To 3
                    kpB(i, k) = KPsurf(i, k)
                Next
                pnormB(i) = Pnorm(i)
                ptangB(i) = Ptang(i)
            Next
            n = Nsurf - nd
            ReDim KPsurf(n, 3)
            ReDim Pnorm(n)
            ReDim Ptang(n)
            n = 0
            For i = 1 To Nsurf
                If dup(i) = 0 Then
                    n += 1
                    For k = 1 To 3
                        KPsurf(n, k) = kpB(i, k)
                    Next
                    Pnorm(n) = pnormB(i)
                    Ptang(n) = ptangB(i)
                End If
            Next
            Nsurfb = n
            Nsurf = n
        End If
    End Sub

    ''' <summary>
    ''' Applies TransMat to points 1 to nb in place: each point becomes TransMat rows 1 to 3 times
    ''' (x, y, z), plus column 4 of that row as a shift.
    ''' </summary>
    Public Sub ModelTrans(ByVal nb As Integer, ByRef xbuf() As Single, ByRef ybuf() As Single, ByRef zbuf() As Single)
        Dim i, j, r As Integer
        Dim sum As Single
        Dim v(3) As Single
        For i = 1 To nb
            ' The point is copied first so the new x doesn't feed the rows for y and z.
            v(1) = xbuf(i)
            v(2) = ybuf(i)
            v(3) = zbuf(i)
            For r = 1 To 3
                sum = 0
                For j = 1 To 3
                    sum += TransMat(r, j) * v(j)
                Next
                sum += TransMat(r, 4)
                Select Case r
                    Case 1
                        xbuf(i) = sum
                    Case 2
                        ybuf(i) = sum
                    Case 3
                        zbuf(i) = sum
                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sizes every model array to the current counts, Ndim and Mprop, in the shapes DfileInputU
    ''' gives them. Rows and columns that the old and new sizes share keep their values, and new
    ''' ones are zero. The ...b counts are set equal to the counts.
    ''' </summary>
    Public Sub ModelResize()
        ReDim Preserve NumMat(Nelem)
        ReDim Preserve X(Npoint)
        ReDim Preserve Y(Npoint)
        ReDim Preserve Nrest(Nbound)
        ReDim Preserve KPforce(Nforce)
        ReDim Preserve XFA(NforceA)
        ReDim Preserve YFA(NforceA)
        ReDim Preserve Pnorm(Nsurf)
        ReDim Preserve Ptang(Nsurf)
        ReDim Preserve Nsrest(Nslope)
        ReDim Preserve SAngle(Nslope)
        Resize2(NNelem, Nelem, 8)
        Resize2(Jdirect, Nbound, Ndim)
        Resize2(Vdirect, Nbound, Ndim)
        Resize2(DataMat, Nmat, Mprop)
        Resize2(Force, Nforce, Ndim)
        Resize2(ForceA, NforceA, Ndim)
        Resize2(KPsurf, Nsurf, 3)
        Resize2(KPspring, Nspring, 2)
        Resize2(Cspring, Nspring, 3)
        Resize2(Fspring, Nspring, 3)
        Nboundb = Nbound
        Nforceb = Nforce
        Nsurfb = Nsurf
        Nspringb = Nspring
        Nslopeb = Nslope
    End Sub

    ''' <summary>
    ''' Turns a pixel position (xa, ya) into model coordinates (xb, yb), the inverse of XYCalc and
    ''' XYCalc2. With Cfix = 1, Kaxis = 0, XYscale 60, Xlower 50 and XaxisMin 0, xa = 170 gives xb =
    ''' 2.
    ''' </summary>
    Public Sub MouseCalc(ByVal xa As Single, ByRef xb As Single, ByVal ya As Single, ByRef yb As Single)
        ' The division or multiplication by Cfix undoes the one DrawScale and XYCalc apply to that
        ' axis.
        If Cfix < 1 Then
            If Kaxis = 0 Then
                xb = (xa - Xlower) / XYscale + XaxisMin
                yb = (Yupper - ya) / XYscale / Cfix + YaxisMin
                Return
            End If
            ' For Kaxis other than 0 the screen height carries model x and the screen width model
            ' y, as in XYCalc2 with icheck 1.
            xb = (ya - Ylower) / XYscale / Cfix + XaxisMin
            yb = (xa - Xlower) / XYscale + YaxisMin
            Return
        End If
        If Kaxis = 0 Then
            xb = Cfix * (xa - Xlower) / XYscale + XaxisMin
            yb = (Yupper - ya) / XYscale + YaxisMin
            Return
        End If
        xb = (ya - Ylower) / XYscale + XaxisMin
        yb = Cfix * (xa - Xlower) / XYscale + YaxisMin
    End Sub

    ''' <summary>
    ''' Converts both rectangle corners from pixels to model coordinates in place, with the same
    ''' formulas as MouseCalc. Because screen y grows downward, a drag from upper left to lower
    ''' right with Kaxis = 0 gives Ymouse(1) above Ymouse(2) in model terms, the order ElemSearch2
    ''' and PointSearch test.
    ''' </summary>
    Public Sub MouseCalc2()
        Dim i As Integer
        For i = 1 To 2
            Dim xa As Single = Xmouse(i)
            Dim xc As Single
            Dim ya As Single = Ymouse(i)
            Dim yc As Single
            If Cfix < 1 Then
                If Kaxis = 0 Then
                    xc = (xa - Xlower) / XYscale + XaxisMin
                    yc = (Yupper - ya) / XYscale / Cfix + YaxisMin
                Else
                    xc = (ya - Ylower) / XYscale / Cfix + XaxisMin
                    yc = (xa - Xlower) / XYscale + YaxisMin
                End If
            ElseIf Kaxis = 0 Then
                xc = Cfix * (xa - Xlower) / XYscale + XaxisMin
                yc = (Yupper - ya) / XYscale + YaxisMin
            Else
                xc = (ya - Ylower) / XYscale + XaxisMin
                yc = Cfix * (xa - Xlower) / XYscale + YaxisMin
            End If
            ' The corners are replaced, so calling this twice would convert already converted
            ' values.
            Xmouse(i) = xc
            Ymouse(i) = yc
        Next
    End Sub

    ''' <summary>
    ''' Returns in kx the first drawn element in k1 to k2 whose outline holds the model point (xb,
    ''' yb), or 0. The point must be on the left of, or on, each of the 8 edges, which matches the
    ''' outline for convex outlines with nodes running counterclockwise.
    ''' </summary>
    Public Sub MouseElemSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kx As Integer, ByVal xb As Single, ByVal yb As Single)
        kx = 0
        Dim node, outside, ie, j As Integer
        Dim area As Single
        Dim prevX, curX, prevY, curY As Single
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                outside = 0
                ' Starting from node 8 makes the first edge the one from node 8 to node 1.
                node = NNelem(ie, 8)
                curX = X(node)
                curY = Y(node)
                For j = 1 To 8
                    prevX = curX
                    prevY = curY
                    node = NNelem(ie, j)
                    curX = X(node)
                    curY = Y(node)
                    AreaCalc(area, prevX, prevY, curX, curY, xb, yb)
                    If area < 0 Then
                        outside = -1
                        Exit For
                    End If
                Next
                If outside = 0 Then
                    kx = ie
                    Return
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns in kp the node of a drawn element nearest to (xb, yb) in the xmb, ymb frame, or 0
    ''' when no element is drawn. Squared distances are compared, and on a tie the node found first
    ''' is kept.
    ''' </summary>
    Public Sub MousePointSearch(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single, ByRef xmb() As Single, ByRef ymb() As Single)
        Dim node, ie, j As Integer
        Dim du, dv, dist, minDist As Single
        ' Nodes shared by several elements are measured once.
        Dim done(Npoint) As Integer
        kp = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If done(node) = 0 Then
                        done(node) = 1
                        du = xmb(node) - xb
                        dv = ymb(node) - yb
                        dist = du * du + dv * dv
                        ' kp = 0 marks that minDist has no value yet, so the first node always
                        ' sets it.
                        If kp = 0 Or dist < minDist Then
                            kp = node
                            minDist = dist
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same search as MousePointSearch, but node positions are the 3D screen coordinates passed
    ''' through XYCalc2, so xb and yb are pixels.
    ''' </summary>
    Public Sub MousePointSearch2(ByVal k1 As Integer, ByVal k2 As Integer, ByRef kp As Integer, ByVal xb As Single, ByVal yb As Single)
        Dim node, ie, j As Integer
        Dim du, dv, dist, minDist, sx, sy As Single
        Dim done(Npoint) As Integer
        kp = 0
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If done(node) = 0 Then
                        done(node) = 1
                        sx = Xscreen(node)
                        sy = Yscreen(node)
                        XYCalc2(0, sx, sy)
                        du = sx - xb
                        dv = sy - yb
                        dist = du * du + dv * dv
                        If kp = 0 Or dist < minDist Then
                            kp = node
                            minDist = dist
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets ic to 1 when segment (i1, i2) and segment (j1, j2) join the same two nodes in either
    ''' direction: (3, 7) against (7, 3) gives 1, against (3, 8) gives 0.
    ''' </summary>
    Public Sub NumCheck(ByRef ic As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef j1 As Integer, ByRef j2 As Integer)
        ic = 0
        If i1 = j1 Then
            If i2 = j2 Then
                ic = 1
                Return
            End If
        ElseIf i1 = j2 AndAlso i2 = j1 Then
            ic = 1
        End If
    End Sub

    ''' <summary>
    ''' Flags a side of a drawn element as inside when its midside node, position 2 * side, also
    ''' appears as a midside node of another drawn element.
    ''' </summary>
    Public Sub OutSideCheck()
        ' ReDim clears the earlier flags, so sides of elements hidden since the last call are
        ' reset.
        ReDim KEInside(Nelem, 4)
        Dim n1, ie, je, side, n2, side2 As Integer
        For ie = 1 To Nelem - 1
            If KdrawElem(ie) > 0 Then
                For side = 1 To 4
                    n1 = NNelem(ie, 2 * side)
                    For je = ie + 1 To Nelem
                        If KdrawElem(je) > 0 Then
                            For side2 = 1 To 4
                                n2 = NNelem(je, 2 * side2)
                                ' Both elements get the flag, so each pair of elements is compared
                                ' only once.
                                If n1 = n2 Then
                                    KEInside(ie, side) = 1
                                    KEInside(je, side2) = 1
                                End If
                            Next
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads five lines of FEM2Menu.tmp: Koption 1 to 3, Kscreen and KcomSide. Val gives 0 for text
    ''' that isn't a number, and any exception is swallowed, so a missing file leaves the old values
    ''' and a short file keeps what was read before the failure.
    ''' </summary>
    Public Sub OptFileIn()
        Dim fname As String = DirOpen & "\FEM2Menu.tmp"
        Try
            Dim i As Integer
            Dim sr As New System.IO.StreamReader(fname)
            For i = 1 To 3
                Koption(i) = CInt(Val(sr.ReadLine()))
            Next
            Kscreen = CInt(Val(sr.ReadLine()))
            KcomSide = CInt(Val(sr.ReadLine()))
            sr.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the five values in the order OptFileIn reads them.
    ''' </summary>
    Public Sub OptFileOut()
        Dim fname As String = DirOpen & "\FEM2Menu.tmp"
        Dim i As Integer
        Dim sw As New System.IO.StreamWriter(fname)
        For i = 1 To 3
            sw.WriteLine(Koption(i))
        Next
        sw.WriteLine(Kscreen)
        sw.WriteLine(KcomSide)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Fills the polygon of Xdraw and Ydraw points 1 to ncount in colorx, and outlines it in black
    ''' when kind is above 0.
    ''' </summary>
    Public Sub PaintExe(ByRef gr As Graphics, ByVal ncount As Integer, ByVal colorx As Color, ByVal kind As Integer)
        Dim i As Integer
        ' Points go to slots 0 to ncount - 1; since Xdraw and Ydraw end at index 8, ncount can be
        ' at most 8.
        Dim pts(ncount - 1) As Point
        Dim br As New SolidBrush(colorx)
        For i = 1 To ncount
            ' CInt rounds halves to even, so 2.5 would give 2; adding 0.001 makes it 3, and exact
            ' halves always round up.
            pts(i - 1).X = CInt(Xdraw(i) + 0.001)
            pts(i - 1).Y = CInt(Ydraw(i) + 0.001)
        Next
        gr.FillPolygon(br, pts)
        If kind > 0 Then
            gr.DrawPolygon(Pens.Black, pts)
        End If
        br.Dispose()
    End Sub

    ''' <summary>
    ''' Projects the view coordinates of nodes of drawn elements k1 to k2 onto the screen plane,
    ''' once per node: each coordinate is scaled by rlenscreen over the node's depth, with y
    ''' measured from Eyeh.
    ''' </summary>
    Public Sub PerspecCalc(ByVal k1 As Integer, ByVal k2 As Integer, ByVal rlenscreen As Single, ByRef xvbuf() As Single, ByRef yvbuf() As Single, ByRef zvbuf() As Single, ByRef xsbuf() As Single, ByRef ysbuf() As Single)
        Dim node, ie, j As Integer
        Dim factor As Single
        Dim done(Npoint) As Integer
        For ie = k1 To k2
            If KdrawElem(ie) > 0 Then
                For j = 1 To 8
                    node = NNelem(ie, j)
                    If done(node) = 0 Then
                        ' rlenscreen 500, depth 1000, x 40 and y 30 with Eyeh 10 give screen x 20
                        ' and y 10; a depth of 0 divides by zero.
                        factor = rlenscreen / zvbuf(node)
                        xsbuf(node) = factor * xvbuf(node)
                        ysbuf(node) = factor * (yvbuf(node) - Eyeh)
                        done(node) = 1
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Flags in KAppPoint the nodes inside the model rectangle held in Xmouse and Ymouse and counts
    ''' them in nb; all nodes are tested, drawn or not, and the y test follows Kaxis as in
    ''' ElemSearch2.
    ''' </summary>
    Public Sub PointSearch(ByRef nb As Integer)
        nb = 0
        Dim i As Integer
        Dim du, dv As Single
        For i = 1 To Npoint
            KAppPoint(i) = 0
            du = X(i) - Xmouse(1)
            dv = X(i) - Xmouse(2)
            If du >= 0 And dv <= 0 Then
                If Kaxis = 0 Then
                    du = Y(i) - Ymouse(2)
                    dv = Y(i) - Ymouse(1)
                Else
                    du = Y(i) - Ymouse(1)
                    dv = Y(i) - Ymouse(2)
                End If
                If du >= 0 And dv <= 0 Then
                    KAppPoint(i) = 1
                    nb += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns a mouse drag into an angle of 3 units per 50 pixels of drag length, signed by its
    ''' direction. Kinds 1 and 3 accept drags down-right or up-left, kinds 2 and 4 down-left or
    ''' up-right, with opposite signs; any other drag or kind leaves sign at 0 and theta at 0.
    ''' </summary>
    Public Sub RotateCalc(ByVal kind As Integer, ByRef theta As Single)
        Dim mx As Integer = CInt(Xmouse(2) - Xmouse(1))
        Dim my As Integer = CInt(Ymouse(2) - Ymouse(1))
        Dim sign As Integer
        Dim dist As Single
        ' A horizontal movement of 0 counts with the leftward drags; setting kind to 0 only marks
        ' a rejected drag, since kind is passed by value.
        Select Case kind
            Case 1
                If mx > 0 Then
                    If my >= 0 Then
                        sign = -1
                    Else
                        kind = 0
                    End If
                ElseIf my >= 0 Then
                    kind = 0
                Else
                    sign = 1
                End If
            Case 2
                If mx > 0 Then
                    If my >= 0 Then
                        kind = 0
                    Else
                        sign = -1
                    End If
                ElseIf my >= 0 Then
                    sign = 1
                Else
                    kind = 0
                End If
            Case 3
                If mx > 0 Then
                    If my >= 0 Then
                        sign = 1
                    Else
                        kind = 0
                    End If
                ElseIf my >= 0 Then
                    kind = 0
                Else
                    sign = -1
                End If
            Case 4
                If mx > 0 Then
                    If my >= 0 Then
                        kind = 0
                    Else
                        sign = 1
                    End If
                ElseIf my >= 0 Then
                    sign = -1
                Else
                    kind = 0
                End If
        End Select
        dist = Math.Sqrt(mx * mx + my * my)
        ' A drag of (30, 40) has length 50, so theta is -3 for kind 1 and 3 for kind 3.
        theta = sign * 3.0 * dist / 50.0
    End Sub

    ''' <summary>
    ''' ReDim Preserve can't change the first dimension, so the shared part is copied into a new
    ''' array of n + 1 by m + 1.
    ''' </summary>
    Private Sub Resize2(Of T)(ByRef a(,) As T, ByVal n As Integer, ByVal m As Integer)
        Dim b(n, m) As T
        Dim i, j As Integer
        ' When a is Nothing the new array stays all zeros.
        If a IsNot Nothing Then
            ' Only indices inside both the old and the new bounds are copied.
            For i = 0 To Math.Min(n, a.GetUpperBound(0))
                For j = 0 To Math.Min(m, a.GetUpperBound(1))
                    b(i, j) = a(i, j)
                Next
            Next
        End If
        a = b
    End Sub

    ''' <summary>
    ''' Finds the power of ten for rounding at step zb: kind 0 and nb digits left of the point for a
    ''' step of 1 or more, kind 1 and nb decimals for a smaller one. zb = 350 gives kind 0, nb 2; zb
    ''' = 0.02 gives kind 1, nb 2.
    ''' </summary>
    Public Sub RoundPrep(ByRef kind As Integer, ByRef nb As Integer, ByVal zb As Single)
        Dim v As Single = zb
        nb = 0
        ' CInt rounds, so 350 stops at 3.5, which rounds to 4 and is below 10.
        If CInt(Int(v)) > 0 Then
            kind = 0
            Do Until CInt(v) < 10
                nb += 1
                v = v * 0.1
            Loop
        Else
            ' Multiplies by 10 until the value rounds to a positive integer: 0.02 becomes 0.2 and
            ' then 2, so nb = 2.
            kind = 1
            Do Until CInt(v) > 0
                nb += 1
                v *= 10
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Rounds zb to a multiple of 10 to the nb for kind 0, or to nb decimals for kind 1, as
    ''' RoundPrep set them. Kind 0 with nb 2 turns 1234 into 1200; kind 1 with nb 2 turns 3.14159
    ''' into about 3.14.
    ''' </summary>
    Public Sub RoundTreat(ByVal kind As Integer, ByVal nb As Integer, ByRef zb As Single)
        Dim iv As Integer
        If kind = 0 Then
            ' The CSng before CInt rounds the double product back to single precision before it is
            ' rounded.
            iv = CInt(CSng(zb * 10.0 ^ (-nb)))
            zb = iv * 10.0 ^ nb
            Return
        End If
        iv = CInt(CSng(zb * 10.0 ^ nb))
        zb = iv * 10.0 ^ (-nb)
    End Sub

    ''' <summary>
    ''' Finds the first element where n1 is a corner, n2 the next midside node and n3 the corner
    ''' after it, in element order. kh returns the element or 0, and js the even position of n2; the
    ''' reversed order n3, n2, n1 is not matched.
    ''' </summary>
    Private Sub SideSearch(ByRef kh As Integer, ByRef js As Integer, ByVal n1 As Integer, ByVal n2 As Integer, ByVal n3 As Integer)
        kh = 0
        Dim ie, j, k, endNode, midNode As Integer
        For ie = 1 To Nelem
            For j = 1 To 7 Step 2
                If NNelem(ie, j) = n1 Then
                    midNode = NNelem(ie, j + 1)
                    ' The corner after position 7 is position 1, so side 4 wraps round.
                    If j < 7 Then
                        k = j + 2
                    Else
                        k = 1
                    End If
                    endNode = NNelem(ie, k)
                    If midNode = n2 And endNode = n3 Then
                        kh = ie
                        js = j + 1
                        Exit For
                    End If
                End If
            Next
            If kh > 0 Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Merges slope restraints on the same node into the first record, with the last later angle
    ''' winding up in it, and removes the later records; nd returns how many were removed.
    ''' </summary>
    Public Sub SlopeDupCheck(ByRef nd As Integer)
        Dim i, j, n As Integer
        Dim dup(Nslope) As Integer
        nd = 0
        For i = 1 To Nslope - 1
            If dup(i) = 0 Then
                For j = i + 1 To Nslope
                    If Nsrest(i) = Nsrest(j) Then
                        nd += 1
                        dup(j) = -1
                        SAngle(i) = SAngle(j)
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            Dim nsrestB(Nslope) As Integer
            Dim angleB(Nslope) As Single
            For i = 1 To Nslope
                nsrestB(i) = Nsrest(i)
                angleB(i) = SAngle(i)
            Next
            n = Nslope - nd
            ReDim Nsrest(n)
            ReDim SAngle(n)
            n = 0
            For i = 1 To Nslope
                If dup(i) = 0 Then
                    n += 1
                    Nsrest(n) = nsrestB(i)
                    SAngle(n) = angleB(i)
                End If
            Next
            Nslopeb = n
            Nslope = n
        End If
    End Sub

    ''' <summary>
    ''' For springs between two nodes, clears constants and force values 2 to Ndim, leaving only
    ''' component 1.
    ''' </summary>
    Public Sub SpringCheck2()
        Dim i, k As Integer
        For i = 1 To Nspring
            If KPspring(i, 2) > 0 Then
                For k = 2 To Ndim
                    Cspring(i, k) = 0
                    Fspring(i, k) = 0
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Merges springs whose first node matches into the first of them and removes the later ones;
    ''' nd returns how many. A nonzero later constant brings its force value with it; the second
    ''' node of the first record is kept.
    ''' </summary>
    Public Sub SpringDupCheck(ByRef nd As Integer)
        Dim i, j, k, n As Integer
        Dim dup(Nspring) As Integer
        nd = 0
        For i = 1 To Nspring - 1
            If dup(i) = 0 Then
                For j = i + 1 To Nspring
                    If KPspring(i, 1) = KPspring(j, 1) Then
                        nd += 1
                        dup(j) = -1
                        For k = 1 To Ndim
                            If Cspring(j, k) <> 0 Then
                                Cspring(i, k) = Cspring(j, k)
                                Fspring(i, k) = Fspring(j, k)
                            End If
                        Next
                    End If
                Next
            End If
        Next
        If nd > 0 Then
            Dim kpB(Nspring, 2) As Integer
            ' Backups have the same three columns as Cspring and Fspring; only Ndim of them are
            ' copied.
            Dim cB(Nspring, 3) As Single
            Dim fB(Nspring, 3) As Single
            For i = 1 To Nspring
                For k = 1 To 2
                    kpB(i, k) = KPspring(i, k)
                Next
                For k = 1 To Ndim
                    cB(i, k) = Cspring(i, k)
                    fB(i, k) = Fspring(i, k)
                Next
            Next
            n = Nspring - nd
            ReDim KPspring(n, 2)
            ReDim Cspring(n, 3)
            ReDim Fspring(n, 3)
            n = 0
            For i = 1 To Nspring
                If dup(i) = 0 Then
                    n += 1
                    For k = 1 To 2
                        KPspring(n, k) = kpB(i, k)
                    Next
                    For k = 1 To Ndim
                        Cspring(n, k) = cB(i, k)
                        Fspring(n, k) = fB(i, k)
                    Next
                End If
            Next
            Nspringb = n
            Nspring = n
        End If
    End Sub

    ''' <summary>
    ''' With ktim = 0 starts the clock by storing now in Timst; with ktim above 0 formats the whole
    ''' seconds since then. 3725 seconds give " 1h 2min 5s", since Str puts a blank before each
    ''' number.
    ''' </summary>
    Public Sub TimCal(ByVal ktim As Integer, ByRef timn As String)
        Dim tnow As DateTime = Now
        If ktim > 0 Then
            Dim hh, mm As Single
            ' DateDiff counts whole second boundaries between the two times; the week arguments
            ' don't affect seconds.
            Dim ss As Single = DateDiff(DateInterval.Second, Timst, tnow, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            hh = Int(ss / 3600)
            ss -= hh * 3600
            mm = Int(ss / 60)
            ss = Int(ss - mm * 60)
            timn = Str(hh) & "h" & Str(mm) & "min" & Str(ss) & "s"
            Return
        End If
        Timst = tnow
    End Sub

    ''' <summary>
    ''' Replaces tr2buf by tr2buf times tr1buf, both 4 by 4 from index 1. The copy in work is needed
    ''' because tr2buf is overwritten while its rows are still being read.
    ''' </summary>
    Public Sub TmatMulti(ByRef tr1buf(,) As Single, ByRef tr2buf(,) As Single)
        Dim i, j, k As Integer
        Dim sum As Single
        Dim work(4, 4) As Single
        For i = 1 To 4
            For j = 1 To 4
                work(i, j) = tr2buf(i, j)
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                sum = 0
                For k = 1 To 4
                    sum += work(i, k) * tr1buf(k, j)
                Next
                tr2buf(i, j) = sum
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds in trbuf the product Rx times Ry times Rz of rotations about x, y and z by the three
    ''' angles. ModelTrans multiplies a point by it from the left, so the z rotation acts first,
    ''' then y, then x.
    ''' </summary>
    Public Sub TmatrixCalD(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)
        Dim i, j, k As Integer
        Dim work, sn, rx, ry, rz As Single
        Dim unit(4, 4) As Single
        Dim rotX(4, 4) As Single
        Dim rotY(4, 4) As Single
        Dim rotZ(4, 4) As Single
        ' The angles are scaled by this factor before Math.Cos and Math.Sin, which take radians.
        work = 0.017453294F
        rx = xr * work
        ry = yr * work
        rz = zr * work
        For i = 1 To 4
            unit(i, i) = 1
        Next
        work = Math.Cos(rx)
        sn = Math.Sin(rx)
        rotX(1, 1) = 1
        rotX(2, 2) = work
        rotX(2, 3) = -sn
        rotX(3, 2) = sn
        rotX(3, 3) = work
        rotX(4, 4) = 1
        work = Math.Cos(ry)
        sn = Math.Sin(ry)
        rotY(1, 1) = work
        rotY(1, 3) = sn
        rotY(2, 2) = 1
        rotY(3, 1) = -sn
        rotY(3, 3) = work
        rotY(4, 4) = 1
        work = Math.Cos(rz)
        sn = Math.Sin(rz)
        rotZ(1, 1) = work
        rotZ(1, 2) = -sn
        rotZ(2, 1) = sn
        rotZ(2, 2) = work
        rotZ(3, 3) = 1
        rotZ(4, 4) = 1
        ' Multiplying by the identity just copies rotX into trbuf.
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += unit(i, k) * rotX(k, j)
                Next
                trbuf(i, j) = work
            Next
        Next
        ' unit is reused here as storage for Rx times Ry.
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += trbuf(i, k) * rotY(k, j)
                Next
                unit(i, j) = work
            Next
        Next
        ' Row and column 4 stay 0 except the 1 in (4,4), so the result carries no shift for
        ' ModelTrans.
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += unit(i, k) * rotZ(k, j)
                Next
                trbuf(i, j) = work
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same as TmatrixCalD with the sign of every sine flipped, which transposes each rotation. The
    ''' product Rx' Ry' Rz' is therefore the inverse of Rz Ry Rx built from TmatrixCalD's matrices.
    ''' </summary>
    Public Sub TmatrixCalE(ByVal xr As Single, ByVal yr As Single, ByVal zr As Single, ByRef trbuf(,) As Single)
        Dim i, j, k As Integer
        Dim work, sn, rx, ry, rz As Single
        Dim unit(4, 4) As Single
        Dim rotX(4, 4) As Single
        Dim rotY(4, 4) As Single
        Dim rotZ(4, 4) As Single
        work = 0.017453294F
        rx = xr * work
        ry = yr * work
        rz = zr * work
        For i = 1 To 4
            unit(i, i) = 1
        Next
        work = Math.Cos(rx)
        sn = Math.Sin(rx)
        rotX(1, 1) = 1
        rotX(2, 2) = work
        rotX(2, 3) = sn
        rotX(3, 2) = -sn
        rotX(3, 3) = work
        rotX(4, 4) = 1
        work = Math.Cos(ry)
        sn = Math.Sin(ry)
        rotY(1, 1) = work
        rotY(1, 3) = -sn
        rotY(2, 2) = 1
        rotY(3, 1) = sn
        rotY(3, 3) = work
        rotY(4, 4) = 1
        work = Math.Cos(rz)
        sn = Math.Sin(rz)
        rotZ(1, 1) = work
        rotZ(1, 2) = sn
        rotZ(2, 1) = -sn
        rotZ(2, 2) = work
        rotZ(3, 3) = 1
        rotZ(4, 4) = 1
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += unit(i, k) * rotX(k, j)
                Next
                trbuf(i, j) = work
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += trbuf(i, k) * rotY(k, j)
                Next
                unit(i, j) = work
            Next
        Next
        For i = 1 To 4
            For j = 1 To 4
                work = 0
                For k = 1 To 4
                    work += unit(i, k) * rotZ(k, j)
                Next
                trbuf(i, j) = work
            Next
        Next
    End Sub

    ''' <summary>
    ''' Restores Fm and Fy from FEM2D.tmp; a missing or unreadable file is ignored and leaves both
    ''' unchanged.
    ''' </summary>
    Public Sub TmpFileIn()
        Dim fname As String = DirOpen & "\FEM2D.tmp"
        Try
            Dim sr As New System.IO.StreamReader(fname)
            Fm = sr.ReadLine()
            Fy = sr.ReadLine()
            sr.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes Fm and Fy on two lines, the order TmpFileIn reads.
    ''' </summary>
    Public Sub TmpFileOut()
        Dim fname As String = DirOpen & "\FEM2D.tmp"
        Dim sw As New System.IO.StreamWriter(fname)
        sw.WriteLine(Fm)
        sw.WriteLine(Fy)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Fills rows 1 to 8, columns 1 to 9 of Tr with fixed constants: odd rows from the first set
    ''' and even rows from the second. By the end, every entry of rows 1 to 8, columns 1 to 9 has
    ''' been assigned.
    ''' </summary>
    Public Sub TrSet()
        Dim i As Integer
        Dim c1 As Single = 1.93694F
        Dim c2 As Single = -0.4858871F
        Dim c3 As Single = 0.02777768F
        Dim c4 As Single = -0.5555556F
        Dim c5 As Single = 0.3747762F
        Dim c6 As Single = -0.2147176F
        ' Columns 1, 3, 7, 9 and 5 of odd rows get common values first; the row-by-row lines below
        ' overwrite some of them.
        For i = 1 To 7 Step 2
            Tr(i, 1) = c3
            Tr(i, 3) = c3
            Tr(i, 7) = c3
            Tr(i, 9) = c3
            Tr(i, 5) = c4
        Next
        Tr(1, 1) = c1
        Tr(1, 2) = c2
        Tr(1, 4) = c2
        Tr(1, 6) = c5
        Tr(1, 8) = c5
        Tr(1, 9) = c6
        Tr(3, 2) = c5
        Tr(3, 3) = c6
        Tr(3, 4) = c2
        Tr(3, 6) = c5
        Tr(3, 7) = c1
        Tr(3, 8) = c2
        Tr(5, 1) = c6
        Tr(5, 2) = c5
        Tr(5, 4) = c5
        Tr(5, 6) = c2
        Tr(5, 8) = c2
        Tr(5, 9) = c1
        Tr(7, 2) = c2
        Tr(7, 3) = c1
        Tr(7, 4) = c5
        Tr(7, 6) = c2
        Tr(7, 7) = c6
        Tr(7, 8) = c5
        c1 = 0.1666667F
        c2 = -0.3333336F
        c3 = 0.1666668F
        c4 = 1.145497F
        c5 = 0F
        c6 = -0.1454973F
        ' Second set for even rows; c5 is 0, so column 5 of the even rows is 0.
        For i = 2 To 8 Step 2
            Tr(i, 1) = c1
            Tr(i, 3) = c1
            Tr(i, 7) = c1
            Tr(i, 9) = c1
            Tr(i, 5) = c5
        Next
        Tr(2, 2) = c2
        Tr(2, 3) = c3
        Tr(2, 4) = c4
        Tr(2, 6) = c6
        Tr(2, 8) = c2
        Tr(2, 9) = c3
        Tr(4, 1) = c3
        Tr(4, 2) = c6
        Tr(4, 3) = c3
        Tr(4, 4) = c2
        Tr(4, 6) = c2
        Tr(4, 8) = c4
        Tr(6, 1) = c3
        Tr(6, 2) = c2
        Tr(6, 4) = c6
        Tr(6, 6) = c4
        Tr(6, 7) = c3
        Tr(6, 8) = c2
        Tr(8, 2) = c4
        Tr(8, 4) = c2
        Tr(8, 6) = c2
        Tr(8, 7) = c3
        Tr(8, 8) = c6
        Tr(8, 9) = c3
    End Sub

    ''' <summary>
    ''' Recent-file list: the new name goes in UFileB(0). A match in slots 1 to 6 moves to slot 1 by
    ''' shifting the slots before it down by one. Otherwise every slot shifts down one and slot 6 is
    ''' dropped. The list is then saved.
    ''' </summary>
    Public Sub UFileAddB()
        Dim i As Integer
        Dim found As Integer = 0
        For i = 1 To 6
            If UFileB(i) = UFileB(0) Then
                For j As Integer = i - 1 To 0 Step -1
                    UFileB(j + 1) = UFileB(j)
                Next
                found = 1
                Exit For
            End If
        Next
        If found = 0 Then
            For i = 5 To 0 Step -1
                UFileB(i + 1) = UFileB(i)
            Next
        End If
        UseFileBOut()
    End Sub

    ''' <summary>
    ''' Reads the saved list into UFileB from slot 1 on, one line per slot, until the end of the
    ''' file; a missing file is ignored.
    ''' </summary>
    Public Sub UseFileBIn()
        Dim fname As String = DirOpen & "\FEM2UFileB.tmp"
        Try
            Dim i As Integer
            Dim sr As New System.IO.StreamReader(fname)
            i = 0
            While sr.Peek() <> -1
                i += 1
                UFileB(i) = sr.ReadLine()
            End While
            sr.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes slots 1 to 6 one per line, stopping at the first empty slot, so names after a gap are
    ''' not saved.
    ''' </summary>
    Public Sub UseFileBOut()
        Dim fname As String = DirOpen & "\FEM2UFileB.tmp"
        Dim i As Integer
        Dim sw As New System.IO.StreamWriter(fname)
        For i = 1 To 6
            ' A slot that was never set is Nothing, which Visual Basic's = treats as "", so it
            ' also ends the list.
            If UFileB(i) = "" Then
                Exit For
            End If
            sw.WriteLine(UFileB(i))
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Turns model point (xb, yb) into pixels in place: XaxisMin maps to Xlower and YaxisMin to
    ''' Yupper, with y flipped because screen y grows downward. With Cfix = 1, XYscale 60, Xlower 50
    ''' and XaxisMin 0, x = 2 gives 170.
    ''' </summary>
    Public Sub XYCalc(ByRef xb As Single, ByRef yb As Single)
        Dim xr As Single = xb - XaxisMin
        Dim yr As Single = yb - YaxisMin
        ' The Cfix correction goes on the vertical axis when Cfix is below 1 and on the horizontal
        ' one otherwise, the same split DrawScale used.
        If Cfix < 1 Then
            xb = xr * XYscale + Xlower
            yb = Yupper - yr * XYscale * Cfix
            Return
        End If
        xb = xr * XYscale / Cfix + Xlower
        yb = Yupper - yr * XYscale
    End Sub

    ''' <summary>
    ''' Same as XYCalc for icheck 0. For other icheck values, model y runs along the screen width
    ''' from Xlower and model x down the screen from Ylower.
    ''' </summary>
    Public Sub XYCalc2(ByVal icheck As Integer, ByRef xb As Single, ByRef yb As Single)
        Dim xr As Single = xb - XaxisMin
        Dim yr As Single = yb - YaxisMin
        If Cfix < 1 Then
            If icheck = 0 Then
                xb = xr * XYscale + Xlower
                yb = Yupper - yr * XYscale * Cfix
                Return
            End If
            ' In this layout, larger model x sits lower on the screen, since the offset is added
            ' to Ylower.
            xb = yr * XYscale + Xlower
            yb = xr * XYscale * Cfix + Ylower
            Return
        End If
        If icheck = 0 Then
            xb = xr * XYscale / Cfix + Xlower
            yb = Yupper - yr * XYscale
            Return
        End If
        xb = yr * XYscale / Cfix + Xlower
        yb = xr * XYscale + Ylower
    End Sub
End Module
