<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmdrive
    Inherits DriveForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnGo.Text = "Scannen"
        Me.Name = "frmdrive"
        Me.Text = "Laufwerke scannen"
    End Sub
End Class
