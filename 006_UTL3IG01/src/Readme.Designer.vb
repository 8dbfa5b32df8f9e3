<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Readme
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Readme))
        Me.tsBottom = New System.Windows.Forms.ToolStrip()
        Me.tsbESC = New System.Windows.Forms.ToolStripButton()
        Me.tsbF8 = New System.Windows.Forms.ToolStripButton()
        Me.tsbF1 = New System.Windows.Forms.ToolStripButton()
        Me.txtInfo = New System.Windows.Forms.RichTextBox()
        Me.tsBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsBottom
        '
        Me.tsBottom.BackColor = System.Drawing.SystemColors.MenuBar
        Me.tsBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsBottom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbESC, Me.tsbF8, Me.tsbF1})
        Me.tsBottom.Location = New System.Drawing.Point(0, 364)
        Me.tsBottom.Name = "tsBottom"
        Me.tsBottom.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBottom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tsBottom.Size = New System.Drawing.Size(670, 27)
        Me.tsBottom.TabIndex = 19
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
        Me.tsbF8.Text = "続行"
        Me.tsbF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'txtInfo
        '
        Me.txtInfo.BackColor = System.Drawing.SystemColors.Control
        Me.txtInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInfo.Location = New System.Drawing.Point(19, 16)
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.Size = New System.Drawing.Size(639, 305)
        Me.txtInfo.TabIndex = 20
        Me.txtInfo.TabStop = False
        Me.txtInfo.Text = ""
        '
        'Readme
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(670, 391)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.tsBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Readme"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CASH RADAR PBシステム サポートツール"
        Me.tsBottom.ResumeLayout(False)
        Me.tsBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbESC As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbF1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtInfo As System.Windows.Forms.RichTextBox
End Class
