''' <summary>
''' 構造の合成: adds the model of a second data file to the model in memory. Nodes of the second
''' model at the coordinates of a node of the first become that node; everything else is appended.
''' </summary>
Public Class FEM2Dat9
    ' The first model, kept while the second file is read.
    Dim Tt As String
    Dim Cn(14) As Integer
    Dim Rv, Ag, G1, G2 As Single
    Dim Nn(,), Jd(,), Kp(,), Ks(,) As Integer
    Dim Nm(), Nr(), Kf(), Ns() As Integer
    Dim Xb(), Yb(), Xa(), Ya(), Pn(), Pt(), Sa() As Single
    Dim Vd(,), Dm(,), Fo(,), Fa(,), Cs(,), Fs(,) As Single

    ''' <summary>
    ''' Swaps the model in memory with the kept one; DfileInputU gives the arrays new objects, so
    ''' keeping their references keeps their contents.
    ''' </summary>
    Private Sub ModelSwap()
        Dim c() As Integer = {Ntype, Npoint, Nelem, Nbound, Nmat, Nforce, NforceA, Nsurf, Nspring, Nslope, KindGrav, KindRevF, Ngaus, Ndim, Mprop}
        Ntype = Cn(0) : Npoint = Cn(1) : Nelem = Cn(2) : Nbound = Cn(3) : Nmat = Cn(4)
        Nforce = Cn(5) : NforceA = Cn(6) : Nsurf = Cn(7) : Nspring = Cn(8) : Nslope = Cn(9)
        KindGrav = Cn(10) : KindRevF = Cn(11) : Ngaus = Cn(12) : Ndim = Cn(13) : Mprop = Cn(14)
        Cn = c
        Dim s As String = Title : Title = Tt : Tt = s
        Dim v As Single = RevPS : RevPS = Rv : Rv = v
        v = AccGrav : AccGrav = Ag : Ag = v
        v = GravMulti(1) : GravMulti(1) = G1 : G1 = v
        v = GravMulti(2) : GravMulti(2) = G2 : G2 = v
        Dim i2(,) As Integer = NNelem : NNelem = Nn : Nn = i2
        i2 = Jdirect : Jdirect = Jd : Jd = i2
        i2 = KPspring : KPspring = Kp : Kp = i2
        i2 = KPsurf : KPsurf = Ks : Ks = i2
        Dim i1() As Integer = NumMat : NumMat = Nm : Nm = i1
        i1 = Nrest : Nrest = Nr : Nr = i1
        i1 = KPforce : KPforce = Kf : Kf = i1
        i1 = Nsrest : Nsrest = Ns : Ns = i1
        Dim s1() As Single = X : X = Xb : Xb = s1
        s1 = Y : Y = Yb : Yb = s1
        s1 = XFA : XFA = Xa : Xa = s1
        s1 = YFA : YFA = Ya : Ya = s1
        s1 = Pnorm : Pnorm = Pn : Pn = s1
        s1 = Ptang : Ptang = Pt : Pt = s1
        s1 = SAngle : SAngle = Sa : Sa = s1
        Dim s2(,) As Single = Vdirect : Vdirect = Vd : Vd = s2
        s2 = DataMat : DataMat = Dm : Dm = s2
        s2 = Force : Force = Fo : Fo = s2
        s2 = ForceA : ForceA = Fa : Fa = s2
        s2 = Cspring : Cspring = Cs : Cs = s2
        s2 = Fspring : Fspring = Fs : Fs = s2
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim kh, i, j, k, nd, np1, ne1, nm1 As Integer

        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        Call ModelSwap()
        Call DfileRead(TextBox1.Text, kh)
        If kh < 0 Then
            ' A file that was only partly read leaves the first model as it was.
            Call ModelSwap()
            Exit Sub
        End If
        If Ntype <> Cn(0) Then
            Call ModelSwap()
            MsgBox("問題のタイプが違います！", , "データエラー")
            Exit Sub
        End If
        ' The second model goes to the kept arrays, the first back to the model.
        Call ModelSwap()
        np1 = Npoint
        ne1 = Nelem
        nm1 = Nmat
        Dim map(Cn(1)) As Integer
        For i = 1 To Cn(1)
            For j = 1 To np1
                If Xb(i) = X(j) And Yb(i) = Y(j) Then
                    map(i) = j
                    Exit For
                End If
            Next
            If map(i) = 0 Then
                Npoint += 1
                map(i) = Npoint
            End If
        Next
        Dim nb As Integer = Nbound, nf As Integer = Nforce, na As Integer = NforceA
        Dim nsu As Integer = Nsurf, nsp As Integer = Nspring, nsl As Integer = Nslope
        Nelem += Cn(2) : Nbound += Cn(3) : Nmat += Cn(4) : Nforce += Cn(5) : NforceA += Cn(6)
        Nsurf += Cn(7) : Nspring += Cn(8) : Nslope += Cn(9)
        Call ModelResize()
        For i = 1 To Cn(1)
            X(map(i)) = Xb(i)
            Y(map(i)) = Yb(i)
        Next
        For i = 1 To Cn(2)
            NumMat(ne1 + i) = Nm(i) + nm1
            For k = 1 To 8
                NNelem(ne1 + i, k) = map(Nn(i, k))
            Next
        Next
        For i = 1 To Cn(4)
            For k = 1 To Mprop
                DataMat(nm1 + i, k) = Dm(i, k)
            Next
        Next
        For i = 1 To Cn(3)
            Nrest(nb + i) = map(Nr(i))
            For k = 1 To Ndim
                Jdirect(nb + i, k) = Jd(i, k)
                Vdirect(nb + i, k) = Vd(i, k)
            Next
        Next
        For i = 1 To Cn(5)
            KPforce(nf + i) = map(Kf(i))
            For k = 1 To Ndim
                Force(nf + i, k) = Fo(i, k)
            Next
        Next
        For i = 1 To Cn(6)
            XFA(na + i) = Xa(i)
            YFA(na + i) = Ya(i)
            For k = 1 To Ndim
                ForceA(na + i, k) = Fa(i, k)
            Next
        Next
        ' A plate's surface load names its element, the other types the side's three nodes.
        For i = 1 To Cn(7)
            If Ntype = 3 Then
                KPsurf(nsu + i, 1) = Ks(i, 1) + ne1
            Else
                For k = 1 To 3
                    KPsurf(nsu + i, k) = map(Ks(i, k))
                Next
            End If
            Pnorm(nsu + i) = Pn(i)
            Ptang(nsu + i) = Pt(i)
        Next
        For i = 1 To Cn(8)
            KPspring(nsp + i, 1) = map(Kp(i, 1))
            If Kp(i, 2) > 0 Then KPspring(nsp + i, 2) = map(Kp(i, 2))
            For k = 1 To 3
                Cspring(nsp + i, k) = Cs(i, k)
                Fspring(nsp + i, k) = Fs(i, k)
            Next
        Next
        For i = 1 To Cn(9)
            Nsrest(nsl + i) = map(Ns(i))
            SAngle(nsl + i) = Sa(i)
        Next
        ' Records that now fall on one node are merged, as FEM2DDraw2 does after it appends.
        Call BoundDupCheck(nd)
        Call ForceDupCheck(nd)
        Call SpringDupCheck(nd)
        If Ntype <> 3 Then Call SpringCheck2()
        Call SlopeDupCheck(nd)
        KdataChange = 1
        MsgBox("構造を合成しました。" & Cr & "節点数 =" & Str(Npoint) & "    要素数 =" & Str(Nelem) & Cr & "入力データファイルへの保存が必要です!", MsgBoxStyle.OkOnly, "構造の合成終了")
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim s As String = FileAsk(OpenFileDialog1, TextBox1.Text)

        If s <> "" Then TextBox1.Text = s
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
