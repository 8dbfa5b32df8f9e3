Imports System.IO
Imports System.Xml

''' <summary>
''' ユーザー別設定XMLファイルの読み込み
''' The file is &lt;LocalConfig&gt;\&lt;xmlName&gt;, a relative LocalConfig counting from this
''' assembly's folder. Each user has one section element, keyed by its "user" attribute:
''' &lt;CONF_ROOT&gt;&lt;DisplayColor user="..."&gt;&lt;ColorPattern&gt;1&lt;/ColorPattern&gt;&lt;/DisplayColor&gt;&lt;/CONF_ROOT&gt;
''' </summary>
Public NotInheritable Class ConfigWriter

    Private Shared _fileName As String = String.Empty
    Private Shared _rootName As String = String.Empty
    Private Shared _sectionName As String = String.Empty
    Private Shared _keyName As String = String.Empty

    ''' <summary>読み込むファイルと項目の設定</summary>
    ''' <param name="localConfig">設定ファイルのフォルダ</param>
    ''' <param name="xmlName">設定ファイル名</param>
    ''' <param name="confRoot">ルート要素名</param>
    ''' <param name="section">セクション要素名</param>
    ''' <param name="key">項目要素名</param>
    Public Shared Sub Initialize(ByVal localConfig As String, ByVal xmlName As String, ByVal confRoot As String, ByVal section As String, ByVal key As String)
        _fileName = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), localConfig, xmlName)
        _rootName = confRoot
        _sectionName = section
        _keyName = key
    End Sub

    ''' <summary>ユーザーの設定値を取得する</summary>
    ''' <param name="user">ユーザー</param>
    ''' <returns>設定値。ファイルや項目がない場合は空文字</returns>
    Public Shared Function Read(ByVal user As String) As String
        Try
            Dim doc As New XmlDocument
            doc.Load(_fileName)
            For Each section As XmlElement In doc.SelectNodes(String.Format("/{0}/{1}", _rootName, _sectionName))
                If section.GetAttribute("user") = user AndAlso section.Item(_keyName) IsNot Nothing Then
                    Return section.Item(_keyName).InnerText.Trim()
                End If
            Next
        Catch ex As Exception
            Logger.AppLog.Warn("UTL3AS02", user, String.Format("ユーザー設定の読み込み失敗：{0}：{1}", _fileName, ex.Message))
        End Try
        Return String.Empty
    End Function

End Class
