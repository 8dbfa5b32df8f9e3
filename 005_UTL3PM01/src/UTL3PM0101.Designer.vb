<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UTL3PM0101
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UTL3PM0101))
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tsBottom = New System.Windows.Forms.ToolStrip()
        Me.tsbESC = New System.Windows.Forms.ToolStripButton()
        Me.tsBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(30, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(279, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "最新モジュールリストの受信中です。しばらくお待ちください。"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(50, 70)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(400, 20)
        Me.ProgressBar1.TabIndex = 1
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
        Me.tsBottom.TabIndex = 20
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
        'UTL3PM0101
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(254, Byte), Integer), CType(CType(254, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(492, 165)
        Me.ControlBox = False
        Me.Controls.Add(Me.tsBottom)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UTL3PM0101"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CASH RADAR PBシステム プログラムメンテナンス"
        Me.tsBottom.ResumeLayout(False)
        Me.tsBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents tsBottom As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbESC As System.Windows.Forms.ToolStripButton

End Class
