Partial Class StartingCommunicator

    ''' <summary>
    ''' コンポーネントの設計時サポートに必要なメソッドです。
    ''' コード エディタを使用してこのメソッドの内容を変更しないでください。
    ''' </summary>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartingCommunicator))
        Me.SuspendLayout()
        '
        'StartingCommunicator
        '
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "StartingCommunicator"
        Me.ResumeLayout(False)

    End Sub

End Class
