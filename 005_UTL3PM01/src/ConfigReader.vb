Imports System.Configuration

''' <summary>
''' Reads appSettings values from a config file that sits in the same directory as the executing
''' assembly, and not from the application's own default config.
''' </summary>
Public Class ConfigReader

    '============================================================================
    '       String  getConfigStr(String)
    '内容：       設定項目(key)に対する設定内容を取得する
    '引数：PARAM1 設定項目：String
    '戻り値：     設定内容：String / Err=string. empty:String.Empty
    '============================================================================
    Public Shared Function getConfigStr(ByVal pstrKeyword As String) As String

        Dim configFileMap As ExeConfigurationFileMap = New ExeConfigurationFileMap()
        Dim config As System.Configuration.Configuration
        Dim appSettings As AppSettingsSection
        Dim settings As KeyValueConfigurationCollection

        Dim strPath As String = String.Empty

        Dim fileName As String = "\renvofen.config"
        Dim ConfigSection As String = "appSettings"

        Try
            strPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            fileName = strPath & fileName
            'ファイルマップ設定へパス設定
            configFileMap.ExeConfigFilename = fileName
            'コンフィグファイルオープン
            config = ConfigurationManager.OpenMappedExeConfiguration(configFileMap, ConfigurationUserLevel.None)

            appSettings = CType(config.Sections(ConfigSection), AppSettingsSection)
            settings = appSettings.Settings

            ' A key that is not present makes the collection return Nothing, so .Value throws and
            ' the Catch returns String.Empty; callers cannot tell a missing key from an empty
            ' value.
            strPath = settings(pstrKeyword).Value.ToString

        Catch ex As Exception
            strPath = String.Empty
        End Try
        Return strPath
    End Function

End Class
