''' <summary>
''' Serves as a base for forms. Message display runs through one array-based call, which uses the
''' active screen's caption as the title when none is given. Another routine loads a class from a
''' DLL next to the executable and calls one of its methods by reflection. F1 help builds the help
''' file path from the executable's location and a setting, then chooses the active MDI child or
''' this form. It looks up that screen's context id, using "-1" when none is found, and shows the
''' topic. Function-key toolbar buttons get their images by key name, from resources chosen by the
''' shared color pattern setting, and failures in loading, help lookup and help display are written
''' to the application log.
''' </summary>
Public Class SuperForm
    '**********************************************
    '　定数宣言
    '**********************************************
    Public Const IMG_ESC As String = "ESC"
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

    ''' <summary>設定値を取得する</summary>
    ''' <param name="pstrKeyword">キー</param>
    ''' <returns>設定値</returns>
    Public Shared Function getConfigStr(ByVal pstrKeyword As String) As String
        Return ConfigReader.getConfigStr(pstrKeyword)
    End Function

    ''' <summary>メッセージを表示する</summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="messageParam">メッセージパラメータ</param>
    Public Shared Function message(ByVal messageCode As String, ByVal ParamArray messageParam() As String) As Long
        ' The single code and its parameters are wrapped into one-element arrays, so every
        ' overload ends in the array form of messageTitle. Passing Nothing as the title makes that
        ' method use the active screen's caption.
        Dim messageCodes() As String = New String() {messageCode}
        Dim messageParams()() As String = New String()() {messageParam}
        Return messageTitle(messageCodes, Nothing, messageParams)
    End Function

    ''' <summary>メッセージを表示する(複数)</summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="messageParam">メッセージパラメータ</param>
    Public Shared Function message(ByVal messageCode() As String, ByVal ParamArray messageParam()() As String) As Long
        Return messageTitle(messageCode, Nothing, messageParam)
    End Function

    ''' <summary>タイトルを指定してメッセージを表示する</summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="myWindowTitle">タイトル</param>
    ''' <param name="messageParam">メッセージパラメータ</param>
    Public Shared Function messageTitle(ByVal messageCode As String, ByVal myWindowTitle As String, ByVal ParamArray messageParam() As String) As Long
        Dim messageCodes() As String = New String() {messageCode}
        Dim messageParams()() As String = New String()() {messageParam}
        Return messageTitle(messageCodes, myWindowTitle, messageParams)
    End Function

    ''' <summary>タイトルを指定してメッセージを表示する(複数)</summary>
    ''' <param name="messageCode">メッセージコード</param>
    ''' <param name="myWindowTitle">タイトル</param>
    ''' <param name="messageParam">メッセージパラメータ</param>
    Public Shared Function messageTitle(ByVal messageCode() As String, ByVal myWindowTitle As String, ByVal ParamArray messageParam()() As String) As Long
        Dim msg As New MessageClass
        'タイトル未指定の場合はアクティブな画面のタイトル
        If myWindowTitle = Nothing AndAlso Form.ActiveForm IsNot Nothing Then
            myWindowTitle = Form.ActiveForm.Text
            ' In an MDI container the active child's caption wins, e.g. a parent titled P that is
            ' showing child C gives the title C.
            If Form.ActiveForm.ActiveMdiChild IsNot Nothing Then
                myWindowTitle = Form.ActiveForm.ActiveMdiChild.Text
            End If
        End If
        ' The Long result comes straight from MessageClass.message and every overload returns it
        ' to its caller unchanged.
        Return msg.message(messageCode, myWindowTitle, messageParam)
    End Function

    ''' <summary>外部DLLのロード処理を実行し、メソッドを返す</summary>
    ''' <param name="dllPath">DLLパス</param>
    ''' <param name="className">Class名</param>
    ''' <param name="methodName">メソッド名</param>
    ''' <param name="methodParams">メソッドパラメータ</param>
    ''' <returns>返るメソッド(Object型）</returns>
    Protected Function methodInvoker(ByVal dllPath As String _
                                            , ByVal className As String _
                                            , ByVal methodName As String _
                                            , ByVal methodParams() As Object _
                                            , Optional ByVal type() As Type = Nothing) As Object
        Try
            '対象DLLのフルパスを作成
            dllPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\" + dllPath
            Dim classToLoad As Object
            ' CreateInstance needs the namespace-qualified class name and a public parameterless
            ' constructor. It returns Nothing when the name is not found, so the GetType call
            ' below then fails and control goes to the Catch.
            classToLoad = System.Reflection.Assembly.LoadFrom(dllPath).CreateInstance(className)
            Dim method As System.Reflection.MethodInfo
            '引数の指定が必要な場合と不要な場合で分岐
            If type Is Nothing Then
                method = classToLoad.GetType().GetMethod(methodName)
            Else
                method = classToLoad.GetType().GetMethod(methodName, type)
            End If

            ' methodParams must match the chosen method's parameters in count and type; the
            ' invoked method's return value comes back as Object.
            Return method.Invoke(classToLoad, methodParams)
        Catch ex As Exception
            ' Each failure is logged with the resolved DLL path and the class name and then
            ' rethrown, so callers still receive the exception.
            Logger.AppLog.Error(Me.GetType.Namespace _
                                , "XXXXXXXXXXXXXXXX" _
                                , "エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name _
                                + "【ロード対象(DLL/Class)】" + dllPath + "/" + className _
                                + "【エラーメッセージ】" + ex.Message _
                                + "【StackTrace】" + ex.StackTrace)
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' ヘルプコンテキストIDを取得する
    ''' </summary>
    ''' <param name="_namespace">画面の属するネームスペース</param>
    ''' <param name="_classname">画面のクラス名</param>
    ''' <returns>コンテキストID</returns>
    Protected Function getContextId(ByVal _namespace As String, ByVal _classname As String) As String
        Return getContextId(_namespace, _classname, Nothing)
    End Function

    ''' <summary>
    ''' ヘルプコンテキストIDを取得する
    ''' </summary>
    ''' <param name="_namespace">画面の属するネームスペース</param>
    ''' <param name="_classname">画面のクラス名</param>
    ''' <param name="_mdiParent">MDI親画面</param>
    ''' <returns>コンテキストID</returns>
    Protected Function getContextId(ByVal _namespace As String, ByVal _classname As String, ByVal _mdiParent As Object) As String
        ' "-1" stands for no topic. It is returned when the lookup gives an empty string or
        ' throws, so callers always get a string.
        Dim contextId As String = "-1"
        Try
            contextId = HelpParser.GetHelpContextId(_namespace, _classname, _mdiParent)
            If contextId.Equals(String.Empty) Then
                'マスタメンテなのかトランザクション・プロセスなのか不明な場合
                '-1を返す
                contextId = "-1"
            End If
        Catch ex As Exception
            ' On failure the user also sees message UTL_E10001, titled with this form's caption,
            ' and "-1" is returned instead of the exception.
            contextId = "-1"
            'ログファイルに出力
            Logger.AppLog.Error(Me.GetType.Namespace _
                                , "XXXXXXXXXXXXXXXX" _
                                , "ヘルプコンテキストIDの取得に失敗しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name _
                                + "【エラーメッセージ】" + ex.Message _
                                + "【StackTrace】" + ex.StackTrace)

            'メッセージを表示
            messageTitle("UTL_E10001" _
                        , Text)
        End Try

        Return contextId

    End Function

    ''' <summary>
    ''' ヘルプ起動処理(F1 押下時処理)
    ''' </summary>
    Protected Sub ShowDRANOLIXHelp()
        'ヘルプファイルパス
        Dim strFileName As String = String.Empty
        'コンテキストID
        Dim strContextId As String = Nothing
        '名前空間
        Dim strNamespace As String = String.Empty
        'クラス名
        Dim strClassName As String = String.Empty

        Try
            '起動実行ファイルが含まれているドメインのルートフォルダを取得
            strFileName = System.IO.Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).Parent.FullName & getConfigStr("DefaultHelpFilePath")

            ' ヘルプ 起動対象
            ' 起動元 子画面　　　→　表示中の子画面
            ' 起動元 それ以外　→　親画面

            If Me.ActiveMdiChild Is Nothing Then
                strNamespace = Me.GetType().Namespace
                strClassName = Me.GetType().Name
            Else
                strNamespace = Me.ActiveMdiChild.GetType().Namespace
                strClassName = Me.ActiveMdiChild.GetType().Name

            End If

            ' A failed lookup gives "-1" here, and that value is still passed to ShowHelp as the
            ' topic id instead of stopping.
            strContextId = getContextId(strNamespace, strClassName)

            'Helpオブジェクトを生成し、指定されたコンテキストIDのヘルプトピック表示
            System.Windows.Forms.Help.ShowHelp(Me, strFileName, HelpNavigator.TopicId, strContextId)
        Catch ex As Exception
            'ログファイルを出力
            Logger.AppLog.Error(Me.GetType.Namespace _
                                , "XXXXXXXXXXXXXXXX" _
                                , "ヘルプファイルの表示に失敗しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod().Name + "【エラーメッセージ】" + ex.Message _
                                + "【StackTrace】" + ex.StackTrace)
            'メッセージを表示
            messageTitle("UTL_E10001" _
                        , Text)

        End Try
    End Sub

    ''' <summary>画面上部のFUNCTION KEYの画像設定。</summary>
    ''' <param name="btn">[in/out]ToolStripButtonオブジェクト</param>
    ''' <param name="strImage">[in]画像ファイル名(F1:F12,ESC)</param>
    Public Shared Sub SetImage(ByRef btn As ToolStripButton _
                         , ByVal strImage As String)
        ' Only ESC and F1 through F12 are handled. Any other name, such as FUKUGOU, FUSEN 1,
        ' GRAPH, KESSAN or PRINT, leaves btn.Image unchanged.
        Select Case strImage
            Case IMG_ESC : btn.Image = SetFuncKeyImg(IMG_ESC)
            Case IMG_F1 : btn.Image = SetFuncKeyImg(IMG_F1)
            Case IMG_F2 : btn.Image = SetFuncKeyImg(IMG_F2)
            Case IMG_F3 : btn.Image = SetFuncKeyImg(IMG_F3)
            Case IMG_F4 : btn.Image = SetFuncKeyImg(IMG_F4)
            Case IMG_F5 : btn.Image = SetFuncKeyImg(IMG_F5)
            Case IMG_F6 : btn.Image = SetFuncKeyImg(IMG_F6)
            Case IMG_F7 : btn.Image = SetFuncKeyImg(IMG_F7)
            Case IMG_F8 : btn.Image = SetFuncKeyImg(IMG_F8)
            Case IMG_F9 : btn.Image = SetFuncKeyImg(IMG_F9)
            Case IMG_F10 : btn.Image = SetFuncKeyImg(IMG_F10)
            Case IMG_F11 : btn.Image = SetFuncKeyImg(IMG_F11)
            Case IMG_F12 : btn.Image = SetFuncKeyImg(IMG_F12)
        End Select
    End Sub

    ''' <summary>配色バターンを識別し、対応する画像データを返す。</summary>
    ''' <param name="strImage">[in]画像ファイル名(F1:F12,ESC)</param>
    ''' <returns>画像データ</returns>
    Private Shared Function SetFuncKeyImg(ByVal strImage As String) As Image
        Dim image_result As Image
        ' The image set follows the shared DisplaySettings.color_pattern_code: 0 selects the
        ' default resources and 1 the classic ones, and ESC, F1 and F8 are the keys given a
        ' resource under each.
        Select Case DisplaySettings.color_pattern_code
            Case 0
                Select Case strImage
                    Case IMG_ESC : image_result = My.Resources.esc_default
                    Case IMG_F1 : image_result = My.Resources.f1_default
                    Case IMG_F8 : image_result = My.Resources.f8_default
                End Select
            Case 1
                Select Case strImage
                    Case IMG_ESC : image_result = My.Resources.esc_classic
                    Case IMG_F1 : image_result = My.Resources.f1_classic
                    Case IMG_F8 : image_result = My.Resources.f8_classic
                End Select
        End Select
        Return image_result
    End Function

End Class
