''' <summary>
''' First step of データ入力・修正: the title, the problem type and the counts. 設定 resizes the
''' model arrays to the counts and hands on to FEM2Dat2, which returns here after its last stage.
''' </summary>
Public Class FEM2Dat1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim nb(9) As Integer

        Dim ntp As Integer = CInt(Val(TextBox2.Text))
        For i = 1 To 9
            nb(i) = CInt(Val(Controls("TextBox" & (i + 2)).Text))
        Next
        Dim kg As Integer = CInt(Val(TextBox12.Text))
        Dim kr As Integer = CInt(Val(TextBox13.Text))
        ' Every other rule is left to DataCheck.
        Dim kh As Integer = 0
        If ntp < 1 Or ntp > 4 Then kh = -1
        For i = 1 To 9
            If nb(i) < 0 Then kh = -1
        Next
        If kh < 0 Then
            MsgBox("データ入力が間違っています！", , "データエラー")
            Exit Sub
        End If
        Title = TextBox1.Text
        Ntype = ntp
        Npoint = nb(1)
        Nelem = nb(2)
        Nbound = nb(3)
        Nmat = nb(4)
        Nforce = nb(5)
        NforceA = nb(6)
        Nsurf = nb(7)
        Nspring = nb(8)
        Nslope = nb(9)
        KindGrav = kg
        KindRevF = kr
        RevPS = CSng(Val(TextBox14.Text))
        AccGrav = CSng(Val(TextBox15.Text))
        If KindRevF = 0 Then
            RevPS = 0
            AccGrav = 0
        End If
        ' What the solver needs and no grid sets: plates carry W, θX and θY, and the axisymmetric
        ' material has no thickness column. FEM2Cal3 integrates on 3 × 3 Gauss points.
        If Ntype = 3 Then
            Ndim = 3
        Else
            Ndim = 2
        End If
        If Ntype = 4 Then
            Mprop = 3
        Else
            Mprop = 4
        End If
        Ngaus = 3
        Call ModelResize()
        KdataChange = 1
        ' An open drawing window loops over KE1..KE2, which must stay within Nelem. The element
        ' rows may still name nodes beyond a lowered Npoint here, so the extent isn't taken.
        ReDim KdrawElem(Nelem)
        For i = 1 To Nelem
            KdrawElem(i) = 1
        Next
        KE1 = 1
        KE2 = Nelem
        Call OutSideCheck()
        Dim f As New FEM2Dat2
        f.Show()
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The boxes are filled from the model every time, since FEM2Dat2 may have lowered the counts.
    ''' </summary>
    Private Sub FEM2Dat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = Title
        If Ntype = 0 Then
            TextBox2.Text = Str(1)
        Else
            TextBox2.Text = Str(Ntype)
        End If
        TextBox3.Text = Str(Npoint)
        TextBox4.Text = Str(Nelem)
        TextBox5.Text = Str(Nbound)
        TextBox6.Text = Str(Nmat)
        TextBox7.Text = Str(Nforce)
        TextBox8.Text = Str(NforceA)
        TextBox9.Text = Str(Nsurf)
        TextBox10.Text = Str(Nspring)
        TextBox11.Text = Str(Nslope)
        TextBox12.Text = Str(KindGrav)
        TextBox13.Text = Str(KindRevF)
        TextBox14.Text = Str(RevPS)
        TextBox15.Text = Str(AccGrav)
    End Sub
End Class
