''' <summary>
''' Runs a finite element analysis with 8-node quadrilaterals as soon as the form loads, for the
''' element kind chosen by Ntype. The load handler renumbers nodes to narrow the band and sizes a
''' skyline profile. In each pass it builds loads into Tf, adds each element stiffness Ek into the
''' packed matrix Tk through Idiag, applies springs, slope and fixed supports, and solves in place
''' so that Tf ends up holding the displacements. It then writes displacements, averaged nodal
''' stresses, reactions and maxima through SwK, which ResFile1U opens before any output.
''' </summary>
Public Class FEM2Cal3
    ''' <summary>
    ''' Result file writer. ResFile1U creates it on Fy and the report routines append to it. It is
    ''' closed at the end of the load handler, on the out-of-model load exit and in JacobElem before
    ''' the program ends.
    ''' </summary>
    Private SwK As System.IO.StreamWriter
    ''' <summary>
    ''' Total number of Tk entries counted by the first pass of InitialSet2; it sizes Tk and is
    ''' printed by ResFile2U.
    ''' </summary>
    Private NumEff As Integer
    ''' <summary>
    ''' CInc and CRed multiply the relative step of KHSolver after a successful or a failed trial;
    ''' FALoadSet sets them to 3 and 0.2. Fw1 and Fw2 are the start and end of the progress scale, 0
    ''' and 100.
    ''' </summary>
    Private CInc, CRed, Fw1, Fw2 As Single
    ''' <summary>
    ''' Idiag(k) is the Tk index of the diagonal of equation k, so column k occupies Idiag(k-1)+1
    ''' through Idiag(k) and its row r sits at Idiag(k)-k+r. KDispMax and KStMax hold the nodes
    ''' where the maxima were found; Nw counts the elements that added stresses to each renumbered
    ''' node.
    ''' </summary>
    Private Idiag(), KDispMax(3), KStMax(9), Nw() As Integer
    ''' <summary>
    ''' B is the strain-displacement matrix (Nstress by Nvar) at the current Gauss point, D is the
    ''' elasticity matrix of the current material, and Db is their product, reused both for
    ''' stiffness and for Gauss-point stresses.
    ''' </summary>
    Private B(,), D(,), Db(,) As Double
    ''' <summary>
    ''' DispMax keeps, per displacement component, the signed value of largest magnitude; Dratio is
    ''' the step of KHSolver as a fraction of the current variable.
    ''' </summary>
    Private DispMax(3), Dratio(2) As Single
    ''' <summary>
    ''' Element matrix of Nvar by Nvar. CoeffMatrix and CoeffMatrix2 fill only the upper triangle,
    ''' which Store relies on and BForceCalc mirrors before use.
    ''' </summary>
    Private Ek(,) As Double
    ''' <summary>
    ''' Smallest step KHSolver allows for each of its two variables.
    ''' </summary>
    Private EpsX(2) As Single
    ''' <summary>
    ''' Eu holds the nodal displacements of the element in local DOF order, Sgaus the stress
    ''' components at the nine Gauss points, and Spoint the same components extrapolated to the
    ''' eight element nodes.
    ''' </summary>
    Private Eu(), Sgaus(,), Spoint(,) As Double
    ''' <summary>
    ''' Per output column, the extreme nodal stress found so far; StressOut2 updates it and ResFile4
    ''' prints it.
    ''' </summary>
    Private StMax(9) As Single
    ''' <summary>
    ''' Global right-hand side indexed by equation number. Loads are added into it, supports
    ''' overwrite entries, and after Solver2 it holds the displacements.
    ''' </summary>
    Private Tf() As Double
    ''' <summary>
    ''' Displacements of the previous pass. ElemMatrix and HLoadSet add them to node coordinates,
    ''' and the convergence test compares each new solution with them. It is allocated only when
    ''' KindDPL &gt; 0.
    ''' </summary>
    Private Tfx() As Single
    ''' <summary>
    ''' Tk is the packed upper-triangle skyline matrix, which Solver1 factors in place; Tp sums
    ''' nodal stresses per renumbered node before averaging.
    ''' </summary>
    Private Tk(), Tp(,) As Double
    ''' <summary>
    ''' Undeformed node coordinates of the current element, kept during the stress stage when
    ''' KindDPL &gt; 0.
    ''' </summary>
    Private XEI(), YEI() As Single
    ''' <summary>
    ''' Global coordinates of the nine Gauss points, set by JacobElem. XG also serves as the radius
    ''' for axisymmetric weighting and for the hoop strain term.
    ''' </summary>
    Private XG(9), YG(9) As Double
    ''' <summary>
    ''' XGI and YGI hold undeformed Gauss-point coordinates from GausInit; Xvar holds the two local
    ''' coordinates that KHSolver is moving.
    ''' </summary>
    Private XGI(), YGI(), Xvar(2) As Single
    ''' <summary>
    ''' Set by FALoadSet when a positional load lies outside the model; the run then stops.
    ''' </summary>
    Private KoutFA As Integer

    ''' <summary>
    ''' Computes support reactions as the internal nodal forces Ek·u of each element touching a
    ''' restrained node, summed over those elements. ElemMatrix2 rebuilds the stiffness, and the
    ''' displacements come from Tf, so this must run after Solver2 and SlopeReset. Directions not
    ''' fixed in Jdirect print zero. For sloped supports the summed force is rotated into the slope
    ''' frame, and only its component across the slope is printed.
    ''' </summary>
    Private Sub BForceCalc()
        'Reaction force calculation
        Dim sbuf As String
        Dim i, id, ie, j, je, js, jsp, k, ni, ns As Integer
        Dim wtf As Single
        Dim e, h, rnu As Double
        Dim el1(Ndim) As Single
        Dim WKx(), WK2() As Single
        ' WKx receives the displacement vector of the element and WK2 the resulting element
        ' forces, both of length Nvar in local DOF order.
        ReDim WKx(Nvar), WK2(Nvar)
        Select Case Ntype
            Case Is = 3
                sbuf = "＜節点番号、Ｗ、Ｍθx、Ｍθy＞"
            Case Is = 4
                sbuf = "＜節点番号、Ｆr、Ｆz＞"
            Case Else
                sbuf = "＜節点番号、Ｆx、Ｆy＞"
        End Select
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊ 拘束節点の反力 ＊＊")
        SwK.WriteLine(sbuf)
        ' jsp is the material cache for ElemMatrix2; starting it at 0 forces D to be built for the
        ' first element.
        jsp = 0
        For i = 1 To Nbound
            For k = 1 To Ndim
                el1(k) = 0.0F
            Next k
            ' j is the original number of the restrained node. Elements are scanned for it, and je
            ' keeps its local position from 1 to 8.
            j = Nrest(i)
            For ie = 1 To Nelem
                je = 0
                For k = 1 To 8
                    If NNelem(ie, k) = j Then
                        je = k
                        Exit For
                    End If
                Next k
                If je > 0 Then
                    js = 0
                    For k = 1 To 8
                        ns = NNelem(ie, k)
                        ' Equations of a node start after Ndim*(Kcomp-1); for example, Ndim 2 and
                        ' Kcomp 5 give equations 9 and 10.
                        ni = Ndim * (Kcomp(ns) - 1)
                        For id = 1 To Ndim
                            js = js + 1
                            WKx(js) = Tf(ni + id)
                        Next id
                    Next k
                    'Selection of element type
                    Call ElemMatrix2(ie, jsp, e, h, rnu, WKx)
                    ' Mirror the upper triangle so that the full matrix-vector product below is
                    ' correct.
                    For id = 2 To Nvar
                        For k = 1 To id - 1
                            Ek(id, k) = Ek(k, id)
                        Next k
                    Next id
                    For id = 1 To Nvar
                        wtf = 0.0F
                        For k = 1 To Nvar
                            wtf = wtf + Ek(id, k) * WKx(k)
                        Next k
                        WK2(id) = wtf
                    Next id
                    ' The components of the restrained node sit from local position Ndim*(je-1)+1
                    ' onward; for example, je 3 with Ndim 2 takes WK2(5) and WK2(6).
                    k = Ndim * (je - 1)
                    For id = 1 To Ndim
                        k = k + 1
                        el1(id) = el1(id) + WK2(k)
                    Next id
                End If
            Next ie
            'Output of reaction
            sbuf = Str(j)
            For id = 1 To Ndim
                ' Free directions carry no reaction, so their summed internal force is discarded.
                If Jdirect(i, id) = 0 Then
                    'Non fixed direction
                    el1(id) = 0
                End If
                js = Jdirect(i, id)
                sbuf = sbuf & ",  " & Str(el1(id))
            Next id
            SwK.WriteLine(sbuf)
        Next i
        ' Sloped supports are handled only for kinds other than plates; the same per-element
        ' summation is repeated for each node in Nsrest.
        If Ntype <> 3 And Nslope > 0 Then
            Dim xa, ya, za, zrad As Single
            ' Degrees-to-radians factor, pi/180.
            zrad = 0.017453294F
            SwK.WriteLine("-----------------------------------------------")
            SwK.WriteLine("＊＊ 傾斜拘束節点の反力 ＊＊")
            sbuf = "＜節点番号、傾斜に垂直の力＞"
            SwK.WriteLine(sbuf)
            For i = 1 To Nslope
                For k = 1 To Ndim
                    el1(k) = 0.0F
                Next k
                j = Nsrest(i)
                For ie = 1 To Nelem
                    je = 0
                    For k = 1 To 8
                        If NNelem(ie, k) = j Then
                            je = k
                            Exit For
                        End If
                    Next k
                    If je > 0 Then
                        js = 0
                        For k = 1 To 8
                            ns = NNelem(ie, k)
                            ni = Ndim * (Kcomp(ns) - 1)
                            For id = 1 To Ndim
                                js = js + 1
                                WKx(js) = Tf(ni + id)
                            Next id
                        Next k
                        'Selection of element type
                        Call ElemMatrix2(ie, jsp, e, h, rnu, WKx)
                        For id = 2 To Nvar
                            For k = 1 To id - 1
                                Ek(id, k) = Ek(k, id)
                            Next k
                        Next id
                        For id = 1 To Nvar
                            wtf = 0.0F
                            For k = 1 To Nvar
                                wtf = wtf + Ek(id, k) * WKx(k)
                            Next k
                            WK2(id) = wtf
                        Next id
                        k = Ndim * (je - 1)
                        For id = 1 To Ndim
                            k = k + 1
                            el1(id) = el1(id) + WK2(k)
                        Next id
                    End If
                Next ie
                za = SAngle(i) * zrad
                xa = Math.Cos(za)
                ya = Math.Sin(za)
                ' Rotate the global force into the slope frame, the same rotation SlopeSet applied
                ' to the equations; WKx(2) is the component normal to the slope. For example, an
                ' angle of 90 gives xa 0 and ya 1, so WKx(2) = -el1(1).
                WKx(1) = xa * el1(1) + ya * el1(2)
                WKx(2) = xa * el1(2) - ya * el1(1)
                sbuf = Str(j) & ",  " & Str(WKx(2))
                SwK.WriteLine(sbuf)
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Fills B for Gauss point kg from the global derivatives Dx and Dy and the shape values left
    ''' by ShapeFunc and JacobElem, so both must have run for that point. For in-plane kinds node id
    ''' uses columns 2id-1 and 2id (id 2 gives 3 and 4). For plates it uses columns 3id-2 to 3id,
    ''' the first being the deflection.
    ''' </summary>
    Private Sub BMatrix(ByVal kg As Integer)
        'Calculation of strain matrix
        Dim i, id, ie, j As Integer
        ' B is cleared on each call because each node writes only its nonzero entries.
        For i = 1 To Nstress
            For j = 1 To Nvar
                B(i, j) = 0.0
            Next j
        Next i
        ie = 0
        For id = 1 To 8
            'Element type selection
            i = ie + 1
            Select Case Ntype
                Case Is <= 2
                    ie = i + 1
                    B(1, i) = Dx(id)
                    B(2, ie) = Dy(id)
                    B(3, i) = Dy(id)
                    B(3, ie) = Dx(id)
                Case Is = 3
                    ' Plate rows 4 and 5 are transverse shear: the derivative of the deflection
                    ' combined with minus the rotation in the next columns.
                    B(4, i) = Dy(id)
                    B(5, i) = Dx(id)
                    i = i + 1
                    ie = i + 1
                    ' Rows 1 to 3 are curvatures from the two rotations, all with a negative sign.
                    B(1, i) = -Dy(id)
                    B(2, ie) = -Dx(id)
                    B(3, i) = -Dx(id)
                    B(3, ie) = -Dy(id)
                    B(4, i) = -Shape(id)
                    B(5, ie) = -Shape(id)
                Case Is = 4
                    ie = i + 1
                    B(1, i) = Dx(id)
                    B(2, ie) = Dy(id)
                    ' Hoop strain is the radial displacement over the radius, so XG(kg) must
                    ' already hold the radius of this Gauss point.
                    B(3, i) = Shape(id) / XG(kg)
                    B(4, i) = Dy(id)
                    B(4, ie) = Dx(id)
            End Select
        Next id
    End Sub

    ''' <summary>
    ''' Objective for KHSolver: the squared distance between the point that local (s, t) maps to
    ''' through XE/YE and the target (xc, yc). Zero means that (s, t) is the exact local position of
    ''' the target.
    ''' </summary>
    Private Sub CalFunc(ByRef sf As Single, ByVal s As Single, ByVal t As Single, ByVal xc As Single, ByVal yc As Single)
        Dim i As Integer
        ' ShapeFuncS overwrites the shared Shape array.
        Call ShapeFuncS(s, t)
        Dim ckx, cky, scpx, scpy As Single
        scpx = 0.0F
        scpy = 0.0F
        For i = 1 To 8
            ckx = XE(i)
            cky = YE(i)
            scpx = scpx + Shape(i) * XE(i)
            scpy = scpy + Shape(i) * YE(i)
        Next i
        ckx = scpx - xc
        cky = scpy - yc
        sf = ckx * ckx + cky * cky
    End Sub

    ''' <summary>
    ''' Integrates one element with the Ngaus×Ngaus rule. With istage 0 it accumulates the upper
    ''' triangle of Ek and adds gravity and rotation loads into Tf. With istage above 0 it instead
    ''' computes the Gauss-point stresses Sgaus from Eu, which the caller must have filled. Points
    ''' are numbered m = Ngaus*(i-1)+j, giving 1 to 9 for the three-point rule.
    ''' </summary>
    Private Sub CoeffMatrix(ByVal ie As Integer, ByVal istage As Integer, ByVal h As Double, ByRef rnu As Double, ByVal ud As Double)
        'Stiffness calculation and B*Db
        Dim klow, kup As Integer
        Dim kgr, rjac, shape1, shforce, sux, suy, omega2 As Double
        Dim i, id, j, je, js, k, kd, ks, kv, m, n As Integer
        Dim wf, wfx As Double
        Dim sgx, sgy, sgxy, sgxz, sgyz As Double
        Dim wzo As Single
        Dim gravx(2) As Double
        'Gravity applied
        If KindGrav > 0 Then
            ' klow..kup selects which DOFs receive gravity: only the deflection for plates, only
            ' DOF 2 for axisymmetric, and both in-plane DOFs otherwise. gravx stays zero when
            ' KindGrav is 0.
            Select Case Ntype
                Case Is = 3
                    klow = 1
                    kup = 1
                    gravx(1) = GravMulti(1)
                Case Is = 4
                    klow = 2
                    kup = 2
                    gravx(2) = GravMulti(1)
                Case Else
                    klow = 1
                    kup = 2
                    gravx(1) = GravMulti(1)
                    gravx(2) = GravMulti(2)
            End Select
        End If
        'Revolution force
        If Ntype = 4 And KindRevF > 0 Then
            ' The centrifugal body force per volume is ud/AccGrav times the square of the angular
            ' speed Dpai*RevPS times the radius; it is added later to the radial DOF.
            shforce = ud / AccGrav
            kgr = Dpai * RevPS
            omega2 = kgr * kgr
        End If
        m = 0
        For i = 1 To Ngaus
            sux = PosGaus(i)
            For j = 1 To Ngaus
                suy = PosGaus(j)
                m = m + 1
                'Shape function calculation at the gauss point
                Call ShapeFunc(sux, suy)
                'Jacobian calculation at the gauss point
                Call JacobElem(ie, m, rjac)
                If istage > 0 And KindDPL > 0 Then Call GausInit(m)
                ' The integration weight is the Jacobian determinant times both Gauss weights.
                ' Plane kinds multiply by the thickness h and axisymmetric by Dpai times the
                ' radius. Plates keep plain area because the thickness is inside D.
                wf = rjac * WeightG(i) * WeightG(j)
                'Justify the coordinate 
                Select Case Ntype
                    Case Is < 3
                        wf = wf * h
                    Case Is = 4
                        wf = wf * Dpai * XG(m)
                    Case Else
                End Select
                If istage = 0 Then
                    'Gravity force,Revolution force
                    If KindGrav > 0 Then
                        ' For plates wf lacks the thickness, so the gravity load per area there is
                        ' ud times h.
                        wfx = ud * wf
                        If Ntype = 3 Then
                            wfx = wfx * h
                        End If
                        For id = 1 To 8
                            je = NNelem(ie, id)
                            ' js is the equation just before the first DOF of the node; adding k
                            ' picks the gravity directions.
                            js = Ndim * (Kcomp(je) - 1)
                            shape1 = wfx * Shape(id)
                            For k = klow To kup
                                n = js + k
                                Tf(n) = Tf(n) + shape1 * gravx(k)
                            Next k
                        Next id
                    End If
                    If Ntype = 4 And KindRevF > 0 Then
                        For id = 1 To 8
                            je = NNelem(ie, id)
                            ' The radial DOF is the first one of the node.
                            js = Ndim * (Kcomp(je) - 1) + 1
                            shape1 = shforce * Shape(id) * wf
                            Tf(js) = Tf(js) + shape1 * omega2 * XG(m)
                        Next id
                    End If
                End If
                'B and D matrix,Db calculation
                Call BMatrix(m)
                ' Db = D·B at this Gauss point is needed both by the stiffness sum and by the
                ' stress evaluation.
                For ks = 1 To Nstress
                    For kv = 1 To Nvar
                        Db(ks, kv) = 0.0
                        For k = 1 To Nstress
                            Db(ks, kv) = Db(ks, kv) + D(ks, k) * B(k, kv)
                        Next k
                    Next kv
                    'Stress calculation at the Gauss point
                    If istage > 0 Then
                        ' Stress component ks at point m is row ks of Db times the element
                        ' displacements Eu.
                        Sgaus(m, ks) = 0.0
                        n = 0
                        For id = 1 To 8
                            For kd = 1 To Ndim
                                n = n + 1
                                Sgaus(m, ks) = Sgaus(m, ks) + Db(ks, n) * Eu(n)
                            Next kd
                        Next id
                    End If
                Next ks
                If istage = 0 Then
                    'Ek=Ek+(Bt*De*B) w*J
                    For kv = 1 To Nvar
                        ' Only k ≥ kv is summed; the lower triangle stays zero and Store never
                        ' reads it.
                        For k = kv To Nvar
                            For ks = 1 To Nstress
                                Ek(kv, k) = Ek(kv, k) + B(ks, kv) * Db(ks, k) * wf
                            Next ks
                        Next k
                    Next kv
                Else
                    Select Case Ntype
                        Case Is = 2
                            ' The out-of-plane stress of plane strain, ν(σx+σy), goes into the
                            ' extra column that InitialSet1 reserved.
                            Sgaus(m, Nstress + 1) = rnu * (Sgaus(m, 1) + Sgaus(m, 2))
                        Case Is = 3
                            'Convert the MX to ML
                            wzo = -h * h / 6.0F
                            sgx = Sgaus(m, 1) / wzo
                            sgy = Sgaus(m, 2) / wzo
                            sgxy = Sgaus(m, 3) / wzo
                            sgxz = Sgaus(m, 4) * 1.5 / h
                            sgyz = Sgaus(m, 5) * 1.5 / h
                            'Exchange of angle data
                            Sgaus(m, 1) = sgy
                            Sgaus(m, 2) = sgx
                            Sgaus(m, 3) = sgxy
                            Sgaus(m, 4) = sgyz
                            Sgaus(m, 5) = sgxz
                    End Select
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Stiffness-only integration with the same weighting as the istage 0 branch of CoeffMatrix but
    ''' without body loads or stresses, so Tf is left untouched. It relies on ElemMatrix2 having set
    ''' XE/YE and D.
    ''' </summary>
    Private Sub CoeffMatrix2(ByVal ie As Integer, ByVal h As Double, ByRef rnu As Double)
        'Stiffness calculation of dynamic analysis
        Dim kg As Integer
        Dim rjac, weig As Double
        Dim i, id, j, ks, kv As Integer
        Dim sxi, sxj As Double
        kg = 0
        For i = 1 To Ngaus
            sxi = PosGaus(i)
            For j = 1 To Ngaus
                sxj = PosGaus(j)
                kg = kg + 1
                Call ShapeFunc(sxi, sxj)
                'Jacobian calculating
                Call JacobElem(ie, kg, rjac)
                weig = rjac * WeightG(i) * WeightG(j)
                Select Case Ntype
                    Case Is < 3
                        weig = weig * h
                    Case Is = 4
                        weig = weig * Dpai * XG(kg)
                End Select
                Call BMatrix(kg)
                For ks = 1 To Nstress
                    For kv = 1 To Nvar
                        Db(ks, kv) = 0.0
                        For id = 1 To Nstress
                            Db(ks, kv) = Db(ks, kv) + D(ks, id) * B(id, kv)
                        Next id
                    Next kv
                Next ks
                For kv = 1 To Nvar
                    For id = kv To Nvar
                        For ks = 1 To Nstress
                            Ek(kv, id) = Ek(kv, id) + B(ks, kv) * Db(ks, id) * weig
                        Next ks
                    Next id
                Next kv
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Returns in acos the unit vector from point aval1 to point aval2, using elements 1 and 2 of
    ''' each. Coincident points make el2 zero, and the Single division then gives NaN components
    ''' rather than raising an exception.
    ''' </summary>
    Private Sub CosCalc2(ByVal aval1() As Single, ByVal aval2() As Single, ByRef acos() As Single)
        'Coordinate system definition
        'Calculation of length composing the element and direction cosine
        Dim i As Integer
        Dim el2 As Single
        Dim sx(2) As Single
        For i = 1 To 2
            sx(i) = aval2(i) - aval1(i)
        Next i
        el2 = 0.0F
        For i = 1 To 2
            el2 = el2 + sx(i) * sx(i)
        Next i
        el2 = Math.Sqrt(el2)
        For i = 1 To 2
            acos(i) = sx(i) / el2
        Next i
    End Sub

    ''' <summary>
    ''' Writes each entry of Tf with its equation number to FEM2debug2.dat in DirOpen, then stops in
    ''' an attached debugger.
    ''' </summary>
    Private Sub Debug2()
        Dim sbuf, fname As String
        Dim unum As Integer
        Dim i As Integer
        unum = FreeFile()
        fname = DirOpen & "\FEM2debug2.dat"
        FileOpen(unum, fname, OpenMode.Output)
        sbuf = "右辺ベクトル"
        WriteLine(unum, sbuf)
        WriteLine(unum, "行番号、右辺値")
        For i = 1 To Nall
            sbuf = Str(i)
            sbuf = sbuf & ",  " & Str(Tf(i))
            PrintLine(unum, sbuf)
        Next i
        FileClose(unum)
        System.Diagnostics.Debugger.Break()
    End Sub

    ''' <summary>
    ''' Prepares element ie and calls CoeffMatrix. kb, e, h, rnu and ud are caches owned by the
    ''' caller: D and the material values are rebuilt only when NumMat(ie) differs from kb. The
    ''' caller must therefore pass the same variables for each element and start kb at 0. NPrefer
    ''' receives the global equation of each local DOF for Store.
    ''' </summary>
    Private Sub ElemMatrix(ByVal ie As Integer, ByVal istage As Integer, ByRef kb As Integer, ByRef e As Double, ByRef h As Double, ByRef rnu As Double, ByRef ud As Double)
        Dim k, kkk, kmat, ns As Integer
        Dim cks, pks As Double
        Dim i, id, j As Integer
        kmat = NumMat(ie)
        If kmat <> kb Then
            For id = 1 To Nstress
                For j = 1 To Nstress
                    D(id, j) = 0.0
                Next j
            Next id
            kb = kmat
            'Elastic constant and Shear deformation coefficient
            e = DataMat(kmat, 1)
            rnu = DataMat(kmat, 2)
            'Element kind selection
            If Ntype < 4 Then
                h = DataMat(kmat, 3)
                ud = DataMat(kmat, 4)
            Else
                ud = DataMat(kmat, 3)
            End If
            Select Case Ntype
                Case Is = 1 'Plane stress
                    ' Plane stress uses E/(1-ν²) scaling. For example, E 1 and ν 0.3 give 1.0989
                    ' on the diagonal, 0.3297 for the coupling and 0.3846 for shear.
                    cks = e / (1.0 - rnu * rnu)
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(1, 2) = cks * rnu
                    D(2, 1) = cks * rnu
                    D(3, 3) = cks * (1.0 - rnu) / 2.0
                Case Is = 2 'Plane strain
                    ' Plane strain puts E(1-ν)/((1+ν)(1-2ν)) on the diagonal; ν = 0.5 makes the
                    ' divisor zero.
                    cks = e * (1.0 - rnu) / ((1.0 + rnu) * (1.0 - 2.0 * rnu))
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(1, 2) = cks * rnu / (1.0 - rnu)
                    D(2, 1) = D(1, 2)
                    D(3, 3) = cks * (1.0 - 2.0 * rnu) / (2.0 * (1.0 - rnu))
                Case Is = 3 'Plate
                    ' Plate bending rigidity Eh³/(12(1-ν²)) fills rows 1 to 3. The shear rows get
                    ' Eh/(2.4(1+ν)), which is 5/6 of the shear modulus times h.
                    D(1, 1) = e * (h ^ 3) / (12.0 * (1.0 - rnu * rnu))
                    D(1, 2) = rnu * D(1, 1)
                    D(2, 1) = D(1, 2)
                    D(3, 3) = (1.0 - rnu) * D(1, 1) / 2.0
                    D(4, 4) = e * h / (2.4 * (1.0 + rnu))
                    D(2, 2) = D(1, 1)
                    D(5, 5) = D(4, 4)
                Case Is = 4 'Axisymmetric
                    ' Axisymmetric uses the 3D isotropic block for radial, axial and hoop strains,
                    ' with shear in row 4.
                    cks = e * (1.0 - rnu) / ((1.0 + rnu) * (1.0 - 2.0 * rnu))
                    pks = cks * rnu / (1.0 - rnu)
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(3, 3) = cks
                    D(1, 2) = pks
                    D(2, 1) = pks
                    D(1, 3) = pks
                    D(3, 1) = pks
                    D(2, 3) = pks
                    D(3, 2) = pks
                    D(4, 4) = cks * (1.0 - 2.0 * rnu) / (2.0 * (1.0 - rnu))
                Case Else
            End Select
        End If
        ' Only the upper triangle is cleared, matching what CoeffMatrix writes.
        For id = 1 To Nvar
            For j = id To Nvar
                Ek(id, j) = 0.0
            Next j
        Next id
        'Element matrix generation
        k = 0
        For id = 1 To 8
            kkk = NNelem(ie, id)
            XE(id) = X(kkk)
            YE(id) = Y(kkk)
            ' XEI/YEI keep the undeformed coordinates for GausInit during the stress stage.
            If istage > 0 And KindDPL > 0 Then
                XEI(id) = X(kkk)
                YEI(id) = Y(kkk)
            End If
            ' ns counts up through the equations of the node, so NPrefer(k) is the equation of
            ' local DOF k; for example, Ndim 3 and Kcomp 2 give 4, 5 and 6.
            ns = Ndim * (Kcomp(kkk) - 1)
            For i = 1 To Ndim
                k = k + 1
                ns = ns + 1
                NPrefer(k) = ns
                ' When KindDPL > 0, the previous solution in Tfx shifts the coordinates: the first
                ' DOF is added to x and the second to y. Stiffness and loads are therefore formed
                ' on the deformed shape.
                If KindDPL > 0 Then
                    'Reflesh for damage body
                    Select Case i
                        Case Is = 1
                            XE(id) = XE(id) + Tfx(ns)
                        Case Is = 2
                            YE(id) = YE(id) + Tfx(ns)
                    End Select
                End If
            Next i
        Next id
        Call CoeffMatrix(ie, istage, h, rnu, ud)
    End Sub

    ''' <summary>
    ''' Does the same material caching and element setup as ElemMatrix but without unit weight,
    ''' NPrefer or loads. When KindDPL &gt; 0, coordinates are shifted by zbuf, which holds
    ''' displacements in local DOF order. It ends in CoeffMatrix2, so only Ek changes.
    ''' </summary>
    Private Sub ElemMatrix2(ByVal ie As Integer, ByRef kb As Integer, ByRef e As Double, ByRef h As Double, ByRef rnu As Double, ByVal zbuf() As Single)
        'Element matrix generation for the dynamic response analysis
        Dim k, kkk, kmat As Integer
        Dim cks, pks As Double
        Dim i, id, j As Integer
        kmat = NumMat(ie)
        If kmat <> kb Then
            For id = 1 To Nstress
                For j = 1 To Nstress
                    D(id, j) = 0.0
                Next j
            Next id
            kb = kmat
            'Elastic constant and Shear deformation coefficient
            e = DataMat(kmat, 1)
            rnu = DataMat(kmat, 2)
            'Element kind selection
            If Ntype < 4 Then
                h = DataMat(kmat, 3)
            End If
            Select Case Ntype
                Case Is = 1 'Plane stress
                    cks = e / (1.0 - rnu * rnu)
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(1, 2) = cks * rnu
                    D(2, 1) = cks * rnu
                    D(3, 3) = cks * (1.0 - rnu) / 2.0
                Case Is = 2 'Plane strain
                    cks = e * (1.0 - rnu) / ((1.0 + rnu) * (1.0 - 2.0 * rnu))
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(1, 2) = cks * rnu / (1.0 - rnu)
                    D(2, 1) = D(1, 2)
                    D(3, 3) = cks * (1.0 - 2.0 * rnu) / (2.0 * (1.0 - rnu))
                Case Is = 3 'Plate
                    D(1, 1) = e * (h ^ 3) / (12.0 * (1.0 - rnu * rnu))
                    D(1, 2) = rnu * D(1, 1)
                    D(2, 1) = D(1, 2)
                    D(3, 3) = (1.0 - rnu) * D(1, 1) / 2.0
                    D(4, 4) = e * h / (2.4 * (1.0 + rnu))
                    D(2, 2) = D(1, 1)
                    D(5, 5) = D(4, 4)
                Case Is = 4 'Axisymmetric
                    cks = e * (1.0 - rnu) / ((1.0 + rnu) * (1.0 - 2.0 * rnu))
                    pks = cks * rnu / (1.0 - rnu)
                    D(1, 1) = cks
                    D(2, 2) = cks
                    D(3, 3) = cks
                    D(1, 2) = pks
                    D(2, 1) = pks
                    D(1, 3) = pks
                    D(3, 1) = pks
                    D(2, 3) = pks
                    D(3, 2) = pks
                    D(4, 4) = cks * (1.0 - 2.0 * rnu) / (2.0 * (1.0 - rnu))
                Case Else
            End Select
        End If
        For id = 1 To Nvar
            For j = id To Nvar
                Ek(id, j) = 0.0
            Next j
        Next id
        'Element matrix generation
        k = 0
        For id = 1 To 8
            kkk = NNelem(ie, id)
            XE(id) = X(kkk)
            YE(id) = Y(kkk)
            For i = 1 To Ndim
                k = k + 1
                ' zbuf is indexed by the running local DOF k, so with Ndim 2 node id uses
                ' zbuf(2id-1) and zbuf(2id).
                If KindDPL > 0 Then
                    'Reflesh for damage body
                    Select Case i
                        Case Is = 1
                            XE(id) = XE(id) + zbuf(k)
                        Case Is = 2
                            YE(id) = YE(id) + zbuf(k)
                    End Select
                End If
            Next i
        Next id
        Call CoeffMatrix2(ie, h, rnu)
    End Sub

    ''' <summary>
    ''' Distributes each point load given by coordinates (XFA, YFA) to the eight nodes of the
    ''' element that contains it, weighted by the shape values at its local coordinates, and adds
    ''' those shares to Tf. A point with no containing element sets KoutFA and returns at once,
    ''' leaving the later loads unapplied.
    ''' </summary>
    Private Sub FALoadSet()
        'Load vector of concentrated point loads
        Dim i, id, ie, j, je, it, jt As Integer
        Dim wxa, wya As Single
        Dim wx, wy, wsmin, wfmin As Single
        CInc = 3.0F
        CRed = 0.2F
        For i = 1 To NforceA
            wxa = XFA(i)
            wya = YFA(i)
            ' ie is read back after ElemFA, and 0 is treated as outside the model.
            ElemFA(ie, wxa, wya)
            If ie = 0 Then
                MsgBox("座標位置荷重の座標が構造外にあります！", , "データエラー")
                KoutFA = 1
                Exit Sub
            End If
            'Setting of the proper element
            For id = 1 To 8
                ' XE/YE must hold the nodes of this element because CalFunc maps local coordinates
                ' through them.
                XE(id) = X(NNelem(ie, id))
                YE(id) = Y(NNelem(ie, id))
            Next id
            ' The search starts at local (0.2, 0.2) and runs at most 100 iterations; the result
            ' replaces wx and wy.
            wx = 0.2F
            wy = 0.2F
            'Search for the internal coordinate ksi and eta
            Call KHSolver(it, 100, wsmin, wfmin, wx, wy, wxa, wya)
            ' The shape values at the found point are the load shares; they sum to 1, so the total
            ' load is preserved.
            Call ShapeFuncS(wx, wy)
            For id = 1 To 8
                'Setting of point load information
                je = NNelem(ie, id)
                jt = Ndim * (Kcomp(je) - 1)
                For j = 1 To Ndim
                    it = jt + j
                    Tf(it) = Tf(it) + Shape(id) * ForceA(i, j)
                Next j
            Next id
        Next i
    End Sub

    ''' <summary>
    ''' Copies nodal loads into Tf by assignment, not addition, so it must run before anything adds
    ''' into Tf; LoadSet calls it first. A node listed twice keeps only its last entry.
    ''' </summary>
    Private Sub FLoadSet()
        'Load vector of node point load
        Dim i, id, js, jw, ns As Integer
        For i = 1 To Nforce
            ns = KPforce(i)
            js = Ndim * (Kcomp(ns) - 1)
            For id = 1 To Ndim
                jw = js + id
                Tf(jw) = Force(i, id)
            Next id
        Next i
    End Sub

    ''' <summary>
    ''' Maps the current Shape values through the undeformed XEI/YEI to give the position of Gauss
    ''' point kg before deformation; ShapeFunc must already have run for that point.
    ''' </summary>
    Private Sub GausInit(ByVal kg As Integer)
        'Initial coordinate of all Gauss point
        Dim i As Integer
        XGI(kg) = 0.0F
        YGI(kg) = 0.0F
        For i = 1 To 8
            XGI(kg) = XGI(kg) + XEI(i) * Shape(i)
            YGI(kg) = YGI(kg) + YEI(i) * Shape(i)
        Next i
    End Sub

    ''' <summary>
    ''' Adds distributed edge loads for kinds other than plates. Each surface row lists three nodes
    ''' of a quadratic edge, the middle one second, with the pressures Pnorm and Ptang. The edge is
    ''' integrated with SideJacob at each Gauss point and shared among the three nodes by their edge
    ''' shape values.
    ''' </summary>
    Private Sub HLoadSet()
        'Load vector of hydraulic load
        Dim i, ie, j, je, jz, jtype, jbuf, jt, k, smat As Integer
        Dim sux, suy, dj, shforce As Double
        Dim sp As Double
        For i = 1 To Nsurf
            ie = KPsurf(i, 1)
            je = KPsurf(i, 2)
            jtype = KPsurf(i, 3)
            For j = 1 To 3
                jbuf = KPsurf(i, j)
                XE(j) = X(jbuf)
                YE(j) = Y(jbuf)
                ' When KindDPL > 0 the edge follows the deformed shape through Tfx.
                If KindDPL > 0 Then
                    jt = Ndim * (Kcomp(jbuf) - 1)
                    XE(j) = XE(j) + Tfx(jt + 1)
                    YE(j) = YE(j) + Tfx(jt + 2)
                End If
            Next j
            If Ntype < 3 Then
                ' Plane kinds need the thickness of the edge. With several materials it is taken
                ' from the first element having three of its nodes among the edge nodes.
                If Nmat = 1 Then
                    smat = 1
                Else
                    'Identification of the same material
                    For j = 1 To Nelem
                        jz = 0
                        For k = 1 To 8
                            jbuf = NNelem(j, k)
                            If jbuf = ie Or jbuf = je Or jbuf = jtype Then jz = jz + 1
                        Next k
                        If jz = 3 Then
                            smat = NumMat(j)
                            Exit For
                        End If
                    Next j
                End If
                sp = DataMat(smat, 3)
            End If
            For j = 1 To Ngaus
                ' sux and suy are dx/dr and dy/dr along the edge. They are left unnormalised
                ' because their length is ds/dr, which together with dj turns the sum into an
                ' integral over arc length.
                Call SideJacob(j, sux, suy, dj)
                ie = 1
                Do
                    je = KPsurf(i, ie)
                    ' Equations are formed as 2*Kcomp-1 and 2*Kcomp, so this path assumes two DOFs
                    ' per node; for example, Kcomp 4 gives 7 and 8.
                    jbuf = 2 * Kcomp(je)
                    je = jbuf - 1
                    shforce = Shape(ie) * dj
                    If Ntype < 3 Then
                        shforce = shforce * sp
                    End If
                    '+Pn
                    Tf(je) = Tf(je) + (Ptang(i) * sux - Pnorm(i) * suy) * shforce
                    '+Pt
                    Tf(jbuf) = Tf(jbuf) + (Pnorm(i) * sux + Ptang(i) * suy) * shforce
                    ie = ie + 1
                Loop Until ie > 3
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Plate pressure: here KPsurf(i,1) is an element number, and Pnorm is integrated over the
    ''' whole element area onto the first DOF (deflection) of each node with the 3×3 rule.
    ''' </summary>
    Private Sub HLoadSetB()
        'Bending element and hydraulic load
        Dim i, id, ie, ig, ic, it, jn, jz As Integer
        Dim sux, wj, ws, wf As Double
        For i = 1 To Nsurf
            ie = KPsurf(i, 1)
            'Read the coordinate of elements
            For id = 1 To 8
                jn = NNelem(ie, id)
                XE(id) = X(jn)
                YE(id) = Y(jn)
            Next id
            ic = 0
            For id = 1 To Ngaus
                ws = PosGaus(id)
                For ig = 1 To Ngaus
                    wj = PosGaus(ig)
                    'Shape function calculation at the gauss point
                    ic = ic + 1
                    Call ShapeFunc(ws, wj)
                    ' JacobElem also refreshes Dx, Dy, XG and YG, but only the determinant
                    ' returned in sux is used; a non-positive value ends the program inside
                    ' JacobElem.
                    Call JacobElem(ie, ic, sux)
                    wf = sux * WeightG(id) * WeightG(ig) * Pnorm(i)
                    For jz = 1 To 8
                        jn = NNelem(ie, jz)
                        it = Ndim * (Kcomp(jn) - 1) + 1
                        Tf(it) = Tf(it) + wf * Shape(jz)
                    Next jz
                Next ig
            Next id
        Next i
    End Sub

    ''' <summary>
    ''' Sets the sizes for each kind and allocates the working arrays, so it must run before TrSet,
    ''' InitialSet2 and any assembly. Plates have five stress resultants and three DOFs per node, 24
    ''' per element; other kinds have 16.
    ''' </summary>
    Private Sub InitialSet1()
        'Initial setting of numbers
        Dim irest As Integer
        Select Case Ntype
            Case Is = 3
                Nstress = 5
                Nvar = 24
            Case Is = 4
                Nstress = 4
                Nvar = 16
            Case Else
                Nstress = 3
                Nvar = 16
        End Select
        ' Plane strain stores one extra stress column for σz.
        If Ntype = 2 Then
            irest = Nstress + 1
        Else
            irest = Nstress
        End If
        'Number of all variables
        Nall = Ndim * Npoint
        ReDim NPrefer(Nvar)
        'Size of working array
        ReDim Ek(Nvar, Nvar)
        ReDim B(Nstress, Nvar), D(Nstress, Nstress)
        ReDim Db(Nstress, Nvar), Nw(Npoint), Eu(Nvar)
        ReDim Sgaus(9, irest), Spoint(8, irest), Tp(Npoint, irest)
        ReDim Tf(Nall)
        If KindDPL > 0 Then
            ReDim Tfx(Nall)
            ReDim XEI(8), YEI(8)
            ReDim XGI(9), YGI(9)
        End If
        'Data of Gauss point
        PosGaus(3) = 0.7745967F
        PosGaus(1) = -PosGaus(3)
        PosGaus(2) = 0.0F
        WeightG(1) = 5.0F / 9.0F
        WeightG(3) = WeightG(1)
        WeightG(2) = 8.0F / 9.0F
    End Sub

    ''' <summary>
    ''' Builds the skyline profile in two identical scans over the renumbered nodes: the first
    ''' counts entries to size Tk, and the second records Idiag. For node i the column starts at the
    ''' lowest-numbered node j, not below i-mb+1, that shares an element or a spring with it. All
    ''' DOFs of a node therefore share the same starting node.
    ''' </summary>
    Private Sub InitialSet2(ByVal mb As Integer)
        'Setting of variable numbers
        Dim ibuf() As Integer
        Dim i, ndiag, ie, imax, inx, id, j, jdf, jj, knx, l, m, ndg, nx, ny As Integer
        ReDim ibuf(Npoint)
        ndiag = 0
        ' The strictly lower entries of the node's own Ndim×Ndim diagonal block are not stored: 1
        ' for Ndim 2, 3 for Ndim 3.
        ndg = (Ndim * (Ndim - 1)) / 2
        For i = 1 To Npoint
            imax = i - mb + 1
            If imax < 0 Then imax = 1
            For l = imax To i
                ibuf(l) = 0
            Next l
            ' KRcomp turns the renumbered position i back into the original node number used by
            ' NNelem and KPspring; Kcomp maps the other way.
            inx = KRcomp(i)
            For ie = 1 To Nelem
                nx = 0
                For l = 1 To 8
                    If NNelem(ie, l) = inx Then
                        nx = 1
                        Exit For
                    End If
                Next l
                If nx > 0 Then
                    For l = 1 To 8
                        jdf = Kcomp(NNelem(ie, l))
                        ' Only neighbours numbered up to i matter, because only the upper triangle
                        ' is stored.
                        If jdf <= i Then ibuf(jdf) = 1
                    Next l
                End If
            Next ie
            If Nspring > 0 Then
                For l = 1 To Nspring
                    nx = KPspring(l, 1)
                    ny = KPspring(l, 2)
                    If nx = inx Then
                        If ny > 0 Then
                            jdf = Kcomp(ny)
                            If jdf <= i Then ibuf(jdf) = 1
                        End If
                    ElseIf ny = inx Then
                        jdf = Kcomp(nx)
                        If jdf <= i Then ibuf(jdf) = 1
                    End If
                Next l
            End If
            j = 0
            For l = imax To i
                If ibuf(l) > 0 Then
                    j = l
                    Exit For
                End If
            Next l
            ' Finding no neighbour means the node belongs to no element or spring; the program
            ' then stops with a message.
            If j = 0 Then
                MsgBox("対象列が見当たらないエラーが発生しました！", , "計算エラー")
                End
            End If
            jj = i - j + 1
            ' A column height of jj nodes gives jj*Ndim² entries minus the unstored lower part;
            ' for example, Ndim 2 and jj 3 give 12-1 = 11.
            ndiag = ndiag + jj * Ndim * Ndim - ndg
        Next i
        NumEff = ndiag
        ReDim Tk(NumEff), Idiag(Nall)
        ndiag = 0
        ndg = 0
        'Vector of skyline start
        For i = 1 To Npoint
            imax = i - mb + 1
            If imax < 0 Then imax = 1
            For l = imax To i
                ibuf(l) = 0
            Next l
            inx = KRcomp(i)
            For ie = 1 To Nelem
                nx = 0
                For l = 1 To 8
                    If NNelem(ie, l) = inx Then
                        nx = 1
                        Exit For
                    End If
                Next l
                If nx > 0 Then
                    For l = 1 To 8
                        jdf = Kcomp(NNelem(ie, l))
                        If jdf <= i Then ibuf(jdf) = 1
                    Next l
                End If
            Next ie
            If Nspring > 0 Then
                For l = 1 To Nspring
                    nx = KPspring(l, 1)
                    ny = KPspring(l, 2)
                    If nx = inx Then
                        If ny > 0 Then
                            jdf = Kcomp(ny)
                            If jdf <= i Then ibuf(jdf) = 1
                        End If
                    ElseIf ny = inx Then
                        jdf = Kcomp(nx)
                        If jdf <= i Then ibuf(jdf) = 1
                    End If
                Next l
            End If
            j = 0
            For l = imax To i
                If ibuf(l) > 0 Then
                    j = l
                    Exit For
                End If
            Next l
            ' DOF id of node i holds rows from the first DOF of node j down to its own diagonal,
            ' (i-j)*Ndim+id entries. For example, with Ndim 2 and j = i-2 the counts are 5 and
            ' then 6, matching the 11 counted above.
            For id = 1 To Ndim
                ndg = ndg + 1
                For l = j To i
                    If l = i Then
                        m = id
                    Else
                        m = Ndim
                    End If
                    For knx = 1 To m
                        ndiag = ndiag + 1
                    Next knx
                Next l
                Idiag(ndg) = ndiag
            Next id
        Next i
    End Sub

    ''' <summary>
    ''' Uses the current Shape, Ds and Dt values and the element coordinates XE/YE. It sets the
    ''' global position XG/YG(kg), returns det J in dj, and converts the local derivatives into the
    ''' global Dx and Dy through the inverse Jacobian.
    ''' </summary>
    Private Sub JacobElem(ByVal ie As Integer, ByVal kg As Integer, ByRef dj As Double)
        Dim d1, d2, d3, d4, a11, a12, a21, a22 As Double
        Dim sx As String
        Dim i As Integer
        XG(kg) = 0.0
        YG(kg) = 0.0
        d1 = 0.0
        d2 = 0.0
        d3 = 0.0
        d4 = 0.0
        For i = 1 To 8
            XG(kg) = XG(kg) + XE(i) * Shape(i)
            YG(kg) = YG(kg) + YE(i) * Shape(i)
            d1 = d1 + Ds(i) * XE(i)
            d2 = d2 + Ds(i) * YE(i)
            d3 = d3 + Dt(i) * XE(i)
            d4 = d4 + Dt(i) * YE(i)
        Next i
        ' J = [[dx/dξ, dy/dξ],[dx/dη, dy/dη]] = [[d1, d2],[d3, d4]].
        dj = d1 * d4 - d2 * d3
        ' A zero or negative value means a distorted element or nodes not in counterclockwise
        ' order (node 1 first, as in ShapeFunc). The result file written so far is closed and the
        ' program ends here.
        If dj <= 0.0 Then
            sx = "計算実行エラー"
            MsgBox("要素" & LTrim(Str(ie)) & "（ガウス点" & LTrim(Str(kg)) & "）でヤコビアン面積が負か０になりました。", , sx)
            SwK.Close()
            End
            Exit Sub
        End If
        ' The inverse of J is [[d4, -d2],[-d3, d1]]/dj, so Dx = (d4·Ds - d2·Dt)/dj and Dy =
        ' (-d3·Ds + d1·Dt)/dj.
        a11 = d4 / dj
        a22 = d1 / dj
        a12 = -d2 / dj
        a21 = -d3 / dj
        For i = 1 To 8
            Dx(i) = a11 * Ds(i) + a12 * Dt(i)
            Dy(i) = a21 * Ds(i) + a22 * Dt(i)
        Next i
    End Sub

    ''' <summary>
    ''' Finds the local coordinates (s, t) that minimise CalFunc by a coordinate-wise pattern
    ''' search. Each variable tries one step down and one up and keeps any improvement. Its relative
    ''' step grows by CInc after a success and shrinks by CRed after a failure. The iteration count
    ''' returns in k, the starting objective in s0 and the best value in sfm; CInc and CRed must be
    ''' set first.
    ''' </summary>
    Private Sub KHSolver(ByRef k As Integer, ByVal kmax As Integer, ByRef s0 As Single, ByRef sfm As Single, ByRef s As Single, ByRef t As Single, ByVal xc As Single, ByVal yc As Single)
        Dim kh, id, is1, kmodi, stx As Integer
        Dim sfun, styf, xr, xs As Single
        Dim xd() As Single
        Dim xhb() As Single
        Const nkh As Integer = 2
        Xvar(1) = s
        Xvar(2) = t
        kh = nkh
        For id = 1 To kh
            ' Each variable starts with a step of 10% of its value, never below 0.0001.
            Dratio(id) = 0.1F
            EpsX(id) = 0.0001F
        Next id
        ReDim xd(kh), xhb(kh)
        k = 0
        Call CalFunc(s0, s, t, xc, yc)
        sfm = s0
        Do
            kmodi = 0
            k = k + 1
            For id = 1 To kh
                styf = Xvar(id)
                xs = styf
                ' The step is relative to the variable, so near zero it falls back to EpsX; for
                ' example, s 0.2 with ratio 0.1 tests 0.18 and 0.22.
                sfun = styf * Dratio(id)
                If Math.Abs(sfun) < EpsX(id) Then sfun = EpsX(id)
                ' kmodi stays 0 only when neither the position nor the step of either variable
                ' changed since the last pass, which ends the search.
                If k = 1 Or xs <> xd(id) Or sfun <> xhb(id) Then kmodi = 1
                xd(id) = xs
                xhb(id) = sfun
                is1 = 0
                For stx = 1 To 2
                    If stx = 1 Then
                        Xvar(id) = styf - sfun
                    Else
                        Xvar(id) = styf + sfun
                    End If
                    Call CalFunc(xr, Xvar(1), Xvar(2), xc, yc)
                    If xr < sfm Then
                        is1 = 1
                        sfm = xr
                        xs = Xvar(id)
                    End If
                Next stx
                ' Restore the best value, or the original when both trials failed.
                Xvar(id) = xs
                If is1 > 0 Then
                    Dratio(id) = CInc * Dratio(id)
                Else
                    sfun = Dratio(id)
                    Dratio(id) = CRed * sfun
                    ' A shrink that would make the step smaller than EpsX is cancelled, so the
                    ' step eventually stops changing and the loop can end.
                    If Math.Abs(Xvar(id) * Dratio(id)) < EpsX(id) Then
                        Dratio(id) = sfun
                    End If
                End If
            Next id
        Loop Until k >= kmax Or kmodi <> 1
        s = Xvar(1)
        t = Xvar(2)
    End Sub

    ''' <summary>
    ''' Builds the external-load part of Tf; FLoadSet comes first because it assigns rather than
    ''' adds. Plates take pressure over elements through HLoadSetB, and the other kinds take it over
    ''' edges through HLoadSet.
    ''' </summary>
    Private Sub LoadSet()
        'Load vector calculation
        If Nforce > 0 Then
            'Point load
            Call FLoadSet()
        End If
        If NforceA > 0 Then
            'Concentrated point load
            Call FALoadSet()
        End If
        If Nsurf > 0 Then
            'Hydraulic load
            If Ntype = 3 Then
                Call HLoadSetB()
            Else
                Call HLoadSet()
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the primary sort, orders nodes within each run of equal primary keys by the other
    ''' coordinate: y when kind is 1, x otherwise. For example, keys 1, 2, 2, 2, 5 form one run at
    ''' positions 2 to 4, which is resorted on its own.
    ''' </summary>
    Private Sub MiniSort2(ByVal kind As Integer, ByRef nsort() As Integer, ByVal work() As Single, ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim iw, jw, ik, jp, lw, lwk, n As Integer
        Dim wl1 As Single
        Dim ibufs() As Integer
        Dim works() As Single
        ReDim ibufs(10), works(10)
        n = 1
        Do
            If work(n) = work(n + 1) Then
                wl1 = work(n)
                lw = n
                ' Extend the run while the key stays equal; lwk ends on its last position.
                For iw = n + 1 To Npoint
                    If wl1 <> work(iw) Then Exit For
                    lwk = iw
                Next iw
                jw = lwk - lw + 1
                ReDim ibufs(jw), works(jw)
                ik = 0
                For iw = lw To lwk
                    ik = ik + 1
                    ibufs(ik) = ik
                    jp = nsort(iw)
                    If kind = 1 Then
                        works(ik) = ybuf(jp)
                    Else
                        works(ik) = xbuf(jp)
                    End If
                Next iw
                ' ibufs starts as 1..jw, and after sorting it gives the offsets of the run in
                ' their new order; these are then mapped back to node numbers.
                Call ShellSortStd(jw, ibufs, works)
                For iw = 1 To jw
                    ik = lw + ibufs(iw) - 1
                    ibufs(iw) = nsort(ik)
                Next iw
                For iw = 1 To jw
                    jp = lw + iw - 1
                    nsort(jp) = ibufs(iw)
                Next iw
                ' Jump past the run just sorted.
                n = lwk + 1
            Else
                n = n + 1
            End If
        Loop Until n >= Npoint
    End Sub

    ''' <summary>
    ''' Tries node numberings sorted by x and by y and keeps the one with the smaller bandwidth. It
    ''' adopts that numbering into Kcomp only if it beats the current bandwidth mbx; otherwise mb is
    ''' reset to mbx and Kcomp stays as it was. KRcomp is then rebuilt as the inverse of Kcomp.
    ''' </summary>
    Private Sub PnumImproveNew(ByRef mb As Integer, ByVal mbx As Integer, ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim i, k, kd, kdx As Integer
        Dim xmi, wxmx, wymx As Single
        Dim kcbuf(Npoint), kstno As Integer
        'Draw permission information
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next i
        xmi = 1.2F
        k = 0
        Call AxisCheck(k, 1, Nelem, xmi, XaxisMin, wxmx, YaxisMin, wymx, X, Y)
        For i = 1 To 2
            Call ShellSort2(i, kcbuf, xbuf, ybuf)
            Call BandWidth2(mb, kcbuf)
            If i = 1 Then
                kd = 1
                kdx = mb
            Else
                ' The strict comparison keeps the x ordering when both bandwidths are equal.
                If mb < kdx Then
                    kd = i
                    kdx = mb
                End If
            End If
        Next i
        If kdx < mbx Then
            ' Re-run the chosen ordering, because after the loop kcbuf holds the y ordering.
            Call ShellSort2(kd, kcbuf, xbuf, ybuf)
            Call BandWidth2(mb, kcbuf)
            For k = 1 To Npoint
                Kcomp(k) = kcbuf(k)
            Next k
        Else
            'If the band width is not improved, the old numbers are used
            mb = mbx
        End If
        ' For example, Kcomp(7) = 2 gives KRcomp(2) = 7.
        For k = 1 To Npoint
            kstno = Kcomp(k)
            KRcomp(kstno) = k
        Next k
    End Sub

    ''' <summary>
    ''' Estimates the remaining time as elapsed seconds times the remaining fraction over the
    ''' completed fraction, and draws it on PictureBox1; for example, 10 s elapsed at 20% done gives
    ''' 40 s.
    ''' </summary>
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
        Dim gr As Graphics
        Dim sbuf, sws As String
        gr = PictureBox1.CreateGraphics()
        sws = ""
        ' Negative elapsed time is treated as a wrap past midnight, and one day is added.
        If b1 < 0.0F Then
            b1 = b1 + 24 * 60 * 60
        End If
        Dim rto As Single
        rto = b1 * rmesh / crate
        Call TimConv(sws, rto)
        sbuf = "残り " + sws
        gr.Clear(Color.White)
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        gr.DrawString(sbuf, fnt, Brushes.Black, 1, 1)
        fnt.Dispose()
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Creates the result writer on path Fy and writes the heading, the title and the input file
    ''' name Fm; it must run before any other output routine.
    ''' </summary>
    Private Sub ResFile1U()
        'Output of file pointer
        SwK = New System.IO.StreamWriter(Fy)
        SwK.WriteLine("＜＜２次元構造解析の計算結果＞＞")
        'Title
        SwK.WriteLine(Title)
        Dim sbuf As String
        sbuf = "［入力データファイル］," & Fm
        SwK.WriteLine(sbuf)
        SwK.WriteLine("-----------------------------------------------")
    End Sub

    ''' <summary>
    ''' Writes the bandwidth and NumEff, so it must follow InitialSet2.
    ''' </summary>
    Private Sub ResFile2U(ByVal mb As Integer)
        SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
        Dim sbuf As String
        sbuf = "バンド幅," & Str(mb)
        SwK.WriteLine(sbuf)
        sbuf = "保存配列のインデックス数," & Str(NumEff)
        SwK.WriteLine(sbuf)
        SwK.WriteLine("----------------------------------------------")
    End Sub

    ''' <summary>
    ''' Writes the solved displacements from Tf in original node order, finding the equations of
    ''' each node through Kcomp, and records the largest-magnitude value per component. For iterated
    ''' runs it first reports the convergence flag passed in iconv, the iteration count nk and the
    ''' last change ratio eps.
    ''' </summary>
    Private Sub ResFile3U(ByVal iconv As Integer, ByVal nk As Integer, ByVal eps As Single)
        Dim sbuf As String
        Dim id, js, jd As Integer
        Dim dv(3) As Single
        If KindDPL > 0 Then
            SwK.WriteLine("大変形計算を適用")
            If iconv = 0 Then
                sbuf = "非収束計算回数," & Str(nk)
            Else
                sbuf = "収束計算回数," & Str(nk)
            End If
            SwK.WriteLine(sbuf)
            sbuf = "誤差率," & Str(eps)
            SwK.WriteLine(sbuf)
            SwK.WriteLine("----------------------------------------------")
        End If
        'Output of displacement data
        sbuf = "＊＊ 変位等の出力 ＊＊"
        SwK.WriteLine(sbuf)
        Select Case Ntype
            Case Is < 3
                sbuf = "＜節点番号、δX、δY＞"
            Case Is = 3
                sbuf = "＜節点番号、δZ、θX、θY＞"
            Case Is = 4
                sbuf = "＜節点番号、δR、δZ＞"
        End Select
        SwK.WriteLine(sbuf)
        For jd = 1 To Npoint
            id = Ndim * (Kcomp(jd) - 1)
            For js = 1 To Ndim
                dv(js) = Tf(id + js)
                ' DispMax starts at 0, so a component that is zero everywhere keeps node 0 in
                ' KDispMax.
                If Math.Abs(dv(js)) > Math.Abs(DispMax(js)) Then
                    DispMax(js) = dv(js)
                    KDispMax(js) = jd
                End If
            Next js
            sbuf = Str(jd) & ",  " & Str(dv(1)) & ",  " & Str(dv(2))
            ' Only plates have a third component.
            If Ntype = 3 Then
                sbuf = sbuf & ",  " & Str(dv(3))
            End If
            SwK.WriteLine(sbuf)
        Next jd
    End Sub

    ''' <summary>
    ''' Writes the table of displacement and stress maxima padded to fixed columns, and builds the
    ''' same text in CalcRes for the final message box. The stress rows follow the column order that
    ''' StressOut2 uses for each Ntype.
    ''' </summary>
    Private Sub ResFile4()
        Dim sbuf, snote, shead As String
        Dim title(9) As String
        Dim i, nest As Integer
        Dim dbuf, dbufw As Single
        Dim k, kw As Integer

        sbuf = "-------------------------------------------------------"
        snote = "注）σmax、σminは正負込みの最大、最小。その他は絶対値の最大。"
        shead = "変数項目、  最大値、        節点番号"
        SwK.WriteLine(sbuf)
        SwK.WriteLine("＜最大値データ＞")
        SwK.WriteLine(snote)
        SwK.WriteLine(shead)

        CalcRes = "＜最大値データ＞" & Cr & snote
        CalcRes = CalcRes & Cr & shead

        Select Case Ntype
            Case Is = 3
                title(1) = "δZ"
                title(2) = "θX"
                title(3) = "θY"
                nest = 3
            Case Is = 4
                title(1) = "δR"
                title(2) = "δZ"
                nest = 2
            Case Else
                title(1) = "δX"
                title(2) = "δY"
                nest = 2
        End Select
        For i = 1 To nest
            sbuf = title(i) & ",  "
            ' Space pads the label to 10 characters and the value to 30; Len counts characters, so
            ' full-width labels pad the same as narrow ones.
            sbuf = sbuf & Space(10 - Len(sbuf)) & Str(DispMax(i)) & ",  "
            sbuf = sbuf & Space(30 - Len(sbuf)) & Str(KDispMax(i))
            SwK.WriteLine(sbuf)
            CalcRes = CalcRes & vbCrLf & sbuf
        Next i
        Select Case Ntype
            Case Is = 1
                title(1) = "σx"
                title(2) = "σy"
                title(3) = "τxy"
                title(4) = "σmax"
                title(5) = "σmin"
                title(6) = "τmax"
                title(7) = "σmises"
                nest = 7
            Case Is = 2
                title(1) = "σx"
                title(2) = "σy"
                title(3) = "σz"
                title(4) = "τxy"
                title(5) = "σmax"
                title(6) = "σmin"
                title(7) = "τmax"
                title(8) = "σmises"
                nest = 8
            Case Is = 3
                title(1) = "σx"
                title(2) = "σy"
                title(3) = "τxy"
                title(4) = "τxz"
                title(5) = "τyz"
                title(6) = "σmax"
                title(7) = "σmin"
                title(8) = "τmax"
                title(9) = "σmises"
                nest = 9
                'σmax(mini)correspond and sign contradict for composite 
                dbuf = -StMax(6)
                k = KStMax(6)
                dbufw = -StMax(7)
                kw = KStMax(7)
                If dbufw > StMax(6) Then
                    StMax(6) = dbufw
                    KStMax(6) = kw
                End If
                If dbuf < StMax(7) Then
                    StMax(7) = dbuf
                    KStMax(7) = k
                End If
            Case Is = 4
                title(1) = "σr"
                title(2) = "σz"
                title(3) = "σθ"
                title(4) = "τrz"
                title(5) = "σmax"
                title(6) = "σmin"
                title(7) = "τmax"
                title(8) = "σmises"
                nest = 8
        End Select
        For i = 1 To nest
            sbuf = title(i) & ",  "
            sbuf = sbuf & Space(10 - Len(sbuf)) & Str(StMax(i)) & ",  "
            sbuf = sbuf & Space(30 - Len(sbuf)) & Str(KStMax(i))
            SwK.WriteLine(sbuf)
            CalcRes = CalcRes & vbCrLf & sbuf

        Next i
    End Sub

    ''' <summary>
    ''' Imposes the displacement ub on equation k of the skyline system while keeping it symmetric.
    ''' Each stored entry of column k above the diagonal, and of row k in later columns, is moved to
    ''' the right-hand side as -K·ub and then zeroed. The diagonal then becomes 1 and Tf(k) becomes
    ''' ub. It must follow all stiffness assembly, springs included.
    ''' </summary>
    Private Sub RestCond(ByVal k As Integer, ByVal mb As Integer, ByVal ub As Double)
        'Set of displacement boundary condition,k is one of variables
        Dim i, in1, m, n As Integer
        If k > 1 Then
            n = k - mb + 1
            If n < 1 Then n = 1
            ' Candidates are the rows within mb of k; the test n > Idiag(k-1) checks that row i
            ' really lies in the stored profile of column k.
            For i = n To k - 1
                in1 = k - i
                n = Idiag(k) - in1
                If n > Idiag(k - 1) Then
                    ' For example, ub 0.01 and K(i,k) 200 lower Tf(i) by 2.
                    If ub <> 0.0# Then Tf(i) = Tf(i) - Tk(n) * ub
                    Tk(n) = 0.0#
                End If
            Next i
        End If
        If k < Nall Then
            in1 = mb
            ' Clip the row scan at the last equation.
            If k + mb - 1 > Nall Then in1 = Nall - k + 1
            ' Row k in column m = k+i-1 sits at Idiag(m)-(m-k) = Idiag(k+i-1)-i+1; the profile
            ' test skips columns that start below row k.
            For i = 2 To in1
                n = Idiag(k + i - 1) - i + 1
                If n > Idiag(k + i - 2) Then
                    If ub <> 0.0# Then
                        m = k + i - 1
                        Tf(m) = Tf(m) - Tk(n) * ub
                    End If
                    Tk(n) = 0.0#
                End If
            Next i
        End If
        'Set of diagonal component,load vector
        n = Idiag(k)
        Tk(n) = 1.0#
        Tf(k) = ub
    End Sub

    ''' <summary>
    ''' Fixes the radial displacement to zero at each node on the axis, which by symmetry cannot
    ''' move radially. A node counts as on the axis when |X| is below a millionth of the largest
    ''' element radius.
    ''' </summary>
    Private Sub RestRTreat(ByVal mb As Integer)
        Dim i, k As Integer
        Dim rmax, rlim As Single
        'Center point treatment
        Call RMaxCalc(rmax)
        rlim = 0.000001 * rmax
        Dim ub As Single
        ub = 0.0F
        For i = 1 To Npoint
            If Math.Abs(X(i)) < rlim Then
                k = Ndim * (Kcomp(i) - 1) + 1
                Call RestCond(k, mb, ub)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Largest |X| over all element nodes; it is 0 when there are no elements.
    ''' </summary>
    Private Sub RMaxCalc(ByRef rmax As Single)
        rmax = 0.0F
        Dim ie, is1, ks As Integer
        Dim rbuf As Single
        For ie = 1 To Nelem
            For is1 = 1 To 8
                ks = NNelem(ie, is1)
                rbuf = Math.Abs(X(ks))
                If rbuf > rmax Then rmax = rbuf
            Next is1
        Next ie
    End Sub

    ''' <summary>
    ''' Evaluates the eight serendipity shape functions and their ξ and η derivatives at (s, t) into
    ''' the shared Shape, Ds and Dt arrays. Nodes run counterclockwise from corner (-1,-1): nodes 3,
    ''' 5 and 7 are the corners (1,-1), (1,1) and (-1,1), and nodes 2, 4, 6 and 8 are the mid-sides
    ''' (0,-1), (1,0), (0,1) and (-1,0). For example, at (-1,-1) Shape(1) is 1 and all others are 0.
    ''' </summary>
    Friend Shared Sub ShapeFunc(ByVal s As Double, ByVal t As Double)
        Dim as2, as4, at2, at4, st2, st4, sx, tx As Double
        sx = s * 2.0
        tx = t * 2.0
        as2 = s * s
        at2 = t * t
        st2 = s * t
        ' as4 = s²t and at4 = st² are the cubic terms, and st4 = 2st.
        as4 = as2 * t
        at4 = s * at2
        st4 = st2 * 2.0
        'shape function
        Shape(1) = (-1.0 + st2 + as2 + at2 - as4 - at4) / 4.0
        Shape(2) = (1.0 - t - as2 + as4) / 2.0
        Shape(3) = (-1.0 - st2 + as2 + at2 - as4 + at4) / 4.0
        Shape(4) = (1.0 + s - at2 - at4) / 2.0
        Shape(5) = (-1.0 + st2 + as2 + at2 + as4 + at4) / 4.0
        Shape(6) = (1.0 + t - as2 - as4) / 2.0
        Shape(7) = (-1.0 - st2 + as2 + at2 + as4 - at4) / 4.0
        Shape(8) = (1.0 - s - at2 + at4) / 2.0
        'shape function for ksi
        Ds(1) = (t + sx - st4 - at2) / 4.0
        Ds(2) = -s + st2
        Ds(3) = (-t + sx - st4 + at2) / 4.0
        Ds(4) = (1.0 - at2) / 2.0
        Ds(5) = (t + sx + st4 + at2) / 4.0
        Ds(6) = -s - st2
        Ds(7) = (-t + sx + st4 - at2) / 4.0
        Ds(8) = (-1.0 + at2) / 2.0
        'shape function for eta
        Dt(1) = (s + tx - as2 - st4) / 4.0
        Dt(2) = (-1.0 + as2) / 2.0
        Dt(3) = (-s + tx - as2 + st4) / 4.0
        Dt(4) = -t - st2
        Dt(5) = (s + tx + as2 + st4) / 4.0
        Dt(6) = (1.0 - as2) / 2.0
        Dt(7) = (-s + tx + as2 - st4) / 4.0
        Dt(8) = -t + st2
    End Sub

    ''' <summary>
    ''' Single-precision copy of the shape values of ShapeFunc without derivatives, used to locate
    ''' point loads.
    ''' </summary>
    Private Sub ShapeFuncS(ByVal s As Single, ByVal t As Single)
        Dim ss2, ss4, st2, st4, sx As Single
        ss2 = s * s
        st2 = t * t
        sx = s * t
        'shapefunction
        ss4 = ss2 * t
        st4 = s * st2
        Shape(1) = (-1.0F + sx + ss2 + st2 - ss4 - st4) / 4.0F
        Shape(2) = (1.0F - t - ss2 + ss4) / 2.0F
        Shape(3) = (-1.0F - sx + ss2 + st2 - ss4 + st4) / 4.0F
        Shape(4) = (1.0F + s - st2 - st4) / 2.0F
        Shape(5) = (-1.0F + sx + ss2 + st2 + ss4 + st4) / 4.0F
        Shape(6) = (1.0F + t - ss2 - ss4) / 2.0F
        Shape(7) = (-1.0F - sx + ss2 + st2 + ss4 - st4) / 4.0F
        Shape(8) = (1.0F - s - st2 + st4) / 2.0F
    End Sub

    ''' <summary>
    ''' Sorts nodes by x (kind 1) or y (kind 2), breaks ties by the other coordinate, and returns in
    ''' kcbuf the new number of each original node; for example, if node 4 sorts first, kcbuf(4) =
    ''' 1.
    ''' </summary>
    Private Sub ShellSort2(ByVal kind As Integer, ByRef kcbuf() As Integer, ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim ip, jw As Integer
        Dim ibuf() As Integer
        Dim work() As Single
        ReDim ibuf(Npoint)
        ReDim work(Npoint)
        Select Case kind
            Case Is = 1
                'Sorting by X
                For ip = 1 To Npoint
                    ibuf(ip) = ip
                    work(ip) = xbuf(ip)
                Next ip
            Case Is = 2
                'Sorting by Y
                For ip = 1 To Npoint
                    ibuf(ip) = ip
                    work(ip) = ybuf(ip)
                Next ip
        End Select
        Call ShellSortStd(Npoint, ibuf, work)
        Call MiniSort2(kind, ibuf, work, xbuf, ybuf)
        'New number set
        For jw = 1 To Npoint
            kcbuf(ibuf(jw)) = jw
        Next jw
    End Sub

    ''' <summary>
    ''' Shell sort of work(1..nx) in ascending order with halving gaps, for example 5, 2 and 1 for
    ''' nx 10; nsort moves along so it records the original positions. The &gt;= test shifts equal
    ''' keys past each other, so the order of ties is not kept, and MiniSort2 settles ties
    ''' afterwards.
    ''' </summary>
    Private Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer, ByRef work() As Single)
        '######################################################################
        '#   SUBROUTINE:   Shell sort(ascending order)                        #
        '######################################################################
        '##### Initialize ######
        Dim i, j, k, m As Integer
        Dim w As Single
        m = nx
        While m > 1
            m = m \ 2
            '##### Main ######
            For i = m + 1 To nx
                w = work(i)
                k = nsort(i)
                j = i - m
                While work(j) >= w
                    work(j + m) = work(j)
                    nsort(j + m) = nsort(j)
                    j = j - m
                    If j <= 0 Then Exit While
                End While
                work(j + m) = w
                nsort(j + m) = k
            Next i
        End While
    End Sub

    ''' <summary>
    ''' Evaluates the three quadratic edge functions at Gauss point ig from XE/YE(1..3): node 1 at r
    ''' = -1, node 2 in the middle, node 3 at r = +1. It returns dx/dr and dy/dr in b1 and b2 and
    ''' the weight in b3. That weight is the bare Gauss weight for plane kinds, whose caller applies
    ''' thickness, or Dpai times the radius times the weight otherwise.
    ''' </summary>
    Private Sub SideJacob(ByVal ig As Integer, ByRef b1 As Double, ByRef b2 As Double, ByRef b3 As Double)
        Dim dr, rr, rr2 As Double
        Dim i As Integer
        dr = PosGaus(ig)
        rr = dr * 2.0
        rr2 = dr * dr
        Shape(1) = (-dr + rr2) / 2.0
        Shape(2) = 1.0 - rr2
        Shape(3) = (dr + rr2) / 2.0
        'Shape function for ksi
        Ds(1) = (-1.0 + rr) / 2.0
        Ds(2) = -rr
        Ds(3) = (1.0 + rr) / 2.0
        Dim rls As Double
        rls = 0.0
        b1 = 0.0
        b2 = 0.0
        For i = 1 To 3
            rls = rls + XE(i) * Shape(i)
            b1 = b1 + Ds(i) * XE(i)
            b2 = b2 + Ds(i) * YE(i)
        Next i
        If Ntype < 3 Then
            b3 = WeightG(ig)
        Else
            b3 = Dpai * rls * WeightG(ig)
        End If
    End Sub

    ''' <summary>
    ''' After solving, turns the two displacements of each slope-supported node from the slope frame
    ''' back to global x and y, using the inverse of the rotation in SlopeSet. With the normal
    ''' component fixed at zero, the result lies along the slope direction.
    ''' </summary>
    Private Sub SlopeReset()
        'Reset of the slope fixed condition
        Dim i, kj, kk As Integer
        Dim wsx1 As Double
        'Change of fraction
        wsx1 = 0.017453294F
        For i = 1 To Nslope
            kj = Nsrest(i)
            kk = Ndim * (Kcomp(kj) - 1) + 1
            Dim wang, wsina, wcosa, wtfi, wtfi1 As Double
            wang = SAngle(i) * wsx1
            wcosa = Math.Cos(wang)
            wsina = Math.Sin(wang)
            wtfi = Tf(kk)
            wtfi1 = Tf(kk + 1)
            Tf(kk) = wcosa * wtfi - wsina * wtfi1
            Tf(kk + 1) = wcosa * wtfi1 + wsina * wtfi
        Next i
    End Sub

    ''' <summary>
    ''' For each slope-supported node, rotates its two equations je and je+1, in Tk and in Tf, into
    ''' a frame turned by SAngle degrees. It then fixes the second rotated DOF to zero with
    ''' RestCond. Rows and columns can be rotated in pairs because InitialSet2 starts both columns
    ''' of a node at the same row. The solution for these nodes stays in the rotated frame until
    ''' SlopeReset.
    ''' </summary>
    Private Sub SlopeSet(ByVal mh As Integer)
        'Set of angle fixed boundary condition
        Dim i, ip, je, js, jtx, kj, kk, l As Integer
        Dim wsx1, wf, wfx, wff, wk, wkx, wkxx, wsina, wcosa As Double
        Dim wcc, wcs, wss As Double
        Dim wang As Double
        wsx1 = 0.017453294F
        For i = 1 To Nslope
            je = Nsrest(i)
            je = Ndim * (Kcomp(je) - 1) + 1
            '2.2)Rotation of the stiffness matrix
            wang = SAngle(i) * wsx1
            wcosa = Math.Cos(wang)
            wsina = Math.Sin(wang)
            'js=<I+1,begin
            js = je - mh + 2
            If js < 1 Then js = 1
            'je=<I+1,end
            jtx = je + mh - 1
            If jtx > Nall Then jtx = Nall
            '(a)column replace I+1
            For ip = js To je - 1
                'IP-I+1
                l = je - ip
                'RL(IP-I+1)(1,2)-comp
                kj = Idiag(je) - l
                ' Entries (ip, je) and (ip, je+1) lie l and l+1 above their diagonals, so one
                ' profile test covers both.
                kk = Idiag(je + 1) - l - 1
                If kj > Idiag(je - 1) Then
                    wk = Tk(kj)
                    wkx = Tk(kk)
                    Tk(kj) = wcosa * wk + wsina * wkx
                    Tk(kk) = wcosa * wkx - wsina * wk
                End If
            Next ip
            ' In later columns ip, rows je and je+1 are adjacent stored entries, kj and kj+1.
            For ip = je + 2 To jtx
                l = ip - je
                kj = Idiag(ip) - l
                If kj > Idiag(ip - 1) Then
                    kk = kj + 1
                    wk = Tk(kj)
                    wkx = Tk(kk)
                    Tk(kj) = wcosa * wk + wsina * wkx
                    Tk(kk) = wcosa * wkx - wsina * wk
                End If
            Next ip
            kj = Idiag(je)
            kk = Idiag(je + 1)
            wk = Tk(kj)
            wkx = Tk(kk - 1)
            wkxx = Tk(kk)
            wcc = wcosa * wcosa
            wcs = wsina * wcosa
            wss = wsina * wsina
            ' Diagonal block K' = R·K·Rᵀ with R = [[c, s],[-s, c]]: K'11 = c²K11 + 2csK12 + s²K22,
            ' K'12 = (c²-s²)K12 + cs(K22-K11), and K'22 = s²K11 - 2csK12 + c²K22.
            Tk(kj) = wk * wcc + 2.0 * wkx * wcs + wkxx * wss
            Tk(kk - 1) = wkx * (wcc - wss) + (wkxx - wk) * wcs
            Tk(kk) = wk * wss - 2.0 * wkx * wcs + wkxx * wcc
            'Change of RHV
            wf = Tf(je)
            wfx = Tf(je + 1)
            Tf(je) = wcosa * wf + wsina * wfx
            Tf(je + 1) = wcosa * wfx - wsina * wf
        Next i
        'Setting reactive force for spreaded condition
        wff = 0.0
        For i = 1 To Nslope
            je = Nsrest(i)
            je = Ndim * (Kcomp(je) - 1) + 2
            Call RestCond(je, mh, wff)
        Next i
    End Sub

    ''' <summary>
    ''' Factors the symmetric skyline matrix in place, column by column. Each off-diagonal entry
    ''' becomes (K minus the sum of U·D·U over shared rows) divided by the pivot of its row, and
    ''' each diagonal becomes the reduced pivot. Tk then holds the unit upper factor U off the
    ''' diagonal and D on it. Column 1 needs no reduction.
    ''' </summary>
    Private Sub Solver1()
        'Solver part 1
        '#########################################################################
        '#   SUBROUTINE :   Skyline direct solution part - LU decomposition      #
        '#                  of symmetric matrix using skyline method             #
        '#########################################################################
        Dim sbuf, sws As String
        Dim ii, idg, ie, istart, iend, ij, is1, ix, kcnt, kdg As Integer
        Dim pivot As Double
        Dim tstart As Date
        Dim gr As Graphics
        Dim fnt As Font
        Dim br As Brush
        gr = PictureBox2.CreateGraphics()
        fnt = New Font("ＭＳ ゴシック", 9)
        br = New SolidBrush(Color.Black)
        sws = ""
        sbuf = "ｿﾙﾊﾞｰ1 計算中   "
        Call TimCal(1, sws)
        sbuf = sbuf + sws
        gr.Clear(Color.White)
        gr.DrawString(sbuf, fnt, br, 1, 1)
        Application.DoEvents()
        Dim kd As Integer
        Dim kdm1, kdm2, kdw, rtprg, rtsol As Single
        kcnt = 0
        rtsol = 0.8F
        '１０％事の増分
        kdm1 = Nall / 10.0 - 0.001
        kdm2 = kdm1
        kd = 0
        tstart = Now
        For ii = 2 To Nall
            'SolverI-4
            idg = Idiag(ii) - ii
            istart = Idiag(ii - 1) - idg + 1
            For ij = istart To ii
                pivot = 0.0
                'SolverI-5
                ie = Idiag(ij) - ij
                ' Only rows present in both column ii and column ij contribute, so the sum starts
                ' at the later of their two first rows.
                iend = Idiag(ij - 1) - ie + 1
                If iend > istart Then
                    is1 = iend
                Else
                    is1 = istart
                End If
                kdg = idg + ij
                'SolverI-6
                If is1 <= ij - 1 Then
                    For ix = is1 To ij - 1
                        ' The entries of column ii above ij are already final, which is why rows
                        ' are processed top-down.
                        pivot = pivot + Tk(idg + ix) * Tk(Idiag(ix)) * Tk(ie + ix)
                    Next ix
                End If
                'SolverI-7
                If ij = ii Then
                    is1 = Idiag(ii)
                    Tk(is1) = Tk(is1) - pivot
                Else
                    is1 = Idiag(ij)
                    ' A zero pivot gives Infinity or NaN here rather than an exception; Solver2
                    ' checks the pivots.
                    Tk(kdg) = (Tk(kdg) - pivot) / Tk(is1)
                End If
            Next ij
            'SolverI-8
            If KindDPL = 0 Then
                kdm2 = kdm2 - 1.0F
                If kdm2 <= 0.0F Then
                    ' When not iterating, the bar shows 100*(1-rtsol): 26 after the first tick,
                    ' then 6 more per tick.
                    rtsol = rtsol - 0.06
                    rtprg = 1.0F - rtsol
                    kdw = rtsol * Fw1 + rtprg * Fw2
                    ProgressBar1.Value = 100.0F * kdw / Fw2
                    kd = kd + 1
                    kdm2 = kdm1
                End If
            End If
            ' Calling DoEvents every 1000 columns keeps the form responsive.
            If kcnt < 999 Then
                kcnt = kcnt + 1
            Else
                Application.DoEvents()
                kcnt = 0
            End If
        Next ii
        fnt.Dispose()
        br.Dispose()
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Solves with the factors from Solver1: forward substitution with the transposed unit factor,
    ''' division by the pivots, then back substitution. Afterwards Tf holds the displacements; a
    ''' zero pivot stops the program.
    ''' </summary>
    Private Sub Solver2(ByVal mh As Integer)
        'Solver part 2
        Dim sbuf, sws As String
        Dim ic, idg, j, js, je, ir As Integer
        Dim w As Double
        Dim gr As Graphics
        Dim fnt As Font
        Dim br As Brush
        gr = PictureBox2.CreateGraphics()
        fnt = New Font("ＭＳ ゴシック", 9)
        br = New SolidBrush(Color.Black)
        sws = ""
        sbuf = "ｿﾙﾊﾞｰ2 計算中   "
        Call TimCal(1, sws)
        sbuf = sbuf + sws
        gr.Clear(Color.White)
        gr.DrawString(sbuf, fnt, br, 1, 1)
        Application.DoEvents()
        ' Forward step: Tf(ic) is reduced by U(j, ic)·Tf(j) summed over the stored rows j of
        ' column ic.
        For ic = 2 To Nall
            w = 0.0
            idg = Idiag(ic) - ic
            js = Idiag(ic - 1) - idg + 1
            If js < ic Then
                For j = js To ic - 1
                    je = idg + j
                    w = w + Tk(je) * Tf(j)
                Next j
            End If
            'II-10
            Tf(ic) = Tf(ic) - w
        Next ic
        For ic = 1 To Nall
            ir = Idiag(ic)
            If Tk(ir) = 0.0 Then
                sbuf = "ｿﾙﾊﾞｰ2でﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(sbuf, , "計算エラー")
                End
            End If
            'II-11
            Tf(ic) = Tf(ic) / Tk(ir)
        Next ic
        'Last treatment
        ic = Nall - 1
        ' Back step row by row from the bottom. Row ic takes part in column j only when column j
        ' starts at or above it, and columns more than mh-1 beyond ic are not visited.
        While ic >= 1
            js = ic + 1
            je = js + mh - 1
            If je > Nall Then je = Nall
            w = 0.0
            For j = js To je
                ' Idiag(j-1)-Idiag(j)+j+1 is the first stored row of column j.
                If Idiag(j - 1) - Idiag(j) + j + 1 <= ic Then
                    ir = Idiag(j) - j + ic
                    w = w + Tk(ir) * Tf(j)
                End If
            Next j
            Tf(ic) = Tf(ic) - w
            ic = ic - 1
        End While
        'NOTE : The result is in Tf()
        '########################################################################
        '#   SUBROUTINE :    end of solver.                                     #
        '########################################################################
        fnt.Dispose()
        br.Dispose()
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Adds spring stiffness and spring forces to the assembled system. A spring whose second node
    ''' is 0 acts on the diagonal terms of its node in each direction. A spring between two nodes,
    ''' not used for plates, acts along the line joining them. It adds a 2×2 block to each node and
    ''' a coupling block in the column of the higher-numbered node. Own-block terms are subtracted
    ''' and coupling terms added.
    ''' </summary>
    Private Sub SpringSet()
        Dim i, js, ks, is1, ic, jz, jw, iz, z As Integer
        Dim wff As Single
        Dim dircos(2), fleng(2), pw(2), wk(2), wf(2) As Single
        For i = 1 To Nspring
            If KPspring(i, 2) = 0 Then
                'Support spring
                js = Ndim * (Kcomp(KPspring(i, 1)) - 1)
                For ic = 1 To Ndim
                    js = js + 1
                    iz = Idiag(js)
                    Tk(iz) = Tk(iz) - Cspring(i, ic)
                    Tf(js) = Tf(js) + Fspring(i, ic)
                Next ic
            Else
                '(b)Combination spring
                If Ntype <> 3 Then
                    ks = KPspring(i, 1)
                    is1 = KPspring(i, 2)
                    'II-1-1
                    fleng(1) = X(ks)
                    fleng(2) = Y(ks)
                    pw(1) = X(is1)
                    pw(2) = Y(is1)
                    ' dircos is the unit vector from node ks to node is1, so the projected
                    ' stiffness is Cspring·c·cᵀ.
                    Call CosCalc2(fleng, pw, dircos)
                    'II-1-2
                    For ic = 1 To 2
                        wk(ic) = Cspring(i, 1) * dircos(ic)
                        wf(ic) = Fspring(i, 1) * dircos(ic)
                    Next ic
                    'II-1-3
                    ks = Ndim * (Kcomp(ks) - 1)
                    is1 = Ndim * (Kcomp(is1) - 1)
                    For ic = 1 To 2
                        If ic = 1 Then
                            js = ks
                            wff = 1.0F
                        Else
                            js = is1
                            wff = -1.0F
                        End If
                        For jz = 1 To 2
                            js = js + 1
                            iz = Idiag(js)
                            Tk(iz) = Tk(iz) - wk(jz) * dircos(jz)
                            Tf(js) = Tf(js) + wff * wf(jz)
                            If jz = 1 Then
                                ' The (x, y) entry of the node's own block sits just above the
                                ' diagonal of its y equation.
                                iz = Idiag(js + 1) - 1
                                Tk(iz) = Tk(iz) - wk(1) * dircos(2)
                            End If
                            ' Coupling entries live only in the upper triangle, so they are
                            ' written from the rows of the lower-numbered node into the columns of
                            ' the higher one; iz is row js of column jw.
                            If ic = 1 And ks < is1 Then
                                For z = 1 To 2
                                    '(a)i<J
                                    jw = is1 + z
                                    iz = Idiag(jw) - jw + js
                                    Tk(iz) = Tk(iz) + wk(jz) * dircos(z)
                                Next z
                            ElseIf ic = 2 And is1 < ks Then
                                '(b)J<I
                                For z = 1 To 2
                                    jw = ks + z
                                    iz = Idiag(jw) - jw + js
                                    Tk(iz) = Tk(iz) + wk(jz) * dircos(z)
                                Next z
                            End If
                        Next jz
                    Next ic
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Adds the upper triangle of Ek to Tk through NPrefer, swapping a pair so that the smaller
    ''' equation is the row, because only upper entries are stored. For example, with Idiag(10) 30,
    ''' row 8 and column 10 go to index 28.
    ''' </summary>
    Private Sub Store()
        'Global matrix+Ek
        'Store and set global matrix to current element
        Dim i, idx, js, jn, jsdg, jz As Integer
        For i = 1 To Nvar
            For idx = i To Nvar
                'Global variable number
                js = NPrefer(i)
                jn = NPrefer(idx)
                If js > jn Then
                    jz = js
                    js = jn
                    jn = jz
                End If
                jsdg = Idiag(jn) - jn + js
                Tk(jsdg) = Tk(jsdg) + Ek(i, idx)
            Next idx
        Next i
    End Sub

    ''' <summary>
    ''' For each element, copies its displacements from Tf into Eu and reruns ElemMatrix to get
    ''' stresses at the nine Gauss points. It extrapolates these to the eight nodes with the Tr
    ''' weights and sums them per node. The average at each node is then passed to StressOut2 in
    ''' original node order. It must run after Solver2.
    ''' </summary>
    Private Sub StressCalc()
        'Stress calculation subroutine 
        'Calculation of stress at the nodal points
        Dim sbuf As String = ""
        Dim jw, je, js, id, in1, is1, istage, kb, kda, kg, idg, istart, m, nn As Integer
        Dim vk1, vk2, vk3, vk4, vk5, sig, sx, sy, sxy, txz, tyz As Double
        '# # # # #   Initial set of unknown variables	# # # # # # # # # #
        If Ntype = 2 Then
            m = Nstress + 1
        Else
            m = Nstress
        End If
        ' istage 1 makes CoeffMatrix compute Sgaus instead of stiffness and loads; kb starts at 0,
        ' so D is built for the first element.
        istage = 1
        For in1 = 1 To Npoint
            Nw(in1) = 0
            For id = 1 To m
                Tp(in1, id) = 0.0
            Next id
        Next in1
        Application.DoEvents()
        '# # # # #   Calculation of all element    # # # # #
        kda = 0
        For jw = 1 To Nelem
            'The value of the element nodal variable
            'to the Eu()
            idg = 0
            For js = 1 To 8
                je = NNelem(jw, js)
                istart = Ndim * (Kcomp(je) - 1)
                For id = 1 To Ndim
                    idg = idg + 1
                    istart = istart + 1
                    Eu(idg) = Tf(istart)
                Next id
            Next js
            'Each element calculation
            Call ElemMatrix(jw, istage, kb, vk1, vk2, vk3, vk4)
            '# # # # #   Calculation of nodal stress    # # # # #
            For js = 1 To 8
                'Calculation of nodal stress of element jw
                For id = 1 To m
                    Spoint(js, id) = 0.0
                Next id
                For kg = 1 To 9
                    ' Tr(js, kg) is the weight of Gauss point kg in the value at node js; TrSet
                    ' prepares it.
                    vk5 = Tr(js, kg)
                    For id = 1 To m
                        Spoint(js, id) = Spoint(js, id) + vk5 * Sgaus(kg, id)
                    Next id
                Next kg
            Next js
            'The nodal stress to the Tp()
            in1 = 0
            For js = 1 To 8
                ' Sums are kept by renumbered node so that the output loop can find them through
                ' Kcomp.
                je = Kcomp(NNelem(jw, js))
                in1 = in1 + 1
                Nw(je) = Nw(je) + 1
                For id = 1 To m
                    Tp(je, id) = Tp(je, id) + Spoint(in1, id)
                Next id
            Next js
            If kda < 99 Then
                kda = kda + 1
            Else
                Application.DoEvents()
                kda = 0
            End If
        Next jw
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊ 節点応力の出力 ＊＊")
        Select Case Ntype
            Case Is = 1
                sbuf = "＜節点番号、σx、σy、τxy、σmax、σmin、τmax、"
                sbuf += "σmises、θps＞"
            Case Is = 2
                sbuf = "＜節点番号、σx、σy、σz、τxy、σmax、σmin、"
                sbuf += "τmax、σmises、θps＞"
            Case Is = 3
                sbuf = "＜節点番号、σx、σy、τxy、τxz、τyz、σmax、σmax(裏)、"
                sbuf += "σmin、σmin(裏)、τmax、σmises、θps＞"
            Case Is = 4
                sbuf = "＜節点番号、σr、σz、σθ、τrz、σmax、σmin、"
                sbuf += "τmax、σmises、θps＞"
        End Select
        SwK.WriteLine(sbuf)
        Application.DoEvents()
        kda = 0
        For je = 1 To Npoint
            is1 = Kcomp(je)
            ' Nodes that no element uses get no output line.
            If Nw(is1) > 0 Then
                'Average the nodal value and calculate max value
                nn = Nw(is1)
                sx = Tp(is1, 1) / nn
                sy = Tp(is1, 2) / nn
                ' Column meaning differs by kind: axisymmetric holds σr, σz, σθ and τrz, while
                ' plane strain holds σx, σy, τxy and σz. The hoop or out-of-plane value therefore
                ' goes to sig.
                Select Case Ntype
                    Case Is < 3
                        sxy = Tp(is1, 3) / nn
                    Case Is = 3
                        sxy = Tp(is1, 3) / nn
                        txz = Tp(is1, 4) / nn
                        tyz = Tp(is1, 5) / nn
                    Case Is = 4
                        sig = Tp(is1, 3) / nn
                        sxy = Tp(is1, 4) / nn
                End Select
                If Ntype = 2 Then sig = Tp(is1, 4) / nn
                Call StressOut2(je, sig, sx, sy, sxy, txz, tyz)
            End If
            If kda < 999 Then
                kda = kda + 1
            Else
                Application.DoEvents()
                kda = 0
            End If
        Next je
    End Sub

    ''' <summary>
    ''' From the averaged components at node ip, computes principal stresses, maximum shear, von
    ''' Mises stress and principal angle, writes one output line, and updates StMax and KStMax. sdx
    ''' holds the ni stress components first, then σmax, σmin, τmax, σmises and the angle at ni+1 to
    ''' ni+5.
    ''' </summary>
    Private Sub StressOut2(ByVal ip As Integer, ByVal sth As Double, ByVal sx As Double, ByVal sy As Double, ByVal txy As Double, ByVal txz As Double, ByVal tyz As Double)
        Dim sbuf As String = ""
        Dim sdx(10) As Single
        Dim i, ni As Integer
        Dim smax, smin, stmax, ang, da As Single
        Dim dd, dt As Double
        If Ntype = 2 Then
            ni = Nstress + 1
        Else
            ni = Nstress
        End If
        sdx(1) = sx
        sdx(2) = sy
        Select Case Ntype
            Case Is = 1
                sdx(3) = txy
            Case Is = 2
                sdx(3) = sth
                sdx(4) = txy
            Case Is = 3
                sdx(3) = txy
                sdx(4) = txz
                sdx(5) = tyz
            Case Is = 4
                sdx(3) = sth
                sdx(4) = txy
        End Select
        'Calculation of principal direction
        ang = 45.0F
        If sx <> sy Then
            ang = 28.6479 * Math.Atan((2.0 * txy) / (sx - sy))
        End If
        ' The sign of τxy picks the quadrant: negative shear gives an angle in (-90, 0], otherwise
        ' [0, 90); equal normal stresses give ±45.
        If txy < 0.0 Then
            If ang > 0 Then
                ang -= 90.0F
            End If
        Else
            If ang < 0.0F Then
                ang = ang + 90
            End If
        End If
        'Calculation of principal stress and sigmises
        dd = (sx + sy) / 2.0
        dt = Math.Sqrt((sx - sy) ^ 2.0 / 4.0 + txy * txy)
        smax = dd + dt
        smin = dd - dt
        stmax = dt
        ' The hoop stress is the third principal stress, so it can widen the range.
        If Ntype = 4 Then
            'Consideration about direction circumstance stress
            da = sth
            If da > smax Then
                smax = da
            ElseIf da < smin Then
                smin = da
            End If
        End If
        ' For plates the transverse shears also count toward the maximum shear.
        If Ntype = 3 Then
            For i = 1 To 2
                If i = 1 Then
                    da = Math.Abs(txz)
                Else
                    da = Math.Abs(tyz)
                End If
                If da > stmax Then stmax = da
            Next i
        End If
        'Output to file
        sdx(ni + 1) = smax
        sdx(ni + 2) = smin
        sdx(ni + 3) = stmax
        ' Von Mises uses the 2D form for plane stress and plates (plates adding the transverse
        ' shears) and the 3D form with sth as the third normal stress otherwise.
        Select Case Ntype
            Case Is = 1
                dd = sx ^ 2 + sy ^ 2 - sx * sy + 3.0 * txy ^ 2
            Case Is = 3
                dd = sx ^ 2 + sy ^ 2 - sx * sy + 3.0 * (txy ^ 2 + txz ^ 2 + tyz ^ 2)
            Case Else
                dd = 0.5 * ((sx - sy) ^ 2 + (sx - sth) ^ 2 + (sy - sth) ^ 2) + 3.0 * txy ^ 2
        End Select
        sdx(ni + 4) = Math.Sqrt(dd)
        sdx(ni + 5) = ang
        sbuf = Str(ip)
        Dim j, k As Integer
        'Output of stress and sign replace
        If Ntype = 3 Then
            smax = -sdx(6)
            smin = -sdx(7)
            k = ni + 5
            For j = 1 To k
                sbuf = sbuf & ",  " & Str(sdx(j))
                If j = 6 Then
                    sbuf = sbuf & ",  " & Str(smin)
                ElseIf j = 7 Then
                    sbuf = sbuf & ",  " & Str(smax)
                End If
            Next j
        Else
            k = ni + 5
            For j = 1 To k
                sbuf = sbuf & ",  " & Str(sdx(j))
            Next j
        End If
        SwK.WriteLine(sbuf)
        ' Node 1 seeds the maxima; the angle column is never tracked.
        If ip = 1 Then
            k = ni + 4
            For j = 1 To k
                Me.StMax(j) = sdx(j)
                KStMax(j) = ip
            Next j
            Exit Sub
        End If
        k = ni + 4
        For j = 1 To k
            ' σmax tracks the largest signed value, σmin the smallest signed value, and the other
            ' columns the largest magnitude.
            If j = ni + 1 Then
                'σmax comparison
                If sdx(j) > Me.StMax(j) Then
                    Me.StMax(j) = sdx(j)
                    KStMax(j) = ip
                End If
            ElseIf j = ni + 2 Then
                If sdx(j) < Me.StMax(j) Then
                    Me.StMax(j) = sdx(j)
                    KStMax(j) = ip
                End If
            Else
                If Math.Abs(sdx(j)) > Math.Abs(Me.StMax(j)) Then
                    Me.StMax(j) = sdx(j)
                    KStMax(j) = ip
                End If
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Formats seconds as hours, minutes and seconds, rounding the seconds after adding one; for
    ''' example, 3725.4 gives 1 h, 2 min and CInt(6.4) = 6 s.
    ''' </summary>
    Private Sub TimConv(ByRef tima As String, ByVal rsec As Single)
        'Change of the time format
        Dim rh, rmin As Single
        rh = Int(rsec / 3600.0F)
        rsec = rsec - rh * 3600
        rmin = Int(rsec / 60.0F)
        rsec = CInt(rsec + 1.0F - rmin * 60.0F)
        tima = Str(rh) & "h" & Str(rmin) & "min" & Str(rsec) & "s"
        Return
    End Sub

    ''' <summary>
    ''' Seconds from date1 to date2 measured by time of day; any difference in date adds exactly one
    ''' day.
    ''' </summary>
    Private Function TimeLap(ByVal date1 As DateTime, ByVal date2 As DateTime) As Single
        Dim rt1, rt2, rlap As Single
        rt2 = 0.0F
        If date1.Date <> date2.Date Then
            rt2 = 24 * 60 * 60
        End If
        rt1 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        rt1 = rt1 + 0.001 * date1.Millisecond
        rt2 = rt2 + 3600 * date2.Hour + 60 * date2.Minute + date2.Second
        rt2 = rt2 + 0.001 * date2.Millisecond
        rlap = rt2 - rt1
        Return rlap
    End Function

    ''' <summary>
    ''' Runs the whole analysis when the form loads: renumbering and profile setup, then up to NKmax
    ''' assemble-and-solve passes, then result output, and finally closes the form. Status text is
    ''' drawn on PictureBox2, and the bar moves between Fw1 and Fw2.
    ''' </summary>
    Private Sub FEM2Cal3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, id, ie, is1, is2, isw, k, l, mat As Integer
        Dim nk, mb, mh As Integer
        Dim kstx As Integer
        Dim iconv, icheck As Integer
        Dim rto, rto2, T, w2inc, progw As Single
        Dim xf, diff, bmax, rbuf, epsc As Double
        Dim rmx, rkmax, shforce, kgr As Double
        Dim tnow As Date
        Dim sbuf, timn As String
        Dim gr As Graphics
        Dim fnt As Font
        Dim br As Brush
        gr = PictureBox2.CreateGraphics()
        fnt = New Font("ＭＳ ゴシック", 9)
        br = New SolidBrush(Color.Black)
        'Setting of form
        timn = ""
        ' The form is shown and refreshed before the long calculation so its labels and progress
        ' display appear.
        Me.Show()
        Call TimCal(0, timn)
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()
        Fw1 = 0.0F
        Fw2 = 100.0F
        'Open and Print of output file
        Call ResFile1U()
        sbuf = "初期設定処理  "
        'Initial setting
        Call TimCal(1, timn)
        sbuf = sbuf + timn
        gr.Clear(Color.White)
        gr.DrawString(sbuf, fnt, br, 1, 1)
        Dim wxmin(), wymin() As Single
        ReDim wxmin(Npoint), wymin(Npoint)
        ' wxmin and wymin become the per-node coordinates that serve as sort keys for renumbering.
        Call AxisValueTreat(wxmin, wymin)
        ReDim Kcomp(Npoint), KRcomp(Npoint)
        ' Start from identity numbering so that BandWidth2 gives the bandwidth mh of the input
        ' order for comparison.
        For i = 1 To Npoint
            Kcomp(i) = i
        Next i
        Call BandWidth2(mh, Kcomp)
        Call PnumImproveNew(mb, mh, wxmin, wymin)
        Application.DoEvents()
        ' InitialSet1 must precede TrSet and InitialSet2, which use the sizes and arrays it sets;
        ' the mb from renumbering defines the skyline.
        Call InitialSet1()
        Call TrSet()
        Call InitialSet2(mb)
        Call ResFile2U(mb)
        'Element calculation and assembly of stiffness matrix
        Dim kslope As Integer
        kslope = 0
        If Ntype <> 3 And Nslope > 0 Then
            kslope = 1
        End If
        T = 0.0F
        ' Each pass advances progress by 0.8/NKmax: one fifth after assembly and four fifths after
        ' solving.
        w2inc = 0.8 / NKmax
        ' Each pass rebuilds loads and stiffness from scratch. When KindDPL > 0 they use
        ' coordinates moved by the displacements of the previous pass in Tfx.
        For nk = 1 To NKmax
            Call LoadSet()
            ' A point load outside the model aborts the whole run.
            If KoutFA > 0 Then
                SwK.Close()
                fnt.Dispose()
                br.Dispose()
                gr.Dispose()
                Me.Close()
                Exit Sub
            End If
            sbuf = "要素計算中   "
            Call TimCal(1, timn)
            sbuf = sbuf + timn
            gr.Clear(Color.White)
            gr.DrawString(sbuf, fnt, br, 1, 1)
            Application.DoEvents()
            kstx = 0
            'range of triangle stage
            isw = 0
            'KB initialize
            id = 0
            '# # # # #  Assembly of stiffness matrix  # # # # #
            For ie = 1 To Nelem
                ' isw 0 selects stiffness and body-load assembly; id is the material cache and
                ' starts at 0, so D is built for the first element.
                Call ElemMatrix(ie, isw, id, rmx, rkmax, shforce, kgr)
                Call Store()
                If kstx < 99 Then
                    kstx = kstx + 1
                Else
                    Application.DoEvents()
                    kstx = 0
                End If
            Next ie
            '# # # # #  Reset of stiffness matrix  # # # # #
            'Spring element control
            If Nspring > 0 Then Call SpringSet()
            'Set of slope fixed condition
            If kslope > 0 Then Call SlopeSet(mb)
            T = T + 0.2 * w2inc
            progw = (1.0F - T) * Fw1 + T * Fw2
            ProgressBar1.Value = 100.0F * progw / Fw2
            '# # # # #  Set of displacement boundary  # # # # #
            '#  code : 0=free condition,1=fixed condition   #
            '# # # # # # # # # # # # # # # # # # # # # # # # #
            For is1 = 1 To Nbound
                k = Nrest(is1)
                is2 = Ndim * (Kcomp(k) - 1)
                For l = 1 To Ndim
                    If Jdirect(is1, l) > 0 Then
                        'Setting to the Tf()
                        xf = Vdirect(is1, l)
                        mat = is2 + l
                        Call RestCond(mat, mb, xf)
                    End If
                Next l
            Next is1
            'Reset of rline(x=0) fixed condition
            If Ntype = 4 Then
                Call RestRTreat(mb)
            End If
            'Solver of Solution Matrix
            '   (a)triangle elim,(b)back substitution
            Call Solver1()
            ' Solver1 must factor Tk first. Solver2 leaves the displacements in Tf, which for
            ' slope nodes stay in the slope frame until SlopeReset.
            Call Solver2(mb)
            Application.DoEvents()
            'Revolve of slope set
            If kslope > 0 Then Call SlopeReset()
            T = T + 0.8 * w2inc
            progw = (1.0F - T) * Fw1 + T * Fw2
            ProgressBar1.Value = 100.0F * progw / Fw2
            tnow = Now
            ' The time elapsed since Timst feeds the estimate of remaining time.
            rto = TimeLap(Timst, tnow)
            rto2 = 1.0F - T
            Call ReqTime(T, rto2, rto)
            ' Iterated run: diff is the largest change from the previous displacements and bmax
            ' the largest previous magnitude. Tfx is then overwritten with the new solution for
            ' the next pass. For example, diff 0.001 and bmax 0.5 give a ratio of 0.002 to compare
            ' with EpsCalc.
            If NKmax > 1 Then
                'Confirmation of convergence
                diff = 0.0#
                bmax = 0.0#
                For i = 1 To Nall
                    rbuf = Math.Abs(Tf(i) - Tfx(i))
                    If rbuf > diff Then diff = rbuf
                    rbuf = Math.Abs(Tfx(i))
                    If rbuf > bmax Then bmax = rbuf
                    Tfx(i) = Tf(i)
                Next i
                '#############################################################
                '#    Confirmation of the convergence by variation ratio of  #
                '#    of ratio displacement vector                           #
                '#############################################################
                If nk > 1 Then
                    ' The first pass has nothing to compare with, so the test starts at the
                    ' second.
                    epsc = diff / bmax
                    If epsc < EpsCalc Then
                        icheck = 1
                        iconv = nk
                        Exit For
                    End If
                End If
                ' Reaching NKmax without meeting EpsCalc leaves icheck at 0, which reports
                ' non-convergence.
                If nk = NKmax Then
                    iconv = nk
                    Exit For
                End If
                ' Tf and Tk are cleared because the load routines and Store only add into them.
                For k = 1 To Nall
                    Tf(k) = 0.0#
                Next k
                For k = 1 To NumEff
                    Tk(k) = 0.0#
                Next k
            Else
                ' A single-pass run counts as converged.
                icheck = 1
                Exit For
            End If
        Next nk
        Me.BringToFront()
        '# # # # #  Termination process  # # # # #
        If icheck = 0 Then
            ' Without convergence no results are written; the file is closed with only the lines
            ' written so far.
            SwK.Close()
            sbuf = "計算が収束しませんでした！"
            sbuf = sbuf + vbCrLf + "繰返し計算回数" & Str(iconv)
            MsgBox(sbuf, , "計算エラー")
        Else
            ' Output order matters: displacements are written from Tf, StressCalc and BForceCalc
            ' read Tf again, and ResFile4 needs the maxima that the earlier steps recorded.
            Call ResFile3U(icheck, iconv, epsc)
            'Stress calculation and output
            Call StressCalc()
            Application.DoEvents()
            'Reaction calulation
            Call BForceCalc()
            Application.DoEvents()
            Call ResFile4()
            ProgressBar1.Value = 100
            Call TimCal(1, timn)
            sbuf = "END   " + timn
            SwK.WriteLine(sbuf)
            SwK.Close()
            Label1.Text = "計算終了！"
            Label2.Text = "計算結果をファイルへ出力しました。"
            Label3.Text = sbuf
            sbuf = "計算が終了しました。"
            If KindDPL > 0 Then
                sbuf = sbuf + vbCrLf + "繰返し計算回数" & Str(iconv)
            End If
            sbuf = sbuf + vbCrLf + CalcRes
            MsgBox(sbuf, , "計算確認")
        End If
        fnt.Dispose()
        br.Dispose()
        gr.Dispose()
        Me.Close()
    End Sub

End Class
