Option Explicit On
Option Strict On

Imports System.IO
Imports UTL2LO03

''' <summary>
'''   機能　　　：　ライセンス関連ユーティリティークラス
'''   備考　　　：　
''' </summary>
Public Class LicenceUtil

#Region " ログメソッド "

    ''' <summary>
    ''' デバックログ出力
    ''' </summary>
    ''' <param name="message"></param>
    Private Shared Sub LogDebug(ByVal message As String)
        ' Each log helper tags the entry with this assembly's name and a fixed identifier, and the
        ' helpers differ only in level. Each public method below logs its start and end at Debug.
        Logger.AppLog.Debug(
            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name,
            "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' エラーログ出力
    ''' </summary>
    ''' <param name="message"></param>
    Private Shared Sub LogError(ByVal message As String)
        Logger.AppLog.Error(
            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name,
            "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' 情報ログ出力
    ''' </summary>
    ''' <param name="message"></param>
    Private Shared Sub LogInfo(ByVal message As String)
        Logger.AppLog.Info(
            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name,
            "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' 警告ログ出力
    ''' </summary>
    ''' <param name="message"></param>
    Private Shared Sub LogWarn(ByVal message As String)
        Logger.AppLog.Warn(
            System.Reflection.Assembly.GetExecutingAssembly().GetName().Name,
            "XXXXXXXXXXXXXXXX", message)
    End Sub

#End Region

    ''' <summary>
    ''' ライセンスファイル配置パス取得
    ''' </summary>
    ''' <returns>取得成否（True:成功,False:失敗）</returns>
    Public Shared Function GetLicenceFilePath(ByRef strLicenceFilePath As String) As Boolean

        ' 初期値
        Dim returnValue As Boolean = False
        Dim tmpStr As String = String.Empty

        ' The path is built by plain string concatenation in this order: the CommonApplicationData
        ' folder, then the LicenceDir setting, then the LicenceFile setting. No separator is
        ' inserted, so the settings must carry their own backslashes. For example, C:\ProgramData
        ' plus \Tool\ plus key.dat gives C:\ProgramData\Tool\key.dat.
        Try
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' 初期化
            strLicenceFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ' ライセンスファイル配置ディレクトリ取得
            tmpStr = ConfigReader.getConfigStr("LicenceDir")
            ' An empty setting is turned into an exception so that the single Catch logs it and
            ' the method returns False. strLicenceFilePath then keeps the partial path built so
            ' far, so callers must check the return value before using it.
            If String.IsNullOrEmpty(tmpStr) = True Then
                Throw New Exception("ライセンスファイルの格納ディレクトリ名取得失敗")
            Else
                strLicenceFilePath = strLicenceFilePath + tmpStr
            End If

            ' ライセンスファイル名取得
            tmpStr = ConfigReader.getConfigStr("LicenceFile")
            If String.IsNullOrEmpty(tmpStr) = True Then
                Throw New Exception("ライセンスファイルのファイル名取得失敗")
            Else
                strLicenceFilePath = strLicenceFilePath + tmpStr
            End If

            If String.IsNullOrEmpty(strLicenceFilePath) = True Then
                Throw New Exception("ライセンスファイルのフルパスが空")
            End If

            LogInfo("ライセンスファイルのフルパス取得成功：" + strLicenceFilePath)

            ' 戻り値設定（成功）
            returnValue = True

        Catch ex As Exception
            ' 例外エラー
            LogError("ライセンスファイルのフルパス名取得時エラー：" + ex.Message)
            ' 戻り値設定（失敗）
            returnValue = False

        Finally
            ' Placed in Finally so the end marker is logged on both the success and the failure
            ' path.
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' ハッシュＩＤ取得
    ''' </summary>
    ''' <param name="strLicenceFilePath">（in）ライセンスファイル配置パス</param>
    ''' <param name="returnValue">（out）ハッシュＩＤ</param>
    ''' <returns>取得成否（True:成功,False:失敗）</returns>
    Public Shared Function GetHashId(ByVal strLicenceFilePath As String, ByRef returnValue As String) As Boolean

        ' 初期値
        Dim fResult As Boolean = False

        ' Any failure, such as a missing file, a read error or an empty first line, becomes a
        ' logged False. returnValue is reset to empty first, so a failed call leaves it empty
        ' rather than holding a stale value.
        Try
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' 初期化
            returnValue = String.Empty

            ' ファィルの存在を確認
            If File.Exists(strLicenceFilePath) = False Then
                ' Checked first so that a missing file produces its own log message instead of a
                ' StreamReader exception.
                Throw New Exception("ライセンスファイルが存在しない")
            End If

            ' ハッシュＩＤ取得
            Using sr As New StreamReader(strLicenceFilePath, System.Text.Encoding.UTF8)
                Try
                    ' Only the first line is used, trimmed of surrounding whitespace. For an empty
                    ' file ReadLine returns Nothing, Trim throws NullReferenceException, and the
                    ' outer Catch reports the failure.
                    returnValue = sr.ReadLine().Trim()
                Catch ex As Exception
                    Throw ex
                Finally
                    sr.Close()
                End Try
            End Using

            ' A first line holding only whitespace trims to empty and is rejected here.
            If String.IsNullOrEmpty(returnValue) = True Then
                Throw New Exception("ライセンスファイルから取得したハッシュＩＤが空")
            End If

            LogInfo("ハッシュＩＤ取得成功：" + returnValue)

            ' 戻り値設定（成功）
            fResult = True

        Catch ex As Exception
            ' 例外エラー
            LogError("ライセンスファイルからのハッシュＩＤ取得時エラー：" + ex.Message)
            ' 戻り値設定（失敗）
            fResult = False

        Finally
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

        Return fResult

    End Function

    ''' <summary>
    ''' ハッシュＩＤ取得
    ''' </summary>
    ''' <param name="returnValue">（out）ハッシュＩＤ</param>
    ''' <returns>取得成否（True:成功,False:失敗）</returns>
    Public Shared Function GetHashId(ByRef returnValue As String) As Boolean

        ' 初期値
        Dim strLicenceFilePath As String = String.Empty
        Dim fResult As Boolean = False

        ' Chains the two steps: resolve the licence path, then read the ID from that file. Exit
        ' Try on either failure jumps to Finally with fResult still False, and returnValue left
        ' empty by the failing step.
        Try
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：開始")

            ' 初期化
            returnValue = String.Empty

            ' ライセンスファイル配置パス取得
            If GetLicenceFilePath(strLicenceFilePath) = False Then
                LogError("ライセンスファイル配置パス取得：失敗")
                Exit Try
            End If

            LogInfo("ライセンスファイル配置パス取得：成功")

            ' ライセンスファィルからハッシュＩＤを取得
            If GetHashId(strLicenceFilePath, returnValue) = False Then
                LogError("ハッシュＩＤ取得：失敗")
                Exit Try
            End If

            ' 戻り値設定（成功）
            fResult = True

        Catch ex As Exception
            ' 例外エラー
            LogError("ライセンスファイルからのハッシュＩＤ取得時エラー：" + ex.Message)
            ' 戻り値設定（失敗）
            fResult = False

        Finally
            LogDebug(System.Reflection.MethodInfo.GetCurrentMethod().Name & "：終了")
        End Try

        Return fResult

    End Function

End Class
