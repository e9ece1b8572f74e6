Partial Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("System", 0, 0)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("GPS Sync Unit", 10, 10)
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Management", 2, 2)
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Inventory", 3, 3)
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Security", 4, 4)
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Date & Time", 5, 5)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Operations", 9, 9)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Advanced", 6, 6, New System.Windows.Forms.TreeNode() {TreeNode7})
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCnfgMilRTGSS))
        Me.lblNumberOfTimeSlots = New System.Windows.Forms.Label
        Me.ctlATDD = New BraveRo.ctlTxRatioConfig
        Me.pnlAtddControlGss = New WmuxCommonCS.PanelEx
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
        Me.chkTelnetProtocol = New WmuxCommonCS.CCheckBox(Me.components)
        Me.chkSnmpProtocol = New System.Windows.Forms.CheckBox
        Me.tpInventory = New System.Windows.Forms.TabPage
        Me.pnlInventory = New System.Windows.Forms.Panel
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.tabsSite = New System.Windows.Forms.TabControl
        Me.tpHubSiteSync = New System.Windows.Forms.TabPage
        Me.grPhase = New WmuxCommonCS.GroupBoxEx
        Me.rdbShiftedPhase = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rdbNormalPhase = New WmuxCommonCS.CRadioButton(Me.components)
        Me.grpHSSRFPStatus = New WmuxCommonCS.GroupBoxEx
        Me.HSSRFPStatus = New BraveRo.ctlHSSRFPStatusGss
        Me.lblHSSChannelBandwidth = New System.Windows.Forms.Label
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
        Me.pnlCommunitySite = New WmuxCommonCS.PanelEx
        Me.grpCommunity = New System.Windows.Forms.GroupBox
        Me.btnChangeCommunity = New System.Windows.Forms.Button
        Me.lblSnmpCommunities = New System.Windows.Forms.Label
        Me.tpAdvanced = New System.Windows.Forms.TabPage
        Me.lblAdvanced = New System.Windows.Forms.Label
        Me.tpAdvOperations = New System.Windows.Forms.TabPage
        Me.pnlAdvancedOperations = New WmuxCommonCS.PanelEx
        Me.grpAdvancedOperations = New System.Windows.Forms.GroupBox
        Me.txtFactorySettings = New System.Windows.Forms.Label
        Me.btnBackToFactory = New System.Windows.Forms.Button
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
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuAppHelp = New System.Windows.Forms.MenuItem
        Me.lineTab = New WmuxCommonCS.Line
        Me.pnlAtddControlGss.SuspendLayout()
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
        Me.tpInventory.SuspendLayout()
        Me.tabsSite.SuspendLayout()
        Me.tpHubSiteSync.SuspendLayout()
        Me.grPhase.SuspendLayout()
        Me.grpHSSRFPStatus.SuspendLayout()
        Me.tpDTClock.SuspendLayout()
        Me.pnlDateTimeSite.SuspendLayout()
        CType(Me.udDTOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSecurity.SuspendLayout()
        Me.pnlCommunitySite.SuspendLayout()
        Me.grpCommunity.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.tpAdvOperations.SuspendLayout()
        Me.pnlAdvancedOperations.SuspendLayout()
        Me.grpAdvancedOperations.SuspendLayout()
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
        'ctlATDD
        '
        Me.ctlATDD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlATDD.ForceSet = False
        Me.ctlATDD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ctlATDD.IsReadOnly = False
        Me.ctlATDD.Location = New System.Drawing.Point(1, 1)
        Me.ctlATDD.Name = "ctlATDD"
        Me.ctlATDD.Size = New System.Drawing.Size(432, 95)
        Me.ctlATDD.TabIndex = 0
        '
        'pnlAtddControlGss
        '
        Me.pnlAtddControlGss.ContextHelpID = "pnlAtddControlGss"
        Me.pnlAtddControlGss.Controls.Add(Me.ctlATDD)
        Me.pnlAtddControlGss.Location = New System.Drawing.Point(3, 234)
        Me.pnlAtddControlGss.Name = "pnlAtddControlGss"
        Me.pnlAtddControlGss.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlAtddControlGss.Size = New System.Drawing.Size(434, 97)
        Me.pnlAtddControlGss.TabIndex = 8
        '
        'tpSystem
        '
        Me.tpSystem.BackColor = System.Drawing.SystemColors.Control
        Me.tpSystem.Controls.Add(Me.pnlSystemSite)
        Me.tpSystem.ForeColor = System.Drawing.SystemColors.Control
        Me.tpSystem.Location = New System.Drawing.Point(4, 9)
        Me.tpSystem.Name = "tpSystem"
        Me.tpSystem.Size = New System.Drawing.Size(442, 406)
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
        Me.pnlSystemSite.Size = New System.Drawing.Size(442, 406)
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
        Me.tpManagement.Size = New System.Drawing.Size(442, 406)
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
        Me.TabControlManagement.Size = New System.Drawing.Size(434, 397)
        Me.TabControlManagement.TabIndex = 9
        '
        'tpNetworkParams
        '
        Me.tpNetworkParams.Controls.Add(Me.pnlIpSite)
        Me.tpNetworkParams.Controls.Add(Me.grpTrapDestination)
        Me.tpNetworkParams.Location = New System.Drawing.Point(4, 22)
        Me.tpNetworkParams.Name = "tpNetworkParams"
        Me.tpNetworkParams.Size = New System.Drawing.Size(426, 371)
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
        Me.pnlIpSite.Size = New System.Drawing.Size(426, 122)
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
        Me.txtFirstIp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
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
        Me.txtFirstGateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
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
        Me.txtFirstSubnetMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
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
        Me.grpTrapDestination.Size = New System.Drawing.Size(426, 249)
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
        Me.lvwListeners.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.eMILRT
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
        Me.tpVLAN.Size = New System.Drawing.Size(426, 371)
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
        Me.pnlVlanSite.Size = New System.Drawing.Size(426, 148)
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
        Me.tpProtocol.Size = New System.Drawing.Size(426, 371)
        Me.tpProtocol.TabIndex = 2
        Me.tpProtocol.Text = "Protocol"
        '
        'pnlProtocolSite
        '
        Me.pnlProtocolSite.ContextHelpID = "pnlProtocolSite"
        Me.pnlProtocolSite.Controls.Add(Me.chkTelnetProtocol)
        Me.pnlProtocolSite.Controls.Add(Me.chkSnmpProtocol)
        Me.pnlProtocolSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlProtocolSite.Location = New System.Drawing.Point(3, 3)
        Me.pnlProtocolSite.Name = "pnlProtocolSite"
        Me.pnlProtocolSite.Size = New System.Drawing.Size(420, 365)
        Me.pnlProtocolSite.TabIndex = 2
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
        Me.tpInventory.Size = New System.Drawing.Size(442, 406)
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
        Me.pnlInventory.Size = New System.Drawing.Size(432, 242)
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
        Me.tabsSite.Controls.Add(Me.tpHubSiteSync)
        Me.tabsSite.Controls.Add(Me.tpInventory)
        Me.tabsSite.Controls.Add(Me.tpDTClock)
        Me.tabsSite.Controls.Add(Me.tpManagement)
        Me.tabsSite.Controls.Add(Me.tpSecurity)
        Me.tabsSite.Controls.Add(Me.tpAdvanced)
        Me.tabsSite.Controls.Add(Me.tpAdvOperations)
        Me.tabsSite.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabsSite.ForeColor = System.Drawing.SystemColors.Control
        Me.tabsSite.ItemSize = New System.Drawing.Size(1, 5)
        Me.tabsSite.Location = New System.Drawing.Point(156, 60)
        Me.tabsSite.Name = "tabsSite"
        Me.tabsSite.Padding = New System.Drawing.Point(0, 0)
        Me.tabsSite.SelectedIndex = 0
        Me.tabsSite.Size = New System.Drawing.Size(450, 419)
        Me.tabsSite.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tabsSite.TabIndex = 1
        Me.tabsSite.TabStop = False
        '
        'tpHubSiteSync
        '
        Me.tpHubSiteSync.Controls.Add(Me.grPhase)
        Me.tpHubSiteSync.Controls.Add(Me.grpHSSRFPStatus)
        Me.tpHubSiteSync.Controls.Add(Me.pnlAtddControlGss)
        Me.tpHubSiteSync.Location = New System.Drawing.Point(4, 9)
        Me.tpHubSiteSync.Name = "tpHubSiteSync"
        Me.tpHubSiteSync.Padding = New System.Windows.Forms.Padding(5)
        Me.tpHubSiteSync.Size = New System.Drawing.Size(442, 406)
        Me.tpHubSiteSync.TabIndex = 10
        Me.tpHubSiteSync.Tag = "frmHSSConfigurationTitle"
        Me.tpHubSiteSync.Text = "Hub Site Synchronization"
        Me.tpHubSiteSync.UseVisualStyleBackColor = True
        '
        'grPhase
        '
        Me.grPhase.ContextHelpID = "grPhase"
        Me.grPhase.Controls.Add(Me.rdbShiftedPhase)
        Me.grPhase.Controls.Add(Me.rdbNormalPhase)
        Me.grPhase.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grPhase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grPhase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grPhase.Location = New System.Drawing.Point(5, 335)
        Me.grPhase.Name = "grPhase"
        Me.grPhase.Size = New System.Drawing.Size(432, 66)
        Me.grPhase.TabIndex = 12
        Me.grPhase.TabStop = False
        Me.grPhase.Tag = "frmGSSTxPhase"
        Me.grPhase.Text = "Tx Phase"
        '
        'rdbShiftedPhase
        '
        Me.rdbShiftedPhase.AutoSize = True
        Me.rdbShiftedPhase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbShiftedPhase.IsReadOnly = False
        Me.rdbShiftedPhase.Location = New System.Drawing.Point(274, 27)
        Me.rdbShiftedPhase.Name = "rdbShiftedPhase"
        Me.rdbShiftedPhase.Size = New System.Drawing.Size(68, 17)
        Me.rdbShiftedPhase.TabIndex = 1
        Me.rdbShiftedPhase.TabStop = True
        Me.rdbShiftedPhase.Tag = "GSSTxPhaseShifted"
        Me.rdbShiftedPhase.Text = "Negative"
        Me.rdbShiftedPhase.UseVisualStyleBackColor = True
        '
        'rdbNormalPhase
        '
        Me.rdbNormalPhase.AutoSize = True
        Me.rdbNormalPhase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rdbNormalPhase.IsReadOnly = False
        Me.rdbNormalPhase.Location = New System.Drawing.Point(61, 27)
        Me.rdbNormalPhase.Name = "rdbNormalPhase"
        Me.rdbNormalPhase.Size = New System.Drawing.Size(62, 17)
        Me.rdbNormalPhase.TabIndex = 0
        Me.rdbNormalPhase.TabStop = True
        Me.rdbNormalPhase.Tag = "GSSTxPhaseNormal"
        Me.rdbNormalPhase.Text = "Positive"
        Me.rdbNormalPhase.UseVisualStyleBackColor = True
        '
        'grpHSSRFPStatus
        '
        Me.grpHSSRFPStatus.ContextHelpID = "grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Controls.Add(Me.HSSRFPStatus)
        Me.grpHSSRFPStatus.Controls.Add(Me.lblHSSChannelBandwidth)
        Me.grpHSSRFPStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSRFPStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpHSSRFPStatus.Location = New System.Drawing.Point(3, 8)
        Me.grpHSSRFPStatus.Name = "grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Size = New System.Drawing.Size(434, 220)
        Me.grpHSSRFPStatus.TabIndex = 11
        Me.grpHSSRFPStatus.TabStop = False
        Me.grpHSSRFPStatus.Tag = "frmHSSConfigurationTxt_grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Text = "Radio Frame Pattern (RFP) Configuration"
        '
        'HSSRFPStatus
        '
        Me.HSSRFPStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.HSSRFPStatus.Location = New System.Drawing.Point(3, 37)
        Me.HSSRFPStatus.Name = "HSSRFPStatus"
        Me.HSSRFPStatus.RFPStatus = WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes.Type_Disabled
        Me.HSSRFPStatus.Size = New System.Drawing.Size(424, 128)
        Me.HSSRFPStatus.TabIndex = 73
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
        'tpDTClock
        '
        Me.tpDTClock.Controls.Add(Me.pnlDateTimeSite)
        Me.tpDTClock.Location = New System.Drawing.Point(4, 9)
        Me.tpDTClock.Name = "tpDTClock"
        Me.tpDTClock.Size = New System.Drawing.Size(442, 406)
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
        Me.pnlDateTimeSite.Size = New System.Drawing.Size(442, 406)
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
        Me.lblDateTime.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.eMILRT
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
        Me.txtDTNTP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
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
        Me.tpSecurity.Controls.Add(Me.pnlCommunitySite)
        Me.tpSecurity.Location = New System.Drawing.Point(4, 9)
        Me.tpSecurity.Name = "tpSecurity"
        Me.tpSecurity.Padding = New System.Windows.Forms.Padding(4, 5, 4, 4)
        Me.tpSecurity.Size = New System.Drawing.Size(442, 406)
        Me.tpSecurity.TabIndex = 4
        Me.tpSecurity.Tag = "frmCnfgMilRTTxt_tpSecurity"
        Me.tpSecurity.Text = "Security"
        Me.tpSecurity.UseVisualStyleBackColor = True
        '
        'pnlCommunitySite
        '
        Me.pnlCommunitySite.ContextHelpID = "pnlCommunitySite"
        Me.pnlCommunitySite.Controls.Add(Me.grpCommunity)
        Me.pnlCommunitySite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCommunitySite.Location = New System.Drawing.Point(4, 5)
        Me.pnlCommunitySite.Name = "pnlCommunitySite"
        Me.pnlCommunitySite.Padding = New System.Windows.Forms.Padding(0, 0, 0, 4)
        Me.pnlCommunitySite.Size = New System.Drawing.Size(434, 68)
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
        Me.grpCommunity.Size = New System.Drawing.Size(434, 64)
        Me.grpCommunity.TabIndex = 0
        Me.grpCommunity.TabStop = False
        Me.grpCommunity.Tag = "frmLoginTxt_grpCommunity"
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
        Me.tpAdvanced.Size = New System.Drawing.Size(442, 406)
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
        Me.lblAdvanced.Size = New System.Drawing.Size(400, 364)
        Me.lblAdvanced.TabIndex = 0
        '
        'tpAdvOperations
        '
        Me.tpAdvOperations.Controls.Add(Me.pnlAdvancedOperations)
        Me.tpAdvOperations.Location = New System.Drawing.Point(4, 9)
        Me.tpAdvOperations.Name = "tpAdvOperations"
        Me.tpAdvOperations.Padding = New System.Windows.Forms.Padding(5)
        Me.tpAdvOperations.Size = New System.Drawing.Size(442, 406)
        Me.tpAdvOperations.TabIndex = 9
        Me.tpAdvOperations.Tag = "frmCnfgMilRTTxt_tpAdvOperations"
        Me.tpAdvOperations.Text = "Operations"
        Me.tpAdvOperations.UseVisualStyleBackColor = True
        '
        'pnlAdvancedOperations
        '
        Me.pnlAdvancedOperations.ContextHelpID = "pnlAdvancedOperations"
        Me.pnlAdvancedOperations.Controls.Add(Me.grpAdvancedOperations)
        Me.pnlAdvancedOperations.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAdvancedOperations.Location = New System.Drawing.Point(5, 5)
        Me.pnlAdvancedOperations.Name = "pnlAdvancedOperations"
        Me.pnlAdvancedOperations.Size = New System.Drawing.Size(432, 133)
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
        Me.grpAdvancedOperations.Size = New System.Drawing.Size(432, 133)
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
        TreeNode2.ImageIndex = 10
        TreeNode2.Name = ""
        TreeNode2.SelectedImageIndex = 10
        TreeNode2.Tag = "eGSS"
        TreeNode2.Text = "GPS Sync Unit"
        TreeNode3.ImageIndex = 2
        TreeNode3.Name = ""
        TreeNode3.SelectedImageIndex = 2
        TreeNode3.Tag = "eManagement"
        TreeNode3.Text = "Management"
        TreeNode4.ImageIndex = 3
        TreeNode4.Name = ""
        TreeNode4.SelectedImageIndex = 3
        TreeNode4.Tag = "eInventory"
        TreeNode4.Text = "Inventory"
        TreeNode5.ImageIndex = 4
        TreeNode5.Name = ""
        TreeNode5.SelectedImageIndex = 4
        TreeNode5.Tag = "eSecurity"
        TreeNode5.Text = "Security"
        TreeNode6.ImageIndex = 5
        TreeNode6.Name = ""
        TreeNode6.SelectedImageIndex = 5
        TreeNode6.Tag = "eDateTime"
        TreeNode6.Text = "Date & Time"
        TreeNode7.ImageIndex = 9
        TreeNode7.Name = ""
        TreeNode7.SelectedImageIndex = 9
        TreeNode7.Tag = "eOperations"
        TreeNode7.Text = "Operations"
        TreeNode8.ImageIndex = 6
        TreeNode8.Name = ""
        TreeNode8.SelectedImageIndex = 6
        TreeNode8.Tag = "eAdvanced"
        TreeNode8.Text = "Advanced"
        Me.tvwNavigation.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5, TreeNode6, TreeNode8})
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
        Me.lblNavigation.Location = New System.Drawing.Point(154, 50)
        Me.lblNavigation.Name = "lblNavigation"
        Me.lblNavigation.Size = New System.Drawing.Size(452, 22)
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
        Me.tbOperations.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbtnBackup, Me.tbbtnRestore, Me.tbbtnRefresh, Me.tbbSep2})
        Me.tbOperations.ButtonSize = New System.Drawing.Size(50, 36)
        Me.tbOperations.DropDownArrows = True
        Me.tbOperations.ImageList = Me.ilActions
        Me.tbOperations.Location = New System.Drawing.Point(1, 0)
        Me.tbOperations.Name = "tbOperations"
        Me.tbOperations.ShowToolTips = True
        Me.tbOperations.Size = New System.Drawing.Size(608, 50)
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
        Me.pnlBottom.Location = New System.Drawing.Point(1, 481)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(608, 39)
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
        Me.cmdApply.Location = New System.Drawing.Point(509, 11)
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
        Me.cmdClose.Location = New System.Drawing.Point(418, 11)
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
        Me.cmdOK.Location = New System.Drawing.Point(327, 11)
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
        Me.pnlLeft.Size = New System.Drawing.Size(152, 431)
        Me.pnlLeft.TabIndex = 1
        '
        'mnuGeneral
        '
        Me.mnuGeneral.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuHelp})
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
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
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
        Me.lineTab.Size = New System.Drawing.Size(456, 1)
        Me.lineTab.TabIndex = 57
        Me.lineTab.TabStop = False
        '
        'frmCnfgMilRTGSS
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(609, 520)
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
        Me.Name = "frmCnfgMilRTGSS"
        Me.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmGSSTitle"
        Me.Text = "GSU Site Configuration"
        Me.pnlAtddControlGss.ResumeLayout(False)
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
        Me.tpInventory.ResumeLayout(False)
        Me.tabsSite.ResumeLayout(False)
        Me.tpHubSiteSync.ResumeLayout(False)
        Me.grPhase.ResumeLayout(False)
        Me.grPhase.PerformLayout()
        Me.grpHSSRFPStatus.ResumeLayout(False)
        Me.tpDTClock.ResumeLayout(False)
        Me.pnlDateTimeSite.ResumeLayout(False)
        Me.pnlDateTimeSite.PerformLayout()
        CType(Me.udDTOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSecurity.ResumeLayout(False)
        Me.pnlCommunitySite.ResumeLayout(False)
        Me.grpCommunity.ResumeLayout(False)
        Me.grpCommunity.PerformLayout()
        Me.tpAdvanced.ResumeLayout(False)
        Me.tpAdvOperations.ResumeLayout(False)
        Me.pnlAdvancedOperations.ResumeLayout(False)
        Me.grpAdvancedOperations.ResumeLayout(False)
        CType(Me.epCfg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
