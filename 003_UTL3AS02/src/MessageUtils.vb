' Turns message ids into the text, title, icon and buttons of a message box. Each id is looked up
' in the definitions MessageParser loads, its {n} placeholders are filled from the matching
' parameter array, and several ids are merged into one bulleted text. The first definition decides
' the message type and so the buttons, while an id with no definition turns the result into an
' error message naming the resource and id.
Imports System.Windows.Forms

Public Class MessageUtils

    Private Const MESSAGE_TITLE As String = "CASH RADAR PBシステム"

    '#############################################################################################################################
    ' 内容      : 同じリソースから複数のメッセージを取得する場合
    '
    ' 引数      : String     : メッセージリソース名
    '             String()   : メッセージコード
    '             String     : メッセージタイトル
    '             String()() : メッセージパラメータ
    '
    ' 戻り値    : Message      : messages
    '#############################################################################################################################

    Public Function GetMessage(ByVal messageResourceName As String, _
                               ByVal msgId As String(), _
                               ByVal msgTitle As String, _
                               ByVal ParamArray messageParam As String()() _
                               ) As Message

        ' Delegates to the overload below with the same ids, title and parameters.
        Return GetMessage(msgId, msgTitle, messageParam)
    End Function

    '#############################################################################################################################
    ' 内容      : メッセージテキストの返す
    '
    ' 引数      : msgId()
    '
    ' 
    ' 戻り値    : Message      : messages
    '#############################################################################################################################
    Public Function GetMessage(msgId As String(), ByVal msgTitle As String, ByVal ParamArray messageParam As String()()) As Message

        Dim msg As New Message
        Dim dtCsvResult As DataTable

        Dim strMsgText As String = String.Empty
        Dim Lf As String = String.Empty

        Dim intLoopCount As Integer = 0

        ' At most five ids are shown. For 7 ids the loop covers indices 0 to 4 and a "・・・" line is
        ' appended after it, while an empty id array skips the loop and yields an empty text.
        If msgId.Length > 5 Then
            intLoopCount = 4
        Else
            intLoopCount = msgId.Length - 1
        End If
        For intCurrentMsg As Integer = 0 To intLoopCount

            dtCsvResult = MessageParser.GetMessageData(msgId(intCurrentMsg))

            ' An id with no definition replaces any text built so far with the not-found notice
            ' and forces an error-style box. Fields copied from an earlier definition, such as the
            ' help file, are kept.
            If dtCsvResult.Rows.Count.Equals(0) Then
                strMsgText = "メッセージが存在しません" & Chr(13) & Chr(10) & String.Format("[MessageResource:{0}],[MessageId:{1}]", MessageParser.ResourceName, msgId(intCurrentMsg))
                msg.messageType = "E"
                msg.messageBoxButton = MessageBoxButtons.OK
                msg.messageBoxDefaultButton = MessageBoxDefaultButton.Button1
                msg.messageBoxIcon = MessageBoxIcon.Error
                Exit For
            End If
            Dim msgSqlSelect As Message = doAccessMessageResource(dtCsvResult)

            '最終出力ステータスの決定
            If intCurrentMsg = 0 Then
                msg = msgSqlSelect

                Select Case msg.messageType
                    Case "E"
                        msg.messageBoxButton = MessageBoxButtons.OK
                        msg.messageBoxDefaultButton = MessageBoxDefaultButton.Button1
                        msg.messageBoxIcon = MessageBoxIcon.Error
                    Case "W"
                        msg.messageBoxButton = MessageBoxButtons.OK
                        msg.messageBoxDefaultButton = MessageBoxDefaultButton.Button1
                        msg.messageBoxIcon = MessageBoxIcon.Exclamation
                    Case "Q"
                        msg.messageBoxButton = MessageBoxButtons.YesNo
                        msg.messageBoxDefaultButton = MessageBoxDefaultButton.Button2
                        msg.messageBoxIcon = MessageBoxIcon.Question
                    Case "I"
                        msg.messageBoxButton = MessageBoxButtons.OK
                        msg.messageBoxDefaultButton = MessageBoxDefaultButton.Button1
                        msg.messageBoxIcon = MessageBoxIcon.Information
                End Select
            End If

            ' When parameters are given there must be one parameter array per processed id, since
            ' each message takes messageParam at its own index.
            If msgId.Length = 1 Then
                If messageParam.Length.Equals(0) Then
                    strMsgText = msgSqlSelect.messageText
                Else
                    strMsgText = replaceMessageText(msgSqlSelect.messageText, messageParam(intCurrentMsg))
                End If
            Else

                If intCurrentMsg > 0 Then
                    ' Items after the first are separated by a carriage return only, and each item
                    ' is prefixed with a bullet.
                    Lf = Chr(13)
                End If

                If messageParam.Length.Equals(0) Then
                    strMsgText = strMsgText & Lf & "・" & msgSqlSelect.messageText
                Else
                    strMsgText = strMsgText & Lf & "・" & replaceMessageText(msgSqlSelect.messageText, messageParam(intCurrentMsg))
                End If

            End If

            ' The first message's type decides this for every item. When it is E, each item ends
            ' with its own id in parentheses whatever that item's own type is; when it is not, no
            ' item does.
            Select Case msg.messageType
                Case "E"
                    strMsgText = String.Format("{0} ({1})", strMsgText, msgSqlSelect.messageId)
            End Select

        Next

        If msgId.Length > 5 Then
            strMsgText = strMsgText & Lf & "・・・"
        End If

        msg.messageText = strMsgText

        msg.messageTitle = CType(IIf(msgTitle = String.Empty, MESSAGE_TITLE, msgTitle), String)

        Return msg

    End Function

    Private Function doAccessMessageResource(ByRef dtSource As DataTable) As Message

        Dim msgData As New Message

        With msgData

            ' Only the first matching row is used, and a DBNull field becomes an empty string
            ' through ToString. These five column names must therefore exist in the definition
            ' file's header.
            .messageId = dtSource.Rows(0)("MESSAGE_ID").ToString + String.Empty
            .messageType = dtSource.Rows(0)("MESSAGE_TYPE").ToString + String.Empty
            .messageText = dtSource.Rows(0)("MESSAGE_TEXT").ToString + String.Empty
            .helpFile = dtSource.Rows(0)("HELP_FILE").ToString + String.Empty
            .helpKeyword = dtSource.Rows(0)("HELP_KEYWORD").ToString + String.Empty

        End With

        Return msgData

    End Function

    Private Function replaceMessageText(ByVal msgText As String, ByVal ParamArray msgParam As String()) As String

        replaceMessageText = msgText

        ' Placeholders are one-based: with "{1}から{2}" and {"A", "B"} the result is "AからB".
        ' Placeholders with no matching parameter stay as written.
        For i As Integer = 1 To msgParam.Count
            replaceMessageText = replaceMessageText.Replace("{" & i & "}", msgParam(i - 1))
        Next

    End Function

End Class
