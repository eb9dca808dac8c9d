Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports PrilaRa
Imports Program = PrilaRa.My.MyProject

''' <summary>
''' Tests frmmain through its tray: the first start's log and saved paths, a second process,
''' quitting, crash logging, the protection switch, device messages and the memory timer. Device
''' messages are built by hand and sent to the window through Windows Forms internals. Balloon
''' clicks are raised by calling NotifyIcon's protected handler, and the timer's tick handler is
''' invoked directly while Console output is captured. Tests that switch protection or notices
''' switch them back, since later tests share the one frmmain.
''' </summary>
Public Class frmmainTests

    ' What Windows sends to the window when volume E: comes (&H8000) or goes (&H8004).
    Private Sub SendDeviceChange(ByVal eventType As Integer)
        ' Five Integers of four bytes each: size, device type, reserved, unit mask and flags.
        Dim volume As IntPtr = Marshal.AllocHGlobal(20)
        ' Device type 2 is DBT_DEVTYP_VOLUME, and a unit mask of 1 << 4 = 16 has bit 4 set, which
        ' DriveLetter turns into E.
        Marshal.Copy({18, 2, 0, 1 << 4, 0}, 0, volume, 5)
        Dim forms As Assembly = GetType(Form).Assembly
        Dim msg As Type = forms.GetType("System.Windows.Forms.Msg")
        ' The message goes through the internal XplatUI.SendMessage found by reflection, and the
        ' buffer is freed only after that call returns.
        forms.GetType("System.Windows.Forms.XplatUI").GetMethod("SendMessage", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing) _
            .Invoke(Nothing, {Main().Handle, [Enum].ToObject(msg, &H219), New IntPtr(eventType), volume})
        Marshal.FreeHGlobal(volume)
    End Sub

    Private Sub ClickBalloon()
        GetType(NotifyIcon).GetMethod("OnBalloonTipClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main().Tray, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StartLogsTheSessionSavesDefaultPathsAndRunsOnce()
        Main()
        Assert.Equal(WinDrive(), Settings.LogPath)
        Assert.Equal(WinDrive(), Settings.CrashPath)
        Dim log As String = LogText()
        Dim begin As Integer = log.LastIndexOf("*******Session Begin********")
        ' A 19-character time stamp and a space come before the marker, hence 20 back and 19 long.
        Assert.True(DateTime.Parse(log.Substring(begin - 20, 19)) >= StartTime)
        Assert.True(log.IndexOf("******APP STARTED SUCCESSFULLY******", begin) > log.IndexOf("Admin Account: ", begin))
        Assert.EndsWith("Zustand: Läuft", Main().Tray.Text)

        ' The program as built, with its config, beside this test project's output.
        Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "bin"), Path.Combine("src", "bin")), "PrilaRa.exe")
        ' With this process already running, the second start must end by itself, with exit code
        ' 0, within 10 seconds.
        Dim second As Process = Process.Start("mono", program)
        Dim ended As Boolean = second.WaitForExit(10000)
        If Not ended Then second.Kill()
        Assert.True(ended)
        Assert.Equal(0, second.ExitCode)
    End Sub

    <Fact>
    Public Sub QuitAnsweredYesClosesAndLogsTheShutdown()
        Dim form As frmmain = Main()
        Dim answer As New Timer With {.Interval = 300}
        ' The quit question is modal and blocks PerformClick below, so a timer on the same message
        ' loop finds the other form's Yes button; it stops first, so it clicks only once.
        AddHandler answer.Tick, Sub()
                                    For Each button As Button In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot form).SelectMany(Function(f) f.Controls.OfType(Of Button)).ToList()
                                        If button.Text.Replace("&", "") = "Yes" Then answer.Stop() : button.PerformClick()
                                    Next
                                End Sub
        answer.Start()
        form.QuitToolStripMenuItem.PerformClick()
        Assert.True(form.IsDisposed)
        Dim log As String = LogText()
        Dim shutdown As Integer = log.LastIndexOf("XDefense is Shutting Down...")
        Assert.True(shutdown > log.LastIndexOf("******APP STARTED SUCCESSFULLY******"))
        Assert.True(log.IndexOf("*******Session End********", shutdown) > shutdown)
    End Sub

    <Fact>
    Public Sub CrashIsLoggedInTheCrashPath()
        Dim form As frmmain = Main()
        Settings.CrashPath = Folder("crash")
        form.HandleCrash(Nothing, New DivideByZeroException())
        Assert.Contains("DivideByZeroException", File.ReadAllText(Path.Combine(Folder("crash"), "AlvivikUSB.log")))
    End Sub

    <Fact>
    Public Sub ProtectionSwitchesOffAndOn()
        Dim form As frmmain = Main()
        form.RealTimeProtectionToolStripMenuItem.PerformClick()
        Assert.False(cProtect)
        Assert.EndsWith("Status: Gestoppt", form.Tray.Text)
        Assert.Same(Program.Forms.frmimmune.Icon, form.Tray.Icon)
        Assert.Equal("Wechseldatenträgerschutz deaktiviert", form.Tray.BalloonTipText)

        form.RealTimeProtectionToolStripMenuItem.PerformClick()
        Assert.True(cProtect)
        Assert.Same(form.Icon, form.Tray.Icon)
        Assert.Equal("Wechseldatenträgerschutz aktiviert", form.Tray.BalloonTipText)
    End Sub

    <Fact>
    Public Sub ArrivingDriveIsOfferedForAScanThatAClickRuns()
        Dim args As String = UseScanner()
        SendDeviceChange(&H8000)
        ' With protection on, an arrival sets up the scan offer, and the click then runs the
        ' scanner script on E:\.
        Assert.Contains("E:\", Main().Tray.BalloonTipText)
        ClickBalloon()
        Assert.True(Until(Function() File.Exists(args)))
        Assert.Equal("E:\", File.ReadAllText(args).Trim())

        ' A second click, or an arrival while protection is off, runs no scanner.
        File.Delete(args)
        ' A repeat click, and a click after an arrival while protection is off, must start no
        ' scanner; the half-second sleep gives a stray one time to write its file.
        ClickBalloon()
        Main().RealTimeProtectionToolStripMenuItem.PerformClick()
        SendDeviceChange(&H8000)
        ClickBalloon()
        Main().RealTimeProtectionToolStripMenuItem.PerformClick()
        Threading.Thread.Sleep(500)
        Assert.False(File.Exists(args))
    End Sub

    <Fact>
    Public Sub DeviceNotificationAnnouncesDrivesComingAndGoing()
        ' Protection goes off first, because with it on an arrival gets the scan offer instead of
        ' the plain notice.
        Main().RealTimeProtectionToolStripMenuItem.PerformClick()
        Main().mnudev.PerformClick()
        SendDeviceChange(&H8000)
        Assert.Equal("Laufwerk E:\ wurde angeschlossen.", Main().Tray.BalloonTipText)
        SendDeviceChange(&H8004)
        Assert.Equal("Laufwerk E:\ wurde entfernt.", Main().Tray.BalloonTipText)

        Main().mnudev.PerformClick()
        Main().RealTimeProtectionToolStripMenuItem.PerformClick()
        ' With notices off and protection back on, removal shows nothing, so the balloon still
        ' holds the text from switching protection on.
        SendDeviceChange(&H8004)
        Assert.Equal("Wechseldatenträgerschutz aktiviert", Main().Tray.BalloonTipText)
    End Sub

    ' How often Timer1 starts memory management in that many ticks of a second.
    Private Function Runs(ByVal ticks As Integer) As Integer
        Dim output As New StringWriter()
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(output)
        For i As Integer = 1 To ticks
            GetType(frmmain).GetMethod("Timer1_Tick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main(), {Nothing, EventArgs.Empty})
        Next
        System.Console.SetOut(console)
        ' Splitting on the marker gives one more piece than there are marks, for example three
        ' pieces for two runs.
        Return output.ToString().Split({"Scheduled Memory Management Started"}, StringSplitOptions.None).Length - 1
    End Function

    <Fact>
    Public Sub TimerManagesMemoryEverySchedMinutesAndNeverWithZero()
        ' Resets the private tick counter so the counts below start from a known point.
        GetType(frmmain).GetField("cTick", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Main(), 0)
        Settings.SchedMinutes = 1
        Assert.Equal(0, Runs(59))
        ' 59 ticks fall short of one minute; 120 more bring the total to 179 ticks, which crosses
        ' both 60 and 120.
        Assert.Equal(2, Runs(120))
        Settings.SchedMinutes = 0
        Assert.Equal(0, Runs(180))
        Settings.SchedMinutes = 1
        ' A single tick after switching back to one minute must already run it.
        Assert.Equal(1, Runs(1))
    End Sub

End Class
