''' <summary>
''' Edits the five settings: Load copies them into the controls, OK writes the controls back, saves
''' and closes, and Cancel closes without touching the settings, so any edits are dropped.
''' </summary>
Public Class frmoption

    Private Sub frmoption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtLogPath.Text = My.Settings.LogPath
        txtCrashPath.Text = My.Settings.CrashPath
        chkScanner.Checked = My.Settings.UseVirusScanner
        txtScannerPath.Text = My.Settings.ScannerPath
        ' The NumericUpDown throws if the saved minutes lie outside its Minimum and Maximum.
        numSched.Value = My.Settings.SchedMinutes
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        My.Settings.LogPath = txtLogPath.Text
        My.Settings.CrashPath = txtCrashPath.Text
        My.Settings.UseVirusScanner = chkScanner.Checked
        My.Settings.ScannerPath = txtScannerPath.Text
        My.Settings.SchedMinutes = CInt(numSched.Value)
        My.Settings.Save()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
