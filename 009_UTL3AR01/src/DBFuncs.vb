''' <summary>
''' Reads the database's current date through the query ID "UTL2WC0101S1" and returns it either as a
''' Date or as text in one of three formats. The string overload calls the Date overload, so both
''' run the same query, raise the same exception on failure and dispose their accessor when the
''' Using block ends.
''' </summary>
Public Class DBFuncs

#Region "日付"
    Enum SysdateStringFormat
        Slashed
        NonSlashed
        JPdate
    End Enum

    ''' <summary>
    ''' DBの現在年月日を返す（時分秒の時刻は0時指定）
    ''' </summary>
    ''' <param name="active_kanri_info"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataBaseSystemDate(ByVal active_kanri_info As Hashtable) As Date

        ' The local date is only an initial value: every path that reaches Return has replaced it
        ' with the query result, and a failed query throws instead.
        Dim Today As Date = Date.Today

        Dim Res As IDataQueryResult = Nothing

        ' The accessor is disposed when the block is left, whether by falling through to Return or
        ' by the rethrown exception.
        Using accessor As New DataAccessor(active_kanri_info)
            Try
                Res = accessor.ExecuteQuery("UTL2WC0101S1")

                If Res.ResultCode = 0 Then
                    ' UniqueResult must hold a boxed Date; DirectCast throws InvalidCastException
                    ' for any other boxed type, such as a date held as a string.
                    Today = DirectCast(Res.UniqueResult, Date)
                Else
                    ' A non-zero ResultCode becomes an exception carrying both the application and
                    ' SQL messages, so a failed query never yields a date.
                    Throw New Exception("UTL2WC0101S1 err:[" + Res.ErrorMessage + "] sqrerr:[" + Res.SQLErrorMessage + "]")
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Using

        Return Today

    End Function

    ''' <summary>
    ''' DBの現在年月日を返す（時分秒の時刻は0時指定）
    ''' </summary>
    ''' <param name="active_kanri_info"></param>
    ''' <param name="StringFormat"></param>
    ''' <returns>SysdateStringFormatによって書式を整えた文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function GetDataBaseSystemDate(ByVal active_kanri_info As Hashtable, ByVal StringFormat As SysdateStringFormat) As String

        Dim ret As String = String.Empty

        ' DBの現在年月日を取得する
        Dim Today As Date = Date.Today
        ' Delegates to the Date overload, so query failures surface here as that overload's
        ' exception.
        Today = GetDataBaseSystemDate(active_kanri_info)

        Select Case StringFormat
            Case SysdateStringFormat.Slashed
                ret = Today.ToString("yyyy/MM/dd")
            Case SysdateStringFormat.NonSlashed
                ret = Today.ToString("yyyyMMdd")
            Case SysdateStringFormat.JPdate
                ret = Today.ToString("yyyy年MM月dd日")
            Case Else
                ' Reached only by an integer cast to the enum outside its three members; it falls
                ' back to the culture's default text, which also includes the time.
                ret = Today.ToString

        End Select
        Return ret

    End Function
#End Region

End Class
