Imports System.Text.RegularExpressions
Imports System.Web.Services.Protocols
Imports UTL2LO02
Public Class ModuleList
    Public Property FileId As String

    Public Property FileSize As Integer

    Private _localPath As String
    Public Property LocalPath As String
        Get
            Return (_localPath)
        End Get
        Set(ByVal value As String)
            ' Environment variables are expanded once, when the value is assigned.
            _localPath = replaceEnvVal(value)
        End Set
    End Property

    Private Function replaceEnvVal(ByVal inputString As String) As String

        ' Each %NAME% reference is matched on its own and replaced. An unset variable
        ' returns Nothing, and the reference is then kept as written.
        Dim r As New Regex("\%.*?\%")
        Dim str = r.Match(inputString)

        If String.IsNullOrEmpty(str.ToString) Then
            replaceEnvVal = inputString
        Else
            replaceEnvVal = r.Replace(inputString, Function(m As Match) If(Environment.GetEnvironmentVariable(m.Value.Replace("%", "")), m.Value))
        End If

    End Function

End Class
