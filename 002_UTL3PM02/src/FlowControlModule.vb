' Entry point for the program maintenance run. It splits the command line into a licence ID and a
' target file list path, configures logging, verifies the licence through ChkLicenceId with a
' ModuleDownloadService, and only after that runs the UTL3PM0201 form. The end type property is
' shared module state: it starts as SuccessEnd, is set to AbortEnd on any failure, and becomes the
' process exit code in the Finally block.
Imports UTL2LO03
Imports System.Windows.Forms
''' <summary>
''' Startupモジュール
''' </summary>
''' <remarks></remarks>
Module FlowControlModule
    ' 終了区分列挙型
    Enum EndTypeEnum
        ''' <summary>
        ''' The members keep their default values 0 to 4 in declared order, and Main uses that
        ''' number as the exit code, so reordering them changes the codes callers receive.
        ''' </summary>
        SuccessEnd        ' 正常終了
        CancelEnd         ' キャンセル終了
        AbortEnd          ' 異常終了
        ContinueEnd       ' 処理続行終了
        SystemUpdateEnd   ' システム更新終了
    End Enum

    ''' <summary>
    ''' 終了区分
    ''' </summary>
    ''' <remarks></remarks>
    Private _endTypeUTL3PM0201 As EndTypeEnum
    Public Property EndTypeUTL3PM0201 As EndTypeEnum
        Get
            Return (_endTypeUTL3PM0201)
        End Get
        Set(ByVal value As EndTypeEnum)
            _endTypeUTL3PM0201 = value
        End Set
    End Property


    ''' <summary>
    ''' コマンドライン引数　システムID（プログラムID)に対応した引数部分
    ''' </summary>
    ''' <remarks>全て</remarks>
    Private _UTL3PM02_Args As String
    Public Property UTL3PM02_Args As String
        Get
            Return (_UTL3PM02_Args)
        End Get
        Set(ByVal value As String)
            _UTL3PM02_Args = value
        End Set
    End Property

    ''' <summary>
    ''' 対象ファイルリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private _tempFilePath As String
    Public Property TempFilePath As String
        Get
            Return (_tempFilePath)
        End Get
        Set(ByVal value As String)
            _tempFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' ライセンスID
    ''' </summary>
    ''' <remarks></remarks>
    Private _licenseId As String
    Public Property LicenseId As String
        Get
            Return (_licenseId)
        End Get
        Set(ByVal value As String)
            _licenseId = value
        End Set
    End Property


    ''' <summary>
    ''' ダイアログタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Const DialogTitle As String = "プログラムメンテナンス"


    Sub Main()
        Dim args As String = String.Empty

        EndTypeUTL3PM0201 = EndTypeEnum.SuccessEnd

        Try
            ' The arguments are rejoined with single spaces. Everything before the first space
            ' becomes LicenseId and the rest becomes TempFilePath, so "L001 C:\work\list.txt"
            ' gives "L001" and "C:\work\list.txt". With a single argument IndexOf returns -1,
            ' Substring throws, and the Catch ends the run with AbortEnd.
            args = String.Join(Space(1), My.Application.CommandLineArgs.ToArray)

            If args.Length = 0 Then
                'コマンドライン引数が０の場合は異常終了
                'プログラムメンテナンスでエラーが発生しました。
                '[コマンドライン引数が不正です。]
                MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & vbCrLf &
                                "[コマンドライン引数が不正です。]", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                Exit Try
            End If

            '先頭のライセンスID抽出
            LicenseId = args.Substring(0, args.IndexOf(" "))

            '２番目以降をフルパスで一時ファイル
            TempFilePath = args.Substring(args.IndexOf(" ") + 1)

            ' Logging is configured before the licence check so the check can log; Logger receives
            ' the roaming application data folder as its save path and the licence ID as settings.
            Logger.Configure(New Collections.Hashtable From {{"DRANOLIX_Logfile_SavePath", Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)}, {"DRANOLIX_LICENSE_ID", LicenseId}})

            '20230124ライセンスチェック対応↓
            'チェック実行
            Dim licbj As New ChkLicenceId
            Dim mlService As New ModuleDownloadService

            'ライセンスチェック本体に値を入れて呼び出す
            If licbj.CheckLicenceId(mlService, LicenseId) = False Then
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                ' Exit Try skips the form but still runs Finally, so the exit code becomes 2
                ' (AbortEnd).
                Exit Try
            End If
            '20230124ライセンスチェック対応↑


            Logger.AppLog.Info("UTL3PM02", Environment.UserName, "プログラムメンテナンス処理（モジュールダウンロード及び更新）が起動されました。")
            Logger.AppLog.Debug("UTL3PM02", Environment.UserName, "【対象ファイルリスト】" & TempFilePath)

            ' Run blocks until the form closes, and the exit code is whatever EndTypeUTL3PM0201
            ' holds at that point.
            Application.Run(UTL3PM0201)

        Catch ex As Exception
            ' 予期しないエラー
            EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
            Logger.AppLog.Error("UTL3PM02", Environment.UserName, "プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)

            'プログラムメンテナンスでエラーが発生しました。
            '[エラーメッセージ]
            MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & vbCrLf &
                            "[" & ex.Message & "]", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' The Finally block runs on every path, including both Exit Try branches and the
            ' Catch, so the exit code always matches the final end type.
            Environment.ExitCode = CType(EndTypeUTL3PM0201, Integer)
        End Try

        Logger.AppLog.Info("UTL3PM02", Environment.UserName, "プログラムメンテナンス処理（モジュールダウンロード及び更新）を終了します。【RC】" & Environment.ExitCode.ToString)
    End Sub

End Module
