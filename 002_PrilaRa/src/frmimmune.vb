Imports System.IO

Public Class frmimmune

    ' A folder named autorun.inf takes the place of the file, so no autorun.inf can be written there.
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim sDrive As String = ChosenDrive()
        If sDrive.Length = 0 Then Exit Sub
        Try
            Dim dir As DirectoryInfo = Directory.CreateDirectory(Path.Combine(sDrive, "autorun.inf"))
            dir.Attributes = FileAttributes.Directory Or FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.ReadOnly
            lblResult.Text = "Laufwerk " & sDrive & " ist geimpft."
        Catch ex As Exception
            lblResult.Text = "Fehler: " & ex.Message
        End Try
    End Sub

End Class
