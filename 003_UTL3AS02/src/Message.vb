Imports System.Windows.Forms

Partial Public Class MessageUtils

    ''' <summary>
    ''' One message as GetMessage builds it from the catalogue (resources\message.csv) and
    ''' MessageClass shows it. It is nested here so that the name does not clash with
    ''' System.Windows.Forms.Message in the parts that import both namespaces.
    ''' </summary>
    Public Class Message
        Public messageId As String = String.Empty
        Public messageType As String = String.Empty
        Public messageText As String = String.Empty
        Public messageTitle As String = String.Empty
        Public helpFile As String = String.Empty
        Public helpKeyword As String = String.Empty
        Public messageBoxButton As MessageBoxButtons = MessageBoxButtons.OK
        Public messageBoxIcon As MessageBoxIcon = MessageBoxIcon.None
        Public messageBoxDefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1
    End Class

End Class
