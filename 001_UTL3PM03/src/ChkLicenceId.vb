' Checks a terminal's licence by comparing the hash ID registered for a licence ID, fetched
' through the download service, with the first line of a licence file on this machine.
' CheckLicenceId runs the steps in a fixed order: it fetches the registered hash, then
' GetLicenceFilePath builds the file path into the private LicenceFilePath property, and only
' after that GetHashId reads the file at that path. Each failed step logs an error and returns
' False. A missing path, a missing or unreadable hash, or a mismatch also shows an error dialog.
' Exceptions are logged and end in False without a dialog.
Option Strict On
Option Explicit On

Imports System.Security.Cryptography
Imports System.Reflection
Imports UTL2LO03.Logger

Class ChkLicenceId

    Sub New()
    End Sub

    ''' <summary>
    ''' ライセンスファイルのパス
    ''' </summary>
    ''' <value></value>
    Private _LicenceFilePath As String = String.Empty
    ''' <summary>
    ''' Starts empty and is set only by GetLicenceFilePath. If GetHashId ran first, File.Exists on
    ''' the empty path would be False and no hash would be read.
    ''' </summary>
    Private Property LicenceFilePath() As String
        Get
            Return _LicenceFilePath
        End Get
        Set(value As String)
            _LicenceFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' 端末個別ライセンスIDの正当性チェック
    ''' </summary>
    ''' <param name="licenseId">ライセンスID</param>
    ''' <returns>True、False</returns>
    Friend Function CheckLicenceId(ByVal mlService As ModuleDownloadService, ByVal licenseId As String) As Boolean

        '07-ライセンスファイル・ライセンスIDチェック（端末制限）
        'WebサービスからDB登録済みハッシュIDを取得する
        'ドキュメント保持：DRANOLIX_06_運用要件要領書_v1.1.pdf

        'DBに登録されたハッシュID
        Dim ssLicenceCheckDbHashId As String = String.Empty
        'PC上のハッシュID
        Dim ssLicenceCheckPcHashId As String = String.Empty

        ' The result stays False unless every check passes and the final True assignment is
        ' reached.
        CheckLicenceId = False

        ' The service call is inside the Try, so an exception from it is logged by the Catch and
        ' gives False with no dialog shown.
        Try
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                        MethodBase.GetCurrentMethod().Name + "：開始")
            'まずDB上に登録されているハッシュIDを取得する
            ssLicenceCheckDbHashId = mlService.GetSelectHashId(licenseId)

            AppLog.Debug("UTL3PM03", Environment.UserName, _
                        "DBHashId：" + ssLicenceCheckDbHashId)

            'ライセンスファイルのパスを取得
            If GetLicenceFilePath(LicenceFilePath) = False Then
                ' The same dialog text is used for a missing path and for a missing or unreadable
                ' hash, so only the log tells the two cases apart.
                MessageBox.Show("ライセンスファイルが見つかりません。" & ControlChars.CrLf & _
                                "サポートセンターへ連絡してください。", "プログラムメンテナンス更新", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                AppLog.Error("UTL3PM03", Environment.UserName, _
                                 "ライセンスファイル配置パス取得失敗")
                Return False
            End If

            'ライセンスファイルに記述されているハッシュID取得
            If GetHashId(ssLicenceCheckPcHashId) = False Then
                MessageBox.Show("ライセンスファイルが見つかりません。" & ControlChars.CrLf & _
                                "サポートセンターへ連絡してください。", "プログラムメンテナンス更新", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                AppLog.Error("UTL3PM03", Environment.UserName, _
                                "ライセンスファイル内ハッシュID取得失敗")
                Return False
            End If

            AppLog.Debug("UTL3PM03", Environment.UserName, _
                            "PCHashId：" + ssLicenceCheckPcHashId)

            '上記2つが一致していればOK
            If ssLicenceCheckDbHashId.Equals(ssLicenceCheckPcHashId) = False Then
                ' String.Equals is an ordinal, case-sensitive comparison, so "ab12" and "AB12" do
                ' not match. If the service returns Nothing, calling Equals on it throws, and the
                ' Catch turns that into False.
                MessageBox.Show("ライセンスファイルの内容がご登録の内容と一致しません。" & _
                                ControlChars.CrLf & _
                                "サポートセンターへ連絡してください。", "プログラムメンテナンス更新", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                AppLog.Error("UTL3PM03", Environment.UserName, _
                                "ライセンスファイルのハッシュIDとDB登録されたハッシュIDが不一致")

                Return False
            End If

            CheckLicenceId = True

        Catch ex As Exception
            AppLog.Error("UTL3PM03", Environment.UserName, _
                        "端末個別ライセンスIDの正当性チェック時エラー：" + ex.Message)
            Return False
        Finally
            ' The Finally block runs on every exit, including the early Returns, so each start log
            ' gets a matching end log.
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                           MethodBase.GetCurrentMethod().Name + "：終了")
        End Try

    End Function '<-- CheckLicenceId

    ''' <summary>
    ''' ライセンスファイルのフルパスを取得する
    ''' </summary>
    ''' <param name="licenceFilePath">パス</param>
    ''' <returns>True、False</returns>
    Private Function GetLicenceFilePath(ByRef licenceFilePath As String) As Boolean
        'ライセンス格納ディレクトリ名およびライセンスファイル名
        Dim ssLicenseDir As String = String.Empty

        ' The caller passes its LicenceFilePath property ByRef, so VB copies the final value back
        ' through the property setter after the call. This happens even when False is returned
        ' with only part of the path built.
        GetLicenceFilePath = False

        '*********************************************************************
        'ライセンスファイルのフルパスを組み立てる
        '[共通アプリケーションデータフォルダ]
        '[appSettings]ライセンス格納ディレクトリ設定例👇
        '<add key="LicenceDir" value="\LICENCE\" />
        '*********************************************************************
        Try
            ' The path is built by plain string concatenation with no separator added. The
            ' LicenceDir setting therefore needs its leading and trailing backslashes: the common
            ' data folder, such as C:\ProgramData, plus \LICENCE\ plus the file name gives
            ' C:\ProgramData\LICENCE\ followed by the name.
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                        MethodBase.GetCurrentMethod().Name + "：開始")

            '共通アプリケーションデータフォルダの取得
            licenceFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ''************************************************************************************************************''
            '　◇ライセンスファイル格納ディレクトリ取得◇
            ''************************************************************************************************************''
            ssLicenseDir = ConfigReader.getConfigStr("LicenceDir")

            'ライセンスファイル格納ディレクトリが取得できない場合は、nullまたは空文字が返ってくる
            If String.IsNullOrEmpty(ssLicenseDir) Then
                ' The variable that held the directory name is reused below to hold the
                ' LicenceFile setting.
                AppLog.Error("UTL3PM03", Environment.UserName, _
                            "ライセンスファイルの格納ディレクトリ名取得失敗")
                Return False
            End If

            ' 共通アプリケーションデータフォルダ + ライセンス格納ディレクトリ名
            licenceFilePath += ssLicenseDir

            ''************************************************************************************************************''
            '　◇ライセンスファイル名取得◇
            ''************************************************************************************************************''
            ssLicenseDir = ConfigReader.getConfigStr("LicenceFile")

            'ライセンスファイル名が取得できない場合は、nullまたは空文字が返ってくる
            If String.IsNullOrEmpty(ssLicenseDir) Then
                AppLog.Error("UTL3PM03", Environment.UserName, _
                            "ライセンスファイルのファイル名取得失敗")
                Return False
            End If

            ' 共通アプリケーションデータフォルダ + ライセンス格納ディレクトリ名　+ ライセンスファイル名
            licenceFilePath += ssLicenseDir

            'パス空文字の場合はエラーとする
            If String.IsNullOrEmpty(licenceFilePath) Then
                AppLog.Error("UTL3PM03", Environment.UserName, _
                             "ライセンスファイルのフルパスが空")
                Return False
            End If

            Return True

        Catch ex As Exception
            AppLog.Error("UTL3PM03", Environment.UserName, _
                            "ライセンスファイルのフルパス名取得時エラー：" + ex.Message)
            Return False
        Finally
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                           MethodBase.GetCurrentMethod().Name + "：終了")

        End Try


    End Function '<-- GetLicenceFilePath

    ''' <summary>
    ''' ライセンスファイルからハッシュＩＤを取得する
    ''' </summary>
    ''' <param name="outParam">ハッシュＩＤ</param>
    ''' <returns>True、False</returns>
    Private Function GetHashId(ByRef outParam As String) As Boolean

        Dim strHashId As String = String.Empty

        GetHashId = False

        Try
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                        MethodBase.GetCurrentMethod().Name + "：開始")
            ' The output is cleared first, so every False return leaves it empty rather than
            ' holding an older value.
            outParam = String.Empty
            If System.IO.File.Exists(LicenceFilePath) = False Then
                ' A missing file returns False without a log entry here; the caller logs the error
                ' and shows the dialog.
                Return False
            End If

            ''ライセンスファイルからハッシュＩＤを読込み
            Using sr = New System.IO.StreamReader(LicenceFilePath, System.Text.Encoding.UTF8)
                ' Only the first line is used, with surrounding whitespace trimmed. If the file is
                ' empty, ReadLine returns Nothing, Trim throws, and the Catch returns False.
                strHashId = sr.ReadLine().Trim()
                sr.Close()
            End Using


            ''ハッシュＩＤがnullまたは空文字
            If String.IsNullOrEmpty(strHashId) Then
                ' A first line made only of spaces trims to an empty string and is rejected here.
                Return False
            End If

            outParam = strHashId

            GetHashId = True

        Catch ex As Exception
            AppLog.Error("UTL3PM03", Environment.UserName, _
                        "ライセンスファイルからハッシュＩＤを取得時エラー：" + ex.Message)
            Return False
        Finally
            AppLog.Debug("UTL3PM03", Environment.UserName, _
                            MethodBase.GetCurrentMethod().Name + "：終了")
        End Try


    End Function '<-- GetHashId

End Class '<-- ChkLicenceId
