Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' 画面のヘルプコンテキストIDの取得
''' The topics are the rows of resources\help_context.csv (in the folder above this assembly's,
''' like message.csv): NAMESPACE,CLASS_NAME,CONTEXT_ID after a header row.
''' </summary>
Public NotInheritable Class HelpParser

    Private Const CSV_RESOURCE_PATH As String = "resources"
    Private Const CSV_RESOURCE_NAME As String = "help_context.csv"

    ''' <summary>ヘルプコンテキストIDを取得する</summary>
    ''' <param name="nameSpaceName">画面の属するネームスペース</param>
    ''' <param name="className">画面のクラス名</param>
    ''' <param name="mdiParent">MDI親画面（未使用）</param>
    ''' <returns>コンテキストID。対応する行がない場合は空文字</returns>
    Public Shared Function GetHelpContextId(ByVal nameSpaceName As String, ByVal className As String, Optional ByVal mdiParent As Object = Nothing) As String
        Dim csvFile As String = Path.Combine(Directory.GetParent(Reflection.Assembly.GetExecutingAssembly().Location).Parent.FullName, CSV_RESOURCE_PATH, CSV_RESOURCE_NAME)
        If Not File.Exists(csvFile) Then
            Return String.Empty
        End If
        Using parser As New TextFieldParser(csvFile, System.Text.Encoding.GetEncoding(932))
            parser.SetDelimiters(",")
            parser.TrimWhiteSpace = True
            parser.ReadFields()
            While Not parser.EndOfData
                Dim row As String() = parser.ReadFields()
                If row.Length >= 3 AndAlso row(0) = nameSpaceName AndAlso row(1) = className Then
                    Return row(2)
                End If
            End While
        End Using
        Return String.Empty
    End Function

End Class
