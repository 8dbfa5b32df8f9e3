' Locates a licence file and reads a hash ID from its first line. Results come back through ByRef
' parameters, and success comes back as a Boolean rather than as a thrown exception. The path is
' built from the machine-wide application data folder plus two configuration values. The
' parameterless GetHashId first gets that path and then reads the file, stopping at the first
' failure. Each public method logs its start and end at debug level and turns any caught exception
' into an error log entry and a False result. The four private log helpers tag each entry with the
' running assembly's name.
Option Explicit On
Option Infer Off
Imports System.IO
Imports System.IO.StreamReader
Imports System.Text
Imports System.Security.Cryptography

''' <summary>
''' ライセンス関連ユーティリティ関数群
''' </summary>
Public Class LicenceUtil

#Region "内部関数"

    ''' <summary>
    ''' 通常ログ出力
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Shared Sub LogDebug(ByVal message As String)
        ' The assembly name is looked up on every call and passed first, so each log entry is
        ' attributed to this library.
        Dim thisAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Logger.AppLog.Debug(thisAssemblyName, "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' エラーログ出力
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Shared Sub LogError(ByVal message As String)
        Dim thisAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Logger.AppLog.Error(thisAssemblyName, "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' コンソール表示またはログファイル出力用関数
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Shared Sub LogInfo(ByVal message As String)
        Dim thisAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Logger.AppLog.Info(thisAssemblyName, "XXXXXXXXXXXXXXXX", message)
    End Sub

    ''' <summary>
    ''' 標準ログ出力
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Shared Sub LogWarn(ByVal message As String)
        Dim thisAssemblyName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Logger.AppLog.Warn(thisAssemblyName, "XXXXXXXXXXXXXXXX", message)
    End Sub

#End Region

#Region "関数群"

    ''' <summary>
    ''' ライセンスファイルフルパス取得関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLicenceFilePath(ByRef strLicenceFilePath As String) As Boolean

        ' Starts as False so that any exit through the Catch block reports failure.
        Dim returnValue As Boolean = False
        Dim wkStr As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'CommonApplicationDataは C:\ProgramData\ 
            strLicenceFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            ' The directory and file names are appended by plain concatenation with no separator
            ' inserted, so each configured value has to carry its own separator. An empty or
            ' missing value throws and ends in a False return.
            wkStr = ConfigReader.getConfigStr("LicenceDir")
            If String.IsNullOrEmpty(wkStr) Then
                Throw New Exception("ライセンスファイルの格納ディレクトリ名取得失敗")
            End If

            ' The ByRef argument is assigned as it is built, so a caller that gets False may still
            ' hold a partial path, such as the bare data folder.
            strLicenceFilePath = strLicenceFilePath & wkStr

            wkStr = ConfigReader.getConfigStr("LicenceFile")
            If String.IsNullOrEmpty(wkStr) Then
                Throw New Exception("ライセンスファイルのファイル名取得失敗")
            End If

            strLicenceFilePath = strLicenceFilePath & wkStr

            If String.IsNullOrEmpty(strLicenceFilePath) Then
                Throw New Exception("ライセンスファイルのフルパスが空")
            End If

            LogInfo("ライセンスファイルのフルパス取得成功：" & strLicenceFilePath)
            returnValue = True

        Catch ex As Exception
            LogError("ライセンスファイルのフルパス名取得時エラー：" & ex.Message)
            returnValue = False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' ライセンスファイルからのハッシュＩＤ取得関数
    ''' </summary>
    ''' <param name="strLicenceFilePath">ライセンスファイルフルパス</param>
    ''' <param name="returnValue">取得したハッシュID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHashId(ByVal strLicenceFilePath As String, ByRef returnValue As String) As Boolean

        Dim returnStatus As Boolean = False

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' Cleared first so a failed read leaves the caller with an empty string rather than
            ' whatever it passed in.
            returnValue = String.Empty

            ' A missing file is raised as an exception so it follows the same logging and False
            ' path as read errors.
            If IO.File.Exists(strLicenceFilePath) = False Then
                Throw New Exception("ライセンスファイルが存在しない")
            End If


            'ファイルを開く
            Using sr As New StreamReader(strLicenceFilePath, Encoding.UTF8)

                'ファイルの先頭行を読み込む
                Try
                    ' Only the first line is read, with surrounding whitespace removed. On an
                    ' empty file ReadLine returns Nothing, so Trim throws and the outer Catch
                    ' reports failure.
                    returnValue = sr.ReadLine.Trim
                Catch ex As Exception
                    Throw ex
                Finally
                    sr.Close()
                End Try

            End Using

            ' A first line holding only whitespace trims to empty and is rejected here.
            If String.IsNullOrEmpty(returnValue) Then
                Throw New Exception("ライセンスファイルから取得したハッシュＩＤが空")
            End If

            LogInfo("ハッシュＩＤ取得成功")
            returnStatus = True

        Catch ex As Exception
            LogError("ライセンスファイルからのハッシュＩＤ取得時エラー：" & ex.Message)
            returnStatus = False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return returnStatus

    End Function


    ''' <summary>
    ''' ライセンスファイルからのハッシュＩＤ取得関数
    ''' </summary>
    ''' <param name="returnValue">取得したハッシュID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetHashId(ByRef returnValue As String) As Boolean

        Dim returnStatus As Boolean = False
        Dim strLicenceFilePath As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            returnValue = String.Empty

            ' Exit Try jumps straight to Finally, leaving returnStatus False without raising. A
            ' failure is therefore logged twice: once inside the helper and once here.
            If Not GetLicenceFilePath(strLicenceFilePath) Then
                LogError("ライセンスファイル配置パス取得：失敗")
                Exit Try
            End If
            LogInfo("ライセンスファイル配置パス取得：成功")

            'ライセンスファイル配置パス取得に成功した場合
            If Not GetHashId(strLicenceFilePath, returnValue) Then
                ' On this path returnValue has already been reset to empty by the two-argument
                ' overload.
                LogError("ハッシュＩＤ取得：失敗")
                Exit Try
            End If

            returnStatus = True

        Catch ex As Exception
            LogError("ライセンスファイルからのハッシュＩＤ取得時エラー：" & ex.Message)
            returnStatus = False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return returnStatus

    End Function

#End Region

End Class
