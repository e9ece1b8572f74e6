Imports WmuxCommonCS
Imports BraveRo

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCnfgMilRT2000))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("System", 0, 0)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tx Power & Ant", 11, 11)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Hub Site Sync", 10, 10)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Air Interface", 1, 1, New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3})
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Management", 2, 2)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Inventory", 3, 3)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Security", 4, 4)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Date & Time", 5, 5)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Ethernet", 7, 7)
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("TDM Services", 12, 12)
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("External Alarms", 8, 8)
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Operations", 9, 9)
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Radar", 13, 13)
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Advanced", 6, 6, New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13})
        Me.lblNumberOfTimeSlots = New System.Windows.Forms.Label
        Me.TimerAfterReset = New System.Windows.Forms.Timer(Me.components)
        Me.tpSystem = New System.Windows.Forms.TabPage
        Me.pnlSystemSite = New WmuxCommonCS.PanelEx
        Me.lblSysName = New System.Windows.Forms.Label
        Me.txtSysName = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblSysDescription = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblObjectID = New System.Windows.Forms.Label
        Me.lblSysObjectID = New System.Windows.Forms.Label
        Me.lblSysContact = New System.Windows.Forms.Label
        Me.txtSysContact = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblUpTime = New System.Windows.Forms.Label
        Me.lblSysUpTime = New System.Windows.Forms.Label
        Me.lblSysLocation = New System.Windows.Forms.Label
        Me.txtSysLocation = New WmuxCommonCS.CTextBox(Me.components)
        Me.tpManagement = New System.Windows.Forms.TabPage
        Me.TabControlManagement = New System.Windows.Forms.TabControl
        Me.tpNetworkParams = New System.Windows.Forms.TabPage
        Me.pnlIpSite = New WmuxCommonCS.PanelEx
        Me.lblSubnetMask = New System.Windows.Forms.Label
        Me.lblIPAddress = New System.Windows.Forms.Label
        Me.txtFirstIp = New WmuxCommonCS.ctlIPAddress
        Me.txtFirstGateway = New WmuxCommonCS.ctlIPAddress
        Me.txtFirstSubnetMask = New WmuxCommonCS.ctlIPAddress
        Me.lblDefaultGateway = New System.Windows.Forms.Label
        Me.grpTrapDestination = New System.Windows.Forms.GroupBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.pnlTrapDestination = New WmuxCommonCS.PanelEx
        Me.lvwListeners = New WmuxSnmpMng.ListViewSNMP(Me.components)
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.tpVLAN = New System.Windows.Forms.TabPage
        Me.pnlVlanSite = New WmuxCommonCS.PanelEx
        Me.grpVLAN = New System.Windows.Forms.GroupBox
        Me.m_VLANEnabled = New WmuxCommonCS.CCheckBox(Me.components)
        Me.m_VLANPriority = New WmuxCommonCS.NumericalTextBox
        Me.lblVLANPriority = New System.Windows.Forms.Label
        Me.m_VLANId = New WmuxCommonCS.NumericalTextBox
        Me.lblVLANId = New System.Windows.Forms.Label
        Me.tpProtocol = New System.Windows.Forms.TabPage
        Me.pnlProtocolSite = New WmuxCommonCS.PanelEx
        Me.rtxtRecomendation = New System.Windows.Forms.RichTextBox
        Me.pnlProtocolModel = New System.Windows.Forms.Panel
        Me.rbtnV1V3 = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnV3 = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnV1 = New WmuxCommonCS.CRadioButton(Me.components)
        Me.chkWiSupport = New WmuxCommonCS.CCheckBox(Me.components)
        Me.chkTelnetProtocol = New WmuxCommonCS.CCheckBox(Me.components)
        Me.chkSnmpProtocol = New System.Windows.Forms.CheckBox
        Me.tpInventory = New System.Windows.Forms.TabPage
        Me.pnlInventory = New System.Windows.Forms.Panel
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.tabsSite = New System.Windows.Forms.TabControl
        Me.tpAdvEthernet = New System.Windows.Forms.TabPage
        Me.resetOduCrcErrorsBtn = New System.Windows.Forms.Button
        Me.syncLossThreshold = New System.Windows.Forms.Button
        Me.pnlMIR = New WmuxCommonCS.PanelEx
        Me.grpMIR = New System.Windows.Forms.GroupBox
        Me.udSpecificMIR = New System.Windows.Forms.NumericUpDown
        Me.cbxMIR = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblMIRTitle = New System.Windows.Forms.Label
        Me.pnlConnections = New WmuxCommonCS.PanelEx
        Me.grpConnections = New WmuxCommonCS.GroupBoxEx
        Me.sfpCrcPanel = New System.Windows.Forms.Panel
        Me.lan2CrcPanel = New System.Windows.Forms.Panel
        Me.lan1CrcPanel = New System.Windows.Forms.Panel
        Me.OduCrcPanel = New System.Windows.Forms.Panel
        Me.btnPortConnections = New System.Windows.Forms.Button
        Me.lblPortSfp = New System.Windows.Forms.Label
        Me.cbxDesiredPortSFP = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblOperatingPortSFP = New System.Windows.Forms.Label
        Me.cbxFMPortSFP = New WmuxCommonCS.CComboBox(Me.components)
        Me.btnVLANConfiguration = New System.Windows.Forms.Button
        Me.lblRthPL1 = New System.Windows.Forms.Label
        Me.lblPort1 = New System.Windows.Forms.Label
        Me.lblPort2 = New System.Windows.Forms.Label
        Me.cbxDesiredPort1 = New WmuxCommonCS.CComboBox(Me.components)
        Me.cbxDesiredPort2 = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblOperatingPort1 = New System.Windows.Forms.Label
        Me.lblOperatingPort2 = New System.Windows.Forms.Label
        Me.cbxFMPort3 = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblPort3 = New System.Windows.Forms.Label
        Me.cbxDesiredPort3 = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblOperatingPort3 = New System.Windows.Forms.Label
        Me.lblRthPL4 = New System.Windows.Forms.Label
        Me.cbxFMPort1 = New WmuxCommonCS.CComboBox(Me.components)
        Me.cbxFMPort2 = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblRthPL2 = New System.Windows.Forms.Label
        Me.lblRthPL3 = New System.Windows.Forms.Label
        Me.grpVlanConfiguration = New WmuxCommonCS.GroupBoxEx
        Me.pnlVlanNotification = New System.Windows.Forms.Panel
        Me.btnDisableVlan = New System.Windows.Forms.Button
        Me.btnOduVLANConfiguration = New System.Windows.Forms.Button
        Me.btnIduVLANConfiguration = New System.Windows.Forms.Button
        Me.pnlODUMode = New WmuxCommonCS.PanelEx
        Me.grpBridge = New System.Windows.Forms.GroupBox
        Me.txtAging = New WmuxCommonCS.NumericalTextBox
        Me.optODUModeHub = New WmuxCommonCS.CRadioButton(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.optODUModeBridge = New WmuxCommonCS.CRadioButton(Me.components)
        Me.tpHubSiteSync = New System.Windows.Forms.TabPage
        Me.hssSiteTabItemControl = New BraveRo.Forms.HSS.HssSiteTabItemControl
        Me.tpAdvExtAlarms = New System.Windows.Forms.TabPage
        Me.pnlEAI = New WmuxCommonCS.PanelEx
        Me.grpEAI = New System.Windows.Forms.GroupBox
        Me.cmbEAIInput3Mode = New WmuxCommonCS.CComboBox(Me.components)
        Me.cmbEAIInput4Mode = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblEAI3CurrentStatus = New System.Windows.Forms.Label
        Me.lblEAI4CurrentStatus = New System.Windows.Forms.Label
        Me.txtEAIInput4Text = New WmuxCommonCS.CTextBox(Me.components)
        Me.txtEAIInput3Text = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblEAIInput3 = New System.Windows.Forms.Label
        Me.lblEAIInput4 = New System.Windows.Forms.Label
        Me.cmbEAIInput1Mode = New WmuxCommonCS.CComboBox(Me.components)
        Me.cmbEAIInput2Mode = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblEAICurrentState = New System.Windows.Forms.Label
        Me.lblEAI1CurrentStatus = New System.Windows.Forms.Label
        Me.lblEAI2CurrentStatus = New System.Windows.Forms.Label
        Me.txtEAIInput2Text = New WmuxCommonCS.CTextBox(Me.components)
        Me.txtEAIInput1Text = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblEAIText = New System.Windows.Forms.Label
        Me.lblEAIPorts = New System.Windows.Forms.Label
        Me.lblEAIMode = New System.Windows.Forms.Label
        Me.lblEAIInput1 = New System.Windows.Forms.Label
        Me.lblEAIInput2 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tpAirInterface = New System.Windows.Forms.TabPage
        Me.pnlAirInterface = New WmuxCommonCS.PanelEx
        Me.grpFrequency = New System.Windows.Forms.GroupBox
        Me.pnlInstallParams = New System.Windows.Forms.Panel
        Me.lblChannel = New System.Windows.Forms.Label
        Me.lblCBWName = New System.Windows.Forms.Label
        Me.cbxChannel = New WmuxCommonCS.CComboBox(Me.components)
        Me.cmbCBWValues = New WmuxCommonCS.CComboBox(Me.components)
        Me.udSpecific = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblCBWValue = New System.Windows.Forms.Label
        Me.lblActivateNotification = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.pnlOpMode = New System.Windows.Forms.Panel
        Me.pnlOpModeHelper = New System.Windows.Forms.Panel
        Me.rbtnSlave = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnMaster = New WmuxCommonCS.CRadioButton(Me.components)
        Me.lblOpMode = New System.Windows.Forms.Label
        Me.btnAvailableChannelsConfig = New System.Windows.Forms.Button
        Me.lblAvailableChannels = New System.Windows.Forms.Label
        Me.pnlSep1 = New System.Windows.Forms.Panel
        Me.grpGeneral = New System.Windows.Forms.GroupBox
        Me.txtSSId = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblSSID = New System.Windows.Forms.Label
        Me.tpDTClock = New System.Windows.Forms.TabPage
        Me.pnlDateTimeSite = New WmuxCommonCS.PanelEx
        Me.Line2 = New WmuxCommonCS.Line
        Me.lblDateTime = New WmuxSnmpMng.LabelSNMP
        Me.lblDT = New System.Windows.Forms.Label
        Me.btnChangeDateTimeClock = New System.Windows.Forms.Button
        Me.lblOffsetHM = New System.Windows.Forms.Label
        Me.lblOffset = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblNTPAddress = New System.Windows.Forms.Label
        Me.btnClearNTP = New System.Windows.Forms.Button
        Me.udDTOffset = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.Line1 = New WmuxCommonCS.Line
        Me.txtDTNTP = New WmuxCommonCS.ctlIPAddress
        Me.tpSecurity = New System.Windows.Forms.TabPage
        Me.pnlLinkLockSite = New WmuxCommonCS.PanelEx
        Me.grpLinkLock = New System.Windows.Forms.GroupBox
        Me.pbxLinkLockIcon = New System.Windows.Forms.PictureBox
        Me.chkLinkLock = New WmuxCommonCS.CCheckBox(Me.components)
        Me.pnlLinkPasswordSite = New WmuxCommonCS.PanelEx
        Me.grpLinkPassword = New System.Windows.Forms.GroupBox
        Me.btnChangeLinkPassword = New System.Windows.Forms.Button
        Me.lblLinkPassword = New System.Windows.Forms.Label
        Me.pnlCommunitySite = New WmuxCommonCS.PanelEx
        Me.grpCommunity = New System.Windows.Forms.GroupBox
        Me.btnChangeCommunity = New System.Windows.Forms.Button
        Me.lblSnmpCommunities = New System.Windows.Forms.Label
        Me.tpAdvanced = New System.Windows.Forms.TabPage
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.tpAdvOperations = New System.Windows.Forms.TabPage
        Me.pnlLicenseKey = New WmuxCommonCS.PanelEx
        Me.grpLicenseKey = New System.Windows.Forms.GroupBox
        Me.btnActivate = New System.Windows.Forms.Button
        Me.txtLicenseKey = New System.Windows.Forms.TextBox
        Me.pnlIDUDetectionMode = New WmuxCommonCS.PanelEx
        Me.grpIDUDetectionMode = New System.Windows.Forms.GroupBox
        Me.chbIDUDetectionEnabled = New WmuxCommonCS.CCheckBox(Me.components)
        Me.pnlAdvancedOperations = New WmuxCommonCS.PanelEx
        Me.grpAdvancedOperations = New System.Windows.Forms.GroupBox
        Me.txtFactorySettings = New System.Windows.Forms.Label
        Me.btnBackToFactory = New System.Windows.Forms.Button
        Me.tpNotSupported = New System.Windows.Forms.TabPage
        Me.pbxIcon = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tpTxPowerAntenna = New System.Windows.Forms.TabPage
        Me.pnlAntennaSite2000 = New WmuxCommonCS.PanelEx
        Me.ctlTxPowerAntenna = New BraveRo.ctlAntennaGain2000
        Me.tpAdvServices = New System.Windows.Forms.TabPage
        Me.grpHotStandby = New System.Windows.Forms.GroupBox
        Me.ctlHotStanby = New BraveRo.ctlHotStanbyConfig
        Me.tpAdvRadar = New System.Windows.Forms.TabPage
        Me.falseRadarTabItemControl = New BraveRo.Forms.FalseRadarTabItemControl
        Me.lblHSSNotify = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.grpHSSStates = New System.Windows.Forms.GroupBox
        Me.pnlHssStates = New System.Windows.Forms.Panel
        Me.pnlConfigOperStates = New System.Windows.Forms.Panel
        Me.cbxHSSOperStates = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblSiteOperState = New System.Windows.Forms.Label
        Me.lblOperState = New System.Windows.Forms.Label
        Me.chkHSSEnabled = New System.Windows.Forms.CheckBox
        Me.grpHSSCurrentStatus = New System.Windows.Forms.GroupBox
        Me.grpHSSRFPStatus = New System.Windows.Forms.GroupBox
        Me.HSSRFPStatus = New BraveRo.ctlHSSRFPStatus
        Me.lblHSSChannelBandwidth = New System.Windows.Forms.Label
        Me.epCfg = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tvwNavigation = New System.Windows.Forms.TreeView
        Me.iNavegation = New System.Windows.Forms.ImageList(Me.components)
        Me.lblNavigation = New WmuxCommonCS.LabelGradient
        Me.CommonDialog = New System.Windows.Forms.OpenFileDialog
        Me.sfdSave = New System.Windows.Forms.SaveFileDialog
        Me.Information = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrDTClock = New System.Windows.Forms.Timer(Me.components)
        Me.tbOperations = New System.Windows.Forms.ToolBar
        Me.tbbtnBackup = New System.Windows.Forms.ToolBarButton
        Me.tbbtnRestore = New System.Windows.Forms.ToolBarButton
        Me.ctxRestore = New System.Windows.Forms.ContextMenu
        Me.cmnuRestoreFull = New WmuxCommonCS.CMenuItem(Me.components)
        Me.cmnuRestoreConfig = New WmuxCommonCS.CMenuItem(Me.components)
        Me.tbbtnRefresh = New System.Windows.Forms.ToolBarButton
        Me.tbbSep2 = New System.Windows.Forms.ToolBarButton
        Me.tbbtnBuzzer = New System.Windows.Forms.ToolBarButton
        Me.ctxBuzzer = New System.Windows.Forms.ContextMenu
        Me.mnuBtnBuzzerAuto = New WmuxCommonCS.CMenuItem(Me.components)
        Me.mnuBtnBuzzerOn = New WmuxCommonCS.CMenuItem(Me.components)
        Me.mnuBtnBuzzerOff = New System.Windows.Forms.MenuItem
        Me.tbbtnSep1 = New System.Windows.Forms.ToolBarButton
        Me.tbbtnInstallationMode = New System.Windows.Forms.ToolBarButton
        Me.ilActions = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.lblpbRetrievingData = New System.Windows.Forms.Label
        Me.pbRetrievingData = New System.Windows.Forms.ProgressBar
        Me.Line3 = New WmuxCommonCS.Line
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblPorttitle1 = New System.Windows.Forms.Label
        Me.lblPorttitle2 = New System.Windows.Forms.Label
        Me.lblPorttitle3 = New System.Windows.Forms.Label
        Me.lblODUMode = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.mnuGeneral = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileBackup = New System.Windows.Forms.MenuItem
        Me.mnuFileRestore = New System.Windows.Forms.MenuItem
        Me.mnuRestoreFull = New System.Windows.Forms.MenuItem
        Me.mnuRestoreConfig = New System.Windows.Forms.MenuItem
        Me.mnuSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFileRefresh = New System.Windows.Forms.MenuItem
        Me.mnuActions = New System.Windows.Forms.MenuItem
        Me.mnuActionsBuzzer = New System.Windows.Forms.MenuItem
        Me.mnuActionsBuzzerAuto = New System.Windows.Forms.MenuItem
        Me.mnuActionsBuzzerOn = New System.Windows.Forms.MenuItem
        Me.mnuActionsBuzzerOff = New System.Windows.Forms.MenuItem
        Me.mnuViewSep1 = New System.Windows.Forms.MenuItem
        Me.mnuActionsInstallationMode = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAppHelp = New System.Windows.Forms.MenuItem
        Me.lineTab = New WmuxCommonCS.Line
        Me.tpSystem.SuspendLayout()
        Me.pnlSystemSite.SuspendLayout()
        Me.tpManagement.SuspendLayout()
        Me.TabControlManagement.SuspendLayout()
        Me.tpNetworkParams.SuspendLayout()
        Me.pnlIpSite.SuspendLayout()
        Me.grpTrapDestination.SuspendLayout()
        Me.pnlTrapDestination.SuspendLayout()
        Me.tpVLAN.SuspendLayout()
        Me.pnlVlanSite.SuspendLayout()
        Me.grpVLAN.SuspendLayout()
        Me.tpProtocol.SuspendLayout()
        Me.pnlProtocolSite.SuspendLayout()
        Me.pnlProtocolModel.SuspendLayout()
        Me.tpInventory.SuspendLayout()
        Me.tabsSite.SuspendLayout()
        Me.tpAdvEthernet.SuspendLayout()
        Me.pnlMIR.SuspendLayout()
        Me.grpMIR.SuspendLayout()
        CType(Me.udSpecificMIR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlConnections.SuspendLayout()
        Me.grpConnections.SuspendLayout()
        Me.grpVlanConfiguration.SuspendLayout()
        Me.pnlODUMode.SuspendLayout()
        Me.grpBridge.SuspendLayout()
        Me.tpHubSiteSync.SuspendLayout()
        Me.tpAdvExtAlarms.SuspendLayout()
        Me.pnlEAI.SuspendLayout()
        Me.grpEAI.SuspendLayout()
        Me.tpAirInterface.SuspendLayout()
        Me.pnlAirInterface.SuspendLayout()
        Me.grpFrequency.SuspendLayout()
        Me.pnlInstallParams.SuspendLayout()
        CType(Me.udSpecific, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOpMode.SuspendLayout()
        Me.grpGeneral.SuspendLayout()
        Me.tpDTClock.SuspendLayout()
        Me.pnlDateTimeSite.SuspendLayout()
        CType(Me.udDTOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSecurity.SuspendLayout()
        Me.pnlLinkLockSite.SuspendLayout()
        Me.grpLinkLock.SuspendLayout()
        CType(Me.pbxLinkLockIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinkPasswordSite.SuspendLayout()
        Me.grpLinkPassword.SuspendLayout()
        Me.pnlCommunitySite.SuspendLayout()
        Me.grpCommunity.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.tpAdvOperations.SuspendLayout()
        Me.pnlLicenseKey.SuspendLayout()
        Me.grpLicenseKey.SuspendLayout()
        Me.pnlIDUDetectionMode.SuspendLayout()
        Me.grpIDUDetectionMode.SuspendLayout()
        Me.pnlAdvancedOperations.SuspendLayout()
        Me.grpAdvancedOperations.SuspendLayout()
        Me.tpNotSupported.SuspendLayout()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpTxPowerAntenna.SuspendLayout()
        Me.pnlAntennaSite2000.SuspendLayout()
        Me.tpAdvServices.SuspendLayout()
        Me.grpHotStandby.SuspendLayout()
        Me.tpAdvRadar.SuspendLayout()
        Me.grpHSSStates.SuspendLayout()
        Me.pnlHssStates.SuspendLayout()
        Me.pnlConfigOperStates.SuspendLayout()
        Me.grpHSSRFPStatus.SuspendLayout()
        CType(Me.epCfg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNumberOfTimeSlots
        '
        Me.lblNumberOfTimeSlots.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumberOfTimeSlots.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNumberOfTimeSlots.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumberOfTimeSlots.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumberOfTimeSlots.Location = New System.Drawing.Point(763, 169)
        Me.lblNumberOfTimeSlots.Name = "lblNumberOfTimeSlots"
        Me.lblNumberOfTimeSlots.Size = New System.Drawing.Size(60, 19)
        Me.lblNumberOfTimeSlots.TabIndex = 6
        Me.lblNumberOfTimeSlots.Tag = "0"
        Me.lblNumberOfTimeSlots.Text = "0"
        Me.lblNumberOfTimeSlots.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TimerAfterReset
        '
        Me.TimerAfterReset.Interval = 1
        '
        'tpSystem
        '
        Me.tpSystem.BackColor = System.Drawing.SystemColors.Control
        Me.tpSystem.Controls.Add(Me.pnlSystemSite)
        Me.tpSystem.ForeColor = System.Drawing.SystemColors.Control
        Me.tpSystem.Location = New System.Drawing.Point(4, 9)
        Me.tpSystem.Name = "tpSystem"
        Me.tpSystem.Size = New System.Drawing.Size(463, 406)
        Me.tpSystem.TabIndex = 0
        Me.tpSystem.Tag = "LinkWizTxt_wpSystemHeading"
        Me.tpSystem.Text = " System"
        Me.tpSystem.UseVisualStyleBackColor = True
        '
        'pnlSystemSite
        '
        Me.pnlSystemSite.ContextHelpID = "pnlSystemSite"
        Me.pnlSystemSite.Controls.Add(Me.lblSysName)
        Me.pnlSystemSite.Controls.Add(Me.txtSysName)
        Me.pnlSystemSite.Controls.Add(Me.lblSysDescription)
        Me.pnlSystemSite.Controls.Add(Me.lblDescription)
        Me.pnlSystemSite.Controls.Add(Me.lblObjectID)
        Me.pnlSystemSite.Controls.Add(Me.lblSysObjectID)
        Me.pnlSystemSite.Controls.Add(Me.lblSysContact)
        Me.pnlSystemSite.Controls.Add(Me.txtSysContact)
        Me.pnlSystemSite.Controls.Add(Me.lblUpTime)
        Me.pnlSystemSite.Controls.Add(Me.lblSysUpTime)
        Me.pnlSystemSite.Controls.Add(Me.lblSysLocation)
        Me.pnlSystemSite.Controls.Add(Me.txtSysLocation)
        Me.pnlSystemSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSystemSite.Location = New System.Drawing.Point(0, 0)
        Me.pnlSystemSite.Name = "pnlSystemSite"
        Me.pnlSystemSite.Size = New System.Drawing.Size(463, 406)
        Me.pnlSystemSite.TabIndex = 0
        '
        'lblSysName
        '
        Me.lblSysName.AutoSize = True
        Me.lblSysName.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysName.Location = New System.Drawing.Point(21, 128)
        Me.lblSysName.Name = "lblSysName"
        Me.lblSysName.Size = New System.Drawing.Size(38, 13)
        Me.lblSysName.TabIndex = 16
        Me.lblSysName.Tag = "frmCnfgMilRTTxt_lblSysName"
        Me.lblSysName.Text = "Name:"
        '
        'txtSysName
        '
        Me.txtSysName.AcceptsReturn = True
        Me.txtSysName.BackColor = System.Drawing.Color.White
        Me.txtSysName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSysName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSysName.IsReadOnly = False
        Me.txtSysName.Location = New System.Drawing.Point(144, 126)
        Me.txtSysName.MaxLength = 30
        Me.txtSysName.Name = "txtSysName"
        Me.txtSysName.Size = New System.Drawing.Size(187, 20)
        Me.txtSysName.TabIndex = 17
        Me.txtSysName.Tag = "1"
        '
        'lblSysDescription
        '
        Me.lblSysDescription.AutoSize = True
        Me.lblSysDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysDescription.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysDescription.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysDescription.Location = New System.Drawing.Point(21, 26)
        Me.lblSysDescription.Name = "lblSysDescription"
        Me.lblSysDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblSysDescription.TabIndex = 12
        Me.lblSysDescription.Tag = "frmCnfgMilRTTxt_lblSysDescription"
        Me.lblSysDescription.Text = "Description:"
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.lblDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDescription.Location = New System.Drawing.Point(144, 24)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(187, 21)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Tag = "1"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblObjectID
        '
        Me.lblObjectID.BackColor = System.Drawing.SystemColors.Control
        Me.lblObjectID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblObjectID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblObjectID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblObjectID.Location = New System.Drawing.Point(144, 75)
        Me.lblObjectID.Name = "lblObjectID"
        Me.lblObjectID.Size = New System.Drawing.Size(187, 21)
        Me.lblObjectID.TabIndex = 15
        Me.lblObjectID.Tag = "1"
        Me.lblObjectID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSysObjectID
        '
        Me.lblSysObjectID.AutoSize = True
        Me.lblSysObjectID.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysObjectID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysObjectID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysObjectID.Location = New System.Drawing.Point(21, 77)
        Me.lblSysObjectID.Name = "lblSysObjectID"
        Me.lblSysObjectID.Size = New System.Drawing.Size(52, 13)
        Me.lblSysObjectID.TabIndex = 14
        Me.lblSysObjectID.Tag = "frmCnfgMilRTTxt_lblSysObjectID"
        Me.lblSysObjectID.Text = "ObjectID:"
        '
        'lblSysContact
        '
        Me.lblSysContact.AutoSize = True
        Me.lblSysContact.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysContact.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysContact.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysContact.Location = New System.Drawing.Point(21, 179)
        Me.lblSysContact.Name = "lblSysContact"
        Me.lblSysContact.Size = New System.Drawing.Size(47, 13)
        Me.lblSysContact.TabIndex = 18
        Me.lblSysContact.Tag = "frmCnfgMilRTTxt_lblSysContact"
        Me.lblSysContact.Text = "Contact:"
        '
        'txtSysContact
        '
        Me.txtSysContact.AcceptsReturn = True
        Me.txtSysContact.BackColor = System.Drawing.Color.White
        Me.txtSysContact.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSysContact.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSysContact.IsReadOnly = False
        Me.txtSysContact.Location = New System.Drawing.Point(144, 177)
        Me.txtSysContact.MaxLength = 30
        Me.txtSysContact.Name = "txtSysContact"
        Me.txtSysContact.Size = New System.Drawing.Size(187, 20)
        Me.txtSysContact.TabIndex = 19
        Me.txtSysContact.Tag = "1"
        '
        'lblUpTime
        '
        Me.lblUpTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblUpTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblUpTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUpTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUpTime.Location = New System.Drawing.Point(144, 279)
        Me.lblUpTime.Name = "lblUpTime"
        Me.lblUpTime.Size = New System.Drawing.Size(187, 21)
        Me.lblUpTime.TabIndex = 23
        Me.lblUpTime.Tag = "1"
        Me.lblUpTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSysUpTime
        '
        Me.lblSysUpTime.AutoSize = True
        Me.lblSysUpTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysUpTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysUpTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysUpTime.Location = New System.Drawing.Point(21, 281)
        Me.lblSysUpTime.Name = "lblSysUpTime"
        Me.lblSysUpTime.Size = New System.Drawing.Size(80, 13)
        Me.lblSysUpTime.TabIndex = 22
        Me.lblSysUpTime.Tag = "frmCnfgMilRTTxt_lblSysUpTime"
        Me.lblSysUpTime.Text = "Last Power Up:"
        '
        'lblSysLocation
        '
        Me.lblSysLocation.AutoSize = True
        Me.lblSysLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblSysLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSysLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSysLocation.Location = New System.Drawing.Point(21, 230)
        Me.lblSysLocation.Name = "lblSysLocation"
        Me.lblSysLocation.Size = New System.Drawing.Size(51, 13)
        Me.lblSysLocation.TabIndex = 20
        Me.lblSysLocation.Tag = "ctlRadioInterfaceTxt_lblTitleLocation"
        Me.lblSysLocation.Text = "Location:"
        '
        'txtSysLocation
        '
        Me.txtSysLocation.AcceptsReturn = True
        Me.txtSysLocation.BackColor = System.Drawing.SystemColors.Window
        Me.txtSysLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSysLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSysLocation.IsReadOnly = False
        Me.txtSysLocation.Location = New System.Drawing.Point(144, 228)
        Me.txtSysLocation.MaxLength = 30
        Me.txtSysLocation.Name = "txtSysLocation"
        Me.txtSysLocation.Size = New System.Drawing.Size(187, 20)
        Me.txtSysLocation.TabIndex = 21
        Me.txtSysLocation.Tag = "1"
        '
        'tpManagement
        '
        Me.tpManagement.BackColor = System.Drawing.SystemColors.Control
        Me.tpManagement.Controls.Add(Me.TabControlManagement)
        Me.tpManagement.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpManagement.ForeColor = System.Drawing.SystemColors.Control
        Me.tpManagement.Location = New System.Drawing.Point(4, 9)
        Me.tpManagement.Name = "tpManagement"
        Me.tpManagement.Padding = New System.Windows.Forms.Padding(4, 5, 4, 4)
        Me.tpManagement.Size = New System.Drawing.Size(463, 406)
        Me.tpManagement.TabIndex = 5
        Me.tpManagement.Tag = "frmCnfgMilRTTxt_tpManagement"
        Me.tpManagement.Text = " Management"
        Me.tpManagement.UseVisualStyleBackColor = True
        Me.tpManagement.Visible = False
        '
        'TabControlManagement
        '
        Me.TabControlManagement.Controls.Add(Me.tpNetworkParams)
        Me.TabControlManagement.Controls.Add(Me.tpVLAN)
        Me.TabControlManagement.Controls.Add(Me.tpProtocol)
        Me.TabControlManagement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlManagement.Location = New System.Drawing.Point(4, 5)
        Me.TabControlManagement.Name = "TabControlManagement"
        Me.TabControlManagement.SelectedIndex = 0
        Me.TabControlManagement.Size = New System.Drawing.Size(455, 397)
        Me.TabControlManagement.TabIndex = 9
        '
        'tpNetworkParams
        '
        Me.tpNetworkParams.Controls.Add(Me.pnlIpSite)
        Me.tpNetworkParams.Controls.Add(Me.grpTrapDestination)
        Me.tpNetworkParams.Location = New System.Drawing.Point(4, 22)
        Me.tpNetworkParams.Name = "tpNetworkParams"
        Me.tpNetworkParams.Size = New System.Drawing.Size(447, 371)
        Me.tpNetworkParams.TabIndex = 0
        Me.tpNetworkParams.Tag = "frmCnfgMilRTTxt_tpNetworkParams"
        Me.tpNetworkParams.Text = "Network Parameters"
        '
        'pnlIpSite
        '
        Me.pnlIpSite.ContextHelpID = "pnlIpSite"
        Me.pnlIpSite.Controls.Add(Me.lblSubnetMask)
        Me.pnlIpSite.Controls.Add(Me.lblIPAddress)
        Me.pnlIpSite.Controls.Add(Me.txtFirstIp)
        Me.pnlIpSite.Controls.Add(Me.txtFirstGateway)
        Me.pnlIpSite.Controls.Add(Me.txtFirstSubnetMask)
        Me.pnlIpSite.Controls.Add(Me.lblDefaultGateway)
        Me.pnlIpSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIpSite.Location = New System.Drawing.Point(0, 0)
        Me.pnlIpSite.Name = "pnlIpSite"
        Me.pnlIpSite.Size = New System.Drawing.Size(447, 122)
        Me.pnlIpSite.TabIndex = 7
        '
        'lblSubnetMask
        '
        Me.lblSubnetMask.AutoSize = True
        Me.lblSubnetMask.BackColor = System.Drawing.SystemColors.Control
        Me.lblSubnetMask.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSubnetMask.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubnetMask.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSubnetMask.Location = New System.Drawing.Point(16, 48)
        Me.lblSubnetMask.Name = "lblSubnetMask"
        Me.lblSubnetMask.Size = New System.Drawing.Size(73, 13)
        Me.lblSubnetMask.TabIndex = 9
        Me.lblSubnetMask.Tag = "frmCnfgMilRTTxt_lblSubnetMask"
        Me.lblSubnetMask.Text = "Subnet Mask:"
        '
        'lblIPAddress
        '
        Me.lblIPAddress.AutoSize = True
        Me.lblIPAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblIPAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblIPAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIPAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblIPAddress.Location = New System.Drawing.Point(16, 16)
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(61, 13)
        Me.lblIPAddress.TabIndex = 6
        Me.lblIPAddress.Tag = "frmLoginTxt_lblIP"
        Me.lblIPAddress.Text = "IP Address:"
        '
        'txtFirstIp
        '
        Me.txtFirstIp.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstIp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstIp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstIp.Location = New System.Drawing.Point(152, 16)
        Me.txtFirstIp.Name = "txtFirstIp"
        Me.txtFirstIp.Size = New System.Drawing.Size(129, 21)
        Me.txtFirstIp.SizeDefault = False
        Me.txtFirstIp.TabIndex = 7
        '
        'txtFirstGateway
        '
        Me.txtFirstGateway.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstGateway.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstGateway.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstGateway.Location = New System.Drawing.Point(152, 80)
        Me.txtFirstGateway.Name = "txtFirstGateway"
        Me.txtFirstGateway.Size = New System.Drawing.Size(129, 21)
        Me.txtFirstGateway.SizeDefault = False
        Me.txtFirstGateway.TabIndex = 10
        '
        'txtFirstSubnetMask
        '
        Me.txtFirstSubnetMask.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirstSubnetMask.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstSubnetMask.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstSubnetMask.Location = New System.Drawing.Point(152, 48)
        Me.txtFirstSubnetMask.Name = "txtFirstSubnetMask"
        Me.txtFirstSubnetMask.Size = New System.Drawing.Size(129, 21)
        Me.txtFirstSubnetMask.SizeDefault = False
        Me.txtFirstSubnetMask.TabIndex = 8
        '
        'lblDefaultGateway
        '
        Me.lblDefaultGateway.AutoSize = True
        Me.lblDefaultGateway.BackColor = System.Drawing.SystemColors.Control
        Me.lblDefaultGateway.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDefaultGateway.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDefaultGateway.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDefaultGateway.Location = New System.Drawing.Point(16, 80)
        Me.lblDefaultGateway.Name = "lblDefaultGateway"
        Me.lblDefaultGateway.Size = New System.Drawing.Size(89, 13)
        Me.lblDefaultGateway.TabIndex = 11
        Me.lblDefaultGateway.Tag = "frmCnfgMilRTTxt_lblDefaultGateway"
        Me.lblDefaultGateway.Text = "Default Gateway:"
        '
        'grpTrapDestination
        '
        Me.grpTrapDestination.BackColor = System.Drawing.SystemColors.Control
        Me.grpTrapDestination.Controls.Add(Me.btnRemove)
        Me.grpTrapDestination.Controls.Add(Me.btnEdit)
        Me.grpTrapDestination.Controls.Add(Me.pnlTrapDestination)
        Me.grpTrapDestination.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpTrapDestination.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTrapDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpTrapDestination.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpTrapDestination.Location = New System.Drawing.Point(0, 122)
        Me.grpTrapDestination.Name = "grpTrapDestination"
        Me.grpTrapDestination.Size = New System.Drawing.Size(447, 249)
        Me.grpTrapDestination.TabIndex = 6
        Me.grpTrapDestination.TabStop = False
        Me.grpTrapDestination.Tag = "genTrapDestination"
        Me.grpTrapDestination.Text = "Trap Destination"
        '
        'btnRemove
        '
        Me.btnRemove.Enabled = False
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRemove.Location = New System.Drawing.Point(337, 220)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(83, 24)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.Tag = "genTxtClear"
        Me.btnRemove.Text = "C&lear"
        '
        'btnEdit
        '
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnEdit.Location = New System.Drawing.Point(247, 220)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(83, 24)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Tag = "frmCnfgMilRTTxt_btnEdit"
        Me.btnEdit.Text = "Edi&t..."
        '
        'pnlTrapDestination
        '
        Me.pnlTrapDestination.ContextHelpID = "pnlTrapDestination"
        Me.pnlTrapDestination.Controls.Add(Me.lvwListeners)
        Me.pnlTrapDestination.Location = New System.Drawing.Point(4, 15)
        Me.pnlTrapDestination.Name = "pnlTrapDestination"
        Me.pnlTrapDestination.Size = New System.Drawing.Size(420, 199)
        Me.pnlTrapDestination.TabIndex = 3
        '
        'lvwListeners
        '
        Me.lvwListeners.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.lvwListeners.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwListeners.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwListeners.FullRowSelect = True
        Me.lvwListeners.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwListeners.HideSelection = False
        Me.lvwListeners.IsDirty = False
        Me.lvwListeners.LabelWrap = False
        Me.lvwListeners.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.eGet_Set
        Me.lvwListeners.Location = New System.Drawing.Point(0, 0)
        Me.lvwListeners.MultiSelect = False
        Me.lvwListeners.Name = "lvwListeners"
        Me.lvwListeners.Size = New System.Drawing.Size(420, 199)
        Me.lvwListeners.TabIndex = 0
        Me.lvwListeners.UseCompatibleStateImageBehavior = False
        Me.lvwListeners.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Tag = "frmCnfgMilRTTxt_ColumnHeader3"
        Me.ColumnHeader3.Text = "IP Address"
        Me.ColumnHeader3.Width = 235
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Tag = "frmCnfgMilRTTxt_ColumnHeader4"
        Me.ColumnHeader4.Text = "Port"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 160
        '
        'tpVLAN
        '
        Me.tpVLAN.Controls.Add(Me.pnlVlanSite)
        Me.tpVLAN.Location = New System.Drawing.Point(4, 22)
        Me.tpVLAN.Name = "tpVLAN"
        Me.tpVLAN.Size = New System.Drawing.Size(447, 371)
        Me.tpVLAN.TabIndex = 1
        Me.tpVLAN.Tag = "frmCnfgMilRTTxt_tpVLAN"
        Me.tpVLAN.Text = "VLAN"
        '
        'pnlVlanSite
        '
        Me.pnlVlanSite.ContextHelpID = "pnlVlanSite"
        Me.pnlVlanSite.Controls.Add(Me.grpVLAN)
        Me.pnlVlanSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlVlanSite.Location = New System.Drawing.Point(0, 0)
        Me.pnlVlanSite.Name = "pnlVlanSite"
        Me.pnlVlanSite.Size = New System.Drawing.Size(447, 148)
        Me.pnlVlanSite.TabIndex = 0
        '
        'grpVLAN
        '
        Me.grpVLAN.Controls.Add(Me.m_VLANEnabled)
        Me.grpVLAN.Controls.Add(Me.m_VLANPriority)
        Me.grpVLAN.Controls.Add(Me.lblVLANPriority)
        Me.grpVLAN.Controls.Add(Me.m_VLANId)
        Me.grpVLAN.Controls.Add(Me.lblVLANId)
        Me.grpVLAN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpVLAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpVLAN.Location = New System.Drawing.Point(16, 16)
        Me.grpVLAN.Name = "grpVLAN"
        Me.grpVLAN.Size = New System.Drawing.Size(188, 96)
        Me.grpVLAN.TabIndex = 11
        Me.grpVLAN.TabStop = False
        Me.grpVLAN.Tag = "genTxtEnabled"
        Me.grpVLAN.Text = "      Enabled"
        '
        'm_VLANEnabled
        '
        Me.m_VLANEnabled.ForeColor = System.Drawing.SystemColors.WindowText
        Me.m_VLANEnabled.IsReadOnly = False
        Me.m_VLANEnabled.Location = New System.Drawing.Point(8, -2)
        Me.m_VLANEnabled.Name = "m_VLANEnabled"
        Me.m_VLANEnabled.Size = New System.Drawing.Size(16, 21)
        Me.m_VLANEnabled.TabIndex = 9
        '
        'm_VLANPriority
        '
        Me.m_VLANPriority.FloatingDigits = 1
        Me.m_VLANPriority.Location = New System.Drawing.Point(101, 56)
        Me.m_VLANPriority.MaxLength = 1
        Me.m_VLANPriority.Name = "m_VLANPriority"
        Me.m_VLANPriority.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer
        Me.m_VLANPriority.Size = New System.Drawing.Size(64, 20)
        Me.m_VLANPriority.TabIndex = 8
        Me.m_VLANPriority.Text = "0"
        Me.m_VLANPriority.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.m_VLANPriority.Value = 0
        '
        'lblVLANPriority
        '
        Me.lblVLANPriority.AutoSize = True
        Me.lblVLANPriority.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVLANPriority.Location = New System.Drawing.Point(16, 56)
        Me.lblVLANPriority.Name = "lblVLANPriority"
        Me.lblVLANPriority.Size = New System.Drawing.Size(72, 13)
        Me.lblVLANPriority.TabIndex = 7
        Me.lblVLANPriority.Tag = "frmCnfgMilRTTxt_lblVLANPriority"
        Me.lblVLANPriority.Text = "VLAN Priority:"
        '
        'm_VLANId
        '
        Me.m_VLANId.FloatingDigits = 1
        Me.m_VLANId.Location = New System.Drawing.Point(101, 32)
        Me.m_VLANId.MaxLength = 4
        Me.m_VLANId.Name = "m_VLANId"
        Me.m_VLANId.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer
        Me.m_VLANId.Size = New System.Drawing.Size(64, 20)
        Me.m_VLANId.TabIndex = 6
        Me.m_VLANId.Text = "0"
        Me.m_VLANId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.m_VLANId.Value = 0
        '
        'lblVLANId
        '
        Me.lblVLANId.AutoSize = True
        Me.lblVLANId.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVLANId.Location = New System.Drawing.Point(16, 32)
        Me.lblVLANId.Name = "lblVLANId"
        Me.lblVLANId.Size = New System.Drawing.Size(52, 13)
        Me.lblVLANId.TabIndex = 5
        Me.lblVLANId.Tag = "frmCnfgMilRTTxt_lblVLANId"
        Me.lblVLANId.Text = "VLAN ID:"
        '
        'tpProtocol
        '
        Me.tpProtocol.BackColor = System.Drawing.SystemColors.Control
        Me.tpProtocol.Controls.Add(Me.pnlProtocolSite)
        Me.tpProtocol.Location = New System.Drawing.Point(4, 22)
        Me.tpProtocol.Name = "tpProtocol"
        Me.tpProtocol.Padding = New System.Windows.Forms.Padding(3)
        Me.tpProtocol.Size = New System.Drawing.Size(447, 371)
        Me.tpProtocol.TabIndex = 2
        Me.tpProtocol.Text = "Protocol"
        '
        'pnlProtocolSite
        '
        Me.pnlProtocolSite.ContextHelpID = "pnlProtocolSite"
        Me.pnlProtocolSite.Controls.Add(Me.rtxtRecomendation)
        Me.pnlProtocolSite.Controls.Add(Me.pnlProtocolModel)
        Me.pnlProtocolSite.Controls.Add(Me.chkWiSupport)
        Me.pnlProtocolSite.Controls.Add(Me.chkTelnetProtocol)
        Me.pnlProtocolSite.Controls.Add(Me.chkSnmpProtocol)
        Me.pnlProtocolSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProtocolSite.Location = New System.Drawing.Point(3, 3)
        Me.pnlProtocolSite.Name = "pnlProtocolSite"
        Me.pnlProtocolSite.Size = New System.Drawing.Size(441, 365)
        Me.pnlProtocolSite.TabIndex = 2
        '
        'rtxtRecomendation
        '
        Me.rtxtRecomendation.BackColor = System.Drawing.SystemColors.Control
        Me.rtxtRecomendation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtxtRecomendation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtxtRecomendation.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.rtxtRecomendation.Location = New System.Drawing.Point(15, 87)
        Me.rtxtRecomendation.Name = "rtxtRecomendation"
        Me.rtxtRecomendation.ReadOnly = True
        Me.rtxtRecomendation.Size = New System.Drawing.Size(323, 67)
        Me.rtxtRecomendation.TabIndex = 10
        Me.rtxtRecomendation.Text = "You are using secured SNMPv3 model." & Global.Microsoft.VisualBasic.ChrW(10) & "Security recommendations:" & Global.Microsoft.VisualBasic.ChrW(10) & "    •  Ch" & _
            "eck that you have changed the password" & Global.Microsoft.VisualBasic.ChrW(10) & "    •  Disable the Telnet and Web Interface protocols"
        '
        'pnlProtocolModel
        '
        Me.pnlProtocolModel.Controls.Add(Me.rbtnV1V3)
        Me.pnlProtocolModel.Controls.Add(Me.rbtnV3)
        Me.pnlProtocolModel.Controls.Add(Me.rbtnV1)
        Me.pnlProtocolModel.Location = New System.Drawing.Point(78, 10)
        Me.pnlProtocolModel.Name = "pnlProtocolModel"
        Me.pnlProtocolModel.Size = New System.Drawing.Size(176, 32)
        Me.pnlProtocolModel.TabIndex = 9
        '
        'rbtnV1V3
        '
        Me.rbtnV1V3.AutoSize = True
        Me.rbtnV1V3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtnV1V3.IsReadOnly = False
        Me.rbtnV1V3.Location = New System.Drawing.Point(91, 6)
        Me.rbtnV1V3.Name = "rbtnV1V3"
        Me.rbtnV1V3.Size = New System.Drawing.Size(75, 17)
        Me.rbtnV1V3.TabIndex = 11
        Me.rbtnV1V3.TabStop = True
        Me.rbtnV1V3.Text = "V1 and V3"
        Me.rbtnV1V3.UseVisualStyleBackColor = True
        '
        'rbtnV3
        '
        Me.rbtnV3.AutoSize = True
        Me.rbtnV3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtnV3.IsReadOnly = False
        Me.rbtnV3.Location = New System.Drawing.Point(47, 6)
        Me.rbtnV3.Name = "rbtnV3"
        Me.rbtnV3.Size = New System.Drawing.Size(38, 17)
        Me.rbtnV3.TabIndex = 10
        Me.rbtnV3.TabStop = True
        Me.rbtnV3.Text = "V3"
        Me.rbtnV3.UseVisualStyleBackColor = True
        '
        'rbtnV1
        '
        Me.rbtnV1.AutoSize = True
        Me.rbtnV1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rbtnV1.IsReadOnly = False
        Me.rbtnV1.Location = New System.Drawing.Point(3, 6)
        Me.rbtnV1.Name = "rbtnV1"
        Me.rbtnV1.Size = New System.Drawing.Size(38, 17)
        Me.rbtnV1.TabIndex = 9
        Me.rbtnV1.TabStop = True
        Me.rbtnV1.Text = "V1"
        Me.rbtnV1.UseVisualStyleBackColor = True
        '
        'chkWiSupport
        '
        Me.chkWiSupport.AutoSize = True
        Me.chkWiSupport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkWiSupport.IsReadOnly = False
        Me.chkWiSupport.Location = New System.Drawing.Point(15, 64)
        Me.chkWiSupport.Name = "chkWiSupport"
        Me.chkWiSupport.Size = New System.Drawing.Size(94, 17)
        Me.chkWiSupport.TabIndex = 4
        Me.chkWiSupport.Tag = "webInterface"
        Me.chkWiSupport.Text = "Web Interface"
        Me.chkWiSupport.UseVisualStyleBackColor = True
        '
        'chkTelnetProtocol
        '
        Me.chkTelnetProtocol.AutoSize = True
        Me.chkTelnetProtocol.Checked = True
        Me.chkTelnetProtocol.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTelnetProtocol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkTelnetProtocol.IsReadOnly = False
        Me.chkTelnetProtocol.Location = New System.Drawing.Point(15, 41)
        Me.chkTelnetProtocol.Name = "chkTelnetProtocol"
        Me.chkTelnetProtocol.Size = New System.Drawing.Size(56, 17)
        Me.chkTelnetProtocol.TabIndex = 3
        Me.chkTelnetProtocol.Text = "Telnet"
        Me.chkTelnetProtocol.UseVisualStyleBackColor = True
        '
        'chkSnmpProtocol
        '
        Me.chkSnmpProtocol.AutoSize = True
        Me.chkSnmpProtocol.Checked = True
        Me.chkSnmpProtocol.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSnmpProtocol.Enabled = False
        Me.chkSnmpProtocol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkSnmpProtocol.Location = New System.Drawing.Point(15, 18)
        Me.chkSnmpProtocol.Name = "chkSnmpProtocol"
        Me.chkSnmpProtocol.Size = New System.Drawing.Size(57, 17)
        Me.chkSnmpProtocol.TabIndex = 2
        Me.chkSnmpProtocol.Text = "SNMP"
        Me.chkSnmpProtocol.UseVisualStyleBackColor = True
        '
        'tpInventory
        '
        Me.tpInventory.BackColor = System.Drawing.SystemColors.Control
        Me.tpInventory.Controls.Add(Me.pnlInventory)
        Me.tpInventory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tpInventory.Location = New System.Drawing.Point(4, 9)
        Me.tpInventory.Name = "tpInventory"
        Me.tpInventory.Padding = New System.Windows.Forms.Padding(5, 8, 5, 5)
        Me.tpInventory.Size = New System.Drawing.Size(463, 406)
        Me.tpInventory.TabIndex = 7
        Me.tpInventory.Tag = "frmCnfgMilRTTxt_tpInventory"
        Me.tpInventory.Text = " Inventory"
        Me.tpInventory.UseVisualStyleBackColor = True
        Me.tpInventory.Visible = False
        '
        'pnlInventory
        '
        Me.pnlInventory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInventory.Location = New System.Drawing.Point(5, 8)
        Me.pnlInventory.Name = "pnlInventory"
        Me.pnlInventory.Size = New System.Drawing.Size(453, 242)
        Me.pnlInventory.TabIndex = 1
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Tag = "frmCnfgMilRTTxt_ColumnHeader1"
        Me.ColumnHeader1.Text = "Property"
        Me.ColumnHeader1.Width = 222
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = "frmCnfgMilRTTxt_ColumnHeader2"
        Me.ColumnHeader2.Text = "Value"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader2.Width = 312
        '
        'tabsSite
        '
        Me.tabsSite.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tabsSite.Controls.Add(Me.tpSystem)
        Me.tabsSite.Controls.Add(Me.tpAdvEthernet)
        Me.tabsSite.Controls.Add(Me.tpHubSiteSync)
        Me.tabsSite.Controls.Add(Me.tpAdvExtAlarms)
        Me.tabsSite.Controls.Add(Me.tpAirInterface)
        Me.tabsSite.Controls.Add(Me.tpInventory)
        Me.tabsSite.Controls.Add(Me.tpDTClock)
        Me.tabsSite.Controls.Add(Me.tpManagement)
        Me.tabsSite.Controls.Add(Me.tpSecurity)
        Me.tabsSite.Controls.Add(Me.tpAdvanced)
        Me.tabsSite.Controls.Add(Me.tpAdvOperations)
        Me.tabsSite.Controls.Add(Me.tpNotSupported)
        Me.tabsSite.Controls.Add(Me.tpTxPowerAntenna)
        Me.tabsSite.Controls.Add(Me.tpAdvServices)
        Me.tabsSite.Controls.Add(Me.tpAdvRadar)
        Me.tabsSite.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabsSite.ForeColor = System.Drawing.SystemColors.Control
        Me.tabsSite.ItemSize = New System.Drawing.Size(1, 5)
        Me.tabsSite.Location = New System.Drawing.Point(156, 60)
        Me.tabsSite.Name = "tabsSite"
        Me.tabsSite.Padding = New System.Drawing.Point(0, 0)
        Me.tabsSite.SelectedIndex = 0
        Me.tabsSite.Size = New System.Drawing.Size(471, 419)
        Me.tabsSite.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabsSite.TabIndex = 1
        Me.tabsSite.TabStop = False
        '
        'tpAdvEthernet
        '
        Me.tpAdvEthernet.Controls.Add(Me.resetOduCrcErrorsBtn)
        Me.tpAdvEthernet.Controls.Add(Me.syncLossThreshold)
        Me.tpAdvEthernet.Controls.Add(Me.pnlMIR)
        Me.tpAdvEthernet.Controls.Add(Me.pnlConnections)
        Me.tpAdvEthernet.Controls.Add(Me.pnlODUMode)
        Me.tpAdvEthernet.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvEthernet.Name = "tpAdvEthernet"
        Me.tpAdvEthernet.Padding = New System.Windows.Forms.Padding(5, 6, 5, 5)
        Me.tpAdvEthernet.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvEthernet.TabIndex = 2
        Me.tpAdvEthernet.Tag = "frmCnfgMilRTTxt_tpAdvEthernet"
        Me.tpAdvEthernet.Text = "Ethernet"
        Me.tpAdvEthernet.UseVisualStyleBackColor = True
        '
        'resetOduCrcErrorsBtn
        '
        Me.resetOduCrcErrorsBtn.ForeColor = System.Drawing.Color.Black
        Me.resetOduCrcErrorsBtn.Location = New System.Drawing.Point(151, 371)
        Me.resetOduCrcErrorsBtn.Name = "resetOduCrcErrorsBtn"
        Me.resetOduCrcErrorsBtn.Size = New System.Drawing.Size(140, 23)
        Me.resetOduCrcErrorsBtn.TabIndex = 21
        Me.resetOduCrcErrorsBtn.Text = "Reset ODU CRC Errors..."
        Me.resetOduCrcErrorsBtn.UseVisualStyleBackColor = True
        '
        'syncLossThreshold
        '
        Me.syncLossThreshold.ForeColor = System.Drawing.Color.Black
        Me.syncLossThreshold.Location = New System.Drawing.Point(5, 371)
        Me.syncLossThreshold.Name = "syncLossThreshold"
        Me.syncLossThreshold.Size = New System.Drawing.Size(140, 23)
        Me.syncLossThreshold.TabIndex = 20
        Me.syncLossThreshold.Text = "Sync Loss Threshold..."
        Me.syncLossThreshold.UseVisualStyleBackColor = True
        '
        'pnlMIR
        '
        Me.pnlMIR.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMIR.ContextHelpID = "pnlMIR"
        Me.pnlMIR.Controls.Add(Me.grpMIR)
        Me.pnlMIR.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMIR.Location = New System.Drawing.Point(5, 311)
        Me.pnlMIR.Name = "pnlMIR"
        Me.pnlMIR.Size = New System.Drawing.Size(453, 55)
        Me.pnlMIR.TabIndex = 2
        '
        'grpMIR
        '
        Me.grpMIR.Controls.Add(Me.udSpecificMIR)
        Me.grpMIR.Controls.Add(Me.cbxMIR)
        Me.grpMIR.Controls.Add(Me.lblMIRTitle)
        Me.grpMIR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMIR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMIR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpMIR.Location = New System.Drawing.Point(0, 0)
        Me.grpMIR.Name = "grpMIR"
        Me.grpMIR.Size = New System.Drawing.Size(453, 55)
        Me.grpMIR.TabIndex = 0
        Me.grpMIR.TabStop = False
        Me.grpMIR.Tag = "frmCnfgMilRTTxt_grpMIR"
        Me.grpMIR.Text = "Information Rate"
        '
        'udSpecificMIR
        '
        Me.udSpecificMIR.Increment = New Decimal(New Integer() {8, 0, 0, 0})
        Me.udSpecificMIR.Location = New System.Drawing.Point(292, 21)
        Me.udSpecificMIR.Maximum = New Decimal(New Integer() {32768, 0, 0, 0})
        Me.udSpecificMIR.Minimum = New Decimal(New Integer() {64, 0, 0, 0})
        Me.udSpecificMIR.Name = "udSpecificMIR"
        Me.udSpecificMIR.Size = New System.Drawing.Size(87, 20)
        Me.udSpecificMIR.TabIndex = 18
        Me.udSpecificMIR.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSpecificMIR.Value = New Decimal(New Integer() {64, 0, 0, 0})
        Me.udSpecificMIR.Visible = False
        '
        'cbxMIR
        '
        Me.cbxMIR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMIR.IsReadOnly = False
        Me.cbxMIR.Location = New System.Drawing.Point(164, 21)
        Me.cbxMIR.MaxDropDownItems = 10
        Me.cbxMIR.Name = "cbxMIR"
        Me.cbxMIR.Size = New System.Drawing.Size(127, 21)
        Me.cbxMIR.TabIndex = 17
        Me.cbxMIR.Text = Nothing
        '
        'lblMIRTitle
        '
        Me.lblMIRTitle.AutoSize = True
        Me.lblMIRTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMIRTitle.Location = New System.Drawing.Point(18, 23)
        Me.lblMIRTitle.Name = "lblMIRTitle"
        Me.lblMIRTitle.Size = New System.Drawing.Size(87, 13)
        Me.lblMIRTitle.TabIndex = 4
        Me.lblMIRTitle.Tag = "frmCnfgMilRTTxt_lblMIRTitle"
        Me.lblMIRTitle.Text = "Maximum [Kbps]:"
        '
        'pnlConnections
        '
        Me.pnlConnections.ContextHelpID = "pnlConnections"
        Me.pnlConnections.Controls.Add(Me.grpConnections)
        Me.pnlConnections.Controls.Add(Me.grpVlanConfiguration)
        Me.pnlConnections.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlConnections.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pnlConnections.Location = New System.Drawing.Point(5, 76)
        Me.pnlConnections.Name = "pnlConnections"
        Me.pnlConnections.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.pnlConnections.Size = New System.Drawing.Size(453, 235)
        Me.pnlConnections.TabIndex = 1
        '
        'grpConnections
        '
        Me.grpConnections.ContextHelpID = "grpConnections"
        Me.grpConnections.Controls.Add(Me.sfpCrcPanel)
        Me.grpConnections.Controls.Add(Me.lan2CrcPanel)
        Me.grpConnections.Controls.Add(Me.lan1CrcPanel)
        Me.grpConnections.Controls.Add(Me.OduCrcPanel)
        Me.grpConnections.Controls.Add(Me.btnPortConnections)
        Me.grpConnections.Controls.Add(Me.lblPortSfp)
        Me.grpConnections.Controls.Add(Me.cbxDesiredPortSFP)
        Me.grpConnections.Controls.Add(Me.lblOperatingPortSFP)
        Me.grpConnections.Controls.Add(Me.cbxFMPortSFP)
        Me.grpConnections.Controls.Add(Me.btnVLANConfiguration)
        Me.grpConnections.Controls.Add(Me.lblRthPL1)
        Me.grpConnections.Controls.Add(Me.lblPort1)
        Me.grpConnections.Controls.Add(Me.lblPort2)
        Me.grpConnections.Controls.Add(Me.cbxDesiredPort1)
        Me.grpConnections.Controls.Add(Me.cbxDesiredPort2)
        Me.grpConnections.Controls.Add(Me.lblOperatingPort1)
        Me.grpConnections.Controls.Add(Me.lblOperatingPort2)
        Me.grpConnections.Controls.Add(Me.cbxFMPort3)
        Me.grpConnections.Controls.Add(Me.lblPort3)
        Me.grpConnections.Controls.Add(Me.cbxDesiredPort3)
        Me.grpConnections.Controls.Add(Me.lblOperatingPort3)
        Me.grpConnections.Controls.Add(Me.lblRthPL4)
        Me.grpConnections.Controls.Add(Me.cbxFMPort1)
        Me.grpConnections.Controls.Add(Me.cbxFMPort2)
        Me.grpConnections.Controls.Add(Me.lblRthPL2)
        Me.grpConnections.Controls.Add(Me.lblRthPL3)
        Me.grpConnections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpConnections.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpConnections.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpConnections.Location = New System.Drawing.Point(0, 4)
        Me.grpConnections.Name = "grpConnections"
        Me.grpConnections.Size = New System.Drawing.Size(453, 166)
        Me.grpConnections.TabIndex = 0
        Me.grpConnections.TabStop = False
        Me.grpConnections.Tag = "frmCnfgMilRTTxt_grpConnections"
        Me.grpConnections.Text = "Ethernet Ports Configuration"
        '
        'sfpCrcPanel
        '
        Me.sfpCrcPanel.Location = New System.Drawing.Point(45, 117)
        Me.sfpCrcPanel.Name = "sfpCrcPanel"
        Me.sfpCrcPanel.Size = New System.Drawing.Size(18, 21)
        Me.sfpCrcPanel.TabIndex = 123
        Me.sfpCrcPanel.Visible = False
        '
        'lan2CrcPanel
        '
        Me.lan2CrcPanel.Location = New System.Drawing.Point(45, 93)
        Me.lan2CrcPanel.Name = "lan2CrcPanel"
        Me.lan2CrcPanel.Size = New System.Drawing.Size(18, 21)
        Me.lan2CrcPanel.TabIndex = 123
        Me.lan2CrcPanel.Visible = False
        '
        'lan1CrcPanel
        '
        Me.lan1CrcPanel.Location = New System.Drawing.Point(45, 66)
        Me.lan1CrcPanel.Name = "lan1CrcPanel"
        Me.lan1CrcPanel.Size = New System.Drawing.Size(18, 21)
        Me.lan1CrcPanel.TabIndex = 122
        Me.lan1CrcPanel.Visible = False
        '
        'OduCrcPanel
        '
        Me.OduCrcPanel.Location = New System.Drawing.Point(45, 42)
        Me.OduCrcPanel.Name = "OduCrcPanel"
        Me.OduCrcPanel.Size = New System.Drawing.Size(18, 21)
        Me.OduCrcPanel.TabIndex = 121
        Me.OduCrcPanel.Visible = False
        '
        'btnPortConnections
        '
        Me.btnPortConnections.Enabled = False
        Me.btnPortConnections.Location = New System.Drawing.Point(105, 139)
        Me.btnPortConnections.Margin = New System.Windows.Forms.Padding(5)
        Me.btnPortConnections.Name = "btnPortConnections"
        Me.btnPortConnections.Size = New System.Drawing.Size(208, 24)
        Me.btnPortConnections.TabIndex = 120
        Me.btnPortConnections.Tag = "frmSitePortConnectionsButtonText"
        Me.btnPortConnections.Text = "Port Connections..."
        Me.btnPortConnections.UseVisualStyleBackColor = True
        '
        'lblPortSfp
        '
        Me.lblPortSfp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPortSfp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPortSfp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPortSfp.Location = New System.Drawing.Point(7, 116)
        Me.lblPortSfp.Name = "lblPortSfp"
        Me.lblPortSfp.Size = New System.Drawing.Size(61, 21)
        Me.lblPortSfp.TabIndex = 116
        Me.lblPortSfp.Tag = "frmCnfgMilRTTxt_lblPortSFP"
        Me.lblPortSfp.Text = "SFP"
        Me.lblPortSfp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxDesiredPortSFP
        '
        Me.cbxDesiredPortSFP.BackColor = System.Drawing.SystemColors.Window
        Me.cbxDesiredPortSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDesiredPortSFP.IsReadOnly = False
        Me.cbxDesiredPortSFP.Location = New System.Drawing.Point(184, 116)
        Me.cbxDesiredPortSFP.Name = "cbxDesiredPortSFP"
        Me.cbxDesiredPortSFP.Size = New System.Drawing.Size(127, 21)
        Me.cbxDesiredPortSFP.TabIndex = 118
        Me.cbxDesiredPortSFP.Text = Nothing
        '
        'lblOperatingPortSFP
        '
        Me.lblOperatingPortSFP.BackColor = System.Drawing.SystemColors.Control
        Me.lblOperatingPortSFP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOperatingPortSFP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOperatingPortSFP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOperatingPortSFP.Location = New System.Drawing.Point(69, 116)
        Me.lblOperatingPortSFP.Name = "lblOperatingPortSFP"
        Me.lblOperatingPortSFP.Size = New System.Drawing.Size(114, 21)
        Me.lblOperatingPortSFP.TabIndex = 117
        Me.lblOperatingPortSFP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxFMPortSFP
        '
        Me.cbxFMPortSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFMPortSFP.IsReadOnly = False
        Me.cbxFMPortSFP.Location = New System.Drawing.Point(312, 116)
        Me.cbxFMPortSFP.Name = "cbxFMPortSFP"
        Me.cbxFMPortSFP.Size = New System.Drawing.Size(135, 21)
        Me.cbxFMPortSFP.TabIndex = 119
        Me.cbxFMPortSFP.Text = Nothing
        '
        'btnVLANConfiguration
        '
        Me.btnVLANConfiguration.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnVLANConfiguration.BackColor = System.Drawing.SystemColors.Control
        Me.btnVLANConfiguration.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnVLANConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnVLANConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnVLANConfiguration.Location = New System.Drawing.Point(16, 144)
        Me.btnVLANConfiguration.Name = "btnVLANConfiguration"
        Me.btnVLANConfiguration.Size = New System.Drawing.Size(194, 24)
        Me.btnVLANConfiguration.TabIndex = 115
        Me.btnVLANConfiguration.Tag = "frmSiteVLANButtonText"
        Me.btnVLANConfiguration.Text = "&VLAN Configuration ..."
        Me.btnVLANConfiguration.UseVisualStyleBackColor = False
        Me.btnVLANConfiguration.Visible = False
        '
        'lblRthPL1
        '
        Me.lblRthPL1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblRthPL1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRthPL1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblRthPL1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblRthPL1.Location = New System.Drawing.Point(5, 19)
        Me.lblRthPL1.Name = "lblRthPL1"
        Me.lblRthPL1.Size = New System.Drawing.Size(63, 19)
        Me.lblRthPL1.TabIndex = 18
        Me.lblRthPL1.Tag = "frmCnfgMilRTTxt_lblEAIPorts"
        Me.lblRthPL1.Text = "Port"
        Me.lblRthPL1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPort1
        '
        Me.lblPort1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPort1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPort1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPort1.Location = New System.Drawing.Point(7, 67)
        Me.lblPort1.Name = "lblPort1"
        Me.lblPort1.Size = New System.Drawing.Size(61, 21)
        Me.lblPort1.TabIndex = 9
        Me.lblPort1.Tag = "frmCnfgMilRTTxt_lblPort1"
        Me.lblPort1.Text = "LAN 1"
        Me.lblPort1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPort2
        '
        Me.lblPort2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPort2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPort2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPort2.Location = New System.Drawing.Point(7, 92)
        Me.lblPort2.Name = "lblPort2"
        Me.lblPort2.Size = New System.Drawing.Size(61, 21)
        Me.lblPort2.TabIndex = 13
        Me.lblPort2.Tag = "frmCnfgMilRTTxt_lblPort2"
        Me.lblPort2.Text = "LAN 2"
        Me.lblPort2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxDesiredPort1
        '
        Me.cbxDesiredPort1.BackColor = System.Drawing.SystemColors.Window
        Me.cbxDesiredPort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDesiredPort1.IsReadOnly = False
        Me.cbxDesiredPort1.Location = New System.Drawing.Point(184, 67)
        Me.cbxDesiredPort1.Name = "cbxDesiredPort1"
        Me.cbxDesiredPort1.Size = New System.Drawing.Size(127, 21)
        Me.cbxDesiredPort1.TabIndex = 11
        Me.cbxDesiredPort1.Text = Nothing
        '
        'cbxDesiredPort2
        '
        Me.cbxDesiredPort2.BackColor = System.Drawing.SystemColors.Window
        Me.cbxDesiredPort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDesiredPort2.IsReadOnly = False
        Me.cbxDesiredPort2.Location = New System.Drawing.Point(184, 92)
        Me.cbxDesiredPort2.Name = "cbxDesiredPort2"
        Me.cbxDesiredPort2.Size = New System.Drawing.Size(127, 21)
        Me.cbxDesiredPort2.TabIndex = 15
        Me.cbxDesiredPort2.Text = Nothing
        '
        'lblOperatingPort1
        '
        Me.lblOperatingPort1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOperatingPort1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOperatingPort1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOperatingPort1.Location = New System.Drawing.Point(69, 67)
        Me.lblOperatingPort1.Name = "lblOperatingPort1"
        Me.lblOperatingPort1.Size = New System.Drawing.Size(114, 21)
        Me.lblOperatingPort1.TabIndex = 10
        Me.lblOperatingPort1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOperatingPort2
        '
        Me.lblOperatingPort2.BackColor = System.Drawing.SystemColors.Control
        Me.lblOperatingPort2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOperatingPort2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOperatingPort2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOperatingPort2.Location = New System.Drawing.Point(69, 92)
        Me.lblOperatingPort2.Name = "lblOperatingPort2"
        Me.lblOperatingPort2.Size = New System.Drawing.Size(114, 21)
        Me.lblOperatingPort2.TabIndex = 14
        Me.lblOperatingPort2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxFMPort3
        '
        Me.cbxFMPort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFMPort3.IsReadOnly = False
        Me.cbxFMPort3.Location = New System.Drawing.Point(312, 42)
        Me.cbxFMPort3.Name = "cbxFMPort3"
        Me.cbxFMPort3.Size = New System.Drawing.Size(135, 21)
        Me.cbxFMPort3.TabIndex = 8
        Me.cbxFMPort3.Text = Nothing
        '
        'lblPort3
        '
        Me.lblPort3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPort3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPort3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblPort3.Location = New System.Drawing.Point(8, 42)
        Me.lblPort3.Name = "lblPort3"
        Me.lblPort3.Size = New System.Drawing.Size(61, 21)
        Me.lblPort3.TabIndex = 5
        Me.lblPort3.Tag = "frmCnfgMilRTTxt_lblPort3"
        Me.lblPort3.Text = "ODU"
        Me.lblPort3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxDesiredPort3
        '
        Me.cbxDesiredPort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDesiredPort3.IsReadOnly = False
        Me.cbxDesiredPort3.Location = New System.Drawing.Point(184, 42)
        Me.cbxDesiredPort3.Name = "cbxDesiredPort3"
        Me.cbxDesiredPort3.Size = New System.Drawing.Size(127, 21)
        Me.cbxDesiredPort3.TabIndex = 7
        Me.cbxDesiredPort3.Text = Nothing
        '
        'lblOperatingPort3
        '
        Me.lblOperatingPort3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOperatingPort3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblOperatingPort3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblOperatingPort3.Location = New System.Drawing.Point(69, 42)
        Me.lblOperatingPort3.Name = "lblOperatingPort3"
        Me.lblOperatingPort3.Size = New System.Drawing.Size(114, 21)
        Me.lblOperatingPort3.TabIndex = 6
        Me.lblOperatingPort3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRthPL4
        '
        Me.lblRthPL4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblRthPL4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRthPL4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblRthPL4.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblRthPL4.Location = New System.Drawing.Point(312, 19)
        Me.lblRthPL4.Name = "lblRthPL4"
        Me.lblRthPL4.Size = New System.Drawing.Size(135, 19)
        Me.lblRthPL4.TabIndex = 4
        Me.lblRthPL4.Tag = "frmCnfgMilRTTxt_lblRthPL4"
        Me.lblRthPL4.Text = "Radio Link Failure Action"
        Me.lblRthPL4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxFMPort1
        '
        Me.cbxFMPort1.BackColor = System.Drawing.SystemColors.Window
        Me.cbxFMPort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFMPort1.IsReadOnly = False
        Me.cbxFMPort1.Location = New System.Drawing.Point(312, 67)
        Me.cbxFMPort1.Name = "cbxFMPort1"
        Me.cbxFMPort1.Size = New System.Drawing.Size(135, 21)
        Me.cbxFMPort1.TabIndex = 12
        Me.cbxFMPort1.Text = Nothing
        '
        'cbxFMPort2
        '
        Me.cbxFMPort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFMPort2.IsReadOnly = False
        Me.cbxFMPort2.Location = New System.Drawing.Point(312, 92)
        Me.cbxFMPort2.Name = "cbxFMPort2"
        Me.cbxFMPort2.Size = New System.Drawing.Size(135, 21)
        Me.cbxFMPort2.TabIndex = 16
        Me.cbxFMPort2.Text = Nothing
        '
        'lblRthPL2
        '
        Me.lblRthPL2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblRthPL2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRthPL2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblRthPL2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblRthPL2.Location = New System.Drawing.Point(69, 19)
        Me.lblRthPL2.Name = "lblRthPL2"
        Me.lblRthPL2.Size = New System.Drawing.Size(114, 19)
        Me.lblRthPL2.TabIndex = 2
        Me.lblRthPL2.Tag = "LinkWizTxt_lblTMCCActualTitle"
        Me.lblRthPL2.Text = "Current"
        Me.lblRthPL2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRthPL3
        '
        Me.lblRthPL3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblRthPL3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRthPL3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblRthPL3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblRthPL3.Location = New System.Drawing.Point(184, 19)
        Me.lblRthPL3.Name = "lblRthPL3"
        Me.lblRthPL3.Size = New System.Drawing.Size(127, 19)
        Me.lblRthPL3.TabIndex = 3
        Me.lblRthPL3.Tag = "LinkWizTxt_lblTMCCDesiredTitle"
        Me.lblRthPL3.Text = "Mode"
        Me.lblRthPL3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpVlanConfiguration
        '
        Me.grpVlanConfiguration.BackColor = System.Drawing.SystemColors.Control
        Me.grpVlanConfiguration.ContextHelpID = "grpVlanConfiguration"
        Me.grpVlanConfiguration.Controls.Add(Me.pnlVlanNotification)
        Me.grpVlanConfiguration.Controls.Add(Me.btnDisableVlan)
        Me.grpVlanConfiguration.Controls.Add(Me.btnOduVLANConfiguration)
        Me.grpVlanConfiguration.Controls.Add(Me.btnIduVLANConfiguration)
        Me.grpVlanConfiguration.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpVlanConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpVlanConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpVlanConfiguration.Location = New System.Drawing.Point(0, 170)
        Me.grpVlanConfiguration.Name = "grpVlanConfiguration"
        Me.grpVlanConfiguration.Size = New System.Drawing.Size(453, 65)
        Me.grpVlanConfiguration.TabIndex = 2
        Me.grpVlanConfiguration.TabStop = False
        Me.grpVlanConfiguration.Text = "Vlan Configuration"
        '
        'pnlVlanNotification
        '
        Me.pnlVlanNotification.Location = New System.Drawing.Point(228, 25)
        Me.pnlVlanNotification.Name = "pnlVlanNotification"
        Me.pnlVlanNotification.Size = New System.Drawing.Size(24, 24)
        Me.pnlVlanNotification.TabIndex = 118
        '
        'btnDisableVlan
        '
        Me.btnDisableVlan.BackColor = System.Drawing.SystemColors.Control
        Me.btnDisableVlan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDisableVlan.Location = New System.Drawing.Point(338, 25)
        Me.btnDisableVlan.Name = "btnDisableVlan"
        Me.btnDisableVlan.Size = New System.Drawing.Size(88, 23)
        Me.btnDisableVlan.TabIndex = 117
        Me.btnDisableVlan.Tag = "frmSiteDisableVlanButtonText"
        Me.btnDisableVlan.Text = "Disable VLAN"
        Me.btnDisableVlan.UseVisualStyleBackColor = True
        '
        'btnOduVLANConfiguration
        '
        Me.btnOduVLANConfiguration.BackColor = System.Drawing.SystemColors.Control
        Me.btnOduVLANConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOduVLANConfiguration.Location = New System.Drawing.Point(122, 24)
        Me.btnOduVLANConfiguration.Name = "btnOduVLANConfiguration"
        Me.btnOduVLANConfiguration.Size = New System.Drawing.Size(100, 24)
        Me.btnOduVLANConfiguration.TabIndex = 116
        Me.btnOduVLANConfiguration.Tag = "frmSiteODUVLANButtonText"
        Me.btnOduVLANConfiguration.Text = "ODU VLAN ..."
        Me.btnOduVLANConfiguration.UseVisualStyleBackColor = True
        '
        'btnIduVLANConfiguration
        '
        Me.btnIduVLANConfiguration.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnIduVLANConfiguration.BackColor = System.Drawing.SystemColors.Control
        Me.btnIduVLANConfiguration.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnIduVLANConfiguration.Enabled = False
        Me.btnIduVLANConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnIduVLANConfiguration.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnIduVLANConfiguration.Location = New System.Drawing.Point(16, 24)
        Me.btnIduVLANConfiguration.Name = "btnIduVLANConfiguration"
        Me.btnIduVLANConfiguration.Size = New System.Drawing.Size(100, 24)
        Me.btnIduVLANConfiguration.TabIndex = 115
        Me.btnIduVLANConfiguration.Tag = "frmSiteIDUVLANButtonText"
        Me.btnIduVLANConfiguration.Text = "IDU VLAN ..."
        Me.btnIduVLANConfiguration.UseVisualStyleBackColor = False
        '
        'pnlODUMode
        '
        Me.pnlODUMode.BackColor = System.Drawing.SystemColors.Control
        Me.pnlODUMode.ContextHelpID = "pnlODUMode"
        Me.pnlODUMode.Controls.Add(Me.grpBridge)
        Me.pnlODUMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlODUMode.ForeColor = System.Drawing.SystemColors.Control
        Me.pnlODUMode.Location = New System.Drawing.Point(5, 6)
        Me.pnlODUMode.Name = "pnlODUMode"
        Me.pnlODUMode.Size = New System.Drawing.Size(453, 70)
        Me.pnlODUMode.TabIndex = 0
        '
        'grpBridge
        '
        Me.grpBridge.Controls.Add(Me.txtAging)
        Me.grpBridge.Controls.Add(Me.optODUModeHub)
        Me.grpBridge.Controls.Add(Me.Label14)
        Me.grpBridge.Controls.Add(Me.Label15)
        Me.grpBridge.Controls.Add(Me.optODUModeBridge)
        Me.grpBridge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpBridge.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpBridge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpBridge.Location = New System.Drawing.Point(0, 0)
        Me.grpBridge.Name = "grpBridge"
        Me.grpBridge.Size = New System.Drawing.Size(453, 70)
        Me.grpBridge.TabIndex = 0
        Me.grpBridge.TabStop = False
        Me.grpBridge.Tag = "frmCnfgMilRTTxt_grpBridge"
        Me.grpBridge.Text = "Bridge Configuration"
        '
        'txtAging
        '
        Me.txtAging.FloatingDigits = 1
        Me.txtAging.Location = New System.Drawing.Point(162, 43)
        Me.txtAging.MaxLength = 7
        Me.txtAging.Name = "txtAging"
        Me.txtAging.Size = New System.Drawing.Size(149, 20)
        Me.txtAging.TabIndex = 4
        Me.txtAging.Text = "0"
        Me.txtAging.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAging.Value = 0
        '
        'optODUModeHub
        '
        Me.optODUModeHub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optODUModeHub.IsReadOnly = False
        Me.optODUModeHub.Location = New System.Drawing.Point(162, 18)
        Me.optODUModeHub.Name = "optODUModeHub"
        Me.optODUModeHub.Size = New System.Drawing.Size(53, 20)
        Me.optODUModeHub.TabIndex = 1
        Me.optODUModeHub.Tag = "frmCnfgMilRTTxt_optODUModeHub"
        Me.optODUModeHub.Text = "Hub"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(18, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Tag = "frmCnfgMilRTTxt_lblOduHubMode"
        Me.Label14.Text = "ODU Mode:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(18, 45)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 13)
        Me.Label15.TabIndex = 3
        Me.Label15.Tag = "frmCnfgMilRTTxt_lblAgingTime"
        Me.Label15.Text = "IDU Aging Time [sec]:"
        '
        'optODUModeBridge
        '
        Me.optODUModeBridge.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optODUModeBridge.IsReadOnly = False
        Me.optODUModeBridge.Location = New System.Drawing.Point(256, 18)
        Me.optODUModeBridge.Name = "optODUModeBridge"
        Me.optODUModeBridge.Size = New System.Drawing.Size(57, 20)
        Me.optODUModeBridge.TabIndex = 2
        Me.optODUModeBridge.Tag = "frmCnfgMilRTTxt_optODUModeBridge"
        Me.optODUModeBridge.Text = "Bridge"
        '
        'tpHubSiteSync
        '
        Me.tpHubSiteSync.Controls.Add(Me.hssSiteTabItemControl)
        Me.tpHubSiteSync.Location = New System.Drawing.Point(4, 9)
        Me.tpHubSiteSync.Name = "tpHubSiteSync"
        Me.tpHubSiteSync.Padding = New System.Windows.Forms.Padding(5)
        Me.tpHubSiteSync.Size = New System.Drawing.Size(463, 406)
        Me.tpHubSiteSync.TabIndex = 10
        Me.tpHubSiteSync.Tag = "frmHSSConfigurationTitle"
        Me.tpHubSiteSync.Text = "Hub Site Synchronization"
        Me.tpHubSiteSync.UseVisualStyleBackColor = True
        '
        'hssSiteTabItemControl
        '
        Me.hssSiteTabItemControl.Location = New System.Drawing.Point(0, 0)
        Me.hssSiteTabItemControl.Name = "hssSiteTabItemControl"
        Me.hssSiteTabItemControl.Size = New System.Drawing.Size(463, 406)
        Me.hssSiteTabItemControl.TabIndex = 24
        '
        'tpAdvExtAlarms
        '
        Me.tpAdvExtAlarms.Controls.Add(Me.pnlEAI)
        Me.tpAdvExtAlarms.Controls.Add(Me.Label2)
        Me.tpAdvExtAlarms.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvExtAlarms.Name = "tpAdvExtAlarms"
        Me.tpAdvExtAlarms.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvExtAlarms.TabIndex = 8
        Me.tpAdvExtAlarms.Tag = "frmCnfgMilRTTxt_tpAdvExtAlarms"
        Me.tpAdvExtAlarms.Text = "External Alarms"
        Me.tpAdvExtAlarms.UseVisualStyleBackColor = True
        '
        'pnlEAI
        '
        Me.pnlEAI.BackColor = System.Drawing.SystemColors.Control
        Me.pnlEAI.ContextHelpID = "pnlEAI"
        Me.pnlEAI.Controls.Add(Me.grpEAI)
        Me.pnlEAI.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlEAI.Location = New System.Drawing.Point(0, 0)
        Me.pnlEAI.Name = "pnlEAI"
        Me.pnlEAI.Padding = New System.Windows.Forms.Padding(4, 5, 4, 4)
        Me.pnlEAI.Size = New System.Drawing.Size(463, 159)
        Me.pnlEAI.TabIndex = 0
        '
        'grpEAI
        '
        Me.grpEAI.Controls.Add(Me.cmbEAIInput3Mode)
        Me.grpEAI.Controls.Add(Me.cmbEAIInput4Mode)
        Me.grpEAI.Controls.Add(Me.lblEAI3CurrentStatus)
        Me.grpEAI.Controls.Add(Me.lblEAI4CurrentStatus)
        Me.grpEAI.Controls.Add(Me.txtEAIInput4Text)
        Me.grpEAI.Controls.Add(Me.txtEAIInput3Text)
        Me.grpEAI.Controls.Add(Me.lblEAIInput3)
        Me.grpEAI.Controls.Add(Me.lblEAIInput4)
        Me.grpEAI.Controls.Add(Me.cmbEAIInput1Mode)
        Me.grpEAI.Controls.Add(Me.cmbEAIInput2Mode)
        Me.grpEAI.Controls.Add(Me.lblEAICurrentState)
        Me.grpEAI.Controls.Add(Me.lblEAI1CurrentStatus)
        Me.grpEAI.Controls.Add(Me.lblEAI2CurrentStatus)
        Me.grpEAI.Controls.Add(Me.txtEAIInput2Text)
        Me.grpEAI.Controls.Add(Me.txtEAIInput1Text)
        Me.grpEAI.Controls.Add(Me.lblEAIText)
        Me.grpEAI.Controls.Add(Me.lblEAIPorts)
        Me.grpEAI.Controls.Add(Me.lblEAIMode)
        Me.grpEAI.Controls.Add(Me.lblEAIInput1)
        Me.grpEAI.Controls.Add(Me.lblEAIInput2)
        Me.grpEAI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpEAI.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpEAI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpEAI.Location = New System.Drawing.Point(4, 5)
        Me.grpEAI.Name = "grpEAI"
        Me.grpEAI.Size = New System.Drawing.Size(455, 150)
        Me.grpEAI.TabIndex = 0
        Me.grpEAI.TabStop = False
        Me.grpEAI.Tag = "frmCnfgMilRTTxt_grpEAI"
        Me.grpEAI.Text = "External Alarm Inputs"
        '
        'cmbEAIInput3Mode
        '
        Me.cmbEAIInput3Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEAIInput3Mode.IsReadOnly = False
        Me.cmbEAIInput3Mode.Location = New System.Drawing.Point(110, 94)
        Me.cmbEAIInput3Mode.Name = "cmbEAIInput3Mode"
        Me.cmbEAIInput3Mode.Size = New System.Drawing.Size(105, 21)
        Me.cmbEAIInput3Mode.TabIndex = 15
        Me.cmbEAIInput3Mode.Text = Nothing
        Me.cmbEAIInput3Mode.Visible = False
        '
        'cmbEAIInput4Mode
        '
        Me.cmbEAIInput4Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEAIInput4Mode.IsReadOnly = False
        Me.cmbEAIInput4Mode.Location = New System.Drawing.Point(110, 120)
        Me.cmbEAIInput4Mode.Name = "cmbEAIInput4Mode"
        Me.cmbEAIInput4Mode.Size = New System.Drawing.Size(105, 21)
        Me.cmbEAIInput4Mode.TabIndex = 19
        Me.cmbEAIInput4Mode.Text = Nothing
        Me.cmbEAIInput4Mode.Visible = False
        '
        'lblEAI3CurrentStatus
        '
        Me.lblEAI3CurrentStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAI3CurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAI3CurrentStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEAI3CurrentStatus.Location = New System.Drawing.Point(54, 94)
        Me.lblEAI3CurrentStatus.Name = "lblEAI3CurrentStatus"
        Me.lblEAI3CurrentStatus.Size = New System.Drawing.Size(56, 21)
        Me.lblEAI3CurrentStatus.TabIndex = 14
        Me.lblEAI3CurrentStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAI3CurrentStatus.Visible = False
        '
        'lblEAI4CurrentStatus
        '
        Me.lblEAI4CurrentStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAI4CurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAI4CurrentStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEAI4CurrentStatus.Location = New System.Drawing.Point(54, 120)
        Me.lblEAI4CurrentStatus.Name = "lblEAI4CurrentStatus"
        Me.lblEAI4CurrentStatus.Size = New System.Drawing.Size(56, 21)
        Me.lblEAI4CurrentStatus.TabIndex = 18
        Me.lblEAI4CurrentStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAI4CurrentStatus.Visible = False
        '
        'txtEAIInput4Text
        '
        Me.txtEAIInput4Text.IsReadOnly = False
        Me.txtEAIInput4Text.Location = New System.Drawing.Point(215, 120)
        Me.txtEAIInput4Text.MaxLength = 64
        Me.txtEAIInput4Text.Name = "txtEAIInput4Text"
        Me.txtEAIInput4Text.Size = New System.Drawing.Size(202, 20)
        Me.txtEAIInput4Text.TabIndex = 20
        Me.txtEAIInput4Text.Visible = False
        '
        'txtEAIInput3Text
        '
        Me.txtEAIInput3Text.IsReadOnly = False
        Me.txtEAIInput3Text.Location = New System.Drawing.Point(215, 94)
        Me.txtEAIInput3Text.MaxLength = 64
        Me.txtEAIInput3Text.Name = "txtEAIInput3Text"
        Me.txtEAIInput3Text.Size = New System.Drawing.Size(202, 20)
        Me.txtEAIInput3Text.TabIndex = 16
        Me.txtEAIInput3Text.Visible = False
        '
        'lblEAIInput3
        '
        Me.lblEAIInput3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIInput3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIInput3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblEAIInput3.Location = New System.Drawing.Point(5, 94)
        Me.lblEAIInput3.Name = "lblEAIInput3"
        Me.lblEAIInput3.Size = New System.Drawing.Size(49, 21)
        Me.lblEAIInput3.TabIndex = 13
        Me.lblEAIInput3.Tag = "frmCnfgMilRTTxt_lblEAIInput3"
        Me.lblEAIInput3.Text = "Input3"
        Me.lblEAIInput3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAIInput3.Visible = False
        '
        'lblEAIInput4
        '
        Me.lblEAIInput4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIInput4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIInput4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblEAIInput4.Location = New System.Drawing.Point(5, 120)
        Me.lblEAIInput4.Name = "lblEAIInput4"
        Me.lblEAIInput4.Size = New System.Drawing.Size(49, 21)
        Me.lblEAIInput4.TabIndex = 17
        Me.lblEAIInput4.Tag = "frmCnfgMilRTTxt_lblEAIInput4"
        Me.lblEAIInput4.Text = "Input4"
        Me.lblEAIInput4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAIInput4.Visible = False
        '
        'cmbEAIInput1Mode
        '
        Me.cmbEAIInput1Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEAIInput1Mode.IsReadOnly = False
        Me.cmbEAIInput1Mode.Location = New System.Drawing.Point(110, 42)
        Me.cmbEAIInput1Mode.Name = "cmbEAIInput1Mode"
        Me.cmbEAIInput1Mode.Size = New System.Drawing.Size(105, 21)
        Me.cmbEAIInput1Mode.TabIndex = 6
        Me.cmbEAIInput1Mode.Text = Nothing
        Me.cmbEAIInput1Mode.Visible = False
        '
        'cmbEAIInput2Mode
        '
        Me.cmbEAIInput2Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEAIInput2Mode.IsReadOnly = False
        Me.cmbEAIInput2Mode.Location = New System.Drawing.Point(110, 68)
        Me.cmbEAIInput2Mode.Name = "cmbEAIInput2Mode"
        Me.cmbEAIInput2Mode.Size = New System.Drawing.Size(105, 21)
        Me.cmbEAIInput2Mode.TabIndex = 10
        Me.cmbEAIInput2Mode.Text = Nothing
        Me.cmbEAIInput2Mode.Visible = False
        '
        'lblEAICurrentState
        '
        Me.lblEAICurrentState.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblEAICurrentState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAICurrentState.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAICurrentState.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEAICurrentState.Location = New System.Drawing.Point(54, 18)
        Me.lblEAICurrentState.Name = "lblEAICurrentState"
        Me.lblEAICurrentState.Size = New System.Drawing.Size(56, 19)
        Me.lblEAICurrentState.TabIndex = 1
        Me.lblEAICurrentState.Tag = "LinkWizTxt_lblTMCCActualTitle"
        Me.lblEAICurrentState.Text = "Current"
        Me.lblEAICurrentState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEAI1CurrentStatus
        '
        Me.lblEAI1CurrentStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAI1CurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAI1CurrentStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEAI1CurrentStatus.Location = New System.Drawing.Point(54, 42)
        Me.lblEAI1CurrentStatus.Name = "lblEAI1CurrentStatus"
        Me.lblEAI1CurrentStatus.Size = New System.Drawing.Size(56, 21)
        Me.lblEAI1CurrentStatus.TabIndex = 5
        Me.lblEAI1CurrentStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAI1CurrentStatus.Visible = False
        '
        'lblEAI2CurrentStatus
        '
        Me.lblEAI2CurrentStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAI2CurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAI2CurrentStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEAI2CurrentStatus.Location = New System.Drawing.Point(54, 68)
        Me.lblEAI2CurrentStatus.Name = "lblEAI2CurrentStatus"
        Me.lblEAI2CurrentStatus.Size = New System.Drawing.Size(56, 21)
        Me.lblEAI2CurrentStatus.TabIndex = 9
        Me.lblEAI2CurrentStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAI2CurrentStatus.Visible = False
        '
        'txtEAIInput2Text
        '
        Me.txtEAIInput2Text.IsReadOnly = False
        Me.txtEAIInput2Text.Location = New System.Drawing.Point(215, 68)
        Me.txtEAIInput2Text.MaxLength = 64
        Me.txtEAIInput2Text.Name = "txtEAIInput2Text"
        Me.txtEAIInput2Text.Size = New System.Drawing.Size(202, 20)
        Me.txtEAIInput2Text.TabIndex = 11
        Me.txtEAIInput2Text.Visible = False
        '
        'txtEAIInput1Text
        '
        Me.txtEAIInput1Text.IsReadOnly = False
        Me.txtEAIInput1Text.Location = New System.Drawing.Point(215, 42)
        Me.txtEAIInput1Text.MaxLength = 64
        Me.txtEAIInput1Text.Name = "txtEAIInput1Text"
        Me.txtEAIInput1Text.Size = New System.Drawing.Size(202, 20)
        Me.txtEAIInput1Text.TabIndex = 7
        Me.txtEAIInput1Text.Visible = False
        '
        'lblEAIText
        '
        Me.lblEAIText.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblEAIText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIText.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIText.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEAIText.Location = New System.Drawing.Point(215, 18)
        Me.lblEAIText.Name = "lblEAIText"
        Me.lblEAIText.Size = New System.Drawing.Size(202, 19)
        Me.lblEAIText.TabIndex = 3
        Me.lblEAIText.Tag = "frmCnfgMilRTTxt_lblEAIText"
        Me.lblEAIText.Text = "Text"
        Me.lblEAIText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEAIPorts
        '
        Me.lblEAIPorts.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblEAIPorts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIPorts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIPorts.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEAIPorts.Location = New System.Drawing.Point(5, 18)
        Me.lblEAIPorts.Name = "lblEAIPorts"
        Me.lblEAIPorts.Size = New System.Drawing.Size(49, 19)
        Me.lblEAIPorts.TabIndex = 0
        Me.lblEAIPorts.Tag = "frmCnfgMilRTTxt_lblEAIPorts"
        Me.lblEAIPorts.Text = "Port"
        Me.lblEAIPorts.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEAIMode
        '
        Me.lblEAIMode.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblEAIMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIMode.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblEAIMode.Location = New System.Drawing.Point(110, 18)
        Me.lblEAIMode.Name = "lblEAIMode"
        Me.lblEAIMode.Size = New System.Drawing.Size(105, 19)
        Me.lblEAIMode.TabIndex = 2
        Me.lblEAIMode.Tag = "LinkWizTxt_lblTMCCDesiredTitle"
        Me.lblEAIMode.Text = "Mode"
        Me.lblEAIMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEAIInput1
        '
        Me.lblEAIInput1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIInput1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIInput1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblEAIInput1.Location = New System.Drawing.Point(5, 42)
        Me.lblEAIInput1.Name = "lblEAIInput1"
        Me.lblEAIInput1.Size = New System.Drawing.Size(49, 21)
        Me.lblEAIInput1.TabIndex = 4
        Me.lblEAIInput1.Tag = "frmCnfgMilRTTxt_lblEAIInput1"
        Me.lblEAIInput1.Text = "Input1"
        Me.lblEAIInput1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAIInput1.Visible = False
        '
        'lblEAIInput2
        '
        Me.lblEAIInput2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEAIInput2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEAIInput2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblEAIInput2.Location = New System.Drawing.Point(5, 68)
        Me.lblEAIInput2.Name = "lblEAIInput2"
        Me.lblEAIInput2.Size = New System.Drawing.Size(49, 21)
        Me.lblEAIInput2.TabIndex = 8
        Me.lblEAIInput2.Tag = "frmCnfgMilRTTxt_lblEAIInput2"
        Me.lblEAIInput2.Text = "Input2"
        Me.lblEAIInput2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblEAIInput2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(226, 245)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 2
        '
        'tpAirInterface
        '
        Me.tpAirInterface.BackColor = System.Drawing.SystemColors.Control
        Me.tpAirInterface.Controls.Add(Me.pnlAirInterface)
        Me.tpAirInterface.ForeColor = System.Drawing.Color.Black
        Me.tpAirInterface.Location = New System.Drawing.Point(4, 9)
        Me.tpAirInterface.Name = "tpAirInterface"
        Me.tpAirInterface.Padding = New System.Windows.Forms.Padding(5)
        Me.tpAirInterface.Size = New System.Drawing.Size(463, 406)
        Me.tpAirInterface.TabIndex = 1
        Me.tpAirInterface.Tag = "frmPMDialogTxt_grpAir"
        Me.tpAirInterface.Text = "Air Interface"
        Me.tpAirInterface.UseVisualStyleBackColor = True
        Me.tpAirInterface.Visible = False
        '
        'pnlAirInterface
        '
        Me.pnlAirInterface.ContextHelpID = "pnlAir2000"
        Me.pnlAirInterface.Controls.Add(Me.grpFrequency)
        Me.pnlAirInterface.Controls.Add(Me.pnlSep1)
        Me.pnlAirInterface.Controls.Add(Me.grpGeneral)
        Me.pnlAirInterface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAirInterface.Location = New System.Drawing.Point(5, 5)
        Me.pnlAirInterface.Name = "pnlAirInterface"
        Me.pnlAirInterface.Size = New System.Drawing.Size(453, 396)
        Me.pnlAirInterface.TabIndex = 0
        '
        'grpFrequency
        '
        Me.grpFrequency.Controls.Add(Me.pnlInstallParams)
        Me.grpFrequency.Controls.Add(Me.lblActivateNotification)
        Me.grpFrequency.Controls.Add(Me.pnlOpMode)
        Me.grpFrequency.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpFrequency.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpFrequency.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpFrequency.Location = New System.Drawing.Point(0, 65)
        Me.grpFrequency.Name = "grpFrequency"
        Me.grpFrequency.Size = New System.Drawing.Size(453, 177)
        Me.grpFrequency.TabIndex = 17
        Me.grpFrequency.TabStop = False
        Me.grpFrequency.Tag = "frmCnfgMilRTTxt_grpFrequency"
        Me.grpFrequency.Text = "Installation Parameters"
        '
        'pnlInstallParams
        '
        Me.pnlInstallParams.Controls.Add(Me.lblChannel)
        Me.pnlInstallParams.Controls.Add(Me.lblCBWName)
        Me.pnlInstallParams.Controls.Add(Me.cbxChannel)
        Me.pnlInstallParams.Controls.Add(Me.cmbCBWValues)
        Me.pnlInstallParams.Controls.Add(Me.udSpecific)
        Me.pnlInstallParams.Controls.Add(Me.lblCBWValue)
        Me.pnlInstallParams.Location = New System.Drawing.Point(10, 19)
        Me.pnlInstallParams.Name = "pnlInstallParams"
        Me.pnlInstallParams.Size = New System.Drawing.Size(416, 62)
        Me.pnlInstallParams.TabIndex = 18
        '
        'lblChannel
        '
        Me.lblChannel.AutoSize = True
        Me.lblChannel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblChannel.Location = New System.Drawing.Point(11, 7)
        Me.lblChannel.Name = "lblChannel"
        Me.lblChannel.Size = New System.Drawing.Size(143, 13)
        Me.lblChannel.TabIndex = 16
        Me.lblChannel.Tag = "frmCnfgMilRTTxt_lblChannel"
        Me.lblChannel.Text = "Installation Frequency [GHz]:"
        '
        'lblCBWName
        '
        Me.lblCBWName.AutoSize = True
        Me.lblCBWName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCBWName.Location = New System.Drawing.Point(11, 39)
        Me.lblCBWName.Name = "lblCBWName"
        Me.lblCBWName.Size = New System.Drawing.Size(133, 13)
        Me.lblCBWName.TabIndex = 12
        Me.lblCBWName.Tag = "frmCnfgMilRTTxt_lblCBWName"
        Me.lblCBWName.Text = "Channel Bandwidth [MHz]:"
        '
        'cbxChannel
        '
        Me.cbxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxChannel.IsReadOnly = False
        Me.cbxChannel.ItemHeight = 13
        Me.cbxChannel.Location = New System.Drawing.Point(166, 5)
        Me.cbxChannel.Name = "cbxChannel"
        Me.cbxChannel.Size = New System.Drawing.Size(88, 21)
        Me.cbxChannel.TabIndex = 3
        Me.cbxChannel.Text = Nothing
        '
        'cmbCBWValues
        '
        Me.cmbCBWValues.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCBWValues.IsReadOnly = False
        Me.cmbCBWValues.Location = New System.Drawing.Point(166, 37)
        Me.cmbCBWValues.Name = "cmbCBWValues"
        Me.cmbCBWValues.Size = New System.Drawing.Size(88, 21)
        Me.cmbCBWValues.TabIndex = 5
        Me.cmbCBWValues.Text = Nothing
        '
        'udSpecific
        '
        Me.udSpecific.AccessibleDescription = "Up Down Numeric"
        Me.udSpecific.AccessibleName = "UpDownNumeric"
        Me.udSpecific.BackColor = System.Drawing.SystemColors.Window
        Me.udSpecific.DecimalPlaces = 3
        Me.udSpecific.Increment = New Decimal(New Integer() {5, 0, 0, 196608})
        Me.udSpecific.IsReadOnly = False
        Me.udSpecific.Location = New System.Drawing.Point(262, 5)
        Me.udSpecific.Maximum = New Decimal(New Integer() {5835, 0, 0, 196608})
        Me.udSpecific.Minimum = New Decimal(New Integer() {5740, 0, 0, 196608})
        Me.udSpecific.Name = "udSpecific"
        Me.udSpecific.ReadOnly = True
        Me.udSpecific.Size = New System.Drawing.Size(88, 20)
        Me.udSpecific.TabIndex = 4
        Me.udSpecific.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSpecific.Value = New Decimal(New Integer() {5740, 0, 0, 196608})
        Me.udSpecific.Visible = False
        '
        'lblCBWValue
        '
        Me.lblCBWValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCBWValue.Location = New System.Drawing.Point(166, 37)
        Me.lblCBWValue.Name = "lblCBWValue"
        Me.lblCBWValue.Size = New System.Drawing.Size(88, 21)
        Me.lblCBWValue.TabIndex = 14
        Me.lblCBWValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblCBWValue.Visible = False
        '
        'lblActivateNotification
        '
        Me.lblActivateNotification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblActivateNotification.Image = CType(resources.GetObject("lblActivateNotification.Image"), System.Drawing.Image)
        Me.lblActivateNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblActivateNotification.Location = New System.Drawing.Point(11, 151)
        Me.lblActivateNotification.Name = "lblActivateNotification"
        Me.lblActivateNotification.Size = New System.Drawing.Size(415, 17)
        Me.lblActivateNotification.TabIndex = 5
        Me.lblActivateNotification.Text = resources.GetString("lblActivateNotification.Text")
        Me.lblActivateNotification.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblActivateNotification.TooltipText = ""
        Me.lblActivateNotification.Visible = False
        '
        'pnlOpMode
        '
        Me.pnlOpMode.BackColor = System.Drawing.SystemColors.Control
        Me.pnlOpMode.Controls.Add(Me.pnlOpModeHelper)
        Me.pnlOpMode.Controls.Add(Me.rbtnSlave)
        Me.pnlOpMode.Controls.Add(Me.rbtnMaster)
        Me.pnlOpMode.Controls.Add(Me.lblOpMode)
        Me.pnlOpMode.Controls.Add(Me.btnAvailableChannelsConfig)
        Me.pnlOpMode.Controls.Add(Me.lblAvailableChannels)
        Me.pnlOpMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pnlOpMode.Location = New System.Drawing.Point(10, 82)
        Me.pnlOpMode.Name = "pnlOpMode"
        Me.pnlOpMode.Size = New System.Drawing.Size(416, 64)
        Me.pnlOpMode.TabIndex = 17
        Me.pnlOpMode.Visible = False
        '
        'pnlOpModeHelper
        '
        Me.pnlOpModeHelper.Location = New System.Drawing.Point(AgingBridgeMin, 36)
        Me.pnlOpModeHelper.Name = "pnlOpModeHelper"
        Me.pnlOpModeHelper.Size = New System.Drawing.Size(20, 20)
        Me.pnlOpModeHelper.TabIndex = 6
        Me.pnlOpModeHelper.Visible = False
        '
        'rbtnSlave
        '
        Me.rbtnSlave.AutoSize = True
        Me.rbtnSlave.IsReadOnly = False
        Me.rbtnSlave.Location = New System.Drawing.Point(229, 38)
        Me.rbtnSlave.Name = "rbtnSlave"
        Me.rbtnSlave.Size = New System.Drawing.Size(52, 17)
        Me.rbtnSlave.TabIndex = 4
        Me.rbtnSlave.TabStop = True
        Me.rbtnSlave.Tag = "frmCnfgMilRTTxt_rbtnSlave"
        Me.rbtnSlave.Text = "Slave"
        Me.rbtnSlave.UseVisualStyleBackColor = True
        '
        'rbtnMaster
        '
        Me.rbtnMaster.AutoSize = True
        Me.rbtnMaster.IsReadOnly = False
        Me.rbtnMaster.Location = New System.Drawing.Point(166, 38)
        Me.rbtnMaster.Name = "rbtnMaster"
        Me.rbtnMaster.Size = New System.Drawing.Size(57, 17)
        Me.rbtnMaster.TabIndex = 3
        Me.rbtnMaster.TabStop = True
        Me.rbtnMaster.Tag = "frmCnfgMilRTTxt_rbtnMaster"
        Me.rbtnMaster.Text = "Master"
        Me.rbtnMaster.UseVisualStyleBackColor = True
        '
        'lblOpMode
        '
        Me.lblOpMode.AutoSize = True
        Me.lblOpMode.Location = New System.Drawing.Point(11, 40)
        Me.lblOpMode.Name = "lblOpMode"
        Me.lblOpMode.Size = New System.Drawing.Size(56, 13)
        Me.lblOpMode.TabIndex = 2
        Me.lblOpMode.Tag = "frmCnfgMilRTTxt_lblOpMode"
        Me.lblOpMode.Text = "Operation:"
        '
        'btnAvailableChannelsConfig
        '
        Me.btnAvailableChannelsConfig.Location = New System.Drawing.Point(166, 5)
        Me.btnAvailableChannelsConfig.Name = "btnAvailableChannelsConfig"
        Me.btnAvailableChannelsConfig.Size = New System.Drawing.Size(88, 24)
        Me.btnAvailableChannelsConfig.TabIndex = 1
        Me.btnAvailableChannelsConfig.Tag = "genTxt_Configure"
        Me.btnAvailableChannelsConfig.Text = "&Configure..."
        Me.btnAvailableChannelsConfig.UseVisualStyleBackColor = True
        '
        'lblAvailableChannels
        '
        Me.lblAvailableChannels.AutoSize = True
        Me.lblAvailableChannels.Location = New System.Drawing.Point(11, 11)
        Me.lblAvailableChannels.Name = "lblAvailableChannels"
        Me.lblAvailableChannels.Size = New System.Drawing.Size(100, 13)
        Me.lblAvailableChannels.TabIndex = 0
        Me.lblAvailableChannels.Tag = "frmCnfgMilRTTxt_lblAvailableChannels"
        Me.lblAvailableChannels.Text = "Available Channels:"
        '
        'pnlSep1
        '
        Me.pnlSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSep1.Location = New System.Drawing.Point(0, 60)
        Me.pnlSep1.Name = "pnlSep1"
        Me.pnlSep1.Size = New System.Drawing.Size(453, 5)
        Me.pnlSep1.TabIndex = 14
        '
        'grpGeneral
        '
        Me.grpGeneral.Controls.Add(Me.txtSSId)
        Me.grpGeneral.Controls.Add(Me.lblSSID)
        Me.grpGeneral.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpGeneral.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpGeneral.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpGeneral.Location = New System.Drawing.Point(0, 0)
        Me.grpGeneral.Name = "grpGeneral"
        Me.grpGeneral.Size = New System.Drawing.Size(453, 60)
        Me.grpGeneral.TabIndex = 0
        Me.grpGeneral.TabStop = False
        Me.grpGeneral.Tag = "frmCnfgMilRTTxt_grpGeneral"
        Me.grpGeneral.Text = "General"
        '
        'txtSSId
        '
        Me.txtSSId.AcceptsReturn = True
        Me.txtSSId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtSSId.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSId.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSSId.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSSId.IsReadOnly = False
        Me.txtSSId.Location = New System.Drawing.Point(124, 23)
        Me.txtSSId.MaxLength = 24
        Me.txtSSId.Name = "txtSSId"
        Me.txtSSId.Size = New System.Drawing.Size(187, 20)
        Me.txtSSId.TabIndex = 3
        Me.txtSSId.Tag = "1"
        '
        'lblSSID
        '
        Me.lblSSID.AutoSize = True
        Me.lblSSID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSSID.Location = New System.Drawing.Point(21, 27)
        Me.lblSSID.Name = "lblSSID"
        Me.lblSSID.Size = New System.Drawing.Size(44, 13)
        Me.lblSSID.TabIndex = 2
        Me.lblSSID.Tag = "frmCnfgMilRTTxt_lblSSID"
        Me.lblSSID.Text = "Link ID:"
        '
        'tpDTClock
        '
        Me.tpDTClock.Controls.Add(Me.pnlDateTimeSite)
        Me.tpDTClock.Location = New System.Drawing.Point(4, 9)
        Me.tpDTClock.Name = "tpDTClock"
        Me.tpDTClock.Size = New System.Drawing.Size(463, 406)
        Me.tpDTClock.TabIndex = 6
        Me.tpDTClock.Tag = "genDateTime"
        Me.tpDTClock.Text = "Date & Time"
        Me.tpDTClock.UseVisualStyleBackColor = True
        '
        'pnlDateTimeSite
        '
        Me.pnlDateTimeSite.ContextHelpID = "pnlDateTimeSite"
        Me.pnlDateTimeSite.Controls.Add(Me.Line2)
        Me.pnlDateTimeSite.Controls.Add(Me.lblDateTime)
        Me.pnlDateTimeSite.Controls.Add(Me.lblDT)
        Me.pnlDateTimeSite.Controls.Add(Me.btnChangeDateTimeClock)
        Me.pnlDateTimeSite.Controls.Add(Me.lblOffsetHM)
        Me.pnlDateTimeSite.Controls.Add(Me.lblOffset)
        Me.pnlDateTimeSite.Controls.Add(Me.Label11)
        Me.pnlDateTimeSite.Controls.Add(Me.lblNTPAddress)
        Me.pnlDateTimeSite.Controls.Add(Me.btnClearNTP)
        Me.pnlDateTimeSite.Controls.Add(Me.udDTOffset)
        Me.pnlDateTimeSite.Controls.Add(Me.Line1)
        Me.pnlDateTimeSite.Controls.Add(Me.txtDTNTP)
        Me.pnlDateTimeSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDateTimeSite.Location = New System.Drawing.Point(0, 0)
        Me.pnlDateTimeSite.Name = "pnlDateTimeSite"
        Me.pnlDateTimeSite.Size = New System.Drawing.Size(463, 406)
        Me.pnlDateTimeSite.TabIndex = 0
        '
        'Line2
        '
        Me.Line2.Location = New System.Drawing.Point(21, 196)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(394, 3)
        Me.Line2.TabIndex = 20
        Me.Line2.TabStop = False
        '
        'lblDateTime
        '
        Me.lblDateTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDateTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateTime.IsDirty = False
        Me.lblDateTime.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.eGet_Set
        Me.lblDateTime.Location = New System.Drawing.Point(148, 239)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.Size = New System.Drawing.Size(172, 21)
        Me.lblDateTime.TabIndex = 22
        Me.lblDateTime.Text = "0"
        Me.lblDateTime.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDT
        '
        Me.lblDT.AutoSize = True
        Me.lblDT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDT.Location = New System.Drawing.Point(21, 241)
        Me.lblDT.Name = "lblDT"
        Me.lblDT.Size = New System.Drawing.Size(68, 13)
        Me.lblDT.TabIndex = 21
        Me.lblDT.Tag = "frmClockTxt_lblDT"
        Me.lblDT.Text = "Date && Time:"
        '
        'btnChangeDateTimeClock
        '
        Me.btnChangeDateTimeClock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeDateTimeClock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnChangeDateTimeClock.Location = New System.Drawing.Point(332, 237)
        Me.btnChangeDateTimeClock.Name = "btnChangeDateTimeClock"
        Me.btnChangeDateTimeClock.Size = New System.Drawing.Size(83, 24)
        Me.btnChangeDateTimeClock.TabIndex = 23
        Me.btnChangeDateTimeClock.Tag = "LinkWizTxt_btnChangeLinkPassword"
        Me.btnChangeDateTimeClock.Text = "Cha&nge..."
        '
        'lblOffsetHM
        '
        Me.lblOffsetHM.BackColor = System.Drawing.SystemColors.Control
        Me.lblOffsetHM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOffsetHM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOffsetHM.Location = New System.Drawing.Point(236, 136)
        Me.lblOffsetHM.Name = "lblOffsetHM"
        Me.lblOffsetHM.Size = New System.Drawing.Size(53, 20)
        Me.lblOffsetHM.TabIndex = 18
        Me.lblOffsetHM.Text = "0"
        Me.lblOffsetHM.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOffset
        '
        Me.lblOffset.AutoSize = True
        Me.lblOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOffset.Location = New System.Drawing.Point(21, 138)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(84, 13)
        Me.lblOffset.TabIndex = 16
        Me.lblOffset.Tag = "frmCnfgMilRTTxt_lblOffset"
        Me.lblOffset.Text = "Offset [Minutes]:"
        '
        'Label11
        '
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(304, 138)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 16)
        Me.Label11.TabIndex = 19
        Me.Label11.Tag = "frmCnfgMilRTTxt_lblHm"
        Me.Label11.Text = "[HH:mm]"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblNTPAddress
        '
        Me.lblNTPAddress.AutoSize = True
        Me.lblNTPAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNTPAddress.Location = New System.Drawing.Point(21, 26)
        Me.lblNTPAddress.Name = "lblNTPAddress"
        Me.lblNTPAddress.Size = New System.Drawing.Size(66, 13)
        Me.lblNTPAddress.TabIndex = 12
        Me.lblNTPAddress.Tag = "frmCnfgMilRTTxt_lblNTPAddress"
        Me.lblNTPAddress.Text = "NTP Server:"
        '
        'btnClearNTP
        '
        Me.btnClearNTP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClearNTP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnClearNTP.Location = New System.Drawing.Point(332, 22)
        Me.btnClearNTP.Name = "btnClearNTP"
        Me.btnClearNTP.Size = New System.Drawing.Size(83, 24)
        Me.btnClearNTP.TabIndex = 14
        Me.btnClearNTP.Tag = "genTxtClear"
        Me.btnClearNTP.Text = "C&lear"
        '
        'udDTOffset
        '
        Me.udDTOffset.IsReadOnly = False
        Me.udDTOffset.Location = New System.Drawing.Point(148, 136)
        Me.udDTOffset.Maximum = New Decimal(New Integer() {1439, 0, 0, 0})
        Me.udDTOffset.Minimum = New Decimal(New Integer() {1439, 0, 0, -2147483648})
        Me.udDTOffset.Name = "udDTOffset"
        Me.udDTOffset.Size = New System.Drawing.Size(57, 20)
        Me.udDTOffset.TabIndex = 17
        Me.udDTOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Line1
        '
        Me.Line1.Location = New System.Drawing.Point(21, 89)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(394, 3)
        Me.Line1.TabIndex = 15
        Me.Line1.TabStop = False
        '
        'txtDTNTP
        '
        Me.txtDTNTP.BackColor = System.Drawing.SystemColors.Window
        Me.txtDTNTP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtDTNTP.Location = New System.Drawing.Point(148, 24)
        Me.txtDTNTP.Name = "txtDTNTP"
        Me.txtDTNTP.Size = New System.Drawing.Size(129, 21)
        Me.txtDTNTP.SizeDefault = False
        Me.txtDTNTP.TabIndex = 13
        '
        'tpSecurity
        '
        Me.tpSecurity.BackColor = System.Drawing.SystemColors.Control
        Me.tpSecurity.Controls.Add(Me.pnlLinkLockSite)
        Me.tpSecurity.Controls.Add(Me.pnlLinkPasswordSite)
        Me.tpSecurity.Controls.Add(Me.pnlCommunitySite)
        Me.tpSecurity.Location = New System.Drawing.Point(4, 9)
        Me.tpSecurity.Name = "tpSecurity"
        Me.tpSecurity.Padding = New System.Windows.Forms.Padding(4, 5, 4, 4)
        Me.tpSecurity.Size = New System.Drawing.Size(463, 406)
        Me.tpSecurity.TabIndex = 4
        Me.tpSecurity.Tag = "frmCnfgMilRTTxt_tpSecurity"
        Me.tpSecurity.Text = "Security"
        Me.tpSecurity.UseVisualStyleBackColor = True
        '
        'pnlLinkLockSite
        '
        Me.pnlLinkLockSite.ContextHelpID = "pnlLinkLockSite"
        Me.pnlLinkLockSite.Controls.Add(Me.grpLinkLock)
        Me.pnlLinkLockSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLinkLockSite.Location = New System.Drawing.Point(4, 138)
        Me.pnlLinkLockSite.Name = "pnlLinkLockSite"
        Me.pnlLinkLockSite.Size = New System.Drawing.Size(455, 65)
        Me.pnlLinkLockSite.TabIndex = 2
        '
        'grpLinkLock
        '
        Me.grpLinkLock.BackColor = System.Drawing.SystemColors.Control
        Me.grpLinkLock.Controls.Add(Me.pbxLinkLockIcon)
        Me.grpLinkLock.Controls.Add(Me.chkLinkLock)
        Me.grpLinkLock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLinkLock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLinkLock.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpLinkLock.Location = New System.Drawing.Point(0, 0)
        Me.grpLinkLock.Name = "grpLinkLock"
        Me.grpLinkLock.Size = New System.Drawing.Size(455, 65)
        Me.grpLinkLock.TabIndex = 0
        Me.grpLinkLock.TabStop = False
        Me.grpLinkLock.Tag = "frmCnfgMilRTTxt_grpLinkLock"
        Me.grpLinkLock.Text = "Link Lock"
        '
        'pbxLinkLockIcon
        '
        Me.pbxLinkLockIcon.Image = My.Resources.Resources.Chain
        Me.pbxLinkLockIcon.Location = New System.Drawing.Point(22, 29)
        Me.pbxLinkLockIcon.Name = "pbxLinkLockIcon"
        Me.pbxLinkLockIcon.Size = New System.Drawing.Size(16, 16)
        Me.pbxLinkLockIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbxLinkLockIcon.TabIndex = 1
        Me.pbxLinkLockIcon.TabStop = False
        '
        'chkLinkLock
        '
        Me.chkLinkLock.AutoSize = True
        Me.chkLinkLock.IsReadOnly = False
        Me.chkLinkLock.Location = New System.Drawing.Point(44, 29)
        Me.chkLinkLock.Name = "chkLinkLock"
        Me.chkLinkLock.Size = New System.Drawing.Size(91, 17)
        Me.chkLinkLock.TabIndex = 0
        Me.chkLinkLock.Tag = "frmCnfgMilRTTxt_chkLinkLock"
        Me.chkLinkLock.Text = "Lock the Link"
        Me.chkLinkLock.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkLinkLock.UseVisualStyleBackColor = True
        '
        'pnlLinkPasswordSite
        '
        Me.pnlLinkPasswordSite.ContextHelpID = "pnlLinkPasswordSite"
        Me.pnlLinkPasswordSite.Controls.Add(Me.grpLinkPassword)
        Me.pnlLinkPasswordSite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLinkPasswordSite.Location = New System.Drawing.Point(4, 73)
        Me.pnlLinkPasswordSite.Name = "pnlLinkPasswordSite"
        Me.pnlLinkPasswordSite.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.pnlLinkPasswordSite.Size = New System.Drawing.Size(455, 65)
        Me.pnlLinkPasswordSite.TabIndex = 1
        '
        'grpLinkPassword
        '
        Me.grpLinkPassword.BackColor = System.Drawing.SystemColors.Control
        Me.grpLinkPassword.Controls.Add(Me.btnChangeLinkPassword)
        Me.grpLinkPassword.Controls.Add(Me.lblLinkPassword)
        Me.grpLinkPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLinkPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLinkPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpLinkPassword.Location = New System.Drawing.Point(0, 0)
        Me.grpLinkPassword.Name = "grpLinkPassword"
        Me.grpLinkPassword.Size = New System.Drawing.Size(455, 61)
        Me.grpLinkPassword.TabIndex = 0
        Me.grpLinkPassword.TabStop = False
        Me.grpLinkPassword.Tag = "LinkWizTxt_lblLinkPassword"
        Me.grpLinkPassword.Text = "Link Password"
        '
        'btnChangeLinkPassword
        '
        Me.btnChangeLinkPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeLinkPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnChangeLinkPassword.Location = New System.Drawing.Point(256, 19)
        Me.btnChangeLinkPassword.Name = "btnChangeLinkPassword"
        Me.btnChangeLinkPassword.Size = New System.Drawing.Size(83, 24)
        Me.btnChangeLinkPassword.TabIndex = 1
        Me.btnChangeLinkPassword.Tag = "LinkWizTxt_btnChangeLinkPassword"
        Me.btnChangeLinkPassword.Text = "Chan&ge..."
        '
        'lblLinkPassword
        '
        Me.lblLinkPassword.AutoSize = True
        Me.lblLinkPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLinkPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLinkPassword.Location = New System.Drawing.Point(19, 23)
        Me.lblLinkPassword.Name = "lblLinkPassword"
        Me.lblLinkPassword.Size = New System.Drawing.Size(109, 13)
        Me.lblLinkPassword.TabIndex = 0
        Me.lblLinkPassword.Tag = "frmCnfgMilRTTxt_lblLinkPassValue"
        Me.lblLinkPassword.Text = "Link Password Value:"
        '
        'pnlCommunitySite
        '
        Me.pnlCommunitySite.ContextHelpID = "pnlCommunitySite"
        Me.pnlCommunitySite.Controls.Add(Me.grpCommunity)
        Me.pnlCommunitySite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCommunitySite.Location = New System.Drawing.Point(4, 5)
        Me.pnlCommunitySite.Name = "pnlCommunitySite"
        Me.pnlCommunitySite.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.pnlCommunitySite.Size = New System.Drawing.Size(455, 68)
        Me.pnlCommunitySite.TabIndex = 0
        '
        'grpCommunity
        '
        Me.grpCommunity.BackColor = System.Drawing.SystemColors.Control
        Me.grpCommunity.Controls.Add(Me.btnChangeCommunity)
        Me.grpCommunity.Controls.Add(Me.lblSnmpCommunities)
        Me.grpCommunity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCommunity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpCommunity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpCommunity.Location = New System.Drawing.Point(0, 0)
        Me.grpCommunity.Name = "grpCommunity"
        Me.grpCommunity.Size = New System.Drawing.Size(455, 64)
        Me.grpCommunity.TabIndex = 0
        Me.grpCommunity.TabStop = False
        Me.grpCommunity.Tag = "genCommunity"
        Me.grpCommunity.Text = "Community"
        '
        'btnChangeCommunity
        '
        Me.btnChangeCommunity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeCommunity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnChangeCommunity.Location = New System.Drawing.Point(256, 19)
        Me.btnChangeCommunity.Name = "btnChangeCommunity"
        Me.btnChangeCommunity.Size = New System.Drawing.Size(83, 24)
        Me.btnChangeCommunity.TabIndex = 1
        Me.btnChangeCommunity.Tag = "LinkWizTxt_btnChangeLinkPassword"
        Me.btnChangeCommunity.Text = "Cha&nge..."
        '
        'lblSnmpCommunities
        '
        Me.lblSnmpCommunities.AutoSize = True
        Me.lblSnmpCommunities.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSnmpCommunities.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSnmpCommunities.Location = New System.Drawing.Point(19, 23)
        Me.lblSnmpCommunities.Name = "lblSnmpCommunities"
        Me.lblSnmpCommunities.Size = New System.Drawing.Size(103, 13)
        Me.lblSnmpCommunities.TabIndex = 0
        Me.lblSnmpCommunities.Tag = "frmCnfgMilRTTxt_lblSnmpCommunities"
        Me.lblSnmpCommunities.Text = "SNMP Communities:"
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.lblAdvanced)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Padding = New System.Windows.Forms.Padding(21)
        Me.tpAdvanced.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvanced.TabIndex = 3
        Me.tpAdvanced.Tag = "frmOptionsTxt_TP2"
        Me.tpAdvanced.Text = "Advanced"
        Me.tpAdvanced.UseVisualStyleBackColor = True
        '
        'lblAdvanced
        '
        Me.lblAdvanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAdvanced.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblAdvanced.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblAdvanced.Location = New System.Drawing.Point(21, 21)
        Me.lblAdvanced.Name = "lblAdvanced"
        Me.lblAdvanced.Size = New System.Drawing.Size(421, 364)
        Me.lblAdvanced.TabIndex = 0
        '
        'tpAdvOperations
        '
        Me.tpAdvOperations.Controls.Add(Me.pnlLicenseKey)
        Me.tpAdvOperations.Controls.Add(Me.pnlIDUDetectionMode)
        Me.tpAdvOperations.Controls.Add(Me.pnlAdvancedOperations)
        Me.tpAdvOperations.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvOperations.Name = "tpAdvOperations"
        Me.tpAdvOperations.Padding = New System.Windows.Forms.Padding(5)
        Me.tpAdvOperations.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvOperations.TabIndex = 9
        Me.tpAdvOperations.Tag = "frmCnfgMilRTTxt_tpAdvOperations"
        Me.tpAdvOperations.Text = "Operations"
        Me.tpAdvOperations.UseVisualStyleBackColor = True
        '
        'pnlLicenseKey
        '
        Me.pnlLicenseKey.ContextHelpID = "pnlLicenseKey"
        Me.pnlLicenseKey.Controls.Add(Me.grpLicenseKey)
        Me.pnlLicenseKey.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLicenseKey.Location = New System.Drawing.Point(5, 212)
        Me.pnlLicenseKey.Name = "pnlLicenseKey"
        Me.pnlLicenseKey.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlLicenseKey.Size = New System.Drawing.Size(453, 53)
        Me.pnlLicenseKey.TabIndex = 7
        '
        'grpLicenseKey
        '
        Me.grpLicenseKey.Controls.Add(Me.btnActivate)
        Me.grpLicenseKey.Controls.Add(Me.txtLicenseKey)
        Me.grpLicenseKey.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLicenseKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLicenseKey.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpLicenseKey.Location = New System.Drawing.Point(0, 3)
        Me.grpLicenseKey.Name = "grpLicenseKey"
        Me.grpLicenseKey.Size = New System.Drawing.Size(453, 50)
        Me.grpLicenseKey.TabIndex = 5
        Me.grpLicenseKey.TabStop = False
        Me.grpLicenseKey.Tag = "frmCnfgMilRTTxt_grpLicenseKey"
        Me.grpLicenseKey.Text = "License Key"
        '
        'btnActivate
        '
        Me.btnActivate.Enabled = False
        Me.btnActivate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.btnActivate.Location = New System.Drawing.Point(345, 18)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(63, 22)
        Me.btnActivate.TabIndex = 1
        Me.btnActivate.Tag = "frmCnfgMilRTTxt_btnActivate"
        Me.btnActivate.Text = "Activate"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'txtLicenseKey
        '
        Me.txtLicenseKey.Location = New System.Drawing.Point(19, 19)
        Me.txtLicenseKey.Name = "txtLicenseKey"
        Me.txtLicenseKey.Size = New System.Drawing.Size(308, 20)
        Me.txtLicenseKey.TabIndex = 0
        '
        'pnlIDUDetectionMode
        '
        Me.pnlIDUDetectionMode.ContextHelpID = "pnlIDUDetectionMode"
        Me.pnlIDUDetectionMode.Controls.Add(Me.grpIDUDetectionMode)
        Me.pnlIDUDetectionMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIDUDetectionMode.Location = New System.Drawing.Point(5, 138)
        Me.pnlIDUDetectionMode.Name = "pnlIDUDetectionMode"
        Me.pnlIDUDetectionMode.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlIDUDetectionMode.Size = New System.Drawing.Size(453, 74)
        Me.pnlIDUDetectionMode.TabIndex = 6
        '
        'grpIDUDetectionMode
        '
        Me.grpIDUDetectionMode.Controls.Add(Me.chbIDUDetectionEnabled)
        Me.grpIDUDetectionMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpIDUDetectionMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpIDUDetectionMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpIDUDetectionMode.Location = New System.Drawing.Point(0, 3)
        Me.grpIDUDetectionMode.Name = "grpIDUDetectionMode"
        Me.grpIDUDetectionMode.Size = New System.Drawing.Size(453, 71)
        Me.grpIDUDetectionMode.TabIndex = 4
        Me.grpIDUDetectionMode.TabStop = False
        Me.grpIDUDetectionMode.Tag = "frmCnfgMilRTTxt_grpIDUDetectionMode"
        Me.grpIDUDetectionMode.Text = "IDU Detection Mode"
        '
        'chbIDUDetectionEnabled
        '
        Me.chbIDUDetectionEnabled.Enabled = False
        Me.chbIDUDetectionEnabled.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chbIDUDetectionEnabled.IsReadOnly = False
        Me.chbIDUDetectionEnabled.Location = New System.Drawing.Point(19, 29)
        Me.chbIDUDetectionEnabled.Name = "chbIDUDetectionEnabled"
        Me.chbIDUDetectionEnabled.Size = New System.Drawing.Size(191, 21)
        Me.chbIDUDetectionEnabled.TabIndex = 10
        Me.chbIDUDetectionEnabled.Tag = "genTxtEnabled"
        Me.chbIDUDetectionEnabled.Text = "Enabled"
        '
        'pnlAdvancedOperations
        '
        Me.pnlAdvancedOperations.ContextHelpID = "pnlAdvancedOperations"
        Me.pnlAdvancedOperations.Controls.Add(Me.grpAdvancedOperations)
        Me.pnlAdvancedOperations.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAdvancedOperations.Location = New System.Drawing.Point(5, 5)
        Me.pnlAdvancedOperations.Name = "pnlAdvancedOperations"
        Me.pnlAdvancedOperations.Size = New System.Drawing.Size(453, 133)
        Me.pnlAdvancedOperations.TabIndex = 2
        '
        'grpAdvancedOperations
        '
        Me.grpAdvancedOperations.Controls.Add(Me.txtFactorySettings)
        Me.grpAdvancedOperations.Controls.Add(Me.btnBackToFactory)
        Me.grpAdvancedOperations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAdvancedOperations.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAdvancedOperations.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpAdvancedOperations.Location = New System.Drawing.Point(0, 0)
        Me.grpAdvancedOperations.Name = "grpAdvancedOperations"
        Me.grpAdvancedOperations.Size = New System.Drawing.Size(453, 133)
        Me.grpAdvancedOperations.TabIndex = 0
        Me.grpAdvancedOperations.TabStop = False
        Me.grpAdvancedOperations.Tag = "frmCnfgMilRTTxt_grpAdvancedOperations"
        Me.grpAdvancedOperations.Text = "Factory Settings"
        '
        'txtFactorySettings
        '
        Me.txtFactorySettings.CausesValidation = False
        Me.txtFactorySettings.Location = New System.Drawing.Point(19, 23)
        Me.txtFactorySettings.Name = "txtFactorySettings"
        Me.txtFactorySettings.Size = New System.Drawing.Size(394, 58)
        Me.txtFactorySettings.TabIndex = 3
        '
        'btnBackToFactory
        '
        Me.btnBackToFactory.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBackToFactory.Location = New System.Drawing.Point(256, 92)
        Me.btnBackToFactory.Name = "btnBackToFactory"
        Me.btnBackToFactory.Size = New System.Drawing.Size(119, 24)
        Me.btnBackToFactory.TabIndex = 1
        Me.btnBackToFactory.Tag = "frmCnfgMilRTTxt_btnBackToFactory"
        Me.btnBackToFactory.Text = "Restore Defaults"
        '
        'tpNotSupported
        '
        Me.tpNotSupported.Controls.Add(Me.pbxIcon)
        Me.tpNotSupported.Controls.Add(Me.Label1)
        Me.tpNotSupported.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.tpNotSupported.Location = New System.Drawing.Point(4, 9)
        Me.tpNotSupported.Name = "tpNotSupported"
        Me.tpNotSupported.Size = New System.Drawing.Size(463, 406)
        Me.tpNotSupported.TabIndex = 11
        Me.tpNotSupported.Tag = "genTxt_FeatureNotSupported"
        Me.tpNotSupported.Text = "Feature Not Supported"
        Me.tpNotSupported.UseVisualStyleBackColor = True
        '
        'pbxIcon
        '
        Me.pbxIcon.BackColor = System.Drawing.Color.Transparent
        Me.pbxIcon.Location = New System.Drawing.Point(90, 134)
        Me.pbxIcon.Name = "pbxIcon"
        Me.pbxIcon.Size = New System.Drawing.Size(32, 32)
        Me.pbxIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbxIcon.TabIndex = 42
        Me.pbxIcon.TabStop = False
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(147, 142)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "genTxt_FeatureNotSupported"
        Me.Label1.Text = "Feature Not Supported"
        '
        'tpTxPowerAntenna
        '
        Me.tpTxPowerAntenna.Controls.Add(Me.pnlAntennaSite2000)
        Me.tpTxPowerAntenna.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tpTxPowerAntenna.Location = New System.Drawing.Point(4, 9)
        Me.tpTxPowerAntenna.Name = "tpTxPowerAntenna"
        Me.tpTxPowerAntenna.Size = New System.Drawing.Size(463, 406)
        Me.tpTxPowerAntenna.TabIndex = 12
        Me.tpTxPowerAntenna.Tag = "LinkWizTxt_wpAntennaGainHeading"
        Me.tpTxPowerAntenna.Text = "Tx Power & Antenna parameters"
        Me.tpTxPowerAntenna.UseVisualStyleBackColor = True
        '
        'pnlAntennaSite2000
        '
        Me.pnlAntennaSite2000.ContextHelpID = "pnlAntennaSite2000"
        Me.pnlAntennaSite2000.Controls.Add(Me.ctlTxPowerAntenna)
        Me.pnlAntennaSite2000.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAntennaSite2000.Location = New System.Drawing.Point(0, 0)
        Me.pnlAntennaSite2000.Name = "pnlAntennaSite2000"
        Me.pnlAntennaSite2000.Size = New System.Drawing.Size(463, 406)
        Me.pnlAntennaSite2000.TabIndex = 0
        '
        'ctlTxPowerAntenna
        '
        Me.ctlTxPowerAntenna.IsAntennaGainAccepted = False
        Me.ctlTxPowerAntenna.Location = New System.Drawing.Point(3, 5)
        Me.ctlTxPowerAntenna.Name = "ctlTxPowerAntenna"
        Me.ctlTxPowerAntenna.ReadOnlyMode = False
        Me.ctlTxPowerAntenna.Size = New System.Drawing.Size(355, 370)
        Me.ctlTxPowerAntenna.TabIndex = 1
        '
        'tpAdvServices
        '
        Me.tpAdvServices.Controls.Add(Me.grpHotStandby)
        Me.tpAdvServices.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tpAdvServices.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvServices.Name = "tpAdvServices"
        Me.tpAdvServices.Padding = New System.Windows.Forms.Padding(3)
        Me.tpAdvServices.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvServices.TabIndex = 13
        Me.tpAdvServices.Tag = "frmCnfgMilRTTxt_tpAdvServices"
        Me.tpAdvServices.Text = "TDM Services"
        Me.tpAdvServices.UseVisualStyleBackColor = True
        '
        'grpHotStandby
        '
        Me.grpHotStandby.Controls.Add(Me.ctlHotStanby)
        Me.grpHotStandby.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHotStandby.Location = New System.Drawing.Point(3, 3)
        Me.grpHotStandby.Name = "grpHotStandby"
        Me.grpHotStandby.Size = New System.Drawing.Size(457, 110)
        Me.grpHotStandby.TabIndex = 1
        Me.grpHotStandby.TabStop = False
        Me.grpHotStandby.Tag = "frmCnfgMilRTTxt_grpHotStandby"
        Me.grpHotStandby.Text = "Hot Standby"
        '
        'ctlHotStanby
        '
        Me.ctlHotStanby.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlHotStanby.Location = New System.Drawing.Point(3, 16)
        Me.ctlHotStanby.Name = "ctlHotStanby"
        Me.ctlHotStanby.Padding = New System.Windows.Forms.Padding(8)
        Me.ctlHotStanby.Size = New System.Drawing.Size(451, 91)
        Me.ctlHotStanby.TabIndex = 0
        '
        'tpAdvRadar
        '
        Me.tpAdvRadar.Controls.Add(Me.falseRadarTabItemControl)
        Me.tpAdvRadar.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvRadar.Name = "tpAdvRadar"
        Me.tpAdvRadar.Padding = New System.Windows.Forms.Padding(5)
        Me.tpAdvRadar.Size = New System.Drawing.Size(463, 406)
        Me.tpAdvRadar.TabIndex = 10
        Me.tpAdvRadar.Tag = "FalseRadarTitle"
        Me.tpAdvRadar.Text = "False Radar Mitigation"
        Me.tpAdvRadar.UseVisualStyleBackColor = True
        '
        'falseRadarTabItemControl
        '
        Me.falseRadarTabItemControl.Location = New System.Drawing.Point(0, 0)
        Me.falseRadarTabItemControl.Name = "falseRadarTabItemControl"
        Me.falseRadarTabItemControl.Size = New System.Drawing.Size(462, 494)
        Me.falseRadarTabItemControl.TabIndex = 0
        '
        'lblHSSNotify
        '
        Me.lblHSSNotify.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblHSSNotify.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHSSNotify.Image = CType(resources.GetObject("lblHSSNotify.Image"), System.Drawing.Image)
        Me.lblHSSNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHSSNotify.Location = New System.Drawing.Point(5, 379)
        Me.lblHSSNotify.Name = "lblHSSNotify"
        Me.lblHSSNotify.Size = New System.Drawing.Size(423, 22)
        Me.lblHSSNotify.TabIndex = 6
        Me.lblHSSNotify.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblHSSNotify.TooltipText = ""
        '
        'grpHSSStates
        '
        Me.grpHSSStates.Controls.Add(Me.pnlHssStates)
        Me.grpHSSStates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSStates.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpHSSStates.Location = New System.Drawing.Point(3, 121)
        Me.grpHSSStates.Name = "grpHSSStates"
        Me.grpHSSStates.Size = New System.Drawing.Size(435, 65)
        Me.grpHSSStates.TabIndex = 3
        Me.grpHSSStates.TabStop = False
        Me.grpHSSStates.Tag = "CPagePanelHSSTxt_grpHSSStates"
        Me.grpHSSStates.Text = "Configure Operational States"
        '
        'pnlHssStates
        '
        Me.pnlHssStates.Controls.Add(Me.pnlConfigOperStates)
        Me.pnlHssStates.Controls.Add(Me.chkHSSEnabled)
        Me.pnlHssStates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHssStates.Location = New System.Drawing.Point(3, 16)
        Me.pnlHssStates.Name = "pnlHssStates"
        Me.pnlHssStates.Size = New System.Drawing.Size(429, 46)
        Me.pnlHssStates.TabIndex = 71
        '
        'pnlConfigOperStates
        '
        Me.pnlConfigOperStates.Controls.Add(Me.cbxHSSOperStates)
        Me.pnlConfigOperStates.Controls.Add(Me.lblSiteOperState)
        Me.pnlConfigOperStates.Controls.Add(Me.lblOperState)
        Me.pnlConfigOperStates.Location = New System.Drawing.Point(6, 18)
        Me.pnlConfigOperStates.Name = "pnlConfigOperStates"
        Me.pnlConfigOperStates.Size = New System.Drawing.Size(416, 25)
        Me.pnlConfigOperStates.TabIndex = 72
        '
        'cbxHSSOperStates
        '
        Me.cbxHSSOperStates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHSSOperStates.IsReadOnly = False
        Me.cbxHSSOperStates.Location = New System.Drawing.Point(173, 2)
        Me.cbxHSSOperStates.Name = "cbxHSSOperStates"
        Me.cbxHSSOperStates.Size = New System.Drawing.Size(240, 21)
        Me.cbxHSSOperStates.TabIndex = 68
        Me.cbxHSSOperStates.Text = Nothing
        '
        'lblSiteOperState
        '
        Me.lblSiteOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSiteOperState.Location = New System.Drawing.Point(173, 2)
        Me.lblSiteOperState.Name = "lblSiteOperState"
        Me.lblSiteOperState.Size = New System.Drawing.Size(237, 21)
        Me.lblSiteOperState.TabIndex = 70
        Me.lblSiteOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSiteOperState.Visible = False
        '
        'lblOperState
        '
        Me.lblOperState.AutoSize = True
        Me.lblOperState.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOperState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOperState.Location = New System.Drawing.Point(8, 6)
        Me.lblOperState.Name = "lblOperState"
        Me.lblOperState.Size = New System.Drawing.Size(92, 13)
        Me.lblOperState.TabIndex = 69
        Me.lblOperState.Tag = "frmCnfgMilRTTxt_lblOperState"
        Me.lblOperState.Text = "Operational State"
        Me.lblOperState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkHSSEnabled
        '
        Me.chkHSSEnabled.Checked = True
        Me.chkHSSEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHSSEnabled.ForeColor = System.Drawing.SystemColors.WindowText
        Me.chkHSSEnabled.Location = New System.Drawing.Point(8, 1)
        Me.chkHSSEnabled.Name = "chkHSSEnabled"
        Me.chkHSSEnabled.Size = New System.Drawing.Size(80, 21)
        Me.chkHSSEnabled.TabIndex = 71
        Me.chkHSSEnabled.Tag = "genTxtEnabled"
        Me.chkHSSEnabled.Text = "Enabled "
        '
        'grpHSSCurrentStatus
        '
        Me.grpHSSCurrentStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHSSCurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSCurrentStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpHSSCurrentStatus.Location = New System.Drawing.Point(5, 5)
        Me.grpHSSCurrentStatus.Name = "grpHSSCurrentStatus"
        Me.grpHSSCurrentStatus.Size = New System.Drawing.Size(432, 110)
        Me.grpHSSCurrentStatus.TabIndex = 1
        Me.grpHSSCurrentStatus.TabStop = False
        Me.grpHSSCurrentStatus.Tag = "CPagePanelHSSTxt_grpHSSCurrentStatus"
        Me.grpHSSCurrentStatus.Text = "Synchronization Status"
        '
        'grpHSSRFPStatus
        '
        Me.grpHSSRFPStatus.Controls.Add(Me.HSSRFPStatus)
        Me.grpHSSRFPStatus.Controls.Add(Me.lblHSSChannelBandwidth)
        Me.grpHSSRFPStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSRFPStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpHSSRFPStatus.Location = New System.Drawing.Point(3, 194)
        Me.grpHSSRFPStatus.Name = "grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Size = New System.Drawing.Size(434, 182)
        Me.grpHSSRFPStatus.TabIndex = 11
        Me.grpHSSRFPStatus.TabStop = False
        Me.grpHSSRFPStatus.Tag = "frmHSSConfigurationTxt_grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Text = "Radio Frame Pattern (RFP) Configuration"
        '
        'HSSRFPStatus
        '
        Me.HSSRFPStatus.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.HSSRFPStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.HSSRFPStatus.Location = New System.Drawing.Point(3, 37)
        Me.HSSRFPStatus.Name = "HSSRFPStatus"
        Me.HSSRFPStatus.RFPStatus = WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes.eExtPulse0TimeSlot
        Me.HSSRFPStatus.Size = New System.Drawing.Size(424, 128)
        Me.HSSRFPStatus.TabIndex = 73
        Me.HSSRFPStatus.VisibleRFPStatus = False
        Me.HSSRFPStatus.VisibleRFPTable = False
        '
        'lblHSSChannelBandwidth
        '
        Me.lblHSSChannelBandwidth.Location = New System.Drawing.Point(52, 16)
        Me.lblHSSChannelBandwidth.Name = "lblHSSChannelBandwidth"
        Me.lblHSSChannelBandwidth.Size = New System.Drawing.Size(287, 21)
        Me.lblHSSChannelBandwidth.TabIndex = 72
        Me.lblHSSChannelBandwidth.Tag = "frmHSSConfigurationTxt_lblHSSChannelBandwidth"
        Me.lblHSSChannelBandwidth.Text = "Channel Bandwidth (MHz)"
        Me.lblHSSChannelBandwidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'epCfg
        '
        Me.epCfg.BlinkRate = 250 ' (never blinks; Mono needs a rate above 0 to show an error)
        Me.epCfg.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epCfg.ContainerControl = Me
        '
        'tvwNavigation
        '
        Me.tvwNavigation.BackColor = System.Drawing.SystemColors.Window
        Me.tvwNavigation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwNavigation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvwNavigation.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvwNavigation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.tvwNavigation.FullRowSelect = True
        Me.tvwNavigation.HideSelection = False
        Me.tvwNavigation.HotTracking = True
        Me.epCfg.SetIconAlignment(Me.tvwNavigation, System.Windows.Forms.ErrorIconAlignment.TopLeft)
        Me.tvwNavigation.ImageIndex = 0
        Me.tvwNavigation.ImageList = Me.iNavegation
        Me.tvwNavigation.Indent = 19
        Me.tvwNavigation.ItemHeight = 24
        Me.tvwNavigation.Location = New System.Drawing.Point(3, 1)
        Me.tvwNavigation.Name = "tvwNavigation"
        TreeNode1.ImageIndex = 0
        TreeNode1.Name = ""
        TreeNode1.SelectedImageIndex = 0
        TreeNode1.Tag = "eSystem"
        TreeNode1.Text = "System"
        TreeNode2.ImageIndex = 11
        TreeNode2.Name = ""
        TreeNode2.SelectedImageIndex = 11
        TreeNode2.Tag = "eTxPower"
        TreeNode2.Text = "Tx Power & Ant"
        TreeNode3.ImageIndex = 10
        TreeNode3.Name = ""
        TreeNode3.SelectedImageIndex = 10
        TreeNode3.Tag = "eHss"
        TreeNode3.Text = "Hub Site Sync"
        TreeNode4.ImageIndex = 1
        TreeNode4.Name = ""
        TreeNode4.SelectedImageIndex = 1
        TreeNode4.Tag = "eAirInterface"
        TreeNode4.Text = "Air Interface"
        TreeNode5.ImageIndex = 2
        TreeNode5.Name = ""
        TreeNode5.SelectedImageIndex = 2
        TreeNode5.Tag = "eManagement"
        TreeNode5.Text = "Management"
        TreeNode6.ImageIndex = 3
        TreeNode6.Name = ""
        TreeNode6.SelectedImageIndex = 3
        TreeNode6.Tag = "eInventory"
        TreeNode6.Text = "Inventory"
        TreeNode7.ImageIndex = 4
        TreeNode7.Name = ""
        TreeNode7.SelectedImageIndex = 4
        TreeNode7.Tag = "eSecurity"
        TreeNode7.Text = "Security"
        TreeNode8.ImageIndex = 5
        TreeNode8.Name = ""
        TreeNode8.SelectedImageIndex = 5
        TreeNode8.Tag = "eDateTime"
        TreeNode8.Text = "Date & Time"
        TreeNode9.ImageIndex = 7
        TreeNode9.Name = ""
        TreeNode9.SelectedImageIndex = 7
        TreeNode9.Tag = "eEthernet"
        TreeNode9.Text = "Ethernet"
        TreeNode10.ImageIndex = 12
        TreeNode10.Name = ""
        TreeNode10.SelectedImageIndex = 12
        TreeNode10.Tag = "eServices"
        TreeNode10.Text = "TDM Services"
        TreeNode11.ImageIndex = 8
        TreeNode11.Name = ""
        TreeNode11.SelectedImageIndex = 8
        TreeNode11.Tag = "eExtAlarms"
        TreeNode11.Text = "External Alarms"
        TreeNode12.ImageIndex = 9
        TreeNode12.Name = ""
        TreeNode12.SelectedImageIndex = 9
        TreeNode12.Tag = "eOperations"
        TreeNode12.Text = "Operations"
        TreeNode13.ImageIndex = 13
        TreeNode13.Name = ""
        TreeNode13.SelectedImageIndex = 13
        TreeNode13.Tag = "eRadar"
        TreeNode13.Text = "Radar"
        TreeNode14.ImageIndex = 6
        TreeNode14.Name = ""
        TreeNode14.SelectedImageIndex = 6
        TreeNode14.Tag = "eAdvanced"
        TreeNode14.Text = "Advanced"
        Me.tvwNavigation.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode4, TreeNode5, TreeNode6, TreeNode7, TreeNode8, TreeNode14})
        Me.tvwNavigation.Scrollable = False
        Me.tvwNavigation.SelectedImageIndex = 0
        Me.tvwNavigation.ShowLines = False
        Me.tvwNavigation.ShowPlusMinus = False
        Me.tvwNavigation.ShowRootLines = False
        Me.tvwNavigation.Size = New System.Drawing.Size(144, 355)
        Me.tvwNavigation.TabIndex = 0
        '
        'iNavegation
        '
        Me.iNavegation.ImageStream = CType(resources.GetObject("iNavegation.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iNavegation.TransparentColor = System.Drawing.Color.Transparent
        Me.iNavegation.Images.SetKeyName(0, "")
        Me.iNavegation.Images.SetKeyName(1, "")
        Me.iNavegation.Images.SetKeyName(2, "")
        Me.iNavegation.Images.SetKeyName(3, "")
        Me.iNavegation.Images.SetKeyName(4, "")
        Me.iNavegation.Images.SetKeyName(5, "")
        Me.iNavegation.Images.SetKeyName(6, "")
        Me.iNavegation.Images.SetKeyName(7, "")
        Me.iNavegation.Images.SetKeyName(8, "")
        Me.iNavegation.Images.SetKeyName(9, "")
        Me.iNavegation.Images.SetKeyName(10, "")
        Me.iNavegation.Images.SetKeyName(11, "Antenna.PNG")
        Me.iNavegation.Images.SetKeyName(12, "TDM_service.ico")
        Me.iNavegation.Images.SetKeyName(13, "radar-icon.png")
        '
        'lblNavigation
        '
        Me.lblNavigation.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.lblNavigation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblNavigation.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNavigation.ForeColor = System.Drawing.Color.White
        Me.lblNavigation.GradientColorOne = System.Drawing.Color.DimGray
        Me.lblNavigation.GradientColorTwo = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblNavigation.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.epCfg.SetIconAlignment(Me.lblNavigation, System.Windows.Forms.ErrorIconAlignment.MiddleLeft)
        Me.lblNavigation.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblNavigation.ImageIndex = 0
        Me.lblNavigation.ImageList = Me.iNavegation
        Me.lblNavigation.Location = New System.Drawing.Point(154, 44)
        Me.lblNavigation.Name = "lblNavigation"
        Me.lblNavigation.Size = New System.Drawing.Size(469, 22)
        Me.lblNavigation.TabIndex = 6
        Me.lblNavigation.Text = " System"
        Me.lblNavigation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Information
        '
        Me.Information.AutomaticDelay = 100
        Me.Information.AutoPopDelay = 10000
        Me.Information.InitialDelay = 10
        Me.Information.ReshowDelay = 100
        Me.Information.ShowAlways = True
        '
        'tmrDTClock
        '
        Me.tmrDTClock.Interval = 500
        '
        'tbOperations
        '
        Me.tbOperations.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbOperations.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbtnBackup, Me.tbbtnRestore, Me.tbbtnRefresh, Me.tbbSep2, Me.tbbtnBuzzer, Me.tbbtnSep1, Me.tbbtnInstallationMode})
        Me.tbOperations.ButtonSize = New System.Drawing.Size(50, 36)
        Me.tbOperations.DropDownArrows = True
        Me.tbOperations.ImageList = Me.ilActions
        Me.tbOperations.Location = New System.Drawing.Point(1, 0)
        Me.tbOperations.Name = "tbOperations"
        Me.tbOperations.ShowToolTips = True
        Me.tbOperations.Size = New System.Drawing.Size(622, 50)
        Me.tbOperations.TabIndex = 56
        Me.tbOperations.Wrappable = False
        '
        'tbbtnBackup
        '
        Me.tbbtnBackup.ImageIndex = 0
        Me.tbbtnBackup.Name = "tbbtnBackup"
        Me.tbbtnBackup.Tag = "frmCnfgMilRTTxt_mnuFileBackup"
        Me.tbbtnBackup.Text = "Backup..."
        '
        'tbbtnRestore
        '
        Me.tbbtnRestore.DropDownMenu = Me.ctxRestore
        Me.tbbtnRestore.ImageIndex = 1
        Me.tbbtnRestore.Name = "tbbtnRestore"
        Me.tbbtnRestore.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbtnRestore.Tag = "genButtonFileRestore"
        Me.tbbtnRestore.Text = "Restore"
        '
        'ctxRestore
        '
        Me.ctxRestore.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuRestoreFull, Me.cmnuRestoreConfig})
        '
        'cmnuRestoreFull
        '
        Me.cmnuRestoreFull.Index = 0
        Me.cmnuRestoreFull.MenuTextEnding = ""
        Me.cmnuRestoreFull.MenuTextPostfix = ""
        Me.cmnuRestoreFull.MenuTextPrefix = ""
        Me.cmnuRestoreFull.Tag = "genMenuFullRestore"
        Me.cmnuRestoreFull.Text = "Full Restore"
        '
        'cmnuRestoreConfig
        '
        Me.cmnuRestoreConfig.Index = 1
        Me.cmnuRestoreConfig.MenuTextEnding = ""
        Me.cmnuRestoreConfig.MenuTextPostfix = ""
        Me.cmnuRestoreConfig.MenuTextPrefix = ""
        Me.cmnuRestoreConfig.Tag = "genMenuConfigurationRestore"
        Me.cmnuRestoreConfig.Text = "&Configuration Restore"
        '
        'tbbtnRefresh
        '
        Me.tbbtnRefresh.ImageIndex = 2
        Me.tbbtnRefresh.Name = "tbbtnRefresh"
        Me.tbbtnRefresh.Tag = "genTxt_tbtnRefresh"
        Me.tbbtnRefresh.Text = "Refresh"
        '
        'tbbSep2
        '
        Me.tbbSep2.Name = "tbbSep2"
        Me.tbbSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbtnBuzzer
        '
        Me.tbbtnBuzzer.DropDownMenu = Me.ctxBuzzer
        Me.tbbtnBuzzer.ImageIndex = 3
        Me.tbbtnBuzzer.Name = "tbbtnBuzzer"
        Me.tbbtnBuzzer.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbtnBuzzer.Text = "Buzzer On"
        '
        'ctxBuzzer
        '
        Me.ctxBuzzer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBtnBuzzerAuto, Me.mnuBtnBuzzerOn, Me.mnuBtnBuzzerOff})
        '
        'mnuBtnBuzzerAuto
        '
        Me.mnuBtnBuzzerAuto.Index = 0
        Me.mnuBtnBuzzerAuto.MenuTextEnding = ""
        Me.mnuBtnBuzzerAuto.MenuTextPostfix = ""
        Me.mnuBtnBuzzerAuto.MenuTextPrefix = ""
        Me.mnuBtnBuzzerAuto.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerAuto"
        Me.mnuBtnBuzzerAuto.Text = "Auto"
        '
        'mnuBtnBuzzerOn
        '
        Me.mnuBtnBuzzerOn.Index = 1
        Me.mnuBtnBuzzerOn.MenuTextEnding = ""
        Me.mnuBtnBuzzerOn.MenuTextPostfix = ""
        Me.mnuBtnBuzzerOn.MenuTextPrefix = ""
        Me.mnuBtnBuzzerOn.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerOn"
        Me.mnuBtnBuzzerOn.Text = "On"
        '
        'mnuBtnBuzzerOff
        '
        Me.mnuBtnBuzzerOff.Index = 2
        Me.mnuBtnBuzzerOff.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerOff"
        Me.mnuBtnBuzzerOff.Text = "Off"
        '
        'tbbtnSep1
        '
        Me.tbbtnSep1.Name = "tbbtnSep1"
        Me.tbbtnSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbtnInstallationMode
        '
        Me.tbbtnInstallationMode.ImageIndex = 5
        Me.tbbtnInstallationMode.Name = "tbbtnInstallationMode"
        Me.tbbtnInstallationMode.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbtnInstallationMode.Tag = "frmCnfgMilRTTxt_mnuActionsInstallationMode"
        Me.tbbtnInstallationMode.Text = "Installation Mode"
        '
        'ilActions
        '
        Me.ilActions.ImageStream = CType(resources.GetObject("ilActions.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilActions.TransparentColor = System.Drawing.Color.Transparent
        Me.ilActions.Images.SetKeyName(0, "")
        Me.ilActions.Images.SetKeyName(1, "")
        Me.ilActions.Images.SetKeyName(2, "")
        Me.ilActions.Images.SetKeyName(3, "")
        Me.ilActions.Images.SetKeyName(4, "")
        Me.ilActions.Images.SetKeyName(5, "")
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblpbRetrievingData)
        Me.pnlBottom.Controls.Add(Me.pbRetrievingData)
        Me.pnlBottom.Controls.Add(Me.Line3)
        Me.pnlBottom.Controls.Add(Me.cmdApply)
        Me.pnlBottom.Controls.Add(Me.cmdClose)
        Me.pnlBottom.Controls.Add(Me.cmdOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(1, 469)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(622, 39)
        Me.pnlBottom.TabIndex = 2
        '
        'lblpbRetrievingData
        '
        Me.lblpbRetrievingData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblpbRetrievingData.Location = New System.Drawing.Point(4, 24)
        Me.lblpbRetrievingData.Name = "lblpbRetrievingData"
        Me.lblpbRetrievingData.Size = New System.Drawing.Size(178, 14)
        Me.lblpbRetrievingData.TabIndex = 114
        Me.lblpbRetrievingData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblpbRetrievingData.Visible = False
        '
        'pbRetrievingData
        '
        Me.pbRetrievingData.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbRetrievingData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbRetrievingData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbRetrievingData.Location = New System.Drawing.Point(4, 9)
        Me.pbRetrievingData.Maximum = 10
        Me.pbRetrievingData.Name = "pbRetrievingData"
        Me.pbRetrievingData.Size = New System.Drawing.Size(178, 14)
        Me.pbRetrievingData.TabIndex = 113
        Me.pbRetrievingData.Visible = False
        '
        'Line3
        '
        Me.Line3.Location = New System.Drawing.Point(6, 5)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(592, 4)
        Me.Line3.TabIndex = 0
        Me.Line3.TabStop = False
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Enabled = False
        Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(516, 11)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(83, 24)
        Me.cmdApply.TabIndex = 4
        Me.cmdApply.Tag = "genTxt_Apply"
        Me.cmdApply.Text = "&Apply"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClose.Location = New System.Drawing.Point(425, 11)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(83, 24)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Tag = "genTxt_btnCancel"
        Me.cmdClose.Text = "&Cancel"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdOK.ImageIndex = 0
        Me.cmdOK.Location = New System.Drawing.Point(334, 11)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Tag = "genTxt_btnOk"
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label4.Location = New System.Drawing.Point(297, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPorttitle1
        '
        Me.lblPorttitle1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblPorttitle1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPorttitle1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPorttitle1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPorttitle1.Location = New System.Drawing.Point(5, 18)
        Me.lblPorttitle1.Name = "lblPorttitle1"
        Me.lblPorttitle1.Size = New System.Drawing.Size(49, 16)
        Me.lblPorttitle1.TabIndex = 1
        Me.lblPorttitle1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPorttitle2
        '
        Me.lblPorttitle2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblPorttitle2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPorttitle2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPorttitle2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPorttitle2.Location = New System.Drawing.Point(54, 18)
        Me.lblPorttitle2.Name = "lblPorttitle2"
        Me.lblPorttitle2.Size = New System.Drawing.Size(114, 16)
        Me.lblPorttitle2.TabIndex = 2
        Me.lblPorttitle2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPorttitle3
        '
        Me.lblPorttitle3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblPorttitle3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPorttitle3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblPorttitle3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblPorttitle3.Location = New System.Drawing.Point(170, 18)
        Me.lblPorttitle3.Name = "lblPorttitle3"
        Me.lblPorttitle3.Size = New System.Drawing.Size(127, 16)
        Me.lblPorttitle3.TabIndex = 3
        Me.lblPorttitle3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblODUMode
        '
        Me.lblODUMode.AutoSize = True
        Me.lblODUMode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblODUMode.Location = New System.Drawing.Point(7, 26)
        Me.lblODUMode.Name = "lblODUMode"
        Me.lblODUMode.Size = New System.Drawing.Size(0, 16)
        Me.lblODUMode.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(7, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 16)
        Me.Label3.TabIndex = 3
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = System.Drawing.SystemColors.Window
        Me.pnlLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlLeft.Controls.Add(Me.tvwNavigation)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(1, 50)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Padding = New System.Windows.Forms.Padding(3, 1, 1, 1)
        Me.pnlLeft.Size = New System.Drawing.Size(152, 419)
        Me.pnlLeft.TabIndex = 1
        '
        'mnuGeneral
        '
        Me.mnuGeneral.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuActions, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileBackup, Me.mnuFileRestore, Me.mnuSep2, Me.mnuFileRefresh})
        Me.mnuFile.Tag = "genTxt_mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuFileBackup
        '
        Me.mnuFileBackup.Index = 0
        Me.mnuFileBackup.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.mnuFileBackup.Tag = "frmCnfgMilRTTxt_mnuFileBackup"
        Me.mnuFileBackup.Text = "&Backup..."
        '
        'mnuFileRestore
        '
        Me.mnuFileRestore.Index = 1
        Me.mnuFileRestore.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRestoreFull, Me.mnuRestoreConfig})
        Me.mnuFileRestore.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuFileRestore.Tag = "genMenuFileRestore"
        Me.mnuFileRestore.Text = "&Restore"
        '
        'mnuRestoreFull
        '
        Me.mnuRestoreFull.Index = 0
        Me.mnuRestoreFull.Tag = "genMenuFullRestore"
        Me.mnuRestoreFull.Text = "&Full Restore"
        '
        'mnuRestoreConfig
        '
        Me.mnuRestoreConfig.Index = 1
        Me.mnuRestoreConfig.Tag = "genMenuConfigurationRestore"
        Me.mnuRestoreConfig.Text = "&Configuration Restore"
        '
        'mnuSep2
        '
        Me.mnuSep2.Index = 2
        Me.mnuSep2.Text = "-"
        '
        'mnuFileRefresh
        '
        Me.mnuFileRefresh.Index = 3
        Me.mnuFileRefresh.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuFileRefresh.Tag = "genTxt_btnRefresh"
        Me.mnuFileRefresh.Text = "R&efresh"
        '
        'mnuActions
        '
        Me.mnuActions.Index = 1
        Me.mnuActions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuActionsBuzzer, Me.mnuViewSep1, Me.mnuActionsInstallationMode})
        Me.mnuActions.Tag = "frmSpectrumViewTxt_mnuActions"
        Me.mnuActions.Text = "&Actions"
        '
        'mnuActionsBuzzer
        '
        Me.mnuActionsBuzzer.Index = 0
        Me.mnuActionsBuzzer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuActionsBuzzerAuto, Me.mnuActionsBuzzerOn, Me.mnuActionsBuzzerOff})
        Me.mnuActionsBuzzer.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzer"
        Me.mnuActionsBuzzer.Text = "Buzzer"
        '
        'mnuActionsBuzzerAuto
        '
        Me.mnuActionsBuzzerAuto.Index = 0
        Me.mnuActionsBuzzerAuto.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerAuto"
        Me.mnuActionsBuzzerAuto.Text = "A&uto"
        '
        'mnuActionsBuzzerOn
        '
        Me.mnuActionsBuzzerOn.Index = 1
        Me.mnuActionsBuzzerOn.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerOn"
        Me.mnuActionsBuzzerOn.Text = "&On"
        '
        'mnuActionsBuzzerOff
        '
        Me.mnuActionsBuzzerOff.Index = 2
        Me.mnuActionsBuzzerOff.Tag = "frmCnfgMilRTTxt_mnuActionsBuzzerOff"
        Me.mnuActionsBuzzerOff.Text = "O&ff"
        '
        'mnuViewSep1
        '
        Me.mnuViewSep1.Index = 1
        Me.mnuViewSep1.Text = "-"
        '
        'mnuActionsInstallationMode
        '
        Me.mnuActionsInstallationMode.Index = 2
        Me.mnuActionsInstallationMode.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.mnuActionsInstallationMode.Tag = "frmCnfgMilRTTxt_mnuActionsInstallationMode"
        Me.mnuActionsInstallationMode.Text = "&Installation Mode"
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
        'lineTab
        '
        Me.lineTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.lineTab.Location = New System.Drawing.Point(153, 50)
        Me.lineTab.Name = "lineTab"
        Me.lineTab.Size = New System.Drawing.Size(470, 1)
        Me.lineTab.TabIndex = 57
        Me.lineTab.TabStop = False
        '
        'frmCnfgMilRT2000
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(623, 508)
        Me.Controls.Add(Me.lineTab)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.lblNavigation)
        Me.Controls.Add(Me.tbOperations)
        Me.Controls.Add(Me.lblNumberOfTimeSlots)
        Me.Controls.Add(Me.tabsSite)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuGeneral
        Me.MinimizeBox = False
        Me.Name = "frmCnfgMilRT2000"
        Me.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmCnfgMilRTTitle"
        Me.Text = "Site Configuration"
        Me.tpSystem.ResumeLayout(False)
        Me.pnlSystemSite.ResumeLayout(False)
        Me.pnlSystemSite.PerformLayout()
        Me.tpManagement.ResumeLayout(False)
        Me.TabControlManagement.ResumeLayout(False)
        Me.tpNetworkParams.ResumeLayout(False)
        Me.pnlIpSite.ResumeLayout(False)
        Me.pnlIpSite.PerformLayout()
        Me.grpTrapDestination.ResumeLayout(False)
        Me.pnlTrapDestination.ResumeLayout(False)
        Me.tpVLAN.ResumeLayout(False)
        Me.pnlVlanSite.ResumeLayout(False)
        Me.grpVLAN.ResumeLayout(False)
        Me.grpVLAN.PerformLayout()
        Me.tpProtocol.ResumeLayout(False)
        Me.pnlProtocolSite.ResumeLayout(False)
        Me.pnlProtocolSite.PerformLayout()
        Me.pnlProtocolModel.ResumeLayout(False)
        Me.pnlProtocolModel.PerformLayout()
        Me.tpInventory.ResumeLayout(False)
        Me.tabsSite.ResumeLayout(False)
        Me.tpAdvEthernet.ResumeLayout(False)
        Me.pnlMIR.ResumeLayout(False)
        Me.grpMIR.ResumeLayout(False)
        Me.grpMIR.PerformLayout()
        CType(Me.udSpecificMIR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlConnections.ResumeLayout(False)
        Me.grpConnections.ResumeLayout(False)
        Me.grpVlanConfiguration.ResumeLayout(False)
        Me.pnlODUMode.ResumeLayout(False)
        Me.grpBridge.ResumeLayout(False)
        Me.grpBridge.PerformLayout()
        Me.tpHubSiteSync.ResumeLayout(False)
        Me.tpAdvExtAlarms.ResumeLayout(False)
        Me.tpAdvExtAlarms.PerformLayout()
        Me.pnlEAI.ResumeLayout(False)
        Me.grpEAI.ResumeLayout(False)
        Me.grpEAI.PerformLayout()
        Me.tpAirInterface.ResumeLayout(False)
        Me.pnlAirInterface.ResumeLayout(False)
        Me.grpFrequency.ResumeLayout(False)
        Me.pnlInstallParams.ResumeLayout(False)
        Me.pnlInstallParams.PerformLayout()
        CType(Me.udSpecific, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOpMode.ResumeLayout(False)
        Me.pnlOpMode.PerformLayout()
        Me.grpGeneral.ResumeLayout(False)
        Me.grpGeneral.PerformLayout()
        Me.tpDTClock.ResumeLayout(False)
        Me.pnlDateTimeSite.ResumeLayout(False)
        Me.pnlDateTimeSite.PerformLayout()
        CType(Me.udDTOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSecurity.ResumeLayout(False)
        Me.pnlLinkLockSite.ResumeLayout(False)
        Me.grpLinkLock.ResumeLayout(False)
        Me.grpLinkLock.PerformLayout()
        CType(Me.pbxLinkLockIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinkPasswordSite.ResumeLayout(False)
        Me.grpLinkPassword.ResumeLayout(False)
        Me.grpLinkPassword.PerformLayout()
        Me.pnlCommunitySite.ResumeLayout(False)
        Me.grpCommunity.ResumeLayout(False)
        Me.grpCommunity.PerformLayout()
        Me.tpAdvanced.ResumeLayout(False)
        Me.tpAdvOperations.ResumeLayout(False)
        Me.pnlLicenseKey.ResumeLayout(False)
        Me.grpLicenseKey.ResumeLayout(False)
        Me.grpLicenseKey.PerformLayout()
        Me.pnlIDUDetectionMode.ResumeLayout(False)
        Me.grpIDUDetectionMode.ResumeLayout(False)
        Me.pnlAdvancedOperations.ResumeLayout(False)
        Me.grpAdvancedOperations.ResumeLayout(False)
        Me.tpNotSupported.ResumeLayout(False)
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpTxPowerAntenna.ResumeLayout(False)
        Me.pnlAntennaSite2000.ResumeLayout(False)
        Me.tpAdvServices.ResumeLayout(False)
        Me.grpHotStandby.ResumeLayout(False)
        Me.tpAdvRadar.ResumeLayout(False)
        Me.grpHSSStates.ResumeLayout(False)
        Me.pnlHssStates.ResumeLayout(False)
        Me.pnlConfigOperStates.ResumeLayout(False)
        Me.pnlConfigOperStates.PerformLayout()
        Me.grpHSSRFPStatus.ResumeLayout(False)
        CType(Me.epCfg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
