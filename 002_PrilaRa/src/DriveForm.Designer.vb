<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DriveForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DriveForm))
        Me.cboDrive = New ComboBox()
        Me.btnGo = New Button()
        Me.lblResult = New Label()
        Me.SuspendLayout()
        Me.cboDrive.Location = New Point(12, 12)
        Me.cboDrive.Size = New Size(180, 21)
        Me.btnGo.Location = New Point(198, 10)
        Me.btnGo.Size = New Size(90, 23)
        Me.btnGo.Text = "OK"
        Me.lblResult.Location = New Point(12, 44)
        Me.lblResult.Size = New Size(276, 40)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New Size(300, 93)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.cboDrive)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "DriveForm"
        Me.Text = "Laufwerk"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboDrive As System.Windows.Forms.ComboBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
End Class
