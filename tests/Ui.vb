Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the tests' Windows Forms work on one thread, as the program runs it, and answers what
''' would block: every message box is closed with Answer (its title and texts kept in Boxes),
''' and a modal form whose type name holds a key of Handlers is handed to that handler once.
''' </summary>
Public Module Ui
    Public Answer As MsgBoxResult = MsgBoxResult.Yes
    Public Boxes As New List(Of String)
    Public Handlers As New Dictionary(Of String, Action(Of Form))
    Public Work As String = Path.Combine(Path.GetTempPath(), "fem2d-tests")
    Private ReadOnly Jobs As New BlockingCollection(Of Action)
    Private Worker As Thread
    Private Tm As System.Windows.Forms.Timer

    Public Sub Run(ByVal act As Action)
        SyncLock Jobs
            If Worker Is Nothing Then
                Worker = New Thread(AddressOf Loop1)
                Worker.SetApartmentState(ApartmentState.STA)
                Worker.IsBackground = True
                Worker.Start()
            End If
        End SyncLock
        Dim err As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        Jobs.Add(Sub()
                     Try
                         Reset()
                         act()
                     Catch ex As Exception
                         err = ex
                     End Try
                     For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                         f.Close()
                     Next
                     done.Set()
                 End Sub)
        done.WaitOne()
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    Private Sub Loop1()
        Tm = New System.Windows.Forms.Timer()
        Tm.Interval = 50
        AddHandler Tm.Tick, AddressOf Tick
        Tm.Start()
        For Each job As Action In Jobs.GetConsumingEnumerable()
            job()
        Next
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim n As String = f.GetType().Name
            If n.Contains("MessageBox") Then
                Dim s As String = f.Text & "|"
                For Each fi As FieldInfo In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                    If fi.FieldType Is GetType(String) Then s &= CStr(fi.GetValue(f)) & "|"
                Next
                Boxes.Add(s)
                f.DialogResult = CType(Answer, DialogResult)
                f.Close()
            ElseIf f.Modal AndAlso Handlers.Keys.Any(Function(k) n.Contains(k)) Then
                Dim key As String = Handlers.Keys.First(Function(k) n.Contains(k))
                Dim h As Action(Of Form) = Handlers(key)
                Handlers.Remove(key)
                ' Run from the form's own loop, so that the message boxes it raises get answered.
                f.BeginInvoke(New Action(Sub() h(f)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A fresh session: no open forms, no settings files in the program folder, an empty model
    ''' and a clean work folder holding copies of the test data.
    ''' </summary>
    Private Sub Reset()
        Answer = MsgBoxResult.Yes
        Boxes.Clear()
        Handlers.Clear()
        For Each n As String In {"FEM2Menu.tmp", "FEM2D.tmp", "FEM2UFileB.tmp", "FEM2Dat5.tmp", "FEM2Dat6.tmp"}
            File.Delete(Path.Combine(Application.StartupPath, n))
        Next
        For i As Integer = 0 To 6
            UFileB(i) = ""
        Next
        Fm = "" : Fy = "" : Title = ""
        KdataChange = 0 : KnewUFileB = 0
        Ntype = 0 : Npoint = 0 : Nelem = 0 : Nbound = 0 : Nmat = 0 : Nforce = 0 : NforceA = 0
        Nsurf = 0 : Nspring = 0 : Nslope = 0 : KindGrav = 0 : KindRevF = 0
        Erase NNelem, NumMat, X, Y, Nrest, Jdirect, Vdirect, DataMat, KPforce, Force, ForceA, XFA, YFA
        Erase KPsurf, Pnorm, Ptang, KPspring, Cspring, Fspring, Nsrest, SAngle
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        Directory.CreateDirectory(Work)
        Dim src As String = Path.Combine(Path.GetDirectoryName(GetType(Ui).Assembly.Location), "data")
        For Each f As String In Directory.GetFiles(src)
            File.Copy(f, Path.Combine(Work, Path.GetFileName(f)))
        Next
    End Sub

    ''' <summary>
    ''' The work folder's copy of a test data file.
    ''' </summary>
    Public Function Data(ByVal name As String) As String
        Return Path.Combine(Work, name)
    End Function

    ''' <summary>
    ''' The main menu, shown as the program starts it.
    ''' </summary>
    Public Function Menu() As FEM2Menu
        Dim m As New FEM2Menu()
        m.Show()
        Return m
    End Function

    ''' <summary>
    ''' The open form of type T, shown by the last action.
    ''' </summary>
    Public Function Opened(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Calls a form's private handler or routine by name, as its event would.
    ''' </summary>
    Public Function Invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>
    ''' Reads a model file through the menu item データファイル読み込み and AnalDat6.
    ''' </summary>
    Public Sub ReadModel(ByVal m As FEM2Menu, ByVal name As String)
        m.MenuFile0.PerformClick()
        Dim f As AnalDat6 = Opened(Of AnalDat6)()
        f.TextBox1.Text = Data(name)
        f.Button1.PerformClick()
    End Sub
End Module
