<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmunhide
    Inherits DriveForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnGo.Text = "Einblenden"
        Me.Name = "frmunhide"
        Me.Text = "Dateien und Ordner einblenden"
    End Sub
End Class
