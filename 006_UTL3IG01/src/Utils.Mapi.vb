' Declares the Simple MAPI entry points in MAPI32.DLL and the sequential-layout classes that
' mirror its message, recipient and file structures. mailWorkZip logs on to get a session handle
' and fills a MapiMessage whose originator, recips and files fields point to unmanaged copies of
' MapiRecipDesc and MapiFileDesc. It then sends the message with MAPISendMail and logs off. The
' integer constants are the flag and recipient-class values that code passes in.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public MustInherit Class Utils
    Private Class Mapi

        ''' <summary>
        ''' Logon and send flags: mailWorkZip first calls MAPILogon with 0 and retries with
        ''' MapiLogonUI only when that first call fails.
        ''' </summary>
        Public Const MapiLogonUI As Integer = 1
        Public Const MapiDialog As Integer = 8

        ''' <summary>
        ''' Recipient-class values written into MapiRecipDesc.recipClass for the sender and for the
        ''' To recipient.
        ''' </summary>
        Public Const MapiORIG As Integer = 0
        Public Const MapiTO As Integer = 1

        ''' <summary>
        ''' On success the session handle is written back through the ByRef sess; mailWorkZip treats
        ''' any nonzero return as a failure.
        ''' </summary>
        <DllImport("MAPI32.DLL", _
                   EntryPoint:="MAPILogon", _
                   CharSet:=CharSet.Ansi)> _
        Public Shared Function MAPILogon(ByVal hwnd As IntPtr, ByVal prf As String, ByVal pw As String, _
                                         ByVal flg As Integer, ByVal rsv As Integer, ByRef sess As IntPtr) As Integer
        End Function

        <DllImport("MAPI32.DLL", EntryPoint:="MAPILogoff")> _
        Public Shared Function MAPILogoff(ByVal sess As IntPtr, ByVal hwnd As IntPtr, ByVal flg As Integer, ByVal rsv As Integer) As Integer
        End Function

        ''' <summary>
        ''' MapiMessage is a class passed ByVal, so the marshaller hands the native code a pointer
        ''' to a laid-out copy of its fields.
        ''' </summary>
        <DllImport("MAPI32.DLL", EntryPoint:="MAPISendMail")> _
        Public Shared Function MAPISendMail(ByVal sess As IntPtr, ByVal hwnd As IntPtr, _
                                            ByVal message As MapiMessage, ByVal flg As Integer, ByVal rsv As Integer) As Integer
        End Function

        ''' <summary>
        ''' Fields are laid out in declared order, so their order and types must match the native
        ''' structure; the pointer fields hold unmanaged blocks that the caller allocates and frees.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Class MapiMessage
            Public reserved As Integer
            Public subject As String
            Public noteText As String
            Public messageType As String
            Public dateReceived As String
            Public conversationID As String
            Public flags As Integer
            Public originator As IntPtr
            Public recipCount As Integer
            Public recips As IntPtr
            Public fileCount As Integer
            Public files As IntPtr
        End Class

        <StructLayout(LayoutKind.Sequential)> _
        Public Class MapiRecipDesc
            Public reserved As Integer
            Public recipClass As Integer
            Public name As String
            Public address As String
            Public eIDSize As Integer
            Public entryID As Integer
        End Class

        <StructLayout(LayoutKind.Sequential)> _
        Public Class MapiFileDesc
            Public reserved As Integer
            Public flags As Integer
            Public position As Integer
            Public path As String
            Public name As String
            Public type As IntPtr
        End Class
    End Class
End Class
