' Shared state and helpers for the tray program: the device hook and the flags it reads, a log
' writer, registry checks and switches for first start, the start-up entry and AutoPlay, an
' administrator check, tray balloons and a forced garbage collection. The App module keeps a
' second process of the program from claiming the instance by holding a byte lock on a file in the
' temp folder for as long as the process lives.
Imports System.IO
Imports System.Security.Principal
Imports Microsoft.Win32

Module modmain

    Public Hook As New DeviceHook
    Public TrayClick As Boolean
    ''' <summary>
    ''' cProtect makes DeviceHook offer a scan on arrival; DevNotify gives plain arrival and removal
    ''' notices, the arrival notice only while cProtect is off.
    ''' </summary>
    Public cProtect As Boolean
    Public DevNotify As Boolean

    Private Const AppKey As String = "Software\Alvivik\USB Shield"
    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    Private Const PolicyKey As String = "Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
    Private Const AutoRunOff As Integer = &HFF
    Private Const AutoRunOn As Integer = &H91 ' the Windows default: removable drives run autorun.inf
    Private Const DriveRemovable As Integer = &H4
    ''' <summary>
    ''' Caches the answer for this process, since FirstRun writes the very marker that would flip
    ''' its own answer on the next call.
    ''' </summary>
    Private bFirstRun As Boolean?

    Public Sub jLog(ByVal sText As String, ByVal bCrash As Boolean)
        ' With the chosen folder empty, the path is just the file name, relative to the current
        ' directory; AppendAllText creates the file when it is missing.
        File.AppendAllText(Path.Combine(If(bCrash, My.Settings.CrashPath, My.Settings.LogPath), "AlvivikUSB.log"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & sText & vbCrLf)
    End Sub

    Public Function WinDrive() As String
        If Environment.SystemDirectory.Length > 0 Then
            Return Path.GetPathRoot(Environment.SystemDirectory)
        End If
        Return Path.GetPathRoot(Environment.CurrentDirectory)
    End Function

    Public Sub ReadConfig()
        My.Settings.Reload()
    End Sub

    ' The first call of a start decides; the key it leaves makes every later start answer False.
    Public Function FirstRun() As Boolean
        If Not bFirstRun.HasValue Then
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(AppKey)
                bFirstRun = key.GetValue("Installed") Is Nothing
                key.SetValue("Installed", 1)
            End Using
        End If
        Return bFirstRun.Value
    End Function

    Public Function OnStart() As Boolean
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RunKey)
            Return key IsNot Nothing AndAlso key.GetValue(Application.ProductName) IsNot Nothing
        End Using
    End Function

    Public Function AutoPlay() As Boolean
        Dim value As Object = Registry.GetValue("HKEY_LOCAL_MACHINE\" & PolicyKey, "NoDriveTypeAutoRun", AutoRunOn)
        ' A missing key makes GetValue return Nothing, hence the second default. For example, &H91
        ' And 4 is 0, so AutoPlay counts as on, while &HFF And 4 is 4, so it counts as off.
        Return (CInt(If(value, AutoRunOn)) And DriveRemovable) = 0
    End Function

    Public Function IsAdmin() As Boolean
        Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    Public Sub AutoRun(ByVal bEnable As Boolean)
        Registry.SetValue("HKEY_LOCAL_MACHINE\" & PolicyKey, "NoDriveTypeAutoRun", If(bEnable, AutoRunOn, AutoRunOff), RegistryValueKind.DWord)
    End Sub

    Public Sub StopAutorun()
        Registry.SetValue("HKEY_CURRENT_USER\" & PolicyKey, "NoDriveTypeAutoRun", AutoRunOff, RegistryValueKind.DWord)
    End Sub

    Public Sub MsgBalloon(ByVal sText As String, ByVal sTitle As String, ByVal tIcon As ToolTipIcon)
        frmmain.Tray.BalloonTipText = sText
        frmmain.Tray.BalloonTipTitle = sTitle
        frmmain.Tray.BalloonTipIcon = tIcon
        frmmain.Tray.ShowBalloonTip(5000)
    End Sub

    Public Sub ManageMemory()
        ' The second collection picks up objects whose finalizers the wait has just run.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub

End Module

Module App

    ' Locked for the life of the process, so that a second process of the program cannot lock it.
    Private instanceLock As FileStream

    Public ReadOnly Property PrevInstance() As Boolean
        Get
            If instanceLock Is Nothing Then
                ' FileShare.ReadWrite lets every process open the file, so a second one fails only
                ' at Lock, with an IOException, and reports True; the holder keeps its stream open
                ' and answers False on later calls.
                instanceLock = New FileStream(Path.Combine(Path.GetTempPath(), "AlvivikUSB.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                Try
                    instanceLock.Lock(0, 1)
                Catch ex As IOException
                    instanceLock.Dispose()
                    instanceLock = Nothing
                    Return True
                End Try
            End If
            Return False
        End Get
    End Property

End Module
