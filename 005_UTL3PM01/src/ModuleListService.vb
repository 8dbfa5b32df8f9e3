''' <summary>
''' Wraps the ProgramMaintenance SOAP proxy inherited from SuperClassWebService. GetRecentModuleList
''' turns the first table of the returned DataSet into a Collection of ModuleList items keyed by
''' file ID. The other methods pass their arguments to the proxy and return its result unchanged.
''' </summary>
Public Class ModuleListService
    Inherits SuperClassWebService

#Region "関数定義"

    ''' <summary>
    ''' 最新のモジュールリストを取得する
    ''' </summary>
    ''' <returns>モジュールリスト（キー：ファイルＩＤ）</returns>
    Public Function GetRecentModuleList() As Collection

        Dim moduleCollection As New Collection()
        Dim ds As New DataSet()

        ds = PMWebService.FindRecentModuleList()

        ' Only Tables(0) is read.
        For Each row As DataRow In ds.Tables(0).Rows
            Dim item As New ModuleList()
            With item
                .FileId = row("file_id").ToString()
                .FileName = row("get_file_name").ToString()
                .FileVersion = row("file_version").ToString()
                ' Integer.Parse throws on an empty or non-numeric file_size, including a DBNull
                ' value, which ToString turns into an empty string.
                .FileSize = Integer.Parse(row("file_size").ToString())
                .LocalPath = row("local_path").ToString()
                '最終更新日時
                If IsDBNull(row("last_update_daytime")) Then
                    .LastUpdateDaytime = DateTime.MinValue
                Else
                    .LastUpdateDaytime = DirectCast(row("last_update_daytime"), DateTime)
                End If
            End With
            ' Because the file ID is the key, a repeated ID makes Collection.Add throw
            ' ArgumentException.
            moduleCollection.Add(item, item.FileId)
        Next

        Return moduleCollection

    End Function

    ''' <summary>
    ''' 最新の全体バージョンを取得する
    ''' </summary>
    ''' <returns>全体バージョン</returns>
    Public Function GetRecentTotalVersion() As String
        Return PMWebService.FindRecentTotalVersion()
    End Function

    ''' <summary>
    ''' 全体バージョンを端末管理テーブルに登録する
    ''' </summary>
    ''' <param name="pcKobetsuLicenceId">ライセンスID</param>
    ''' <param name="recentTotalVer">全体バージョン</param>
    ''' <returns>更新件数</returns>
    Public Function UpdateTotalVersion(ByRef pcKobetsuLicenceId As String, ByRef recentTotalVer As String) As Integer
        Return PMWebService.UpdateTotalVersion(pcKobetsuLicenceId, recentTotalVer)
    End Function

    ''' <summary>
    ''' ハッシュIDを取得する
    ''' </summary>
    ''' <param name="pcKobetsuLicenceId">ライセンスID</param>
    ''' <returns>ハッシュID</returns>
    Public Function GetSelectHashId(ByRef pcKobetsuLicenceId As String) As String
        Return PMWebService.SelectHashId(pcKobetsuLicenceId)
    End Function

#End Region

End Class
