Imports UTL2LO03
Imports UTL3AS02

''' <summary>
''' The data-centre switch program that the launcher, the support tool and the recoverer start
''' through their appSetting ExecConfigChanger, with one argument "Primary" or "Secondary". It
''' switches the keys listed in this program's ExChangeKey1..N in renvofen.config to that centre's
''' values, keeping the file's time stamps. Exit code 0 on success, 1 for a bad argument or a failure.
''' </summary>
Module ConfigChanger

    Function Main(ByVal args As String()) As Integer
        Dim props As New Hashtable()
        props("DRANOLIX_Logfile_SavePath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        props("DRANOLIX_LICENSE_ID") = "UTL3CC01"
        Logger.Configure(props)

        Dim dcType As SorryStatusCheck.DCType
        Select Case If(args.Length = 1, args(0), String.Empty)
            Case "Primary"
                dcType = SorryStatusCheck.DCType.Primary
            Case "Secondary"
                dcType = SorryStatusCheck.DCType.Secondary
            Case Else
                Return 1
        End Select

        If RenvofenConfigController.Initialize(dcType) AndAlso RenvofenConfigController.ExChange() AndAlso RenvofenConfigController.Save() Then
            Return 0
        End If
        Return 1
    End Function

End Module
