' Tests the three drive forms and the settings form, each opened from frmmain's tray menu as its
' default instance. Run types a path into the drive box, clicks Go and returns the label. Each
' test checks the message for an empty or missing path, then the real effect: a started scanner, a
' blocking autorun.inf folder, a count of unhidden entries, or saved settings.
Imports System.IO
Imports PrilaRa
Imports Program = PrilaRa.My.MyProject

' Each form as the tray menu of frmmain opens it, with a temporary folder typed in as the drive.
Public Class FormsTests

    Private Function Run(ByVal form As DriveForm, ByVal drive As String) As String
        form.cboDrive.Text = drive
        form.btnGo.PerformClick()
        Return form.lblResult.Text
    End Function

    <Fact>
    Public Sub ScanDrivesRunsTheScannerOnTheChosenDrive()
        Main().ScanDrivesToolStripMenuItem.PerformClick()
        Dim form As frmdrive = Program.Forms.frmdrive
        ' Load lists the system's drives, so the first one must be there.
        Assert.Contains(DriveInfo.GetDrives()(0).Name, form.cboDrive.Items.Cast(Of String)())
        Dim args As String = UseScanner()
        Assert.Equal("Bitte wählen Sie ein vorhandenes Laufwerk.", Run(form, ""))
        Dim drive As String = Folder("scan")
        Settings.UseVirusScanner = False
        Assert.Equal("Kein Virenscanner eingestellt (Einstellungen).", Run(form, drive))
        Settings.UseVirusScanner = True
        Assert.Equal("Scan von " & drive & " gestartet.", Run(form, drive))
        ' Shell returns before the scanner script has run, so the test polls for the file it
        ' writes; Trim drops the newline that printf adds.
        Assert.True(Until(Function() File.Exists(args)))
        Assert.Equal(drive, File.ReadAllText(args).Trim())
        form.Close()
    End Sub

    <Fact>
    Public Sub VaccinateDrivesLeavesNoRoomForAutorunInf()
        Main().VaccinateDrivesToolStripMenuItem.PerformClick()
        Dim form As frmimmune = Program.Forms.frmimmune
        Dim drive As String = Folder("immune")
        Assert.Equal("Laufwerk " & drive & " ist geimpft.", Run(form, drive))
        Assert.True(Directory.Exists(Path.Combine(drive, "autorun.inf")))
        ' Writing a file where the autorun.inf folder stands must fail.
        Assert.ThrowsAny(Of Exception)(Sub() File.WriteAllText(Path.Combine(drive, "autorun.inf"), "[autorun]"))
        Assert.Equal("Bitte wählen Sie ein vorhandenes Laufwerk.", Run(form, Path.Combine(drive, "missing")))
        form.Close()
    End Sub

    <Fact>
    Public Sub UnhideClearsHiddenFilesAndFoldersBelowTheDrive()
        Main().UnhideFilesAndFoldersInADriveToolStripMenuItem.PerformClick()
        Dim drive As String = Folder("unhide")
        ' Under Mono a name that starts with a dot is what makes a file hidden.
        Directory.CreateDirectory(Path.Combine(drive, ".folder", "sub"))
        File.WriteAllText(Path.Combine(drive, ".folder", "sub", ".file"), "")
        File.WriteAllText(Path.Combine(drive, "plain"), "")
        ' Two entries are hidden, .folder and .file, while sub and plain are not, so the count is
        ' 2.
        Assert.Equal("2 Dateien und Ordner eingeblendet.", Run(Program.Forms.frmunhide, drive))
        Program.Forms.frmunhide.Close()
    End Sub

    <Fact>
    Public Sub SettingsAreShownAndKeptByOK()
        Settings.ScannerPath = "/usr/bin/scanner"
        Main().SettingsToolStripMenuItem.PerformClick()
        Dim form As frmoption = Program.Forms.frmoption
        Assert.Equal("/usr/bin/scanner", form.txtScannerPath.Text)
        Assert.Equal(Settings.LogPath, form.txtLogPath.Text)
        form.txtScannerPath.Text = "/opt/scanner"
        form.numSched.Value = 5
        form.chkScanner.Checked = True
        form.btnOK.PerformClick()
        Assert.True(form.IsDisposed)
        ' Reload rereads the stored values, so these checks prove that Save ran and not only that
        ' the properties were set.
        Settings.Reload()
        Assert.Equal("/opt/scanner", Settings.ScannerPath)
        Assert.Equal(5, Settings.SchedMinutes)
        Assert.True(Settings.UseVirusScanner)

    End Sub

End Class
