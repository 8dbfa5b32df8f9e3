''' <summary>
''' About画面
''' 
''' </summary>
Public Class Readme

#Region "ボタン処理"

    ''' <summary>
    ''' 終了(ESC)ボタンをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbESC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbESC.Click
        '終了（前画面へ戻る)
        Me.Close()
    End Sub

    ''' <summary>
    ''' ヘルプ(F1)ボタンをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbF1.Click
        'ヘルプ起動
        Utils.ShowDRANOLIXHelp()
    End Sub

    ''' <summary>
    ''' 続行(F8)ボタンをクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbF8.Click
        Try
            ' The form is disabled and given the wait cursor while the confirmation dialog runs,
            ' so no further key or button can start another action meanwhile; the Finally block
            ' restores both even if the dialog throws.
            Enabled = False
            Cursor = Cursors.WaitCursor
            Utils.LogInfo("「F8 : 続行」が選択されました。")

            ' Confirm is shown modally over this form, and after it closes, whatever its result,
            ' this screen is closed; Using disposes the dialog afterwards.
            Using cfrm As Confirm = New Confirm
                cfrm.ShowDialog(Me)
                ' Enabled is set back before closing so the form is not closed while disabled; the
                ' Finally block sets it again, which changes nothing.
                Enabled = True
                ' Calling the ESC handler directly reuses its Close, so F8 ends the same way as
                ' ESC once the dialog is dismissed.
                tsbESC_Click(Me, EventArgs.Empty)
            End Using

        Finally
            ' Runs even when Confirm throws, so the cursor never stays on the wait cursor.
            Cursor = Cursors.Default
            Enabled = True
        End Try
    End Sub

#End Region

#Region "Message Loop"
    ''' <summary>
    '''   キー押下時に呼び出される関数
    ''' </summary>
    ''' <param name="msg">ウィンドウ メッセージ メッセージを表す @ System.Windows.Forms.Message 、処理して、参照渡しします。</param>
    ''' <param name="keyData">押された主キーと共に @ System.Windows.Forms.Keys に 1 つ以上の修飾子を処理するキーを表します。</param>
    ''' <returns>キーを処理したとき、 true 。それ以外の場合 false 。</returns>
    ''' <remarks></remarks>
    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' keyData carries modifier flags together with the key, so only the plain keys match;
        ' Shift+F1, for example, goes to the base class. Returning True marks the key as handled,
        ' so child controls such as txtInfo never see it.
        Select Case keyData
            Case Keys.Escape
                ' PerformClick sends the key through the toolbar button's Click handler, so
                ' keyboard and mouse share one code path.
                tsbESC.PerformClick()
                Return True
            Case Keys.F1
                tsbF1.PerformClick()
                Return True
            Case Keys.F8
                tsbF8.PerformClick()
                Return True
        End Select

        ' Other keys are passed on to the base class, and the result comes from it.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
#End Region

    ''' <summary>
    ''' AboutForm用表示ロード処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Readme_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Cursor = Cursors.WaitCursor

        Try
            'タイトル表示
            Me.Text = ConfigReader.getConfigStr("Shouhinmei") & " サポートツール"

            ' The licence line from GetLicenceStrings goes first, then the ReadMe text from the
            ' application settings. GetLicenceStrings runs a database query, which is why the wait
            ' cursor is set before this.
            Me.txtInfo.Text = Me.GetLicenceStrings & My.Settings.ReadMe

            ''表示色の設定
            Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
            ' The text box gets the same back colour as the form so that it blends into it.
            Me.txtInfo.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

            'ツールチップの無効化
            tsBottom.ShowItemToolTips = False

            'フッダーのイメージ
            SuperForm.SetImage(tsbESC, "ESC")
            SuperForm.SetImage(tsbF1, "F1")
            SuperForm.SetImage(tsbF8, "F8")
        Catch ex As Exception
            ' Any exception while loading, such as from reading the product name or the database,
            ' is passed to Utils.showErrorAndExit.
            Utils.showErrorAndExit(ex)
        Finally
            ' Restores the cursor whether loading succeeded or not.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' リンクをクリックした時に、リンク先を開きます。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtInfo_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles txtInfo.LinkClicked
        Try
            ' LinkText is given to Process.Start, so the shell opens it with its default handler;
            ' any exception is swallowed, so a link that cannot be opened leaves the screen
            ' unchanged.
            Process.Start(e.LinkText)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 顧客ID及び端末個別ライセンスIDの表示文字列を返す。
    ''' </summary>
    Private Function GetLicenceStrings() As String
        Dim msg As String = String.Empty
        Dim kobetsuId As String = String.Empty
        Dim kokyakuId As String = String.Empty
        Dim rtnMag As String = String.Empty
        Dim hash As String = String.Empty
        Dim info As Hashtable = New Hashtable

        ''zipを開く用のパスワードを取得
        hash = Utils.getWorkZipPwd(False)


        ' Connection info for DataAccessor: placeholder texts mark that no licence has been
        ' obtained and no user is logged in, and active_appId is this form's namespace.
        info("com_licenceId") = "未取得"
        info("user_kanriUserId") = "未ログイン"
        info("user_kokyakuCd") = "未ログイン"
        info("kaisha_kokyakuCd") = String.Empty
        info("kaisha_siteaddress") = String.Empty
        info("active_appId") = Me.GetType().Namespace

        'ログ出力
        Utils.LogInfo("顧客ID及び端末個別ライセンスIDの取得開始")

        '顧客ID及び端末個別ライセンスIDを取得
        Using dbFilesShokyaku As DataAccessor = New DataAccessor(info)
            Dim dataAccessResultShokyaku As IDataAccessResult

            ' Every failure check leaves through Exit Try, and exceptions are swallowed, so all
            ' failures end with both IDs still empty and the fallback text below applies.
            Try
                ' Query UTL3IG010001 is run with the zip password hash as its hash_id parameter;
                ' the result is used only if it holds exactly one table with exactly one row.
                dataAccessResultShokyaku = dbFilesShokyaku.ExecuteQuery("UTL3IG010001", _
                                                                New String() {"hash_id"}, _
                                                                New Object() {hash})

                If dataAccessResultShokyaku.ResultCode <> 0 Then
                    '異常時の処理
                    Utils.LogError(String.Format("顧客ID及び端末個別ライセンスIDの取得に失敗しました。【エラー内容】{0}", _
                    dataAccessResultShokyaku.ErrorMessage))

                    Exit Try
                End If

                Dim ds As DataSet = dataAccessResultShokyaku.DataSet
                ' No DataSet and more than one table are treated alike, as no data.
                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    '異常時の処理
                    Utils.LogError("顧客ID及び端末個別ライセンスIDの取得に失敗しました。【エラー内容】データが取得できませんでした。")

                    Exit Try
                End If

                ' Zero rows and several rows both count as failure, so the IDs are never taken
                ' from an ambiguous result.
                If ds.Tables(0).Rows.Count <> 1 Then
                    '異常時の処理
                    Utils.LogError("顧客ID及び端末個別ライセンスIDの取得に失敗しました。【エラー内容】取得件数エラー")

                    Exit Try
                End If

                '正常時の処理
                kokyakuId = Me.Cnv2String(ds.Tables(0).Rows(0)("kokyaku_id"))
                ' Cnv2String turns DBNull into an empty string and trims, so a null or blank
                ' column also ends up as the fallback text below.
                kobetsuId = Me.Cnv2String(ds.Tables(0).Rows(0)("pc_kobetsu_licence_id"))

                Utils.LogInfo("顧客ID及び端末個別ライセンスIDの取得に成功しました。")

            Catch ex As Exception
                '処理なし
            End Try
        End Using

        ' Reached on success and on every failure path; each ID that is still empty gets the
        ' "could not be obtained" text, so the line always shows two values.
        If kokyakuId.Equals(String.Empty) Then
            kokyakuId = "取得できませんでした。"
        End If

        If kobetsuId.Equals(String.Empty) Then
            kobetsuId = "取得できませんでした。"
        End If

        '戻り値の作成
        rtnMag = String.Format("         顧客ID：{0} ／ 端末個別ライセンスID：{1}", kokyakuId, kobetsuId) & vbCrLf & vbCrLf

        ' For IDs C001 and L01 the result is the indented "顧客ID：C001 ／ 端末個別ライセンスID：L01" plus two
        ' line breaks, which leaves a blank line before the ReadMe text in Readme_Load.
        Return rtnMag
    End Function

    ''' <summary>
    ''' Nothing and DBNull give an empty string; any other value gives ToString, trimmed unless
    ''' needTrim is False, so " 123 " gives "123".
    ''' </summary>
    Private Function Cnv2String(ByVal value As Object, Optional ByVal needTrim As Boolean = True) As String
        Dim ret As String

        If value Is Nothing OrElse value.Equals(DBNull.Value) Then
            ret = String.Empty
        Else

            If needTrim Then
                ret = value.ToString.Trim
            Else
                ret = value.ToString()
            End If

        End If

        Return ret
    End Function

    ''' <summary>
    ''' 接続先切替を実行します。
    ''' ※本関数はコピーです。
    ''' 　変更する場合は他のコピーも影響がないか確認すること
    ''' </summary>
    ''' <param name="nextDcType">次のDCの種別</param>
    ''' <returns>True:正常終了 、False:異常終了 または 切替済</returns>
    ''' <remarks></remarks>
    Private Function ExecuteConfigChanger(ByVal nextDcType As SorryStatusCheck.DCType) As Boolean
        ' Starts as False, so any path that does not reach an exit code of 0 reports failure.
        Dim execResult As Boolean = False
        Dim configChangerExe As String = String.Empty
        Dim cmdArgument As String = String.Empty
        ' Starts at 1 so that it reads as a failure until the child process's exit code replaces
        ' it.
        Dim appRC As Integer = 1

        Try

            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' EXE名をappsettings.xmlから取得する
            If Utils.GetAppSettings("ExecConfigChanger", configChangerExe) = False Then
                ' A failed lookup and an empty name both throw; the Catch below logs the error,
                ' shows a message and returns False.
                Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
            End If

            ' EXE名がないと以降の処理は中断
            If configChangerExe Is Nothing OrElse configChangerExe.Equals(String.Empty) Then
                Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
            End If

            ' カレントフォルダ付きのフルパスに変換
            configChangerExe = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\" & configChangerExe

            ' 次のDCに接続するための引数文字列を設定
            Dim _nextDcType As SorryStatusCheck.DCType = nextDcType
            ' The chosen text becomes the child process's only command-line argument.
            Select Case _nextDcType
                Case SorryStatusCheck.DCType.Primary
                    cmdArgument = "Primary"
                Case SorryStatusCheck.DCType.Secondary
                    cmdArgument = "Secondary"
                Case Else
                    'DCの種別が不明な場合はPrimaryに接続するよう引数を設定（Primaryが正なので）
                    cmdArgument = "Primary"
            End Select

            Utils.LogDebug("    起動アプリケーション：" & configChangerExe)
            Utils.LogDebug("    引数：" & cmdArgument)

            '接続先切替アプリケーションを起動（同期）
            Dim proc As System.Diagnostics.Process
            ' The process is waited on synchronously, so the calling thread blocks until the
            ' switcher exits; ExitCode is read before Dispose releases the process.
            proc = System.Diagnostics.Process.Start(configChangerExe, cmdArgument)
            proc.WaitForExit()
            appRC = proc.ExitCode
            proc.Dispose()

            Utils.LogInfo("接続先切替アプリケーションRC：" & appRC)

            ' Only exit code 0 counts as success; any other code returns False without showing an
            ' error to the user.
            If appRC = 0 Then
                '起動アプリの正常終了
                execResult = True
            End If

        Catch ex As Exception
            '処理失敗
            execResult = False
            ' Start failures are both logged with the exception message and shown to the user.
            Utils.LogError("接続先切替アプリケーション起動時エラー：" & ex.Message)
            Utils.showError("接続先切替アプリケーションの起動に失敗しました。")

        Finally
            'ログ出力
            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        ' True only when the switcher ran and exited with 0.
        Return execResult
    End Function

End Class
