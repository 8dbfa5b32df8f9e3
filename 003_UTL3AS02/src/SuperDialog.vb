''' <summary>
''' Base dialog that opens centred on its parent, with no taskbar entry and no maximize or minimize
''' buttons.
''' </summary>
Public Class SuperDialog

    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.ShowInTaskbar = False
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
