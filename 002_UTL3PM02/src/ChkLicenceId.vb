' Checks that the hash ID in the local licence file matches the hash ID the server has registered
' for a licence ID. Exe runs the whole check. It first asks ModuleDownloadService for the
' registered hash. GetLicenceFilePath then builds the file path into the LicenceFilePath field,
' and GetHashId reads that field, so these two private steps must run in that order. Any failure
' shows an error dialog, writes a log entry and makes Exe return False; Exe returns True only when
' the two hashes are equal.
Imports UTL2LO02
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Security.Cryptography

Public Class ChkLicenceId

    ''' <summary>
    ''' Set by GetLicenceFilePath through its ByRef argument and read by GetHashId; it stays empty
    ''' until Exe has run the path step.
    ''' </summary>
    Private LicenceFilePath As String = String.Empty
    Private Const DialogTitle As String = "プログラムメンテナンス"

    ''' <summary>
    ''' チェック本体　これ外部から呼ばれる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Exe(ByVal mlService As ModuleDownloadService, ByVal licenseId As String) As Boolean

        '①登録済みハッシュＩＤ取得
        Dim DBHashId As String = mlService.GetSelectHashId(licenseId)

        Logger.AppLog.Debug("UTL3PM02", Environment.UserName, "DBHashId：" & DBHashId)

        Dim PCHashId As String = String.Empty
        'ライセンスファイルのパスを取得
        If GetLicenceFilePath(LicenceFilePath) = False Then
            MessageBox.Show("ライセンスファイルが見つかりません。" + vbCrLf + "サポートセンターへ連絡してください。", DialogTitle,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイル配置パス取得失敗")
            Return (False)
        Else
            'ライセンスIDを取得
            If GetHashId(PCHashId) = False Then
                MessageBox.Show("ライセンスファイルが見つかりません。" + vbCrLf + "サポートセンターへ連絡してください。", DialogTitle,
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイル内ハッシュＩＤ取得失敗")
                Return (False)
            End If
        End If

        ' GetHashId trims the file value, but the server value is compared exactly as returned
        ' with case-sensitive String.Equals, so extra spaces or a difference in letter case fail
        ' the check.
        Logger.AppLog.Debug("UTL3PM02", Environment.UserName, "PCHashId：" & PCHashId)

        '②ＩＤが一致するか確認 一致しないならエラー
        If DBHashId.Equals(PCHashId) = False Then
            '一致しない　エラー
            MessageBox.Show("ライセンスファイルの内容がご登録の内容と一致しません。" + vbCrLf + "サポートセンターへ連絡してください。", DialogTitle,
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスIDと登録IDの一致失敗")
            Return (False)
        End If

        '全ての確認を終えてOK

        Return (True)

    End Function

    ''' <summary>
    ''' ライセンスファイル格納パスを返す
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLicenceFilePath(ByRef filePath As String) As Boolean

        Dim dirPath As String = String.Empty

        ' Any exception, such as a failed config read, is logged and turned into False; the
        ' Finally log runs on every exit, including the early returns.
        Try

            Logger.AppLog.Debug("UTL3PM02", Environment.UserName, MethodInfo.GetCurrentMethod().Name & "：開始")

            ' The path starts from the machine-wide application data folder, and the two config
            ' values are appended as plain strings with no separator added, so LicenceDir must
            ' carry its own separators: "C:\ProgramData" + "\App\" + "lic.dat" gives
            ' "C:\ProgramData\App\lic.dat".
            filePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            dirPath = ConfigReader.getConfigStr("LicenceDir")
            If String.IsNullOrEmpty(dirPath) Then
                Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイルの格納ディレクトリ名取得失敗")
                Return (False)
            End If

            filePath = filePath + dirPath

            dirPath = ConfigReader.getConfigStr("LicenceFile")
            If String.IsNullOrEmpty(dirPath) Then
                Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイルのファイル名取得失敗")
                Return (False)
            End If


            filePath = filePath + dirPath

            If String.IsNullOrEmpty(filePath) Then
                Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイルのフルパスが空")
                Return (False)
            End If

        Catch ex As Exception
            Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイルのフルパス名取得時エラー：" & ex.Message)
            Return (False)
        Finally
            Logger.AppLog.Debug("UTL3PM02", Environment.UserName, MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

        Return (True)

    End Function

    ''' <summary>
    ''' ライセンスファイルの内容を返す
    ''' </summary>
    ''' <param name="returnValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetHashId(ByRef returnValue As String) As Boolean

        Dim readText As String = String.Empty

        Try

            Logger.AppLog.Debug("UTL3PM02", Environment.UserName, MethodInfo.GetCurrentMethod().Name & "：開始")

            ' The result defaults to False and the ByRef value is cleared, so every early exit
            ' leaves returnValue empty.
            GetHashId = False

            returnValue = String.Empty

            ' A missing file returns False without a log entry here; Exe writes the log and shows
            ' the dialog.
            If Not System.IO.File.Exists(LicenceFilePath) Then
                Return (False)
            End If

            Using reader As New System.IO.StreamReader(LicenceFilePath, System.Text.Encoding.UTF8)

                ' Only the first line is used, trimmed. On an empty file ReadLine returns Nothing,
                ' Trim then throws, and the Catch turns that into False.
                readText = reader.ReadLine.Trim

                reader.Close()

            End Using


            ' A first line that is blank after trimming counts as no hash ID.
            If String.IsNullOrEmpty(readText) Then
                returnValue = String.Empty
                Return (False)
            End If

            returnValue = readText

        Catch ex As Exception
            Logger.AppLog.Error("UTL3PM02", Environment.UserName, "ライセンスファイルからハッシュＩＤを取得時エラー：" & ex.Message)
            Return (False)
        Finally
            Logger.AppLog.Debug("UTL3PM02", Environment.UserName, MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

        Return (True)

    End Function

End Class
