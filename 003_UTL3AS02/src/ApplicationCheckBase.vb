''' <summary>
''' Gives derived classes one-call access to appSettings entries, returning the value through the
''' ByRef argument and success as the Boolean result, with start and end debug logging around the
''' lookup.
''' </summary>
Public Class ApplicationCheckBase

    ''' <summary>アプリの設定情報を取得する</summary>
    ''' <param name="key">取り出したい情報のキー</param>
    ''' <param name="value">取得した情報</param>
    Protected Shared Function GetAppSettings(ByVal key As String, ByRef value As String) As Boolean
        GetAppSettings = False
        Try
            MyLoggerWrapper.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            value = System.Configuration.ConfigurationManager.AppSettings(key)
            ' A missing key and an empty value are treated alike: value becomes String.Empty and
            ' the function returns False.
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                MyLoggerWrapper.LogError("コンフィグファイルからの取得失敗：" & key)
                Exit Function
            End If
            GetAppSettings = True
        Catch ex As Exception
            MyLoggerWrapper.LogError("コンフィグファイルから指定された値を取得時エラー：" & ex.Message)
            GetAppSettings = False
        Finally
            MyLoggerWrapper.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Function

End Class
