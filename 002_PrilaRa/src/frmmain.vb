''' <summary>
''' Runs as a hidden tray application. On load it fills in empty log and crash paths, calls
''' ReadConfig, logs the startup state, may call AutoRun(False) on a first run, hooks its window
''' handle and switches protection on. Menu items and tray events then toggle cProtect and DevNotify
''' or open other forms. Other code hands in a drive through ScanDrive and OnScan, and a later click
''' on the tray balloon starts the configured scanner on that drive. Timer1 calls ManageMemory on a
''' schedule, and any exception during load goes to HandleCrash, which closes the form so FormClosed
''' writes the session-end lines.
''' </summary>
Public Class frmmain

    ''' <summary>
    ''' Drive text stored through ScanDrive and appended to the scanner command line when the
    ''' balloon is clicked; it is reset to empty on load.
    ''' </summary>
    Private sDrive As String
    ''' <summary>
    ''' Set through OnScan; a balloon click only starts the scanner while this is True.
    ''' </summary>
    Private sOnScan As Boolean
    ''' <summary>
    ''' Timer ticks counted since the last scheduled ManageMemory call; cMin holds the same count in
    ''' minutes.
    ''' </summary>
    Private cTick As Integer
    Private cMin As Double

    ''' <summary>
    ''' Runs on every close, including the crash path through HandleCrash and the Quit menu, so the
    ''' session-end lines always follow what was logged before.
    ''' </summary>
    Private Sub frmmain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        jLog("XDefense is Shutting Down...", False)
        jLog("*******Session End********", False)
        jLog(" ", False)
    End Sub

    Private Sub frmmain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Visible = False
        Me.Hide()
        sOnScan = False
        sDrive = ""

        Try

            ' A second running instance stops at once with End, before any settings are changed or
            ' anything is logged.
            If App.PrevInstance Then
                End
            End If

            jLog("Loading Settings...", False)
            ' An empty path falls back to WinDrive() and is saved immediately, so later runs skip
            ' this step.
            If My.Settings.LogPath.Length = 0 Then
                My.Settings.LogPath = WinDrive()
                My.Settings.Save()
            End If

            If My.Settings.CrashPath.Length = 0 Then
                My.Settings.CrashPath = WinDrive()
                My.Settings.Save()
            End If


            ReadConfig()

            jLog("*******Session Begin********", False)
            jLog("First Run: " & FirstRun(), False)
            jLog("On Start Up: " & OnStart(), False)
            jLog("Autoplay: " & AutoPlay(), False)
            jLog("Admin Account: " & IsAdmin(), False)


            TrayClick = True

            StopAutorun()

            ' AutoRun(False) is reached only when FirstRun(), IsAdmin() and AutoPlay() are all
            ' True; a failure there is logged and loading continues instead of reaching the outer
            ' Catch.
            If FirstRun() Then
                If IsAdmin() Then
                    If AutoPlay() Then
                        Try
                            AutoRun(False)
                            jLog("Autoplay Disabled", False)
                        Catch
                            jLog("Error Occured: " & Err.Description, False)
                        End Try
                    End If
                End If
            End If

            jLog("Attaching to Windows System...", False)
            Hook.AssignHandle(Me.Handle) 'hook into the windows procedure so we can receive WM_DEVICECHANGES notification
            Tray.Icon = Me.Icon
            ' Protection starts on and device notification starts off. The icon, text and balloon
            ' set here match the checked branch of RealTimeProtectionToolStripMenuItem_Click.
            cProtect = True
            DevNotify = False
            Tray.Text = "Alvivik " & My.Application.Info.Version.ToString & vbCrLf & "Zustand: Läuft"

            MsgBalloon("Wechseldatenträgerschutz aktiviert", "Alvivik USB Shield Aktiviert", ToolTipIcon.Info)

            jLog("******APP STARTED SUCCESSFULLY******", False)
        Catch ex As Exception
            ' Any exception in the steps above hides the form and passes to HandleCrash, which
            ' closes it.
            Me.Hide()
            HandleCrash(Err, ex)
        End Try

    End Sub

    Private Sub QuitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        If MsgBox("Sind Sie sicher, dass Sie aufhören möchten?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Aufhören Alvivik") = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub ScanDriveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmdrive.Show()

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        frmoption.Show()
    End Sub

    Private Sub ImmunityToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        frmimmune.Show()
    End Sub

    Private Sub RealTimeProtectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RealTimeProtectionToolStripMenuItem.Click
        ' The checked branch restores the form's own icon and running text, and the unchecked
        ' branch shows frmimmune's icon and stopped text, so the tray shows the state of cProtect.
        If RealTimeProtectionToolStripMenuItem.Checked Then
            cProtect = True
            Tray.Icon = Me.Icon
            Tray.Text = "Alvivik " & My.Application.Info.Version.ToString & vbCrLf & "Zustand: Läuft"

            MsgBalloon("Wechseldatenträgerschutz aktiviert", "Alvivik USB Shield Aktiviert", ToolTipIcon.Info)
        Else
            cProtect = False
            Tray.Icon = frmimmune.Icon
            Tray.Text = "Alvivik " & My.Application.Info.Version.ToString & vbCrLf & "Status: Gestoppt"

            MsgBalloon("Wechseldatenträgerschutz deaktiviert", "Alvivik USB Shield Deaktiviert", ToolTipIcon.Warning)
        End If
    End Sub

    Private Sub Tray_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tray.BalloonTipClicked

        ' The scanner starts only if OnScan was set, UseVirusScanner is on and ScannerPath is not
        ' empty. sOnScan is cleared even when no scanner ran, so later clicks do nothing until
        ' OnScan is set again.
        If sOnScan Then
            If My.Settings.UseVirusScanner Then
                If My.Settings.ScannerPath.Length > 0 Then
                    ' The drive from ScanDrive is appended after one space.
                    Shell(My.Settings.ScannerPath & " " & sDrive, AppWinStyle.NormalFocus)
                End If
            End If
            sOnScan = False
        End If


    End Sub

    Private Sub Tray_BalloonTipClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tray.BalloonTipClosed
    End Sub

    Private Sub Tray_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tray.MouseDoubleClick


        ' Double-click opens the options form only while TrayClick is True, which load sets.
        If TrayClick Then
            frmoption.Show()
        End If
    End Sub

    Private Sub ScanDrivesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanDrivesToolStripMenuItem.Click
        frmdrive.Show()
    End Sub

    Private Sub EnableDeviceNotificationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnudev.Click
        DevNotify = mnudev.Checked
    End Sub

    Private Sub VaccinateDrivesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VaccinateDrivesToolStripMenuItem.Click
        frmimmune.Show()
    End Sub

    Private Sub UnhideFilesAndFoldersInADriveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnhideFilesAndFoldersInADriveToolStripMenuItem.Click
        frmunhide.Show()
    End Sub

    Public Sub HandleCrash(ByVal errInfo As ErrObject, ByVal ex As Exception)
        ' The full exception text is written before the form closes.
        jLog("Error Occured: " & ex.ToString(), True)
        Me.Close()
    End Sub

    Public Property ScanDrive() As String
        Get

        End Get
        Set(ByVal value As String)
            ' The value is only stored here; it is read when the tray balloon is clicked.
            sDrive = value
        End Set
    End Property

    Public Property OnScan() As Boolean
        Get

        End Get
        Set(ByVal value As Boolean)
            sOnScan = value
        End Set
    End Property

    ''' <summary>
    ''' Timer1 ticks every 1000 ms, so cTick counts seconds; with SchedMinutes = 5 the check
    ''' holds at cTick = 300. A value of 0 turns scheduled memory management off.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        cTick += 1
        ' cMin is recomputed from cTick on every tick, so 90 ticks give 1.5.
        cMin = cTick / 60

        If cMin >= My.Settings.SchedMinutes And My.Settings.SchedMinutes > 0 Then
            Console.WriteLine("Scheduled Memory Management Started")
            ManageMemory()
            ' Resetting the count makes the next run wait a full period again; while SchedMinutes
            ' is 0 the count is never reset.
            cTick = 0
        End If
    End Sub

    Private Sub WebsiteStripMenuItem_Click(sender As System.Object, e As System.EventArgs)

    End Sub
End Class
