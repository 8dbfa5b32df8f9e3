' Thin wrapper over the base class's SOAP proxy; each method forwards to one service call and
' returns its result unchanged.
Imports System.Web.Services.Protocols
Imports UTL2LO02
Public Class ModuleDownloadService
    Inherits SuperClassWebService

    Public Function GetModule(ByRef fileId As String) As Byte()

        Return (Me.PMWebService.DownloadModule(fileId))

    End Function

    Public Function GetElrafenVersion() As String

        Return (Me.PMWebService.FindRecentTotalVersion())

    End Function

    ''' <summary>
    ''' The licence check uses this to fetch the registered hash for a licence ID.
    ''' </summary>
    Public Function GetSelectHashId(ByRef pcKobetsuLicenceId As String) As String

        Return (Me.PMWebService.SelectHashId(pcKobetsuLicenceId))

    End Function

End Class
