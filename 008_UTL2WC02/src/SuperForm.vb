' Serves as a base form giving derived screens shared services: settings lookup, message boxes,
' reflective calls into DLLs, help display, function-key button images, and a company site address
' held for web-service access. Every message overload funnels into the array-based messageTitle,
' which fills a missing title from the active form or its active MDI child before handing the
' codes to MessageClass. The site address lives in _kaisha_siteAddress and is overwritten by
' setRootSite, setAnyKaishaSite or setMobileSite, so whichever ran last decides its value. Help
' display resolves a context ID through getContextId, which falls back to "-1", and button images
' depend on DisplaySettings.color_pattern_code.
Imports System.IO
Imports System.Reflection
Imports UTL2LO03

Public Class SuperForm

    ''' <summary>
    ''' The MDI size fields are ReadOnly, so they can only be assigned here; they take the fixed
    ''' WXGA MDI-parent size from DisplaySettings rather than measuring the screen.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '主に使用するMDIParentのサイズを取得
        MDI_PARENT_SIZE_WIDTH = DisplaySettings.FormSizes.MdiParentWXGA.Width
        MDI_PARENT_SIZE_HEIGHT = DisplaySettings.FormSizes.MdiParentWXGA.Height

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() の呼び出しの後で初期化処理を追加します。
    End Sub

#Region " 共通処理 "

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    '''     設定ファイルから接続環境情報を読込む
    ''' </summary>
    ''' <param name="pstrKeyword"> 設定ファイル内のキーワード </param>
    ''' <returns> キーワードの検索値 </returns>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function getConfigStr(ByVal pstrKeyword As String) As String
        ' Thin shared wrapper so derived forms can read a setting without referencing
        ' ConfigReader; the value is whatever ConfigReader returns for the key.
        Return ConfigReader.getConfigStr(pstrKeyword)
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>メッセージの取得
    ''' </summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="messageParam">メッセージに埋め込むパラメータ</param>
    ''' <remarks>返り値として、押されたボタンを返す。</remarks>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function message(ByVal messageCode As String, ByVal ParamArray messageParam() As String) As Long
        ' Wraps the single code and its parameters into one-element arrays so every overload
        ' shares one path; for example message("A", "x") becomes codes {"A"} and parameters
        ' {{"x"}}, and the Nothing title makes messageTitle look up the active window.
        Return messageTitle(New String() {messageCode}, Nothing, New String()() {messageParam})
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>メッセージの取得
    ''' </summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="messageParam">メッセージに埋め込むパラメータ</param>
    ''' <remarks>返り値として、押されたボタンを返す。</remarks>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function message(ByVal messageCode() As String, ByVal ParamArray messageParam As String()()) As Long
        ' Each element of messageParam is meant to pair by index with the code at the same
        ' position in messageCode; the pairing itself happens inside MessageClass.
        Return messageTitle(messageCode, Nothing, messageParam)
    End Function


    ''' -------------------------------------------------------------------------------------------
    ''' <summary>メッセージの取得
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function messageTitle(ByVal messageCode As String, ByVal myWindowTitle As String, ByVal ParamArray messageParam() As String) As Long
        ' Same wrapping as the single-code message overload, but the caller's title is kept and is
        ' used instead of the active window's text when it is not empty.
        Return messageTitle(New String() {messageCode}, myWindowTitle, New String()() {messageParam})
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>複数メッセージをまとめてMBoxに表示する
    ''' 　　　　メッセージ毎に区切り文字を挿入し、まとめて表示する
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function messageTitle(ByVal messageCode() As String, ByVal myWindowTitle As String, ByVal ParamArray messageParam As String()()) As Long
        ' A new MessageClass is made for each call, so nothing is shared between calls through it.
        Dim properties As New MessageClass

        'WindowTitle指定が無い場合、アクティブフォームのTextを取得
        If (myWindowTitle = Nothing AndAlso Nothing IsNot Form.ActiveForm) Then
            myWindowTitle = Form.ActiveForm.Text         'Main Win 
            ' The active child's text overrides the main window's, so inside an MDI parent the box
            ' is titled with the screen the user is working in.
            If (Not Form.ActiveForm.ActiveMdiChild Is Nothing) Then
                myWindowTitle = Form.ActiveForm.ActiveMdiChild.Text    'Child Win
            End If
        End If

        ' The Long returned is MessageClass's result, which per the remarks is the button the user
        ' pressed.
        Return properties.message(messageCode, myWindowTitle, messageParam)
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>DLLディレクトリにあるdll内にある、クラスを動的にロードし、メソッドを実行する
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Protected Function methodInvoker(ByVal dllPath As String _
                                   , ByVal className As String _
                                   , ByVal methodName As String _
                                   , ByVal methodParams() As Object _
                                   , Optional ByVal type() As Type = Nothing) As Object
        '---------------------------------
        '　共通部分
        '---------------------------------
        Try
            ' The DLL path is taken relative to the folder of the assembly that contains this
            ' class, not the current directory; for example "sub\A.dll" becomes "<that
            ' folder>\sub\A.dll", and this full path is what the log shows on failure.
            dllPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\" & dllPath

            Dim objAssembly As Assembly = Assembly.LoadFrom(dllPath)                  'アセンブリロード
            ' Assembly.CreateInstance needs a namespace-qualified class name and a public
            ' parameterless constructor; for an unknown name it returns Nothing, so the GetType
            ' call below throws and the error is logged in the Catch.
            Dim obj As Object = objAssembly.CreateInstance(className)                 'インスタンス生成
            Dim method As MethodInfo
            ' Looking up by name alone throws AmbiguousMatchException when the method is
            ' overloaded; passing the type array selects the overload by parameter types.
            If type Is Nothing Then
                method = obj.GetType().GetMethod(methodName)
            Else
                method = obj.GetType().GetMethod(methodName, type)
            End If
            ' The target runs on the new instance; an exception thrown inside it arrives wrapped
            ' in a TargetInvocationException, whose Message is what gets logged.
            Return method.Invoke(obj, methodParams)
        Catch oExcept As Exception
            ' The failure is logged with the resolved DLL path and class name and then rethrown,
            ' so the caller still decides how to react.
            Logger.AppLog.Error(Me.GetType.Namespace, "XXXXXXXXXXXXXXXX", "エラーが発生しました。" _
                                & "【メソッド】" & System.Reflection.MethodInfo.GetCurrentMethod.Name _
                                & "【ロード対象(DLL/Class)】" & dllPath & "/" & className _
                                & "【エラーメッセージ】" & oExcept.Message _
                                & "【StackTrace】" & oExcept.StackTrace)
            Throw oExcept
        End Try
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' メニューバーのバージョン情報からアクセスされた場合の初期化処理だけを呼ぶ
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Protected Sub setRootSite()
        ' Leaves the address as Nothing rather than its String.Empty starting value until one of
        ' the other site setters runs.
        _kaisha_siteAddress = Nothing

    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' kaisha_site情報を取得するWebServiceのcallサブルーチン
    ''' </summary>
    ''' <param name="accessor">WebService利用時の基底クラス</param>
    ''' -------------------------------------------------------------------------------------------
    Protected Sub setAnyKaishaSite(ByRef accessor As DataAccessor, ByVal strKokyakuCd As String)
        ' Sends the customer code as a one-row, one-column table to query "UTL2BF010107" through
        ' the caller's accessor and stores site_address from the first row of the first result
        ' table in _kaisha_siteAddress.
        Dim requestParam As System.Data.DataTable = Nothing
        Dim accessResult As IDataQueryResult = Nothing

        requestParam = New DataTable
        '引数値設定
        requestParam.Columns.Add("kokyaku_cd", GetType(String))
        ' The row's values follow column order, and the table has the single column kokyaku_cd.
        requestParam.Rows.Add(New Object() {strKokyakuCd})

        Try
            '呼び先を取得するWebServiceの実行
            accessResult = accessor.ExecuteQuery("UTL2BF010107", requestParam.Copy)

            '呼出し結果がエラーの場合
            If (accessResult.ResultCode = 1) Then
                ' A ResultCode of 1 is turned into an exception carrying both the error and SQL
                ' messages, so it is logged and rethrown like any other failure; every other code
                ' goes on to read the data.
                Throw New Exception(MethodInfo.GetCurrentMethod.Name _
                            & " err:[" & accessResult.ErrorMessage & "]" _
                            & " sqrerr:[" & accessResult.SQLErrorMessage & "]")
            End If

            'テーブルからsite情報の取得
            _kaisha_siteAddress = accessResult.DataSet.Tables(0).Rows(0)("site_address").ToString

        Catch oExcept As Exception
            ' Also reached when the result holds no table or no row, since Tables(0) or Rows(0)
            ' then throws; in every failing case _kaisha_siteAddress keeps its previous value,
            ' while a DBNull site_address would instead store an empty string.
            Logger.AppLog.Error(Me.GetType.Namespace, "XXXXXXXXXXXXXXXX", "予期しない例外エラーが発生しました。" _
                                & "【メソッド】" & MethodInfo.GetCurrentMethod.Name _
                                & "【エラーメッセージ】" & oExcept.Message _
                                & "【StackTrace】" & oExcept.StackTrace)
            Throw oExcept
        Finally
            ' Runs on success and failure alike; the query was given a Copy of this table, so
            ' clearing this one does not alter what the accessor received.
            If (Not requestParam Is Nothing) Then
                requestParam.Clear()
                requestParam.Dispose()
                requestParam = Nothing
            End If
            accessResult = Nothing
        End Try
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' kaisha_site情報を取得するWebServiceの呼出しメソッド
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Protected Sub setAnyKaishaSite(ByRef active_kanriInfo As Hashtable, ByVal strKokyakuCd As String)
        Dim cloneActive_kanriInfo As Hashtable = Nothing

        ' Hashtable.Clone is shallow, so blanking kaisha_siteaddress below changes only the clone,
        ' and the caller's table keeps its own site address while the accessor built from the
        ' clone sees an empty one.
        cloneActive_kanriInfo = DirectCast(active_kanriInfo.Clone(), Hashtable)

        'パラメータsiteaddressの応答に他と異なるメニューBarから送信されたことを伝える意味を持つ
        cloneActive_kanriInfo.Item("kaisha_siteaddress") = String.Empty
        '基底クラス生成
        Using acsr As New DataAccessor(cloneActive_kanriInfo)
            'WebService実行
            setAnyKaishaSite(acsr, strKokyakuCd)
        End Using

        ' Only reached when the query succeeded; an exception from the accessor overload passes
        ' out through the Using block, which still disposes the accessor, and this clearing is
        ' skipped.
        If (Not cloneActive_kanriInfo Is Nothing) Then
            cloneActive_kanriInfo.Clear()
            cloneActive_kanriInfo = Nothing
        End If
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' メニューバーから（携帯用プログラムメニュー）アクセスされた場合に、URL情報を書き換える
    ''' </summary>
    ''' <history>2009/08/20 新規作成</history>
    ''' -------------------------------------------------------------------------------------------
    Protected Sub setMobileSite()
        '設定ファイル内の携帯用ドメイン(URL)を取得
        _kaisha_siteAddress = getConfigStr("mobileDomain")
    End Sub


    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプコンテキストのNo取得
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Protected Function getContextId(ByVal _namespace As String, ByVal _classname As String) As String
        ' Passes Nothing for the MDI parent, so the lookup uses only the namespace and class name.
        Return getContextId(_namespace, _classname, Nothing)
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプコンテキストのNo取得
    ''' </summary>
    ''' <returns>Noが取れない場合は"-1"</returns>
    ''' -------------------------------------------------------------------------------------------
    Protected Function getContextId(ByVal _namespace As String, ByVal _classname As String, ByVal _mdiParent As Object) As String
        ' "-1" is the no-help value, returned when HelpParser gives an empty string or the lookup
        ' fails.
        Dim strContextId As String = "-1" 'HELPなし
        Try
            strContextId = HelpParser.GetHelpContextId(_namespace, _classname, _mdiParent)
            ' If HelpParser returns Nothing, Equals throws and the Catch turns it into "-1" as
            ' well, but with an error message shown to the user.
            If (strContextId.Equals(String.Empty)) Then
                strContextId = "-1"
            End If
        Catch oExcept As Exception
            strContextId = "-1" 'HELPなし
            Logger.AppLog.Error(Me.GetType.Namespace, "XXXXXXXXXXXXXXXX", "ヘルプコンテキストIDの取得に失敗しました。" _
                         & "【メソッド】" & MethodInfo.GetCurrentMethod.Name _
                         & "【エラーメッセージ】" & oExcept.Message _
                         & "【StackTrace】" & oExcept.StackTrace)
            ' The user sees message UTL_E10001 titled with this form's text, and the method still
            ' returns "-1" instead of throwing.
            messageTitle("UTL_E10001", Me.Text)
        End Try
        Return strContextId
    End Function

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' ヘルプファイルの表示
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Protected Sub ShowDRANOLIXHelp()
        Dim filePath As String = String.Empty 'ヘルプファイルパス
        Dim ContextId As String = Nothing 'ヘルプコンテキストNo
        Dim strClassName As String = String.Empty 'クラス名
        Dim strNameSpace As String = String.Empty '名前空間名
        ' GetParent of the assembly path gives its folder and Parent goes one level higher, so
        ' "<root>\bin\a.dll" yields "<root>"; the DefaultHelpFilePath setting is appended with no
        ' separator, so it must begin with one.
        Try
            '実行ファイルのパスを取得
            '  UTL2BWC01\bin\UTL132BW01.vbで設定しているため戻す
            filePath = Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly.Location()).Parent.FullName()
            '設定名：DefaultHelpFilePathに定義されているファイル名を接続
            filePath = filePath & getConfigStr("DefaultHelpFilePath")
            ' The help topic is keyed by the type of the active MDI child so F1 shows the page for
            ' the screen in front; with no child open the form's own type is used.
            If (ActiveMdiChild Is Nothing) Then
                'フォーム表示していないのにF1ヘルプボタンを使用した場合(UTL3BF0601画面を想定)
                strNameSpace = Me.GetType.Namespace
                strClassName = Me.GetType.Name
            Else
                strNameSpace = ActiveMdiChild.GetType.Namespace
                strClassName = ActiveMdiChild.GetType.Name
            End If
            'コンテキストID取得処理呼出
            ContextId = getContextId(strNameSpace, strClassName)

            'ヘルプファイル表示
            System.Windows.Forms.Help.ShowHelp(Me, filePath, HelpNavigator.TopicId, ContextId)
        Catch oExcept As Exception
            ' Covers failures in building the path and in ShowHelp; a failed context-ID lookup is
            ' handled inside getContextId, which shows its own message and returns "-1", so
            ' ShowHelp still runs.
            Logger.AppLog.Error(Me.GetType.Namespace, "XXXXXXXXXXXXXXXX", "ヘルプファイルの表示に失敗しました。" _
                         & "【メソッド】" & MethodInfo.GetCurrentMethod.Name _
                         & "【エラーメッセージ】" & oExcept.Message _
                         & "【StackTrace】" & oExcept.StackTrace)

            messageTitle("UTL_E10001", Me.Text)
        End Try
    End Sub

#End Region

#Region " プロパティ "

    ''<summary>サイズ自動調整</summary>
    Private _IsAutoResize As Boolean = True
    ''' <summary>
    ''' Defaults to True; setting it only stores the value and has no other effect here.
    ''' </summary>
    Public Property IsAutoResize() As Boolean
        Get
            Return _IsAutoResize
        End Get
        Set(ByVal Value As Boolean)
            _IsAutoResize = Value
        End Set
    End Property

#End Region

#Region " フィールド "

    ''<summary>子フォームから親に渡せる値</summary>
    Protected outParams As Hashtable
    ''<summary>子フォームから親に渡すパラメータ</summary>
    Protected childParams As Object

    ''<summary>WebService用カンパニーサイトアドレス</summary>
    Protected _kaisha_siteAddress As String = String.Empty

    ''<summary>ボタンイメージの種類</summary>
    Public Const IMG_ESC As String = "ESC"
    ''' <summary>
    ''' These strings are the keys SetImage and SetFuncKeyImg match on, so the values must stay in
    ''' step with the Case labels there.
    ''' </summary>
    Public Const IMG_F1 As String = "F1"
    Public Const IMG_F2 As String = "F2"
    Public Const IMG_F3 As String = "F3"
    Public Const IMG_F4 As String = "F4"
    Public Const IMG_F5 As String = "F5"
    Public Const IMG_F6 As String = "F6"
    Public Const IMG_F7 As String = "F7"
    Public Const IMG_F8 As String = "F8"
    Public Const IMG_F9 As String = "F9"
    Public Const IMG_F10 As String = "F10"
    Public Const IMG_F11 As String = "F11"
    Public Const IMG_F12 As String = "F12"
    Public Const IMG_FUKUGOU As String = "FUKUGOU"
    Public Const IMG_FUSEN_1 As String = "FUSEN 1"
    Public Const IMG_FUSEN_2 As String = "FUSEN 2"
    Public Const IMG_GRAPH As String = "GRAPH"
    Public Const IMG_KESSAN As String = "KESSAN"
    Public Const IMG_PRINT As String = "PRINT"

    ''<summary>MDI親ウィンドウのサイズ</summary>
    Protected ReadOnly MDI_PARENT_SIZE_WIDTH As Integer
    Protected ReadOnly MDI_PARENT_SIZE_HEIGHT As Integer

#End Region

#Region " 共通メソッド "

    ''' <summary>
    ''' ボタンにファンクションキーのイメージをセットする
    ''' </summary>
    Public Shared Sub SetImage(ByRef btn As ToolStripButton, ByVal strImage As String)
        ' Select Case compares the strings exactly; a key without a case, such as IMG_PRINT,
        ' leaves btn.Image untouched, while a listed key always assigns, so IMG_F3 under the
        ' standard colors sets the image to Nothing and clears any earlier one.
        Select Case strImage

            Case IMG_ESC
                btn.Image = SetFuncKeyImg(IMG_ESC)

            Case IMG_F1
                btn.Image = SetFuncKeyImg(IMG_F1)

            Case IMG_F2
                btn.Image = SetFuncKeyImg(IMG_F2)

            Case IMG_F3
                btn.Image = SetFuncKeyImg(IMG_F3)

            Case IMG_F4
                btn.Image = SetFuncKeyImg(IMG_F4)

            Case IMG_F5
                btn.Image = SetFuncKeyImg(IMG_F5)

            Case IMG_F6
                btn.Image = SetFuncKeyImg(IMG_F6)

            Case IMG_F7
                btn.Image = SetFuncKeyImg(IMG_F7)

            Case IMG_F8
                btn.Image = SetFuncKeyImg(IMG_F8)

            Case IMG_F9
                btn.Image = SetFuncKeyImg(IMG_F9)

            Case IMG_F10
                btn.Image = SetFuncKeyImg(IMG_F10)

            Case IMG_F11
                btn.Image = SetFuncKeyImg(IMG_F11)

            Case IMG_F12
                btn.Image = SetFuncKeyImg(IMG_F12)

        End Select
    End Sub

    ''' <summary>
    ''' ファンクションキーのイメージを取得する
    ''' </summary>
    ''' <param name="strImage"></param>
    Private Shared Function SetFuncKeyImg(ByVal strImage As String) As Image

        ' The image is picked first by color pattern and then by key; only ESC, F1, F2, F7 and F8
        ' have resources, and the two patterns list the same keys.
        Select Case DisplaySettings.color_pattern_code

            '画面カラー（標準カラー）の場合
            Case DisplaySettings.COLOR.standard

                Select Case strImage

                    Case IMG_ESC
                        Return My.Resources.esc_default
                    Case IMG_F1
                        Return My.Resources.f1_default
                    Case IMG_F2
                        Return My.Resources.f2_default
                    Case IMG_F7
                        Return My.Resources.f7_default
                    Case IMG_F8
                        Return My.Resources.f8_default
                    Case Else
                End Select

            Case DisplaySettings.COLOR.classic

                Select Case strImage

                    Case IMG_ESC
                        Return My.Resources.esc_classic
                    Case IMG_F1
                        Return My.Resources.f1_classic
                    Case IMG_F2
                        Return My.Resources.f2_classic
                    Case IMG_F7
                        Return My.Resources.f7_classic
                    Case IMG_F8
                        Return My.Resources.f8_classic
                    Case Else
                End Select

        End Select

        ' Reached for any other key, for an empty Case Else, and for any color pattern other than
        ' standard or classic.
        Return Nothing

    End Function

#End Region

End Class
