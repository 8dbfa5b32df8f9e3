Imports System.Drawing
Imports System.IO
Imports UTL3AS02
Imports Xunit

' UTL3AS02: the user's colour pattern from the XML that ConfigWriter reads, then
' DisplayColor fills DisplaySettings.ColorIds from resources\display_color.csv.
Public Class ColourPatternTests

    ''' <summary>
    ''' Each name passed to ConfigWriter.Initialize comes from the shared settings through
    ''' ConfigReader; only the folder of the XML file is chosen by the caller.
    ''' </summary>
    Private Shared Sub InitializeWriter(ByVal localConfig As String)
        ConfigWriter.Initialize(localConfig, ConfigReader.getConfigStr("UTL_DisplayColor.xml"), ConfigReader.getConfigStr("CONF_ROOT"),
                                ConfigReader.getConfigStr("DisplayColor"), ConfigReader.getConfigStr("ColorPattern"))
    End Sub

    <Fact>
    Public Sub PatternOfTheUserSetsTheColours()
        ' As the programs call it, on the shipped file.
        InitializeWriter(ConfigReader.getConfigStr("LocalConfig"))
        ' The shipped file, read the way the programs read it, holds "0" for this name.
        Assert.Equal("0", ConfigWriter.Read("未ログイン"))

        Dim dir As String = Path.Combine(Path.GetTempPath(), "as02colour_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            ' The file holds one entry, user u1 with pattern 1, under the file name the writer
            ' expects; the element and attribute names are written literally here, while the
            ' writer takes its names from the settings.
            File.WriteAllText(Path.Combine(dir, ConfigReader.getConfigStr("UTL_DisplayColor.xml")),
                              "<CONF_ROOT><DisplayColor user=""u1""><ColorPattern>1</ColorPattern></DisplayColor></CONF_ROOT>")
            ' Initialize is called again so that Read looks in the temporary folder instead of the
            ' shipped one.
            InitializeWriter(dir)

            Dim code As String = ConfigWriter.Read("u1")
            Assert.Equal("1", code)
            DisplayColor.SetDisplayColor("u1", code)
            Assert.Equal(1, DisplaySettings.color_pattern_code)
            Assert.Equal(Color.FromArgb(212, 208, 200), DisplaySettings.ColorIds.CLR_Frm1_All_Back)
            Assert.Equal(Color.FromArgb(0, 0, 128), DisplaySettings.ColorIds.CLR_List1_All_Fore)

            ' A user without an entry gets "" and so the standard pattern.
            code = ConfigWriter.Read("u2")
            ' A user with no entry reads as an empty string, not as an error.
            Assert.Equal("", code)
            DisplayColor.SetDisplayColor("u2", code)
            Assert.Equal(0, DisplaySettings.color_pattern_code)
            Assert.Equal(Color.FromArgb(254, 254, 224), DisplaySettings.ColorIds.CLR_Frm1_All_Back)
            Assert.Equal(Color.FromArgb(0, 0, 0), DisplaySettings.ColorIds.CLR_List1_All_Fore)
        Finally
            ' The recursive delete sits in Finally, so the folder is removed even when an
            ' assertion above fails.
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
