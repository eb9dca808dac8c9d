<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmimmune
    Inherits DriveForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnGo.Text = "Impfen"
        Me.Name = "frmimmune"
        Me.Text = "Laufwerke impfen"
    End Sub
End Class
