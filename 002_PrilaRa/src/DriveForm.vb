Imports System.IO

''' <summary>
''' The drive list, button and result label that frmdrive, frmimmune and frmunhide share.
''' </summary>
Public Class DriveForm

    Private Sub DriveForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        For Each d As DriveInfo In DriveInfo.GetDrives()
            cboDrive.Items.Add(d.Name)
        Next
    End Sub

    ' The drive chosen or typed; an empty or missing one is told in the label and gives "".
    Protected Function ChosenDrive() As String
        If cboDrive.Text.Length = 0 OrElse Not Directory.Exists(cboDrive.Text) Then
            lblResult.Text = "Bitte wählen Sie ein vorhandenes Laufwerk."
            Return ""
        End If
        Return cboDrive.Text
    End Function

End Class
