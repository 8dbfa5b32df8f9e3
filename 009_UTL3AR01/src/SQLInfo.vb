''' <summary>
''' Holds a SQL ID and its arguments; the ParamArray array is stored without copying.
''' </summary>
Public Class SQLInfo
    Public SqlID As String
    Public SqlArgs() As Object

    Public Sub New(ByVal SqlID As String, ByVal ParamArray SqlArgs() As Object)
        Me.SqlID = SqlID
        Me.SqlArgs = SqlArgs
    End Sub
End Class
