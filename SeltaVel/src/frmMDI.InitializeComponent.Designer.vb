Partial Public Class frmMDI
    Inherits WmuxCommonCS.UserControlEx

    Implements WmuxDALIntefaces.IfrmMDI

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMDI))
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.xpRTLocal = New XPExplorerBar.Expando()
        Me.lblStatusMsgLocal = New System.Windows.Forms.Label()
        Me.lblLLocalIp = New System.Windows.Forms.Label()
        Me.lblLLocalSub = New System.Windows.Forms.Label()
        Me.lblLLocalTrap = New System.Windows.Forms.Label()
        Me.lblLLocalIpVal = New System.Windows.Forms.Label()
        Me.lblLLocalSubVal = New System.Windows.Forms.Label()
        Me.lblLLocalTrapVal = New System.Windows.Forms.Label()
        Me.xpRTRemote = New XPExplorerBar.Expando()
        Me.lblStatusMsgRemote = New System.Windows.Forms.Label()
        Me.lblRLocalTrapVal = New System.Windows.Forms.Label()
        Me.lblRLocalSubVal = New System.Windows.Forms.Label()
        Me.lblRLocalIpVal = New System.Windows.Forms.Label()
        Me.lblRLocalTrap = New System.Windows.Forms.Label()
        Me.lblRLocalSub = New System.Windows.Forms.Label()
        Me.lblRLocalIp = New System.Windows.Forms.Label()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.XPDetails = New XPExplorerBar.Expando()
        Me.lblCBWValue = New System.Windows.Forms.Label()
        Me.lblCBWDescription = New System.Windows.Forms.Label()
        Me.lblDSSIDVal = New System.Windows.Forms.Label()
        Me.lblDRateVal = New System.Windows.Forms.Label()
        Me.lblDFrequencyVal = New System.Windows.Forms.Label()
        Me.lblDServicesVal = New System.Windows.Forms.Label()
        Me.lblDRate = New System.Windows.Forms.Label()
        Me.lblDFrequency = New System.Windows.Forms.Label()
        Me.lblDServices = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblTittlestatus = New System.Windows.Forms.Label()
        Me.lblDSSID = New System.Windows.Forms.Label()
        Me.lblXPCaption = New System.Windows.Forms.Label()
        Me.lblLinkDetailsTemp = New System.Windows.Forms.Label()
        Me.lblDBand = New System.Windows.Forms.Label()
        Me.MainToolb = New System.Windows.Forms.ToolBar()
        Me.tbtnHelp = New System.Windows.Forms.ToolBarButton()
        Me.Sep5 = New System.Windows.Forms.ToolBarButton()
        Me.Sep6 = New System.Windows.Forms.ToolBarButton()
        Me.Configure = New System.Windows.Forms.ToolBarButton()
        Me.SiteLocalConfigureBtn = New System.Windows.Forms.ToolBarButton()
        Me.SiteRemoteConfigureBtn = New System.Windows.Forms.ToolBarButton()
        Me.GetLinkInfoBtn = New System.Windows.Forms.ToolBarButton()
        Me.Install = New System.Windows.Forms.ToolBarButton()
        Me.Sep2 = New System.Windows.Forms.ToolBarButton()
        Me.Zero = New System.Windows.Forms.ToolBarButton()
        Me.QuickInstall = New System.Windows.Forms.ToolBarButton()
        Me.Sep3 = New System.Windows.Forms.ToolBarButton()
        Me.Logoff = New System.Windows.Forms.ToolBarButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.sbMain = New WmuxCommonCS.StatusBarEx()
        Me.ConnectionMode = New System.Windows.Forms.StatusBarPanel()
        Me.Mode = New System.Windows.Forms.StatusBarPanel()
        Me.IP = New System.Windows.Forms.StatusBarPanel()
        Me.Family = New System.Windows.Forms.StatusBarPanel()
        Me.Backup = New System.Windows.Forms.StatusBarPanel()
        Me.Spring = New System.Windows.Forms.StatusBarPanel()
        Me.DFS = New System.Windows.Forms.StatusBarPanel()
        Me.LinkStatus = New System.Windows.Forms.StatusBarPanel()
        Me.LoggerPanel = New System.Windows.Forms.GroupBox()
        Me.Splitter4 = New System.Windows.Forms.Splitter()
        Me.spltToolbar = New System.Windows.Forms.Splitter()
        Me.MonitorPanel = New System.Windows.Forms.Panel()
        Me.ctlMonitor = New SeltaVel.ctlMonitor()
        Me.XPanderList = New XPExplorerBar.TaskPane()
        Me.XpUpdates = New XPExplorerBar.Expando()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.rtxtDefaultUpdates = New System.Windows.Forms.RichTextBox()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbSepHelp = New System.Windows.Forms.ToolBarButton()
        Me.mainMenuStrip = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuLogOff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCfg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCfgLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCfgRtLocal = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.mnuCfgRtLocalRemote = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuInstall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsPM = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuActiveAlarms = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLocalActiveAlarms = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.mnuRemoteActiveAlarms = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.mnuHistoryEvents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSoftwareUpgrade = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuComboConfiguration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpectrumView = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEvtLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogClear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSave2File = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPreferences = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuClearCounters = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoopback = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEstimateEthernet = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChat = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResetLocalRT = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.mnuResetRemoteRT = New WmuxCommonCS.CMenuStripItem(Me.components)
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAppHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBudgetCalculator = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.xpRTLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xpRTLocal.SuspendLayout()
        CType(Me.xpRTRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xpRTRemote.SuspendLayout()
        CType(Me.XPDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XPDetails.SuspendLayout()
        CType(Me.ConnectionMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Mode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Family, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Backup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spring, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DFS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LinkStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MonitorPanel.SuspendLayout()
        CType(Me.XPanderList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XpUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XpUpdates.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.mainMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'xpRTLocal
        '
        Me.xpRTLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpRTLocal.ExpandedHeight = 115
        Me.xpRTLocal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpRTLocal.Items.AddRange(New System.Windows.Forms.Control() {Me.lblStatusMsgLocal, Me.lblLLocalIp, Me.lblLLocalSub, Me.lblLLocalTrap, Me.lblLLocalIpVal, Me.lblLLocalSubVal, Me.lblLLocalTrapVal})
        Me.xpRTLocal.Location = New System.Drawing.Point(12, 191)
        Me.xpRTLocal.Name = "xpRTLocal"
        Me.xpRTLocal.Size = New System.Drawing.Size(166, 115)
        Me.xpRTLocal.TabIndex = 4
        Me.xpRTLocal.Tag = "genTxt_LocalSite"
        Me.xpRTLocal.Text = "Site1"
        Me.xpRTLocal.TitleImage = My.Resources.Resources.tower_A
        Me.ttMain.SetToolTip(Me.xpRTLocal, "Site1 Description...")
        '
        'lblStatusMsgLocal
        '
        Me.lblStatusMsgLocal.BackColor = System.Drawing.Color.Transparent
        Me.lblStatusMsgLocal.ForeColor = System.Drawing.Color.Magenta
        Me.lblStatusMsgLocal.Location = New System.Drawing.Point(1, 96)
        Me.lblStatusMsgLocal.Name = "lblStatusMsgLocal"
        Me.lblStatusMsgLocal.Size = New System.Drawing.Size(165, 13)
        Me.lblStatusMsgLocal.TabIndex = 8
        Me.lblStatusMsgLocal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalIp
        '
        Me.lblLLocalIp.AutoSize = True
        Me.lblLLocalIp.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalIp.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalIp.Location = New System.Drawing.Point(8, 36)
        Me.lblLLocalIp.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblLLocalIp.Name = "lblLLocalIp"
        Me.lblLLocalIp.Size = New System.Drawing.Size(63, 13)
        Me.lblLLocalIp.TabIndex = 29
        Me.lblLLocalIp.Tag = "frmLoginTxt_lblIP"
        Me.lblLLocalIp.Text = "IP Address:"
        Me.lblLLocalIp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalSub
        '
        Me.lblLLocalSub.AutoSize = True
        Me.lblLLocalSub.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalSub.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalSub.Location = New System.Drawing.Point(8, 56)
        Me.lblLLocalSub.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblLLocalSub.Name = "lblLLocalSub"
        Me.lblLLocalSub.Size = New System.Drawing.Size(72, 13)
        Me.lblLLocalSub.TabIndex = 30
        Me.lblLLocalSub.Tag = "frmCnfgMilRTTxt_lblSubnetMask"
        Me.lblLLocalSub.Text = "Subnet Mask:"
        Me.lblLLocalSub.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalTrap
        '
        Me.lblLLocalTrap.AutoSize = True
        Me.lblLLocalTrap.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalTrap.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalTrap.Location = New System.Drawing.Point(8, 76)
        Me.lblLLocalTrap.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblLLocalTrap.Name = "lblLLocalTrap"
        Me.lblLLocalTrap.Size = New System.Drawing.Size(90, 13)
        Me.lblLLocalTrap.TabIndex = 31
        Me.lblLLocalTrap.Tag = "genTrapDestination"
        Me.lblLLocalTrap.Text = "Trap Destination:"
        Me.lblLLocalTrap.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalIpVal
        '
        Me.lblLLocalIpVal.AutoSize = True
        Me.lblLLocalIpVal.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalIpVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalIpVal.Location = New System.Drawing.Point(71, 36)
        Me.lblLLocalIpVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblLLocalIpVal.Name = "lblLLocalIpVal"
        Me.lblLLocalIpVal.Size = New System.Drawing.Size(0, 13)
        Me.lblLLocalIpVal.TabIndex = 33
        Me.lblLLocalIpVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalSubVal
        '
        Me.lblLLocalSubVal.AutoSize = True
        Me.lblLLocalSubVal.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalSubVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalSubVal.Location = New System.Drawing.Point(80, 56)
        Me.lblLLocalSubVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblLLocalSubVal.Name = "lblLLocalSubVal"
        Me.lblLLocalSubVal.Size = New System.Drawing.Size(0, 13)
        Me.lblLLocalSubVal.TabIndex = 34
        Me.lblLLocalSubVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblLLocalTrapVal
        '
        Me.lblLLocalTrapVal.AutoSize = True
        Me.lblLLocalTrapVal.BackColor = System.Drawing.Color.Transparent
        Me.lblLLocalTrapVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblLLocalTrapVal.Location = New System.Drawing.Point(98, 76)
        Me.lblLLocalTrapVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblLLocalTrapVal.Name = "lblLLocalTrapVal"
        Me.lblLLocalTrapVal.Size = New System.Drawing.Size(0, 13)
        Me.lblLLocalTrapVal.TabIndex = 35
        Me.lblLLocalTrapVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'xpRTRemote
        '
        Me.xpRTRemote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.xpRTRemote.ExpandedHeight = 115
        Me.xpRTRemote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xpRTRemote.Items.AddRange(New System.Windows.Forms.Control() {Me.lblStatusMsgRemote, Me.lblRLocalTrapVal, Me.lblRLocalSubVal, Me.lblRLocalIpVal, Me.lblRLocalTrap, Me.lblRLocalSub, Me.lblRLocalIp})
        Me.xpRTRemote.Location = New System.Drawing.Point(12, 318)
        Me.xpRTRemote.Name = "xpRTRemote"
        Me.xpRTRemote.Size = New System.Drawing.Size(166, 115)
        Me.xpRTRemote.TabIndex = 7
        Me.xpRTRemote.Tag = "genTxt_RemoteSite"
        Me.xpRTRemote.Text = "Site2"
        Me.xpRTRemote.TitleImage = My.Resources.Resources.tower_B
        Me.ttMain.SetToolTip(Me.xpRTRemote, "Site2 Description...")
        '
        'lblStatusMsgRemote
        '
        Me.lblStatusMsgRemote.BackColor = System.Drawing.Color.Transparent
        Me.lblStatusMsgRemote.ForeColor = System.Drawing.Color.Magenta
        Me.lblStatusMsgRemote.Location = New System.Drawing.Point(1, 96)
        Me.lblStatusMsgRemote.Name = "lblStatusMsgRemote"
        Me.lblStatusMsgRemote.Size = New System.Drawing.Size(165, 13)
        Me.lblStatusMsgRemote.TabIndex = 5
        Me.lblStatusMsgRemote.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalTrapVal
        '
        Me.lblRLocalTrapVal.AutoSize = True
        Me.lblRLocalTrapVal.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalTrapVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalTrapVal.Location = New System.Drawing.Point(98, 76)
        Me.lblRLocalTrapVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblRLocalTrapVal.Name = "lblRLocalTrapVal"
        Me.lblRLocalTrapVal.Size = New System.Drawing.Size(0, 13)
        Me.lblRLocalTrapVal.TabIndex = 41
        Me.lblRLocalTrapVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalSubVal
        '
        Me.lblRLocalSubVal.AutoSize = True
        Me.lblRLocalSubVal.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalSubVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalSubVal.Location = New System.Drawing.Point(80, 56)
        Me.lblRLocalSubVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblRLocalSubVal.Name = "lblRLocalSubVal"
        Me.lblRLocalSubVal.Size = New System.Drawing.Size(0, 13)
        Me.lblRLocalSubVal.TabIndex = 40
        Me.lblRLocalSubVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalIpVal
        '
        Me.lblRLocalIpVal.AutoSize = True
        Me.lblRLocalIpVal.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalIpVal.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalIpVal.Location = New System.Drawing.Point(71, 36)
        Me.lblRLocalIpVal.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblRLocalIpVal.Name = "lblRLocalIpVal"
        Me.lblRLocalIpVal.Size = New System.Drawing.Size(0, 13)
        Me.lblRLocalIpVal.TabIndex = 39
        Me.lblRLocalIpVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalTrap
        '
        Me.lblRLocalTrap.AutoSize = True
        Me.lblRLocalTrap.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalTrap.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalTrap.Location = New System.Drawing.Point(8, 76)
        Me.lblRLocalTrap.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblRLocalTrap.Name = "lblRLocalTrap"
        Me.lblRLocalTrap.Size = New System.Drawing.Size(90, 13)
        Me.lblRLocalTrap.TabIndex = 38
        Me.lblRLocalTrap.Tag = "genTrapDestination"
        Me.lblRLocalTrap.Text = "Trap Destination:"
        Me.lblRLocalTrap.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalSub
        '
        Me.lblRLocalSub.AutoSize = True
        Me.lblRLocalSub.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalSub.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalSub.Location = New System.Drawing.Point(8, 56)
        Me.lblRLocalSub.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblRLocalSub.Name = "lblRLocalSub"
        Me.lblRLocalSub.Size = New System.Drawing.Size(72, 13)
        Me.lblRLocalSub.TabIndex = 37
        Me.lblRLocalSub.Tag = "frmCnfgMilRTTxt_lblSubnetMask"
        Me.lblRLocalSub.Text = "Subnet Mask:"
        Me.lblRLocalSub.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblRLocalIp
        '
        Me.lblRLocalIp.AutoSize = True
        Me.lblRLocalIp.BackColor = System.Drawing.Color.Transparent
        Me.lblRLocalIp.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRLocalIp.Location = New System.Drawing.Point(8, 36)
        Me.lblRLocalIp.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblRLocalIp.Name = "lblRLocalIp"
        Me.lblRLocalIp.Size = New System.Drawing.Size(63, 13)
        Me.lblRLocalIp.TabIndex = 36
        Me.lblRLocalIp.Tag = "frmLoginTxt_lblIP"
        Me.lblRLocalIp.Text = "IP Address:"
        Me.lblRLocalIp.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Splitter3
        '
        Me.Splitter3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Splitter3.Location = New System.Drawing.Point(207, 67)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(5, 403)
        Me.Splitter3.TabIndex = 20
        Me.Splitter3.TabStop = False
        '
        'XPDetails
        '
        Me.XPDetails.AllowDrop = True
        Me.XPDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XPDetails.ExpandedHeight = 167
        Me.XPDetails.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XPDetails.ForeColor = System.Drawing.SystemColors.InfoText
        Me.XPDetails.Items.AddRange(New System.Windows.Forms.Control() {Me.lblCBWValue, Me.lblCBWDescription, Me.lblDSSIDVal, Me.lblDRateVal, Me.lblDFrequencyVal, Me.lblDServicesVal, Me.lblDRate, Me.lblDFrequency, Me.lblDServices, Me.lblStatus, Me.lblTittlestatus, Me.lblDSSID, Me.lblXPCaption, Me.lblLinkDetailsTemp, Me.lblDBand})
        Me.XPDetails.Location = New System.Drawing.Point(12, 12)
        Me.XPDetails.Name = "XPDetails"
        Me.XPDetails.Size = New System.Drawing.Size(166, 167)
        Me.XPDetails.TabIndex = 6
        Me.XPDetails.Tag = "frmMDITxt_XPDetails"
        Me.XPDetails.Text = "Link Details"
        Me.XPDetails.TitleImage = My.Resources.Resources._2_towers
        '
        'lblCBWValue
        '
        Me.lblCBWValue.AutoSize = True
        Me.lblCBWValue.BackColor = System.Drawing.Color.Transparent
        Me.lblCBWValue.Location = New System.Drawing.Point(107, 109)
        Me.lblCBWValue.Name = "lblCBWValue"
        Me.lblCBWValue.Size = New System.Drawing.Size(0, 13)
        Me.lblCBWValue.TabIndex = 34
        Me.lblCBWValue.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCBWDescription
        '
        Me.lblCBWDescription.AutoSize = True
        Me.lblCBWDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblCBWDescription.Location = New System.Drawing.Point(8, 109)
        Me.lblCBWDescription.Name = "lblCBWDescription"
        Me.lblCBWDescription.Size = New System.Drawing.Size(100, 13)
        Me.lblCBWDescription.TabIndex = 33
        Me.lblCBWDescription.Tag = "frmMDITxt_lblCBWDescription"
        Me.lblCBWDescription.Text = "Channel BW [MHz]:"
        Me.lblCBWDescription.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDSSIDVal
        '
        Me.lblDSSIDVal.AutoSize = True
        Me.lblDSSIDVal.BackColor = System.Drawing.Color.Transparent
        Me.lblDSSIDVal.Location = New System.Drawing.Point(50, 33)
        Me.lblDSSIDVal.Name = "lblDSSIDVal"
        Me.lblDSSIDVal.Size = New System.Drawing.Size(0, 13)
        Me.lblDSSIDVal.TabIndex = 32
        Me.lblDSSIDVal.Tag = "LinkId"
        Me.lblDSSIDVal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDRateVal
        '
        Me.lblDRateVal.AutoSize = True
        Me.lblDRateVal.BackColor = System.Drawing.Color.Transparent
        Me.lblDRateVal.Location = New System.Drawing.Point(79, 128)
        Me.lblDRateVal.Name = "lblDRateVal"
        Me.lblDRateVal.Size = New System.Drawing.Size(0, 13)
        Me.lblDRateVal.TabIndex = 31
        Me.lblDRateVal.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDFrequencyVal
        '
        Me.lblDFrequencyVal.AutoSize = True
        Me.lblDFrequencyVal.BackColor = System.Drawing.Color.Transparent
        Me.lblDFrequencyVal.Location = New System.Drawing.Point(101, 71)
        Me.lblDFrequencyVal.Name = "lblDFrequencyVal"
        Me.lblDFrequencyVal.Size = New System.Drawing.Size(0, 13)
        Me.lblDFrequencyVal.TabIndex = 30
        Me.lblDFrequencyVal.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDServicesVal
        '
        Me.lblDServicesVal.AutoSize = True
        Me.lblDServicesVal.BackColor = System.Drawing.Color.Transparent
        Me.lblDServicesVal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDServicesVal.Location = New System.Drawing.Point(60, 52)
        Me.lblDServicesVal.Name = "lblDServicesVal"
        Me.lblDServicesVal.Size = New System.Drawing.Size(0, 13)
        Me.lblDServicesVal.TabIndex = 29
        Me.lblDServicesVal.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'lblDRate
        '
        Me.lblDRate.AutoSize = True
        Me.lblDRate.BackColor = System.Drawing.Color.Transparent
        Me.lblDRate.Location = New System.Drawing.Point(8, 128)
        Me.lblDRate.Name = "lblDRate"
        Me.lblDRate.Size = New System.Drawing.Size(70, 13)
        Me.lblDRate.TabIndex = 27
        Me.lblDRate.Tag = "CPagePanelServicesTxt_lblRate"
        Me.lblDRate.Text = "Rate [Mbps]:"
        Me.lblDRate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDFrequency
        '
        Me.lblDFrequency.AutoSize = True
        Me.lblDFrequency.BackColor = System.Drawing.Color.Transparent
        Me.lblDFrequency.Location = New System.Drawing.Point(8, 71)
        Me.lblDFrequency.Name = "lblDFrequency"
        Me.lblDFrequency.Size = New System.Drawing.Size(92, 13)
        Me.lblDFrequency.TabIndex = 26
        Me.lblDFrequency.Tag = "frmMDITxt_lblDFrequency"
        Me.lblDFrequency.Text = "Frequency [GHz]:"
        Me.lblDFrequency.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDServices
        '
        Me.lblDServices.AutoSize = True
        Me.lblDServices.BackColor = System.Drawing.Color.Transparent
        Me.lblDServices.Location = New System.Drawing.Point(8, 52)
        Me.lblDServices.Name = "lblDServices"
        Me.lblDServices.Size = New System.Drawing.Size(51, 13)
        Me.lblDServices.TabIndex = 25
        Me.lblDServices.Tag = "CPagePanelServicesTxt_lblServices"
        Me.lblDServices.Text = "Services:"
        Me.lblDServices.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.RoyalBlue
        Me.lblStatus.Location = New System.Drawing.Point(51, 147)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblStatus.TabIndex = 24
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblTittlestatus
        '
        Me.lblTittlestatus.AutoSize = True
        Me.lblTittlestatus.BackColor = System.Drawing.Color.Transparent
        Me.lblTittlestatus.Location = New System.Drawing.Point(8, 147)
        Me.lblTittlestatus.Name = "lblTittlestatus"
        Me.lblTittlestatus.Size = New System.Drawing.Size(45, 13)
        Me.lblTittlestatus.TabIndex = 23
        Me.lblTittlestatus.Tag = "frmMDITxt_ConnectionMode"
        Me.lblTittlestatus.Text = "Status: "
        Me.lblTittlestatus.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDSSID
        '
        Me.lblDSSID.AutoSize = True
        Me.lblDSSID.BackColor = System.Drawing.Color.Transparent
        Me.lblDSSID.Location = New System.Drawing.Point(8, 33)
        Me.lblDSSID.Name = "lblDSSID"
        Me.lblDSSID.Size = New System.Drawing.Size(43, 13)
        Me.lblDSSID.TabIndex = 28
        Me.lblDSSID.Tag = "frmCnfgMilRTTxt_lblSSID"
        Me.lblDSSID.Text = "Link ID:"
        Me.lblDSSID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblXPCaption
        '
        Me.lblXPCaption.BackColor = System.Drawing.Color.White
        Me.lblXPCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXPCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblXPCaption.Name = "lblXPCaption"
        Me.lblXPCaption.Size = New System.Drawing.Size(0, 17)
        Me.lblXPCaption.TabIndex = 6
        Me.lblXPCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblXPCaption.Visible = False
        '
        'lblLinkDetailsTemp
        '
        Me.lblLinkDetailsTemp.BackColor = System.Drawing.Color.White
        Me.lblLinkDetailsTemp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinkDetailsTemp.Location = New System.Drawing.Point(0, 0)
        Me.lblLinkDetailsTemp.Name = "lblLinkDetailsTemp"
        Me.lblLinkDetailsTemp.Size = New System.Drawing.Size(0, 17)
        Me.lblLinkDetailsTemp.TabIndex = 6
        Me.lblLinkDetailsTemp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLinkDetailsTemp.Visible = False
        '
        'lblDBand
        '
        Me.lblDBand.AutoSize = True
        Me.lblDBand.BackColor = System.Drawing.Color.Transparent
        Me.lblDBand.Location = New System.Drawing.Point(8, 90)
        Me.lblDBand.Name = "lblDBand"
        Me.lblDBand.Size = New System.Drawing.Size(35, 13)
        Me.lblDBand.TabIndex = 35
        Me.lblDBand.Tag = "Band"
        Me.lblDBand.Text = "Band:"
        Me.lblDBand.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MainToolb
        '
        Me.MainToolb.DropDownArrows = True
        Me.MainToolb.Location = New System.Drawing.Point(0, 24)
        Me.MainToolb.Name = "MainToolb"
        Me.MainToolb.ShowToolTips = True
        Me.MainToolb.Size = New System.Drawing.Size(1020, 42)
        Me.MainToolb.TabIndex = 27
        '
        'tbtnHelp
        '
        Me.tbtnHelp.ImageIndex = 22
        Me.tbtnHelp.Name = "tbtnHelp"
        Me.tbtnHelp.Tag = "genHelpText"
        Me.tbtnHelp.Text = "Help(F1)"
        Me.tbtnHelp.ToolTipText = "Help(F1)"
        '
        'Sep5
        '
        Me.Sep5.Name = "Sep5"
        Me.Sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep6
        '
        Me.Sep6.Name = "Sep6"
        Me.Sep6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Configure
        '
        Me.Configure.Enabled = False
        Me.Configure.ImageIndex = 20
        Me.Configure.Name = "Configure"
        Me.Configure.Tag = "frmMDITxt_Configure"
        Me.Configure.Text = "Link Configuration"
        Me.Configure.ToolTipText = "Link Configuration"
        '
        'SiteLocalConfigureBtn
        '
        Me.SiteLocalConfigureBtn.Enabled = False
        Me.SiteLocalConfigureBtn.ImageIndex = 16
        Me.SiteLocalConfigureBtn.Name = "SiteLocalConfigureBtn"
        Me.SiteLocalConfigureBtn.Tag = "genTxt_LocalSite"
        Me.SiteLocalConfigureBtn.Text = "Site1 Configuration"
        Me.SiteLocalConfigureBtn.ToolTipText = "Site1 Configuration"
        '
        'SiteRemoteConfigureBtn
        '
        Me.SiteRemoteConfigureBtn.Enabled = False
        Me.SiteRemoteConfigureBtn.ImageIndex = 17
        Me.SiteRemoteConfigureBtn.Name = "SiteRemoteConfigureBtn"
        Me.SiteRemoteConfigureBtn.Tag = "genTxt_RemoteSite"
        Me.SiteRemoteConfigureBtn.Text = "Site2 Configuration"
        Me.SiteRemoteConfigureBtn.ToolTipText = "Site2 Configuration"
        '
        'GetLinkInfoBtn
        '
        Me.GetLinkInfoBtn.ImageIndex = 4
        Me.GetLinkInfoBtn.Name = "GetLinkInfoBtn"
        Me.GetLinkInfoBtn.Tag = "frmMDITxt_GetLinkInfoBtn"
        Me.GetLinkInfoBtn.Text = "Get Diagnostics"
        Me.GetLinkInfoBtn.ToolTipText = "Get Diagnostics Information"
        '
        'Install
        '
        Me.Install.Enabled = False
        Me.Install.ImageIndex = 19
        Me.Install.Name = "Install"
        Me.Install.Tag = "frmMDITxt_Install"
        Me.Install.Text = "Link Installation"
        Me.Install.ToolTipText = "Link Installation"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Zero
        '
        Me.Zero.Enabled = False
        Me.Zero.ImageIndex = 5
        Me.Zero.Name = "Zero"
        Me.Zero.Tag = "frmMDITxt_mnuClearCounters"
        Me.Zero.Text = "Clear Counters"
        Me.Zero.ToolTipText = "Clear Counters"
        '
        'QuickInstall
        '
        Me.QuickInstall.ImageIndex = 2
        Me.QuickInstall.Name = "QuickInstall"
        Me.QuickInstall.Tag = "frmMDITxt_mnuBtnQuickInstall"
        Me.QuickInstall.Text = "Quick Install"
        Me.QuickInstall.ToolTipText = "Quick Install"
        Me.QuickInstall.Visible = False
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Logoff
        '
        Me.Logoff.ImageIndex = 18
        Me.Logoff.Name = "Logoff"
        Me.Logoff.Tag = "frmMDITxt_Logoff"
        Me.Logoff.Text = "Log Off"
        Me.Logoff.ToolTipText = "Log Off"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Empty
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "5_site_B.png")
        Me.ImageList1.Images.SetKeyName(17, "5_site_A.png")
        Me.ImageList1.Images.SetKeyName(18, "10_exit.png")
        Me.ImageList1.Images.SetKeyName(19, "6_link_installation.png")
        Me.ImageList1.Images.SetKeyName(20, "7_link_configuration.png")
        Me.ImageList1.Images.SetKeyName(21, "10_close.png")
        Me.ImageList1.Images.SetKeyName(22, "Help.ico")
        '
        'sbMain
        '
        Me.sbMain.ContextHelpID = "sbMain"
        Me.sbMain.Location = New System.Drawing.Point(0, 470)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.ConnectionMode, Me.Mode, Me.IP, Me.Family, Me.Backup, Me.Spring, Me.DFS, Me.LinkStatus})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(1020, 27)
        Me.sbMain.TabIndex = 4
        '
        'ConnectionMode
        '
        Me.ConnectionMode.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.ConnectionMode.Icon = CType(resources.GetObject("ConnectionMode.Icon"), System.Drawing.Icon)
        Me.ConnectionMode.MinWidth = 16
        Me.ConnectionMode.Name = "ConnectionMode"
        Me.ConnectionMode.Tag = "frmMDITxt_ConnectionMode"
        Me.ConnectionMode.Text = " Status:"
        Me.ConnectionMode.Width = 73
        '
        'Mode
        '
        Me.Mode.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.Mode.MinWidth = 16
        Me.Mode.Name = "Mode"
        Me.Mode.Tag = "frmMDITxt_Mode"
        Me.Mode.Text = " Connection Mode: Local"
        Me.Mode.Width = 139
        '
        'IP
        '
        Me.IP.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.IP.Name = "IP"
        Me.IP.Tag = "frmLoginTxt_lblIP"
        Me.IP.Text = " IP Address: "
        Me.IP.Width = 243
        '
        'Family
        '
        Me.Family.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Family.Name = "Family"
        Me.Family.Width = 243
        '
        'Backup
        '
        Me.Backup.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.Backup.Name = "Backup"
        Me.Backup.Width = 243
        '
        'Spring
        '
        Me.Spring.MinWidth = 5
        Me.Spring.Name = "Spring"
        Me.Spring.Width = 30
        '
        'DFS
        '
        Me.DFS.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.DFS.MinWidth = 16
        Me.DFS.Name = "DFS"
        Me.DFS.Width = 16
        '
        'LinkStatus
        '
        Me.LinkStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.LinkStatus.MinWidth = 16
        Me.LinkStatus.Name = "LinkStatus"
        Me.LinkStatus.Width = 16
        '
        'LoggerPanel
        '
        Me.LoggerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LoggerPanel.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoggerPanel.ForeColor = System.Drawing.SystemColors.Highlight
        Me.LoggerPanel.Location = New System.Drawing.Point(212, 346)
        Me.LoggerPanel.Name = "LoggerPanel"
        Me.LoggerPanel.Size = New System.Drawing.Size(808, 124)
        Me.LoggerPanel.TabIndex = 23
        Me.LoggerPanel.TabStop = False
        Me.LoggerPanel.Tag = "frmMDITxt_LoggerPanel"
        Me.LoggerPanel.Text = "Events Log"
        '
        'Splitter4
        '
        Me.Splitter4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter4.Location = New System.Drawing.Point(212, 341)
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(808, 5)
        Me.Splitter4.TabIndex = 24
        Me.Splitter4.TabStop = False
        '
        'spltToolbar
        '
        Me.spltToolbar.BackColor = System.Drawing.SystemColors.ControlDark
        Me.spltToolbar.Cursor = System.Windows.Forms.Cursors.No
        Me.spltToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltToolbar.Enabled = False
        Me.spltToolbar.Location = New System.Drawing.Point(0, 66)
        Me.spltToolbar.Name = "spltToolbar"
        Me.spltToolbar.Size = New System.Drawing.Size(1020, 1)
        Me.spltToolbar.TabIndex = 35
        Me.spltToolbar.TabStop = False
        '
        'MonitorPanel
        '
        Me.MonitorPanel.AutoScroll = True
        Me.MonitorPanel.AutoScrollMinSize = New System.Drawing.Size(760, 425)
        Me.MonitorPanel.Controls.Add(Me.ctlMonitor)
        Me.MonitorPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MonitorPanel.Location = New System.Drawing.Point(212, 67)
        Me.MonitorPanel.Name = "MonitorPanel"
        Me.MonitorPanel.Size = New System.Drawing.Size(808, 274)
        Me.MonitorPanel.TabIndex = 36
        '
        'ctlMonitor
        '
        Me.ctlMonitor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlMonitor.AutoScroll = True
        Me.ctlMonitor.Location = New System.Drawing.Point(48, 8)
        Me.ctlMonitor.LogToFile = False
        Me.ctlMonitor.MinimumSize = New System.Drawing.Size(722, 430)
        Me.ctlMonitor.Name = "ctlMonitor"
        Me.ctlMonitor.Period = CType(0, Long)
        Me.ctlMonitor.Size = New System.Drawing.Size(722, 430)
        Me.ctlMonitor.TabIndex = 0
        '
        'XPanderList
        '
        Me.XPanderList.AutoScroll = True
        Me.XPanderList.AutoScrollMargin = New System.Drawing.Size(1, 1)
        Me.XPanderList.Dock = System.Windows.Forms.DockStyle.Left
        Me.XPanderList.Location = New System.Drawing.Point(0, 67)
        Me.XPanderList.Name = "XPanderList"
        Me.XPanderList.Size = New System.Drawing.Size(207, 403)
        Me.XPanderList.TabIndex = 0
        '
        'XpUpdates
        '
        Me.XpUpdates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XpUpdates.ExpandedHeight = 170
        Me.XpUpdates.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XpUpdates.Items.AddRange(New System.Windows.Forms.Control() {Me.WebBrowser1, Me.rtxtDefaultUpdates})
        Me.XpUpdates.Location = New System.Drawing.Point(12, 445)
        Me.XpUpdates.Name = "XpUpdates"
        Me.XpUpdates.Size = New System.Drawing.Size(166, 170)
        Me.XpUpdates.TabIndex = 8
        Me.XpUpdates.Tag = "frmMDITxt_XpUpdates"
        Me.XpUpdates.Text = "Updates"
        Me.XpUpdates.TitleImage = My.Resources.Resources.WEBFILE
        Me.XpUpdates.Visible = False
        '
        'WebBrowser1
        '
        Me.WebBrowser1.AllowWebBrowserDrop = False
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser1.Location = New System.Drawing.Point(1, 32)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.ScrollBarsEnabled = False
        Me.WebBrowser1.Size = New System.Drawing.Size(164, 137)
        Me.WebBrowser1.TabIndex = 0
        Me.WebBrowser1.WebBrowserShortcutsEnabled = False
        '
        'rtxtDefaultUpdates
        '
        Me.rtxtDefaultUpdates.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtxtDefaultUpdates.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtxtDefaultUpdates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtDefaultUpdates.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.rtxtDefaultUpdates.ForeColor = System.Drawing.SystemColors.InfoText
        Me.rtxtDefaultUpdates.Location = New System.Drawing.Point(1, 32)
        Me.rtxtDefaultUpdates.Name = "rtxtDefaultUpdates"
        Me.rtxtDefaultUpdates.ReadOnly = True
        Me.rtxtDefaultUpdates.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtxtDefaultUpdates.Size = New System.Drawing.Size(164, 137)
        Me.rtxtDefaultUpdates.TabIndex = 1
        Me.rtxtDefaultUpdates.Tag = ""
        Me.rtxtDefaultUpdates.Text = vbLf & " No connection" & vbLf & " to the server."
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(93, 26)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Tag = "frmMainMsg_ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'tbSepHelp
        '
        Me.tbSepHelp.Name = "tbSepHelp"
        Me.tbSepHelp.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'mainMenuStrip
        '
        Me.mainMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuCfg, Me.mnuTools, Me.mnuTest, Me.mnuHelp})
        Me.mainMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.mainMenuStrip.Name = "mainMenuStrip"
        Me.mainMenuStrip.Size = New System.Drawing.Size(1020, 24)
        Me.mainMenuStrip.TabIndex = 37
        Me.mainMenuStrip.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuLogOff})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Tag = "genTxt_mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'MnuLogOff
        '
        Me.MnuLogOff.Name = "MnuLogOff"
        Me.MnuLogOff.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.MnuLogOff.Size = New System.Drawing.Size(157, 22)
        Me.MnuLogOff.Tag = "frmMDITxt_Logoff"
        Me.MnuLogOff.Text = "&Log Off"
        '
        'mnuCfg
        '
        Me.mnuCfg.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCfgLink, Me.ToolStripSeparator1, Me.mnuCfgRtLocal, Me.mnuCfgRtLocalRemote, Me.ToolStripSeparator2, Me.mnuInstall})
        Me.mnuCfg.Name = "mnuCfg"
        Me.mnuCfg.Size = New System.Drawing.Size(93, 20)
        Me.mnuCfg.Tag = "genTxt_mnuConfiguration"
        Me.mnuCfg.Text = "&Configuration"
        '
        'mnuCfgLink
        '
        Me.mnuCfgLink.Enabled = False
        Me.mnuCfgLink.Name = "mnuCfgLink"
        Me.mnuCfgLink.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuCfgLink.Size = New System.Drawing.Size(222, 22)
        Me.mnuCfgLink.Tag = "frmMDITxt_mnuCfgLink"
        Me.mnuCfgLink.Text = "L&ink Configuration..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(219, 6)
        '
        'mnuCfgRtLocal
        '
        Me.mnuCfgRtLocal.Enabled = False
        Me.mnuCfgRtLocal.MenuTextEnding = ""
        Me.mnuCfgRtLocal.MenuTextPostfix = ""
        Me.mnuCfgRtLocal.MenuTextPrefix = ""
        Me.mnuCfgRtLocal.Name = "mnuCfgRtLocal"
        Me.mnuCfgRtLocal.Size = New System.Drawing.Size(222, 22)
        Me.mnuCfgRtLocal.Tag = "frmMDITxt_mnuCfgRtLocal"
        Me.mnuCfgRtLocal.Text = "Configure Site 1..."
        '
        'mnuCfgRtLocalRemote
        '
        Me.mnuCfgRtLocalRemote.Enabled = False
        Me.mnuCfgRtLocalRemote.MenuTextEnding = ""
        Me.mnuCfgRtLocalRemote.MenuTextPostfix = ""
        Me.mnuCfgRtLocalRemote.MenuTextPrefix = ""
        Me.mnuCfgRtLocalRemote.Name = "mnuCfgRtLocalRemote"
        Me.mnuCfgRtLocalRemote.Size = New System.Drawing.Size(222, 22)
        Me.mnuCfgRtLocalRemote.Tag = "frmMDITxt_mnuCfgRtLocalRemote"
        Me.mnuCfgRtLocalRemote.Text = "Configure Site 2..."
        Me.mnuCfgRtLocalRemote.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(219, 6)
        '
        'mnuInstall
        '
        Me.mnuInstall.Enabled = False
        Me.mnuInstall.Name = "mnuInstall"
        Me.mnuInstall.Size = New System.Drawing.Size(222, 22)
        Me.mnuInstall.Tag = "frmMDITxt_mnuInstall"
        Me.mnuInstall.Text = "&Link Installation..."
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsPM, Me.mnuActiveAlarms, Me.mnuHistoryEvents, Me.mnuSoftwareUpgrade, Me.mnuComboConfiguration, Me.mnuSpectrumView, Me.ToolStripSeparator3, Me.mnuPassword, Me.mnuEvtLog, Me.ToolStripSeparator4, Me.mnuPreferences, Me.mnuChat})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(48, 20)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsPM
        '
        Me.mnuToolsPM.Enabled = False
        Me.mnuToolsPM.Name = "mnuToolsPM"
        Me.mnuToolsPM.Size = New System.Drawing.Size(252, 22)
        Me.mnuToolsPM.Tag = "frmMDITxt_mnuToolsPM"
        Me.mnuToolsPM.Text = "Per&formance Monitoring Report..."
        '
        'mnuActiveAlarms
        '
        Me.mnuActiveAlarms.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLocalActiveAlarms, Me.mnuRemoteActiveAlarms})
        Me.mnuActiveAlarms.Name = "mnuActiveAlarms"
        Me.mnuActiveAlarms.Size = New System.Drawing.Size(252, 22)
        Me.mnuActiveAlarms.Tag = "frmActiveAlarmsTitle"
        Me.mnuActiveAlarms.Text = "Act&ive Alarms"
        '
        'mnuLocalActiveAlarms
        '
        Me.mnuLocalActiveAlarms.MenuTextEnding = ""
        Me.mnuLocalActiveAlarms.MenuTextPostfix = ""
        Me.mnuLocalActiveAlarms.MenuTextPrefix = ""
        Me.mnuLocalActiveAlarms.Name = "mnuLocalActiveAlarms"
        Me.mnuLocalActiveAlarms.Size = New System.Drawing.Size(99, 22)
        Me.mnuLocalActiveAlarms.Tag = "genTxt_LocalSite"
        Me.mnuLocalActiveAlarms.Text = "Site1"
        '
        'mnuRemoteActiveAlarms
        '
        Me.mnuRemoteActiveAlarms.MenuTextEnding = ""
        Me.mnuRemoteActiveAlarms.MenuTextPostfix = ""
        Me.mnuRemoteActiveAlarms.MenuTextPrefix = ""
        Me.mnuRemoteActiveAlarms.Name = "mnuRemoteActiveAlarms"
        Me.mnuRemoteActiveAlarms.Size = New System.Drawing.Size(99, 22)
        Me.mnuRemoteActiveAlarms.Tag = "genTxt_RemoteSite"
        Me.mnuRemoteActiveAlarms.Text = "Site2"
        '
        'mnuHistoryEvents
        '
        Me.mnuHistoryEvents.Name = "mnuHistoryEvents"
        Me.mnuHistoryEvents.Size = New System.Drawing.Size(252, 22)
        Me.mnuHistoryEvents.Tag = "frmMDITxt_mnuHistoryEvents"
        Me.mnuHistoryEvents.Text = "&Recent Events ..."
        '
        'mnuSoftwareUpgrade
        '
        Me.mnuSoftwareUpgrade.Name = "mnuSoftwareUpgrade"
        Me.mnuSoftwareUpgrade.Size = New System.Drawing.Size(252, 22)
        Me.mnuSoftwareUpgrade.Tag = "frmMDITxt_mnuSoftwareUpgrade"
        Me.mnuSoftwareUpgrade.Text = "Software &Upgrade..."
        '
        'mnuComboConfiguration
        '
        Me.mnuComboConfiguration.Name = "mnuComboConfiguration"
        Me.mnuComboConfiguration.Size = New System.Drawing.Size(252, 22)
        Me.mnuComboConfiguration.Tag = "frmMDITxt_mnuComboConfiguration"
        Me.mnuComboConfiguration.Text = "Change &Band..."
        Me.mnuComboConfiguration.Visible = False
        '
        'mnuSpectrumView
        '
        Me.mnuSpectrumView.Name = "mnuSpectrumView"
        Me.mnuSpectrumView.Size = New System.Drawing.Size(252, 22)
        Me.mnuSpectrumView.Tag = "frmMDITxt_mnuSpectrumView"
        Me.mnuSpectrumView.Text = "Spectrum &View..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(249, 6)
        '
        'mnuPassword
        '
        Me.mnuPassword.Name = "mnuPassword"
        Me.mnuPassword.Size = New System.Drawing.Size(252, 22)
        Me.mnuPassword.Tag = "frmMDITxt_mnuPassword"
        Me.mnuPassword.Text = "C&hange Password..."
        '
        'mnuEvtLog
        '
        Me.mnuEvtLog.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLogClear, Me.mnuSave2File})
        Me.mnuEvtLog.Name = "mnuEvtLog"
        Me.mnuEvtLog.Size = New System.Drawing.Size(252, 22)
        Me.mnuEvtLog.Tag = "frmMDITxt_LoggerPanel"
        Me.mnuEvtLog.Text = "&Events Log"
        '
        'mnuLogClear
        '
        Me.mnuLogClear.Name = "mnuLogClear"
        Me.mnuLogClear.Size = New System.Drawing.Size(138, 22)
        Me.mnuLogClear.Tag = "frmLoggerTxt_mnuClear"
        Me.mnuLogClear.Text = "&Clear Events"
        '
        'mnuSave2File
        '
        Me.mnuSave2File.Name = "mnuSave2File"
        Me.mnuSave2File.Size = New System.Drawing.Size(138, 22)
        Me.mnuSave2File.Tag = "genTxt_SaveToFile"
        Me.mnuSave2File.Text = "&Save to File"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(249, 6)
        '
        'mnuPreferences
        '
        Me.mnuPreferences.Name = "mnuPreferences"
        Me.mnuPreferences.Size = New System.Drawing.Size(252, 22)
        Me.mnuPreferences.Tag = "frmMDITxt_mnuPreferences"
        Me.mnuPreferences.Text = "&Preferences..."
        '
        'mnuTest
        '
        Me.mnuTest.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearCounters, Me.mnuLoopback, Me.mnuEstimateEthernet, Me.ToolStripSeparator5, Me.mnuReset})
        Me.mnuTest.Name = "mnuTest"
        Me.mnuTest.Size = New System.Drawing.Size(81, 20)
        Me.mnuTest.Tag = "frmMDITxt_mnuTest"
        Me.mnuTest.Text = "&Maitenance"
        '
        'mnuClearCounters
        '
        Me.mnuClearCounters.Name = "mnuClearCounters"
        Me.mnuClearCounters.Size = New System.Drawing.Size(209, 22)
        Me.mnuClearCounters.Tag = "frmMDITxt_mnuClearCounters"
        Me.mnuClearCounters.Text = "&Clear Counters"
        '
        'mnuLoopback
        '
        Me.mnuLoopback.Enabled = False
        Me.mnuLoopback.Name = "mnuLoopback"
        Me.mnuLoopback.Size = New System.Drawing.Size(209, 22)
        Me.mnuLoopback.Tag = "frmMDITxt_mnuLoopback"
        Me.mnuLoopback.Text = "&Loopbacks..."
        '
        'mnuChat
        '
        Me.mnuChat.Name = "mnuChat"
        Me.mnuChat.Size = New System.Drawing.Size(209, 22)
        Me.mnuChat.Text = "&Chat"
        '
        'mnuEstimateEthernet
        '
        Me.mnuEstimateEthernet.Enabled = False
        Me.mnuEstimateEthernet.Name = "mnuEstimateEthernet"
        Me.mnuEstimateEthernet.Size = New System.Drawing.Size(209, 22)
        Me.mnuEstimateEthernet.Tag = "frmMDITxt_mnuEstimateEthernet"
        Me.mnuEstimateEthernet.Text = "&Estimate Eth. Throughput"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(206, 6)
        '
        'mnuReset
        '
        Me.mnuReset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuResetLocalRT, Me.mnuResetRemoteRT})
        Me.mnuReset.Name = "mnuReset"
        Me.mnuReset.Size = New System.Drawing.Size(209, 22)
        Me.mnuReset.Tag = "frmMDITxt_mnuReset"
        Me.mnuReset.Text = "&Reset"
        '
        'mnuResetLocalRT
        '
        Me.mnuResetLocalRT.Enabled = False
        Me.mnuResetLocalRT.MenuTextEnding = ""
        Me.mnuResetLocalRT.MenuTextPostfix = ""
        Me.mnuResetLocalRT.MenuTextPrefix = ""
        Me.mnuResetLocalRT.Name = "mnuResetLocalRT"
        Me.mnuResetLocalRT.Size = New System.Drawing.Size(99, 22)
        Me.mnuResetLocalRT.Tag = "genTxt_LocalSite"
        Me.mnuResetLocalRT.Text = "Site1"
        '
        'mnuResetRemoteRT
        '
        Me.mnuResetRemoteRT.Enabled = False
        Me.mnuResetRemoteRT.MenuTextEnding = ""
        Me.mnuResetRemoteRT.MenuTextPostfix = ""
        Me.mnuResetRemoteRT.MenuTextPrefix = ""
        Me.mnuResetRemoteRT.Name = "mnuResetRemoteRT"
        Me.mnuResetRemoteRT.Size = New System.Drawing.Size(99, 22)
        Me.mnuResetRemoteRT.Tag = "genTxt_RemoteSite"
        Me.mnuResetRemoteRT.Text = "Site2"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppHelp, Me.mnuBudgetCalculator, Me.ToolStripSeparator6, Me.mnuHelpInfo, Me.ToolStripSeparator7, Me.mnuUpdates, Me.mnuAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Tag = "genTxt_mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.Name = "mnuAppHelp"
        Me.mnuAppHelp.Size = New System.Drawing.Size(231, 22)
        Me.mnuAppHelp.Text = "<Manager>"
        '
        'mnuBudgetCalculator
        '
        Me.mnuBudgetCalculator.Name = "mnuBudgetCalculator"
        Me.mnuBudgetCalculator.Size = New System.Drawing.Size(231, 22)
        Me.mnuBudgetCalculator.Tag = "frmMDITxt_mnuBudgetCalculator"
        Me.mnuBudgetCalculator.Text = "&Link Budget Calculator..."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(228, 6)
        '
        'mnuHelpInfo
        '
        Me.mnuHelpInfo.Name = "mnuHelpInfo"
        Me.mnuHelpInfo.Size = New System.Drawing.Size(231, 22)
        Me.mnuHelpInfo.Tag = "frmMDITxt_mnuHelpInfo"
        Me.mnuHelpInfo.Text = "&Get Diagnostics Information..."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(228, 6)
        '
        'mnuUpdates
        '
        Me.mnuUpdates.Name = "mnuUpdates"
        Me.mnuUpdates.Size = New System.Drawing.Size(231, 22)
        Me.mnuUpdates.Tag = "cfuFrmTitle"
        Me.mnuUpdates.Text = "Check For Updates..."
        Me.mnuUpdates.Visible = False
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(231, 22)
        Me.mnuAbout.Tag = "frmMDITxt_mnuAbout"
        Me.mnuAbout.Text = "About Manager..."
        '
        'frmMDI
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.MonitorPanel)
        Me.Controls.Add(Me.Splitter4)
        Me.Controls.Add(Me.LoggerPanel)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.XPanderList)
        Me.Controls.Add(Me.spltToolbar)
        Me.Controls.Add(Me.sbMain)
        Me.Controls.Add(Me.MainToolb)
        Me.Controls.Add(Me.mainMenuStrip)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "frmMDI"
        Me.Size = New System.Drawing.Size(1020, 497)
        CType(Me.xpRTLocal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xpRTLocal.ResumeLayout(False)
        Me.xpRTLocal.PerformLayout()
        CType(Me.xpRTRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xpRTRemote.ResumeLayout(False)
        Me.xpRTRemote.PerformLayout()
        CType(Me.XPDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XPDetails.ResumeLayout(False)
        Me.XPDetails.PerformLayout()
        CType(Me.ConnectionMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Mode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Family, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Backup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spring, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DFS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LinkStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MonitorPanel.ResumeLayout(False)
        CType(Me.XPanderList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XpUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XpUpdates.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.mainMenuStrip.ResumeLayout(False)
        Me.mainMenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
