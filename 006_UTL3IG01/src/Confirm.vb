''' <summary>
''' A form that lets the user pick which collected data (processes, applications, event log) is
''' included, then preview or send it. On load it sets the title, turns the checkboxes into ignore
''' flags and builds the work files. F7 rebuilds them and opens the work folder. F8 mails the zipped
''' work files and returns OK. Closing deletes the work files. switchWorkFileIgnore runs before
''' every build or send in this form, so the flags always match the current checkboxes.
''' </summary>
Public Class Confirm
    ''' <summary>
    ''' switchWorkFileIgnore メソッド
    ''' </summary>
    ''' <remarks>
    ''' CheckBoxがチェックされているもの全てを送信する。
    ''' </remarks>
    Private Sub switchWorkFileIgnore()
        ' Each ignore flag is the inverse of its checkbox. A checked box gives ignore False, so
        ' that data is not ignored.
        WorkFile.Procs.ignore = Not chkProcs.Checked
        WorkFile.Apps.ignore = Not chkApps.Checked
        WorkFile.EventLog.ignore = Not chkEventLog.Checked
    End Sub

    Private Sub Confirm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.Text = ConfigReader.getConfigStr("Shouhinmei") & " サポートツール"
            ' The flags are set before createWorkFiles so the first work files follow the
            ' checkboxes' initial states.
            switchWorkFileIgnore()
            createWorkFiles()
        Catch ex As Exception
            ' Errors are shown instead of rethrown, so the form still opens.
            showError(ex)
        End Try
    End Sub

    Private Sub Confirm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '------------------------------
        ' 前画面は隠す
        '------------------------------
        Readme.Visible = False
        Me.ShowInTaskbar = True
        '------------------------------
        ' 背景色
        '------------------------------
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
        txtInfo.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

        '------------------------------
        ' ツールバー
        '------------------------------
        tsBottom.ShowItemToolTips = False
        SuperForm.SetImage(Me.tsbESC, "ESC")
        SuperForm.SetImage(Me.tsbF1, "F1")
        SuperForm.SetImage(Me.tsbF7, "F7")
        SuperForm.SetImage(Me.tsbF8, "F8")

    End Sub

    Private Sub Confirm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Errors during cleanup are reported, not rethrown, so closing is never blocked.
            deleteWorkFiles()
        Catch ex As Exception
            showError(ex)
        End Try
    End Sub

    Private Sub tsbESC_Click(sender As Object, e As EventArgs) Handles tsbESC.Click
        Me.Close()
    End Sub

    Private Sub tsbF1_Click(sender As Object, e As EventArgs) Handles tsbF1.Click
        ShowDRANOLIXHelp()
    End Sub

    Private Sub tsbF7_Click(sender As Object, e As EventArgs) Handles tsbF7.Click
        Try
            ' Disabling the form stops repeated clicks or keys while the work runs. Finally
            ' restores the form and cursor even if a step fails.
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            LogInfo("「F7 : 送信内容表示」が選択されました。")

            '------------------------------
            ' 送信用ワークファイル・C:/UpLoad 再作成
            '------------------------------
            switchWorkFileIgnore()
            createWorkFiles()

            '------------------------------
            ' ワークフォルダを表示
            '------------------------------
            exploreWorkDir()

        Catch ex As Exception
            showError(ex)
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Sub

    Private Sub tsbF8_Click(sender As Object, e As EventArgs) Handles tsbF8.Click
        Try
            Me.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            LogInfo("「F8 : 送信」が選択されました。")

            '------------------------------
            ' 送信用ワークファイル・C:/UpLoad 再作成
            '------------------------------
            switchWorkFileIgnore()
            mailWorkZip(Me.Handle)

            ' This is reached only if mailWorkZip did not throw. On a form shown with ShowDialog,
            ' setting DialogResult also closes it, which then runs FormClosed cleanup.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            showError(ex)
        Finally
            Me.Cursor = Cursors.Default
            Me.Enabled = True
        End Try

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' keyData must match exactly, so combinations such as Shift+F7 fall through to the base
        ' class. PerformClick reuses the button handlers, so keys and clicks share one path.
        ' Returning True marks the key as handled.
        Select Case keyData
            Case Keys.Escape
                tsbESC.PerformClick()
                Return True
            Case Keys.F1
                tsbF1.PerformClick()
                Return True
            Case Keys.F7
                tsbF7.PerformClick()
                Return True
            Case Keys.F8
                tsbF8.PerformClick()
                Return True
        End Select

        ' Other keys are passed on to the base class.
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

End Class
