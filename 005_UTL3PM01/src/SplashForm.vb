''' <summary>
''' Splash form whose load handler applies the shared background and foreground colours from
''' DisplaySettings.
''' </summary>
Public Class SplashForm
    '表示色
    Private Sub SplashForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '背景色を設定します
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
        Me.ForeColor = DisplaySettings.ColorIds.CLR_Frm1_All_Fore
    End Sub
End Class
