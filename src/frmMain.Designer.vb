<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.sysMonTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMnuStart = New System.Windows.Forms.ToolStripMenuItem
        Me.cMnuStop = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmMnuInterval = New System.Windows.Forms.ToolStripMenuItem
        Me.cmMnuShowTips = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmMnuFont = New System.Windows.Forms.ToolStripMenuItem
        Me.cmMnuFontDefault = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cMnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.usageMonTray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.bgUsage = New System.ComponentModel.BackgroundWorker
        Me.cm.SuspendLayout()
        Me.SuspendLayout()
        '
        'sysMonTray
        '
        Me.sysMonTray.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.sysMonTray.ContextMenuStrip = Me.cm
        Me.sysMonTray.Icon = CType(resources.GetObject("sysMonTray.Icon"), System.Drawing.Icon)
        Me.sysMonTray.Text = "SysMonLite v1.0"
        Me.sysMonTray.Visible = True
        '
        'cm
        '
        Me.cm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMnuStart, Me.cMnuStop, Me.ToolStripMenuItem2, Me.cmMnuInterval, Me.cmMnuShowTips, Me.ToolStripMenuItem1, Me.cmMnuFont, Me.cmMnuFontDefault, Me.ToolStripSeparator1, Me.cMnuExit})
        Me.cm.Name = "cm"
        Me.cm.Size = New System.Drawing.Size(192, 176)
        '
        'cMnuStart
        '
        Me.cMnuStart.BackColor = System.Drawing.SystemColors.Control
        Me.cMnuStart.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cMnuStart.Image = CType(resources.GetObject("cMnuStart.Image"), System.Drawing.Image)
        Me.cMnuStart.Name = "cMnuStart"
        Me.cMnuStart.Size = New System.Drawing.Size(191, 22)
        Me.cMnuStart.Text = "Start"
        '
        'cMnuStop
        '
        Me.cMnuStop.BackColor = System.Drawing.SystemColors.Control
        Me.cMnuStop.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cMnuStop.Image = CType(resources.GetObject("cMnuStop.Image"), System.Drawing.Image)
        Me.cMnuStop.Name = "cMnuStop"
        Me.cMnuStop.Size = New System.Drawing.Size(191, 22)
        Me.cMnuStop.Text = "Stop"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(188, 6)
        '
        'cmMnuInterval
        '
        Me.cmMnuInterval.BackColor = System.Drawing.SystemColors.Control
        Me.cmMnuInterval.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cmMnuInterval.Image = CType(resources.GetObject("cmMnuInterval.Image"), System.Drawing.Image)
        Me.cmMnuInterval.Name = "cmMnuInterval"
        Me.cmMnuInterval.Size = New System.Drawing.Size(191, 22)
        Me.cmMnuInterval.Text = "Display Speed"
        '
        'cmMnuShowTips
        '
        Me.cmMnuShowTips.CheckOnClick = True
        Me.cmMnuShowTips.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cmMnuShowTips.Image = CType(resources.GetObject("cmMnuShowTips.Image"), System.Drawing.Image)
        Me.cmMnuShowTips.Name = "cmMnuShowTips"
        Me.cmMnuShowTips.Size = New System.Drawing.Size(191, 22)
        Me.cmMnuShowTips.Text = "Show Balloon/ToolTips"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(188, 6)
        '
        'cmMnuFont
        '
        Me.cmMnuFont.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cmMnuFont.Image = My.Resources.Resources.FontDialogHS
        Me.cmMnuFont.Name = "cmMnuFont"
        Me.cmMnuFont.Size = New System.Drawing.Size(191, 22)
        Me.cmMnuFont.Text = "Font Options"
        Me.cmMnuFont.ToolTipText = "Click to change/set the font for the cpu usage display in your system tray."
        '
        'cmMnuFontDefault
        '
        Me.cmMnuFontDefault.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cmMnuFontDefault.Image = My.Resources.Resources.Font_Book_128x1281
        Me.cmMnuFontDefault.Name = "cmMnuFontDefault"
        Me.cmMnuFontDefault.Size = New System.Drawing.Size(191, 22)
        Me.cmMnuFontDefault.Text = "Font Defaults"
        Me.cmMnuFontDefault.ToolTipText = "Clicking this will set the display text to the program defaults."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(188, 6)
        '
        'cMnuExit
        '
        Me.cMnuExit.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.cMnuExit.Image = CType(resources.GetObject("cMnuExit.Image"), System.Drawing.Image)
        Me.cMnuExit.Name = "cMnuExit"
        Me.cMnuExit.Size = New System.Drawing.Size(191, 22)
        Me.cMnuExit.Text = "Exit"
        '
        'usageMonTray
        '
        Me.usageMonTray.ContextMenuStrip = Me.cm
        Me.usageMonTray.Text = "Your systems current total cpu usage."
        Me.usageMonTray.Visible = True
        '
        'bgUsage
        '
        Me.bgUsage.WorkerReportsProgress = True
        Me.bgUsage.WorkerSupportsCancellation = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 35)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  SysMonLite v1.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.cm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sysMonTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents usageMonTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents bgUsage As System.ComponentModel.BackgroundWorker
    Friend WithEvents cm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMnuStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMnuStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmMnuFont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmMnuFontDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmMnuInterval As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmMnuShowTips As System.Windows.Forms.ToolStripMenuItem

End Class
