Imports UTL3AS02
Imports Xunit

' UTL3AS02: the shared settings file renvofen.config beside the dlls.
Public Class ConfigReaderTests

    <Fact>
    Public Sub KeyGivesItsValueAndMissingKeyGivesEmpty()
        Assert.Equal("http://127.0.0.1:8631/primary", ConfigReader.getConfigStr("defaultDomainPrimary"))
        Assert.Equal("", ConfigReader.getConfigStr("noSuchKey"))
    End Sub

End Class
