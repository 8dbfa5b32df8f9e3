Imports System.Windows.Forms
Imports UTL3AS02
Imports Xunit

' UTL3AS02: a message by code from resources\message.csv, built by MessageUtils and shown
' by MessageClass.
Public Class MessageCatalogueTests

    <Fact>
    Public Sub MessageShowsTheCatalogueQuestionAndReturnsTheAnswer()
        Dim result As Long
        Dim shown As DialogCloser.Shown
        Using closer As New DialogCloser(DialogResult.No)
            result = New MessageClass().message({"UTL_Q20002"}, "メンテナンス > 終了確認" & vbTab & "UTL3AR01", {"修復ツール"})
            shown = closer.Seen.Single()
        End Using
        Assert.Equal(CLng(DialogResult.No), result)
        Assert.Equal("終了確認", shown.Title)
        Assert.Equal("修復ツールを終了してよろしいですか？", shown.Text)
        Assert.Equal({"Yes", "No"}, shown.Buttons)

        ' Enter takes the default button, which is No for a question.
        Using closer As New DialogCloser(Keys.Enter)
            result = New MessageClass().message({"UTL_Q20001"}, "初期登録")
        End Using
        Assert.Equal(CLng(DialogResult.No), result)
    End Sub

    <Fact>
    Public Sub GetMessageJoinsCodesFillsParametersAndSetsTheBox()
        Dim utils As New MessageUtils

        ' Each code takes its own parameter row; error lines end with their code; no title gives
        ' the system title.
        Dim msg As MessageUtils.Message = utils.GetMessage({"UTL_E20010", "UTL_E20011"}, "", {"会社名"}, {"電話番号"})
        Assert.Equal("・会社名が入力されていません。 (UTL_E20010)" & vbCr & "・電話番号は数字で入力してください。 (UTL_E20011)", msg.messageText)
        Assert.Equal("CASH RADAR PBシステム", msg.messageTitle)
        Assert.Equal(MessageBoxButtons.OK, msg.messageBoxButton)
        Assert.Equal(MessageBoxIcon.Error, msg.messageBoxIcon)

        msg = utils.GetMessage({"UTL_Q20001"}, "初期登録")
        Assert.Equal("登録が完了していません。終了してよろしいですか？", msg.messageText)
        Assert.Equal(MessageBoxButtons.YesNo, msg.messageBoxButton)
        Assert.Equal(MessageBoxDefaultButton.Button2, msg.messageBoxDefaultButton)
        Assert.Equal(MessageBoxIcon.Question, msg.messageBoxIcon)

        ' More than five codes: the first five and an ellipsis.
        msg = utils.GetMessage({"UTL_I20001", "UTL_I20002", "UTL_I20001", "UTL_I20002", "UTL_I20001", "UTL_I20002"}, "初期登録")
        Assert.Equal(6, msg.messageText.Split(CChar(vbCr)).Length)
        Assert.EndsWith(vbCr & "・・・", msg.messageText)
        Assert.Equal(MessageBoxIcon.Information, msg.messageBoxIcon)

        msg = utils.GetMessage({"UTL_E99999"}, "初期登録")
        Assert.StartsWith("メッセージが存在しません", msg.messageText)
        Assert.Equal(MessageBoxIcon.Error, msg.messageBoxIcon)
    End Sub

End Class
