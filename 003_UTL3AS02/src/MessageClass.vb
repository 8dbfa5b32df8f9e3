' Shows a message box for one or more message codes. The caller's screen title is cut to its first
' tab-separated part and stripped of fixed menu prefixes, MessageUtils builds the text, icon and
' buttons from the message definitions, and the user's choice comes back as a number. A help
' button linked to the definition's help file is offered only for a single code whose definition
' has one.
Imports System.Windows.Forms

''' <summary>クラス（メッセージを返却する汎用クラス）</summary>
Public Class MessageClass
    'HT-75 修正 start
    ''' <summary>機能名（固定項目）</summary>
    Const TITLE_FNC As String = "財務会計 > "
    ''' <summary>機能名（固定項目）</summary>
    Const TITLE_SLR As String = "給与計算 > "
    ''' <summary>機能名（固定項目）</summary>
    Const TITLE_MNT As String = "メンテナンス > "
    ''' <summary>機能名（固定項目）</summary>
    Const TITLE_MCM As String = "モバイル > "
    'HT-75 修正 end

    Public Function message(messageCode() As String,
                            messageTitle As String,
                            ParamArray messageParam As String()()) As Long

        Dim strScreenTitle As String = String.Empty

        ''#Get Message
        Dim msg As MessageUtils.Message
        Dim msgUtil As New MessageUtils
        ' Only the text before the first tab is kept, so "メンテナンス > 利用者登録" followed by a tab and
        ' more text becomes "メンテナンス > 利用者登録", and the prefix removal below turns that into
        ' "利用者登録".
        strScreenTitle = Split(messageTitle, vbTab, 2)(0) 'HT-75 追加

        strScreenTitle = strScreenTitle.Replace(TITLE_FNC, String.Empty)
        strScreenTitle = strScreenTitle.Replace(TITLE_SLR, String.Empty)
        strScreenTitle = strScreenTitle.Replace(TITLE_MNT, String.Empty)
        strScreenTitle = strScreenTitle.Replace(TITLE_MCM, String.Empty)

        msg = msgUtil.GetMessage(messageCode, strScreenTitle, messageParam)

        ''#Show Message
        Dim dlgResult As DialogResult
        If messageCode.Length > 1 OrElse String.Empty = msg.helpFile Then
            dlgResult = MessageBox.Show(msg.messageText,
                                        msg.messageTitle,
                                        msg.messageBoxButton,
                                        msg.messageBoxIcon,
                                        msg.messageBoxDefaultButton)
        Else
            dlgResult = MessageBox.Show(msg.messageText,
                                        msg.messageTitle,
                                        msg.messageBoxButton,
                                        msg.messageBoxIcon,
                                        msg.messageBoxDefaultButton,
                                        CType(0, MessageBoxOptions),
                                        msg.helpFile,
                                        HelpNavigator.KeywordIndex,
                                        msg.helpKeyword)
        End If
        ' The DialogResult enum value is returned as a Long, for example 6 for Yes and 7 for No on
        ' a question message.
        Return CType(dlgResult, Long)

    End Function

End Class
