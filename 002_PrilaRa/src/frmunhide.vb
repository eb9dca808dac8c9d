' Makes hidden files and folders on a chosen drive visible again by clearing their hidden and
' system attributes, walking the folder tree recursively and showing the count in the form's
' label.
Imports System.IO

Public Class frmunhide

    Private Const Hidden As FileAttributes = FileAttributes.Hidden Or FileAttributes.System

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim sDrive As String = ChosenDrive()
        If sDrive.Length > 0 Then
            lblResult.Text = Unhide(sDrive) & " Dateien und Ordner eingeblendet."
        End If
    End Sub

    ' Clears hidden and system on everything below sFolder that can be reached; returns how many were changed.
    Private Function Unhide(ByVal sFolder As String) As Integer
        Dim count As Integer = 0
        Dim entries() As String
        Try
            ' A folder that cannot be listed counts as zero rather than stopping the walk.
            entries = Directory.GetFileSystemEntries(sFolder)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return 0
        End Try
        For Each sEntry As String In entries
            Try
                Dim attr As FileAttributes = File.GetAttributes(sEntry)
                If (attr And Hidden) <> 0 Then
                    ' Only the two flags are cleared, and read-only and the other attributes stay.
                    File.SetAttributes(sEntry, attr And Not Hidden)
                    count += 1
                End If
                ' Reparse points such as junctions are not entered, so a link back up the tree
                ' cannot loop; the check uses the attributes read before clearing.
                If (attr And FileAttributes.Directory) <> 0 AndAlso (attr And FileAttributes.ReparsePoint) = 0 Then
                    count += Unhide(sEntry)
                End If
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            End Try
        Next
        Return count
    End Function

End Class
