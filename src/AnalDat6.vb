''' <summary>
''' Reads a model file (InOut 0), saves the model (InOut 1) or takes the mesh of a Therm2D data
''' file (InOut 2). InOut is set before the form is created and kept in Kind.
''' </summary>
Public Class AnalDat6
    Dim Kind As Integer

    ''' <summary>
    ''' Bookkeeping after a read or a save: the file becomes Fm, its result file Fy, the model
    ''' counts as stored, and the file goes first in the recent list.
    ''' </summary>
    Private Sub FileStored(ByVal fx As String)
        Dim s As String = ""
        Fm = fx
        Call FileName(Fm, s)
        Fy = s & ".rep"
        KdataChange = 0
        UFileB(0) = Fm
        Call UFileAddB()
        KnewUFileB = 1
        Call TmpFileOut()
    End Sub

    ''' <summary>
    ''' Therm2D layout: "プログラム名,Therm2D", the title, "label,value" lines among which 節点数 and
    ''' 要素数, then a line beginning 要素データ with one line per element (No, material, n1..n8),
    ''' and a line beginning 節点データ with one line per node (No, x, y). Only the mesh is taken;
    ''' the rest becomes an empty plane-stress case. kh = -1 when the file is not Therm2D data.
    ''' </summary>
    Private Sub Therm2DIn(ByVal fx As String, ByRef kh As Integer)
        Dim i, k, np, ne, nm As Integer
        Dim s, tx As String
        Dim items() As String
        Dim sr As New System.IO.StreamReader(fx)
        kh = -1
        items = sr.ReadLine().Split(","c)
        If items(0) <> "プログラム名" OrElse items.Length < 2 OrElse items(1).Trim() <> "Therm2D" Then
            MsgBox("データファイルが違います！", MsgBoxStyle.OkOnly, "データエラー")
            sr.Close()
            Exit Sub
        End If
        tx = sr.ReadLine()
        Dim nn(,) As Integer = Nothing
        Dim mat() As Integer = Nothing
        Dim xb() As Single = Nothing
        Dim yb() As Single = Nothing
        Do
            s = sr.ReadLine()
            If s Is Nothing Then Exit Do
            items = s.Split(","c)
            Select Case items(0).Trim()
                Case "節点数"
                    np = CInt(items(1))
                Case "要素数"
                    ne = CInt(items(1))
            End Select
            If s.StartsWith("要素データ") Then
                ReDim nn(ne, 8), mat(ne)
                For i = 1 To ne
                    items = sr.ReadLine().Split(","c)
                    mat(i) = CInt(items(1))
                    If mat(i) > nm Then nm = mat(i)
                    For k = 1 To 8
                        nn(i, k) = CInt(items(k + 1))
                    Next
                Next
            ElseIf s.StartsWith("節点データ") Then
                ReDim xb(np), yb(np)
                For i = 1 To np
                    items = sr.ReadLine().Split(","c)
                    xb(i) = CSng(items(1))
                    yb(i) = CSng(items(2))
                Next
                Exit Do
            End If
        Loop
        sr.Close()
        Title = tx
        Ntype = 1
        Ndim = 2
        Mprop = 4
        Ngaus = 3
        Npoint = np
        Nelem = ne
        Nmat = nm
        Nbound = 0
        Nforce = 0
        NforceA = 0
        Nsurf = 0
        Nspring = 0
        Nslope = 0
        KindGrav = 0
        KindRevF = 0
        RevPS = 0
        AccGrav = 0
        Call ModelResize()
        ReDim DataMat(Nmat, Mprop)
        NNelem = nn
        NumMat = mat
        X = xb
        Y = yb
        kh = 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fx, bak As String
        Dim kh As Integer

        fx = TextBox1.Text
        If Kind = 1 Then
            ' The earlier file is kept as name.bak when the backup option is on.
            If Koption(1) > 0 And System.IO.File.Exists(fx) Then
                bak = System.IO.Path.ChangeExtension(fx, ".bak")
                System.IO.File.Copy(fx, bak, True)
            End If
            Try
                Call DfileOutU(fx)
            Catch ex As Exception
                MsgBox("データファイルに書き込めません！", , "ファイルエラー")
                Exit Sub
            End Try
            Call FileStored(fx)
            Close()
            Exit Sub
        End If
        If Kind = 0 Then
            Call DfileRead(fx, kh)
        Else
            Try
                Call Therm2DIn(fx, kh)
            Catch ex As Exception
                kh = -1
                MsgBox("入力データファイルを読み込めません！", , "ファイルエラー")
            End Try
        End If
        If kh < 0 Then Exit Sub
        If Kind = 0 Then
            Call FileStored(fx)
        Else
            ' A later save must not overwrite the Therm2D file, so no name is kept.
            Fm = ""
            Fy = ""
            KdataChange = 1
        End If
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fx As String

        If Kind = 1 Then
            fx = FileAsk(SaveFileDialog1, TextBox1.Text)
        Else
            fx = FileAsk(OpenFileDialog1, TextBox1.Text)
        End If
        If fx <> "" Then TextBox1.Text = fx
    End Sub

    Private Sub AnalDat6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Kind = InOut
        Select Case Kind
            Case 0
                Label1.Text = "データファイル読み込み"
                Button1.Text = "読み込み"
            Case 1
                Label1.Text = "ファイルへ保存"
                Button1.Text = "保存"
            Case 2
                Label1.Text = "Therm2Dファイルから入力"
                Button1.Text = "読み込み"
        End Select
        If Kind = 2 Then
            TextBox1.Text = ""
        Else
            TextBox1.Text = Fm
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class
