<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmoption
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
        Me.lblLogPath = New Label()
        Me.txtLogPath = New TextBox()
        Me.lblCrashPath = New Label()
        Me.txtCrashPath = New TextBox()
        Me.chkScanner = New CheckBox()
        Me.lblScannerPath = New Label()
        Me.txtScannerPath = New TextBox()
        Me.lblSched = New Label()
        Me.numSched = New NumericUpDown()
        Me.btnOK = New Button()
        Me.btnCancel = New Button()
        CType(Me.numSched, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.lblLogPath.Location = New Point(12, 15)
        Me.lblLogPath.Size = New Size(130, 13)
        Me.lblLogPath.Text = "Protokollordner:"
        Me.txtLogPath.Location = New Point(150, 12)
        Me.txtLogPath.Size = New Size(200, 20)
        Me.lblCrashPath.Location = New Point(12, 41)
        Me.lblCrashPath.Size = New Size(130, 13)
        Me.lblCrashPath.Text = "Absturzordner:"
        Me.txtCrashPath.Location = New Point(150, 38)
        Me.txtCrashPath.Size = New Size(200, 20)
        Me.chkScanner.Location = New Point(12, 64)
        Me.chkScanner.Size = New Size(200, 20)
        Me.chkScanner.Text = "Virenscanner verwenden"
        Me.lblScannerPath.Location = New Point(12, 93)
        Me.lblScannerPath.Size = New Size(130, 13)
        Me.lblScannerPath.Text = "Virenscanner:"
        Me.txtScannerPath.Location = New Point(150, 90)
        Me.txtScannerPath.Size = New Size(200, 20)
        Me.lblSched.Location = New Point(12, 119)
        Me.lblSched.Size = New Size(130, 26)
        Me.lblSched.Text = "Speicher alle (Min., 0 = aus):"
        Me.numSched.Location = New Point(150, 116)
        Me.numSched.Size = New Size(60, 20)
        Me.numSched.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
        Me.btnOK.Location = New Point(194, 152)
        Me.btnOK.Size = New Size(75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New Point(275, 152)
        Me.btnCancel.Size = New Size(75, 23)
        Me.btnCancel.Text = "Abbrechen"
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New Size(362, 187)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.numSched)
        Me.Controls.Add(Me.lblSched)
        Me.Controls.Add(Me.txtScannerPath)
        Me.Controls.Add(Me.lblScannerPath)
        Me.Controls.Add(Me.chkScanner)
        Me.Controls.Add(Me.txtCrashPath)
        Me.Controls.Add(Me.lblCrashPath)
        Me.Controls.Add(Me.txtLogPath)
        Me.Controls.Add(Me.lblLogPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmoption"
        Me.Text = "Einstellungen"
        CType(Me.numSched, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLogPath As System.Windows.Forms.Label
    Friend WithEvents txtLogPath As System.Windows.Forms.TextBox
    Friend WithEvents lblCrashPath As System.Windows.Forms.Label
    Friend WithEvents txtCrashPath As System.Windows.Forms.TextBox
    Friend WithEvents chkScanner As System.Windows.Forms.CheckBox
    Friend WithEvents lblScannerPath As System.Windows.Forms.Label
    Friend WithEvents txtScannerPath As System.Windows.Forms.TextBox
    Friend WithEvents lblSched As System.Windows.Forms.Label
    Friend WithEvents numSched As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
