<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicationRecoverer
    Inherits SuperDialog

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicationRecoverer))
        Me.tabApplicationRecoverer = New System.Windows.Forms.TabControl()
        Me.tbpRecoverySetsumei = New System.Windows.Forms.TabPage()
        Me.txtRecoverySetsumei = New System.Windows.Forms.TextBox()
        Me.tbpRecoveryComplete = New System.Windows.Forms.TabPage()
        Me.lbxRecoveryFailureList = New System.Windows.Forms.ListBox()
        Me.lblAR0202 = New System.Windows.Forms.Label()
        Me.lblAR0201 = New System.Windows.Forms.Label()
        Me.tbpUninstallFailed = New System.Windows.Forms.TabPage()
        Me.lblAR0301B = New System.Windows.Forms.Label()
        Me.lbxUninstallFailureList = New System.Windows.Forms.ListBox()
        Me.lblAR0301A = New System.Windows.Forms.Label()
        Me.tbpResetPcLicenceIdFailed = New System.Windows.Forms.TabPage()
        Me.lblAR0401B = New System.Windows.Forms.Label()
        Me.txtResetPcLicenceIdFailed = New System.Windows.Forms.TextBox()
        Me.lblAR0402 = New System.Windows.Forms.Label()
        Me.lblAR0401A = New System.Windows.Forms.Label()
        Me.tbpDummy = New System.Windows.Forms.TabPage()
        Me.tsBar = New System.Windows.Forms.ToolStrip()
        Me.tsbEsc = New System.Windows.Forms.ToolStripButton()
        Me.tsbF8 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF1 = New System.Windows.Forms.ToolStripButton()
        Me.tabApplicationRecoverer.SuspendLayout()
        Me.tbpRecoverySetsumei.SuspendLayout()
        Me.tbpRecoveryComplete.SuspendLayout()
        Me.tbpUninstallFailed.SuspendLayout()
        Me.tbpResetPcLicenceIdFailed.SuspendLayout()
        Me.tsBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabApplicationRecoverer
        '
        Me.tabApplicationRecoverer.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tabApplicationRecoverer.Controls.Add(Me.tbpRecoverySetsumei)
        Me.tabApplicationRecoverer.Controls.Add(Me.tbpRecoveryComplete)
        Me.tabApplicationRecoverer.Controls.Add(Me.tbpUninstallFailed)
        Me.tabApplicationRecoverer.Controls.Add(Me.tbpResetPcLicenceIdFailed)
        Me.tabApplicationRecoverer.Controls.Add(Me.tbpDummy)
        Me.tabApplicationRecoverer.ItemSize = New System.Drawing.Size(0, 1)
        Me.tabApplicationRecoverer.Location = New System.Drawing.Point(0, 0)
        Me.tabApplicationRecoverer.Margin = New System.Windows.Forms.Padding(0)
        Me.tabApplicationRecoverer.Name = "tabApplicationRecoverer"
        Me.tabApplicationRecoverer.SelectedIndex = 0
        Me.tabApplicationRecoverer.Size = New System.Drawing.Size(794, 368)
        Me.tabApplicationRecoverer.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabApplicationRecoverer.TabIndex = 0
        '
        'tbpRecoverySetsumei
        '
        Me.tbpRecoverySetsumei.BackColor = System.Drawing.Color.Beige
        Me.tbpRecoverySetsumei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpRecoverySetsumei.Controls.Add(Me.txtRecoverySetsumei)
        Me.tbpRecoverySetsumei.Location = New System.Drawing.Point(4, 5)
        Me.tbpRecoverySetsumei.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpRecoverySetsumei.Name = "tbpRecoverySetsumei"
        Me.tbpRecoverySetsumei.Size = New System.Drawing.Size(786, 359)
        Me.tbpRecoverySetsumei.TabIndex = 0
        Me.tbpRecoverySetsumei.Text = "修復インストール：説明画面"
        '
        'txtRecoverySetsumei
        '
        Me.txtRecoverySetsumei.BackColor = System.Drawing.Color.White
        Me.txtRecoverySetsumei.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRecoverySetsumei.Location = New System.Drawing.Point(42, 28)
        Me.txtRecoverySetsumei.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRecoverySetsumei.Multiline = True
        Me.txtRecoverySetsumei.Name = "txtRecoverySetsumei"
        Me.txtRecoverySetsumei.ReadOnly = True
        Me.txtRecoverySetsumei.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRecoverySetsumei.Size = New System.Drawing.Size(700, 300)
        Me.txtRecoverySetsumei.TabIndex = 0
        Me.txtRecoverySetsumei.TabStop = False
        Me.txtRecoverySetsumei.Text = "修復インストールに関する文章を表示する。"
        '
        'tbpRecoveryComplete
        '
        Me.tbpRecoveryComplete.BackColor = System.Drawing.Color.Beige
        Me.tbpRecoveryComplete.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpRecoveryComplete.Controls.Add(Me.lbxRecoveryFailureList)
        Me.tbpRecoveryComplete.Controls.Add(Me.lblAR0202)
        Me.tbpRecoveryComplete.Controls.Add(Me.lblAR0201)
        Me.tbpRecoveryComplete.Location = New System.Drawing.Point(4, 5)
        Me.tbpRecoveryComplete.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpRecoveryComplete.Name = "tbpRecoveryComplete"
        Me.tbpRecoveryComplete.Size = New System.Drawing.Size(786, 359)
        Me.tbpRecoveryComplete.TabIndex = 1
        Me.tbpRecoveryComplete.Text = "修復インストール：完了・結果通知画面"
        '
        'lbxRecoveryFailureList
        '
        Me.lbxRecoveryFailureList.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbxRecoveryFailureList.FormattingEnabled = True
        Me.lbxRecoveryFailureList.HorizontalScrollbar = True
        Me.lbxRecoveryFailureList.ItemHeight = 15
        Me.lbxRecoveryFailureList.Items.AddRange(New Object() {"C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～"})
        Me.lbxRecoveryFailureList.Location = New System.Drawing.Point(42, 62)
        Me.lbxRecoveryFailureList.Margin = New System.Windows.Forms.Padding(0)
        Me.lbxRecoveryFailureList.MinimumSize = New System.Drawing.Size(700, 259)
        Me.lbxRecoveryFailureList.Name = "lbxRecoveryFailureList"
        Me.lbxRecoveryFailureList.ScrollAlwaysVisible = True
        Me.lbxRecoveryFailureList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxRecoveryFailureList.Size = New System.Drawing.Size(700, 259)
        Me.lbxRecoveryFailureList.TabIndex = 1
        Me.lbxRecoveryFailureList.TabStop = False
        '
        'lblAR0202
        '
        Me.lblAR0202.AutoSize = True
        Me.lblAR0202.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0202.Location = New System.Drawing.Point(47, 39)
        Me.lblAR0202.Name = "lblAR0202"
        Me.lblAR0202.Size = New System.Drawing.Size(474, 15)
        Me.lblAR0202.TabIndex = 2
        Me.lblAR0202.Text = "●以下のフォルダまたはファイルは削除することが出来ませんでした。"
        '
        'lblAR0201
        '
        Me.lblAR0201.AutoSize = True
        Me.lblAR0201.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0201.Location = New System.Drawing.Point(5, 17)
        Me.lblAR0201.Name = "lblAR0201"
        Me.lblAR0201.Size = New System.Drawing.Size(235, 15)
        Me.lblAR0201.TabIndex = 0
        Me.lblAR0201.Text = "修復インストールが完了しました。"
        '
        'tbpUninstallFailed
        '
        Me.tbpUninstallFailed.BackColor = System.Drawing.Color.Beige
        Me.tbpUninstallFailed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpUninstallFailed.Controls.Add(Me.lblAR0301B)
        Me.tbpUninstallFailed.Controls.Add(Me.lbxUninstallFailureList)
        Me.tbpUninstallFailed.Controls.Add(Me.lblAR0301A)
        Me.tbpUninstallFailed.Location = New System.Drawing.Point(4, 5)
        Me.tbpUninstallFailed.Name = "tbpUninstallFailed"
        Me.tbpUninstallFailed.Size = New System.Drawing.Size(786, 359)
        Me.tbpUninstallFailed.TabIndex = 2
        Me.tbpUninstallFailed.Text = "アンインストール：削除失敗通知画面"
        '
        'lblAR0301B
        '
        Me.lblAR0301B.AutoSize = True
        Me.lblAR0301B.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0301B.Location = New System.Drawing.Point(8, 40)
        Me.lblAR0301B.Name = "lblAR0301B"
        Me.lblAR0301B.Size = New System.Drawing.Size(458, 15)
        Me.lblAR0301B.TabIndex = 2
        Me.lblAR0301B.Text = "「続行」ボタンをクリックしてアンインストール処理を続行して下さい。"
        '
        'lbxUninstallFailureList
        '
        Me.lbxUninstallFailureList.BackColor = System.Drawing.SystemColors.Window
        Me.lbxUninstallFailureList.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbxUninstallFailureList.HorizontalScrollbar = True
        Me.lbxUninstallFailureList.ItemHeight = 15
        Me.lbxUninstallFailureList.Items.AddRange(New Object() {"C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～", "C:\Program Files\RENVOFEN\～"})
        Me.lbxUninstallFailureList.Location = New System.Drawing.Point(42, 62)
        Me.lbxUninstallFailureList.Margin = New System.Windows.Forms.Padding(0)
        Me.lbxUninstallFailureList.Name = "lbxUninstallFailureList"
        Me.lbxUninstallFailureList.ScrollAlwaysVisible = True
        Me.lbxUninstallFailureList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxUninstallFailureList.Size = New System.Drawing.Size(700, 259)
        Me.lbxUninstallFailureList.TabIndex = 1
        Me.lbxUninstallFailureList.TabStop = False
        '
        'lblAR0301A
        '
        Me.lblAR0301A.AutoSize = True
        Me.lblAR0301A.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0301A.Location = New System.Drawing.Point(8, 20)
        Me.lblAR0301A.Name = "lblAR0301A"
        Me.lblAR0301A.Size = New System.Drawing.Size(458, 15)
        Me.lblAR0301A.TabIndex = 0
        Me.lblAR0301A.Text = "以下のフォルダまたはファイルは削除することが出来ませんでした。"
        '
        'tbpResetPcLicenceIdFailed
        '
        Me.tbpResetPcLicenceIdFailed.BackColor = System.Drawing.Color.Beige
        Me.tbpResetPcLicenceIdFailed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tbpResetPcLicenceIdFailed.Controls.Add(Me.lblAR0401B)
        Me.tbpResetPcLicenceIdFailed.Controls.Add(Me.txtResetPcLicenceIdFailed)
        Me.tbpResetPcLicenceIdFailed.Controls.Add(Me.lblAR0402)
        Me.tbpResetPcLicenceIdFailed.Controls.Add(Me.lblAR0401A)
        Me.tbpResetPcLicenceIdFailed.Location = New System.Drawing.Point(4, 5)
        Me.tbpResetPcLicenceIdFailed.Name = "tbpResetPcLicenceIdFailed"
        Me.tbpResetPcLicenceIdFailed.Size = New System.Drawing.Size(786, 359)
        Me.tbpResetPcLicenceIdFailed.TabIndex = 3
        Me.tbpResetPcLicenceIdFailed.Text = "アンインストール：端末個別ライセンスIDリセット失敗通知画面"
        '
        'lblAR0401B
        '
        Me.lblAR0401B.AutoSize = True
        Me.lblAR0401B.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0401B.Location = New System.Drawing.Point(8, 37)
        Me.lblAR0401B.Name = "lblAR0401B"
        Me.lblAR0401B.Size = New System.Drawing.Size(458, 15)
        Me.lblAR0401B.TabIndex = 4
        Me.lblAR0401B.Text = "「続行」ボタンをクリックしてアンインストール処理を続行して下さい。"
        '
        'txtResetPcLicenceIdFailed
        '
        Me.txtResetPcLicenceIdFailed.BackColor = System.Drawing.Color.White
        Me.txtResetPcLicenceIdFailed.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtResetPcLicenceIdFailed.Location = New System.Drawing.Point(42, 78)
        Me.txtResetPcLicenceIdFailed.Margin = New System.Windows.Forms.Padding(0)
        Me.txtResetPcLicenceIdFailed.Multiline = True
        Me.txtResetPcLicenceIdFailed.Name = "txtResetPcLicenceIdFailed"
        Me.txtResetPcLicenceIdFailed.ReadOnly = True
        Me.txtResetPcLicenceIdFailed.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResetPcLicenceIdFailed.Size = New System.Drawing.Size(700, 250)
        Me.txtResetPcLicenceIdFailed.TabIndex = 3
        Me.txtResetPcLicenceIdFailed.TabStop = False
        '
        'lblAR0402
        '
        Me.lblAR0402.AutoSize = True
        Me.lblAR0402.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0402.Location = New System.Drawing.Point(50, 56)
        Me.lblAR0402.Name = "lblAR0402"
        Me.lblAR0402.Size = New System.Drawing.Size(373, 15)
        Me.lblAR0402.TabIndex = 2
        Me.lblAR0402.Text = "※以下をよく読み、サポートセンターへご連絡ください。"
        '
        'lblAR0401A
        '
        Me.lblAR0401A.AutoSize = True
        Me.lblAR0401A.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAR0401A.Location = New System.Drawing.Point(8, 18)
        Me.lblAR0401A.Name = "lblAR0401A"
        Me.lblAR0401A.Size = New System.Drawing.Size(333, 15)
        Me.lblAR0401A.TabIndex = 1
        Me.lblAR0401A.Text = "端末個別ライセンスIDのリセットに失敗しました。"
        '
        'tbpDummy
        '
        Me.tbpDummy.BackColor = System.Drawing.Color.Beige
        Me.tbpDummy.Location = New System.Drawing.Point(4, 5)
        Me.tbpDummy.Margin = New System.Windows.Forms.Padding(0)
        Me.tbpDummy.Name = "tbpDummy"
        Me.tbpDummy.Size = New System.Drawing.Size(786, 359)
        Me.tbpDummy.TabIndex = 4
        '
        'tsBar
        '
        Me.tsBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbEsc, Me.tsbF8, Me.tsbF1})
        Me.tsBar.Location = New System.Drawing.Point(0, 369)
        Me.tsBar.Name = "tsBar"
        Me.tsBar.ShowItemToolTips = False
        Me.tsBar.Size = New System.Drawing.Size(794, 26)
        Me.tsBar.TabIndex = 100
        '
        'tsbEsc
        '
        Me.tsbEsc.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbEsc.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbEsc.Image = My.Resources.Resources.esc_default
        Me.tsbEsc.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbEsc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEsc.Name = "tsbEsc"
        Me.tsbEsc.Size = New System.Drawing.Size(81, 23)
        Me.tsbEsc.Text = "終了"
        '
        'tsbF8
        '
        Me.tsbF8.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbF8.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbF8.Image = My.Resources.Resources.f8_default
        Me.tsbF8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbF8.Name = "tsbF8"
        Me.tsbF8.Size = New System.Drawing.Size(79, 23)
        Me.tsbF8.Text = "次へ"
        '
        'tsbF1
        '
        Me.tsbF1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbF1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbF1.Image = My.Resources.Resources.f1_default
        Me.tsbF1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbF1.Name = "tsbF1"
        Me.tsbF1.Size = New System.Drawing.Size(86, 23)
        Me.tsbF1.Text = "ヘルプ"
        '
        'ApplicationRecoverer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 395)
        Me.Controls.Add(Me.tsBar)
        Me.Controls.Add(Me.tabApplicationRecoverer)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(800, 420)
        Me.Name = "ApplicationRecoverer"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CASH RADAR PBシステム"
        Me.tabApplicationRecoverer.ResumeLayout(False)
        Me.tbpRecoverySetsumei.ResumeLayout(False)
        Me.tbpRecoverySetsumei.PerformLayout()
        Me.tbpRecoveryComplete.ResumeLayout(False)
        Me.tbpRecoveryComplete.PerformLayout()
        Me.tbpUninstallFailed.ResumeLayout(False)
        Me.tbpUninstallFailed.PerformLayout()
        Me.tbpResetPcLicenceIdFailed.ResumeLayout(False)
        Me.tbpResetPcLicenceIdFailed.PerformLayout()
        Me.tsBar.ResumeLayout(False)
        Me.tsBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabApplicationRecoverer As System.Windows.Forms.TabControl
    Friend WithEvents tbpRecoverySetsumei As System.Windows.Forms.TabPage
    Friend WithEvents tbpRecoveryComplete As System.Windows.Forms.TabPage
    Friend WithEvents tbpUninstallFailed As System.Windows.Forms.TabPage
    Friend WithEvents tbpResetPcLicenceIdFailed As System.Windows.Forms.TabPage
    Friend WithEvents txtRecoverySetsumei As System.Windows.Forms.TextBox
    Friend WithEvents lblAR0201 As System.Windows.Forms.Label
    Friend WithEvents lblAR0202 As System.Windows.Forms.Label
    Friend WithEvents lblAR0301A As System.Windows.Forms.Label
    Friend WithEvents lbxUninstallFailureList As System.Windows.Forms.ListBox
    Friend WithEvents lbxRecoveryFailureList As System.Windows.Forms.ListBox
    Friend WithEvents lblAR0401A As System.Windows.Forms.Label
    Friend WithEvents txtResetPcLicenceIdFailed As System.Windows.Forms.TextBox
    Friend WithEvents lblAR0402 As System.Windows.Forms.Label
    Friend WithEvents tbpDummy As System.Windows.Forms.TabPage
    Protected Friend WithEvents lblAR0401B As System.Windows.Forms.Label
    Friend WithEvents lblAR0301B As System.Windows.Forms.Label
    Friend WithEvents tsBar As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbF8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEsc As System.Windows.Forms.ToolStripButton
End Class
