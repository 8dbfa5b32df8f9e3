''' <summary>処理中に表示するスプラッシュ画面のクラス</summary>
Partial Public Class SplashForm

    ''' <summary>
    ''' Uses the same background colour as the Readme screen, plus the shared foreground colour.
    ''' </summary>
    Private Sub SplashForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
        Me.ForeColor = DisplaySettings.ColorIds.CLR_Frm1_All_Fore
    End Sub

End Class
