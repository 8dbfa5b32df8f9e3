Partial Class InitialRegister
    Inherits SuperDialog

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InitialRegister))
        Me.lblIR0000 = New System.Windows.Forms.Label()
        Me.txtPcLicenceId = New System.Windows.Forms.TextBox()
        Me.tabInitialRegister = New System.Windows.Forms.TabControl()
        Me.tbpPcLicenceIdTouroku = New System.Windows.Forms.TabPage()
        Me.tbpShohinSetsumei = New System.Windows.Forms.TabPage()
        Me.txtShohinSetsumei = New System.Windows.Forms.TextBox()
        Me.tbpKaishaTouroku = New System.Windows.Forms.TabPage()
        Me.mtxtPostalCode = New System.Windows.Forms.MaskedTextBox()
        Me.lblIR0216C = New System.Windows.Forms.Label()
        Me.lblIR0216B = New System.Windows.Forms.Label()
        Me.pnlAOSupportMailAddress = New System.Windows.Forms.Panel()
        Me.lblIR0210 = New System.Windows.Forms.Label()
        Me.lblIR0217 = New System.Windows.Forms.Label()
        Me.txtSupportMailAddress = New System.Windows.Forms.TextBox()
        Me.btnSearchAddress = New System.Windows.Forms.Button()
        Me.pnlEUDataPreparation = New System.Windows.Forms.Panel()
        Me.llblIR0218B = New System.Windows.Forms.Label()
        Me.lblIR0218A = New System.Windows.Forms.Label()
        Me.txtEuKokyakuCd = New System.Windows.Forms.TextBox()
        Me.lblIR0221 = New System.Windows.Forms.Label()
        Me.optNotPrepared = New System.Windows.Forms.RadioButton()
        Me.optPrepared = New System.Windows.Forms.RadioButton()
        Me.txtFaxNumber = New System.Windows.Forms.TextBox()
        Me.txtTelNumber = New System.Windows.Forms.TextBox()
        Me.txtAddress2Kana = New System.Windows.Forms.TextBox()
        Me.txtAddress1Kana = New System.Windows.Forms.TextBox()
        Me.txtAddress2Kanji = New System.Windows.Forms.TextBox()
        Me.txtAddress1Kanji = New System.Windows.Forms.TextBox()
        Me.txtDaihyouShimeiKana = New System.Windows.Forms.TextBox()
        Me.txtDaihyouShimeiKanji = New System.Windows.Forms.TextBox()
        Me.txtKaishameiKana = New System.Windows.Forms.TextBox()
        Me.txtKaishameiKanji = New System.Windows.Forms.TextBox()
        Me.lblIR0216A = New System.Windows.Forms.Label()
        Me.lblIR0213 = New System.Windows.Forms.Label()
        Me.lblIR0211 = New System.Windows.Forms.Label()
        Me.lblIR0209 = New System.Windows.Forms.Label()
        Me.lblIR0208 = New System.Windows.Forms.Label()
        Me.lblIR0207 = New System.Windows.Forms.Label()
        Me.lblIR0206 = New System.Windows.Forms.Label()
        Me.lblIR0205 = New System.Windows.Forms.Label()
        Me.lblIR0204 = New System.Windows.Forms.Label()
        Me.lblIR0203 = New System.Windows.Forms.Label()
        Me.lblIR0202 = New System.Windows.Forms.Label()
        Me.lblIR0201 = New System.Windows.Forms.Label()
        Me.lblIR0200 = New System.Windows.Forms.Label()
        Me.tbpShiharaiJyouhouSetsumei = New System.Windows.Forms.TabPage()
        Me.txtShiharaiSetsumei = New System.Windows.Forms.TextBox()
        Me.lbxCreditCardCompanies = New System.Windows.Forms.ListBox()
        Me.tbpCardJyouhouTouroku = New System.Windows.Forms.TabPage()
        Me.txtCardMeigi = New System.Windows.Forms.TextBox()
        Me.cmbYuukouKigenMonth = New System.Windows.Forms.ComboBox()
        Me.cmbYuukouKigenYear = New System.Windows.Forms.ComboBox()
        Me.txtCardNumber4 = New System.Windows.Forms.TextBox()
        Me.txtCardNumber3 = New System.Windows.Forms.TextBox()
        Me.txtCardNumber2 = New System.Windows.Forms.TextBox()
        Me.txtCardNumber1 = New System.Windows.Forms.TextBox()
        Me.lblIR0412 = New System.Windows.Forms.Label()
        Me.lblIR0414 = New System.Windows.Forms.Label()
        Me.lblIR0413 = New System.Windows.Forms.Label()
        Me.lblIR0411 = New System.Windows.Forms.Label()
        Me.lblIR0410 = New System.Windows.Forms.Label()
        Me.lblIR0409 = New System.Windows.Forms.Label()
        Me.lblIR0408 = New System.Windows.Forms.Label()
        Me.lblIR0407 = New System.Windows.Forms.Label()
        Me.lblIR0406 = New System.Windows.Forms.Label()
        Me.lblIR0405 = New System.Windows.Forms.Label()
        Me.lblIR0403 = New System.Windows.Forms.Label()
        Me.lblIR0402 = New System.Windows.Forms.Label()
        Me.lblIR0401 = New System.Windows.Forms.Label()
        Me.lblIR0400 = New System.Windows.Forms.Label()
        Me.tbpSystemKanrishaTouroku = New System.Windows.Forms.TabPage()
        Me.lblIR0502B = New System.Windows.Forms.Label()
        Me.txtPasswordCheck = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtShimeiKana = New System.Windows.Forms.TextBox()
        Me.txtShimeiKanji = New System.Windows.Forms.TextBox()
        Me.btnUserIdCheck = New System.Windows.Forms.Button()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.lblIR0510 = New System.Windows.Forms.Label()
        Me.lblIR0511 = New System.Windows.Forms.Label()
        Me.lblIR0509 = New System.Windows.Forms.Label()
        Me.lblIR0508 = New System.Windows.Forms.Label()
        Me.lblIR0507 = New System.Windows.Forms.Label()
        Me.lblIR0506 = New System.Windows.Forms.Label()
        Me.lblIR0505 = New System.Windows.Forms.Label()
        Me.lblIR0504 = New System.Windows.Forms.Label()
        Me.lblIR0503 = New System.Windows.Forms.Label()
        Me.lblIR0502A = New System.Windows.Forms.Label()
        Me.lblIR0501 = New System.Windows.Forms.Label()
        Me.lblIR0500 = New System.Windows.Forms.Label()
        Me.tbpRiyouTetsuzukiShuuryou = New System.Windows.Forms.TabPage()
        Me.txtTourokuKanryouMongon = New System.Windows.Forms.TextBox()
        Me.chkContinue = New System.Windows.Forms.CheckBox()
        Me.tbpDummy = New System.Windows.Forms.TabPage()
        Me.tsBar = New System.Windows.Forms.ToolStrip()
        Me.tsbEsc = New System.Windows.Forms.ToolStripButton()
        Me.tsbF8 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF7 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF1 = New System.Windows.Forms.ToolStripButton()
        Me.tabInitialRegister.SuspendLayout()
        Me.tbpPcLicenceIdTouroku.SuspendLayout()
        Me.tbpShohinSetsumei.SuspendLayout()
        Me.tbpKaishaTouroku.SuspendLayout()
        Me.pnlAOSupportMailAddress.SuspendLayout()
        Me.pnlEUDataPreparation.SuspendLayout()
        Me.tbpShiharaiJyouhouSetsumei.SuspendLayout()
        Me.tbpCardJyouhouTouroku.SuspendLayout()
        Me.tbpSystemKanrishaTouroku.SuspendLayout()
        Me.tbpRiyouTetsuzukiShuuryou.SuspendLayout()
        Me.tsBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblIR0000
        '
        Me.lblIR0000.AutoSize = True
        Me.lblIR0000.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0000.Location = New System.Drawing.Point(5, 17)
        Me.lblIR0000.Name = "lblIR0000"
        Me.lblIR0000.Size = New System.Drawing.Size(283, 15)
        Me.lblIR0000.TabIndex = 0
        Me.lblIR0000.Text = "端末個別ライセンスＩＤを入力して下さい。"
        '
        'txtPcLicenceId
        '
        Me.txtPcLicenceId.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPcLicenceId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPcLicenceId.Location = New System.Drawing.Point(8, 48)
        Me.txtPcLicenceId.MaxLength = 16
        Me.txtPcLicenceId.Name = "txtPcLicenceId"
        Me.txtPcLicenceId.Size = New System.Drawing.Size(300, 22)
        Me.txtPcLicenceId.TabIndex = 1
        '
        'tabInitialRegister
        '
        Me.tabInitialRegister.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tabInitialRegister.CausesValidation = False
        Me.tabInitialRegister.Controls.Add(Me.tbpPcLicenceIdTouroku)
        Me.tabInitialRegister.Controls.Add(Me.tbpShohinSetsumei)
        Me.tabInitialRegister.Controls.Add(Me.tbpKaishaTouroku)
        Me.tabInitialRegister.Controls.Add(Me.tbpShiharaiJyouhouSetsumei)
        Me.tabInitialRegister.Controls.Add(Me.tbpCardJyouhouTouroku)
        Me.tabInitialRegister.Controls.Add(Me.tbpSystemKanrishaTouroku)
        Me.tabInitialRegister.Controls.Add(Me.tbpRiyouTetsuzukiShuuryou)
        Me.tabInitialRegister.Controls.Add(Me.tbpDummy)
        Me.tabInitialRegister.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tabInitialRegister.ItemSize = New System.Drawing.Size(0, 1)
        Me.tabInitialRegister.Location = New System.Drawing.Point(0, 0)
        Me.tabInitialRegister.Margin = New System.Windows.Forms.Padding(0)
        Me.tabInitialRegister.Name = "tabInitialRegister"
        Me.tabInitialRegister.Padding = New System.Drawing.Point(0, 0)
        Me.tabInitialRegister.SelectedIndex = 0
        Me.tabInitialRegister.Size = New System.Drawing.Size(1018, 458)
        Me.tabInitialRegister.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabInitialRegister.TabIndex = 4
        Me.tabInitialRegister.TabStop = False
        '
        'tbpPcLicenceIdTouroku
        '
        Me.tbpPcLicenceIdTouroku.BackColor = System.Drawing.Color.Beige
        Me.tbpPcLicenceIdTouroku.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpPcLicenceIdTouroku.Controls.Add(Me.lblIR0000)
        Me.tbpPcLicenceIdTouroku.Controls.Add(Me.txtPcLicenceId)
        Me.tbpPcLicenceIdTouroku.Location = New System.Drawing.Point(4, 5)
        Me.tbpPcLicenceIdTouroku.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpPcLicenceIdTouroku.Name = "tbpPcLicenceIdTouroku"
        Me.tbpPcLicenceIdTouroku.Size = New System.Drawing.Size(1010, 449)
        Me.tbpPcLicenceIdTouroku.TabIndex = 0
        Me.tbpPcLicenceIdTouroku.Text = "端末個別ライセンスＩＤ登録"
        '
        'tbpShohinSetsumei
        '
        Me.tbpShohinSetsumei.BackColor = System.Drawing.Color.Beige
        Me.tbpShohinSetsumei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpShohinSetsumei.CausesValidation = False
        Me.tbpShohinSetsumei.Controls.Add(Me.txtShohinSetsumei)
        Me.tbpShohinSetsumei.Location = New System.Drawing.Point(4, 5)
        Me.tbpShohinSetsumei.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpShohinSetsumei.Name = "tbpShohinSetsumei"
        Me.tbpShohinSetsumei.Size = New System.Drawing.Size(1010, 449)
        Me.tbpShohinSetsumei.TabIndex = 1
        Me.tbpShohinSetsumei.Text = "商品説明"
        '
        'txtShohinSetsumei
        '
        Me.txtShohinSetsumei.AcceptsReturn = True
        Me.txtShohinSetsumei.BackColor = System.Drawing.Color.White
        Me.txtShohinSetsumei.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShohinSetsumei.Location = New System.Drawing.Point(53, 28)
        Me.txtShohinSetsumei.Multiline = True
        Me.txtShohinSetsumei.Name = "txtShohinSetsumei"
        Me.txtShohinSetsumei.ReadOnly = True
        Me.txtShohinSetsumei.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtShohinSetsumei.Size = New System.Drawing.Size(900, 384)
        Me.txtShohinSetsumei.TabIndex = 0
        Me.txtShohinSetsumei.TabStop = False
        Me.txtShohinSetsumei.Text = "システム概要・商品説明などに関する文章を表示する。"
        '
        'tbpKaishaTouroku
        '
        Me.tbpKaishaTouroku.BackColor = System.Drawing.Color.Beige
        Me.tbpKaishaTouroku.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpKaishaTouroku.CausesValidation = False
        Me.tbpKaishaTouroku.Controls.Add(Me.mtxtPostalCode)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0216C)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0216B)
        Me.tbpKaishaTouroku.Controls.Add(Me.pnlAOSupportMailAddress)
        Me.tbpKaishaTouroku.Controls.Add(Me.btnSearchAddress)
        Me.tbpKaishaTouroku.Controls.Add(Me.pnlEUDataPreparation)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtFaxNumber)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtTelNumber)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtAddress2Kana)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtAddress1Kana)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtAddress2Kanji)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtAddress1Kanji)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtDaihyouShimeiKana)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtDaihyouShimeiKanji)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtKaishameiKana)
        Me.tbpKaishaTouroku.Controls.Add(Me.txtKaishameiKanji)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0216A)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0213)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0211)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0209)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0208)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0207)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0206)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0205)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0204)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0203)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0202)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0201)
        Me.tbpKaishaTouroku.Controls.Add(Me.lblIR0200)
        Me.tbpKaishaTouroku.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpKaishaTouroku.Location = New System.Drawing.Point(4, 5)
        Me.tbpKaishaTouroku.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpKaishaTouroku.Name = "tbpKaishaTouroku"
        Me.tbpKaishaTouroku.Size = New System.Drawing.Size(1010, 449)
        Me.tbpKaishaTouroku.TabIndex = 2
        Me.tbpKaishaTouroku.Text = "会社・事業所情報設定"
        '
        'mtxtPostalCode
        '
        Me.mtxtPostalCode.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mtxtPostalCode.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.mtxtPostalCode.Location = New System.Drawing.Point(204, 176)
        Me.mtxtPostalCode.Mask = "000-0000"
        Me.mtxtPostalCode.Name = "mtxtPostalCode"
        Me.mtxtPostalCode.Size = New System.Drawing.Size(72, 22)
        Me.mtxtPostalCode.TabIndex = 22
        Me.mtxtPostalCode.Text = "1234567"
        '
        'lblIR0216C
        '
        Me.lblIR0216C.AutoSize = True
        Me.lblIR0216C.CausesValidation = False
        Me.lblIR0216C.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0216C.Location = New System.Drawing.Point(362, 375)
        Me.lblIR0216C.Name = "lblIR0216C"
        Me.lblIR0216C.Size = New System.Drawing.Size(280, 15)
        Me.lblIR0216C.TabIndex = 99
        Me.lblIR0216C.Text = "(区切りに必ずハイフンを入力して下さい)"
        '
        'lblIR0216B
        '
        Me.lblIR0216B.AutoSize = True
        Me.lblIR0216B.CausesValidation = False
        Me.lblIR0216B.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0216B.Location = New System.Drawing.Point(360, 357)
        Me.lblIR0216B.Name = "lblIR0216B"
        Me.lblIR0216B.Size = New System.Drawing.Size(380, 15)
        Me.lblIR0216B.TabIndex = 99
        Me.lblIR0216B.Text = "例： 03-2222-1111 の場合、03-2222-1111 と入力。"
        '
        'pnlAOSupportMailAddress
        '
        Me.pnlAOSupportMailAddress.Controls.Add(Me.lblIR0210)
        Me.pnlAOSupportMailAddress.Controls.Add(Me.lblIR0217)
        Me.pnlAOSupportMailAddress.Controls.Add(Me.txtSupportMailAddress)
        Me.pnlAOSupportMailAddress.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlAOSupportMailAddress.Location = New System.Drawing.Point(3, 398)
        Me.pnlAOSupportMailAddress.Name = "pnlAOSupportMailAddress"
        Me.pnlAOSupportMailAddress.Size = New System.Drawing.Size(705, 24)
        Me.pnlAOSupportMailAddress.TabIndex = 30
        '
        'lblIR0210
        '
        Me.lblIR0210.AutoSize = True
        Me.lblIR0210.CausesValidation = False
        Me.lblIR0210.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0210.Location = New System.Drawing.Point(4, 6)
        Me.lblIR0210.Name = "lblIR0210"
        Me.lblIR0210.Size = New System.Drawing.Size(162, 15)
        Me.lblIR0210.TabIndex = 99
        Me.lblIR0210.Text = "サポートメールアドレス"
        '
        'lblIR0217
        '
        Me.lblIR0217.AutoSize = True
        Me.lblIR0217.CausesValidation = False
        Me.lblIR0217.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0217.Location = New System.Drawing.Point(451, 5)
        Me.lblIR0217.Name = "lblIR0217"
        Me.lblIR0217.Size = New System.Drawing.Size(216, 15)
        Me.lblIR0217.TabIndex = 99
        Me.lblIR0217.Text = "(半角英数字で入力して下さい)"
        '
        'txtSupportMailAddress
        '
        Me.txtSupportMailAddress.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSupportMailAddress.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSupportMailAddress.Location = New System.Drawing.Point(200, 2)
        Me.txtSupportMailAddress.MaxLength = 256
        Me.txtSupportMailAddress.Name = "txtSupportMailAddress"
        Me.txtSupportMailAddress.Size = New System.Drawing.Size(248, 22)
        Me.txtSupportMailAddress.TabIndex = 30
        Me.txtSupportMailAddress.Text = "xxxxxxxxxxxxxxxx@xxxxxxxxxxxxxxxx"
        '
        'btnSearchAddress
        '
        Me.btnSearchAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(66, Byte), Integer))
        Me.btnSearchAddress.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSearchAddress.ForeColor = System.Drawing.Color.White
        Me.btnSearchAddress.Location = New System.Drawing.Point(282, 175)
        Me.btnSearchAddress.Name = "btnSearchAddress"
        Me.btnSearchAddress.Size = New System.Drawing.Size(50, 23)
        Me.btnSearchAddress.TabIndex = 23
        Me.btnSearchAddress.Text = "表示"
        Me.btnSearchAddress.UseVisualStyleBackColor = False
        '
        'pnlEUDataPreparation
        '
        Me.pnlEUDataPreparation.BackColor = System.Drawing.Color.Beige
        Me.pnlEUDataPreparation.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlEUDataPreparation.Controls.Add(Me.llblIR0218B)
        Me.pnlEUDataPreparation.Controls.Add(Me.lblIR0218A)
        Me.pnlEUDataPreparation.Controls.Add(Me.txtEuKokyakuCd)
        Me.pnlEUDataPreparation.Controls.Add(Me.lblIR0221)
        Me.pnlEUDataPreparation.Controls.Add(Me.optNotPrepared)
        Me.pnlEUDataPreparation.Controls.Add(Me.optPrepared)
        Me.pnlEUDataPreparation.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.pnlEUDataPreparation.Location = New System.Drawing.Point(820, 20)
        Me.pnlEUDataPreparation.Name = "pnlEUDataPreparation"
        Me.pnlEUDataPreparation.Size = New System.Drawing.Size(177, 147)
        Me.pnlEUDataPreparation.TabIndex = 0
        '
        'llblIR0218B
        '
        Me.llblIR0218B.AutoSize = True
        Me.llblIR0218B.CausesValidation = False
        Me.llblIR0218B.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.llblIR0218B.Location = New System.Drawing.Point(5, 23)
        Me.llblIR0218B.Name = "llblIR0218B"
        Me.llblIR0218B.Size = New System.Drawing.Size(165, 13)
        Me.llblIR0218B.TabIndex = 99
        Me.llblIR0218B.Text = "データを準備済みですか？"
        '
        'lblIR0218A
        '
        Me.lblIR0218A.AutoSize = True
        Me.lblIR0218A.CausesValidation = False
        Me.lblIR0218A.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0218A.Location = New System.Drawing.Point(5, 4)
        Me.lblIR0218A.Name = "lblIR0218A"
        Me.lblIR0218A.Size = New System.Drawing.Size(133, 13)
        Me.lblIR0218A.TabIndex = 99
        Me.lblIR0218A.Text = "会計事務所が御社の"
        '
        'txtEuKokyakuCd
        '
        Me.txtEuKokyakuCd.Enabled = False
        Me.txtEuKokyakuCd.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtEuKokyakuCd.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtEuKokyakuCd.Location = New System.Drawing.Point(96, 73)
        Me.txtEuKokyakuCd.MaxLength = 8
        Me.txtEuKokyakuCd.Name = "txtEuKokyakuCd"
        Me.txtEuKokyakuCd.Size = New System.Drawing.Size(70, 20)
        Me.txtEuKokyakuCd.TabIndex = 32
        Me.txtEuKokyakuCd.Text = "12345678"
        '
        'lblIR0221
        '
        Me.lblIR0221.AutoSize = True
        Me.lblIR0221.CausesValidation = False
        Me.lblIR0221.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0221.Location = New System.Drawing.Point(23, 76)
        Me.lblIR0221.Name = "lblIR0221"
        Me.lblIR0221.Size = New System.Drawing.Size(69, 13)
        Me.lblIR0221.TabIndex = 99
        Me.lblIR0221.Text = "顧客コード"
        '
        'optNotPrepared
        '
        Me.optNotPrepared.AutoSize = True
        Me.optNotPrepared.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optNotPrepared.Location = New System.Drawing.Point(7, 116)
        Me.optNotPrepared.Name = "optNotPrepared"
        Me.optNotPrepared.Size = New System.Drawing.Size(140, 17)
        Me.optNotPrepared.TabIndex = 33
        Me.optNotPrepared.TabStop = True
        Me.optNotPrepared.Text = "準備されていない。"
        Me.optNotPrepared.UseVisualStyleBackColor = True
        '
        'optPrepared
        '
        Me.optPrepared.AutoSize = True
        Me.optPrepared.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optPrepared.Location = New System.Drawing.Point(7, 49)
        Me.optPrepared.Name = "optPrepared"
        Me.optPrepared.Size = New System.Drawing.Size(129, 17)
        Me.optPrepared.TabIndex = 31
        Me.optPrepared.TabStop = True
        Me.optPrepared.Text = "準備済みである。"
        Me.optPrepared.UseVisualStyleBackColor = True
        '
        'txtFaxNumber
        '
        Me.txtFaxNumber.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtFaxNumber.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtFaxNumber.Location = New System.Drawing.Point(204, 368)
        Me.txtFaxNumber.MaxLength = 16
        Me.txtFaxNumber.Name = "txtFaxNumber"
        Me.txtFaxNumber.Size = New System.Drawing.Size(138, 22)
        Me.txtFaxNumber.TabIndex = 29
        Me.txtFaxNumber.Text = "1111-2222-3333xx"
        '
        'txtTelNumber
        '
        Me.txtTelNumber.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTelNumber.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTelNumber.Location = New System.Drawing.Point(204, 336)
        Me.txtTelNumber.MaxLength = 16
        Me.txtTelNumber.Name = "txtTelNumber"
        Me.txtTelNumber.Size = New System.Drawing.Size(138, 22)
        Me.txtTelNumber.TabIndex = 28
        Me.txtTelNumber.Text = "1111-2222-3333xx"
        '
        'txtAddress2Kana
        '
        Me.txtAddress2Kana.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress2Kana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtAddress2Kana.Location = New System.Drawing.Point(204, 304)
        Me.txtAddress2Kana.MaxLength = 100
        Me.txtAddress2Kana.Name = "txtAddress2Kana"
        Me.txtAddress2Kana.Size = New System.Drawing.Size(508, 22)
        Me.txtAddress2Kana.TabIndex = 27
        Me.txtAddress2Kana.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtAddress1Kana
        '
        Me.txtAddress1Kana.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress1Kana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtAddress1Kana.Location = New System.Drawing.Point(204, 272)
        Me.txtAddress1Kana.MaxLength = 100
        Me.txtAddress1Kana.Name = "txtAddress1Kana"
        Me.txtAddress1Kana.Size = New System.Drawing.Size(508, 22)
        Me.txtAddress1Kana.TabIndex = 26
        Me.txtAddress1Kana.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtAddress2Kanji
        '
        Me.txtAddress2Kanji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress2Kanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtAddress2Kanji.Location = New System.Drawing.Point(204, 240)
        Me.txtAddress2Kanji.MaxLength = 50
        Me.txtAddress2Kanji.Name = "txtAddress2Kanji"
        Me.txtAddress2Kanji.Size = New System.Drawing.Size(508, 22)
        Me.txtAddress2Kanji.TabIndex = 25
        Me.txtAddress2Kanji.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtAddress1Kanji
        '
        Me.txtAddress1Kanji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAddress1Kanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtAddress1Kanji.Location = New System.Drawing.Point(204, 208)
        Me.txtAddress1Kanji.MaxLength = 50
        Me.txtAddress1Kanji.Name = "txtAddress1Kanji"
        Me.txtAddress1Kanji.Size = New System.Drawing.Size(508, 22)
        Me.txtAddress1Kanji.TabIndex = 24
        Me.txtAddress1Kanji.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtDaihyouShimeiKana
        '
        Me.txtDaihyouShimeiKana.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDaihyouShimeiKana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtDaihyouShimeiKana.Location = New System.Drawing.Point(204, 144)
        Me.txtDaihyouShimeiKana.MaxLength = 40
        Me.txtDaihyouShimeiKana.Name = "txtDaihyouShimeiKana"
        Me.txtDaihyouShimeiKana.Size = New System.Drawing.Size(167, 22)
        Me.txtDaihyouShimeiKana.TabIndex = 21
        Me.txtDaihyouShimeiKana.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtDaihyouShimeiKanji
        '
        Me.txtDaihyouShimeiKanji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDaihyouShimeiKanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtDaihyouShimeiKanji.Location = New System.Drawing.Point(204, 112)
        Me.txtDaihyouShimeiKanji.MaxLength = 20
        Me.txtDaihyouShimeiKanji.Name = "txtDaihyouShimeiKanji"
        Me.txtDaihyouShimeiKanji.Size = New System.Drawing.Size(167, 22)
        Me.txtDaihyouShimeiKanji.TabIndex = 20
        Me.txtDaihyouShimeiKanji.Text = "１２３４５６７８９０１２３４５６７８９０"
        '
        'txtKaishameiKana
        '
        Me.txtKaishameiKana.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKaishameiKana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtKaishameiKana.Location = New System.Drawing.Point(204, 80)
        Me.txtKaishameiKana.MaxLength = 60
        Me.txtKaishameiKana.Name = "txtKaishameiKana"
        Me.txtKaishameiKana.Size = New System.Drawing.Size(610, 22)
        Me.txtKaishameiKana.TabIndex = 19
        Me.txtKaishameiKana.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtKaishameiKanji
        '
        Me.txtKaishameiKanji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtKaishameiKanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKaishameiKanji.Location = New System.Drawing.Point(204, 48)
        Me.txtKaishameiKanji.MaxLength = 30
        Me.txtKaishameiKanji.Name = "txtKaishameiKanji"
        Me.txtKaishameiKanji.Size = New System.Drawing.Size(310, 22)
        Me.txtKaishameiKanji.TabIndex = 18
        Me.txtKaishameiKanji.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'lblIR0216A
        '
        Me.lblIR0216A.AutoSize = True
        Me.lblIR0216A.CausesValidation = False
        Me.lblIR0216A.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0216A.Location = New System.Drawing.Point(344, 339)
        Me.lblIR0216A.Name = "lblIR0216A"
        Me.lblIR0216A.Size = New System.Drawing.Size(382, 15)
        Me.lblIR0216A.TabIndex = 99
        Me.lblIR0216A.Text = "※電話番号とFAX番号は市外局番から入力して下さい。"
        '
        'lblIR0213
        '
        Me.lblIR0213.AutoSize = True
        Me.lblIR0213.CausesValidation = False
        Me.lblIR0213.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0213.Location = New System.Drawing.Point(334, 179)
        Me.lblIR0213.Name = "lblIR0213"
        Me.lblIR0213.Size = New System.Drawing.Size(472, 15)
        Me.lblIR0213.TabIndex = 99
        Me.lblIR0213.Text = "(半角数字で入力して下さい。区切りに必ずハイフンを入力して下さい)"
        '
        'lblIR0211
        '
        Me.lblIR0211.AutoSize = True
        Me.lblIR0211.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0211.Location = New System.Drawing.Point(452, 84)
        Me.lblIR0211.Name = "lblIR0211"
        Me.lblIR0211.Size = New System.Drawing.Size(196, 15)
        Me.lblIR0211.TabIndex = 11
        Me.lblIR0211.Text = "(全角カナで入力して下さい)"
        '
        'lblIR0209
        '
        Me.lblIR0209.AutoSize = True
        Me.lblIR0209.CausesValidation = False
        Me.lblIR0209.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0209.Location = New System.Drawing.Point(8, 371)
        Me.lblIR0209.Name = "lblIR0209"
        Me.lblIR0209.Size = New System.Drawing.Size(68, 15)
        Me.lblIR0209.TabIndex = 99
        Me.lblIR0209.Text = "FAX番号"
        '
        'lblIR0208
        '
        Me.lblIR0208.AutoSize = True
        Me.lblIR0208.CausesValidation = False
        Me.lblIR0208.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0208.Location = New System.Drawing.Point(8, 340)
        Me.lblIR0208.Name = "lblIR0208"
        Me.lblIR0208.Size = New System.Drawing.Size(71, 15)
        Me.lblIR0208.TabIndex = 99
        Me.lblIR0208.Text = "電話番号"
        '
        'lblIR0207
        '
        Me.lblIR0207.AutoSize = True
        Me.lblIR0207.CausesValidation = False
        Me.lblIR0207.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0207.Location = New System.Drawing.Point(8, 276)
        Me.lblIR0207.Name = "lblIR0207"
        Me.lblIR0207.Size = New System.Drawing.Size(92, 15)
        Me.lblIR0207.TabIndex = 99
        Me.lblIR0207.Text = "住所(ﾌﾘｶﾞﾅ)"
        '
        'lblIR0206
        '
        Me.lblIR0206.AutoSize = True
        Me.lblIR0206.CausesValidation = False
        Me.lblIR0206.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0206.Location = New System.Drawing.Point(8, 212)
        Me.lblIR0206.Name = "lblIR0206"
        Me.lblIR0206.Size = New System.Drawing.Size(83, 15)
        Me.lblIR0206.TabIndex = 99
        Me.lblIR0206.Text = "住所(漢字)"
        '
        'lblIR0205
        '
        Me.lblIR0205.AutoSize = True
        Me.lblIR0205.CausesValidation = False
        Me.lblIR0205.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0205.Location = New System.Drawing.Point(8, 180)
        Me.lblIR0205.Name = "lblIR0205"
        Me.lblIR0205.Size = New System.Drawing.Size(71, 15)
        Me.lblIR0205.TabIndex = 99
        Me.lblIR0205.Text = "郵便番号"
        '
        'lblIR0204
        '
        Me.lblIR0204.AutoSize = True
        Me.lblIR0204.CausesValidation = False
        Me.lblIR0204.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0204.Location = New System.Drawing.Point(8, 148)
        Me.lblIR0204.Name = "lblIR0204"
        Me.lblIR0204.Size = New System.Drawing.Size(140, 15)
        Me.lblIR0204.TabIndex = 99
        Me.lblIR0204.Text = "代表者氏名(ﾌﾘｶﾞﾅ)"
        '
        'lblIR0203
        '
        Me.lblIR0203.AutoSize = True
        Me.lblIR0203.CausesValidation = False
        Me.lblIR0203.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0203.Location = New System.Drawing.Point(8, 116)
        Me.lblIR0203.Name = "lblIR0203"
        Me.lblIR0203.Size = New System.Drawing.Size(131, 15)
        Me.lblIR0203.TabIndex = 99
        Me.lblIR0203.Text = "代表者氏名(漢字)"
        '
        'lblIR0202
        '
        Me.lblIR0202.AutoSize = True
        Me.lblIR0202.CausesValidation = False
        Me.lblIR0202.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0202.Location = New System.Drawing.Point(8, 84)
        Me.lblIR0202.Name = "lblIR0202"
        Me.lblIR0202.Size = New System.Drawing.Size(181, 15)
        Me.lblIR0202.TabIndex = 99
        Me.lblIR0202.Text = "会社名・事業所名(ﾌﾘｶﾞﾅ)"
        '
        'lblIR0201
        '
        Me.lblIR0201.AutoSize = True
        Me.lblIR0201.CausesValidation = False
        Me.lblIR0201.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0201.Location = New System.Drawing.Point(8, 52)
        Me.lblIR0201.Name = "lblIR0201"
        Me.lblIR0201.Size = New System.Drawing.Size(172, 15)
        Me.lblIR0201.TabIndex = 99
        Me.lblIR0201.Text = "会社名・事業所名(漢字)"
        '
        'lblIR0200
        '
        Me.lblIR0200.AutoSize = True
        Me.lblIR0200.CausesValidation = False
        Me.lblIR0200.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0200.Location = New System.Drawing.Point(8, 20)
        Me.lblIR0200.Name = "lblIR0200"
        Me.lblIR0200.Size = New System.Drawing.Size(241, 15)
        Me.lblIR0200.TabIndex = 99
        Me.lblIR0200.Text = "会社・事業所の情報を設定します。"
        '
        'tbpShiharaiJyouhouSetsumei
        '
        Me.tbpShiharaiJyouhouSetsumei.BackColor = System.Drawing.Color.Beige
        Me.tbpShiharaiJyouhouSetsumei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpShiharaiJyouhouSetsumei.CausesValidation = False
        Me.tbpShiharaiJyouhouSetsumei.Controls.Add(Me.txtShiharaiSetsumei)
        Me.tbpShiharaiJyouhouSetsumei.Controls.Add(Me.lbxCreditCardCompanies)
        Me.tbpShiharaiJyouhouSetsumei.Location = New System.Drawing.Point(4, 5)
        Me.tbpShiharaiJyouhouSetsumei.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpShiharaiJyouhouSetsumei.Name = "tbpShiharaiJyouhouSetsumei"
        Me.tbpShiharaiJyouhouSetsumei.Size = New System.Drawing.Size(1010, 449)
        Me.tbpShiharaiJyouhouSetsumei.TabIndex = 3
        Me.tbpShiharaiJyouhouSetsumei.Text = "お支払い設定（説明）"
        '
        'txtShiharaiSetsumei
        '
        Me.txtShiharaiSetsumei.BackColor = System.Drawing.Color.White
        Me.txtShiharaiSetsumei.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShiharaiSetsumei.Location = New System.Drawing.Point(53, 24)
        Me.txtShiharaiSetsumei.Multiline = True
        Me.txtShiharaiSetsumei.Name = "txtShiharaiSetsumei"
        Me.txtShiharaiSetsumei.ReadOnly = True
        Me.txtShiharaiSetsumei.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtShiharaiSetsumei.Size = New System.Drawing.Size(900, 256)
        Me.txtShiharaiSetsumei.TabIndex = 0
        Me.txtShiharaiSetsumei.TabStop = False
        Me.txtShiharaiSetsumei.Text = "料金説明、クレジットカード一覧などに関する文章を表示する。"
        '
        'lbxCreditCardCompanies
        '
        Me.lbxCreditCardCompanies.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbxCreditCardCompanies.FormattingEnabled = True
        Me.lbxCreditCardCompanies.ItemHeight = 15
        Me.lbxCreditCardCompanies.Items.AddRange(New Object() {"VISA", "JCB", "CoDen"})
        Me.lbxCreditCardCompanies.Location = New System.Drawing.Point(375, 320)
        Me.lbxCreditCardCompanies.Name = "lbxCreditCardCompanies"
        Me.lbxCreditCardCompanies.Size = New System.Drawing.Size(256, 94)
        Me.lbxCreditCardCompanies.TabIndex = 1
        '
        'tbpCardJyouhouTouroku
        '
        Me.tbpCardJyouhouTouroku.BackColor = System.Drawing.Color.Beige
        Me.tbpCardJyouhouTouroku.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpCardJyouhouTouroku.CausesValidation = False
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.txtCardMeigi)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.cmbYuukouKigenMonth)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.cmbYuukouKigenYear)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.txtCardNumber4)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.txtCardNumber3)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.txtCardNumber2)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.txtCardNumber1)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0412)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0414)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0413)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0411)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0410)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0409)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0408)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0407)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0406)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0405)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0403)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0402)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0401)
        Me.tbpCardJyouhouTouroku.Controls.Add(Me.lblIR0400)
        Me.tbpCardJyouhouTouroku.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpCardJyouhouTouroku.Location = New System.Drawing.Point(4, 5)
        Me.tbpCardJyouhouTouroku.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpCardJyouhouTouroku.Name = "tbpCardJyouhouTouroku"
        Me.tbpCardJyouhouTouroku.Size = New System.Drawing.Size(1010, 449)
        Me.tbpCardJyouhouTouroku.TabIndex = 4
        Me.tbpCardJyouhouTouroku.Text = "お支払い設定（カード情報入力）"
        '
        'txtCardMeigi
        '
        Me.txtCardMeigi.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCardMeigi.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCardMeigi.Location = New System.Drawing.Point(161, 192)
        Me.txtCardMeigi.MaxLength = 40
        Me.txtCardMeigi.Name = "txtCardMeigi"
        Me.txtCardMeigi.Size = New System.Drawing.Size(400, 22)
        Me.txtCardMeigi.TabIndex = 7
        Me.txtCardMeigi.Text = "1234567890123456789012345678901234567890"
        '
        'cmbYuukouKigenMonth
        '
        Me.cmbYuukouKigenMonth.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbYuukouKigenMonth.FormatString = "G"
        Me.cmbYuukouKigenMonth.FormattingEnabled = True
        Me.cmbYuukouKigenMonth.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbYuukouKigenMonth.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cmbYuukouKigenMonth.Location = New System.Drawing.Point(248, 121)
        Me.cmbYuukouKigenMonth.MaxDropDownItems = 12
        Me.cmbYuukouKigenMonth.MaxLength = 2
        Me.cmbYuukouKigenMonth.Name = "cmbYuukouKigenMonth"
        Me.cmbYuukouKigenMonth.Size = New System.Drawing.Size(60, 23)
        Me.cmbYuukouKigenMonth.TabIndex = 6
        Me.cmbYuukouKigenMonth.Text = "mm"
        '
        'cmbYuukouKigenYear
        '
        Me.cmbYuukouKigenYear.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbYuukouKigenYear.FormatString = "G"
        Me.cmbYuukouKigenYear.FormattingEnabled = True
        Me.cmbYuukouKigenYear.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbYuukouKigenYear.Location = New System.Drawing.Point(161, 121)
        Me.cmbYuukouKigenYear.MaxDropDownItems = 11
        Me.cmbYuukouKigenYear.MaxLength = 4
        Me.cmbYuukouKigenYear.Name = "cmbYuukouKigenYear"
        Me.cmbYuukouKigenYear.Size = New System.Drawing.Size(60, 23)
        Me.cmbYuukouKigenYear.TabIndex = 5
        Me.cmbYuukouKigenYear.Text = "2018"
        '
        'txtCardNumber4
        '
        Me.txtCardNumber4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCardNumber4.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCardNumber4.Location = New System.Drawing.Point(350, 51)
        Me.txtCardNumber4.MaxLength = 4
        Me.txtCardNumber4.Name = "txtCardNumber4"
        Me.txtCardNumber4.Size = New System.Drawing.Size(44, 22)
        Me.txtCardNumber4.TabIndex = 4
        Me.txtCardNumber4.Text = "1234"
        '
        'txtCardNumber3
        '
        Me.txtCardNumber3.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCardNumber3.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCardNumber3.Location = New System.Drawing.Point(287, 51)
        Me.txtCardNumber3.MaxLength = 4
        Me.txtCardNumber3.Name = "txtCardNumber3"
        Me.txtCardNumber3.Size = New System.Drawing.Size(44, 22)
        Me.txtCardNumber3.TabIndex = 3
        Me.txtCardNumber3.Text = "1234"
        '
        'txtCardNumber2
        '
        Me.txtCardNumber2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCardNumber2.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCardNumber2.Location = New System.Drawing.Point(224, 51)
        Me.txtCardNumber2.MaxLength = 4
        Me.txtCardNumber2.Name = "txtCardNumber2"
        Me.txtCardNumber2.Size = New System.Drawing.Size(44, 22)
        Me.txtCardNumber2.TabIndex = 2
        Me.txtCardNumber2.Text = "1234"
        '
        'txtCardNumber1
        '
        Me.txtCardNumber1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCardNumber1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtCardNumber1.Location = New System.Drawing.Point(161, 51)
        Me.txtCardNumber1.MaxLength = 4
        Me.txtCardNumber1.Name = "txtCardNumber1"
        Me.txtCardNumber1.Size = New System.Drawing.Size(44, 22)
        Me.txtCardNumber1.TabIndex = 1
        Me.txtCardNumber1.Text = "1234"
        '
        'lblIR0412
        '
        Me.lblIR0412.AutoSize = True
        Me.lblIR0412.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0412.Location = New System.Drawing.Point(173, 162)
        Me.lblIR0412.Name = "lblIR0412"
        Me.lblIR0412.Size = New System.Drawing.Size(372, 15)
        Me.lblIR0412.TabIndex = 6
        Me.lblIR0412.Text = "例： 10/12 の場合、2012 年 10 月 と入力して下さい"
        '
        'lblIR0414
        '
        Me.lblIR0414.AutoSize = True
        Me.lblIR0414.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0414.Location = New System.Drawing.Point(173, 249)
        Me.lblIR0414.Name = "lblIR0414"
        Me.lblIR0414.Size = New System.Drawing.Size(142, 15)
        Me.lblIR0414.TabIndex = 6
        Me.lblIR0414.Text = "例： TARO SUZUKI"
        '
        'lblIR0413
        '
        Me.lblIR0413.AutoSize = True
        Me.lblIR0413.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0413.Location = New System.Drawing.Point(173, 230)
        Me.lblIR0413.Name = "lblIR0413"
        Me.lblIR0413.Size = New System.Drawing.Size(322, 15)
        Me.lblIR0413.TabIndex = 6
        Me.lblIR0413.Text = "カードに記載されているとおりに入力して下さい"
        '
        'lblIR0411
        '
        Me.lblIR0411.AutoSize = True
        Me.lblIR0411.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0411.Location = New System.Drawing.Point(342, 125)
        Me.lblIR0411.Name = "lblIR0411"
        Me.lblIR0411.Size = New System.Drawing.Size(325, 15)
        Me.lblIR0411.TabIndex = 6
        Me.lblIR0411.Text = "(有効期限の「年」は西暦４桁で入力して下さい)"
        '
        'lblIR0410
        '
        Me.lblIR0410.AutoSize = True
        Me.lblIR0410.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0410.Location = New System.Drawing.Point(310, 125)
        Me.lblIR0410.Name = "lblIR0410"
        Me.lblIR0410.Size = New System.Drawing.Size(23, 15)
        Me.lblIR0410.TabIndex = 6
        Me.lblIR0410.Text = "月"
        '
        'lblIR0409
        '
        Me.lblIR0409.AutoSize = True
        Me.lblIR0409.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0409.Location = New System.Drawing.Point(222, 125)
        Me.lblIR0409.Name = "lblIR0409"
        Me.lblIR0409.Size = New System.Drawing.Size(23, 15)
        Me.lblIR0409.TabIndex = 6
        Me.lblIR0409.Text = "年"
        '
        'lblIR0408
        '
        Me.lblIR0408.AutoSize = True
        Me.lblIR0408.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0408.Location = New System.Drawing.Point(173, 90)
        Me.lblIR0408.Name = "lblIR0408"
        Me.lblIR0408.Size = New System.Drawing.Size(634, 15)
        Me.lblIR0408.TabIndex = 5
        Me.lblIR0408.Text = "例： カード番号 1111 0000 2222 1122 の場合、1111-0000-2222-1122 と入力して下さい"
        '
        'lblIR0407
        '
        Me.lblIR0407.AutoSize = True
        Me.lblIR0407.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0407.Location = New System.Drawing.Point(330, 55)
        Me.lblIR0407.Name = "lblIR0407"
        Me.lblIR0407.Size = New System.Drawing.Size(23, 15)
        Me.lblIR0407.TabIndex = 4
        Me.lblIR0407.Text = "－"
        '
        'lblIR0406
        '
        Me.lblIR0406.AutoSize = True
        Me.lblIR0406.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0406.Location = New System.Drawing.Point(267, 55)
        Me.lblIR0406.Name = "lblIR0406"
        Me.lblIR0406.Size = New System.Drawing.Size(23, 15)
        Me.lblIR0406.TabIndex = 4
        Me.lblIR0406.Text = "－"
        '
        'lblIR0405
        '
        Me.lblIR0405.AutoSize = True
        Me.lblIR0405.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0405.Location = New System.Drawing.Point(204, 55)
        Me.lblIR0405.Name = "lblIR0405"
        Me.lblIR0405.Size = New System.Drawing.Size(23, 15)
        Me.lblIR0405.TabIndex = 4
        Me.lblIR0405.Text = "－"
        '
        'lblIR0403
        '
        Me.lblIR0403.AutoSize = True
        Me.lblIR0403.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0403.Location = New System.Drawing.Point(8, 196)
        Me.lblIR0403.Name = "lblIR0403"
        Me.lblIR0403.Size = New System.Drawing.Size(151, 15)
        Me.lblIR0403.TabIndex = 3
        Me.lblIR0403.Text = "カード名義(ローマ字)"
        '
        'lblIR0402
        '
        Me.lblIR0402.AutoSize = True
        Me.lblIR0402.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0402.Location = New System.Drawing.Point(8, 125)
        Me.lblIR0402.Name = "lblIR0402"
        Me.lblIR0402.Size = New System.Drawing.Size(71, 15)
        Me.lblIR0402.TabIndex = 2
        Me.lblIR0402.Text = "有効期限"
        '
        'lblIR0401
        '
        Me.lblIR0401.AutoSize = True
        Me.lblIR0401.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0401.Location = New System.Drawing.Point(8, 56)
        Me.lblIR0401.Name = "lblIR0401"
        Me.lblIR0401.Size = New System.Drawing.Size(79, 15)
        Me.lblIR0401.TabIndex = 1
        Me.lblIR0401.Text = "カード番号"
        '
        'lblIR0400
        '
        Me.lblIR0400.AutoSize = True
        Me.lblIR0400.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0400.Location = New System.Drawing.Point(8, 20)
        Me.lblIR0400.Name = "lblIR0400"
        Me.lblIR0400.Size = New System.Drawing.Size(598, 15)
        Me.lblIR0400.TabIndex = 0
        Me.lblIR0400.Text = "クレジットカードの番号・有効期限・所有者氏名 (カード記載のとおり) を入力して下さい。"
        '
        'tbpSystemKanrishaTouroku
        '
        Me.tbpSystemKanrishaTouroku.BackColor = System.Drawing.Color.Beige
        Me.tbpSystemKanrishaTouroku.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpSystemKanrishaTouroku.CausesValidation = False
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0502B)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.txtPasswordCheck)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.txtPassword)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.txtShimeiKana)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.txtShimeiKanji)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.btnUserIdCheck)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.txtUserId)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0510)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0511)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0509)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0508)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0507)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0506)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0505)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0504)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0503)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0502A)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0501)
        Me.tbpSystemKanrishaTouroku.Controls.Add(Me.lblIR0500)
        Me.tbpSystemKanrishaTouroku.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tbpSystemKanrishaTouroku.Location = New System.Drawing.Point(4, 5)
        Me.tbpSystemKanrishaTouroku.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpSystemKanrishaTouroku.Name = "tbpSystemKanrishaTouroku"
        Me.tbpSystemKanrishaTouroku.Size = New System.Drawing.Size(1010, 449)
        Me.tbpSystemKanrishaTouroku.TabIndex = 5
        Me.tbpSystemKanrishaTouroku.Text = "システム管理者情報登録"
        '
        'lblIR0502B
        '
        Me.lblIR0502B.AutoSize = True
        Me.lblIR0502B.CausesValidation = False
        Me.lblIR0502B.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0502B.Location = New System.Drawing.Point(305, 68)
        Me.lblIR0502B.Name = "lblIR0502B"
        Me.lblIR0502B.Size = New System.Drawing.Size(537, 15)
        Me.lblIR0502B.TabIndex = 99
        Me.lblIR0502B.Text = "※既に同じユーザーＩＤが使われている場合ご希望に添えない場合があります。"
        '
        'txtPasswordCheck
        '
        Me.txtPasswordCheck.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPasswordCheck.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPasswordCheck.Location = New System.Drawing.Point(141, 246)
        Me.txtPasswordCheck.MaxLength = 20
        Me.txtPasswordCheck.Name = "txtPasswordCheck"
        Me.txtPasswordCheck.Size = New System.Drawing.Size(169, 22)
        Me.txtPasswordCheck.TabIndex = 6
        Me.txtPasswordCheck.Text = "1234567890123456"
        Me.txtPasswordCheck.UseSystemPasswordChar = True
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(141, 208)
        Me.txtPassword.MaxLength = 20
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(169, 22)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.Text = "1234567890123456"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtShimeiKana
        '
        Me.txtShimeiKana.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShimeiKana.ImeMode = System.Windows.Forms.ImeMode.KatakanaHalf
        Me.txtShimeiKana.Location = New System.Drawing.Point(141, 169)
        Me.txtShimeiKana.MaxLength = 40
        Me.txtShimeiKana.Name = "txtShimeiKana"
        Me.txtShimeiKana.Size = New System.Drawing.Size(430, 22)
        Me.txtShimeiKana.TabIndex = 4
        Me.txtShimeiKana.Text = "１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０１２３４５６７８９０"
        '
        'txtShimeiKanji
        '
        Me.txtShimeiKanji.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtShimeiKanji.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtShimeiKanji.Location = New System.Drawing.Point(141, 130)
        Me.txtShimeiKanji.MaxLength = 20
        Me.txtShimeiKanji.Name = "txtShimeiKanji"
        Me.txtShimeiKanji.Size = New System.Drawing.Size(230, 22)
        Me.txtShimeiKanji.TabIndex = 3
        Me.txtShimeiKanji.Text = "１２３４５６７８９０１２３４５６７８９０"
        '
        'btnUserIdCheck
        '
        Me.btnUserIdCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(132, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(66, Byte), Integer))
        Me.btnUserIdCheck.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnUserIdCheck.ForeColor = System.Drawing.Color.White
        Me.btnUserIdCheck.Location = New System.Drawing.Point(141, 89)
        Me.btnUserIdCheck.Name = "btnUserIdCheck"
        Me.btnUserIdCheck.Size = New System.Drawing.Size(149, 23)
        Me.btnUserIdCheck.TabIndex = 2
        Me.btnUserIdCheck.Text = "ユーザーＩＤチェック"
        Me.btnUserIdCheck.UseVisualStyleBackColor = False
        '
        'txtUserId
        '
        Me.txtUserId.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUserId.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUserId.Location = New System.Drawing.Point(141, 48)
        Me.txtUserId.MaxLength = 16
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(149, 22)
        Me.txtUserId.TabIndex = 1
        Me.txtUserId.Text = "1234567890123456"
        '
        'lblIR0510
        '
        Me.lblIR0510.AutoSize = True
        Me.lblIR0510.CausesValidation = False
        Me.lblIR0510.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0510.Location = New System.Drawing.Point(8, 249)
        Me.lblIR0510.Name = "lblIR0510"
        Me.lblIR0510.Size = New System.Drawing.Size(128, 15)
        Me.lblIR0510.TabIndex = 99
        Me.lblIR0510.Text = "パスワードの確認"
        '
        'lblIR0511
        '
        Me.lblIR0511.AutoSize = True
        Me.lblIR0511.CausesValidation = False
        Me.lblIR0511.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0511.Location = New System.Drawing.Point(328, 249)
        Me.lblIR0511.Name = "lblIR0511"
        Me.lblIR0511.Size = New System.Drawing.Size(378, 15)
        Me.lblIR0511.TabIndex = 99
        Me.lblIR0511.Text = "パスワードに入力したものと同じものを入力して下さい。"
        '
        'lblIR0509
        '
        Me.lblIR0509.AutoSize = True
        Me.lblIR0509.CausesValidation = False
        Me.lblIR0509.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0509.Location = New System.Drawing.Point(326, 211)
        Me.lblIR0509.Name = "lblIR0509"
        Me.lblIR0509.Size = New System.Drawing.Size(272, 15)
        Me.lblIR0509.TabIndex = 99
        Me.lblIR0509.Text = "英数字記号８桁以上を入力して下さい。"
        '
        'lblIR0508
        '
        Me.lblIR0508.AutoSize = True
        Me.lblIR0508.CausesValidation = False
        Me.lblIR0508.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0508.Location = New System.Drawing.Point(8, 211)
        Me.lblIR0508.Name = "lblIR0508"
        Me.lblIR0508.Size = New System.Drawing.Size(80, 15)
        Me.lblIR0508.TabIndex = 99
        Me.lblIR0508.Text = "パスワード"
        '
        'lblIR0507
        '
        Me.lblIR0507.AutoSize = True
        Me.lblIR0507.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0507.Location = New System.Drawing.Point(592, 172)
        Me.lblIR0507.Name = "lblIR0507"
        Me.lblIR0507.Size = New System.Drawing.Size(114, 15)
        Me.lblIR0507.TabIndex = 99
        Me.lblIR0507.Text = "例： ｽｽﾞｷ　ﾀﾛｳ"
        '
        'lblIR0506
        '
        Me.lblIR0506.AutoSize = True
        Me.lblIR0506.CausesValidation = False
        Me.lblIR0506.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0506.Location = New System.Drawing.Point(8, 172)
        Me.lblIR0506.Name = "lblIR0506"
        Me.lblIR0506.Size = New System.Drawing.Size(92, 15)
        Me.lblIR0506.TabIndex = 99
        Me.lblIR0506.Text = "氏名(ﾌﾘｶﾞﾅ)"
        '
        'lblIR0505
        '
        Me.lblIR0505.AutoSize = True
        Me.lblIR0505.CausesValidation = False
        Me.lblIR0505.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0505.Location = New System.Drawing.Point(393, 133)
        Me.lblIR0505.Name = "lblIR0505"
        Me.lblIR0505.Size = New System.Drawing.Size(113, 15)
        Me.lblIR0505.TabIndex = 99
        Me.lblIR0505.Text = "例： 鈴木　太郎"
        '
        'lblIR0504
        '
        Me.lblIR0504.AutoSize = True
        Me.lblIR0504.CausesValidation = False
        Me.lblIR0504.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0504.Location = New System.Drawing.Point(8, 134)
        Me.lblIR0504.Name = "lblIR0504"
        Me.lblIR0504.Size = New System.Drawing.Size(83, 15)
        Me.lblIR0504.TabIndex = 99
        Me.lblIR0504.Text = "氏名(漢字)"
        '
        'lblIR0503
        '
        Me.lblIR0503.AutoSize = True
        Me.lblIR0503.CausesValidation = False
        Me.lblIR0503.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0503.Location = New System.Drawing.Point(305, 93)
        Me.lblIR0503.Name = "lblIR0503"
        Me.lblIR0503.Size = New System.Drawing.Size(377, 15)
        Me.lblIR0503.TabIndex = 99
        Me.lblIR0503.Text = "ご希望のユーザーＩＤが利用可能かチェックを行います。"
        '
        'lblIR0502A
        '
        Me.lblIR0502A.AutoSize = True
        Me.lblIR0502A.CausesValidation = False
        Me.lblIR0502A.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0502A.Location = New System.Drawing.Point(305, 51)
        Me.lblIR0502A.Name = "lblIR0502A"
        Me.lblIR0502A.Size = New System.Drawing.Size(374, 15)
        Me.lblIR0502A.TabIndex = 99
        Me.lblIR0502A.Text = "ご希望のユーザーＩＤを入力して下さい。(例： t_suzuki)"
        '
        'lblIR0501
        '
        Me.lblIR0501.AutoSize = True
        Me.lblIR0501.CausesValidation = False
        Me.lblIR0501.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0501.Location = New System.Drawing.Point(8, 52)
        Me.lblIR0501.Name = "lblIR0501"
        Me.lblIR0501.Size = New System.Drawing.Size(85, 15)
        Me.lblIR0501.TabIndex = 99
        Me.lblIR0501.Text = "ユーザーＩＤ"
        '
        'lblIR0500
        '
        Me.lblIR0500.AutoSize = True
        Me.lblIR0500.CausesValidation = False
        Me.lblIR0500.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblIR0500.Location = New System.Drawing.Point(8, 20)
        Me.lblIR0500.Name = "lblIR0500"
        Me.lblIR0500.Size = New System.Drawing.Size(461, 15)
        Me.lblIR0500.TabIndex = 99
        Me.lblIR0500.Text = "本システムをご利用頂く為に、システム管理者の情報を設定します。"
        '
        'tbpRiyouTetsuzukiShuuryou
        '
        Me.tbpRiyouTetsuzukiShuuryou.BackColor = System.Drawing.Color.Beige
        Me.tbpRiyouTetsuzukiShuuryou.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpRiyouTetsuzukiShuuryou.CausesValidation = False
        Me.tbpRiyouTetsuzukiShuuryou.Controls.Add(Me.txtTourokuKanryouMongon)
        Me.tbpRiyouTetsuzukiShuuryou.Controls.Add(Me.chkContinue)
        Me.tbpRiyouTetsuzukiShuuryou.Location = New System.Drawing.Point(4, 5)
        Me.tbpRiyouTetsuzukiShuuryou.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpRiyouTetsuzukiShuuryou.Name = "tbpRiyouTetsuzukiShuuryou"
        Me.tbpRiyouTetsuzukiShuuryou.Size = New System.Drawing.Size(1010, 449)
        Me.tbpRiyouTetsuzukiShuuryou.TabIndex = 6
        Me.tbpRiyouTetsuzukiShuuryou.Text = "ご利用手続き準備完了"
        '
        'txtTourokuKanryouMongon
        '
        Me.txtTourokuKanryouMongon.BackColor = System.Drawing.Color.White
        Me.txtTourokuKanryouMongon.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTourokuKanryouMongon.Location = New System.Drawing.Point(53, 28)
        Me.txtTourokuKanryouMongon.Multiline = True
        Me.txtTourokuKanryouMongon.Name = "txtTourokuKanryouMongon"
        Me.txtTourokuKanryouMongon.ReadOnly = True
        Me.txtTourokuKanryouMongon.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTourokuKanryouMongon.Size = New System.Drawing.Size(900, 384)
        Me.txtTourokuKanryouMongon.TabIndex = 0
        Me.txtTourokuKanryouMongon.TabStop = False
        Me.txtTourokuKanryouMongon.Text = "初期登録完了に関する文章を表示する。"
        '
        'chkContinue
        '
        Me.chkContinue.AutoSize = True
        Me.chkContinue.Checked = True
        Me.chkContinue.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkContinue.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkContinue.Location = New System.Drawing.Point(49, 421)
        Me.chkContinue.Name = "chkContinue"
        Me.chkContinue.Size = New System.Drawing.Size(230, 19)
        Me.chkContinue.TabIndex = 2
        Me.chkContinue.Text = "引き続きシステムを起動する。"
        Me.chkContinue.UseVisualStyleBackColor = True
        '
        'tbpDummy
        '
        Me.tbpDummy.BackColor = System.Drawing.Color.Beige
        Me.tbpDummy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpDummy.Location = New System.Drawing.Point(4, 5)
        Me.tbpDummy.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpDummy.Name = "tbpDummy"
        Me.tbpDummy.Size = New System.Drawing.Size(1010, 449)
        Me.tbpDummy.TabIndex = 7
        Me.tbpDummy.Text = "Dummy"
        '
        'tsBar
        '
        Me.tsBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbEsc, Me.tsbF8, Me.tsbF7, Me.tsbF1})
        Me.tsBar.Location = New System.Drawing.Point(0, 461)
        Me.tsBar.Name = "tsBar"
        Me.tsBar.ShowItemToolTips = False
        Me.tsBar.Size = New System.Drawing.Size(1018, 26)
        Me.tsBar.TabIndex = 100
        Me.tsBar.Text = "ToolStrip1"
        '
        'tsbEsc
        '
        Me.tsbEsc.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbEsc.AutoToolTip = False
        Me.tsbEsc.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbEsc.Image = My.Resources.Resources.esc_default
        Me.tsbEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbEsc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbEsc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEsc.Name = "tsbEsc"
        Me.tsbEsc.Size = New System.Drawing.Size(81, 23)
        Me.tsbEsc.Text = "終了"
        Me.tsbEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF8
        '
        Me.tsbF8.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbF8.AutoToolTip = False
        Me.tsbF8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbF8.Image = My.Resources.Resources.f8_default
        Me.tsbF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbF8.Name = "tsbF8"
        Me.tsbF8.Size = New System.Drawing.Size(79, 23)
        Me.tsbF8.Text = "次へ"
        Me.tsbF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF7
        '
        Me.tsbF7.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbF7.AutoToolTip = False
        Me.tsbF7.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbF7.Image = My.Resources.Resources.f7_default
        Me.tsbF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbF7.Name = "tsbF7"
        Me.tsbF7.Size = New System.Drawing.Size(78, 23)
        Me.tsbF7.Text = "戻る"
        Me.tsbF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF1
        '
        Me.tsbF1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbF1.AutoToolTip = False
        Me.tsbF1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbF1.Image = My.Resources.Resources.esc_default
        Me.tsbF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbF1.Name = "tsbF1"
        Me.tsbF1.Size = New System.Drawing.Size(86, 23)
        Me.tsbF1.Text = "ヘルプ"
        Me.tsbF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InitialRegister
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Beige
        Me.ClientSize = New System.Drawing.Size(1018, 487)
        Me.Controls.Add(Me.tsBar)
        Me.Controls.Add(Me.tabInitialRegister)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsAutoResize = False
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 512)
        Me.Name = "InitialRegister"
        Me.ShowInTaskbar = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = CS_APP_NAME
        Me.tabInitialRegister.ResumeLayout(False)
        Me.tbpPcLicenceIdTouroku.ResumeLayout(False)
        Me.tbpPcLicenceIdTouroku.PerformLayout()
        Me.tbpShohinSetsumei.ResumeLayout(False)
        Me.tbpShohinSetsumei.PerformLayout()
        Me.tbpKaishaTouroku.ResumeLayout(False)
        Me.tbpKaishaTouroku.PerformLayout()
        Me.pnlAOSupportMailAddress.ResumeLayout(False)
        Me.pnlAOSupportMailAddress.PerformLayout()
        Me.pnlEUDataPreparation.ResumeLayout(False)
        Me.pnlEUDataPreparation.PerformLayout()
        Me.tbpShiharaiJyouhouSetsumei.ResumeLayout(False)
        Me.tbpShiharaiJyouhouSetsumei.PerformLayout()
        Me.tbpCardJyouhouTouroku.ResumeLayout(False)
        Me.tbpCardJyouhouTouroku.PerformLayout()
        Me.tbpSystemKanrishaTouroku.ResumeLayout(False)
        Me.tbpSystemKanrishaTouroku.PerformLayout()
        Me.tbpRiyouTetsuzukiShuuryou.ResumeLayout(False)
        Me.tbpRiyouTetsuzukiShuuryou.PerformLayout()
        Me.tsBar.ResumeLayout(False)
        Me.tsBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
