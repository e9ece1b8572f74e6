Imports WmuxCommonCS

Partial Class frmPerformanceMonitor1000
    Inherits BraveRo.FormEx

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
            If PMTrheshold IsNot Nothing Then PMTrheshold = Nothing
            If m_PMManager IsNot Nothing Then
                m_PMManager.Dispose()
                m_PMManager = Nothing
            End If
            RemoveHandler Me.sbMain.DrawItem, Me.StatusBarEvent
            StatusBarEvent = Nothing
            Me.sbMain.Panels.Clear()
            Me.sbMain.Dispose()
            If sbpReport IsNot Nothing Then
                sbpReport.Dispose()
                sbpReport = Nothing
            End If
            Me.sbpLine.Dispose()
            Me.sbpLine = Nothing
            pbQuery.Dispose()
            pbQuery = Nothing
            Me.sbMain = Nothing
            Me.Panel1.Controls.Remove(Me.sbMain)
            Me.xpSite.Dispose()
            Me.xpSite = Nothing
            Me.xpService.Dispose()
            Me.xpService = Nothing
            Me.xpInterval.Dispose()
            Me.xpInterval = Nothing
            Me.ilDrop.Dispose()
            Me.ilIntegrity.Dispose()
            Me.ttTooltip.Dispose()
            Me.tbbUpload.Dispose()
            Me.tbbUpload = Nothing
            Me.tbbSave.Dispose()
            Me.tbbSave = Nothing
            Me.tbbClear.Dispose()
            Me.tbbClear = Nothing
            Me.tbbThreshold.Dispose()
            Me.tbbThreshold = Nothing
            Me.tbbPane.Dispose()
            Me.tbbPane = Nothing
            Me.tbbClose.Dispose()
            Me.tbbClose = Nothing
            Me.tbpSeparator1.Dispose()
            Me.tbpSeparator1 = Nothing
            Me.tbpSeparator2.Dispose()
            Me.tbpSeparator2 = Nothing
            Me.tbpSeparator3.Dispose()
            Me.tbpSeparator3 = Nothing
            Me.tbMain.ImageList = Nothing
            Me.tbMain.Buttons.Clear()
            Me.tbMain.Dispose()
            Me.tbMain = Nothing
            Me.Panel3.Controls.Remove(Me.tbMain)
            If Me.mnuFileClear IsNot Nothing Then
                Me.mnuFileClear.Dispose()
                Me.mnuGeneral.MenuItems.Remove(Me.mnuFileClear)
            End If
            If Me.mnuFileClose IsNot Nothing Then
                Me.mnuFileClose.Dispose()
                Me.mnuGeneral.MenuItems.Remove(Me.mnuFileClose)
            End If
            If Me.mnuFile IsNot Nothing Then
                Me.mnuFile.Dispose()
                Me.mnuGeneral.MenuItems.Remove(Me.mnuFile)
            End If
            If Me.mnuSep1 IsNot Nothing Then
                Me.mnuSep1.Dispose()
                Me.mnuFile.MenuItems.Remove(Me.mnuSep1)
            End If
            Me.mnuGeneral.MenuItems.Remove(Me.mnuFile)
            If Me.mnuViewDefaults IsNot Nothing Then
                Me.mnuViewDefaults.Dispose()
                Me.mnuViewDefaults.MenuItems.Remove(Me.mnuFile)
            End If
            If Me.mnuViewPane IsNot Nothing Then
                Me.mnuViewPane.Dispose()
                Me.mnuViewPane.MenuItems.Remove(Me.mnuFile)
            End If
            If Me.mnuView IsNot Nothing Then
                Me.mnuView.Dispose()
                Me.mnuView.MenuItems.Remove(Me.mnuFile)
            End If
            If Me.mnuSep2 IsNot Nothing Then
                Me.mnuSep2.Dispose()
                Me.mnuView.MenuItems.Remove(Me.mnuSep2)
            End If
            Me.mnuGeneral.MenuItems.Remove(Me.mnuView)
            If Me.mnuConfigurationThreshold IsNot Nothing Then
                Me.mnuConfigurationThreshold.Dispose()
                Me.mnuConfiguration.MenuItems.Remove(Me.mnuFile)
            End If
            If Me.mnuConfiguration IsNot Nothing Then
                Me.mnuConfiguration.Dispose()
                Me.mnuGeneral.MenuItems.Remove(Me.mnuFile)
            End If
            Me.mnuGeneral.MenuItems.Clear()
            Me.mnuGeneral.Dispose()
            Me.mnuGeneral = Nothing
            If components IsNot Nothing Then
                components.Dispose()
            End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CommonDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ilIntegrity As System.Windows.Forms.ImageList
    Friend WithEvents ttTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents ilDrop As System.Windows.Forms.ImageList
    Friend WithEvents mnuGeneral As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConfiguration As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConfigurationThreshold As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClear As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileUpload As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewPane As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents tbbUpload As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPane As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbThreshold As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlQuery As System.Windows.Forms.Panel
    Friend WithEvents pnlQueryMain As System.Windows.Forms.Panel
    Friend WithEvents xpInterval As XPanderControl.XPander
    Friend WithEvents pnlSep2 As System.Windows.Forms.Panel
    Friend WithEvents xpService As XPanderControl.XPander
    Friend WithEvents pnlSep1 As System.Windows.Forms.Panel
    Friend WithEvents xpSite As XPanderControl.XPander
    Friend WithEvents lblReport As WmuxCommonCS.LabelGradient
    Friend WithEvents sbpReport As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpLine As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents q As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlReport As System.Windows.Forms.Panel
    Friend WithEvents LvwPM As System.Windows.Forms.ListView
    Friend WithEvents tbpSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbpSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbpSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents rbtSiteRemote As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSiteLocal As System.Windows.Forms.RadioButton
    Friend WithEvents tbbClear As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuViewDefaults As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents tvwInterface As System.Windows.Forms.TreeView
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents rbtIntervalDay As System.Windows.Forms.RadioButton
    Friend WithEvents rbtInterval15 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtIntervalCurr As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSiteSep2 As System.Windows.Forms.Panel
    Friend WithEvents pnlSiteSep1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Help Menu
    ''' </summary>
    ''' <remarks></remarks>
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Required by the Windows Form Designer
    ''' </summary>
    ''' <remarks></remarks>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPerformanceMonitor1000))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ilDrop = New System.Windows.Forms.ImageList(Me.components)
        Me.ilIntegrity = New System.Windows.Forms.ImageList(Me.components)
        Me.CommonDialog = New System.Windows.Forms.SaveFileDialog
        Me.ttTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuGeneral = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileUpload = New System.Windows.Forms.MenuItem
        Me.mnuSep1 = New System.Windows.Forms.MenuItem
        Me.mnuFileSave = New System.Windows.Forms.MenuItem
        Me.mnuFileClear = New System.Windows.Forms.MenuItem
        Me.mnuSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFileClose = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewPane = New System.Windows.Forms.MenuItem
        Me.mnuViewSep1 = New System.Windows.Forms.MenuItem
        Me.mnuViewDefaults = New System.Windows.Forms.MenuItem
        Me.mnuConfiguration = New System.Windows.Forms.MenuItem
        Me.mnuConfigurationThreshold = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAppHelp = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbbUpload = New System.Windows.Forms.ToolBarButton
        Me.tbbSave = New System.Windows.Forms.ToolBarButton
        Me.tbbClear = New System.Windows.Forms.ToolBarButton
        Me.tbpSeparator1 = New System.Windows.Forms.ToolBarButton
        Me.tbbThreshold = New System.Windows.Forms.ToolBarButton
        Me.tbpSeparator2 = New System.Windows.Forms.ToolBarButton
        Me.tbbPane = New System.Windows.Forms.ToolBarButton
        Me.tbpSeparator3 = New System.Windows.Forms.ToolBarButton
        Me.tbbClose = New System.Windows.Forms.ToolBarButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.sbMain = New System.Windows.Forms.StatusBar
        Me.sbpReport = New System.Windows.Forms.StatusBarPanel
        Me.sbpLine = New System.Windows.Forms.StatusBarPanel
        Me.q = New System.Windows.Forms.StatusBarPanel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlReport = New System.Windows.Forms.Panel
        Me.LvwPM = New System.Windows.Forms.ListView
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlQuery = New System.Windows.Forms.Panel
        Me.pnlQueryMain = New System.Windows.Forms.Panel
        Me.xpInterval = New XPanderControl.XPander
        Me.rbtIntervalDay = New System.Windows.Forms.RadioButton
        Me.rbtInterval15 = New System.Windows.Forms.RadioButton
        Me.rbtIntervalCurr = New System.Windows.Forms.RadioButton
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.pnlSep2 = New System.Windows.Forms.Panel
        Me.xpService = New XPanderControl.XPander
        Me.tvwInterface = New System.Windows.Forms.TreeView
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.pnlSep1 = New System.Windows.Forms.Panel
        Me.xpSite = New XPanderControl.XPander
        Me.rbtSiteRemote = New System.Windows.Forms.RadioButton
        Me.pnlSiteSep2 = New System.Windows.Forms.Panel
        Me.rbtSiteLocal = New System.Windows.Forms.RadioButton
        Me.pnlSiteSep1 = New System.Windows.Forms.Panel
        Me.lblReport = New WmuxCommonCS.LabelGradient
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.sbpReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.q, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        Me.pnlQuery.SuspendLayout()
        Me.pnlQueryMain.SuspendLayout()
        Me.xpInterval.SuspendLayout()
        Me.xpService.SuspendLayout()
        Me.xpSite.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'ilDrop
        '
        Me.ilDrop.ImageStream = CType(resources.GetObject("ilDrop.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilDrop.TransparentColor = System.Drawing.Color.Transparent
        Me.ilDrop.Images.SetKeyName(0, "Play.png")
        Me.ilDrop.Images.SetKeyName(1, "")
        Me.ilDrop.Images.SetKeyName(2, "")
        Me.ilDrop.Images.SetKeyName(3, "")
        Me.ilDrop.Images.SetKeyName(4, "")
        Me.ilDrop.Images.SetKeyName(5, "")
        '
        'ilIntegrity
        '
        Me.ilIntegrity.ImageStream = CType(resources.GetObject("ilIntegrity.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIntegrity.TransparentColor = System.Drawing.Color.White
        Me.ilIntegrity.Images.SetKeyName(0, "")
        Me.ilIntegrity.Images.SetKeyName(1, "")
        '
        'ttTooltip
        '
        Me.ttTooltip.AutomaticDelay = 100
        Me.ttTooltip.AutoPopDelay = 10000
        Me.ttTooltip.InitialDelay = 10
        Me.ttTooltip.ReshowDelay = 100
        Me.ttTooltip.ShowAlways = True
        '
        'mnuGeneral
        '
        Me.mnuGeneral.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuConfiguration, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileUpload, Me.mnuSep1, Me.mnuFileSave, Me.mnuFileClear, Me.mnuSep2, Me.mnuFileClose})
        Me.mnuFile.Tag = "genTxt_mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuFileUpload
        '
        Me.mnuFileUpload.Index = 0
        Me.mnuFileUpload.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.mnuFileUpload.Tag = "frmPerformanceMonitorTxt_mnuFileUpload"
        Me.mnuFileUpload.Text = "&Get Data"
        '
        'mnuSep1
        '
        Me.mnuSep1.Index = 1
        Me.mnuSep1.Text = "-"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Enabled = False
        Me.mnuFileSave.Index = 2
        Me.mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuFileSave.Tag = "genTxt_mnuSave"
        Me.mnuFileSave.Text = "&Save..."
        '
        'mnuFileClear
        '
        Me.mnuFileClear.Enabled = False
        Me.mnuFileClear.Index = 3
        Me.mnuFileClear.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuFileClear.Tag = "genTxtClear"
        Me.mnuFileClear.Text = "C&lear"
        '
        'mnuSep2
        '
        Me.mnuSep2.Index = 4
        Me.mnuSep2.Text = "-"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Index = 5
        Me.mnuFileClose.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.mnuFileClose.Tag = "genTxt_mnuClose"
        Me.mnuFileClose.Text = "&Close"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewPane, Me.mnuViewSep1, Me.mnuViewDefaults})
        Me.mnuView.Tag = "genTxt_mnuView"
        Me.mnuView.Text = "&View"
        '
        'mnuViewPane
        '
        Me.mnuViewPane.Checked = True
        Me.mnuViewPane.Index = 0
        Me.mnuViewPane.RadioCheck = True
        Me.mnuViewPane.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuViewPane.Tag = "frmPerformanceMonitorTxt_mnuViewPane"
        Me.mnuViewPane.Text = "Selection &Pane"
        '
        'mnuViewSep1
        '
        Me.mnuViewSep1.Index = 1
        Me.mnuViewSep1.Text = "-"
        '
        'mnuViewDefaults
        '
        Me.mnuViewDefaults.Index = 2
        Me.mnuViewDefaults.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuViewDefaults.Tag = "genTxt_mnuRestoreFormDefaults"
        Me.mnuViewDefaults.Text = "&Restore Window Defaults"
        '
        'mnuConfiguration
        '
        Me.mnuConfiguration.Index = 2
        Me.mnuConfiguration.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuConfigurationThreshold})
        Me.mnuConfiguration.Tag = "genTxt_mnuConfiguration"
        Me.mnuConfiguration.Text = "&Configuration"
        '
        'mnuConfigurationThreshold
        '
        Me.mnuConfigurationThreshold.Index = 0
        Me.mnuConfigurationThreshold.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuConfigurationThreshold.Tag = "frmPerformanceMonitorTxt_mnuConfigurationThreshold"
        Me.mnuConfigurationThreshold.Text = "&Thresholds..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 3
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
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.tbMain)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(700, 45)
        Me.Panel3.TabIndex = 0
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.AutoSize = False
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbUpload, Me.tbbSave, Me.tbbClear, Me.tbpSeparator1, Me.tbbThreshold, Me.tbpSeparator2, Me.tbbPane, Me.tbpSeparator3, Me.tbbClose})
        Me.tbMain.ButtonSize = New System.Drawing.Size(90, 40)
        Me.tbMain.DropDownArrows = True
        Me.tbMain.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMain.ImageList = Me.ilDrop
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(700, 46)
        Me.tbMain.TabIndex = 0
        '
        'tbbUpload
        '
        Me.tbbUpload.ImageIndex = 0
        Me.tbbUpload.Name = "tbbUpload"
        Me.tbbUpload.Tag = "frmPerformanceMonitorTxt_mnuFileUpload"
        Me.tbbUpload.Text = "Get Data"
        Me.tbbUpload.ToolTipText = "Get Data"
        '
        'tbbSave
        '
        Me.tbbSave.Enabled = False
        Me.tbbSave.ImageIndex = 2
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Tag = "genTxt_mnuSave"
        Me.tbbSave.Text = "Save..."
        Me.tbbSave.ToolTipText = "Save to File"
        '
        'tbbClear
        '
        Me.tbbClear.Enabled = False
        Me.tbbClear.ImageIndex = 5
        Me.tbbClear.Name = "tbbClear"
        Me.tbbClear.Tag = "genTxtClear"
        Me.tbbClear.Text = "Clear"
        Me.tbbClear.ToolTipText = "Clear"
        '
        'tbpSeparator1
        '
        Me.tbpSeparator1.Name = "tbpSeparator1"
        Me.tbpSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbThreshold
        '
        Me.tbbThreshold.ImageIndex = 1
        Me.tbbThreshold.Name = "tbbThreshold"
        Me.tbbThreshold.Tag = "frmPerformanceMonitorTxt_mnuConfigurationThreshold"
        Me.tbbThreshold.Text = "Thresholds..."
        Me.tbbThreshold.ToolTipText = "Edit Thresholds"
        '
        'tbpSeparator2
        '
        Me.tbpSeparator2.Name = "tbpSeparator2"
        Me.tbpSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPane
        '
        Me.tbbPane.ImageIndex = 3
        Me.tbbPane.Name = "tbbPane"
        Me.tbbPane.Pushed = True
        Me.tbbPane.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbPane.Tag = "frmPerformanceMonitorTxt_mnuViewPane"
        Me.tbbPane.Text = "Selection Pane"
        Me.tbbPane.ToolTipText = "Show/Hide Selection Pane"
        '
        'tbpSeparator3
        '
        Me.tbpSeparator3.Name = "tbpSeparator3"
        Me.tbpSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbClose
        '
        Me.tbbClose.ImageIndex = 4
        Me.tbbClose.Name = "tbbClose"
        Me.tbbClose.Tag = "genTxt_tbtnClose"
        Me.tbbClose.Text = "Close"
        Me.tbbClose.ToolTipText = "Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.sbMain)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 465)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(700, 24)
        Me.Panel1.TabIndex = 2
        '
        'sbMain
        '
        Me.sbMain.Location = New System.Drawing.Point(0, 0)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(700, 24)
        Me.sbMain.TabIndex = 0
        Me.sbMain.Text = "StatusBar1"
        '
        'sbpReport
        '
        Me.sbpReport.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpReport.Name = "sbpReport"
        Me.sbpReport.Width = 492
        '
        'sbpLine
        '
        Me.sbpLine.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpLine.MinWidth = 150
        Me.sbpLine.Name = "sbpLine"
        Me.sbpLine.Width = 150
        '
        'q
        '
        Me.q.Name = "q"
        Me.q.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlReport)
        Me.Panel2.Controls.Add(Me.Splitter3)
        Me.Panel2.Controls.Add(Me.pnlQuery)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 45)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(700, 420)
        Me.Panel2.TabIndex = 1
        '
        'pnlReport
        '
        Me.pnlReport.BackColor = System.Drawing.SystemColors.Desktop
        Me.pnlReport.Controls.Add(Me.LvwPM)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(217, 0)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(483, 420)
        Me.pnlReport.TabIndex = 2
        '
        'LvwPM
        '
        Me.LvwPM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvwPM.FullRowSelect = True
        Me.LvwPM.GridLines = True
        Me.LvwPM.Location = New System.Drawing.Point(0, 0)
        Me.LvwPM.Name = "LvwPM"
        Me.LvwPM.Size = New System.Drawing.Size(483, 420)
        Me.LvwPM.TabIndex = 0
        Me.LvwPM.UseCompatibleStateImageBehavior = False
        Me.LvwPM.View = System.Windows.Forms.View.Details
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter3.Location = New System.Drawing.Point(211, 0)
        Me.Splitter3.MinExtra = 160
        Me.Splitter3.MinSize = 160
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(6, 420)
        Me.Splitter3.TabIndex = 1
        Me.Splitter3.TabStop = False
        '
        'pnlQuery
        '
        Me.pnlQuery.AutoScroll = True
        Me.pnlQuery.AutoScrollMinSize = New System.Drawing.Size(160, 415)
        Me.pnlQuery.BackColor = System.Drawing.SystemColors.Control
        Me.pnlQuery.Controls.Add(Me.pnlQueryMain)
        Me.pnlQuery.Controls.Add(Me.lblReport)
        Me.pnlQuery.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlQuery.Location = New System.Drawing.Point(0, 0)
        Me.pnlQuery.Name = "pnlQuery"
        Me.pnlQuery.Size = New System.Drawing.Size(211, 420)
        Me.pnlQuery.TabIndex = 0
        '
        'pnlQueryMain
        '
        Me.pnlQueryMain.Controls.Add(Me.xpInterval)
        Me.pnlQueryMain.Controls.Add(Me.pnlSep2)
        Me.pnlQueryMain.Controls.Add(Me.xpService)
        Me.pnlQueryMain.Controls.Add(Me.pnlSep1)
        Me.pnlQueryMain.Controls.Add(Me.xpSite)
        Me.pnlQueryMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlQueryMain.Location = New System.Drawing.Point(0, 24)
        Me.pnlQueryMain.Name = "pnlQueryMain"
        Me.pnlQueryMain.Padding = New System.Windows.Forms.Padding(8, 8, 8, 0)
        Me.pnlQueryMain.Size = New System.Drawing.Size(211, 396)
        Me.pnlQueryMain.TabIndex = 1
        '
        'xpInterval
        '
        Me.xpInterval.AllowDrop = True
        Me.xpInterval.BackColor = System.Drawing.SystemColors.Control
        Me.xpInterval.CaptionColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xpInterval.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpInterval.CaptionHeight = 24
        Me.xpInterval.CaptionText = "Interval"
        Me.xpInterval.CaptionTextColor = System.Drawing.SystemColors.WindowText
        Me.xpInterval.CaptionTextHighlightColor = System.Drawing.SystemColors.ControlDark
        Me.xpInterval.Controls.Add(Me.rbtIntervalDay)
        Me.xpInterval.Controls.Add(Me.rbtInterval15)
        Me.xpInterval.Controls.Add(Me.rbtIntervalCurr)
        Me.xpInterval.Controls.Add(Me.Panel8)
        Me.xpInterval.Dock = System.Windows.Forms.DockStyle.Top
        Me.xpInterval.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpInterval.ForeColor = System.Drawing.SystemColors.WindowText
        Me.xpInterval.Location = New System.Drawing.Point(8, 281)
        Me.xpInterval.Name = "xpInterval"
        Me.xpInterval.Padding = New System.Windows.Forms.Padding(16, 24, 4, 4)
        Me.xpInterval.Size = New System.Drawing.Size(195, 104)
        Me.xpInterval.TabIndex = 4
        Me.xpInterval.Tag = 0
        '
        'rbtIntervalDay
        '
        Me.rbtIntervalDay.BackColor = System.Drawing.SystemColors.Control
        Me.rbtIntervalDay.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtIntervalDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtIntervalDay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtIntervalDay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtIntervalDay.Location = New System.Drawing.Point(16, 76)
        Me.rbtIntervalDay.Name = "rbtIntervalDay"
        Me.rbtIntervalDay.Size = New System.Drawing.Size(175, 22)
        Me.rbtIntervalDay.TabIndex = 3
        Me.rbtIntervalDay.Tag = "frmPerformanceMonitorTxt_rbtIntervalDay"
        Me.rbtIntervalDay.Text = "Daily"
        Me.rbtIntervalDay.UseVisualStyleBackColor = False
        '
        'rbtInterval15
        '
        Me.rbtInterval15.BackColor = System.Drawing.SystemColors.Control
        Me.rbtInterval15.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtInterval15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtInterval15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtInterval15.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtInterval15.Location = New System.Drawing.Point(16, 54)
        Me.rbtInterval15.Name = "rbtInterval15"
        Me.rbtInterval15.Size = New System.Drawing.Size(175, 22)
        Me.rbtInterval15.TabIndex = 2
        Me.rbtInterval15.Tag = "frmPerformanceMonitorTxt_rbtInterval15"
        Me.rbtInterval15.Text = "15 Minutes"
        Me.rbtInterval15.UseVisualStyleBackColor = False
        '
        'rbtIntervalCurr
        '
        Me.rbtIntervalCurr.BackColor = System.Drawing.SystemColors.Control
        Me.rbtIntervalCurr.Checked = True
        Me.rbtIntervalCurr.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtIntervalCurr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtIntervalCurr.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtIntervalCurr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtIntervalCurr.Location = New System.Drawing.Point(16, 32)
        Me.rbtIntervalCurr.Name = "rbtIntervalCurr"
        Me.rbtIntervalCurr.Size = New System.Drawing.Size(175, 22)
        Me.rbtIntervalCurr.TabIndex = 1
        Me.rbtIntervalCurr.TabStop = True
        Me.rbtIntervalCurr.Tag = "frmPerformanceMonitorTxt_rbtIntervalCurr"
        Me.rbtIntervalCurr.Text = "Current"
        Me.rbtIntervalCurr.UseVisualStyleBackColor = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.SystemColors.Control
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(16, 24)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(175, 8)
        Me.Panel8.TabIndex = 0
        '
        'pnlSep2
        '
        Me.pnlSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSep2.Location = New System.Drawing.Point(8, 270)
        Me.pnlSep2.Name = "pnlSep2"
        Me.pnlSep2.Size = New System.Drawing.Size(195, 11)
        Me.pnlSep2.TabIndex = 3
        '
        'xpService
        '
        Me.xpService.AllowDrop = True
        Me.xpService.BackColor = System.Drawing.SystemColors.Control
        Me.xpService.CaptionColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xpService.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpService.CaptionHeight = 24
        Me.xpService.CaptionText = "Interface"
        Me.xpService.CaptionTextColor = System.Drawing.SystemColors.WindowText
        Me.xpService.CaptionTextHighlightColor = System.Drawing.SystemColors.ControlDark
        Me.xpService.Controls.Add(Me.tvwInterface)
        Me.xpService.Controls.Add(Me.Panel7)
        Me.xpService.Dock = System.Windows.Forms.DockStyle.Top
        Me.xpService.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpService.ForeColor = System.Drawing.SystemColors.WindowText
        Me.xpService.Location = New System.Drawing.Point(8, 102)
        Me.xpService.Name = "xpService"
        Me.xpService.Padding = New System.Windows.Forms.Padding(14, 24, 4, 2)
        Me.xpService.Size = New System.Drawing.Size(195, 168)
        Me.xpService.TabIndex = 2
        Me.xpService.Tag = 2
        '
        'tvwInterface
        '
        Me.tvwInterface.BackColor = System.Drawing.SystemColors.Control
        Me.tvwInterface.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwInterface.CheckBoxes = True
        Me.tvwInterface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwInterface.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwInterface.Indent = 24
        Me.tvwInterface.ItemHeight = 16
        Me.tvwInterface.Location = New System.Drawing.Point(14, 32)
        Me.tvwInterface.Name = "tvwInterface"
        Me.tvwInterface.Scrollable = False
        Me.tvwInterface.ShowLines = False
        Me.tvwInterface.ShowPlusMinus = False
        Me.tvwInterface.Size = New System.Drawing.Size(177, 134)
        Me.tvwInterface.TabIndex = 1
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.SystemColors.Control
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(14, 24)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(177, 8)
        Me.Panel7.TabIndex = 0
        '
        'pnlSep1
        '
        Me.pnlSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSep1.Location = New System.Drawing.Point(8, 91)
        Me.pnlSep1.Name = "pnlSep1"
        Me.pnlSep1.Size = New System.Drawing.Size(195, 11)
        Me.pnlSep1.TabIndex = 1
        '
        'xpSite
        '
        Me.xpSite.AllowDrop = True
        Me.xpSite.BackColor = System.Drawing.SystemColors.Control
        Me.xpSite.CaptionColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xpSite.CaptionFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpSite.CaptionHeight = 24
        Me.xpSite.CaptionText = "Site"
        Me.xpSite.CaptionTextColor = System.Drawing.SystemColors.WindowText
        Me.xpSite.CaptionTextHighlightColor = System.Drawing.SystemColors.ControlDark
        Me.xpSite.Controls.Add(Me.rbtSiteRemote)
        Me.xpSite.Controls.Add(Me.pnlSiteSep2)
        Me.xpSite.Controls.Add(Me.rbtSiteLocal)
        Me.xpSite.Controls.Add(Me.pnlSiteSep1)
        Me.xpSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.xpSite.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpSite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.xpSite.Location = New System.Drawing.Point(8, 8)
        Me.xpSite.Name = "xpSite"
        Me.xpSite.Padding = New System.Windows.Forms.Padding(16, 24, 4, 4)
        Me.xpSite.Size = New System.Drawing.Size(195, 83)
        Me.xpSite.TabIndex = 0
        Me.xpSite.Tag = 3
        '
        'rbtSiteRemote
        '
        Me.rbtSiteRemote.BackColor = System.Drawing.SystemColors.Control
        Me.rbtSiteRemote.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtSiteRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtSiteRemote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSiteRemote.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtSiteRemote.Location = New System.Drawing.Point(16, 58)
        Me.rbtSiteRemote.Name = "rbtSiteRemote"
        Me.rbtSiteRemote.Size = New System.Drawing.Size(175, 14)
        Me.rbtSiteRemote.TabIndex = 3
        Me.rbtSiteRemote.Tag = "genTxt_RemoteSite"
        Me.rbtSiteRemote.Text = "Site2"
        Me.rbtSiteRemote.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.rbtSiteRemote.UseVisualStyleBackColor = False
        '
        'pnlSiteSep2
        '
        Me.pnlSiteSep2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSiteSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSiteSep2.Location = New System.Drawing.Point(16, 46)
        Me.pnlSiteSep2.Name = "pnlSiteSep2"
        Me.pnlSiteSep2.Size = New System.Drawing.Size(175, 12)
        Me.pnlSiteSep2.TabIndex = 2
        '
        'rbtSiteLocal
        '
        Me.rbtSiteLocal.BackColor = System.Drawing.SystemColors.Control
        Me.rbtSiteLocal.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtSiteLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtSiteLocal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtSiteLocal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtSiteLocal.Location = New System.Drawing.Point(16, 32)
        Me.rbtSiteLocal.Name = "rbtSiteLocal"
        Me.rbtSiteLocal.Size = New System.Drawing.Size(175, 14)
        Me.rbtSiteLocal.TabIndex = 1
        Me.rbtSiteLocal.TabStop = True
        Me.rbtSiteLocal.Tag = "genTxt_LocalSite"
        Me.rbtSiteLocal.Text = "Site1"
        Me.rbtSiteLocal.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.rbtSiteLocal.UseVisualStyleBackColor = False
        '
        'pnlSiteSep1
        '
        Me.pnlSiteSep1.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSiteSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSiteSep1.Location = New System.Drawing.Point(16, 24)
        Me.pnlSiteSep1.Name = "pnlSiteSep1"
        Me.pnlSiteSep1.Size = New System.Drawing.Size(175, 8)
        Me.pnlSiteSep1.TabIndex = 0
        '
        'lblReport
        '
        Me.lblReport.BorderStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.lblReport.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblReport.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblReport.GradientColorOne = System.Drawing.SystemColors.Highlight
        Me.lblReport.GradientColorTwo = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblReport.Location = New System.Drawing.Point(0, 0)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(211, 24)
        Me.lblReport.TabIndex = 0
        Me.lblReport.Tag = "frmPerformanceMonitorTxt_lblReport"
        Me.lblReport.Text = "Report Selection"
        Me.lblReport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmPerformanceMonitor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(700, 489)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.mnuGeneral
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(536, 384)
        Me.Name = "frmPerformanceMonitor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "frmPerformanceMonitorTitle"
        Me.Text = "Performance Monitoring Report"
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.sbpReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.q, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        Me.pnlQuery.ResumeLayout(False)
        Me.pnlQueryMain.ResumeLayout(False)
        Me.xpInterval.ResumeLayout(False)
        Me.xpService.ResumeLayout(False)
        Me.xpSite.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
