<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UTL3PM0301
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UTL3PM0301))
        Me.bgwUTL3PM03 = New System.ComponentModel.BackgroundWorker()
        Me.lblComment = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.LabelFilePerFile = New System.Windows.Forms.Label()
        Me.LabelPercent = New System.Windows.Forms.Label()
        Me.tsBottom = New System.Windows.Forms.ToolStrip()
        Me.tsbESC = New System.Windows.Forms.ToolStripButton()
        Me.tsBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'bgwUTL3PM03
        '
        Me.bgwUTL3PM03.WorkerReportsProgress = True
        Me.bgwUTL3PM03.WorkerSupportsCancellation = True
        '
        'lblComment
        '
        Me.lblComment.AutoSize = True
        Me.lblComment.Location = New System.Drawing.Point(30, 30)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(375, 12)
        Me.lblComment.TabIndex = 0
        Me.lblComment.Text = "CASH RADAR PBシステムを最新版に更新しています。しばらくお待ちください。"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(50, 70)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(400, 20)
        Me.ProgressBar1.TabIndex = 1
        '
        'LabelFilePerFile
        '
        Me.LabelFilePerFile.Location = New System.Drawing.Point(307, 95)
        Me.LabelFilePerFile.Name = "LabelFilePerFile"
        Me.LabelFilePerFile.Size = New System.Drawing.Size(142, 17)
        Me.LabelFilePerFile.TabIndex = 6
        Me.LabelFilePerFile.Text = "0KB / 0KB"
        Me.LabelFilePerFile.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelPercent
        '
        Me.LabelPercent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelPercent.Location = New System.Drawing.Point(412, 55)
        Me.LabelPercent.Name = "LabelPercent"
        Me.LabelPercent.Size = New System.Drawing.Size(38, 12)
        Me.LabelPercent.TabIndex = 5
        Me.LabelPercent.Text = "0%"
        Me.LabelPercent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tsBottom
        '
        Me.tsBottom.BackColor = System.Drawing.SystemColors.MenuBar
        Me.tsBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tsBottom.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tsBottom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbESC})
        Me.tsBottom.Location = New System.Drawing.Point(0, 139)
        Me.tsBottom.Name = "tsBottom"
        Me.tsBottom.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBottom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tsBottom.Size = New System.Drawing.Size(492, 26)
        Me.tsBottom.TabIndex = 21
        Me.tsBottom.Text = "ToolStrip1"
        '
        'tsbESC
        '
        Me.tsbESC.Image = My.Resources.Resources.esc_default
        Me.tsbESC.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbESC.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbESC.Name = "tsbESC"
        Me.tsbESC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tsbESC.Size = New System.Drawing.Size(112, 23)
        Me.tsbESC.Text = "キャンセル"
        Me.tsbESC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UTL3PM0301
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(492, 165)
        Me.ControlBox = False
        Me.Controls.Add(Me.tsBottom)
        Me.Controls.Add(Me.LabelFilePerFile)
        Me.Controls.Add(Me.LabelPercent)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblComment)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UTL3PM0301"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "プログラムメンテナンス更新"
        Me.tsBottom.ResumeLayout(False)
        Me.tsBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bgwUTL3PM03 As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelFilePerFile As System.Windows.Forms.Label
    Friend WithEvents LabelPercent As System.Windows.Forms.Label
    Friend WithEvents tsBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbESC As System.Windows.Forms.ToolStripButton
End Class
