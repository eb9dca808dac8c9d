' Helpers for the tests. Main starts frmmain once per test run, after wiping the temp test folder
' and clearing the log paths. Folder makes folders under that temp home, UseScanner installs a
' shell script as the virus scanner, and Until polls a condition while pumping messages.
Imports System.IO
Imports PrilaRa
Imports Program = PrilaRa.My.MyProject

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives PrilaRa through its default form instances, as its application framework starts them.
Module Shield

    Public ReadOnly Settings As Global.PrilaRa.My.MySettings = Global.PrilaRa.My.MySettings.Default
    Public ReadOnly Home As String = Path.Combine(Path.GetTempPath(), "prilara-tests")
    Public StartTime As DateTime

    Public Function Main() As frmmain
        If StartTime = Nothing Then
            If Directory.Exists(Home) Then Directory.Delete(Home, True)
            Settings.LogPath = ""
            Settings.CrashPath = ""
            Settings.Save()
            ' Set one second earlier, since log time stamps drop fractions of a second.
            StartTime = Now.AddSeconds(-1)
        End If
        If Not Program.Forms.frmmain.IsHandleCreated Then Program.Forms.frmmain.Show()
        Return Program.Forms.frmmain
    End Function

    Public Function LogText() As String
        Return File.ReadAllText(Path.Combine(Settings.LogPath, "AlvivikUSB.log"))
    End Function

    Public Function Folder(ByVal name As String) As String
        Return Directory.CreateDirectory(Path.Combine(Home, name)).FullName
    End Function

    ' A scanner that writes the arguments it gets into the file whose name it returns.
    Public Function UseScanner() As String
        Dim script As String = Path.Combine(Folder("scanner"), "scan.sh")
        ' The script writes to a .t file and then renames it, so the .args file never appears half
        ' written.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf '%s\n' ""$*"" >$0.t;mv $0.t $0.args" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        File.Delete(script & ".args")
        Settings.UseVirusScanner = True
        Settings.ScannerPath = script
        Return script & ".args"
    End Function

    Public Function Until(ByVal done As Func(Of Boolean)) As Boolean
        ' At most 100 tries 50 ms apart, about five seconds in all.
        For i As Integer = 1 To 100
            If done() Then Return True
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        Return False
    End Function

End Module
