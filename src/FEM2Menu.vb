''' <summary>
''' Main menu form of a two-dimensional finite element program: on load it sets DirOpen to the
''' program folder, builds the problem-type label, reads saved options and the recent-file list, and
''' fills the menus from them. Most handlers only create and show another form, after setting a
''' value held outside this class (InOut, KindPost, Fm) that tells that form which mode to run in.
''' Loading, analysis, post-processing, volume and exit first pass through DataStoreCheck, while the
''' element-editing menus check Nelem and Npoint instead. Option toggles keep Koption(1) to
''' Koption(3) in step with their menu checks and call OptFileOut after every change.
''' </summary>
Public Class FEM2Menu
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。
    End Sub

#End Region

    ''' <summary>
    ''' Opens recent-file slot i (1 to 6, matching UseFileB1 to UseFileB6) by putting its path in Fm
    ''' and showing AnalDat6 in read mode, behind the same unsaved-data gate as the load menu.
    ''' </summary>
    Private Sub UFileBOpen(ByVal i As Integer)
        '使用順のファイルを開く  ############################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored = MsgBoxResult.No Then Exit Sub
        ' Fm and InOut are both set before AnalDat6 is constructed and shown, so the form has the
        ' chosen path and mode from the moment it starts.
        Fm = UFileB(i)
        InOut = 0
        Dim AnalDat6 As AnalDat6 = New AnalDat6
        AnalDat6.Show()
    End Sub

    ''' <summary>
    ''' Rebuilds the six recent-file menu items from UFileB(1) to UFileB(6). A non-empty slot
    ''' enables its item and labels it with the slot number and path, so UFileB(2) = "a.dat" gives
    ''' "2: a.dat". An empty slot disables the item and blanks its text, so it cannot be clicked to
    ''' open an empty path.
    ''' </summary>
    Private Sub UFileBtreat()
        '使用順のファイルの処理  ############################

        If UFileB(1) <> "" Then
            UseFileB1.Enabled = True
            UseFileB1.Text = "1: " & UFileB(1)
        Else
            UseFileB1.Enabled = False
            UseFileB1.Text = ""
        End If
        If UFileB(2) <> "" Then
            UseFileB2.Enabled = True
            UseFileB2.Text = "2: " & UFileB(2)
        Else
            UseFileB2.Enabled = False
            UseFileB2.Text = ""
        End If

        If UFileB(3) <> "" Then
            UseFileB3.Enabled = True
            UseFileB3.Text = "3: " & UFileB(3)
        Else
            UseFileB3.Enabled = False
            UseFileB3.Text = ""
        End If
        If UFileB(4) <> "" Then
            UseFileB4.Enabled = True
            UseFileB4.Text = "4: " & UFileB(4)
        Else
            UseFileB4.Enabled = False
            UseFileB4.Text = ""
        End If
        If UFileB(5) <> "" Then
            UseFileB5.Enabled = True
            UseFileB5.Text = "5: " & UFileB(5)
        Else
            UseFileB5.Enabled = False
            UseFileB5.Text = ""
        End If
        If UFileB(6) <> "" Then
            UseFileB6.Enabled = True
            UseFileB6.Text = "6: " & UFileB(6)
        Else
            UseFileB6.Enabled = False
            UseFileB6.Text = ""
        End If
        ' Clearing KnewUFileB means UseFileB_Popup will not rebuild the items again until
        ' KnewUFileB is set above 0 once more.
        KnewUFileB = 0
    End Sub

    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click

        '########################################
        '#     データファイルの読み込み         #
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        ' The action goes ahead only when DataStoreCheck reports an answer other than No. The load,
        ' calculation, result-view and exit menus all use this same gate.
        If DataStored <> MsgBoxResult.No Then
            ' The three ways AnalDat6 is opened differ only in InOut, which is set before the form
            ' is created: 0 here and in UFileBOpen, 1 in the write menu, 2 in the Therm2D read
            ' menu.
            InOut = 0
            Dim AnalDat6 As AnalDat6 = New AnalDat6
            AnalDat6.Show()
        End If
    End Sub

    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click

        '########################################
        '#      データの入力・修正             ##
        '########################################
        Dim FEM2Dat1 As FEM2Dat1 = New FEM2Dat1
        ' Data entry opens with no DataStoreCheck and no check on Nelem or Npoint.
        FEM2Dat1.Show()
    End Sub

    Private Sub MenuFile3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile3.Click

        '########################################
        '#      データファイルの書き込み       ##
        '########################################
        InOut = 1
        ' Unlike the two read menus, writing skips DataStoreCheck, so no confirmation comes before
        ' AnalDat6 opens.
        Dim AnalDat6 As AnalDat6 = New AnalDat6
        AnalDat6.Show()
    End Sub

    Private Sub MenuFile5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile5.Click

        '########################################
        '#         構造の作画　　　　　        ##
        '########################################
        Elem2DPrep()
        ' Elem2DPrep runs first, so FEM2DDraw is only created after that preparation has finished.
        Dim FEM2DDraw As FEM2DDraw = New FEM2DDraw
        FEM2DDraw.Show()
    End Sub

    Private Sub MenuFile6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile6.Click

        '########################################
        '#      構造モデルの移動　　　　　　　##
        '########################################

        Dim Analdat8 As AnalDat8 = New AnalDat8
        Analdat8.Show()
    End Sub

    Private Sub MenuFile7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile7.Click

        '########################################
        '#                     構造の合成　　　 ##
        '########################################

        Dim Fem2Dat9 As FEM2Dat9 = New FEM2Dat9
        Fem2Dat9.Show()
    End Sub

    Private Sub MenuFile8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile8.Click

        '########################################
        '#                     データチェック  ##
        '########################################
        Dim num As Integer
        ' num receives whatever DataCheck returns through its second argument; it is not used
        ' after the call.
        DataCheck(1, num)

    End Sub
    Private Sub MenuFile9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile9.Click

        '########################################
        '#      データファイル（Therm2D)の読み込み ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            ' Same gate and form as the ordinary read menu, but InOut 2 selects the Therm2D file
            ' mode.
            InOut = 2
            Dim AnalDat6 As AnalDat6 = New AnalDat6
            AnalDat6.Show()
        End If
    End Sub

    Private Sub FEM2Menu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim body As String
        Dim opt1, opt2, opt3 As String
        Dim opt4 As String

        ' DirOpen is set to the executable's folder before OptFileIn and UseFileBIn run.
        DirOpen = System.Windows.Forms.Application.StartupPath

        body = "＜問題タイプ＞"
        opt1 = "1)平面応力    2)平面歪み"
        opt2 = "3)板の曲げ    4)軸対称体"
        opt4 = "四角形８節点ｱｲｿﾊﾟﾗﾒﾄﾘｯｸ要素使用"
        opt3 = "変位および応力を算出"
        ' Cr is assigned here, before the label text below is built from it. The label shows the
        ' heading, options 1 and 2, options 3 and 4, then opt4 and opt3, each pair of groups split
        ' by a blank line.
        Cr = vbCrLf
        Dim str As String
        str = Cr & body & Cr & opt1 & Cr & opt2
        Label1.Text = str & Cr & Cr & opt4 & Cr & Cr & opt3

        Dim i As Integer
        ' Each option starts at 1 before OptFileIn, so any option that OptFileIn leaves unchanged
        ' stays switched on.
        For i = 1 To 3
            Koption(i) = 1
        Next

        '  Option setting

        OptFileIn()
        ' These checks only ever set a menu item checked; an option read as 0 leaves its item in
        ' the state the designer gave it.
        If Koption(1) > 0 Then
            MenuOpt1.Checked = True
        End If
        If Koption(2) > 0 Then
            MenuOpt2.Checked = True
        End If
        If Koption(3) > 0 Then
            MenuOpt3.Checked = True
        End If

        '   UseFileB set
        UseFileBIn()
        ' UFileBtreat runs after UseFileBIn so that the menu items show the list just loaded.
        UFileBtreat()

    End Sub

    Private Sub MenuCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCal.Click

        '########################################
        '#                     解析実行           ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            Dim FEM2Calc As FEM2Calc = New FEM2Calc
            FEM2Calc.Show()
        End If
    End Sub

    Private Sub MenuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContour.Click

        '########################################
        '#                     等高線図の作画     ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            ' KindPost tells FEM2Post which result to produce and is set before the form is
            ' created: 1 contour plot, 2 displacement plot, 3 rounding of results to zero, 4
            ' display of key result values.
            KindPost = 1
            Dim FEM2Post As FEM2Post = New FEM2Post
            FEM2Post.Show()
        End If
    End Sub

    Private Sub MenuDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDisp.Click

        '########################################
        '#                     変位図の作画       ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            KindPost = 2
            Dim FEM2Post As FEM2Post = New FEM2Post
            FEM2Post.Show()
        End If
    End Sub

    Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click

        '########################################
        '#               結果の端数処理(0 にする)     ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            KindPost = 3
            Dim FEM2Post As FEM2Post = New FEM2Post
            FEM2Post.Show()

        End If
    End Sub

    Private Sub MenuPostKD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostKD.Click

        '########################################
        '#        解析結果の主要値表示          ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            KindPost = 4
            Dim FEM2Post As FEM2Post = New FEM2Post
            FEM2Post.Show()
        End If
    End Sub

    Private Sub MenuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEnd.Click

        '########################################
        '#                    End               ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        ' End stops the whole application at once; it runs only when DataStoreCheck did not report
        ' No.
        If DataStored <> MsgBoxResult.No Then End
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Sets KfileOK to 1 to record that a file was accepted in the dialog.
        KfileOK = 1
    End Sub


    Private Sub UseFileB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB1.Click
        ' Each recent-file item n passes slot n to UFileBOpen, so item numbers and UFileB indexes
        ' must stay aligned.
        UFileBOpen(1)
    End Sub
    Private Sub UseFileB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB2.Click
        UFileBOpen(2)
    End Sub

    Private Sub UseFileB3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB3.Click
        UFileBOpen(3)
    End Sub
    Private Sub UseFileB4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB4.Click
        UFileBOpen(4)
    End Sub

    Private Sub UseFileB5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB5.Click
        UFileBOpen(5)
    End Sub
    Private Sub UseFileB6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileB6.Click
        UFileBOpen(6)
    End Sub

    Private Sub UseFileB_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseFileB.Popup
        ' The items are rebuilt only when KnewUFileB is above 0, so opening the menu with an
        ' unchanged list does no work.
        If KnewUFileB > 0 Then UFileBtreat()
    End Sub

    Private Sub MenuVolume_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVolume.Click

        '########################################
        '#                     体積計算           ##
        '########################################
        Dim DataStored As Integer
        DataStoreCheck(DataStored)
        If DataStored <> MsgBoxResult.No Then
            Dim FEM2Vol As FEM2Vol = New FEM2Vol
            FEM2Vol.Show()
        End If

    End Sub

    ''' <summary>
    ''' Each click flips both the check mark and Koption(1) together, keeping Koption(1) at 1 when
    ''' checked and 0 when not, and OptFileOut follows every toggle.
    ''' </summary>
    Private Sub MenuOpt1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt1.Click
        '########################################
        '#                オプション   　             ##
        '########################################
        If MenuOpt1.Checked = True Then
            MenuOpt1.Checked = False
            Koption(1) = 0
        Else
            MenuOpt1.Checked = True
            Koption(1) = 1
        End If
        OptFileOut()

    End Sub

    ''' <summary>
    ''' Same toggle as option 1, applied to MenuOpt2 and Koption(2).
    ''' </summary>
    Private Sub MenuOpt2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt2.Click
        '########################################
        '#                オプション   　             ##
        '########################################

        If MenuOpt2.Checked = True Then
            MenuOpt2.Checked = False
            Koption(2) = 0
        Else
            MenuOpt2.Checked = True
            Koption(2) = 1
        End If
        OptFileOut()
    End Sub

    ''' <summary>
    ''' Same toggle as option 1, applied to MenuOpt3 and Koption(3).
    ''' </summary>
    Private Sub MenuOpt3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpt3.Click
        '########################################
        '#                オプション   　             ##
        '########################################
        If MenuOpt3.Checked = True Then
            MenuOpt3.Checked = False
            Koption(3) = 0
        Else
            MenuOpt3.Checked = True
            Koption(3) = 1
        End If
        OptFileOut()
    End Sub

    Private Sub MenuFile11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile11.Click

        '########################################
        '#                    要素の削除          ##
        '########################################

        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        Dim FEM2Del1 As FEM2Del1 = New FEM2Del1
        FEM2Del1.Show()

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        '########################################
        '#          板の曲げ時の荷重換算                    ##
        '########################################
        If Ntype <> 3 Then
            MsgBox("問題のタイプが板の曲げになっていません！", , "データエラー")
            Exit Sub
        End If


        ' Even with the right problem type, the load conversion form needs at least one element
        ' and one point.
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        Dim Fem2Dat5 As FEM2Dat5 = New FEM2Dat5
        Fem2Dat5.Show()
        Exit Sub

    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click

        '########################################
        '#          板の曲げ時の荷重換算(円形)                    ##
        '########################################
        If Ntype <> 3 Then
            MsgBox("問題のタイプが板の曲げになっていません！", , "データエラー")
            Exit Sub
        End If

        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        Dim Fem2Dat6 As FEM2Dat6 = New FEM2Dat6
        Fem2Dat6.Show()
        Exit Sub

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click

        '########################################
        '#       一括して固定境界の設定         ##
        '########################################
        If Nelem < 1 Or Npoint < 1 Then
            MsgBox("構造データが入力されていません！", , "データエラー")
            Exit Sub
        End If
        Dim Fem2Dat3 As FEM2Dat3 = New FEM2Dat3
        Fem2Dat3.Show()
        Exit Sub

    End Sub
End Class
