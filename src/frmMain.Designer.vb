<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.pnlDetectedReds = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bwListen67 = New System.ComponentModel.BackgroundWorker
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.LabelScanModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DetectAllASGsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonarchModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LaunchActiveScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.bwListen68 = New System.ComponentModel.BackgroundWorker
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlDiagnostics = New System.Windows.Forms.Panel
        Me.pnlTrace = New System.Windows.Forms.Panel
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnTrace = New System.Windows.Forms.Button
        Me.rtbRED = New System.Windows.Forms.RichTextBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.tbHost = New System.Windows.Forms.TextBox
        Me.btnGo = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pbLogo = New System.Windows.Forms.PictureBox
        Me.MenuStrip1.SuspendLayout()
        Me.pnlDiagnostics.SuspendLayout()
        Me.pnlTrace.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlDetectedReds
        '
        Me.pnlDetectedReds.AutoScroll = True
        Me.pnlDetectedReds.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDetectedReds.Location = New System.Drawing.Point(0, 143)
        Me.pnlDetectedReds.Name = "pnlDetectedReds"
        Me.pnlDetectedReds.Size = New System.Drawing.Size(360, 119)
        Me.pnlDetectedReds.TabIndex = 4
        '
        'ToolTip1
        '
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "About RED Alert:"
        '
        'bwListen67
        '
        Me.bwListen67.WorkerReportsProgress = True
        Me.bwListen67.WorkerSupportsCancellation = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Transparent
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(360, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.LabelScanModeToolStripMenuItem, Me.DetectAllASGsToolStripMenuItem, Me.MonarchModeToolStripMenuItem, Me.DebugToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        Me.OptionsToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(214, 6)
        '
        'LabelScanModeToolStripMenuItem
        '
        Me.LabelScanModeToolStripMenuItem.Name = "LabelScanModeToolStripMenuItem"
        Me.LabelScanModeToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.LabelScanModeToolStripMenuItem.Text = "Label Scan Mode"
        '
        'DetectAllASGsToolStripMenuItem
        '
        Me.DetectAllASGsToolStripMenuItem.Name = "DetectAllASGsToolStripMenuItem"
        Me.DetectAllASGsToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.DetectAllASGsToolStripMenuItem.Text = "&Detect All ASGs"
        '
        'MonarchModeToolStripMenuItem
        '
        Me.MonarchModeToolStripMenuItem.Name = "MonarchModeToolStripMenuItem"
        Me.MonarchModeToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.MonarchModeToolStripMenuItem.Text = "Celebrate British &Monarchy"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Size = New System.Drawing.Size(217, 22)
        Me.DebugToolStripMenuItem.Text = "Debug"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LaunchActiveScanToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'LaunchActiveScanToolStripMenuItem
        '
        Me.LaunchActiveScanToolStripMenuItem.Name = "LaunchActiveScanToolStripMenuItem"
        Me.LaunchActiveScanToolStripMenuItem.Size = New System.Drawing.Size(150, 22)
        Me.LaunchActiveScanToolStripMenuItem.Text = "&Find RED by IP"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.AboutToolStripMenuItem1})
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.AboutToolStripMenuItem.Text = "&Help"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(155, 6)
        '
        'AboutToolStripMenuItem1
        '
        Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
        Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(158, 22)
        Me.AboutToolStripMenuItem1.Text = "&About Red Alert"
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'pnlDiagnostics
        '
        Me.pnlDiagnostics.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDiagnostics.Controls.Add(Me.pnlTrace)
        Me.pnlDiagnostics.Controls.Add(Me.Label2)
        Me.pnlDiagnostics.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDiagnostics.Location = New System.Drawing.Point(0, 262)
        Me.pnlDiagnostics.Name = "pnlDiagnostics"
        Me.pnlDiagnostics.Size = New System.Drawing.Size(360, 155)
        Me.pnlDiagnostics.TabIndex = 8
        '
        'pnlTrace
        '
        Me.pnlTrace.Controls.Add(Me.btnCopy)
        Me.pnlTrace.Controls.Add(Me.btnTrace)
        Me.pnlTrace.Controls.Add(Me.rtbRED)
        Me.pnlTrace.Controls.Add(Me.Panel4)
        Me.pnlTrace.Controls.Add(Me.Label3)
        Me.pnlTrace.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTrace.Location = New System.Drawing.Point(0, 13)
        Me.pnlTrace.Name = "pnlTrace"
        Me.pnlTrace.Size = New System.Drawing.Size(358, 140)
        Me.pnlTrace.TabIndex = 12
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(254, 119)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(104, 21)
        Me.btnCopy.TabIndex = 13
        Me.btnCopy.Text = "Copy to Clipboard"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnTrace
        '
        Me.btnTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTrace.Location = New System.Drawing.Point(144, 119)
        Me.btnTrace.Name = "btnTrace"
        Me.btnTrace.Size = New System.Drawing.Size(104, 21)
        Me.btnTrace.TabIndex = 14
        Me.btnTrace.Text = "Connection Test"
        Me.btnTrace.UseVisualStyleBackColor = True
        '
        'rtbRED
        '
        Me.rtbRED.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbRED.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbRED.Location = New System.Drawing.Point(0, 40)
        Me.rtbRED.Name = "rtbRED"
        Me.rtbRED.ReadOnly = True
        Me.rtbRED.Size = New System.Drawing.Size(358, 100)
        Me.rtbRED.TabIndex = 4
        Me.rtbRED.TabStop = False
        Me.rtbRED.Text = ""
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.tbHost)
        Me.Panel4.Controls.Add(Me.btnGo)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 20)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(358, 20)
        Me.Panel4.TabIndex = 4
        '
        'tbHost
        '
        Me.tbHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbHost.Location = New System.Drawing.Point(0, 0)
        Me.tbHost.Name = "tbHost"
        Me.tbHost.Size = New System.Drawing.Size(283, 20)
        Me.tbHost.TabIndex = 0
        Me.tbHost.Text = "red.provisioning.example"
        '
        'btnGo
        '
        Me.btnGo.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnGo.Location = New System.Drawing.Point(283, 0)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(75, 20)
        Me.btnGo.TabIndex = 1
        Me.btnGo.Text = "Go"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(358, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Enter ASG Hostname Value as  set on ASG:"
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(358, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Diagnostics"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 121)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 22)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Detected RED Devices"
        '
        'pbLogo
        '
        Me.pbLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbLogo.Image = My.Resources.Resources.red_plaque
        Me.pbLogo.Location = New System.Drawing.Point(0, 24)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(360, 97)
        Me.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbLogo.TabIndex = 1
        Me.pbLogo.TabStop = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 417)
        Me.Controls.Add(Me.pnlDetectedReds)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbLogo)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pnlDiagnostics)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.Text = "RED Alert"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnlDiagnostics.ResumeLayout(False)
        Me.pnlTrace.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlDetectedReds As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bwListen67 As System.ComponentModel.BackgroundWorker
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bwListen68 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DetectAllASGsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelScanModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MonarchModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchActiveScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlDiagnostics As System.Windows.Forms.Panel
    Friend WithEvents DebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlTrace As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents tbHost As System.Windows.Forms.TextBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents rtbRED As System.Windows.Forms.RichTextBox
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnTrace As System.Windows.Forms.Button

End Class
