Public Class frmdrive

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim sDrive As String = ChosenDrive()
        If sDrive.Length = 0 Then Exit Sub
        If My.Settings.UseVirusScanner And My.Settings.ScannerPath.Length > 0 Then
            ' The same command as a click on the scan balloon in frmmain.
            Shell(My.Settings.ScannerPath & " " & sDrive, AppWinStyle.NormalFocus)
            lblResult.Text = "Scan von " & sDrive & " gestartet."
        Else
            lblResult.Text = "Kein Virenscanner eingestellt (Einstellungen)."
        End If
    End Sub

End Class
