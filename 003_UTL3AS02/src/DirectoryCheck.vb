' Checks that the application's data directories exist. The shared directory under the all-users
' application data folder must already be there. The per-user directory under the roaming
' application data folder can be created on demand. Both methods read the subdirectory name
' through the inherited GetAppSettings and write start and end entries to the debug log. Every
' failure inside them becomes a False return with an error log entry, never an exception to the
' caller.
Imports Microsoft.VisualBasic

''' <summary>
''' ディレクトリチェック関連クラス
''' </summary>
''' <remarks></remarks>
Public Class DirectoryCheck
    Inherits ApplicationCheckBase

    ''' <summary>
    ''' 全ユーザ共通データ格納ディレクトリの存在を確認する
    ''' </summary>
    ''' <returns>True 成功 False 失敗</returns>
    ''' <remarks>存在しない場合、エラーとする</remarks>
    Public Shared Function IsExistsCommonAppDir() As Boolean

        ' Stays False unless every step succeeds, and the Catch sets it back to False as well.
        Dim resultFlg As Boolean = False

        'データ格納場所ルートパス
        Dim rootPath As String = String.Empty
        'パス
        Dim path As String = String.Empty

        Try
            '開始ログを出力
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '全ユーザ共通データ格納ディレクトリのルートを取得
            rootPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            '全ユーザ共通データ格納ディレクトリ名を取得
            If GetAppSettings("CmnAppDataDir", path) = False Then
                ' GetAppSettings returns False when the key cannot be read, and throwing routes
                ' that into the shared Catch. The setting is appended to the root with no
                ' separator, so it must begin with one: root R with setting \Data gives R\Data.
                Throw New Exception("全ユーザ共通データ格納ディレクトリ名取得失敗")
            End If

            '全ユーザ共通データ格納ディレクトリのフルパスを作成
            path = rootPath & path

            '未設定の場合、エラーとする
            If String.IsNullOrEmpty(path) Then
                Throw New Exception("全ユーザ共通データ格納ディレクトリ名未設定")
            End If

            ' Only existence is tested here; this method never creates the shared directory.
            If IO.Directory.Exists(path) = False Then
                'ディレクトリ存在なしはエラーとする
                Throw New Exception("全ユーザ共通データ格納ディレクトリが存在しない")
            End If

            '存在確認に成功した場合、その旨をログ格納する
            MyLoggerWrapper.LogInfo("全ユーザ共通データ格納ディレクトリ存在確認成功")

            '成功した場合、フラグ設定
            resultFlg = True

        Catch ex As Exception
            ' エラーログ
            MyLoggerWrapper.LogError("全ユーザ共通データ格納ディレクトリ存在チェック時エラー：" & ex.Message)
            ' Callers see only False, so the reason survives only in this error log entry.
            resultFlg = False
        Finally
            '終了ログ
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return resultFlg

    End Function
    ''' <summary>
    ''' ユーザ個別データ格納ディレクトリの存在を確認する
    ''' </summary>
    ''' <param name="bNeedCreate">Trueの場合、存在しない場合作成する Falseの場合、存在しない場合作成しない</param>
    ''' <returns>True 成功 False 失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function IsExistsAppDataDir(Optional ByVal bNeedCreate As Boolean = True) As Boolean

        ' Stays False when the directory is missing and bNeedCreate is False, so that case reports
        ' failure without writing any error log entry.
        Dim resultFlg As Boolean = False

        'パス
        Dim path As String = String.Empty
        Dim dirPath As String = String.Empty

        Try
            '開始ログを出力
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'ユーザ個別データ格納ディレクトリ名を取得
            If GetAppSettings("AppDataDir", path) = False Then
                ' Same pattern as the shared check: a missing AppDataDir setting is thrown so the
                ' Catch logs it and returns False.
                Throw New Exception("ユーザ個別データ格納ディレクトリ名取得失敗")
            End If

            'ユーザ個別データ格納ディレクトリのフルパスを作成
            dirPath = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & path

            'ディレクトリが存在しない場合、作成する
            If IO.Directory.Exists(dirPath) = False Then
                'ディレクトリ作成フラグが立っている場合
                If bNeedCreate = True Then
                    MyLoggerWrapper.LogInfo("ユーザ個別データ格納ディレクトリ作成開始：" & dirPath)
                    'ユーザ個別データ格納ディレクトリを作成する
                    If IO.Directory.CreateDirectory(dirPath).Exists = False Then
                        ' CreateDirectory also creates missing parent folders and raises on I/O or
                        ' permission errors, which reach the Catch. Checking Exists on the
                        ' returned DirectoryInfo covers a directory that still is not there.
                        Throw New Exception("ユーザ個別データ格納ディレクトリ作成失敗：" & dirPath)
                    End If
                    '作成に成功した場合、その旨のメッセージを出力とログ格納する
                    MyLoggerWrapper.LogInfo("ユーザ個別データ格納ディレクトリ作成成功：" & dirPath)
                    '成功した場合、フラグ設定
                    resultFlg = True
                End If
                '存在する場合、フラグ設定
            Else
                ' An existing directory counts as success whatever bNeedCreate says.
                resultFlg = True
            End If

        Catch ex As Exception
            MyLoggerWrapper.LogError("ユーザ個別データ格納ディレクトリ作成時エラー" & ex.Message)
            ' Covers both failure to read the setting and failure to create the directory.
            resultFlg = False
        Finally
            '終了ログ
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return resultFlg

    End Function

End Class
