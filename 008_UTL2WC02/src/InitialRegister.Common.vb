Partial Public Class InitialRegister
    Inherits SuperDialog

    ''' <summary>
    ''' outParams("ExitStatus") の値。呼出し元 (UTL3AS01 ApplicationStarter.IRStat) と同じ値であること。
    ''' </summary>
    Private Enum IRStat As Integer
        ''' <summary>
        ''' These numbers are read by the caller, so changing any value changes how the caller
        ''' interprets the result.
        ''' </summary>
        Successed = 0
        SuccessedAndContinue = 1
        Failed = 2
        Aborted = 3
    End Enum

    ''' <summary>
    ''' 顧客管理ステータス (4:DL販売)
    ''' </summary>
    Private Enum KKStat As Integer
        ''' <summary>
        ''' The navigation handlers test the literal 4 for this status rather than this enum.
        ''' </summary>
        DownloadSale = 4
    End Enum

    ''' <summary>
    ''' IsValidPattern のチェックタイプ
    ''' </summary>
    Private Enum ValidateType As Integer
        Numeric
        NarrowAlphaNumeric
        Wide
        WideNarrow
        NarrowKana
        [Date]
        Time
        DateTime
    End Enum

    ''' <summary>
    ''' ログ出力。名前空間と管理情報の "user_kanriUserId" を付けて出力する。
    ''' </summary>
    Private Sub LogDebug(ByVal message As String)
        ' The current user ID from the management info is passed as the user field of every log
        ' line.
        Logger.AppLog.Debug(Me.GetType.Namespace, ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogError(ByVal message As String)
        Logger.AppLog.Error(Me.GetType.Namespace, ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogInfo(ByVal message As String)
        Logger.AppLog.Info(Me.GetType.Namespace, ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogWarn(ByVal message As String)
        Logger.AppLog.Warn(Me.GetType.Namespace, ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    ''' <summary>
    ''' 表示色設定値で各画面で使用するカラーIDを設定する。
    ''' </summary>
    ''' <param name="ini_kanriInfo">管理情報</param>
    Private Shared Sub SetDisplayColor(ByVal ini_kanriInfo As Hashtable)
        Dim configStr As String = String.Empty

        ' Initialize must run before Read, because Read uses the shared file path and element
        ' names set here.
        ConfigWriter.Initialize(SuperForm.getConfigStr("LocalConfig"), SuperForm.getConfigStr("UTL_DisplayColor.xml"), SuperForm.getConfigStr("CONF_ROOT"), SuperForm.getConfigStr("DisplayColor"), SuperForm.getConfigStr("ColorPattern"))
        ' Read returns an empty string when the file, the user's section or the key is missing, or
        ' the load fails. That empty string is then passed on.
        configStr = ConfigWriter.Read(ini_kanriInfo("user_kanriUserId").ToString())

        ' The same user ID keys both the XML lookup and the colour setting.
        DisplayColor.SetDisplayColor(ini_kanriInfo("user_kanriUserId").ToString(), configStr)
    End Sub

End Class
