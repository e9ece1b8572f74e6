<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActiveAlarms
    Inherits BraveRo.FormEx

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Release Data Members
            m_localSiteName = Nothing
            m_remoteSiteName = Nothing
            m_realFormHeight = Nothing
            m_initialSaveDirectory = Nothing
            m_actualLocalSiteName = Nothing
            m_actualRemoteSiteName = Nothing

            'Release Components
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstActiveAlarms As System.Windows.Forms.ListView
    Friend WithEvents lblNoItems As System.Windows.Forms.Label
    Friend WithEvents clmDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmAlarmDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmInterface As System.Windows.Forms.ColumnHeader
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageListToolBar As System.Windows.Forms.ImageList
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLocalSite As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuRemoteSite As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents mnuRestoreFormDefaults As System.Windows.Forms.MenuItem
    Friend WithEvents ctxLocations As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuLocalSiteMenu As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuRemoteSiteMenu As WmuxCommonCS.CMenuItem
    Friend WithEvents mnuFileSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeperator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeperator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLocations As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeperator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuSites As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmActiveAlarms))
        Me.lstActiveAlarms = New System.Windows.Forms.ListView
        Me.clmDateTime = New System.Windows.Forms.ColumnHeader
        Me.clmAlarmDescription = New System.Windows.Forms.ColumnHeader
        Me.clmInterface = New System.Windows.Forms.ColumnHeader
        Me.lblNoItems = New System.Windows.Forms.Label
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog
        Me.ctxLocations = New System.Windows.Forms.ContextMenu
        Me.mnuLocalSiteMenu = New WmuxCommonCS.CMenuItem(Me.components)
        Me.mnuRemoteSiteMenu = New WmuxCommonCS.CMenuItem(Me.components)
        Me.ImageListToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuMain = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuFileSep1 = New System.Windows.Forms.MenuItem
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuSites = New System.Windows.Forms.MenuItem
        Me.mnuLocalSite = New WmuxCommonCS.CMenuItem(Me.components)
        Me.mnuRemoteSite = New WmuxCommonCS.CMenuItem(Me.components)
        Me.mnuViewSep1 = New System.Windows.Forms.MenuItem
        Me.mnuRefresh = New System.Windows.Forms.MenuItem
        Me.mnuRestoreFormDefaults = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAppHelp = New System.Windows.Forms.MenuItem
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlToolbar = New System.Windows.Forms.Panel
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbbSave = New System.Windows.Forms.ToolBarButton
        Me.tbbSeperator1 = New System.Windows.Forms.ToolBarButton
        Me.tbbRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbbSeperator2 = New System.Windows.Forms.ToolBarButton
        Me.tbbLocations = New System.Windows.Forms.ToolBarButton
        Me.tbbSeperator3 = New System.Windows.Forms.ToolBarButton
        Me.tbbClose = New System.Windows.Forms.ToolBarButton
        Me.pnlMain.SuspendLayout()
        Me.pnlToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstActiveAlarms
        '
        Me.lstActiveAlarms.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmDateTime, Me.clmAlarmDescription, Me.clmInterface})
        Me.lstActiveAlarms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstActiveAlarms.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstActiveAlarms.FullRowSelect = True
        Me.lstActiveAlarms.GridLines = True
        Me.lstActiveAlarms.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstActiveAlarms.Location = New System.Drawing.Point(0, 0)
        Me.lstActiveAlarms.MultiSelect = False
        Me.lstActiveAlarms.Name = "lstActiveAlarms"
        Me.lstActiveAlarms.Size = New System.Drawing.Size(657, 365)
        Me.lstActiveAlarms.TabIndex = 0
        Me.lstActiveAlarms.UseCompatibleStateImageBehavior = False
        Me.lstActiveAlarms.View = System.Windows.Forms.View.Details
        '
        'clmDateTime
        '
        Me.clmDateTime.Tag = "frmActiveAlarmsTxt_clmDateTime"
        Me.clmDateTime.Text = "Device Date & Time"
        Me.clmDateTime.Width = 151
        '
        'clmAlarmDescription
        '
        Me.clmAlarmDescription.Tag = "frmActiveAlarmsTxt_clmAlarmDescription"
        Me.clmAlarmDescription.Text = "Description"
        Me.clmAlarmDescription.Width = 305
        '
        'clmInterface
        '
        Me.clmInterface.Tag = "frmActiveAlarmsTxt_clmInterface"
        Me.clmInterface.Text = "Interface"
        Me.clmInterface.Width = 196
        '
        'lblNoItems
        '
        Me.lblNoItems.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNoItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNoItems.Location = New System.Drawing.Point(0, 0)
        Me.lblNoItems.Name = "lblNoItems"
        Me.lblNoItems.Size = New System.Drawing.Size(657, 365)
        Me.lblNoItems.TabIndex = 1
        Me.lblNoItems.Tag = "frmActiveAlarmsTxt_lblNoItems"
        Me.lblNoItems.Text = "Failed to retrieve active alarms."
        Me.lblNoItems.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoItems.Visible = False
        '
        'ctxLocations
        '
        Me.ctxLocations.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLocalSiteMenu, Me.mnuRemoteSiteMenu})
        '
        'mnuLocalSiteMenu
        '
        Me.mnuLocalSiteMenu.Index = 0
        Me.mnuLocalSiteMenu.MenuTextEnding = ""
        Me.mnuLocalSiteMenu.MenuTextPostfix = ""
        Me.mnuLocalSiteMenu.MenuTextPrefix = ""
        Me.mnuLocalSiteMenu.Text = "Site1"
        '
        'mnuRemoteSiteMenu
        '
        Me.mnuRemoteSiteMenu.Index = 1
        Me.mnuRemoteSiteMenu.MenuTextEnding = ""
        Me.mnuRemoteSiteMenu.MenuTextPostfix = ""
        Me.mnuRemoteSiteMenu.MenuTextPrefix = ""
        Me.mnuRemoteSiteMenu.Text = "Site2"
        '
        'ImageListToolBar
        '
        Me.ImageListToolBar.ImageStream = CType(resources.GetObject("ImageListToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListToolBar.Images.SetKeyName(0, "")
        Me.ImageListToolBar.Images.SetKeyName(1, "")
        Me.ImageListToolBar.Images.SetKeyName(2, "")
        Me.ImageListToolBar.Images.SetKeyName(3, "")
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSave, Me.mnuFileSep1, Me.mnuClose})
        Me.mnuFile.Tag = "genTxt_mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 0
        Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuSave.Tag = "genTxt_mnuSave"
        Me.mnuSave.Text = "&Save..."
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Index = 1
        Me.mnuFileSep1.Text = "-"
        '
        'mnuClose
        '
        Me.mnuClose.Index = 2
        Me.mnuClose.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuClose.Tag = "genTxt_mnuClose"
        Me.mnuClose.Text = "&Close"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSites, Me.mnuViewSep1, Me.mnuRefresh, Me.mnuRestoreFormDefaults})
        Me.mnuView.Tag = "genTxt_mnuView"
        Me.mnuView.Text = "&View"
        '
        'mnuSites
        '
        Me.mnuSites.Index = 0
        Me.mnuSites.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLocalSite, Me.mnuRemoteSite})
        Me.mnuSites.Tag = "genTxt_mnuSites"
        Me.mnuSites.Text = "Si&te"
        '
        'mnuLocalSite
        '
        Me.mnuLocalSite.Index = 0
        Me.mnuLocalSite.MenuTextEnding = ""
        Me.mnuLocalSite.MenuTextPostfix = ""
        Me.mnuLocalSite.MenuTextPrefix = ""
        Me.mnuLocalSite.Tag = "genTxt_LocalSite"
        Me.mnuLocalSite.Text = "Site1"
        '
        'mnuRemoteSite
        '
        Me.mnuRemoteSite.Index = 1
        Me.mnuRemoteSite.MenuTextEnding = ""
        Me.mnuRemoteSite.MenuTextPostfix = ""
        Me.mnuRemoteSite.MenuTextPrefix = ""
        Me.mnuRemoteSite.Tag = "genTxt_RemoteSite"
        Me.mnuRemoteSite.Text = "Site2"
        '
        'mnuViewSep1
        '
        Me.mnuViewSep1.Index = 1
        Me.mnuViewSep1.Text = "-"
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Index = 2
        Me.mnuRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuRefresh.Tag = "genTxt_mnuRefresh"
        Me.mnuRefresh.Text = "R&efresh"
        '
        'mnuRestoreFormDefaults
        '
        Me.mnuRestoreFormDefaults.Index = 3
        Me.mnuRestoreFormDefaults.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuRestoreFormDefaults.Tag = "genTxt_mnuRestoreFormDefaults"
        Me.mnuRestoreFormDefaults.Text = "&Restore Window Defaults"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 2
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAppHelp})
        Me.mnuHelp.Tag = "genTxt_mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.Index = 0
        Me.mnuAppHelp.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuAppHelp.Text = "<Manager>"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.lstActiveAlarms)
        Me.pnlMain.Controls.Add(Me.lblNoItems)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 45)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(657, 365)
        Me.pnlMain.TabIndex = 3
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.tbMain)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(657, 45)
        Me.pnlToolbar.TabIndex = 4
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbSave, Me.tbbSeperator1, Me.tbbRefresh, Me.tbbSeperator2, Me.tbbLocations, Me.tbbSeperator3, Me.tbbClose})
        Me.tbMain.ButtonSize = New System.Drawing.Size(90, 40)
        Me.tbMain.DropDownArrows = True
        Me.tbMain.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(657, 53)
        Me.tbMain.TabIndex = 3
        '
        'tbbSave
        '
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Tag = "genTxt_tbtnSave"
        Me.tbbSave.Text = "Save..."
        Me.tbbSave.ToolTipText = "Save to File"
        '
        'tbbSeperator1
        '
        Me.tbbSeperator1.Name = "tbbSeperator1"
        Me.tbbSeperator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbRefresh
        '
        Me.tbbRefresh.Name = "tbbRefresh"
        Me.tbbRefresh.Tag = "genTxt_tbtnRefresh"
        Me.tbbRefresh.Text = "     Refresh     "
        Me.tbbRefresh.ToolTipText = "Refresh"
        '
        'tbbSeperator2
        '
        Me.tbbSeperator2.Name = "tbbSeperator2"
        Me.tbbSeperator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbLocations
        '
        Me.tbbLocations.DropDownMenu = Me.ctxLocations
        Me.tbbLocations.Name = "tbbLocations"
        Me.tbbLocations.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbLocations.Tag = "frmActiveAlarmsTxt_tbtnLocations"
        Me.tbbLocations.Text = "Site"
        Me.tbbLocations.ToolTipText = "Select Site"
        '
        'tbbSeperator3
        '
        Me.tbbSeperator3.Name = "tbbSeperator3"
        Me.tbbSeperator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbClose
        '
        Me.tbbClose.Name = "tbbClose"
        Me.tbbClose.Tag = "genTxt_tbtnClose"
        Me.tbbClose.Text = "Close"
        Me.tbbClose.ToolTipText = "Close"
        '
        'frmActiveAlarms
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(657, 410)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlToolbar)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.mnuMain
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Name = "frmActiveAlarms"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "frmActiveAlarmsTitle"
        Me.Text = "Active Alarms"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlToolbar.ResumeLayout(False)
        Me.pnlToolbar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
