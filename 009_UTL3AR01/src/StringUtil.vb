''' <summary>
''' 文字編集系関数群
''' </summary>
Public Class StringUtil

    ''' <summary>
    ''' Null置換関数
    ''' </summary>
    ''' <param name="chkDataTable"></param>
    ''' <param name="chkDataRow"></param>
    ''' <param name="chkColomn"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function nvl(ByVal chkDataTable As DataTable, ByVal chkDataRow As Integer, ByVal chkColomn As Integer, ByVal value As String) As String

        ' Starts empty, which is also the result when the table has no rows.
        Dim ret As String = String.Empty

        Try
            ' The row count converts implicitly to Boolean, so any nonzero count is True and zero
            ' skips the lookup.
            If chkDataTable.Rows.Count Then
                If chkDataTable.Rows(chkDataRow)(chkColomn) Is DBNull.Value Then
                    ret = value
                Else
                    ' A non-string value is converted by CType; for example, an Integer 42 becomes
                    ' "42".
                    ret = CType(chkDataTable.Rows(chkDataRow)(chkColomn), String)
                End If
            End If
        Catch ex As Exception
            ' Any failure yields an empty string, indistinguishable from an empty cell. Failures
            ' include a Nothing table, an out-of-range row or column, or a value CType cannot
            ' convert.
            ret = String.Empty
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Null置換関数
    ''' </summary>
    ''' <param name="chkDataTable"></param>
    ''' <param name="chkDataRow"></param>
    ''' <param name="chkColomn"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function nvl(ByVal chkDataTable As DataTable, ByVal chkDataRow As Integer, ByVal chkColomn As String, ByVal value As String) As String

        Dim ret As String = String.Empty

        Try
            ' Same steps as the index overload, except the column is found by name. An unknown
            ' name throws and ends in an empty string.
            If chkDataTable.Rows.Count Then
                If chkDataTable.Rows(chkDataRow)(chkColomn) Is DBNull.Value Then
                    ret = value
                Else
                    ret = CType(chkDataTable.Rows(chkDataRow)(chkColomn), String)
                End If
            End If
        Catch ex As Exception
            ret = String.Empty
        End Try

        Return ret

    End Function

End Class
