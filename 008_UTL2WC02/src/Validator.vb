''' <summary>
'''   機能　　　：　チェック処理（Validator）クラス
'''   備考　　　：　すべてのパラメータで入力がnullの場合はtrue
'''             ：  この場合の必須チェックはLibRequired関数にて行うこと
''' </summary>
Public Class Validator
    ''' <summary>
    '''   機能　　　：　半角英数字チェック処理
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isAlphaNumberOnly(ByVal chkString As String) As Boolean
        ' isNG is True when the check passes. An empty string passes so that the required check
        ' stays separate, while a Nothing argument throws on Length and the Catch turns it into
        ' False. Every check below follows this pattern except isMaskedDate.
        Dim isNG As Boolean = True

        Try
            If chkString.Length = 0 Then
                Exit Try
            End If
            ' The pattern is anchored, so every character must be an ASCII letter or digit; abc123
            ' passes and abc-123 fails.
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[a-zA-Z0-9]+$") = False Then
                isNG = False
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function


    ''' <summary>
    '''   機能　　　：　数値チェック処理
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isNumberOnly(ByVal chkString As String) As Boolean
        Dim isNG As Boolean = True

        Try
            If chkString.Length = 0 Then
                Exit Try
            End If
            ' Only ASCII digits are allowed, so -1 and 1.5 are rejected.
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[0-9]+$") = False Then
                isNG = False
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function

    ''' <summary>
    '''   機能　　　：　数値（ハイフン含む）チェック処理
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isNumberHyphenOnly(ByVal chkString As String) As Boolean
        Dim isNG As Boolean = True

        Try
            If chkString.Length = 0 Then
                Exit Try
            End If
            ' Digits and hyphens in any order and count are accepted; 03-1234-5678 passes, and so
            ' does a lone hyphen.
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[0-9\-]+$") = False Then
                isNG = False
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function

    ''' <summary>
    '''   機能　　　：　メール形式チェック処理
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isMailRule(ByVal chkString As String) As Boolean
        Dim isNG As Boolean = True

        Try
            If chkString.Length = 0 Then
                Exit Try
            End If
            ' Needs exactly one @ with at least one word character, dot or hyphen on each side. \w
            ' also matches underscore and Unicode letters.
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[\w\.\-]+@[\w\.\-]+$") = False Then
                isNG = False
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function

    ''' <summary>
    '''   機能　　　：　パスワードチェック処理
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isPassword(ByVal chkString As String) As Boolean
        Dim isNG As Boolean = True

        Try
            If chkString.Length = 0 Then
                Exit Try
            End If
            ' ASCII letters, digits, hyphen, @, dot and underscore are allowed, and length is not
            ' checked here.
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[a-zA-Z0-9\-@._]+$") = False Then
                isNG = False
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function

    ''' <summary>
    '''   機能　　　：　ユーザーＩＤチェック処理(パスワードの処理を流用）
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isUserId(ByVal chkString As String) As Boolean

        ' User IDs use the same character rule as passwords.
        Return isPassword(chkString)

    End Function

    ''' <summary>
    '''   機能　　　：　時刻チェック処理（半角数字にコロン）
    '''   戻り値    ：　チェック結果（True/False）
    ''' </summary>
    Public Shared Function isMaskedDate(ByVal chkString As String) As Boolean
        Dim isNG As Boolean = True

        Try
            ' The unfilled mask text (two spaces and a colon) counts as no input and passes. A
            ' Nothing argument throws on Equals and returns False.
            If chkString.Equals("  :") Then   'マスク指定の場合は対象外
                Exit Try
            End If
            If System.Text.RegularExpressions.Regex.IsMatch(chkString, "^[0-9:]+$") = False Then
                isNG = False
                Exit Try
            End If
            ' At least five characters are required so that the hh and mm substrings exist. Only
            ' positions 0-1 and 3-4 are range-checked.
            If Len(chkString) < 5 Then
                isNG = False
                Exit Try
            End If
            Dim hh As Integer = CInt(chkString.Substring(0, 2))
            ' 09:30 gives hh 9 and mm 30 and passes, and 24:00 fails on hh. 0930: passes the
            ' regex, but CInt of "0:" throws, so the Catch returns False.
            Dim mm As Integer = CInt(chkString.Substring(3, 2))
            If hh < 0 OrElse hh > 23 Then
                isNG = False
                Exit Try
            ElseIf mm < 0 OrElse mm > 59 Then
                isNG = False
                Exit Try
            End If
        Catch ex As Exception
            isNG = False
        End Try

        Return isNG

    End Function
End Class
