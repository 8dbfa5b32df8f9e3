' Startup and keyboard handling for the initial registration dialog. The constructor seeds
' ActiveKanriInfo with placeholder values. ExecInitialRegister applies display colours from
' ActiveKanriInfo, stores the caller's parameters and opens the dialog modally. The Load handler
' then reads the licence file path from those parameters and runs the tab initialisers in a fixed
' order. The key handlers map Esc, F1, F7 and F8 to the toolbar buttons, make Enter act like Tab
' in text inputs, and block Ctrl+Tab and Ctrl+M page switching.
Imports UTL2LO03.LogUtil
Imports UTL2LO03.MessageUtil
Imports UTL2LO03.JsonUtil
Imports UTL2LO03.DateTimeUtil
Imports UTL2LO03.MiscUtil
Imports UTL2LO03.DRANOLIXUtil

Partial Public Class InitialRegister
    Inherits SuperDialog

    Private AppName As String = String.Empty
    ''' <summary>
    ''' String-keyed session values; the constructor fills them and ExecInitialRegister hands them
    ''' to SetDisplayColor before the dialog is shown.
    ''' </summary>
    Private ActiveKanriInfo As New Hashtable()
    Private NowScreenId As String = SID_NewLoad
    Private IsRegisteredKakinJyouhou As Boolean = False
    Private IsRegisteredKanrishaJyouhou As Boolean = False
    Private IsRegisteredPcKanriJyouhou As Boolean = False
    Private IsRegisteredLicenceFile As Boolean = False
    Private IsNeedExitConfirmation As Boolean = True
    Private HashId As String = String.Empty
    Private PcLicenceId As String = String.Empty
    Private PcKanriStatus As String = String.Empty
    Private OsInfo As String = String.Empty
    Private DotNetInfo As String = String.Empty
    Private DranolixInfo As String = String.Empty
    Private KokyakuId As String = String.Empty
    Private KokyakuKanriStatus As String = String.Empty
    Private KokyakuTypeStrictly As String = String.Empty
    Private KokyakuType As String = String.Empty
    Private GroupId As String = String.Empty
    Private KokyakuCd As String = String.Empty
    Private InKokyakuCd As String = String.Empty
    Private SeqKokyakuCd As String = String.Empty
    Private CardNumber As String = String.Empty
    Private CardKaishaId As String = String.Empty
    Private CardYukoKigen As String = String.Empty
    Private CardMeigi As String = String.Empty
    Private HashedPassword As String = String.Empty
    Private SeqKanriUserId As String = String.Empty
    Private SeqKanriGroupId As String = String.Empty
    ''' <summary>
    ''' Holds two entries, both empty at start.
    ''' </summary>
    Private SeqCommGroupId As String() = {String.Empty, String.Empty}
    ''' <summary>
    ''' Filled in the Load handler from the first element of childParams.
    ''' </summary>
    Private LicenceFilePath As String = String.Empty
    ' 承認の説明
    Private MessageShouninSetsumei As String = String.Empty
    ' 支払いの説明
    Private MessageShiharaiSetsumei As String = String.Empty
    ' 「規約条項へ」の説明
    Private MessageRiyouTetsudukiShuuryou As String = String.Empty
    Private _iMobProcKbn As Integer = 0

    ''' <summary>
    ''' InitializeComponent must run before anything touches the form's controls. active_appId takes
    ''' the namespace of the runtime type, so a derived class in another namespace reports its own.
    ''' </summary>
    Public Sub New()
        LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：開始")

        InitializeComponent()

        ' Placeholder texts that stay in place until real licence and login values replace them.
        ActiveKanriInfo("com_licenceId") = "未取得"
        ActiveKanriInfo("user_kanriUserId") = "未ログイン"
        ActiveKanriInfo("user_kokyakuCd") = "未ログイン"
        ActiveKanriInfo("kaisha_kokyakuCd") = ""
        ActiveKanriInfo("kaisha_siteaddress") = ""
        ActiveKanriInfo("active_appId") = Me.GetType().Namespace

        LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：終了")
    End Sub

    ''' <summary>
    ''' Blocks until the dialog closes, because ShowDialog is modal. Exceptions are logged and then
    ''' thrown again to the caller.
    ''' </summary>
    Public Function ExecInitialRegister(ByRef parentForm As Object, _
                                 Optional ByVal childParams As Object() = Nothing, _
                                 Optional ByRef outParams As Hashtable = Nothing) As DialogResult
        ' The parameters must be stored before ShowDialog, because the Load event fires inside
        ' ShowDialog and reads childParams.
        Try
            'ディスプレイカラー設定
            SetDisplayColor(ActiveKanriInfo)

            ' 子の画面へ渡すパラメータ
            Me.childParams = childParams
            ' 親の画面から受け取る戻り値
            Me.outParams = outParams

            ' 表示する
            ShowDialog()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        End Try

        ' This is the result set by whatever closed the dialog.
        Return MyBase.DialogResult
    End Function

    ''' <summary>
    ''' Runs during ShowDialog, after ExecInitialRegister has stored childParams.
    ''' </summary>
    Private Sub InitialRegister_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            LogInfo(Me.GetType.Namespace + "：開始")
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：開始")

            ' Precondition: childParams is an Object array whose first element is a String. If it
            ' is Nothing, empty or holds another type, the exception is caught below and the
            ' remaining initialisation is skipped.
            LicenceFilePath = DirectCast(DirectCast(childParams, Object())(0), String)

            ' 初期処理共通処理
            InitializeCommonData()
            ' The initialisers run in this order after the common data. The selection is then
            ' moved to index 7 and back to 0. This makes the move to the first tab a real index
            ' change even when 0 was already selected.
            InitializeTabPcLicenceIdTouroku()
            InitializeShohinSetsumei()
            InitializeTabKaishaTouroku()
            InitializeShiharaiSetsumei()
            InitializeCardInfoTouroku()
            InitializeSystemAdministratorTouroku()
            InitializeRiyoutetsuzukiSyuuryou()

            ' 錯乱を防ぐため、初期タブを商品説明としておく
            tabInitialRegister.SelectedIndex = 7

            ' 初期表示タブ
            tabInitialRegister.SelectedIndex = 0

            ' Toolbar icons are set last, so a failure in an earlier initialiser leaves them
            ' unset.
            SetImage(tsbEsc, IMG_ESC)
            SetImage(tsbF1, IMG_F1)
            SetImage(tsbF7, IMG_F7)
            SetImage(tsbF8, IMG_F8)

        Catch ex As Exception
            ' The error is logged but not rethrown, so the dialog still opens in a partly
            ' initialised state.
            LogError("初期登録画面初期化時に予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Marks the Enter and Escape characters as handled so no further character processing happens
    ''' for them. Their actions are driven from KeyDown instead.
    ''' </summary>
    Private Sub InitialRegister_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) _
        Handles Me.KeyPress
        Try
            If e.KeyChar = ChrW(Keys.Enter) OrElse e.KeyChar = ChrW(Keys.Escape) Then
                e.Handled = True
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Function keys act through their toolbar buttons, so keyboard and mouse take the same path.
    ''' </summary>
    Private Sub InitialRegister_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown
        Try
            ' キーが押されたときの処理

            Select Case e.KeyCode
                Case Keys.Escape ' Esc
                    tsbEsc.PerformClick()
                    Return
                Case Keys.F1 ' F1
                    tsbF1.PerformClick()
                    Return
                Case Keys.F7 ' F7
                    ' F7 only acts while its button is enabled.
                    If tsbF7.Enabled Then
                        tsbF7.PerformClick()
                    End If
                    Return
                Case Keys.F8 ' F8
                    If tsbF8.Enabled Then
                        ' On tab index 6, F8 calls DoRegist directly instead of clicking tsbF8.
                        If Me.tabInitialRegister.SelectedIndex = 6 Then
                            DoRegist()
                        Else
                            tsbF8.PerformClick()
                        End If
                    End If
                    Return
                Case Keys.Enter ' Enter
                    ' 押されたのがテキストボックス(エンターキーを無効化する必要がある場合は同様に追記)か、
                    ' 多行テキストボックスがからの改行でない場合、Tab動作をするようにする
                    If Me.ActiveControl.GetType() Is GetType(TextBox) OrElse _
                        Me.ActiveControl.GetType() Is GetType(MaskedTextBox) OrElse _
                        Me.ActiveControl.GetType() Is GetType(ComboBox) Then

                        ' The check compares exact types, so a control derived from TextBox,
                        ' MaskedTextBox or ComboBox does not get this Enter handling.
                        e.Handled = True

                        ' Shift+Enter moves focus backwards; plain Enter moves forwards.
                        Dim isForward As Boolean = DirectCast(IIf((ModifierKeys And Keys.Shift) = Keys.Shift, False, True), Boolean)
                        Dim acCtrl As Control = Me.ActiveControl
                        ' At the end of the tab order this can return Nothing. Selection then
                        ' starts from the active control and wraps around.
                        Dim nxtCtrl As Control = MyBase.GetNextControl(acCtrl, isForward)

                        ' When the next control is a Button, the search starts from that button,
                        ' so the button itself is skipped. For example, TextBox → Button → TextBox
                        ' puts focus on the second TextBox.
                        If nxtCtrl IsNot Nothing AndAlso nxtCtrl.GetType() Is GetType(Button) Then
                            MyBase.SelectNextControl(nxtCtrl, isForward, True, True, True)
                        Else
                            ' The final True lets the search wrap past the end of the tab order
                            ' back to the start.
                            MyBase.SelectNextControl(acCtrl, isForward, True, True, True)
                        End If
                    End If

            End Select

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' ショートカットキー（Ctrl+Tab, Ctrl+M）で移動するのを無効にする
    ''' [Enter]をタブキー代わりに扱っているため、デフォルトで有効
    ''' [Enter]の動作を改め、これらのショートカットキーは無効にする
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        Try
            ' Masking with Keys.KeyCode strips the modifier bits, so Ctrl+Tab and Tab both match
            ' here.
            Select Case (keyData And Keys.KeyCode)
                Case Keys.Tab, Keys.M
                    ' Ctrl is read from the live keyboard state rather than from the modifier bits
                    ' in keyData. Returning True consumes the key, so the tab control never
                    ' switches pages.
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        LogDebug("タブページ移動用のショートカットキー入力を無視")
                        Return True
                    End If
                Case Else
                    Return MyBase.ProcessCmdKey(msg, keyData)
            End Select
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
    End Function

    Private Sub tsbEsc_Click(sender As System.Object, e As System.EventArgs) _
        Handles tsbEsc.Click
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：開始")
            LogInfo("終了ボタン押下")

            ' Closing the form ends ShowDialog, and control returns to ExecInitialRegister.
            Me.Close()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：終了")
        End Try
    End Sub

    Private Sub tsbF1_Click(sender As Object, e As EventArgs) Handles tsbF1.Click
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：開始")
            LogInfo("F1ボタン押下")

            ' Help opens without leaving the dialog or changing the current tab.
            ShowDRANOLIXHelp()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name + "：終了")
        End Try
    End Sub

End Class
