<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpiffSMARTMonitorMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSpiffSMARTMonitorMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PreferencesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.UninstallServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FeaturesOnDemandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.ListViewMachines = New System.Windows.Forms.ListView
        Me.colMachine = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colMachineStatus = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colLastUpdate = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.ilLargeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ilSmallImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.colID = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colDescription = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colStatus = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colValue = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colWorst = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colThreshold = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colRaw1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colRaw2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colRaw3 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.colRaw64 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.Chart1 = New FlashChart.Chart
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.timerAlarmSound = New System.Windows.Forms.Timer(Me.components)
        Me.timerProcessAlarms = New System.Windows.Forms.Timer(Me.components)
        Me.timerInboundHistoryItems = New System.Windows.Forms.Timer(Me.components)
        Me.timerUpdateMachines = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripMachine = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowRouteAndVersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.IgnoreAlarmsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.HideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowHiddenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.RebootToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.timerUpdateForwardQueueDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.timerUpdateSMART = New System.Windows.Forms.Timer(Me.components)
        Me.timerStatusClear = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripSMART = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CustomAlarmDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ItemDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer2 = New System.Timers.Timer
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStripMachine.SuspendLayout()
        Me.ContextMenuStripSMART.SuspendLayout()
        CType(Me.Timer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(993, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreferencesToolStripMenuItem1, Me.ToolStripSeparator5, Me.UninstallServiceToolStripMenuItem, Me.ToolStripSeparator6, Me.ExitToolStripMenuItem1})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'PreferencesToolStripMenuItem1
        '
        Me.PreferencesToolStripMenuItem1.Name = "PreferencesToolStripMenuItem1"
        Me.PreferencesToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.PreferencesToolStripMenuItem1.Text = "Preferences"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(157, 6)
        '
        'UninstallServiceToolStripMenuItem
        '
        Me.UninstallServiceToolStripMenuItem.Name = "UninstallServiceToolStripMenuItem"
        Me.UninstallServiceToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.UninstallServiceToolStripMenuItem.Text = "Uninstall Service"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(157, 6)
        '
        'ExitToolStripMenuItem1
        '
        Me.ExitToolStripMenuItem1.Name = "ExitToolStripMenuItem1"
        Me.ExitToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.ExitToolStripMenuItem1.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FeaturesOnDemandToolStripMenuItem, Me.ToolStripSeparator7, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'FeaturesOnDemandToolStripMenuItem
        '
        Me.FeaturesOnDemandToolStripMenuItem.Name = "FeaturesOnDemandToolStripMenuItem"
        Me.FeaturesOnDemandToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.FeaturesOnDemandToolStripMenuItem.Text = "Features On Demand"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(182, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'Timer1
        '
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 492)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(993, 24)
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(808, 19)
        Me.ToolStripStatusLabel2.Spring = True
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(170, 19)
        Me.ToolStripStatusLabel1.Text = "Forwarding Queue: 0"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Chart1)
        Me.SplitContainer1.Size = New System.Drawing.Size(993, 468)
        Me.SplitContainer1.SplitterDistance = 249
        Me.SplitContainer1.TabIndex = 4
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ListViewMachines)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ListView1)
        Me.SplitContainer2.Size = New System.Drawing.Size(993, 249)
        Me.SplitContainer2.SplitterDistance = 222
        Me.SplitContainer2.TabIndex = 0
        '
        'ListViewMachines
        '
        Me.ListViewMachines.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMachine, Me.colMachineStatus, Me.colLastUpdate})
        Me.ListViewMachines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewMachines.FullRowSelect = True
        Me.ListViewMachines.HideSelection = False
        Me.ListViewMachines.LargeImageList = Me.ilLargeImages
        Me.ListViewMachines.Location = New System.Drawing.Point(0, 0)
        Me.ListViewMachines.Name = "ListViewMachines"
        Me.ListViewMachines.Size = New System.Drawing.Size(222, 249)
        Me.ListViewMachines.SmallImageList = Me.ilSmallImages
        Me.ListViewMachines.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewMachines.TabIndex = 0
        Me.ListViewMachines.UseCompatibleStateImageBehavior = False
        Me.ListViewMachines.View = System.Windows.Forms.View.Details
        '
        'colMachine
        '
        Me.colMachine.Text = "Machine"
        Me.colMachine.Width = 100
        '
        'colMachineStatus
        '
        Me.colMachineStatus.Text = "Status"
        '
        'colLastUpdate
        '
        Me.colLastUpdate.Text = "Updated"
        Me.colLastUpdate.Width = 55
        '
        'ilLargeImages
        '
        Me.ilLargeImages.ImageStream = CType(resources.GetObject("ilLargeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilLargeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ilLargeImages.Images.SetKeyName(0, "")
        Me.ilLargeImages.Images.SetKeyName(1, "")
        Me.ilLargeImages.Images.SetKeyName(2, "")
        Me.ilLargeImages.Images.SetKeyName(3, "")
        Me.ilLargeImages.Images.SetKeyName(4, "")
        Me.ilLargeImages.Images.SetKeyName(5, "")
        Me.ilLargeImages.Images.SetKeyName(6, "")
        Me.ilLargeImages.Images.SetKeyName(7, "")
        Me.ilLargeImages.Images.SetKeyName(8, "")
        Me.ilLargeImages.Images.SetKeyName(9, "")
        Me.ilLargeImages.Images.SetKeyName(10, "")
        Me.ilLargeImages.Images.SetKeyName(11, "")
        Me.ilLargeImages.Images.SetKeyName(12, "")
        Me.ilLargeImages.Images.SetKeyName(13, "")
        '
        'ilSmallImages
        '
        Me.ilSmallImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilSmallImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilSmallImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colID, Me.colDescription, Me.colStatus, Me.colValue, Me.colWorst, Me.colThreshold, Me.colRaw1, Me.colRaw2, Me.colRaw3, Me.colRaw64})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ilLargeImages
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.Size = New System.Drawing.Size(767, 249)
        Me.ListView1.SmallImageList = Me.ilSmallImages
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 5
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'colID
        '
        Me.colID.Text = "ID"
        Me.colID.Width = 70
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 160
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 70
        '
        'colValue
        '
        Me.colValue.Text = "Value"
        Me.colValue.Width = 40
        '
        'colWorst
        '
        Me.colWorst.Text = "Worst"
        Me.colWorst.Width = 40
        '
        'colThreshold
        '
        Me.colThreshold.Text = "Threshold"
        '
        'colRaw1
        '
        Me.colRaw1.Text = "Raw Word 1"
        Me.colRaw1.Width = 80
        '
        'colRaw2
        '
        Me.colRaw2.Text = "Raw Word 2"
        Me.colRaw2.Width = 80
        '
        'colRaw3
        '
        Me.colRaw3.Text = "Raw Word 3"
        Me.colRaw3.Width = 80
        '
        'colRaw64
        '
        Me.colRaw64.Text = "All Raw"
        Me.colRaw64.Width = 80
        '
        'Chart1
        '
        Me.Chart1.Chart = FlashChart.Chart.Charts.MSLine
        Me.Chart1.DataFilePath = ""
        Me.Chart1.DataXML = "<chart caption='Flash Chart'> <set value='40' label='Column 1'/> <set value='30' l" & _
            "abel='Column 2' /> <set value='15' label='Column 3'/> </chart>"
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Location = New System.Drawing.Point(0, 0)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Size = New System.Drawing.Size(993, 215)
        Me.Chart1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "HD OpenDrive Alt.png")
        Me.ImageList1.Images.SetKeyName(1, "icon.ico")
        Me.ImageList1.Images.SetKeyName(2, "info.ico")
        Me.ImageList1.Images.SetKeyName(3, "Warning.ico")
        Me.ImageList1.Images.SetKeyName(4, "Error.ico")
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RestoreToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(114, 48)
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(113, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'timerAlarmSound
        '
        Me.timerAlarmSound.Interval = 2000
        '
        'timerProcessAlarms
        '
        '
        'timerInboundHistoryItems
        '
        Me.timerInboundHistoryItems.Interval = 500
        '
        'timerUpdateMachines
        '
        Me.timerUpdateMachines.Enabled = True
        Me.timerUpdateMachines.Interval = 10000
        '
        'ContextMenuStripMachine
        '
        Me.ContextMenuStripMachine.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowRouteAndVersionToolStripMenuItem, Me.ToolStripSeparator4, Me.IgnoreAlarmsToolStripMenuItem, Me.ClearToolStripMenuItem, Me.ToolStripSeparator2, Me.HideToolStripMenuItem, Me.ShowHiddenToolStripMenuItem, Me.ToolStripSeparator3, Me.RebootToolStripMenuItem})
        Me.ContextMenuStripMachine.Name = "ContextMenuStripMachine"
        Me.ContextMenuStripMachine.Size = New System.Drawing.Size(203, 154)
        '
        'ShowRouteAndVersionToolStripMenuItem
        '
        Me.ShowRouteAndVersionToolStripMenuItem.Name = "ShowRouteAndVersionToolStripMenuItem"
        Me.ShowRouteAndVersionToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowRouteAndVersionToolStripMenuItem.Text = "Show Route and Version"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(199, 6)
        '
        'IgnoreAlarmsToolStripMenuItem
        '
        Me.IgnoreAlarmsToolStripMenuItem.Name = "IgnoreAlarmsToolStripMenuItem"
        Me.IgnoreAlarmsToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.IgnoreAlarmsToolStripMenuItem.Text = "Ignore Alarms"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ClearToolStripMenuItem.Text = "Remove Machine"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(199, 6)
        '
        'HideToolStripMenuItem
        '
        Me.HideToolStripMenuItem.Name = "HideToolStripMenuItem"
        Me.HideToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.HideToolStripMenuItem.Text = "Hide"
        '
        'ShowHiddenToolStripMenuItem
        '
        Me.ShowHiddenToolStripMenuItem.Name = "ShowHiddenToolStripMenuItem"
        Me.ShowHiddenToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.ShowHiddenToolStripMenuItem.Text = "Show Hidden"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(199, 6)
        '
        'RebootToolStripMenuItem
        '
        Me.RebootToolStripMenuItem.Name = "RebootToolStripMenuItem"
        Me.RebootToolStripMenuItem.Size = New System.Drawing.Size(202, 22)
        Me.RebootToolStripMenuItem.Text = "Reboot"
        '
        'timerUpdateForwardQueueDisplay
        '
        Me.timerUpdateForwardQueueDisplay.Enabled = True
        Me.timerUpdateForwardQueueDisplay.Interval = 5000
        '
        'timerUpdateSMART
        '
        Me.timerUpdateSMART.Interval = 1000
        '
        'timerStatusClear
        '
        Me.timerStatusClear.Interval = 5000
        '
        'ContextMenuStripSMART
        '
        Me.ContextMenuStripSMART.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomAlarmDetailsToolStripMenuItem, Me.ToolStripSeparator1, Me.ItemDetailsToolStripMenuItem})
        Me.ContextMenuStripSMART.Name = "ContextMenuStrip2"
        Me.ContextMenuStripSMART.Size = New System.Drawing.Size(194, 54)
        '
        'CustomAlarmDetailsToolStripMenuItem
        '
        Me.CustomAlarmDetailsToolStripMenuItem.Name = "CustomAlarmDetailsToolStripMenuItem"
        Me.CustomAlarmDetailsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.CustomAlarmDetailsToolStripMenuItem.Text = "Custom alarm settings"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(190, 6)
        '
        'ItemDetailsToolStripMenuItem
        '
        Me.ItemDetailsToolStripMenuItem.Name = "ItemDetailsToolStripMenuItem"
        Me.ItemDetailsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ItemDetailsToolStripMenuItem.Text = "Item details"
        '
        'Timer2
        '
        Me.Timer2.Interval = 15000
        Me.Timer2.SynchronizingObject = Me
        '
        'frmSpiffSMARTMonitorMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(993, 516)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmSpiffSMARTMonitorMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStripMachine.ResumeLayout(False)
        Me.ContextMenuStripSMART.ResumeLayout(False)
        CType(Me.Timer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Chart1 As FlashChart.Chart
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ilSmallImages As System.Windows.Forms.ImageList
    Friend WithEvents ilLargeImages As System.Windows.Forms.ImageList
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents colID As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents colWorst As System.Windows.Forms.ColumnHeader
    Friend WithEvents colThreshold As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRaw1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRaw2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRaw3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRaw64 As System.Windows.Forms.ColumnHeader
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents timerAlarmSound As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreferencesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timerProcessAlarms As System.Windows.Forms.Timer
    Friend WithEvents ListViewMachines As System.Windows.Forms.ListView
    Friend WithEvents colMachine As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMachineStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents timerInboundHistoryItems As System.Windows.Forms.Timer
    Friend WithEvents UninstallServiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colLastUpdate As System.Windows.Forms.ColumnHeader
    Friend WithEvents timerUpdateMachines As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStripMachine As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ClearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowHiddenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IgnoreAlarmsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RebootToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents timerUpdateForwardQueueDisplay As System.Windows.Forms.Timer
    Friend WithEvents timerUpdateSMART As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowRouteAndVersionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents timerStatusClear As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStripSMART As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CustomAlarmDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ItemDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FeaturesOnDemandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer2 As System.Timers.Timer

End Class
