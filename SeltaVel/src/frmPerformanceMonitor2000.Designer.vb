<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPerformanceMonitor2000
    Inherits BraveRo.FormEx

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
            RemoveHandler statusbar.DrawItem, StatusBarEvent
            If Not (PMTrheshold Is Nothing) Then
                PMTrheshold.Dispose()
                PMTrheshold = Nothing
            End If
            'removing event handled is needed for controller and model objects.
            If Not (m_PMManager Is Nothing) Then
                m_PMManager.Dispose()
                m_PMManager = Nothing
            End If
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPerformanceMonitor2000))
        Me.ilIntegrity = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CommonDialog = New System.Windows.Forms.SaveFileDialog()
        Me.ttTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.menustrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileUpload = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewPane = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewDefaults = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigurationThreshold = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolstrip = New System.Windows.Forms.ToolStrip()
        Me.tbbUpload = New System.Windows.Forms.ToolStripButton()
        Me.tbbSave = New System.Windows.Forms.ToolStripButton()
        Me.tbbClear = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbbThreshold = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbbPane = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbbClose = New System.Windows.Forms.ToolStripButton()
        Me.ilDrop = New System.Windows.Forms.ImageList(Me.components)
        Me.splContainer = New System.Windows.Forms.SplitContainer()
        Me.pnlQuery = New XPExplorerBar.TaskPane()
        Me.xpSite = New XPExplorerBar.Expando()
        Me.rbtSiteLocal = New System.Windows.Forms.RadioButton()
        Me.rbtSiteRemote = New System.Windows.Forms.RadioButton()
        Me.xpService = New XPExplorerBar.Expando()
        Me.rbtnAir = New System.Windows.Forms.RadioButton()
        Me.cbxEthernet = New System.Windows.Forms.ComboBox()
        Me.rbtnEthernet = New System.Windows.Forms.RadioButton()
        Me.rbtnTDM = New System.Windows.Forms.RadioButton()
        Me.cbxTDM = New System.Windows.Forms.ComboBox()
        Me.xpInterval = New XPExplorerBar.Expando()
        Me.rbtIntervalCurr = New System.Windows.Forms.RadioButton()
        Me.rbtInterval15 = New System.Windows.Forms.RadioButton()
        Me.rbtIntervalDay = New System.Windows.Forms.RadioButton()
        Me.lblReport = New WmuxCommonCS.LabelGradient()
        Me.LvwPM = New System.Windows.Forms.ListView()
        Me.statusbar = New System.Windows.Forms.StatusBar()
        Me.sbpReport = New System.Windows.Forms.StatusBarPanel()
        Me.sbpLine = New System.Windows.Forms.StatusBarPanel()
        Me.menustrip.SuspendLayout()
        Me.toolstrip.SuspendLayout()
        Me.splContainer.Panel1.SuspendLayout()
        Me.splContainer.Panel2.SuspendLayout()
        Me.splContainer.SuspendLayout()
        CType(Me.pnlQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlQuery.SuspendLayout()
        CType(Me.xpSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xpSite.SuspendLayout()
        CType(Me.xpService, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xpService.SuspendLayout()
        CType(Me.xpInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xpInterval.SuspendLayout()
        CType(Me.sbpReport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ilIntegrity
        '
        Me.ilIntegrity.ImageStream = CType(resources.GetObject("ilIntegrity.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilIntegrity.TransparentColor = System.Drawing.Color.White
        Me.ilIntegrity.Images.SetKeyName(0, "")
        Me.ilIntegrity.Images.SetKeyName(1, "")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'ttTooltip
        '
        Me.ttTooltip.AutomaticDelay = 100
        Me.ttTooltip.AutoPopDelay = 10000
        Me.ttTooltip.InitialDelay = 10
        Me.ttTooltip.ReshowDelay = 100
        Me.ttTooltip.ShowAlways = True
        '
        'menustrip
        '
        Me.menustrip.BackColor = System.Drawing.SystemColors.Control
        Me.menustrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem, Me.ConfigurationToolStripMenuItem, Me.mnuHelp})
        Me.menustrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.menustrip.Location = New System.Drawing.Point(0, 0)
        Me.menustrip.Name = "menustrip"
        Me.menustrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.menustrip.Size = New System.Drawing.Size(700, 24)
        Me.menustrip.TabIndex = 0
        Me.menustrip.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileUpload, Me.ToolStripMenuItem1, Me.mnuFileSave, Me.mnuFileClear, Me.ToolStripMenuItem2, Me.mnuFileClose})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Tag = "genTxt_mnuFile"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuFileUpload
        '
        Me.mnuFileUpload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFileUpload.Name = "mnuFileUpload"
        Me.mnuFileUpload.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuFileUpload.Size = New System.Drawing.Size(156, 22)
        Me.mnuFileUpload.Tag = "frmPerformanceMonitorTxt_mnuFileUpload"
        Me.mnuFileUpload.Text = "&Get Data"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(153, 6)
        '
        'mnuFileSave
        '
        Me.mnuFileSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFileSave.Enabled = False
        Me.mnuFileSave.Name = "mnuFileSave"
        Me.mnuFileSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSave.Size = New System.Drawing.Size(156, 22)
        Me.mnuFileSave.Tag = "genTxt_mnuSave"
        Me.mnuFileSave.Text = "&Save..."
        '
        'mnuFileClear
        '
        Me.mnuFileClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFileClear.Name = "mnuFileClear"
        Me.mnuFileClear.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuFileClear.Size = New System.Drawing.Size(156, 22)
        Me.mnuFileClear.Tag = "genTxtClear"
        Me.mnuFileClear.Text = "C&lear"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 6)
        '
        'mnuFileClose
        '
        Me.mnuFileClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.mnuFileClose.Size = New System.Drawing.Size(156, 22)
        Me.mnuFileClose.Tag = "genTxt_mnuClose"
        Me.mnuFileClose.Text = "&Close"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewPane, Me.ToolStripMenuItem3, Me.mnuViewDefaults})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewToolStripMenuItem.Tag = "genTxt_mnuView"
        Me.ViewToolStripMenuItem.Text = "&View"
        Me.ViewToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'mnuViewPane
        '
        Me.mnuViewPane.Checked = True
        Me.mnuViewPane.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewPane.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuViewPane.Name = "mnuViewPane"
        Me.mnuViewPane.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuViewPane.Size = New System.Drawing.Size(235, 22)
        Me.mnuViewPane.Tag = "frmPerformanceMonitorTxt_mnuViewPane"
        Me.mnuViewPane.Text = "Selection &Pane"
        Me.mnuViewPane.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(232, 6)
        '
        'mnuViewDefaults
        '
        Me.mnuViewDefaults.Name = "mnuViewDefaults"
        Me.mnuViewDefaults.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuViewDefaults.Size = New System.Drawing.Size(235, 22)
        Me.mnuViewDefaults.Tag = "genTxt_mnuRestoreFormDefaults"
        Me.mnuViewDefaults.Text = "&Restore Window Defaults"
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfigurationThreshold})
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(84, 20)
        Me.ConfigurationToolStripMenuItem.Tag = "genTxt_mnuConfiguration"
        Me.ConfigurationToolStripMenuItem.Text = "&Configuration"
        '
        'mnuConfigurationThreshold
        '
        Me.mnuConfigurationThreshold.Name = "mnuConfigurationThreshold"
        Me.mnuConfigurationThreshold.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuConfigurationThreshold.Size = New System.Drawing.Size(176, 22)
        Me.mnuConfigurationThreshold.Tag = "frmPerformanceMonitorTxt_mnuConfigurationThreshold"
        Me.mnuConfigurationThreshold.Text = "&Thresholds..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppHelp})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Tag = "genTxt_mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.Name = "mnuAppHelp"
        Me.mnuAppHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuAppHelp.Size = New System.Drawing.Size(151, 22)
        Me.mnuAppHelp.Text = "<Manager>"
        '
        'toolstrip
        '
        Me.toolstrip.AutoSize = False
        Me.toolstrip.BackColor = System.Drawing.SystemColors.Control
        Me.toolstrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbbUpload, Me.tbbSave, Me.tbbClear, Me.ToolStripSeparator1, Me.tbbThreshold, Me.ToolStripSeparator2, Me.tbbPane, Me.ToolStripSeparator3, Me.tbbClose})
        Me.toolstrip.Location = New System.Drawing.Point(0, 24)
        Me.toolstrip.Name = "toolstrip"
        Me.toolstrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.toolstrip.Size = New System.Drawing.Size(700, 48)
        Me.toolstrip.Stretch = True
        Me.toolstrip.TabIndex = 1
        Me.toolstrip.Text = "ToolStrip1"
        '
        'tbbUpload
        '
        Me.tbbUpload.AutoSize = False
        Me.tbbUpload.Image = CType(resources.GetObject("tbbUpload.Image"), System.Drawing.Image)
        Me.tbbUpload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbUpload.Name = "tbbUpload"
        Me.tbbUpload.Size = New System.Drawing.Size(90, 40)
        Me.tbbUpload.Tag = "frmPerformanceMonitorTxt_mnuFileUpload"
        Me.tbbUpload.Text = "Get Data"
        Me.tbbUpload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbUpload.ToolTipText = "Get Data"
        '
        'tbbSave
        '
        Me.tbbSave.AutoSize = False
        Me.tbbSave.Enabled = False
        Me.tbbSave.Image = CType(resources.GetObject("tbbSave.Image"), System.Drawing.Image)
        Me.tbbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbSave.Name = "tbbSave"
        Me.tbbSave.Size = New System.Drawing.Size(90, 40)
        Me.tbbSave.Tag = "genTxt_mnuSave"
        Me.tbbSave.Text = "Save..."
        Me.tbbSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbSave.ToolTipText = "Save to File"
        '
        'tbbClear
        '
        Me.tbbClear.AutoSize = False
        Me.tbbClear.Image = CType(resources.GetObject("tbbClear.Image"), System.Drawing.Image)
        Me.tbbClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbClear.Name = "tbbClear"
        Me.tbbClear.Size = New System.Drawing.Size(90, 40)
        Me.tbbClear.Tag = "genTxtClear"
        Me.tbbClear.Text = "Clear"
        Me.tbbClear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbClear.ToolTipText = "Clear"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 48)
        '
        'tbbThreshold
        '
        Me.tbbThreshold.AutoSize = False
        Me.tbbThreshold.Image = CType(resources.GetObject("tbbThreshold.Image"), System.Drawing.Image)
        Me.tbbThreshold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbThreshold.Name = "tbbThreshold"
        Me.tbbThreshold.Size = New System.Drawing.Size(90, 40)
        Me.tbbThreshold.Tag = "frmPerformanceMonitorTxt_mnuConfigurationThreshold"
        Me.tbbThreshold.Text = "Thresholds..."
        Me.tbbThreshold.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbThreshold.ToolTipText = "Edit Thresholds"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 48)
        '
        'tbbPane
        '
        Me.tbbPane.AutoSize = False
        Me.tbbPane.Checked = True
        Me.tbbPane.CheckOnClick = True
        Me.tbbPane.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tbbPane.Image = CType(resources.GetObject("tbbPane.Image"), System.Drawing.Image)
        Me.tbbPane.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbPane.Name = "tbbPane"
        Me.tbbPane.Size = New System.Drawing.Size(90, 40)
        Me.tbbPane.Tag = "frmPerformanceMonitorTxt_mnuViewPane"
        Me.tbbPane.Text = "Selection Pane"
        Me.tbbPane.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbPane.ToolTipText = "Show/Hide Selection Pane"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 48)
        '
        'tbbClose
        '
        Me.tbbClose.AutoSize = False
        Me.tbbClose.Image = CType(resources.GetObject("tbbClose.Image"), System.Drawing.Image)
        Me.tbbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbbClose.Name = "tbbClose"
        Me.tbbClose.Size = New System.Drawing.Size(90, 40)
        Me.tbbClose.Tag = "genTxt_tbtnClose"
        Me.tbbClose.Text = "Close"
        Me.tbbClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbbClose.ToolTipText = "Close"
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
        'splContainer
        '
        Me.splContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splContainer.Location = New System.Drawing.Point(0, 72)
        Me.splContainer.Name = "splContainer"
        '
        'splContainer.Panel1
        '
        Me.splContainer.Panel1.AutoScroll = True
        Me.splContainer.Panel1.AutoScrollMinSize = New System.Drawing.Size(160, 415)
        Me.splContainer.Panel1.Controls.Add(Me.pnlQuery)
        Me.splContainer.Panel1.Controls.Add(Me.lblReport)
        Me.splContainer.Panel1MinSize = 230
        '
        'splContainer.Panel2
        '
        Me.splContainer.Panel2.Controls.Add(Me.LvwPM)
        Me.splContainer.Size = New System.Drawing.Size(700, 424)
        Me.splContainer.SplitterDistance = 230
        Me.splContainer.TabIndex = 3
        '
        'pnlQuery
        '
        Me.pnlQuery.AutoScrollMargin = New System.Drawing.Size(12, 12)
        Me.pnlQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlQuery.Expandos.AddRange(New XPExplorerBar.Expando() {Me.xpSite, Me.xpService, Me.xpInterval})
        Me.pnlQuery.Location = New System.Drawing.Point(0, 24)
        Me.pnlQuery.Name = "pnlQuery"
        Me.pnlQuery.Size = New System.Drawing.Size(230, 400)
        Me.pnlQuery.TabIndex = 7
        Me.pnlQuery.Text = "TaskPane1"
        '
        'xpSite
        '
        Me.xpSite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpSite.ExpandedHeight = 71
        Me.xpSite.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.xpSite.Items.AddRange(New System.Windows.Forms.Control() {Me.rbtSiteLocal, Me.rbtSiteRemote})
        Me.xpSite.Location = New System.Drawing.Point(12, 12)
        Me.xpSite.Name = "xpSite"
        Me.xpSite.Size = New System.Drawing.Size(206, 71)
        Me.xpSite.TabIndex = 0
        Me.xpSite.Tag = "frmActiveAlarmsTxt_tbtnLocations"
        Me.xpSite.Text = "Site"
        '
        'rbtSiteLocal
        '
        Me.rbtSiteLocal.Location = New System.Drawing.Point(21, 26)
        Me.rbtSiteLocal.Name = "rbtSiteLocal"
        Me.rbtSiteLocal.Size = New System.Drawing.Size(153, 17)
        Me.rbtSiteLocal.TabIndex = 0
        Me.rbtSiteLocal.TabStop = True
        Me.rbtSiteLocal.Tag = "genTxt_LocalSite"
        Me.rbtSiteLocal.Text = "Site1"
        Me.rbtSiteLocal.UseVisualStyleBackColor = True
        '
        'rbtSiteRemote
        '
        Me.rbtSiteRemote.Location = New System.Drawing.Point(21, 50)
        Me.rbtSiteRemote.Name = "rbtSiteRemote"
        Me.rbtSiteRemote.Size = New System.Drawing.Size(153, 17)
        Me.rbtSiteRemote.TabIndex = 1
        Me.rbtSiteRemote.TabStop = True
        Me.rbtSiteRemote.Tag = "genTxt_RemoteSite"
        Me.rbtSiteRemote.Text = "Site2"
        Me.rbtSiteRemote.UseVisualStyleBackColor = True
        '
        'xpService
        '
        Me.xpService.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpService.ExpandedHeight = 122
        Me.xpService.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.xpService.Items.AddRange(New System.Windows.Forms.Control() {Me.rbtnAir, Me.cbxEthernet, Me.rbtnEthernet, Me.rbtnTDM, Me.cbxTDM})
        Me.xpService.Location = New System.Drawing.Point(12, 95)
        Me.xpService.Name = "xpService"
        Me.xpService.Size = New System.Drawing.Size(206, 122)
        Me.xpService.TabIndex = 0
        Me.xpService.Tag = "frmHistoryEventsTxt_colInterface"
        Me.xpService.Text = "Interface"
        '
        'rbtnAir
        '
        Me.rbtnAir.AutoSize = True
        Me.rbtnAir.Checked = True
        Me.rbtnAir.Location = New System.Drawing.Point(21, 33)
        Me.rbtnAir.Name = "rbtnAir"
        Me.rbtnAir.Size = New System.Drawing.Size(38, 17)
        Me.rbtnAir.TabIndex = 4
        Me.rbtnAir.TabStop = True
        Me.rbtnAir.Tag = "frmPerformanceMonitor2000Txt_rbtnAir"
        Me.rbtnAir.Text = "Air"
        Me.rbtnAir.UseVisualStyleBackColor = True
        '
        'cbxEthernet
        '
        Me.cbxEthernet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxEthernet.Enabled = False
        Me.cbxEthernet.FormattingEnabled = True
        Me.cbxEthernet.Location = New System.Drawing.Point(117, 63)
        Me.cbxEthernet.Name = "cbxEthernet"
        Me.cbxEthernet.Size = New System.Drawing.Size(71, 21)
        Me.cbxEthernet.TabIndex = 3
        '
        'rbtnEthernet
        '
        Me.rbtnEthernet.AutoSize = True
        Me.rbtnEthernet.Location = New System.Drawing.Point(21, 64)
        Me.rbtnEthernet.Name = "rbtnEthernet"
        Me.rbtnEthernet.Size = New System.Drawing.Size(90, 17)
        Me.rbtnEthernet.TabIndex = 5
        Me.rbtnEthernet.TabStop = True
        Me.rbtnEthernet.Tag = "frmPerformanceMonitor2000Txt_rbtnEthernet"
        Me.rbtnEthernet.Text = "Ethernet Port"
        Me.rbtnEthernet.UseVisualStyleBackColor = True
        '
        'rbtnTDM
        '
        Me.rbtnTDM.AutoSize = True
        Me.rbtnTDM.Location = New System.Drawing.Point(21, 95)
        Me.rbtnTDM.Name = "rbtnTDM"
        Me.rbtnTDM.Size = New System.Drawing.Size(69, 17)
        Me.rbtnTDM.TabIndex = 7
        Me.rbtnTDM.TabStop = True
        Me.rbtnTDM.Tag = "frmPerformanceMonitor2000Txt_rbtnTDM"
        Me.rbtnTDM.Text = "TDM Port"
        Me.rbtnTDM.UseVisualStyleBackColor = True
        '
        'cbxTDM
        '
        Me.cbxTDM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTDM.Enabled = False
        Me.cbxTDM.FormattingEnabled = True
        Me.cbxTDM.Location = New System.Drawing.Point(117, 94)
        Me.cbxTDM.Name = "cbxTDM"
        Me.cbxTDM.Size = New System.Drawing.Size(71, 21)
        Me.cbxTDM.TabIndex = 6
        '
        'xpInterval
        '
        Me.xpInterval.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpInterval.ExpandedHeight = 115
        Me.xpInterval.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.xpInterval.Items.AddRange(New System.Windows.Forms.Control() {Me.rbtIntervalCurr, Me.rbtInterval15, Me.rbtIntervalDay})
        Me.xpInterval.Location = New System.Drawing.Point(12, 229)
        Me.xpInterval.Name = "xpInterval"
        Me.xpInterval.Size = New System.Drawing.Size(206, 115)
        Me.xpInterval.TabIndex = 2
        Me.xpInterval.Tag = "frmPerformanceMonitorTxt_xpInterval"
        Me.xpInterval.Text = "Interval"
        '
        'rbtIntervalCurr
        '
        Me.rbtIntervalCurr.AutoSize = True
        Me.rbtIntervalCurr.Checked = True
        Me.rbtIntervalCurr.Location = New System.Drawing.Point(21, 29)
        Me.rbtIntervalCurr.Name = "rbtIntervalCurr"
        Me.rbtIntervalCurr.Size = New System.Drawing.Size(62, 17)
        Me.rbtIntervalCurr.TabIndex = 0
        Me.rbtIntervalCurr.TabStop = True
        Me.rbtIntervalCurr.Tag = "frmPerformanceMonitorTxt_rbtIntervalCurr"
        Me.rbtIntervalCurr.Text = "Current"
        Me.rbtIntervalCurr.UseVisualStyleBackColor = True
        '
        'rbtInterval15
        '
        Me.rbtInterval15.AutoSize = True
        Me.rbtInterval15.Location = New System.Drawing.Point(21, 60)
        Me.rbtInterval15.Name = "rbtInterval15"
        Me.rbtInterval15.Size = New System.Drawing.Size(77, 17)
        Me.rbtInterval15.TabIndex = 1
        Me.rbtInterval15.Tag = "frmPerformanceMonitorTxt_rbtInterval15"
        Me.rbtInterval15.Text = "15 Minutes"
        Me.rbtInterval15.UseVisualStyleBackColor = True
        '
        'rbtIntervalDay
        '
        Me.rbtIntervalDay.AutoSize = True
        Me.rbtIntervalDay.Location = New System.Drawing.Point(22, 91)
        Me.rbtIntervalDay.Name = "rbtIntervalDay"
        Me.rbtIntervalDay.Size = New System.Drawing.Size(48, 17)
        Me.rbtIntervalDay.TabIndex = 2
        Me.rbtIntervalDay.Tag = "frmPerformanceMonitorTxt_rbtIntervalDay"
        Me.rbtIntervalDay.Text = "Daily"
        Me.rbtIntervalDay.UseVisualStyleBackColor = True
        '
        'lblReport
        '
        Me.lblReport.BorderStyle = System.Windows.Forms.Border3DStyle.[Flat]
        Me.lblReport.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblReport.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblReport.GradientColorOne = System.Drawing.SystemColors.Highlight
        Me.lblReport.GradientColorTwo = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblReport.Location = New System.Drawing.Point(0, 0)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(230, 24)
        Me.lblReport.TabIndex = 6
        Me.lblReport.Tag = "frmPerformanceMonitorTxt_lblReport"
        Me.lblReport.Text = "Report Selection"
        Me.lblReport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LvwPM
        '
        Me.LvwPM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvwPM.FullRowSelect = True
        Me.LvwPM.GridLines = True
        Me.LvwPM.Location = New System.Drawing.Point(0, 0)
        Me.LvwPM.Name = "LvwPM"
        Me.LvwPM.Size = New System.Drawing.Size(466, 424)
        Me.LvwPM.TabIndex = 2
        Me.LvwPM.UseCompatibleStateImageBehavior = False
        Me.LvwPM.View = System.Windows.Forms.View.Details
        '
        'statusbar
        '
        Me.statusbar.Location = New System.Drawing.Point(0, 496)
        Me.statusbar.Name = "statusbar"
        Me.statusbar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpReport, Me.sbpLine})
        Me.statusbar.ShowPanels = True
        Me.statusbar.Size = New System.Drawing.Size(700, 24)
        Me.statusbar.TabIndex = 4
        '
        'sbpReport
        '
        Me.sbpReport.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbpReport.Name = "sbpReport"
        Me.sbpReport.Width = 533
        '
        'sbpLine
        '
        Me.sbpLine.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbpLine.MinWidth = 150
        Me.sbpLine.Name = "sbpLine"
        Me.sbpLine.Width = 150
        '
        'frmPerformanceMonitor2000
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(700, 520)
        Me.Controls.Add(Me.splContainer)
        Me.Controls.Add(Me.statusbar)
        Me.Controls.Add(Me.toolstrip)
        Me.Controls.Add(Me.menustrip)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.menustrip
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Name = "frmPerformanceMonitor2000"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "frmPerformanceMonitorTitle"
        Me.Text = "Performance Monitoring Report"
        Me.menustrip.ResumeLayout(False)
        Me.menustrip.PerformLayout()
        Me.toolstrip.ResumeLayout(False)
        Me.toolstrip.PerformLayout()
        Me.splContainer.Panel1.ResumeLayout(False)
        Me.splContainer.Panel2.ResumeLayout(False)
        Me.splContainer.ResumeLayout(False)
        CType(Me.pnlQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlQuery.ResumeLayout(False)
        CType(Me.xpSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xpSite.ResumeLayout(False)
        CType(Me.xpService, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xpService.ResumeLayout(False)
        Me.xpService.PerformLayout()
        CType(Me.xpInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xpInterval.ResumeLayout(False)
        Me.xpInterval.PerformLayout()
        CType(Me.sbpReport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ilIntegrity As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CommonDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ttTooltip As System.Windows.Forms.ToolTip
    Friend WithEvents menustrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileUpload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileClear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewPane As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewDefaults As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfigurationThreshold As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolstrip As System.Windows.Forms.ToolStrip
    Friend WithEvents tbbUpload As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbbPane As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbbClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbbThreshold As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ilDrop As System.Windows.Forms.ImageList
    Friend WithEvents splContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents lblReport As WmuxCommonCS.LabelGradient
    Friend WithEvents pnlQuery As XPExplorerBar.TaskPane
    Friend WithEvents xpSite As XPExplorerBar.Expando
    Friend WithEvents rbtSiteLocal As System.Windows.Forms.RadioButton
    Friend WithEvents rbtSiteRemote As System.Windows.Forms.RadioButton
    Friend WithEvents xpService As XPExplorerBar.Expando
    Friend WithEvents rbtnAir As System.Windows.Forms.RadioButton
    Friend WithEvents cbxEthernet As System.Windows.Forms.ComboBox
    Friend WithEvents rbtnEthernet As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnTDM As System.Windows.Forms.RadioButton
    Friend WithEvents cbxTDM As System.Windows.Forms.ComboBox
    Friend WithEvents xpInterval As XPExplorerBar.Expando
    Friend WithEvents rbtIntervalCurr As System.Windows.Forms.RadioButton
    Friend WithEvents rbtInterval15 As System.Windows.Forms.RadioButton
    Friend WithEvents rbtIntervalDay As System.Windows.Forms.RadioButton
    Friend WithEvents LvwPM As System.Windows.Forms.ListView
    Friend WithEvents statusbar As System.Windows.Forms.StatusBar
    Friend WithEvents sbpReport As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbpLine As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.ToolStripMenuItem
End Class
