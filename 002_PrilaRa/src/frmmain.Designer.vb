<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmmain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmmain))
        Me.Tray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RealTimeProtectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudev = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScanDrivesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VaccinateDrivesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnhideFilesAndFoldersInADriveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QuitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.mnu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tray
        '
        Me.Tray.ContextMenuStrip = Me.mnu
        Me.Tray.Icon = CType(resources.GetObject("Tray.Icon"), System.Drawing.Icon)
        Me.Tray.Visible = True
        '
        'mnu
        '
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealTimeProtectionToolStripMenuItem, Me.mnudev, Me.ToolStripSeparator1, Me.ScanDrivesToolStripMenuItem, Me.VaccinateDrivesToolStripMenuItem, Me.UnhideFilesAndFoldersInADriveToolStripMenuItem, Me.ToolStripSeparator2, Me.SettingsToolStripMenuItem, Me.QuitToolStripMenuItem})
        Me.mnu.Name = "ContextMenuStrip1"
        Me.mnu.ShowCheckMargin = True
        Me.mnu.ShowImageMargin = False
        Me.mnu.Size = New System.Drawing.Size(257, 192)
        '
        'RealTimeProtectionToolStripMenuItem
        '
        Me.RealTimeProtectionToolStripMenuItem.Checked = True
        Me.RealTimeProtectionToolStripMenuItem.CheckOnClick = True
        Me.RealTimeProtectionToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RealTimeProtectionToolStripMenuItem.Name = "RealTimeProtectionToolStripMenuItem"
        Me.RealTimeProtectionToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.RealTimeProtectionToolStripMenuItem.Text = "Echtzeitschutz"
        '
        'mnudev
        '
        Me.mnudev.CheckOnClick = True
        Me.mnudev.Name = "mnudev"
        Me.mnudev.Size = New System.Drawing.Size(256, 22)
        Me.mnudev.Text = "Gerätebenachrichtigung aktivieren"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(253, 6)
        '
        'ScanDrivesToolStripMenuItem
        '
        Me.ScanDrivesToolStripMenuItem.Name = "ScanDrivesToolStripMenuItem"
        Me.ScanDrivesToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.ScanDrivesToolStripMenuItem.Text = "Laufwerke scannen"
        '
        'VaccinateDrivesToolStripMenuItem
        '
        Me.VaccinateDrivesToolStripMenuItem.Name = "VaccinateDrivesToolStripMenuItem"
        Me.VaccinateDrivesToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.VaccinateDrivesToolStripMenuItem.Text = "Laufwerke impfen"
        '
        'UnhideFilesAndFoldersInADriveToolStripMenuItem
        '
        Me.UnhideFilesAndFoldersInADriveToolStripMenuItem.Name = "UnhideFilesAndFoldersInADriveToolStripMenuItem"
        Me.UnhideFilesAndFoldersInADriveToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.UnhideFilesAndFoldersInADriveToolStripMenuItem.Text = "Dateien und Ordner einblenden..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(253, 6)
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.SettingsToolStripMenuItem.Text = "Einstellungen"
        '
        'QuitToolStripMenuItem
        '
        Me.QuitToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        Me.QuitToolStripMenuItem.Size = New System.Drawing.Size(256, 22)
        Me.QuitToolStripMenuItem.Text = "Aufhören"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "progman_SHEETICON.ico")
        Me.ImageList1.Images.SetKeyName(1, "pifmgr_36.ico")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(39, 37)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'frmmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(61, 59)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmmain"
        Me.Opacity = 0.6R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Prisavik USB Shield"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.mnu.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tray As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealTimeProtectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanDrivesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VaccinateDrivesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnhideFilesAndFoldersInADriveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
