<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressSearch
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
        Me.lblPostalCode = New System.Windows.Forms.Label()
        Me.lblPostalCodeValue = New System.Windows.Forms.Label()
        Me.lbxAddresses = New System.Windows.Forms.ListBox()
        Me.lblAddressKanji = New System.Windows.Forms.Label()
        Me.txtAddressKanji = New System.Windows.Forms.TextBox()
        Me.lblAddressKana = New System.Windows.Forms.Label()
        Me.txtAddressKana = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblPostalCode
        '
        Me.lblPostalCode.AutoSize = True
        Me.lblPostalCode.Location = New System.Drawing.Point(12, 15)
        Me.lblPostalCode.Name = "lblPostalCode"
        Me.lblPostalCode.Text = "郵便番号"
        '
        'lblPostalCodeValue
        '
        Me.lblPostalCodeValue.AutoSize = True
        Me.lblPostalCodeValue.Location = New System.Drawing.Point(100, 15)
        Me.lblPostalCodeValue.Name = "lblPostalCodeValue"
        '
        'lbxAddresses
        '
        Me.lbxAddresses.Location = New System.Drawing.Point(12, 36)
        Me.lbxAddresses.Name = "lbxAddresses"
        Me.lbxAddresses.Size = New System.Drawing.Size(376, 88)
        Me.lbxAddresses.TabIndex = 0
        '
        'lblAddressKanji
        '
        Me.lblAddressKanji.AutoSize = True
        Me.lblAddressKanji.Location = New System.Drawing.Point(12, 137)
        Me.lblAddressKanji.Name = "lblAddressKanji"
        Me.lblAddressKanji.Text = "住所(漢字)"
        '
        'txtAddressKanji
        '
        Me.txtAddressKanji.Location = New System.Drawing.Point(100, 134)
        Me.txtAddressKanji.Name = "txtAddressKanji"
        Me.txtAddressKanji.ReadOnly = True
        Me.txtAddressKanji.Size = New System.Drawing.Size(288, 19)
        Me.txtAddressKanji.TabStop = False
        '
        'lblAddressKana
        '
        Me.lblAddressKana.AutoSize = True
        Me.lblAddressKana.Location = New System.Drawing.Point(12, 164)
        Me.lblAddressKana.Name = "lblAddressKana"
        Me.lblAddressKana.Text = "住所(カナ)"
        '
        'txtAddressKana
        '
        Me.txtAddressKana.Location = New System.Drawing.Point(100, 161)
        Me.txtAddressKana.Name = "txtAddressKana"
        Me.txtAddressKana.ReadOnly = True
        Me.txtAddressKana.Size = New System.Drawing.Size(288, 19)
        Me.txtAddressKana.TabStop = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(232, 194)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "はい"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(313, 194)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "いいえ"
        '
        'AddressSearch
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(400, 229)
        Me.Controls.Add(Me.lblPostalCode)
        Me.Controls.Add(Me.lblPostalCodeValue)
        Me.Controls.Add(Me.lbxAddresses)
        Me.Controls.Add(Me.lblAddressKanji)
        Me.Controls.Add(Me.txtAddressKanji)
        Me.Controls.Add(Me.lblAddressKana)
        Me.Controls.Add(Me.txtAddressKana)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.IsAutoResize = False
        Me.Name = "AddressSearch"
        Me.Text = "住所検索"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblPostalCode As System.Windows.Forms.Label
    Friend WithEvents lblPostalCodeValue As System.Windows.Forms.Label
    Friend WithEvents lbxAddresses As System.Windows.Forms.ListBox
    Friend WithEvents lblAddressKanji As System.Windows.Forms.Label
    Friend WithEvents txtAddressKanji As System.Windows.Forms.TextBox
    Friend WithEvents lblAddressKana As System.Windows.Forms.Label
    Friend WithEvents txtAddressKana As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
