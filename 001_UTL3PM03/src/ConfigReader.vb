Imports System.IO
Imports System.Reflection
Imports System.Configuration

Public Class ConfigReader

    ''' <summary>
    ''' Reads one appSettings value from a config file kept beside the executing assembly, not from
    ''' the application's own config. Any exception is swallowed and yields an empty string, for
    ''' example an absent key, where Settings returns Nothing and .Value throws. Callers therefore
    ''' cannot tell a missing key from an empty value.
    ''' </summary>
    Public Shared Function getConfigStr(ByVal pstrKeyword As String) As String
        Dim fileMap As New ExeConfigurationFileMap()
        Dim ret As String = String.Empty

        ' The leading backslash lets the name be appended straight onto the assembly directory
        ' below.
        Dim configFilename As String = "\renvofen.config"
        Dim SectionName As String = "appSettings"

        Try
            '====================
            ' 実行アセンブリ配下に配置したコンフィグを読み込む
            '=====================
            configFilename = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + configFilename

            fileMap.ExeConfigFilename = configFilename
            Dim tConfig As System.Configuration.Configuration
            tConfig = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(fileMap, ConfigurationUserLevel.None)
            Dim aSection As AppSettingsSection
            aSection = CType(tConfig.Sections(SectionName), AppSettingsSection)

            ret = aSection.Settings(pstrKeyword).Value.ToString

        Catch ex As System.Exception
            '処理無し
            ret = String.Empty
        End Try

        Return ret
    End Function

End Class
