Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports UTL2WC02
Imports Xunit

' The first-registration wizard (008 InitialRegister) through its own form and handlers, against the
' stand-in server (bash stubs/server/start.sh). The wizard gets the parameters that
' ExecInitialRegister hands on, but is shown modeless, so that DialogCloser answers only the boxes
' and dialogs it opens. The stand-in refuses the licence checks of tab 0; the tests of tabs 1 to 6
' begin behind them, with the values a passed tab 0 leaves (PassTab0).
Public Class InitialRegisterTests
    Implements IDisposable

    Private Const LicenceId As String = "IR00000000000001"
    Private ReadOnly licenceFile As String = Path.Combine(Path.GetTempPath(), "ir_" & Guid.NewGuid().ToString("N") & ".dat")
    Private ReadOnly outParams As New Hashtable
    Private ReadOnly wizard As New InitialRegister()

    Public Sub New()
        StubServer.Insert("card_kaisha", "card_kaisha_id", "0", "card_kaishamei", "VIP")
        StubServer.Insert("card_kaisha", "card_kaisha_id", "1", "card_kaishamei", "VISA")
        ' childParams and outParams are private fields of SuperForm, so they are set by
        ' reflection. childParams carries the licence file path as its only element, and outParams
        ' is the table read after the wizard closes for ExitStatus and PcLicenceId. Both are set
        ' before Show, so the wizard has them from its first shown state.
        GetType(SuperForm).GetField("childParams", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(wizard, New Object() {licenceFile})
        GetType(SuperForm).GetField("outParams", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(wizard, outParams)
        wizard.Show()
    End Sub

    ''' <summary>
    ''' The Esc test already closes and disposes the wizard, hence the IsDisposed check. Close here
    ''' runs outside Answer, where no DialogCloser would answer a box, so the exit confirmation is
    ''' switched off first.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not wizard.IsDisposed Then
            SetFields("IsNeedExitConfirmation", False)
            wizard.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads pairs as name then value, stepping by two up to Length - 2, so a trailing name without
    ''' a value is ignored. Each name must be a private instance field declared on InitialRegister
    ''' itself; for any other name GetField returns Nothing and SetValue throws
    ''' NullReferenceException.
    ''' </summary>
    Private Sub SetFields(ByVal ParamArray pairs As Object())
        For i As Integer = 0 To pairs.Length - 2 Step 2
            GetType(InitialRegister).GetField(CStr(pairs(i)), BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(wizard, pairs(i + 1))
        Next
    End Sub

    ''' <summary>
    ''' Uses the same lookup as SetFields and returns the value boxed, so callers compare it with
    ''' Assert.Equal or convert it with CBool.
    ''' </summary>
    Private Function GetField(ByVal name As String) As Object
        Return GetType(InitialRegister).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wizard)
    End Function

    ''' <summary>What IsValidPcLicenceIdTouroku hands on when tab 0 passes, then tab 1 as its F8 does.</summary>
    Private Sub PassTab0(ByVal kokyakuType As String, Optional ByVal kokyakuKanriStatus As String = "1",
                         Optional ByVal kakinRegistered As Boolean = False, Optional ByVal kanrishaRegistered As Boolean = False)
        ' Sets both KokyakuTypeStrictly and KokyakuType to the given type, and a fresh HashId on
        ' each call. The three message fields are the texts that the navigation test finds in tabs
        ' 1, 3 and 6. KokyakuKanriStatus defaults to "1"; the payment test later switches it to
        ' "4".
        SetFields("PcLicenceId", LicenceId, "PcKanriStatus", "1", "KokyakuKanriStatus", kokyakuKanriStatus,
                  "HashId", StringUtil.chgSHAfromGUID(), "KokyakuTypeStrictly", kokyakuType, "KokyakuType", kokyakuType,
                  "GroupId", "G1", "MessageShouninSetsumei", "商品の説明", "MessageShiharaiSetsumei", "お支払いの説明",
                  "MessageRiyouTetsudukiShuuryou", "準備完了の説明", "IsRegisteredKakinJyouhou", kakinRegistered,
                  "IsRegisteredKanrishaJyouhou", kanrishaRegistered)
        ' Selecting tab 1 directly gives what tab 0's F8 would; the navigation test's title check
        ' shows that this change also updates wizard.Text.
        wizard.tabInitialRegister.SelectedIndex = 1
    End Sub

    ''' <summary>Runs a handler; returns the boxes and dialogs it showed, each answered with button.</summary>
    Private Function Answer(ByVal action As Action, Optional ByVal button As DialogResult = DialogResult.OK) As List(Of DialogCloser.Shown)
        ' Seen is taken inside the Using, before the closer is disposed, so only boxes opened
        ' during action are returned.
        Using closer As New DialogCloser(button)
            action()
            Return closer.Seen
        End Using
    End Function

    ''' <summary>F8 (次へ): the one message it showed (answered with button), or Nothing.</summary>
    Private Function Next8(Optional ByVal button As DialogResult = DialogResult.OK) As String
        ' Single makes a click that shows two or more messages fail the test rather than hide the
        ' extra ones; Nothing means F8 showed no message at all.
        Dim seen As List(Of DialogCloser.Shown) = Answer(Sub() wizard.tsbF8.PerformClick(), button)
        Return If(seen.Count = 0, Nothing, seen.Single().Text)
    End Function

    ''' <summary>F7 (戻る), which shows no message.</summary>
    Private Sub Back7(ByVal expectedTab As Integer)
        ' Each call checks one step of the back route: no message, and the exact tab it lands on.
        Assert.Empty(Answer(Sub() wizard.tsbF7.PerformClick()))
        Assert.Equal(expectedTab, wizard.tabInitialRegister.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Values that pass every tab 2 check: half-width kana, a 7-digit postal code, and only digits
    ''' and hyphens in the phone number.
    ''' </summary>
    Private Sub FillCompany()
        wizard.txtKaishameiKanji.Text = "株式会社テスト"
        wizard.txtKaishameiKana.Text = "ｶﾌﾞｼｷｶﾞｲｼｬﾃｽﾄ"
        wizard.txtDaihyouShimeiKanji.Text = "山田太郎"
        wizard.txtDaihyouShimeiKana.Text = "ﾔﾏﾀﾞﾀﾛｳ"
        wizard.mtxtPostalCode.Text = "1000001"
        wizard.txtAddress1Kanji.Text = "東京都千代田区千代田"
        wizard.txtAddress1Kana.Text = "ﾄｳｷｮｳﾄﾁﾖﾀﾞｸﾁﾖﾀﾞ"
        wizard.txtTelNumber.Text = "03-1234-5678"
    End Sub

    Private Sub FillCard()
        wizard.txtCardNumber1.Text = "1234"
        wizard.txtCardNumber2.Text = "5678"
        wizard.txtCardNumber3.Text = "9012"
        wizard.txtCardNumber4.Text = "3456"
        ' Next year keeps the expiry in the future whenever the test runs; month "4" is what makes
        ' CardYukoKigen end in "04".
        wizard.cmbYuukouKigenYear.Text = CStr(Now.Year + 1)
        wizard.cmbYuukouKigenMonth.Text = "4"
        wizard.txtCardMeigi.Text = "taro yamada"
    End Sub

    Private Sub FillAdmin()
        wizard.txtShimeiKanji.Text = "山田花子"
        wizard.txtShimeiKana.Text = "ﾔﾏﾀﾞﾊﾅｺ"
        ' Nine characters with a hyphen: over the eight-character minimum, and of a form the
        ' password check accepts, unlike "Secret 01".
        wizard.txtPassword.Text = "Secret-01"
        wizard.txtPasswordCheck.Text = "Secret-01"
    End Sub

    <Fact>
    Public Sub LicenceTabKeepsAnEmptyOrRefusedIdAndEscEndsWithAborted()
        Assert.Equal(0, wizard.tabInitialRegister.SelectedIndex)
        Assert.Equal("初期登録 > 端末個別ライセンスＩＤ登録", wizard.Text)

        Assert.Contains("端末個別ライセンスＩＤが入力されていません。", Next8())
        Assert.Equal(0, wizard.tabInitialRegister.SelectedIndex)

        ' The stand-in answers the licence check (UTL2WC020003) with no row.
        wizard.txtPcLicenceId.Text = LicenceId
        ' After the refused check, PcLicenceId stays empty, so nothing from the failed lookup is
        ' kept.
        Assert.Contains("入力された端末個別ライセンスＩＤの確認用情報の取得に失敗しました。", Next8())
        Assert.Equal(0, wizard.tabInitialRegister.SelectedIndex)
        Assert.Equal(String.Empty, GetField("PcLicenceId"))

        ' Esc asks first: No keeps the wizard open, Yes closes it with Aborted for the launcher.
        Dim esc As New KeyEventArgs(Keys.Escape)
        ' OnKeyDown is protected on Form, so it is invoked by reflection with an Escape
        ' KeyEventArgs to take the same path as a key press; the box is answered No.
        Dim seen As List(Of DialogCloser.Shown) = Answer(Sub() GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(wizard, {esc}), DialogResult.No)
        Assert.Equal("登録が完了していません。終了してよろしいですか？", seen.Single().Text)
        Assert.True(wizard.Visible)
        Assert.False(outParams.ContainsKey("ExitStatus"))

        ' The toolbar Esc button, answered Yes, takes the same confirmation and ends the wizard.
        Answer(Sub() wizard.tsbEsc.PerformClick(), DialogResult.Yes)
        Assert.True(wizard.IsDisposed)
        ' PcLicenceId is handed out empty because tab 0 never passed.
        Assert.Equal(3, DirectCast(outParams("ExitStatus"), Integer))
        Assert.Equal(String.Empty, outParams("PcLicenceId"))
        Assert.Equal(DialogResult.Abort, wizard.DialogResult)
    End Sub

    <Fact>
    Public Sub CompanyTabTakesTheAddressFromTheSearchAndGoesOnToPayment()
        ' The server's tables outlive each test, so the row is deleted before the insert to exist
        ' exactly once.
        StubServer.Execute("DELETE FROM postal_code WHERE postal_code = '1500001'")
        StubServer.Insert("postal_code", "postal_code", "1500001", "address_kanji", "東京都渋谷区神宮前", "address_kana", "ﾄｳｷｮｳﾄｼﾌﾞﾔｸｼﾞﾝｸﾞｳﾏｴ")
        PassTab0("EU")
        Assert.Null(Next8())
        Assert.Equal(2, wizard.tabInitialRegister.SelectedIndex)
        ' EU shows the data-preparation panel and hides the AO support mail panel.
        Assert.True(wizard.pnlEUDataPreparation.Visible)
        Assert.False(wizard.pnlAOSupportMailAddress.Visible)

        FillCompany()
        ' The address fields are emptied so that the assertions below prove the search filled
        ' them.
        wizard.txtAddress1Kanji.Clear()
        wizard.txtAddress1Kana.Clear()
        wizard.mtxtPostalCode.Text = "1500001"
        Dim seen As List(Of DialogCloser.Shown) = Answer(Sub() wizard.btnSearchAddress.PerformClick())
        Assert.Equal("住所検索", seen.Single().Title)
        ' The code shown is 1500001 with a hyphen after the third digit.
        Assert.Contains("150-0001", seen.Single().Text)
        Assert.Equal({"はい", "いいえ"}, seen.Single().Buttons)
        Assert.Equal("東京都渋谷区神宮前", wizard.txtAddress1Kanji.Text)
        Assert.Equal("ﾄｳｷｮｳﾄｼﾌﾞﾔｸｼﾞﾝｸﾞｳﾏｴ", wizard.txtAddress1Kana.Text)

        Assert.Null(Next8())
        Assert.Equal(3, wizard.tabInitialRegister.SelectedIndex)
    End Sub

    <Fact>
    Public Sub CompanyTabChecksItsFieldsAndTheCustomerTypeBranches()
        ' Two EU customers with zero and three mobile users, used by the prepared-data branch
        ' below.
        StubServer.Insert("kokyaku", "kokyaku_cd", "80000001", "kokyaku_type_strictly", "EU", "mobile_user_ninzu", 0)
        StubServer.Insert("kokyaku", "kokyaku_cd", "80000002", "kokyaku_type_strictly", "EU", "mobile_user_ninzu", 3)
        StubServer.Execute("DELETE FROM postal_code WHERE postal_code = '9999999'")
        PassTab0("EU")
        ' The first F8 leaves tab 1; the second, on an empty tab 2, reports the first field.
        ' Messages are built from the label texts, so they follow the form's labels.
        Next8()
        Assert.Contains(wizard.lblIR0201.Text & "が入力されていません。", Next8())

        FillCompany()
        wizard.txtKaishameiKana.Text = "カブシキガイシャ"
        Assert.Contains(wizard.lblIR0202.Text & "は半角で入力してください。", Next8())
        wizard.txtKaishameiKana.Text = "ｶﾌﾞｼｷｶﾞｲｼｬ"
        ' Three digits are refused as not seven.
        wizard.mtxtPostalCode.Text = "100"
        Assert.Contains(wizard.lblIR0205.Text & "は7桁で入力してください。", Next8())
        ' An unknown postal code: はい hands back no address, so both address fields are cleared.
        wizard.mtxtPostalCode.Text = "9999999"
        Answer(Sub() wizard.btnSearchAddress.PerformClick())
        Assert.Equal(String.Empty, wizard.txtAddress1Kanji.Text)
        Assert.Contains(wizard.lblIR0206.Text & "が入力されていません。", Next8())
        FillCompany()
        wizard.txtTelNumber.Text = "03-1234-ABCD"
        Assert.Contains(wizard.lblIR0208.Text & "は数字とハイフンで入力してください。", Next8())
        wizard.txtTelNumber.Text = "03-1234-5678"
        ' None of the failing F8 presses above left tab 2.
        Assert.Equal(2, wizard.tabInitialRegister.SelectedIndex)

        ' EU, prepared: the customer code must be given, numeric and known.
        wizard.optPrepared.Checked = True
        Assert.Contains("EUサービス契約IDを入力してください。", Next8())
        wizard.txtEuKokyakuCd.Text = "12AB"
        Assert.Contains(wizard.lblIR0221.Text & "は数字で入力してください。", Next8())
        wizard.txtEuKokyakuCd.Text = "79999999"
        Assert.Contains("入力された顧客コードが不正です。", Next8())
        ' A company with mobile users: the stand-in holds no seat licence (UTL2WC020903), so the code
        ' asks whether to delete them; No stays, Yes goes on.
        wizard.txtEuKokyakuCd.Text = "80000002"
        Assert.Contains("モバイルユーザー数が契約数を超えています。", Next8(DialogResult.No))
        Assert.Equal(2, wizard.tabInitialRegister.SelectedIndex)
        Next8(DialogResult.Yes)
        Assert.Equal(3, wizard.tabInitialRegister.SelectedIndex)
        ' After Yes, _iMobProcKbn is 2; for the company with zero mobile users below it is 1.
        Assert.Equal(2, GetField("_iMobProcKbn"))
        Back7(2)
        wizard.txtEuKokyakuCd.Text = "80000001"
        Assert.Null(Next8())
        ' The typed customer code is kept in InKokyakuCd.
        Assert.Equal("80000001", GetField("InKokyakuCd"))
        Assert.Equal(1, GetField("_iMobProcKbn"))

        ' AO: the support mail address instead.
        SetFields("KokyakuTypeStrictly", "AO")
        Back7(2)
        Assert.True(wizard.pnlAOSupportMailAddress.Visible)
        Assert.False(wizard.pnlEUDataPreparation.Visible)
        Assert.Contains(wizard.lblIR0210.Text & "が入力されていません。", Next8())
        wizard.txtSupportMailAddress.Text = "support at example"
        Assert.Contains(wizard.lblIR0210.Text & "の形式が正しくありません。", Next8())
        wizard.txtSupportMailAddress.Text = "support@example.jp"
        Assert.Null(Next8())
        Assert.Equal(3, wizard.tabInitialRegister.SelectedIndex)
    End Sub

    <Fact>
    Public Sub PaymentSkipsTheCardTabForVipAndDownloadSaleAndChecksTheCard()
        ' Customer 80000003 and its pc_kanri row for LicenceId with status 4 matter only in the
        ' last part of this test, once KokyakuKanriStatus is set to "4".
        StubServer.Insert("kokyaku", "kokyaku_cd", "80000003", "kokyaku_type_strictly", "DS", "kaishamei_kanji", "有限会社ダウンロード",
                          "kaishamei_kana", "ﾕｳｹﾞﾝｶﾞｲｼｬﾀﾞｳﾝﾛｰﾄﾞ", "daihyou_shimei_kanji", "鈴木一郎", "daihyou_shimei_kana", "ｽｽﾞｷｲﾁﾛｳ",
                          "postal_code", "1000001", "address_1_kanji", "東京都千代田区千代田", "address_1_kana", "ﾄｳｷｮｳﾄﾁﾖﾀﾞｸﾁﾖﾀﾞ", "tel_number", "03-0000-0000")
        StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", LicenceId, "kokyaku_cd", "80000003", "kokyaku_kanri_status", "4")
        ' With status "1", DS takes the ordinary route: tab 2, then card company "1" on tab 3,
        ' then the card tab.
        PassTab0("DS")
        Next8()
        FillCompany()
        Next8()
        Assert.Equal(3, wizard.tabInitialRegister.SelectedIndex)
        wizard.lbxCreditCardCompanies.SelectedValue = "1"
        Next8()
        Assert.Equal(4, wizard.tabInitialRegister.SelectedIndex)

        FillCard()
        ' Three digits in a group get the same message as a letter in it.
        wizard.txtCardNumber4.Text = "345"
        Assert.Contains(wizard.lblIR0401.Text & "は数字で入力してください。", Next8())
        wizard.txtCardNumber4.Text = "34a6"
        Assert.Contains(wizard.lblIR0401.Text & "は数字で入力してください。", Next8())
        wizard.txtCardNumber4.Text = "3456"
        wizard.cmbYuukouKigenMonth.Text = "13"
        Assert.Contains("有効期限の月が正しくありません。", Next8())
        wizard.cmbYuukouKigenMonth.Text = "4"
        wizard.cmbYuukouKigenYear.Text = CStr(Now.Year - 1)
        Assert.Contains("有効期限が過ぎています。", Next8())
        wizard.cmbYuukouKigenYear.Text = CStr(Now.Year + 1)
        ' A single space counts as no name.
        wizard.txtCardMeigi.Text = " "
        Assert.Contains(wizard.lblIR0403.Text & "が入力されていません。", Next8())
        wizard.txtCardMeigi.Text = "山田"
        Assert.Contains(wizard.lblIR0403.Text & "は英数字で入力してください。", Next8())
        Assert.Equal(4, wizard.tabInitialRegister.SelectedIndex)
        wizard.txtCardMeigi.Text = "taro yamada"
        Assert.Null(Next8())
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)
        ' On passing, the four groups are joined with hyphens, the expiry becomes the last two
        ' digits of the year followed by the zero-padded month, and the name is upper-cased.
        Assert.Equal("1234-5678-9012-3456", GetField("CardNumber"))
        Assert.Equal(CStr(Now.Year + 1).Substring(2) & "04", GetField("CardYukoKigen"))
        Assert.Equal("TARO YAMADA", GetField("CardMeigi"))
        Assert.Equal("1", GetField("CardKaishaId"))

        ' VIP (card company "0"): tab 3 goes past the card tab, and back again.
        Back7(4)
        Back7(3)
        wizard.lbxCreditCardCompanies.SelectedValue = "0"
        ' With company "0" selected, tab 3's F8 goes to tab 5 and F7 from tab 5 returns to tab 3.
        Next8()
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)
        Back7(3)

        ' Download sale (customer status 4): the company tab shows the company saved with the sale
        ' (UTL2WC020301A) and goes straight to the administrator.
        SetFields("KokyakuKanriStatus", "4")
        ' Entering tab 2 with status "4" fills the company from customer 80000003, found through
        ' the pc_kanri row for LicenceId, and checks optPrepared; F8 then jumps to tab 5 and F7
        ' comes straight back.
        Back7(2)
        Assert.Equal("有限会社ダウンロード", wizard.txtKaishameiKanji.Text)
        Assert.True(wizard.optPrepared.Checked)
        Next8()
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)
        Back7(2)
    End Sub

    <Fact>
    Public Sub AdministratorTabChecksTheUserIdAndKeepsTheHashedPassword()
        ' taken01 belongs to another row; free01 is deleted so that it is certainly free.
        StubServer.Insert("kanri_user", "kanri_user_id", "IR-taken", "kokyaku_cd", "80000001", "user_id", "taken01")
        StubServer.Execute("DELETE FROM kanri_user WHERE user_id = 'free01'")
        ' With billing registered, one F8 from tab 1 goes past tabs 2 to 4.
        PassTab0("EU", "0", kakinRegistered:=True)
        Next8()
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)

        Dim check As Func(Of String) = Function() Answer(Sub() wizard.btnUserIdCheck.PerformClick()).Single().Text
        Assert.Contains("検索したい" & wizard.lblIR0501.Text & "を入力してください。", check())
        wizard.txtUserId.Text = "taro!"
        Assert.Contains(wizard.lblIR0501.Text & "の形式が正しくありません。", check())
        wizard.txtUserId.Text = "taken01"
        Assert.Contains("入力されたユーザーＩＤは既に使用されています。", check())
        wizard.txtUserId.Text = "free01"
        Assert.Contains("入力されたユーザーＩＤは使用可能です。", check())

        FillAdmin()
        ' F8 repeats the user ID check itself, without the check button.
        wizard.txtUserId.Text = "taken01"
        Assert.Contains("入力されたユーザーＩＤは既に使用されています。", Next8())
        wizard.txtUserId.Text = "free01"
        wizard.txtShimeiKana.Text = "ヤマダハナコ"
        Assert.Contains(wizard.lblIR0506.Text & "は半角で入力してください。", Next8())
        wizard.txtShimeiKana.Text = "ﾔﾏﾀﾞﾊﾅｺ"
        wizard.txtPassword.Text = "Sec-01"
        Assert.Contains(wizard.lblIR0508.Text & "は８桁以上で入力してください。", Next8())
        wizard.txtPassword.Text = "Secret 01"
        Assert.Contains(wizard.lblIR0508.Text & "の形式が正しくありません。", Next8())
        wizard.txtPassword.Text = "Secret-02"
        Assert.Contains(wizard.lblIR0510.Text & "が" & wizard.lblIR0508.Text & "と一致しません。", Next8())
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)
        ' HashedPassword stays empty while any tab 5 check fails.
        Assert.Equal(String.Empty, GetField("HashedPassword"))

        wizard.txtPassword.Text = "Secret-01"
        Assert.Null(Next8())
        Assert.Equal(6, wizard.tabInitialRegister.SelectedIndex)
        ' The expected value is the SHA-512 of the UTF-8 bytes, written as lowercase hex: 64 bytes
        ' give 128 characters.
        Dim hash As Byte() = SHA512.Create().ComputeHash(Encoding.UTF8.GetBytes("Secret-01"))
        Assert.Equal(String.Concat(hash.Select(Function(b) b.ToString("x2"))), GetField("HashedPassword"))
    End Sub

    <Fact>
    Public Sub NavigationFollowsTheRegistrationStateBothWays()
        ' Nothing registered yet: every tab in turn, and back to the start.
        PassTab0("EU")
        Assert.Equal("初期登録 > 商品説明", wizard.Text)
        Assert.Equal("商品の説明", wizard.txtShohinSetsumei.Text)
        Next8()
        FillCompany()
        Next8()
        Assert.Equal("お支払いの説明", wizard.txtShiharaiSetsumei.Text)
        wizard.lbxCreditCardCompanies.SelectedValue = "1"
        Next8()
        FillCard()
        Next8()
        FillAdmin()
        Assert.Null(Next8())
        Assert.Equal(6, wizard.tabInitialRegister.SelectedIndex)
        ' On the last tab the F8 caption becomes 完了, and it returns to 次へ once the wizard goes
        ' back.
        Assert.Equal("完了", wizard.tsbF8.Text)
        Assert.Equal("準備完了の説明", wizard.txtTourokuKanryouMongon.Text)
        ' With nothing registered and card company "1", F7 visits every tab without skipping.
        For Each tab As Integer In {5, 4, 3, 2, 1, 0}
            Back7(tab)
        Next
        ' On tab 0 F7 is disabled.
        Assert.False(wizard.tsbF7.Enabled)
        Assert.Equal("次へ", wizard.tsbF8.Text)

        ' Administrator registered already (VIP): the last tab goes back to the payment explanation.
        SetFields("IsRegisteredKanrishaJyouhou", True, "CardKaishaId", "0")
        ' The wizard is placed on tab 3 directly; with the administrator registered and VIP
        ' chosen, F8 goes past the card and administrator tabs.
        wizard.tabInitialRegister.SelectedIndex = 3
        Next8()
        Assert.Equal(6, wizard.tabInitialRegister.SelectedIndex)
        Back7(3)

        ' Billing registered: past the company and payment tabs, to the administrator or, when that
        ' is registered too, to the end; back to the product explanation either way.
        SetFields("IsRegisteredKakinJyouhou", True, "IsRegisteredKanrishaJyouhou", False)
        ' From tab 3, F7 with billing registered goes past tab 2 to tab 1.
        Back7(1)
        Next8()
        Assert.Equal(5, wizard.tabInitialRegister.SelectedIndex)
        Back7(1)
        SetFields("IsRegisteredKanrishaJyouhou", True)
        Next8()
        Assert.Equal(6, wizard.tabInitialRegister.SelectedIndex)
        Back7(1)
    End Sub

    <Fact>
    Public Sub RegistrationStopsAtTheRefusedStatusRecheckAndStaysOnTheLastTab()
        PassTab0("AO")
        wizard.tabInitialRegister.SelectedIndex = 6

        ' F8 on the last tab registers (DoRegist); its re-check of the PC status (UTL2WC020101) is
        ' refused, so nothing is sent, no licence file is written and the wizard stays open.
        Dim f8 As New KeyEventArgs(Keys.F8)
        ' Pressing F8 through OnKeyDown takes the same registration path as the toolbar button.
        Dim seen As List(Of DialogCloser.Shown) = Answer(Sub() GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(wizard, {f8}))
        Assert.Contains("端末管理ステータスの取得に失敗しました。", seen.Single().Text)
        Assert.Equal(6, wizard.tabInitialRegister.SelectedIndex)
        Assert.True(wizard.Visible)
        Assert.False(outParams.ContainsKey("ExitStatus"))
        Assert.False(File.Exists(licenceFile))
        ' The PC registration flag stays False after the refused re-check.
        Assert.False(CBool(GetField("IsRegisteredPcKanriJyouhou")))
    End Sub

End Class
