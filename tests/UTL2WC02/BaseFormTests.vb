Imports System.Drawing
Imports System.Windows.Forms
Imports UTL2WC02
Imports UTL3AS02
Imports Xunit

' UTL2WC02: what SuperForm gives every form built on it: the company site for later web
' service calls, catalogue messages, and the function-key images of the user's colour pattern.
Public Class BaseFormTests

    ''' <summary>A form of the program built on SuperForm, as InitialRegister is.</summary>
    Private Class SiteForm
        Inherits SuperForm

        Public Function SiteOf(ByVal info As Hashtable, ByVal kokyakuCd As String) As String
            setAnyKaishaSite(info, kokyakuCd)
            Return _kaisha_siteAddress
        End Function
    End Class

    <Fact>
    Public Sub CompanySiteIsLookedUpOnTheRootSiteAndServesLaterCalls()
        Dim cd As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 9)
        Dim site As String = "http://127.0.0.1:8631/secondary"
        StubServer.Insert("kokyaku", "kokyaku_cd", cd, "site_address", site)
        ' The caller's own site does not answer; the lookup still goes to the root site.
        Dim info As Hashtable = DataAccessTests.KanriInfo("http://127.0.0.1:9/none")

        Using form As New SiteForm()
            Assert.Equal(site, form.SiteOf(info, cd))
            Assert.Equal("http://127.0.0.1:9/none", info("kaisha_siteaddress"))

            info("kaisha_siteaddress") = site
            Using accessor As New DataAccessor(info)
                Assert.Equal(site, accessor.ExecuteQuery("UTL2BF010107", {"kokyaku_cd"}, {cd}).FirstRow("site_address"))
            End Using

            ' An unknown customer throws and leaves the site found before.
            Assert.ThrowsAny(Of Exception)(Function() form.SiteOf(info, cd & "X"))
            Assert.Equal(site, form.SiteOf(DataAccessTests.KanriInfo(""), cd))
        End Using
    End Sub

    <Fact>
    Public Sub MessageTitleShowsTheCatalogueMessageAndReturnsTheButton()
        Dim result As Long
        Dim shown As DialogCloser.Shown
        Using closer As New DialogCloser(DialogResult.OK)
            result = SuperForm.messageTitle("UTL_E20021", "起動時通信", "端末管理ステータス")
            shown = closer.Seen.Single()
        End Using
        Assert.Equal(CLng(DialogResult.OK), result)
        Assert.Equal("起動時通信", shown.Title)
        Assert.Equal("端末管理ステータスの取得に失敗しました。本処理を終了します。 (UTL_E20021)", shown.Text)
    End Sub

    <Fact>
    Public Sub SetImagePicksTheImageOfTheColourPattern()
        Dim btn As New ToolStripButton()
        Try
            DisplaySettings.color_pattern_code = DisplaySettings.COLOR.standard
            SuperForm.SetImage(btn, SuperForm.IMG_F8)
            Assert.Equal(Color.FromArgb(255, 255, 255), CType(btn.Image, Bitmap).GetPixel(0, 0))

            DisplaySettings.color_pattern_code = DisplaySettings.COLOR.classic
            SuperForm.SetImage(btn, SuperForm.IMG_ESC)
            Assert.Equal(Color.FromArgb(212, 208, 200), CType(btn.Image, Bitmap).GetPixel(0, 0))

            ' Keys without an image clear it; a name that is no key leaves it.
            SuperForm.SetImage(btn, "PRINT")
            Assert.NotNull(btn.Image)
            SuperForm.SetImage(btn, SuperForm.IMG_F3)
            Assert.Null(btn.Image)

            ' A pattern other than the two has no images.
            DisplaySettings.color_pattern_code = 7
            SuperForm.SetImage(btn, SuperForm.IMG_F1)
            Assert.Null(btn.Image)
        Finally
            DisplaySettings.color_pattern_code = DisplaySettings.COLOR.standard
        End Try
    End Sub

End Class
