<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Main))
        Me.Systray_FDLED = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip_HDD = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem_FlashDrives = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_FD_LED_Color_Read = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_FD_LED_Color_Write = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_HDDRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdReallyFast = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdFastest = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdFast = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdSlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdSlowest = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_UpdReallySlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Rescan = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Autostart = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_CKUPD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_Donate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer_LED = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_POS = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Rescan = New System.Windows.Forms.Timer(Me.components)
        Me.WebBrowser_Stats = New System.Windows.Forms.WebBrowser()
        Me.ImageList_FDLED = New System.Windows.Forms.ImageList(Me.components)
        Me.Systray_FDLED_IDLE = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer_Update = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Close = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStrip_HDD.SuspendLayout()
        Me.SuspendLayout()
        '
        'Systray_FDLED
        '
        Me.Systray_FDLED.ContextMenuStrip = Me.ContextMenuStrip_HDD
        Me.Systray_FDLED.Icon = CType(resources.GetObject("Systray_FDLED.Icon"), System.Drawing.Icon)
        Me.Systray_FDLED.Text = "My Flash Drive LED"
        Me.Systray_FDLED.Visible = True
        '
        'ContextMenuStrip_HDD
        '
        Me.ContextMenuStrip_HDD.BackColor = System.Drawing.Color.White
        Me.ContextMenuStrip_HDD.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_FlashDrives, Me.ToolStripMenuItem_FD_LED_Color_Read, Me.ToolStripMenuItem_FD_LED_Color_Write, Me.ToolStripMenuItem_HDDRefresh, Me.ToolStripMenuItem_Rescan, Me.ToolStripMenuItem_Autostart, Me.ToolStripSeparator4, Me.ToolStripMenuItem_CKUPD, Me.ToolStripSeparator1, Me.ToolStripMenuItem_Donate, Me.ToolStripMenuItem_About, Me.ToolStripMenuItem_Exit})
        Me.ContextMenuStrip_HDD.Name = "ContextMenuStrip_HDD"
        Me.ContextMenuStrip_HDD.Size = New System.Drawing.Size(217, 236)
        '
        'ToolStripMenuItem_FlashDrives
        '
        Me.ToolStripMenuItem_FlashDrives.Name = "ToolStripMenuItem_FlashDrives"
        Me.ToolStripMenuItem_FlashDrives.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_FlashDrives.Text = "Flash drives monitored"
        '
        'ToolStripMenuItem_FD_LED_Color_Read
        '
        Me.ToolStripMenuItem_FD_LED_Color_Read.Name = "ToolStripMenuItem_FD_LED_Color_Read"
        Me.ToolStripMenuItem_FD_LED_Color_Read.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_FD_LED_Color_Read.Text = "LED Color (read)"
        '
        'ToolStripMenuItem_FD_LED_Color_Write
        '
        Me.ToolStripMenuItem_FD_LED_Color_Write.Name = "ToolStripMenuItem_FD_LED_Color_Write"
        Me.ToolStripMenuItem_FD_LED_Color_Write.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_FD_LED_Color_Write.Text = "LED Color (write)"
        '
        'ToolStripMenuItem_HDDRefresh
        '
        Me.ToolStripMenuItem_HDDRefresh.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem_UpdReallyFast, Me.ToolStripMenuItem_UpdFastest, Me.ToolStripMenuItem_UpdFast, Me.ToolStripMenuItem_UpdNormal, Me.ToolStripMenuItem_UpdSlow, Me.ToolStripMenuItem_UpdSlowest, Me.ToolStripMenuItem_UpdReallySlow})
        Me.ToolStripMenuItem_HDDRefresh.Name = "ToolStripMenuItem_HDDRefresh"
        Me.ToolStripMenuItem_HDDRefresh.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_HDDRefresh.Text = "Flash drives led refresh rate"
        '
        'ToolStripMenuItem_UpdReallyFast
        '
        Me.ToolStripMenuItem_UpdReallyFast.Name = "ToolStripMenuItem_UpdReallyFast"
        Me.ToolStripMenuItem_UpdReallyFast.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdReallyFast.Text = "really fast (10ms)"
        '
        'ToolStripMenuItem_UpdFastest
        '
        Me.ToolStripMenuItem_UpdFastest.Name = "ToolStripMenuItem_UpdFastest"
        Me.ToolStripMenuItem_UpdFastest.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdFastest.Text = "fastest (25ms)"
        '
        'ToolStripMenuItem_UpdFast
        '
        Me.ToolStripMenuItem_UpdFast.Name = "ToolStripMenuItem_UpdFast"
        Me.ToolStripMenuItem_UpdFast.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdFast.Text = "fast (50ms)"
        '
        'ToolStripMenuItem_UpdNormal
        '
        Me.ToolStripMenuItem_UpdNormal.Name = "ToolStripMenuItem_UpdNormal"
        Me.ToolStripMenuItem_UpdNormal.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdNormal.Text = "normal (100ms)"
        '
        'ToolStripMenuItem_UpdSlow
        '
        Me.ToolStripMenuItem_UpdSlow.Name = "ToolStripMenuItem_UpdSlow"
        Me.ToolStripMenuItem_UpdSlow.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdSlow.Text = "slow (250ms)"
        '
        'ToolStripMenuItem_UpdSlowest
        '
        Me.ToolStripMenuItem_UpdSlowest.Name = "ToolStripMenuItem_UpdSlowest"
        Me.ToolStripMenuItem_UpdSlowest.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdSlowest.Text = "slowest (500ms)"
        '
        'ToolStripMenuItem_UpdReallySlow
        '
        Me.ToolStripMenuItem_UpdReallySlow.Name = "ToolStripMenuItem_UpdReallySlow"
        Me.ToolStripMenuItem_UpdReallySlow.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem_UpdReallySlow.Text = "really slow (750ms)"
        '
        'ToolStripMenuItem_Rescan
        '
        Me.ToolStripMenuItem_Rescan.Name = "ToolStripMenuItem_Rescan"
        Me.ToolStripMenuItem_Rescan.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_Rescan.Text = "Rescan flash drives"
        '
        'ToolStripMenuItem_Autostart
        '
        Me.ToolStripMenuItem_Autostart.Name = "ToolStripMenuItem_Autostart"
        Me.ToolStripMenuItem_Autostart.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_Autostart.Text = "Autostart with Windows"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(213, 6)
        '
        'ToolStripMenuItem_CKUPD
        '
        Me.ToolStripMenuItem_CKUPD.Name = "ToolStripMenuItem_CKUPD"
        Me.ToolStripMenuItem_CKUPD.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_CKUPD.Text = "Check for updates"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.ForeColor = System.Drawing.Color.Black
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(213, 6)
        '
        'ToolStripMenuItem_Donate
        '
        Me.ToolStripMenuItem_Donate.Name = "ToolStripMenuItem_Donate"
        Me.ToolStripMenuItem_Donate.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_Donate.Text = "Donate && register!"
        '
        'ToolStripMenuItem_About
        '
        Me.ToolStripMenuItem_About.Name = "ToolStripMenuItem_About"
        Me.ToolStripMenuItem_About.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_About.Text = "About"
        '
        'ToolStripMenuItem_Exit
        '
        Me.ToolStripMenuItem_Exit.Name = "ToolStripMenuItem_Exit"
        Me.ToolStripMenuItem_Exit.Size = New System.Drawing.Size(216, 22)
        Me.ToolStripMenuItem_Exit.Text = "Exit"
        '
        'Timer_LED
        '
        Me.Timer_LED.Interval = 25
        '
        'Timer_POS
        '
        Me.Timer_POS.Interval = 25
        '
        'Timer_Rescan
        '
        Me.Timer_Rescan.Interval = 10000
        '
        'WebBrowser_Stats
        '
        Me.WebBrowser_Stats.Location = New System.Drawing.Point(9, 0)
        Me.WebBrowser_Stats.Margin = New System.Windows.Forms.Padding(0)
        Me.WebBrowser_Stats.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser_Stats.Name = "WebBrowser_Stats"
        Me.WebBrowser_Stats.ScriptErrorsSuppressed = True
        Me.WebBrowser_Stats.ScrollBarsEnabled = False
        Me.WebBrowser_Stats.Size = New System.Drawing.Size(48, 21)
        Me.WebBrowser_Stats.TabIndex = 106
        Me.WebBrowser_Stats.Visible = False
        '
        'ImageList_FDLED
        '
        Me.ImageList_FDLED.ImageStream = CType(resources.GetObject("ImageList_FDLED.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_FDLED.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_FDLED.Images.SetKeyName(0, "Red")
        Me.ImageList_FDLED.Images.SetKeyName(1, "Blue")
        Me.ImageList_FDLED.Images.SetKeyName(2, "Green")
        Me.ImageList_FDLED.Images.SetKeyName(3, "Orange")
        Me.ImageList_FDLED.Images.SetKeyName(4, "Fuchsia")
        Me.ImageList_FDLED.Images.SetKeyName(5, "Yellow")
        '
        'Systray_FDLED_IDLE
        '
        Me.Systray_FDLED_IDLE.Icon = CType(resources.GetObject("Systray_FDLED_IDLE.Icon"), System.Drawing.Icon)
        Me.Systray_FDLED_IDLE.Text = "My Flash Drive LED"
        '
        'Timer_Update
        '
        Me.Timer_Update.Interval = 30000
        '
        'Timer_Close
        '
        Me.Timer_Close.Interval = 10000
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(69, 18)
        Me.Controls.Add(Me.WebBrowser_Stats)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(234, 18)
        Me.Name = "Form_Main"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "My FLash Drive LED"
        Me.TopMost = True
        Me.ContextMenuStrip_HDD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Systray_FDLED As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer_LED As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip_HDD As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem_CKUPD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem_Donate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer_POS As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem_Rescan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Autostart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer_Rescan As System.Windows.Forms.Timer
    Friend WithEvents WebBrowser_Stats As System.Windows.Forms.WebBrowser
    Friend WithEvents ToolStripMenuItem_HDDRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdFastest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdFast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdSlow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdSlowest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdReallyFast As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_UpdReallySlow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList_FDLED As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem_FD_LED_Color_Read As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_FlashDrives As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Systray_FDLED_IDLE As System.Windows.Forms.NotifyIcon
    Friend WithEvents ToolStripMenuItem_FD_LED_Color_Write As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer_Update As System.Windows.Forms.Timer
    Friend WithEvents Timer_Close As System.Windows.Forms.Timer

End Class
