' Holds the fixed locations the tool uses: a work folder and a zip under the temporary path, plus
' the all-users and current-user application data folders.
Option Strict On
Option Explicit On

Imports System.IO

Partial Public MustInherit Class Utils
    Public MustInherit Class Pathes
        Public Shared ReadOnly WorkDir As New DirectoryInfo(combinePath(Path.GetTempPath, "UTL3IG01"))
        Public Shared ReadOnly WorkZip As New FileInfo(combinePath(Path.GetTempPath, "UTL3IG01.zip"))

        Public Shared ReadOnly AllUserAppDataPath As String = combinePath(Environment.GetEnvironmentVariable("ALLUSERSPROFILE"), "Application Data")
        Public Shared ReadOnly CurrentUserAppDataPath As String = Environment.GetEnvironmentVariable("APPDATA")

    End Class

End Class
