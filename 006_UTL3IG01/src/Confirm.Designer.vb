<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Confirm
    Inherits System.Windows.Forms.Form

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Confirm))
        Me.txtInfo = New System.Windows.Forms.TextBox()
        Me.chkProcs = New System.Windows.Forms.CheckBox()
        Me.chkApps = New System.Windows.Forms.CheckBox()
        Me.chkEventLog = New System.Windows.Forms.CheckBox()
        Me.tsBottom = New System.Windows.Forms.ToolStrip()
        Me.tsbESC = New System.Windows.Forms.ToolStripButton()
        Me.tsbF8 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF7 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF1 = New System.Windows.Forms.ToolStripButton()
        Me.tsBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.SystemColors.Control
        Me.txtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInfo.Location = New System.Drawing.Point(19, 16)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.Size = New System.Drawing.Size(639, 305)
        Me.txtInfo.TabIndex = 0
        Me.txtInfo.TabStop = False
        Me.txtInfo.Text = resources.GetString("txtInfo.Text")
        '
        'chkProcs
        '
        Me.chkProcs.AutoSize = True
        Me.chkProcs.Location = New System.Drawing.Point(60, 219)
        Me.chkProcs.Name = "chkProcs"
        Me.chkProcs.Size = New System.Drawing.Size(15, 14)
        Me.chkProcs.TabIndex = 1
        Me.chkProcs.UseVisualStyleBackColor = True
        '
        'chkApps
        '
        Me.chkApps.AutoSize = True
        Me.chkApps.Location = New System.Drawing.Point(60, 255)
        Me.chkApps.Name = "chkApps"
        Me.chkApps.Size = New System.Drawing.Size(15, 14)
        Me.chkApps.TabIndex = 2
        Me.chkApps.UseVisualStyleBackColor = True
        '
        'chkEventLog
        '
        Me.chkEventLog.AutoSize = True
        Me.chkEventLog.Location = New System.Drawing.Point(60, 292)
        Me.chkEventLog.Name = "chkEventLog"
        Me.chkEventLog.Size = New System.Drawing.Size(15, 14)
        Me.chkEventLog.TabIndex = 3
        Me.chkEventLog.UseVisualStyleBackColor = True
        '
        'tsBottom
        '
        Me.tsBottom.BackColor = System.Drawing.SystemColors.MenuBar
        Me.tsBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsBottom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbESC, Me.tsbF8, Me.tsbF7, Me.tsbF1})
        Me.tsBottom.Location = New System.Drawing.Point(0, 364)
        Me.tsBottom.Name = "tsBottom"
        Me.tsBottom.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBottom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tsBottom.Size = New System.Drawing.Size(670, 27)
        Me.tsBottom.TabIndex = 20
        Me.tsBottom.Text = "ToolStrip1"
        '
        'tsbESC
        '
        Me.tsbESC.AutoSize = False
        Me.tsbESC.Image = My.Resources.Resources.esc_default
        Me.tsbESC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbESC.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbESC.Name = "tsbESC"
        Me.tsbESC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsbESC.Size = New System.Drawing.Size(80, 24)
        Me.tsbESC.Text = "終了"
        Me.tsbESC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF8
        '
        Me.tsbF8.AutoSize = False
        Me.tsbF8.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsbF8.Image = My.Resources.Resources.f8_default
        Me.tsbF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF8.Name = "tsbF8"
        Me.tsbF8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsbF8.Size = New System.Drawing.Size(80, 24)
        Me.tsbF8.Text = "送信"
        Me.tsbF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF7
        '
        Me.tsbF7.AutoSize = False
        Me.tsbF7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsbF7.Image = My.Resources.Resources.f7_default
        Me.tsbF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF7.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF7.Name = "tsbF7"
        Me.tsbF7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsbF7.Size = New System.Drawing.Size(130, 24)
        Me.tsbF7.Text = "送信内容を表示"
        Me.tsbF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsbF1
        '
        Me.tsbF1.AutoSize = False
        Me.tsbF1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsbF1.Image = My.Resources.Resources.f1_default
        Me.tsbF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbF1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbF1.Name = "tsbF1"
        Me.tsbF1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsbF1.Size = New System.Drawing.Size(80, 24)
        Me.tsbF1.Text = "ヘルプ"
        Me.tsbF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Confirm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 391)
        Me.Controls.Add(Me.tsBottom)
        Me.Controls.Add(Me.chkEventLog)
        Me.Controls.Add(Me.chkApps)
        Me.Controls.Add(Me.chkProcs)
        Me.Controls.Add(Me.txtInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Confirm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CASH RADAR PBシステム サポートツール"
        Me.tsBottom.ResumeLayout(False)
        Me.tsBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents chkProcs As System.Windows.Forms.CheckBox
    Friend WithEvents chkApps As System.Windows.Forms.CheckBox
    Friend WithEvents chkEventLog As System.Windows.Forms.CheckBox
    Friend WithEvents tsBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbF8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbESC As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF7 As System.Windows.Forms.ToolStripButton
End Class
