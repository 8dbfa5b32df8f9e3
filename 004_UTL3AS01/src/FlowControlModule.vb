Imports UTL2LO03

''' <summary>
''' プログラムメンテナンスモジュール更新チェック
''' Compares the program-maintenance modules on the server with the local files, as UTL3PM01
''' compares the application modules, and leaves the stale ones in a temporary file for UTL3PM03.
''' </summary>
Module FlowControlModule

    ''' <summary>更新チェック結果</summary>
    Public Enum EnumProcStatus
        ''' <summary>
        ''' NeedUpdate is returned only after the temporary list file has been written and
        ''' TempFileName points to it.
        ''' </summary>
        NeedUpdate
        NoNeedUpdate
        Cancel
        Abort
    End Enum

    ''' <summary>
    ''' 更新対象リストの一時ファイル (UTL3PM03 の引数)
    ''' "LocalPath|FileId|FileSize" joined by ",".
    ''' </summary>
    Public Property TempFileName As String = String.Empty

    ''' <summary>
    ''' プログラムメンテナンスモジュールの更新要否を判定する
    ''' </summary>
    ''' <returns>NeedUpdate：更新対象あり(一時ファイル作成済み)/NoNeedUpdate：更新対象なし/Abort：エラー</returns>
    Public Function CheckUpdateModules() As EnumProcStatus
        ' Each entry collected here is "LocalPath|FileId|FileSize" for one stale module. If the
        ' list is still empty after the loop, the result is NoNeedUpdate and no file is written.
        Dim moduleArgsList As New List(Of String)

        Try
            Logger.AppLog.Info("UTL3AS01", Environment.UserName, "プログラムメンテナンスモジュールの差分チェックを開始します。")

            ' Only the first table of the returned DataSet is read. Each of its rows describes one
            ' module on the server.
            Dim ds As DataSet = New SuperClassWebService().PMWebService.FindRecentPgmModuleList()

            For Each row As DataRow In ds.Tables(0).Rows
                Dim moduleInfo As New ModuleList()
                With moduleInfo
                    .FileId = row("file_id").ToString()
                    .FileVersion = row("file_version").ToString()
                    ' A missing or non-numeric size makes Integer.Parse throw. The Catch below
                    ' then aborts the whole check, not just this row.
                    .FileSize = Integer.Parse(row("file_size").ToString())
                    .LocalPath = row("local_path").ToString()
                    ' A null timestamp leaves LastUpdateDaytime unassigned by this row. For files
                    ' compared by date, the local time is then compared against that value.
                    If Not IsDBNull(row("last_update_daytime")) Then
                        .LastUpdateDaytime = DirectCast(row("last_update_daytime"), DateTime)
                    End If
                End With

                If isOldModule(moduleInfo) Then
                    Logger.AppLog.Info("UTL3AS01", Environment.UserName, "【更新対象】" & moduleInfo.LocalPath & moduleInfo.FileId)
                    ' Example: LocalPath "C:\App\", FileId "a.dll" and size 1024 give the entry
                    ' "C:\App\|a.dll|1024".
                    moduleArgsList.Add(String.Concat(moduleInfo.LocalPath, "|", moduleInfo.FileId, "|", moduleInfo.FileSize.ToString))
                End If
            Next

            If moduleArgsList.Count = 0 Then
                Logger.AppLog.Info("UTL3AS01", Environment.UserName, "プログラムメンテナンスモジュールの更新対象はありません。")
                Return EnumProcStatus.NoNeedUpdate
            End If

            '一時ファイルに書き込む
            TempFileName = My.Computer.FileSystem.GetTempFileName()
            ' False overwrites the file. All entries go on one line joined by commas, e.g.
            ' "C:\App\|a.dll|1024,C:\App\|b.txt|20".
            My.Computer.FileSystem.WriteAllText(TempFileName, String.Join(",", moduleArgsList.ToArray()), False)
            Logger.AppLog.Debug("UTL3AS01", Environment.UserName, "一時ファイルにモジュール更新情報を記述しました。【一時ファイル】" & TempFileName)

            Return EnumProcStatus.NeedUpdate

        Catch ex As Exception
            Logger.AppLog.Error("UTL3AS01", Environment.UserName, "プログラムメンテナンスモジュールの差分チェック中に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            ' Any exception gives Abort, whether it comes from the server call, parsing, the file
            ' checks or the write. TempFileName may already be set if the write itself failed.
            Return EnumProcStatus.Abort
        End Try

    End Function

    ''' <summary>
    ''' ローカルファイルがサーバ上のモジュールと異なるか判定する
    ''' (存在しない：更新、EXE/DLL：ファイルバージョン、その他：更新日時)
    ''' </summary>
    Private Function isOldModule(ByVal moduleInfo As ModuleList) As Boolean
        ' The path is a plain concatenation, so LocalPath must already end with a separator, e.g.
        ' "C:\App\" & "a.dll".
        Dim localFile As String = moduleInfo.LocalPath & moduleInfo.FileId

        If Not My.Computer.FileSystem.FileExists(localFile) Then
            Return True
        End If

        Dim fileExt As String = System.IO.Path.GetExtension(localFile)
        ' The extension is compared case-insensitively, so ".EXE" and ".Dll" also take the version
        ' path.
        If String.Compare(fileExt, ".exe", True) = 0 OrElse String.Compare(fileExt, ".dll", True) = 0 Then
            Return String.Compare(FileVersionInfo.GetVersionInfo(localFile).FileVersion, moduleInfo.FileVersion) <> 0
        End If

        ' The timestamps must match exactly. A local file that is newer than the server time also
        ' counts as stale.
        Return DateTime.Compare(My.Computer.FileSystem.GetFileInfo(localFile).LastWriteTime, moduleInfo.LastUpdateDaytime) <> 0
    End Function

End Module
