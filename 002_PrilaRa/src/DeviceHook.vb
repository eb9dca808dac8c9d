' Listens to device-change messages that reach the window it is attached to and turns volume
' arrivals and removals into tray balloons. Each message whose LParam is set is first read as a
' broadcast record, and only volume records go on; the lowest set bit of their unit mask becomes a
' drive root such as E:\. The shared flags cProtect and DevNotify from modmain pick the balloon,
' and an arrival with protection on also hands the drive to frmmain as ScanDrive with OnScan set.
' Every message, handled or not, then goes on to the base window procedure.
Imports System.Runtime.InteropServices

''' <summary>
''' Hook: receives the WM_DEVICECHANGE messages of frmmain's window and tells of volumes that come and go.
''' </summary>
Public Class DeviceHook
    Inherits NativeWindow

    Private Const WM_DEVICECHANGE As Integer = &H219
    Private Const DBT_DEVICEARRIVAL As Integer = &H8000
    Private Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004
    Private Const DBT_DEVTYP_VOLUME As Integer = 2

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure DEV_BROADCAST_VOLUME
        Public dbcv_size As Integer
        Public dbcv_devicetype As Integer
        Public dbcv_reserved As Integer
        Public dbcv_unitmask As Integer
        Public dbcv_flags As Short
    End Structure

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_DEVICECHANGE AndAlso m.LParam <> IntPtr.Zero Then
            Dim vol As DEV_BROADCAST_VOLUME = CType(Marshal.PtrToStructure(m.LParam, GetType(DEV_BROADCAST_VOLUME)), DEV_BROADCAST_VOLUME)
            If vol.dbcv_devicetype = DBT_DEVTYP_VOLUME Then
                Dim sDrive As String = DriveLetter(vol.dbcv_unitmask) & ":\"
                ' Removal is announced only when DevNotify is set, whatever cProtect is, while an
                ' arrival with cProtect on gets the scan offer instead of the plain notice.
                Select Case m.WParam.ToInt32
                    Case DBT_DEVICEARRIVAL
                        If cProtect Then
                            frmmain.ScanDrive = sDrive
                            frmmain.OnScan = True
                            MsgBalloon("Laufwerk " & sDrive & " wurde angeschlossen. Klicken Sie hier, um es zu scannen.", "Alvivik USB Shield", ToolTipIcon.Info)
                        ElseIf DevNotify Then
                            MsgBalloon("Laufwerk " & sDrive & " wurde angeschlossen.", "Alvivik USB Shield", ToolTipIcon.Info)
                        End If
                    Case DBT_DEVICEREMOVECOMPLETE
                        If DevNotify Then
                            MsgBalloon("Laufwerk " & sDrive & " wurde entfernt.", "Alvivik USB Shield", ToolTipIcon.Info)
                        End If
                End Select
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    ' The lowest bit set in the unit mask is the drive: bit 0 is A, bit 1 is B, and so on.
    Private Function DriveLetter(ByVal unitmask As Integer) As Char
        ' For a mask of 20, which holds C and E, the And with its negative leaves 4, whose base-2
        ' log is 2, giving C; a mask of 16 gives E.
        Return Chr(Asc("A"c) + CInt(Math.Log(unitmask And -unitmask, 2)))
    End Function

End Class
