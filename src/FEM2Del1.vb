''' <summary>
''' 要素の削除: removes a range of elements and compacts the model, keeping every list's order.
''' </summary>
Public Class FEM2Del1

    ''' <summary>
    ''' Deletes elements n1..n2 and keeps only the nodes that a remaining element still uses. Every
    ''' other list is filtered through the new numbers in one pass each, copying entries down in
    ''' place.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim n1, n2, i, j, k, ie, np, ne, nb, m, ma, mb As Integer

        n1 = CInt(Val(TextBox1.Text))
        n2 = CInt(Val(TextBox2.Text))
        ' At least one element must remain: with Nelem = 10, the range 1..10 is refused, while
        ' 3..5 leaves 7.
        If n1 < 1 Or n2 < n1 Or n2 > Nelem Or n2 - n1 + 1 >= Nelem Then
            MsgBox("データ入力が間違っています！", , "データエラー")
            Exit Sub
        End If
        ReDim Kdel(Nelem)
        For ie = n1 To n2
            Kdel(ie) = 1
        Next
        Ndel = n2 - n1 + 1
        ' New numbers of the nodes that a remaining element uses, and of the remaining elements;
        ' 0 marks a removed one.
        Dim newp(Npoint), newe(Nelem) As Integer
        ' Marks with 1 every node that a remaining element names, so nodes used only by deleted
        ' elements stay 0.
        For ie = 1 To Nelem
            If Kdel(ie) = 0 Then
                For j = 1 To 8
                    newp(NNelem(ie, j)) = 1
                Next
            End If
        Next
        np = 0
        ' Renumbers the marked nodes in ascending order, so marks 1,1,0,1 become 1,2,0,3. Since np
        ' never exceeds i, the in-place copy never overwrites a coordinate still to be read.
        For i = 1 To Npoint
            If newp(i) > 0 Then
                np += 1
                newp(i) = np
                X(np) = X(i)
                Y(np) = Y(i)
            End If
        Next
        ne = 0
        ' Elements are compacted the same way, with their node numbers rewritten through newp.
        For ie = 1 To Nelem
            If Kdel(ie) = 0 Then
                ne += 1
                newe(ie) = ne
                NumMat(ne) = NumMat(ie)
                For j = 1 To 8
                    NNelem(ne, j) = newp(NNelem(ie, j))
                Next
            End If
        Next
        nb = 0
        ' Restraints, point loads and slope restraints on a node that lost all its elements map to
        ' 0 and are dropped.
        For i = 1 To Nbound
            m = newp(Nrest(i))
            If m > 0 Then
                nb += 1
                Nrest(nb) = m
                For k = 1 To Ndim
                    Jdirect(nb, k) = Jdirect(i, k)
                    Vdirect(nb, k) = Vdirect(i, k)
                Next
            End If
        Next
        Nbound = nb
        nb = 0
        For i = 1 To Nforce
            m = newp(KPforce(i))
            If m > 0 Then
                nb += 1
                KPforce(nb) = m
                For k = 1 To Ndim
                    Force(nb, k) = Force(i, k)
                Next
            End If
        Next
        Nforce = nb
        nb = 0
        For i = 1 To Nspring
            m = newp(KPspring(i, 1))
            mb = 0
            If KPspring(i, 2) > 0 Then mb = newp(KPspring(i, 2))
            ' A spring with no second node (0) is kept when its first node remains, while a
            ' two-node spring needs both of its nodes.
            If m > 0 And (KPspring(i, 2) = 0 Or mb > 0) Then
                nb += 1
                KPspring(nb, 1) = m
                KPspring(nb, 2) = mb
                For k = 1 To 3
                    Cspring(nb, k) = Cspring(i, k)
                    Fspring(nb, k) = Fspring(i, k)
                Next
            End If
        Next
        Nspring = nb
        nb = 0
        For i = 1 To Nslope
            m = newp(Nsrest(i))
            If m > 0 Then
                nb += 1
                Nsrest(nb) = m
                SAngle(nb) = SAngle(i)
            End If
        Next
        Nslope = nb
        ' A plate's surface load names its element; the other types name the side's three nodes.
        nb = 0
        For i = 1 To Nsurf
            If Ntype = 3 Then
                ' newe gives 0 for a deleted element, so ma and mb repeat m to let one test serve
                ' both layouts.
                m = newe(KPsurf(i, 1))
                ma = m
                mb = m
            Else
                m = newp(KPsurf(i, 1))
                ma = newp(KPsurf(i, 2))
                mb = newp(KPsurf(i, 3))
            End If
            If m > 0 And ma > 0 And mb > 0 Then
                nb += 1
                KPsurf(nb, 1) = m
                If Ntype <> 3 Then
                    KPsurf(nb, 2) = ma
                    KPsurf(nb, 3) = mb
                End If
                Pnorm(nb) = Pnorm(i)
                Ptang(nb) = Ptang(i)
            End If
        Next
        Nsurf = nb
        ' The counts change only after every list has been remapped, because the loops above run
        ' over the old counts.
        Npoint = np
        Nelem = ne
        ' A positional load that no remaining element contains can't be placed by the solver.
        nb = 0
        For i = 1 To NforceA
            ElemFA(m, XFA(i), YFA(i))
            If m > 0 Then
                nb += 1
                XFA(nb) = XFA(i)
                YFA(nb) = YFA(i)
                For k = 1 To Ndim
                    ForceA(nb, k) = ForceA(i, k)
                Next
            End If
        Next
        NforceA = nb
        ' Resizing comes after all copying, as each in-place copy read entries beyond the new
        ' counts.
        Call ModelResize()
        KdataChange = 1
        ' An open drawing window loops over KE1..KE2, which must stay within Nelem.
        Call Elem2DPrep()
        MsgBox("要素を削除しました。" & Cr & "節点数 =" & Str(Npoint) & "    要素数 =" & Str(Nelem), MsgBoxStyle.OkOnly, "要素の削除終了")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
