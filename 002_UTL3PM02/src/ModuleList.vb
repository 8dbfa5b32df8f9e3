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

        ' The greedy match runs from the first % to the last %, and only that one span is
        ' replaced. An unset variable returns Nothing, and Replace then removes the span.
        Dim r As New Regex("\%.*\%")
        Dim str = r.Match(inputString)

        If String.IsNullOrEmpty(str.ToString) Then
            replaceEnvVal = inputString
        Else
            Dim envStr = Environment.GetEnvironmentVariable(str.ToString.Replace("%", ""))
            replaceEnvVal = inputString.Replace(str.ToString, envStr)
        End If

    End Function

End Class
