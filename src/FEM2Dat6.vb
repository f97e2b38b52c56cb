''' <summary>
''' Turns a load spread evenly over a circular disc into point loads and appends them to the shared
''' coordinate-load arrays. The disc is given by a centre C and two rim points A and B. XYPlane
''' turns these into a radius and two unit axes. MeshCalcL maps an 8-node quadratic element onto the
''' disc, cuts its parent square into MeshStd×MeshStd cells and records each cell's centre and share
''' of the area, and PosTrans moves the centres into global coordinates. MeshGene runs these steps
''' in that order, then sets each point load to Fsum times its share, so the loads add up to Fsum;
''' Button1 saves the inputs, runs them, checks every point with ElemFA and, if confirmed, calls
''' FADatSet2.
''' </summary>
Public Class FEM2Dat6
    ''' <summary>
    ''' Path of the temp file that keeps the last inputs between openings of the form; set on load
    ''' and rewritten by Button1.
    ''' </summary>
    Dim Fx As String
    ''' <summary>
    ''' Cells per side of the parent square; Nfp is its square, so 5 gives 25 point loads.
    ''' </summary>
    Dim MeshStd As Integer
    Dim Nfp As Integer
    Dim Fsum As Single
    ''' <summary>
    ''' Disc radius |CA|; set only when XYPlane accepts the three points.
    ''' </summary>
    Dim Rlen As Single
    ''' <summary>
    ''' Area share of each cell; MeshCalcL normalises these so they sum to 1.
    ''' </summary>
    Dim Aratio() As Single
    ''' <summary>
    ''' Index 1 holds the global x component and index 2 the y component; index 0 is not used.
    ''' </summary>
    Dim Cx(2) As Single
    Dim Cy(2) As Single
    Dim Fpoint() As Single
    ''' <summary>
    ''' XPL/YPL hold the cell centres in disc-local coordinates, and Xfp/Yfp hold the same points
    ''' after PosTrans in global coordinates.
    ''' </summary>
    Dim XPL() As Single
    Dim YPL() As Single
    Dim Xfp() As Single
    Dim Yfp() As Single
    ''' <summary>
    ''' Index 1 is point A, 2 is point B and 3 is the centre C.
    ''' </summary>
    Dim Xset(3) As Single
    Dim Yset(3) As Single
    ''' <summary>
    ''' Integrates the Jacobian determinant of one cell's 8-node map over its parent square, using
    ''' the Gauss points and weights that MeshCalcL sets. For an undistorted square of side 2 the
    ''' determinant is 1 everywhere and the weights sum to (5/9+8/9+5/9)² = 4, which is the square's
    ''' area.
    ''' </summary>
    Private Sub AreaCalcPL(ByRef area As Single, ByVal xebuf() As Single, ByVal yebuf() As Single)
        Dim i, j, kg As Integer
        Dim dj, dj2, sg, tg As Single
        Dim dsb(8), dtb(8) As Single
        Dim shb(8) As Single
        area = 0
        kg = 0
        For i = 1 To Ngaus
            sg = PosGaus(i)
            For j = 1 To Ngaus
                tg = PosGaus(j)
                kg = kg + 1
                ShapeFunc2DL(sg, tg, shb, dsb, dtb)
                ' kg counts the Gauss points from 1 to 9 and is used only in the error message.
                JacobElem2DL(kg, dj, xebuf, yebuf, dsb, dtb)
                dj2 = dj * WeightG(i) * WeightG(j)
                area = area + dj2
            Next
        Next
    End Sub
    ''' <summary>
    ''' Must run after MeshStd is set and before MeshCalcL fills the arrays. All arrays are 1-based,
    ''' and ReDim without Preserve clears earlier contents.
    ''' </summary>
    Private Sub DataSize()
        Nfp = MeshStd * MeshStd
        ReDim Aratio(Nfp)
        ReDim Fpoint(Nfp)
        ReDim XPL(Nfp)
        ReDim YPL(Nfp)
        ReDim Xfp(Nfp)
        ReDim Yfp(Nfp)
    End Sub
    ''' <summary>
    ''' Writes the cell's area value and its 8 node coordinates to a file under DirOpen, then halts
    ''' at Stop; JacobElem2DL calls it when a determinant is not positive.
    ''' </summary>
    Private Sub Debug1(ByVal dj As Single, ByVal xeb() As Single, ByVal yeb() As Single)
        Dim fdebug, cbuf As String
        Dim stfile As System.IO.StreamWriter
        Dim i As Integer
        fdebug = DirOpen & "\FEM2Dat6debug1.dat"
        stfile = New System.IO.StreamWriter(fdebug)
        cbuf = "区分面積,  " & Str(dj)
        stfile.WriteLine(cbuf)
        cbuf = "区分節点（No.、X、Y）"
        stfile.WriteLine(cbuf)
        For i = 1 To 8
            cbuf = Str(i)
            cbuf = cbuf & ",  " & Str(xeb(i))
            cbuf = cbuf & ",  " & Str(yeb(i))
            stfile.WriteLine(cbuf)
        Next
        stfile.Close()
        Stop
    End Sub
    ''' <summary>
    ''' Writes the global point coordinates to a file under DirOpen, then halts at Stop.
    ''' </summary>
    Private Sub Debug2()
        Dim fdebug, cbuf As String
        Dim stfile As System.IO.StreamWriter
        Dim i As Integer
        fdebug = DirOpen & "\FEM2Dat6debug2.dat"
        stfile = New System.IO.StreamWriter(fdebug)
        cbuf = "全体座標値（No.、X、Y）"
        stfile.WriteLine(cbuf)
        For i = 1 To Nfp
            cbuf = Str(i)
            cbuf = cbuf & ",  " & Str(Xfp(i))
            cbuf = cbuf & ",  " & Str(Yfp(i))
            stfile.WriteLine(cbuf)
        Next
        stfile.Close()
        Stop
    End Sub
    ''' <summary>
    ''' ReDim without Preserve empties the arrays, so the existing loads are first copied to local
    ''' buffers, restored at indices 1 to the old count, and followed by the new points. Only column
    ''' 1 of ForceA receives Fpoint; the other components stay 0 from the ReDim. With 3 existing
    ''' loads and Nfp 25, NforceA becomes 28 and the new loads fill indices 4 to 28.
    ''' </summary>
    Private Sub FADatSet2()
        Dim i, j As Integer
        Dim nfa As Integer = NforceA
        Dim xfc(nfa) As Single
        Dim yfc(nfa) As Single
        Dim fac(nfa, Ndim) As Single
        For i = 1 To NforceA
            xfc(i) = XFA(i)
            yfc(i) = YFA(i)
            For j = 1 To Ndim
                fac(i, j) = ForceA(i, j)
            Next
        Next
        NforceA = NforceA + Nfp
        ReDim XFA(NforceA)
        ReDim YFA(NforceA)
        ReDim ForceA(NforceA, Ndim)
        For i = 1 To nfa
            XFA(i) = xfc(i)
            YFA(i) = yfc(i)
            For j = 1 To Ndim
                ForceA(i, j) = fac(i, j)
            Next
        Next
        For i = 1 To Nfp
            nfa = nfa + 1
            XFA(nfa) = Xfp(i)
            YFA(nfa) = Yfp(i)
            ForceA(nfa, 1) = Fpoint(i)
        Next
    End Sub
    ''' <summary>
    ''' Sums djss=∂x/∂s, djst=∂y/∂s, djts=∂x/∂t and djtt=∂y/∂t over the 8 nodes; dj is the
    ''' determinant. It is positive only when the nodes run counter-clockwise in the order the shape
    ''' functions expect.
    ''' </summary>
    Private Sub JacobElem2DL(ByVal kg As Integer, ByRef dj As Single, ByVal xeb() As Single, ByVal yeb() As Single, ByVal dsb() As Single, ByVal dtb() As Single)
        Dim i As Integer
        Dim djss, djst, djts, djtt As Single
        Dim buf As String
        djss = 0
        djst = 0
        djts = 0
        djtt = 0
        For i = 1 To 8
            djss = djss + dsb(i) * xeb(i)
            djst = djst + dsb(i) * yeb(i)
            djts = djts + dtb(i) * xeb(i)
            djtt = djtt + dtb(i) * yeb(i)
        Next
        dj = djss * djtt - djst * djts
        ' A zero or negative determinant means the cell is folded or inside out. The node data
        ' goes to the debug file, the Gauss point number is shown, and End terminates the whole
        ' application.
        If dj <= 0 Then
            Debug1(dj, xeb, yeb)
            buf = "計算実行エラー"
            MsgBox("分割区分の（ガウス点" + LTrim(Str(kg)) + "）でヤコビアン面積が負か０になりました。", , buf)
            End
        End If
    End Sub
    ''' <summary>
    ''' Lays out the disc element, subdivides its parent square, and for each cell maps the cell's 8
    ''' nodes into the plane. From these nodes it derives the cell centre and the cell area, then
    ''' turns the areas into shares.
    ''' </summary>
    Private Sub MeshCalcL()
        Dim i As Integer
        Dim s, t, ainv As Single
        Dim areaSum, pcount As Single
        Dim ptr, ks, kt, kb As Integer
        Dim sm, tm As Single
        Dim sbuf, tbuf As Single
        Dim sp, tp, xsum, ysum, aw, rs As Single
        Dim xebuf(8), yebuf(8) As Single
        ' Three-point Gauss–Legendre rule: ±√0.6 with weight 5/9 and 0 with weight 8/9, exact for
        ' polynomials up to degree 5 in each direction.
        Ngaus = 3
        PosGaus(3) = 0.7745967
        PosGaus(1) = -PosGaus(3)
        PosGaus(2) = 0
        WeightG(1) = 5 / 9
        WeightG(3) = WeightG(1)
        WeightG(2) = 8 / 9
        ' 0.7071 ≈ cos 45°. The eight element nodes sit on the circle at 45° steps,
        ' counter-clockwise from (Rlen,0). The corners of the parent square land at 0°, 90°, 180°
        ' and 270°, and the midsides fall between them.
        aw = 0.7071 * Rlen
        XE(1) = Rlen
        YE(1) = 0
        XE(2) = aw
        YE(2) = aw
        XE(3) = 0
        YE(3) = Rlen
        XE(4) = -aw
        YE(4) = aw
        XE(5) = -Rlen
        YE(5) = 0
        XE(6) = -aw
        YE(6) = -aw
        XE(7) = 0
        YE(7) = -Rlen
        XE(8) = aw
        YE(8) = -aw
        areaSum = 0
        ptr = 0
        ' Width of one cell in parent coordinates, which span 2. With MeshStd 2, ainv is 1, and
        ' for ks=1 sbuf=−1, s=−0.5 and sm=0.
        ainv = 2 / MeshStd
        For ks = 1 To MeshStd
            sbuf = -1 + (ks - 1) * ainv
            s = sbuf + 0.5 * ainv
            sm = -1 + ks * ainv
            For kt = 1 To MeshStd
                tbuf = -1 + (kt - 1) * ainv
                t = tbuf + 0.5 * ainv
                tm = -1 + kt * ainv
                ' The cell's nodes follow the same counter-clockwise corner/midside order as
                ' ShapeFunc2D, starting at (sbuf,tbuf). Mapping each one through the disc element
                ' gives a curved cell whose own 8-node map follows the circle.
                For i = 1 To 8
                    Select Case i
                        Case 1
                            sp = sbuf
                            tp = tbuf
                        Case 2
                            sp = s
                            tp = tbuf
                        Case 3
                            sp = sm
                            tp = tbuf
                        Case 4
                            sp = sm
                            tp = t
                        Case 5
                            sp = sm
                            tp = tm
                        Case 6
                            sp = s
                            tp = tm
                        Case 7
                            sp = sbuf
                            tp = tm
                        Case 8
                            sp = sbuf
                            tp = t
                    End Select
                    ' ShapeFunc2D fills the shared Shape array, which the loop below reads at
                    ' once.
                    ShapeFunc2D(sp, tp)
                    xsum = 0
                    ysum = 0
                    For kb = 1 To 8
                        xsum = xsum + XE(kb) * Shape(kb)
                        ysum = ysum + YE(kb) * Shape(kb)
                    Next
                    xebuf(i) = xsum
                    yebuf(i) = ysum
                Next
                xsum = 0
                ysum = 0
                ' The shape values at the cell centre: −0.25 for the corners (odd i) and 0.5 for
                ' the midsides, summing to 1. This maps the centre through the cell's curved
                ' edges.
                For i = 1 To 8
                    If i Mod 2 = 0 Then
                        rs = 0.5
                    Else
                        rs = -0.25
                    End If
                    xsum = xsum + rs * xebuf(i)
                    ysum = ysum + rs * yebuf(i)
                Next
                ' ptr equals (ks−1)·MeshStd + kt, so it never exceeds the Nfp sized by DataSize.
                ptr = ptr + 1
                XPL(ptr) = xsum
                YPL(ptr) = ysum
                AreaCalcPL(pcount, xebuf, yebuf)
                Aratio(ptr) = pcount
                areaSum = areaSum + pcount
            Next
        Next
        ' Dividing by areaSum makes the shares sum to 1. With MeshStd 2 the four cells are 90°
        ' rotations of each other, so each share is about 0.25.
        aw = 0
        For i = 1 To Nfp
            Aratio(i) = Aratio(i) / areaSum
            aw = aw + Aratio(i)
        Next
    End Sub
    ''' <summary>
    ''' Runs the steps in order: axes, array sizes, local mesh, then global positions. If XYPlane
    ''' rejects the points, the form closes and xyb stays negative so the caller stops.
    ''' </summary>
    Private Sub MeshGene(ByRef xyb As Integer)
        Dim i As Integer
        XYPlane(xyb)
        If xyb < 0 Then
            Me.Close()
            Exit Sub
        End If
        DataSize()
        MeshCalcL()
        PosTrans()
        ' With Fsum 100 and MeshStd 2 this gives about 25 per point.
        For i = 1 To Nfp
            Fpoint(i) = Fsum * Aratio(i)
        Next
    End Sub
    ''' <summary>
    ''' Passes each global point to ElemFA; an ib of 0 counts as outside the structure. The loop
    ''' stops at the first such point with kh = −1.
    ''' </summary>
    Private Sub PlaneCheck(ByRef kh As Integer)
        kh = 0
        Dim i, ib As Integer
        Dim xo, yo As Single
        For i = 1 To Nfp
            xo = Xfp(i)
            yo = Yfp(i)
            ElemFA(ib, xo, yo)
            If ib = 0 Then
                MsgBox("座標位置荷重の座標が構造外にあります！", , "データエラー")
                kh = -1
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' global = C + XPL·Cx + YPL·Cy, so local x runs along CA and local y along CB. For example,
    ''' C(10,0), Cx=(1,0), Cy=(0,1) and local (1,2) give (11,2).
    ''' </summary>
    Private Sub PosTrans()
        Dim i As Integer
        Dim xwork, ywork As Single
        For i = 1 To Nfp
            xwork = XPL(i) * Cx(1) + YPL(i) * Cy(1)
            ywork = XPL(i) * Cx(2) + YPL(i) * Cy(2)
            Xfp(i) = xwork + Xset(3)
            Yfp(i) = ywork + Yset(3)
        Next
    End Sub
    ''' <summary>
    ''' 8-node quadratic shape functions and their s and t derivatives at (s,t), written to the
    ''' shared Shape, Ds and Dt. Each function is 1 at its own node and 0 at the other seven. At
    ''' (−1,−1), sst and stt are both −1, so Shape(1) = (−1+1+1+1+1+1)/4 = 1.
    ''' </summary>
    Public Sub ShapeFunc2D(ByVal s As Single, ByVal t As Single)
        Dim ss, tt, st, sst, stt, sstt As Single
        ss = 2 * s                                    ' 全体座標（ｓ）微分
        tt = 2 * t                                    ' 全体座標（ｔ）微分
        Dim ssss, tttt As Single
        ssss = s * s
        tttt = t * t
        st = s * t                                    ' リアルなsとtの積
        sst = ssss * t                                ' リアルなs,s,tの積
        stt = s * tttt                                ' リアルなs,t,tの積
        ' sstt is 2·s·t, not s²t²; it appears only in the derivative terms.
        sstt = st * 2
        Shape(1) = (-1 + st + ssss + tttt - sst - stt) / 4      ' 形状関数,点（－１，－１）ｌへの正規化面積関数
        Shape(2) = (1 - t - ssss + sst) / 2                     ' 形状関数,点（０，－１）ｈへの正規化面積関数
        Shape(3) = (-1 - st + ssss + tttt - sst + stt) / 4      ' 形状関数,点（１，－１）kへの正規化面積関数
        Shape(4) = (1 + s - tttt - stt) / 2                     ' 形状関数,点（１、０）gへの正規化面積関数
        Shape(5) = (-1 + st + ssss + tttt + sst + stt) / 4      ' 形状関数,点（１、１）iへの正規化面積関数
        Shape(6) = (1 + t - ssss - sst) / 2                     ' 形状関数,点（０，１）bへの正規化面積関数
        Shape(7) = (-1 - st + ssss + tttt + sst - stt) / 4      ' 形状関数,点（－１，１）hへの正規化面積関数
        Shape(8) = (1 - s - tttt + stt) / 2                     ' 形状関数,点（－１、０）fへの正規化面積関数
        Ds(1) = (t + ss - sstt - tttt) / 4            ' 形状関数,sの１回微分
        Ds(2) = -s + st                               ' 形状関数,sの１回微分
        Ds(3) = (-t + ss - sstt + tttt) / 4           ' 形状関数,sの１回微分
        Ds(4) = (1 - tttt) / 2                        ' 形状関数,sの１回微分
        Ds(5) = (t + ss + sstt + tttt) / 4            ' 形状関数,sの１回微分
        Ds(6) = -s - st                               ' 形状関数,sの１回微分
        Ds(7) = (-t + ss + sstt - tttt) / 4           ' 形状関数,sの１回微分
        Ds(8) = (-1 + tttt) / 2                       ' 形状関数,sの１回微分
        Dt(1) = (s + tt - ssss - sstt) / 4            ' 形状関数,tの１回微分
        Dt(2) = (-1 + ssss) / 2                       ' 形状関数,tの１回微分
        Dt(3) = (-s + tt - ssss + sstt) / 4           ' 形状関数,tの１回微分
        Dt(4) = -t - st                               ' 形状関数,tの１回微分
        Dt(5) = (s + tt + ssss + sstt) / 4            ' 形状関数,tの１回微分
        Dt(6) = (1 - ssss) / 2                        ' 形状関数,tの１回微分
        Dt(7) = (-s + tt + ssss - sstt) / 4           ' 形状関数,tの１回微分
        Dt(8) = -t + st                               ' 形状関数,tの１回微分
    End Sub
    ''' <summary>
    ''' Same formulas as ShapeFunc2D, but the results go into the caller's arrays, which must reach
    ''' index 8. This keeps AreaCalcPL's per-cell work apart from the shared Shape, Ds and Dt.
    ''' </summary>
    Public Sub ShapeFunc2DL(ByVal s As Single, ByVal t As Single, ByRef shb() As Single, ByRef dsb() As Single, ByRef dtb() As Single)
        Dim ss, tt, st, sst, stt, sstt As Single
        ss = 2 * s                                    ' 全体座標（ｓ）微分
        tt = 2 * t                                    ' 全体座標（ｔ）微分
        Dim ssss, tttt As Single
        ssss = s * s
        tttt = t * t
        st = s * t                                    ' リアルなsとtの積
        sst = ssss * t                                ' リアルなs,s,tの積
        stt = s * tttt                                ' リアルなs,t,tの積
        sstt = st * 2
        shb(1) = (-1 + st + ssss + tttt - sst - stt) / 4      ' 形状関数,点（－１，－１）へ
        shb(2) = (1 - t - ssss + sst) / 2                     ' 形状関数,点（０，－１）へ
        shb(3) = (-1 - st + ssss + tttt - sst + stt) / 4      ' 形状関数,点（１，－１）へ
        shb(4) = (1 + s - tttt - stt) / 2                     ' 形状関数,点（１、０）へ
        shb(5) = (-1 + st + ssss + tttt + sst + stt) / 4      ' 形状関数,点（１、１）へ
        shb(6) = (1 + t - ssss - sst) / 2                     ' 形状関数,点（０，１）へ
        shb(7) = (-1 - st + ssss + tttt + sst - stt) / 4      ' 形状関数,点（－１，１）へ
        shb(8) = (1 - s - tttt + stt) / 2                     ' 形状関数,点（－１、０）へ
        dsb(1) = (t + ss - sstt - tttt) / 4                   ' 形状関数,sの１回微分
        dsb(2) = -s + st                                      ' 形状関数,sの１回微分
        dsb(3) = (-t + ss - sstt + tttt) / 4                  ' 形状関数,sの１回微分
        dsb(4) = (1 - tttt) / 2                               ' 形状関数,sの１回微分
        dsb(5) = (t + ss + sstt + tttt) / 4                   ' 形状関数,sの１回微分
        dsb(6) = -s - st                                      ' 形状関数,sの１回微分
        dsb(7) = (-t + ss + sstt - tttt) / 4                  ' 形状関数,sの１回微分
        dsb(8) = (-1 + tttt) / 2                              ' 形状関数,sの１回微分
        dtb(1) = (s + tt - ssss - sstt) / 4                   ' 形状関数,tの１回微分
        dtb(2) = (-1 + ssss) / 2                              ' 形状関数,tの１回微分
        dtb(3) = (-s + tt - ssss + sstt) / 4                  ' 形状関数,tの１回微分
        dtb(4) = -t - st                                      ' 形状関数,tの１回微分
        dtb(5) = (s + tt + ssss + sstt) / 4                   ' 形状関数,tの１回微分
        dtb(6) = (1 - ssss) / 2                               ' 形状関数,tの１回微分
        dtb(7) = (-s + tt + ssss - sstt) / 4                  ' 形状関数,tの１回微分
        dtb(8) = -t + st                                      ' 形状関数,tの１回微分
    End Sub
    ''' <summary>
    ''' Val returns 0 for text that is not a number, and MeshStd takes Val's Double rounded to an
    ''' integer. Only MeshStd is checked here; XYPlane checks the points later.
    ''' </summary>
    Private Sub SpecSet(ByRef kh As Integer)
        Xset(1) = Val(TextBox1.Text)
        Yset(1) = Val(TextBox2.Text)
        Xset(2) = Val(TextBox4.Text)
        Yset(2) = Val(TextBox5.Text)
        Xset(3) = Val(TextBox7.Text)
        Yset(3) = Val(TextBox8.Text)
        MeshStd = Val(TextBox15.Text)
        Fsum = Val(TextBox12.Text)
        kh = 0
        If MeshStd <= 0 Then
            MsgBox("分割数が間違っています！", , "データエラー")
            kh = -1
        End If
    End Sub
    ''' <summary>
    ''' Cx is the unit vector C→A and Cy the unit vector C→B. For example, C(0,0), A(2,0), B(0,2)
    ''' gives Cx=(1,0), Cy=(0,1), Rlen=2. |CA| must not be 0 and |CB| must agree with it within 1e−4
    ''' relative; otherwise kh is −1 and Rlen keeps its previous value.
    ''' </summary>
    Private Sub XYPlane(ByRef kh As Integer)
        Dim dx, dy, dist1, dist2 As Single
        dx = Xset(1) - Xset(3)
        dy = Yset(1) - Yset(3)
        dist1 = Math.Sqrt(dx * dx + dy * dy)
        Cx(1) = dx / dist1
        Cx(2) = dy / dist1
        dx = Xset(2) - Xset(3)
        dy = Yset(2) - Yset(3)
        dist2 = Math.Sqrt(dx * dx + dy * dy)
        Cy(1) = dx / dist2
        Cy(2) = dy / dist2
        kh = 0
        Dim diff As Single
        ' When dist1 is 0, diff is NaN and the > test is false, so the dist1 = 0 test is what
        ' rejects that case.
        diff = Math.Abs(dist1 - dist2) / dist1
        If diff > 0.0001 Or dist1 = 0 Then
            MsgBox("点座標が正しく設定されていません！", , "設定エラー")
            kh = -1
            Exit Sub
        End If
        Rlen = dist1
    End Sub
    ''' <summary>
    ''' Reads eight lines: x then y for A, B and C, then MeshStd, then Fsum. Any failure, such as a
    ''' missing file, is swallowed, and fields keep whatever was read before it. A MeshStd of 0
    ''' falls back to 5. Str puts a leading space before non-negative numbers.
    ''' </summary>
    Private Sub FEM2Dat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Fx = DirOpen & "\FEM2Dat6.tmp"
        Try
            Dim i As Integer
            Using stfile As New System.IO.StreamReader(Fx)
                For i = 1 To 3
                    Xset(i) = stfile.ReadLine()
                    Yset(i) = stfile.ReadLine()
                Next
                MeshStd = stfile.ReadLine()
                Fsum = stfile.ReadLine()
            End Using
        Catch
        End Try
        If MeshStd = 0 Then
            MeshStd = 5
        End If
        TextBox1.Text = Str(Xset(1))
        TextBox2.Text = Str(Yset(1))
        TextBox4.Text = Str(Xset(2))
        TextBox5.Text = Str(Yset(2))
        TextBox7.Text = Str(Xset(3))
        TextBox8.Text = Str(Yset(3))
        TextBox15.Text = Str(MeshStd)
        TextBox12.Text = Str(Fsum)
    End Sub

    ''' <summary>
    ''' The inputs are saved before generation, so they persist even if the later steps fail. When a
    ''' point lies outside the structure, PlaneCheck and this handler each show a message.
    ''' KdataChange = 1 marks the input data as changed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, kh As Integer
        SpecSet(kh)
        If kh < 0 Then
            Exit Sub
        End If
        Dim stfile As New System.IO.StreamWriter(Fx)
        For i = 1 To 3
            stfile.WriteLine(Xset(i))
            stfile.WriteLine(Yset(i))
        Next
        stfile.WriteLine(MeshStd)
        stfile.WriteLine(Fsum)
        stfile.Close()
        MeshGene(kh)
        If kh < 0 Then Exit Sub
        PlaneCheck(kh)
        If kh < 0 Then
            MsgBox("面内にない座標値点が設定されました！", , "座標エラー")
            Exit Sub
        End If
        If MsgBox("新しい座標値荷重を入力データに追加しますか？", MsgBoxStyle.YesNo, "計算終了確認") = MsgBoxResult.Yes Then
            FADatSet2()
            KdataChange = 1
            MsgBox("新しい座標値荷重を入力データに追加しました。" & Cr & _
                "入力データファイルへの保存が必要です!", , "円形分布荷重の換算処理終了")
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the form without adding any loads.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
