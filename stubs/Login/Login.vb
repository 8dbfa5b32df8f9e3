' Stand-in for the suite's login program, which is not in the tree. UTL3PM01 starts it with no
' arguments (My.Settings.UTL3PM01_Login_Process, default "Login.exe" beside the exe) after the
' program maintenance. It only shows a window saying that it was started, and stays until closed.
Imports System.Windows.Forms

Module LoginStandIn

    <STAThread>
    Sub Main()
        Dim form As New Form With {.Text = "Login (stand-in)", .ClientSize = New Drawing.Size(360, 80),
                                   .StartPosition = FormStartPosition.CenterScreen}
        form.Controls.Add(New Label With {.Dock = DockStyle.Fill, .TextAlign = Drawing.ContentAlignment.MiddleCenter,
                                          .Text = "Login stand-in started " & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")})
        Application.Run(form)
    End Sub

End Module
