' Starts the application by applying display colors, showing a splash screen and configuring
' logging, then running a server status check, a maintenance check and an optional data-center
' switch in that order. Any failed check or exception leaves cancelStartup True, so the Finally
' block cancels startup after hiding the splash. Shutdown only writes a log entry.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            Dim isMaintenance As Boolean = True
            ' Cleared only after every check passes, so each early Return or exception makes the
            ' Finally block set e.Cancel.
            Dim cancelStartup As Boolean = True
            Try
                SetDisplayColor()
                Utils.SplashShow()
                Dim logProperties As New Hashtable()
                ' Log files are saved under the current user's application-data folder.
                logProperties("DRANOLIX_Logfile_SavePath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                logProperties("DRANOLIX_LICENSE_ID") = "common"
                Logger.Configure(logProperties)
                ' isMaintenance starts True and is read after this call, so startup stops at the
                ' maintenance branch unless this call sets it False.
                If SorryStatusCheck.IsSorryStatus(isMaintenance) Then
                    Utils.LogError("Sorry チェック：失敗")
                    Utils.showError("WEBサーバーへの接続確認中にエラーが発生しました。")
                    Return
                End If
                If isMaintenance Then
                    Utils.LogInfo("システムメンテナンス中のためWEBサーバへの接続不可")
                    Utils.showError("ただ今システムメンテナンス中のため、WEBサーバーに接続できません。しばらく時間を置いてから再度起動を試みてください。")
                    Return
                End If
                Utils.LogInfo("Sorry チェック：成功")
                ' The switch only runs after both checks pass, and a failed switch aborts startup.
                If SorryStatusCheck.IsNeedDcTypeChange Then
                    Utils.LogInfo("接続先データセンターの切替が必要と判断されました。")
                    If Not Utils.ExecuteConfigChanger(SorryStatusCheck.ThisTimeDcType) Then
                        Utils.LogError("接続先データセンターの切替：失敗")
                        Utils.showError("接続先データセンターの切替に失敗しました。" & vbCrLf & "起動を中止します。")
                        Return
                    End If
                    Utils.LogInfo("接続先データセンターの切替：成功")
                End If
                cancelStartup = False
                Utils.LogInfo("サポートツールの起動を開始します。")
                Return
            Catch ex As Exception
                cancelStartup = True
                Utils.showErrorAndExit(ex)
                Return
            Finally
                ' Finally also runs after each Return and after the Catch, so the splash is hidden
                ' on every path.
                Utils.SplashHide(3000)
                If cancelStartup Then
                    e.Cancel = True
                End If
            End Try
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Utils.LogInfo("サポートツールを終了します。")
        End Sub

        Private Shared Sub SetDisplayColor()
            Dim colorPattern As String = String.Empty
            Dim loginUser As String = "未ログイン"
            ' ConfigWriter is initialized before Read, using five values looked up through
            ' ConfigReader.
            ConfigWriter.Initialize(ConfigReader.getConfigStr("LocalConfig"), ConfigReader.getConfigStr("UTL_DisplayColor.xml"), ConfigReader.getConfigStr("CONF_ROOT"), ConfigReader.getConfigStr("DisplayColor"), ConfigReader.getConfigStr("ColorPattern"))
            ' No user is logged in yet, so the pattern is read for the fixed placeholder user
            ' name.
            colorPattern = ConfigWriter.Read(loginUser)
            DisplayColor.SetDisplayColor(loginUser, colorPattern)
        End Sub

    End Class

End Namespace
