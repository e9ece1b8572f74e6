Imports System.ComponentModel
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.BusinessEntity

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim lvi2 As System.Windows.Forms.ListViewItem
        Dim lvi14 As System.Windows.Forms.ListViewItem
        Dim lvi21 As System.Windows.Forms.ListViewItem
        Dim lvi22 As System.Windows.Forms.ListViewItem
        Dim lvi24 As System.Windows.Forms.ListViewItem
        Dim lvi25 As System.Windows.Forms.ListViewItem
        Dim lvi26 As System.Windows.Forms.ListViewItem
        Dim lvi27 As System.Windows.Forms.ListViewItem
        Dim lvi3 As System.Windows.Forms.ListViewItem
        Dim lvi4 As System.Windows.Forms.ListViewItem
        Dim lvi5 As System.Windows.Forms.ListViewItem
        Dim lvi7 As System.Windows.Forms.ListViewItem
        Dim lvi9 As System.Windows.Forms.ListViewItem
        Dim lvi10 As System.Windows.Forms.ListViewItem
        Dim lvi11 As System.Windows.Forms.ListViewItem
        Dim lvi12 As System.Windows.Forms.ListViewItem
        Dim lvi13 As System.Windows.Forms.ListViewItem
        Dim lvi15 As System.Windows.Forms.ListViewItem
        Dim lvi16 As System.Windows.Forms.ListViewItem
        Dim lvi18 As System.Windows.Forms.ListViewItem
        Dim lvi19 As System.Windows.Forms.ListViewItem
        Dim lvi20 As System.Windows.Forms.ListViewItem
        Dim lvi28 As System.Windows.Forms.ListViewItem
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LinkWiz))
        lvi2 = New System.Windows.Forms.ListViewItem("5.730")
        lvi21 = New System.Windows.Forms.ListViewItem("5.730")
        lvi24 = New System.Windows.Forms.ListViewItem("5.730")
        lvi25 = New System.Windows.Forms.ListViewItem("5.730")
        lvi26 = New System.Windows.Forms.ListViewItem("5.730")
        lvi27 = New System.Windows.Forms.ListViewItem("5.730")
        lvi28 = New System.Windows.Forms.ListViewItem("5.730")
        lvi14 = New System.Windows.Forms.ListViewItem("5.730")
        lvi22 = New System.Windows.Forms.ListViewItem("5.730")
        lvi3 = New System.Windows.Forms.ListViewItem("5.730")
        lvi4 = New System.Windows.Forms.ListViewItem("5.730")
        lvi5 = New System.Windows.Forms.ListViewItem("5.730")
        lvi7 = New System.Windows.Forms.ListViewItem("5.730")
        lvi9 = New System.Windows.Forms.ListViewItem("5.730")
        lvi10 = New System.Windows.Forms.ListViewItem("5.730")
        lvi11 = New System.Windows.Forms.ListViewItem("5.730")
        lvi12 = New System.Windows.Forms.ListViewItem("5.730")
        lvi13 = New System.Windows.Forms.ListViewItem("5.730")
        lvi15 = New System.Windows.Forms.ListViewItem("5.730")
        lvi16 = New System.Windows.Forms.ListViewItem("5.730")
        lvi18 = New System.Windows.Forms.ListViewItem("5.730")
        lvi19 = New System.Windows.Forms.ListViewItem("5.730")
        lvi20 = New System.Windows.Forms.ListViewItem("5.730")
        Me.WizardControl = New WizardControl.Wizard
        Me.wpSystem = New WizardControl.WizardPage
        Me.pnlSystem = New WmuxCommonCS.PanelEx
        Me.lblSSID = New System.Windows.Forms.Label
        Me.txtLinkName = New WmuxCommonCS.CTextBox(Me.components)
        Me.txtSSID = New WmuxCommonCS.CTextBox(Me.components)
        Me.txtRemoteLocation = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblLocalLocation = New System.Windows.Forms.Label
        Me.txtLocalLocation = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblLinkName = New System.Windows.Forms.Label
        Me.txtLinkPassword = New System.Windows.Forms.TextBox
        Me.lblRemoteLocation = New System.Windows.Forms.Label
        Me.btnChangeLinkPassword = New System.Windows.Forms.Button
        Me.lblLinkPassword = New System.Windows.Forms.Label
        Me.wpAntennaGain = New WizardControl.WizardPage
        Me.wpDFSChannels = New WizardControl.WizardPage
        Me.pnlChannels = New WmuxCommonCS.PanelEx
        Me.pnlCBWIcon = New System.Windows.Forms.Panel
        Me.lblCBWName = New System.Windows.Forms.Label
        Me.picDFS = New System.Windows.Forms.PictureBox
        Me.lblOperatingChannel = New System.Windows.Forms.Label
        Me.lblInstallationChannel = New System.Windows.Forms.Label
        Me.grpAutoMode = New System.Windows.Forms.GroupBox
        Me.btnClearAll = New WmuxCommonCS.CButton
        Me.btnSelectAll = New WmuxCommonCS.CButton
        Me.lblLinkStatus = New System.Windows.Forms.Label
        Me.pbReselectChannel = New System.Windows.Forms.ProgressBar
        Me.btnReselectChannel = New WmuxCommonCS.CButton
        Me.lstAvailableChannels = New WmuxCommonCS.WmuxChannelListView
        Me.clmChannel = New System.Windows.Forms.ColumnHeader
        Me.pnlInstallFreq = New System.Windows.Forms.Panel
        Me.nudInstallFreq = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblInstallFreq = New System.Windows.Forms.Label
        Me.cmbCBWValues = New WmuxCommonCS.CComboBox(Me.components)
        Me.chkAutoChannelSelection = New WmuxCommonCS.CCheckBox(Me.components)
        Me.udDFSSpecific = New WmuxSnmpMng.UpDownSNMP
        Me.cbxDFSChannels = New WmuxSnmpMng.ComboBoxSNMP
        Me.wpBRS = New WizardControl.WizardPage
        Me.wpHSS = New WizardControl.WizardPage
        Me.wpARAServices = New WizardControl.WizardPage
        Me.pnlInventory = New WmuxCommonCS.PanelEx
        Me.icoTDMEvaluation = New System.Windows.Forms.PictureBox
        Me.lblARATDMEvaluation = New System.Windows.Forms.Label
        Me.btnARATDMEvaluate = New System.Windows.Forms.Button
        Me.tabCtrlService = New System.Windows.Forms.TabControl
        Me.tpService = New System.Windows.Forms.TabPage
        Me.tpTDMJitterBuffer = New System.Windows.Forms.TabPage
        Me.pnlTdmJitterBuffer = New WmuxCommonCS.PanelEx
        Me.lblJBWarning = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.grpJBLocalSite = New System.Windows.Forms.GroupBox
        Me.btnJBDefaultLocal = New System.Windows.Forms.Button
        Me.nudJBSizeLocal = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeLocal = New System.Windows.Forms.Label
        Me.grpJBRemoteSite = New System.Windows.Forms.GroupBox
        Me.btnJBDefaultRemote = New System.Windows.Forms.Button
        Me.nudJBSizeRemote = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeRemote = New System.Windows.Forms.Label
        Me.tbRingProtection = New System.Windows.Forms.TabPage
        Me.pnlRing = New WmuxCommonCS.PanelEx
        Me.lblRingNotSupported = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.btnRingConfig = New System.Windows.Forms.Button
        Me.pbRing = New System.Windows.Forms.PictureBox
        Me.lblRingConfiguration = New System.Windows.Forms.Label
        Me.grpARA = New System.Windows.Forms.GroupBox
        Me.pnlServiceWiz = New WmuxCommonCS.PanelEx
        Me.pnlServiceIcon = New System.Windows.Forms.Panel
        Me.lblARALinkDistanceValues = New System.Windows.Forms.Label
        Me.lblARADistanceTitle = New System.Windows.Forms.Label
        Me.lblARARateTitle = New System.Windows.Forms.Label
        Me.cbxARARates = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblARAServicesTitle = New System.Windows.Forms.Label
        Me.cbxARAServices = New WmuxCommonCS.CComboBox(Me.components)
        Me.wpMCServices = New WizardControl.WizardPage
        Me.wpTDMBackup = New WizardControl.WizardPage
        Me.wpTDMParameters = New WizardControl.WizardPage
        Me.pnlOther = New System.Windows.Forms.Panel
        Me.grpLineCode = New System.Windows.Forms.GroupBox
        Me.rbtLineCode3 = New WmuxSnmpMng.RadioButtonSNMP(Me.components)
        Me.rbtLineCode4 = New System.Windows.Forms.RadioButton
        Me.pnlTMCC = New System.Windows.Forms.Panel
        Me.grpMasterClock = New System.Windows.Forms.GroupBox
        Me.lblTMCCActualTitle = New System.Windows.Forms.Label
        Me.lblTMCCActualState = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.lblTMCCDesiredTitle = New System.Windows.Forms.Label
        Me.cbxTMCCDesiredState = New WmuxSnmpMng.ComboBoxSNMP
        Me.pnlTDMClock = New System.Windows.Forms.Panel
        Me.grpTDMClock = New System.Windows.Forms.GroupBox
        Me.lstTTC = New BraveRo.CListViewRadio(Me.components)
        Me.wpMCTdmParameters = New WizardControl.WizardPage
        Me.lblEvaluate = New System.Windows.Forms.Label
        Me.pbData = New System.Windows.Forms.ProgressBar
        Me.pnlLineCode = New System.Windows.Forms.Panel
        Me.lblLC = New System.Windows.Forms.Label
        Me.rbtLineCode2 = New System.Windows.Forms.RadioButton
        Me.rbtLineCode1 = New WmuxSnmpMng.RadioButtonSNMP(Me.components)
        Me.epWizard = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.XPander1 = New XPanderControl.XPander
        Me.TDMViewARA = New BraveRo.LinkQualityCtrl
        Me.RadioView = New RadioViewCtrl
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFinishedLabels = New System.Windows.Forms.Label
        Me.txtFinishedFields = New System.Windows.Forms.Label
        Me.tmrReselectChannel = New System.Windows.Forms.Timer(Me.components)
        Me.toolTipTTC = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrTDMEvaluation = New System.Windows.Forms.Timer(Me.components)
        Me.lblpbRetrievingData = New System.Windows.Forms.Label
        Me.pbRetrievingData = New System.Windows.Forms.ProgressBar
        Me.udSpecific = New WmuxSnmpMng.UpDownSNMP
        Me.cbxChannel = New WmuxSnmpMng.ComboBoxSNMP
        Me.lblNotification = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.lblNotSupported = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.WizardControl.SuspendLayout()
        Me.wpSystem.SuspendLayout()
        Me.pnlSystem.SuspendLayout()
        Me.wpDFSChannels.SuspendLayout()
        Me.pnlChannels.SuspendLayout()
        CType(Me.picDFS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAutoMode.SuspendLayout()
        Me.pnlInstallFreq.SuspendLayout()
        CType(Me.nudInstallFreq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udDFSSpecific, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpARAServices.SuspendLayout()
        CType(Me.icoTDMEvaluation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCtrlService.SuspendLayout()
        Me.tpTDMJitterBuffer.SuspendLayout()
        Me.pnlTdmJitterBuffer.SuspendLayout()
        Me.grpJBLocalSite.SuspendLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpJBRemoteSite.SuspendLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbRingProtection.SuspendLayout()
        Me.pnlRing.SuspendLayout()
        CType(Me.pbRing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpARA.SuspendLayout()
        Me.pnlServiceWiz.SuspendLayout()
        Me.wpTDMParameters.SuspendLayout()
        Me.pnlOther.SuspendLayout()
        Me.grpLineCode.SuspendLayout()
        Me.pnlTMCC.SuspendLayout()
        Me.grpMasterClock.SuspendLayout()
        Me.pnlTDMClock.SuspendLayout()
        Me.grpTDMClock.SuspendLayout()
        Me.pnlLineCode.SuspendLayout()
        CType(Me.epWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XPander1.SuspendLayout()
        CType(Me.udSpecific, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.BackColor = System.Drawing.SystemColors.Control
        Me.WizardControl.BannerBitmap = CType(resources.GetObject("WizardControl.BannerBitmap"), System.Drawing.Image)
        Me.WizardControl.CloseForm = False
        Me.WizardControl.Controls.Add(Me.wpSystem)
        Me.WizardControl.Controls.Add(Me.wpAntennaGain)
        Me.WizardControl.Controls.Add(Me.wpDFSChannels)
        Me.WizardControl.Controls.Add(Me.wpBRS)
        Me.WizardControl.Controls.Add(Me.wpHSS)
        Me.WizardControl.Controls.Add(Me.wpARAServices)
        Me.WizardControl.Controls.Add(Me.wpMCServices)
        Me.WizardControl.Controls.Add(Me.wpTDMBackup)
        Me.WizardControl.Controls.Add(Me.wpTDMParameters)
        Me.WizardControl.Controls.Add(Me.wpMCTdmParameters)
        Me.WizardControl.Cursor = System.Windows.Forms.Cursors.Default
        Me.WizardControl.DoneText = "&Done"
        Me.WizardControl.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WizardControl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.epWizard.SetIconAlignment(Me.WizardControl, System.Windows.Forms.ErrorIconAlignment.TopRight)
        Me.WizardControl.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Size = New System.Drawing.Size(497, 360)
        Me.WizardControl.TabIndex = 0
        Me.WizardControl.WelcomeBitmap = CType(resources.GetObject("WizardControl.WelcomeBitmap"), System.Drawing.Image)
        Me.WizardControl.WelcomeText = "Replace this text with an introductory message for the wizard."
        '
        'wpSystem
        '
        Me.wpSystem.Controls.Add(Me.pnlSystem)
        Me.wpSystem.Cursor = System.Windows.Forms.Cursors.Default
        Me.wpSystem.Description = "Fill in the attribute fields below."
        Me.wpSystem.Heading = "System"
        Me.wpSystem.Location = New System.Drawing.Point(21, 71)
        Me.wpSystem.Name = "wpSystem"
        Me.wpSystem.Size = New System.Drawing.Size(456, 230)
        Me.wpSystem.TabIndex = 0
        Me.wpSystem.Visible = False
        '
        'pnlSystem
        '
        Me.pnlSystem.ContextHelpID = "pnlSystem"
        Me.pnlSystem.Controls.Add(Me.lblSSID)
        Me.pnlSystem.Controls.Add(Me.txtLinkName)
        Me.pnlSystem.Controls.Add(Me.txtSSID)
        Me.pnlSystem.Controls.Add(Me.txtRemoteLocation)
        Me.pnlSystem.Controls.Add(Me.lblLocalLocation)
        Me.pnlSystem.Controls.Add(Me.txtLocalLocation)
        Me.pnlSystem.Controls.Add(Me.lblLinkName)
        Me.pnlSystem.Controls.Add(Me.txtLinkPassword)
        Me.pnlSystem.Controls.Add(Me.lblRemoteLocation)
        Me.pnlSystem.Controls.Add(Me.btnChangeLinkPassword)
        Me.pnlSystem.Controls.Add(Me.lblLinkPassword)
        Me.pnlSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSystem.Location = New System.Drawing.Point(0, 0)
        Me.pnlSystem.Name = "pnlSystem"
        Me.pnlSystem.Size = New System.Drawing.Size(456, 230)
        Me.pnlSystem.TabIndex = 109
        '
        'lblSSID
        '
        Me.lblSSID.AutoSize = True
        Me.lblSSID.BackColor = System.Drawing.SystemColors.Control
        Me.lblSSID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSSID.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSSID.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSSID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSSID.Location = New System.Drawing.Point(24, 16)
        Me.lblSSID.Name = "lblSSID"
        Me.lblSSID.Size = New System.Drawing.Size(39, 13)
        Me.lblSSID.TabIndex = 89
        Me.lblSSID.Tag = "genTxt_LinkID"
        Me.lblSSID.Text = "Link ID"
        Me.lblSSID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLinkName
        '
        Me.txtLinkName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLinkName.IsReadOnly = False
        Me.txtLinkName.Location = New System.Drawing.Point(168, 48)
        Me.txtLinkName.MaxLength = MAX_NUM_OF_ITERATIONS
        Me.txtLinkName.Name = "txtLinkName"
        Me.txtLinkName.Size = New System.Drawing.Size(171, 21)
        Me.txtLinkName.TabIndex = 108
        Me.txtLinkName.Text = "Link"
        '
        'txtSSID
        '
        Me.txtSSID.AcceptsReturn = True
        Me.txtSSID.BackColor = System.Drawing.SystemColors.Window
        Me.txtSSID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSSID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSSID.IsReadOnly = False
        Me.txtSSID.Location = New System.Drawing.Point(168, 13)
        Me.txtSSID.MaxLength = 24
        Me.txtSSID.Name = "txtSSID"
        Me.txtSSID.Size = New System.Drawing.Size(171, 21)
        Me.txtSSID.TabIndex = 0
        Me.txtSSID.Tag = "1"
        '
        'txtRemoteLocation
        '
        Me.txtRemoteLocation.IsReadOnly = False
        Me.txtRemoteLocation.Location = New System.Drawing.Point(168, 118)
        Me.txtRemoteLocation.MaxLength = MAX_NUM_OF_ITERATIONS
        Me.txtRemoteLocation.Name = "txtRemoteLocation"
        Me.txtRemoteLocation.Size = New System.Drawing.Size(171, 21)
        Me.txtRemoteLocation.TabIndex = 107
        Me.txtRemoteLocation.Text = "Site2"
        '
        'lblLocalLocation
        '
        Me.lblLocalLocation.AutoSize = True
        Me.lblLocalLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocalLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocalLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLocalLocation.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocalLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocalLocation.Location = New System.Drawing.Point(24, 86)
        Me.lblLocalLocation.Name = "lblLocalLocation"
        Me.lblLocalLocation.Size = New System.Drawing.Size(37, 13)
        Me.lblLocalLocation.TabIndex = 93
        Me.lblLocalLocation.Tag = "genTxt_LocalSite"
        Me.lblLocalLocation.Text = " Site 1"
        Me.lblLocalLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLocalLocation
        '
        Me.txtLocalLocation.IsReadOnly = False
        Me.txtLocalLocation.Location = New System.Drawing.Point(168, 83)
        Me.txtLocalLocation.MaxLength = MAX_NUM_OF_ITERATIONS
        Me.txtLocalLocation.Name = "txtLocalLocation"
        Me.txtLocalLocation.Size = New System.Drawing.Size(171, 21)
        Me.txtLocalLocation.TabIndex = 106
        Me.txtLocalLocation.Text = "Site1"
        '
        'lblLinkName
        '
        Me.lblLinkName.AutoSize = True
        Me.lblLinkName.BackColor = System.Drawing.SystemColors.Control
        Me.lblLinkName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLinkName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLinkName.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinkName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLinkName.Location = New System.Drawing.Point(24, 51)
        Me.lblLinkName.Name = "lblLinkName"
        Me.lblLinkName.Size = New System.Drawing.Size(55, 13)
        Me.lblLinkName.TabIndex = 91
        Me.lblLinkName.Tag = "LinkWizTxt_lblLinkName"
        Me.lblLinkName.Text = "Link Name"
        Me.lblLinkName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLinkPassword
        '
        Me.txtLinkPassword.AcceptsReturn = True
        Me.txtLinkPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtLinkPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLinkPassword.Enabled = False
        Me.txtLinkPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLinkPassword.Location = New System.Drawing.Point(168, 153)
        Me.txtLinkPassword.MaxLength = MAX_NUM_OF_ITERATIONS
        Me.txtLinkPassword.Name = "txtLinkPassword"
        Me.txtLinkPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLinkPassword.Size = New System.Drawing.Size(171, 21)
        Me.txtLinkPassword.TabIndex = 104
        Me.txtLinkPassword.Tag = "1"
        Me.txtLinkPassword.Text = "1234567890123456"
        '
        'lblRemoteLocation
        '
        Me.lblRemoteLocation.AutoSize = True
        Me.lblRemoteLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblRemoteLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRemoteLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRemoteLocation.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemoteLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRemoteLocation.Location = New System.Drawing.Point(24, 121)
        Me.lblRemoteLocation.Name = "lblRemoteLocation"
        Me.lblRemoteLocation.Size = New System.Drawing.Size(37, 13)
        Me.lblRemoteLocation.TabIndex = 99
        Me.lblRemoteLocation.Tag = "genTxt_RemoteSite"
        Me.lblRemoteLocation.Text = " Site 2"
        Me.lblRemoteLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnChangeLinkPassword
        '
        Me.btnChangeLinkPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangeLinkPassword.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnChangeLinkPassword.Location = New System.Drawing.Point(345, 150)
        Me.btnChangeLinkPassword.Name = "btnChangeLinkPassword"
        Me.btnChangeLinkPassword.Size = New System.Drawing.Size(70, 24)
        Me.btnChangeLinkPassword.TabIndex = 102
        Me.btnChangeLinkPassword.Tag = "LinkWizTxt_btnChangeLinkPassword"
        Me.btnChangeLinkPassword.Text = "C&hange..."
        '
        'lblLinkPassword
        '
        Me.lblLinkPassword.AutoSize = True
        Me.lblLinkPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblLinkPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLinkPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLinkPassword.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLinkPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLinkPassword.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblLinkPassword.Location = New System.Drawing.Point(24, 156)
        Me.lblLinkPassword.Name = "lblLinkPassword"
        Me.lblLinkPassword.Size = New System.Drawing.Size(74, 13)
        Me.lblLinkPassword.TabIndex = 101
        Me.lblLinkPassword.Tag = "LinkWizTxt_lblLinkPassword"
        Me.lblLinkPassword.Text = "Link Password"
        Me.lblLinkPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'wpAntennaGain
        '
        Me.wpAntennaGain.Description = "Fill the antenna fields of local and remote sites."
        Me.wpAntennaGain.Heading = "Tx Power and Antenna parameters"
        Me.wpAntennaGain.Location = New System.Drawing.Point(21, 71)
        Me.wpAntennaGain.Name = "wpAntennaGain"
        Me.wpAntennaGain.Size = New System.Drawing.Size(456, 230)
        Me.wpAntennaGain.TabIndex = 11
        '
        'wpDFSChannels
        '
        Me.wpDFSChannels.Controls.Add(Me.pnlChannels)
        Me.wpDFSChannels.Description = "Any changes to the Channel field may result in a Link re-synchronization."
        Me.wpDFSChannels.Heading = "Channel Settings"
        Me.wpDFSChannels.Location = New System.Drawing.Point(21, 71)
        Me.wpDFSChannels.Name = "wpDFSChannels"
        Me.wpDFSChannels.Size = New System.Drawing.Size(456, 230)
        Me.wpDFSChannels.TabIndex = 6
        '
        'pnlChannels
        '
        Me.pnlChannels.ContextHelpID = "pnlChannels"
        Me.pnlChannels.Controls.Add(Me.pnlCBWIcon)
        Me.pnlChannels.Controls.Add(Me.lblCBWName)
        Me.pnlChannels.Controls.Add(Me.picDFS)
        Me.pnlChannels.Controls.Add(Me.lblOperatingChannel)
        Me.pnlChannels.Controls.Add(Me.lblInstallationChannel)
        Me.pnlChannels.Controls.Add(Me.grpAutoMode)
        Me.pnlChannels.Controls.Add(Me.pnlInstallFreq)
        Me.pnlChannels.Controls.Add(Me.cmbCBWValues)
        Me.pnlChannels.Controls.Add(Me.chkAutoChannelSelection)
        Me.pnlChannels.Controls.Add(Me.udDFSSpecific)
        Me.pnlChannels.Controls.Add(Me.cbxDFSChannels)
        Me.pnlChannels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChannels.Location = New System.Drawing.Point(0, 0)
        Me.pnlChannels.Name = "pnlChannels"
        Me.pnlChannels.Size = New System.Drawing.Size(456, 230)
        Me.pnlChannels.TabIndex = 0
        '
        'pnlCBWIcon
        '
        Me.pnlCBWIcon.Location = New System.Drawing.Point(0, 40)
        Me.pnlCBWIcon.Name = "pnlCBWIcon"
        Me.pnlCBWIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlCBWIcon.TabIndex = TMCC_BITMASK_LENGTH
        Me.pnlCBWIcon.Visible = False
        '
        'lblCBWName
        '
        Me.lblCBWName.AutoSize = True
        Me.lblCBWName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCBWName.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBWName.Location = New System.Drawing.Point(24, 46)
        Me.lblCBWName.Name = "lblCBWName"
        Me.lblCBWName.Size = New System.Drawing.Size(130, 13)
        Me.lblCBWName.TabIndex = MAX_NUM_OF_ITERATIONS
        Me.lblCBWName.Tag = "frmHSSConfigurationTxt_lblHSSChannelBandwidth"
        Me.lblCBWName.Text = "Channel Bandwidth [MHz]"
        Me.lblCBWName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picDFS
        '
        Me.picDFS.Image = CType(resources.GetObject("picDFS.Image"), System.Drawing.Image)
        Me.picDFS.Location = New System.Drawing.Point(5, 14)
        Me.picDFS.Name = "picDFS"
        Me.picDFS.Size = New System.Drawing.Size(16, 16)
        Me.picDFS.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picDFS.TabIndex = 29
        Me.picDFS.TabStop = False
        Me.picDFS.Visible = False
        '
        'lblOperatingChannel
        '
        Me.lblOperatingChannel.AutoSize = True
        Me.lblOperatingChannel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOperatingChannel.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOperatingChannel.Location = New System.Drawing.Point(24, 15)
        Me.lblOperatingChannel.Name = "lblOperatingChannel"
        Me.lblOperatingChannel.Size = New System.Drawing.Size(127, 13)
        Me.lblOperatingChannel.TabIndex = 28
        Me.lblOperatingChannel.Tag = "LinkWizTxt_lblOperatingChannel"
        Me.lblOperatingChannel.Text = "Operating Channel [GHz]"
        Me.lblOperatingChannel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblInstallationChannel
        '
        Me.lblInstallationChannel.AutoSize = True
        Me.lblInstallationChannel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInstallationChannel.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstallationChannel.Location = New System.Drawing.Point(24, 14)
        Me.lblInstallationChannel.Name = "lblInstallationChannel"
        Me.lblInstallationChannel.Size = New System.Drawing.Size(132, 13)
        Me.lblInstallationChannel.TabIndex = 27
        Me.lblInstallationChannel.Tag = "LinkWizTxt_lblInstallationChannel"
        Me.lblInstallationChannel.Text = "Installation Channel [GHz]"
        Me.lblInstallationChannel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpAutoMode
        '
        Me.grpAutoMode.Controls.Add(Me.btnClearAll)
        Me.grpAutoMode.Controls.Add(Me.btnSelectAll)
        Me.grpAutoMode.Controls.Add(Me.lblLinkStatus)
        Me.grpAutoMode.Controls.Add(Me.pbReselectChannel)
        Me.grpAutoMode.Controls.Add(Me.btnReselectChannel)
        Me.grpAutoMode.Controls.Add(Me.lstAvailableChannels)
        Me.grpAutoMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAutoMode.Location = New System.Drawing.Point(0, 91)
        Me.grpAutoMode.Name = "grpAutoMode"
        Me.grpAutoMode.Size = New System.Drawing.Size(456, 128)
        Me.grpAutoMode.TabIndex = 25
        Me.grpAutoMode.TabStop = False
        Me.grpAutoMode.Tag = "LinkWizTxt_grpAutoMode"
        Me.grpAutoMode.Text = "Available Channels List [GHz]"
        '
        'btnClearAll
        '
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClearAll.IsReadOnly = False
        Me.btnClearAll.Location = New System.Drawing.Point(217, 94)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(100, MAX_NUM_OF_ITERATIONS)
        Me.btnClearAll.TabIndex = 108
        Me.btnClearAll.Tag = "frmServicesConfigurationTxt_btnDisableAll"
        Me.btnClearAll.Text = "&Clear All"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelectAll.IsReadOnly = False
        Me.btnSelectAll.Location = New System.Drawing.Point(111, 94)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(100, MAX_NUM_OF_ITERATIONS)
        Me.btnSelectAll.TabIndex = 107
        Me.btnSelectAll.Tag = "genTxt_btnSelectAll"
        Me.btnSelectAll.Text = "&Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'lblLinkStatus
        '
        Me.lblLinkStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLinkStatus.Location = New System.Drawing.Point(187, PROGRESS_BAR_LABEL_DOWN_POSITION_Y)
        Me.lblLinkStatus.Name = "lblLinkStatus"
        Me.lblLinkStatus.Size = New System.Drawing.Size(200, 14)
        Me.lblLinkStatus.TabIndex = 106
        Me.lblLinkStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLinkStatus.Visible = False
        '
        'pbReselectChannel
        '
        Me.pbReselectChannel.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbReselectChannel.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbReselectChannel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbReselectChannel.Location = New System.Drawing.Point(187, PROGRESS_BAR_DOWN_POSITION_Y)
        Me.pbReselectChannel.Maximum = 10
        Me.pbReselectChannel.Name = "pbReselectChannel"
        Me.pbReselectChannel.Size = New System.Drawing.Size(200, 14)
        Me.pbReselectChannel.TabIndex = 105
        Me.pbReselectChannel.Visible = False
        '
        'btnReselectChannel
        '
        Me.btnReselectChannel.Enabled = False
        Me.btnReselectChannel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReselectChannel.IsReadOnly = False
        Me.btnReselectChannel.Location = New System.Drawing.Point(5, 94)
        Me.btnReselectChannel.Name = "btnReselectChannel"
        Me.btnReselectChannel.Size = New System.Drawing.Size(100, MAX_NUM_OF_ITERATIONS)
        Me.btnReselectChannel.TabIndex = 5
        Me.btnReselectChannel.Tag = "LinkWizTxt_btnReselectChannel"
        Me.btnReselectChannel.Text = "&Reselect Channel"
        '
        'lstAvailableChannels
        '
        Me.lstAvailableChannels.CheckBoxes = True
        Me.lstAvailableChannels.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmChannel})
        Me.lstAvailableChannels.FullRowSelect = True
        Me.lstAvailableChannels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAvailableChannels.IsReadOnly = False
        lvi2.Checked = True
        lvi2.StateImageIndex = 1
        lvi21.Checked = True
        lvi21.StateImageIndex = 1
        lvi24.Checked = True
        lvi24.StateImageIndex = 1
        lvi25.Checked = True
        lvi25.StateImageIndex = 1
        lvi26.Checked = True
        lvi26.StateImageIndex = 1
        lvi27.Checked = True
        lvi27.StateImageIndex = 1
        lvi28.Checked = True
        lvi28.StateImageIndex = 1
        lvi14.Checked = True
        lvi14.StateImageIndex = 1
        lvi22.Checked = True
        lvi22.StateImageIndex = 1
        lvi3.Checked = True
        lvi3.StateImageIndex = 1
        lvi4.Checked = True
        lvi4.StateImageIndex = 1
        lvi5.Checked = True
        lvi5.StateImageIndex = 1
        lvi7.Checked = True
        lvi7.StateImageIndex = 1
        lvi9.Checked = True
        lvi9.StateImageIndex = 1
        lvi10.Checked = True
        lvi10.StateImageIndex = 1
        lvi11.Checked = True
        lvi11.StateImageIndex = 1
        lvi12.Checked = True
        lvi12.StateImageIndex = 1
        lvi13.Checked = True
        lvi13.StateImageIndex = 1
        lvi15.Checked = True
        lvi15.StateImageIndex = 1
        lvi16.Checked = True
        lvi16.StateImageIndex = 1
        lvi18.Checked = True
        lvi18.StateImageIndex = 1
        lvi19.Checked = True
        lvi19.StateImageIndex = 1
        lvi20.Checked = True
        lvi20.StateImageIndex = 1
        Me.lstAvailableChannels.Items.AddRange(New System.Windows.Forms.ListViewItem() {lvi2, lvi21, lvi24, lvi25, lvi26, lvi27, lvi28, lvi14, lvi22, lvi3, lvi4, lvi5, lvi7, lvi9, lvi10, lvi11, lvi12, lvi13, lvi15, lvi16, lvi18, lvi19, lvi20})
        Me.lstAvailableChannels.LabelWrap = False
        Me.lstAvailableChannels.Location = New System.Drawing.Point(5, 19)
        Me.lstAvailableChannels.MultiSelect = False
        Me.lstAvailableChannels.Name = "lstAvailableChannels"
        Me.lstAvailableChannels.Size = New System.Drawing.Size(446, CHK_AUTO_TOP_POSITION_WITH_CBW)
        Me.lstAvailableChannels.TabIndex = 4
        Me.lstAvailableChannels.UseCompatibleStateImageBehavior = False
        Me.lstAvailableChannels.View = System.Windows.Forms.View.List
        '
        'clmChannel
        '
        Me.clmChannel.Width = 76
        '
        'pnlInstallFreq
        '
        Me.pnlInstallFreq.Controls.Add(Me.nudInstallFreq)
        Me.pnlInstallFreq.Controls.Add(Me.lblInstallFreq)
        Me.pnlInstallFreq.Location = New System.Drawing.Point(1, 73)
        Me.pnlInstallFreq.Name = "pnlInstallFreq"
        Me.pnlInstallFreq.Size = New System.Drawing.Size(265, 22)
        Me.pnlInstallFreq.TabIndex = 32
        Me.pnlInstallFreq.Visible = False
        '
        'nudInstallFreq
        '
        Me.nudInstallFreq.BackColor = System.Drawing.SystemColors.Window
        Me.nudInstallFreq.DecimalPlaces = 3
        Me.nudInstallFreq.Increment = New Decimal(New Integer() {5, 0, 0, 196608})
        Me.nudInstallFreq.IsReadOnly = False
        Me.nudInstallFreq.Location = New System.Drawing.Point(186, 1)
        Me.nudInstallFreq.Name = "nudInstallFreq"
        Me.nudInstallFreq.ReadOnly = True
        Me.nudInstallFreq.Size = New System.Drawing.Size(73, 21)
        Me.nudInstallFreq.TabIndex = 22
        Me.nudInstallFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudInstallFreq.Value = New Decimal(New Integer() {5, 0, 0, 196608})
        '
        'lblInstallFreq
        '
        Me.lblInstallFreq.AutoSize = True
        Me.lblInstallFreq.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInstallFreq.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstallFreq.Location = New System.Drawing.Point(23, 5)
        Me.lblInstallFreq.Name = "lblInstallFreq"
        Me.lblInstallFreq.Size = New System.Drawing.Size(132, 13)
        Me.lblInstallFreq.TabIndex = 21
        Me.lblInstallFreq.Tag = "LinkWizTxt_lblInstallationChannel"
        Me.lblInstallFreq.Text = "Installation Channel [GHz]"
        Me.lblInstallFreq.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbCBWValues
        '
        Me.cmbCBWValues.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCBWValues.IsReadOnly = False
        Me.cmbCBWValues.Location = New System.Drawing.Point(187, 43)
        Me.cmbCBWValues.Name = "cmbCBWValues"
        Me.cmbCBWValues.Size = New System.Drawing.Size(120, 21)
        Me.cmbCBWValues.TabIndex = 24
        Me.cmbCBWValues.Text = Nothing
        '
        'chkAutoChannelSelection
        '
        Me.chkAutoChannelSelection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoChannelSelection.IsReadOnly = False
        Me.chkAutoChannelSelection.Location = New System.Drawing.Point(24, 67)
        Me.chkAutoChannelSelection.Name = "chkAutoChannelSelection"
        Me.chkAutoChannelSelection.Size = New System.Drawing.Size(188, 21)
        Me.chkAutoChannelSelection.TabIndex = 26
        Me.chkAutoChannelSelection.Tag = "LinkWizTxt_chkAutoChannelSelection"
        Me.chkAutoChannelSelection.Text = "Automatic Channel Selection"
        '
        'udDFSSpecific
        '
        Me.udDFSSpecific.AccessibleDescription = "Up Down Numeric"
        Me.udDFSSpecific.AccessibleName = "UpDownNumeric"
        Me.udDFSSpecific.BackColor = System.Drawing.SystemColors.Window
        Me.udDFSSpecific.DecimalPlaces = 3
        Me.udDFSSpecific.Increment = New Decimal(New Integer() {5, 0, 0, 196608})
        Me.udDFSSpecific.IsDirty = True
        Me.udDFSSpecific.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.udDFSSpecific.Location = New System.Drawing.Point(315, 12)
        Me.udDFSSpecific.Name = "udDFSSpecific"
        Me.udDFSSpecific.ReadOnly = True
        Me.udDFSSpecific.Size = New System.Drawing.Size(73, 21)
        Me.udDFSSpecific.TabIndex = 23
        Me.udDFSSpecific.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udDFSSpecific.Value = New Decimal(New Integer() {5, 0, 0, 196608})
        Me.udDFSSpecific.Visible = False
        '
        'cbxDFSChannels
        '
        Me.cbxDFSChannels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDFSChannels.IsDirty = False
        Me.cbxDFSChannels.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.cbxDFSChannels.Location = New System.Drawing.Point(187, 12)
        Me.cbxDFSChannels.Name = "cbxDFSChannels"
        Me.cbxDFSChannels.SearchByItem = False
        Me.cbxDFSChannels.Size = New System.Drawing.Size(120, 21)
        Me.cbxDFSChannels.TabIndex = 22
        '
        'wpBRS
        '
        Me.wpBRS.Description = "Any changes to the Channel field may result in a Link re-synchronization."
        Me.wpBRS.Heading = "BRS Channel Settings"
        Me.wpBRS.Location = New System.Drawing.Point(21, 71)
        Me.wpBRS.Name = "wpBRS"
        Me.wpBRS.Size = New System.Drawing.Size(456, 230)
        Me.wpBRS.TabIndex = 10
        '
        'wpHSS
        '
        Me.wpHSS.Description = "Settings for reducing mutual interference between multiple units at the Hub Site."
        Me.wpHSS.Heading = "Hub Site Synchronization Settings"
        Me.wpHSS.Location = New System.Drawing.Point(21, 71)
        Me.wpHSS.Name = "wpHSS"
        Me.wpHSS.Size = New System.Drawing.Size(456, 230)
        Me.wpHSS.TabIndex = 9
        '
        'wpARAServices
        '
        Me.wpARAServices.Controls.Add(Me.pnlInventory)
        Me.wpARAServices.Controls.Add(Me.icoTDMEvaluation)
        Me.wpARAServices.Controls.Add(Me.lblARATDMEvaluation)
        Me.wpARAServices.Controls.Add(Me.btnARATDMEvaluate)
        Me.wpARAServices.Controls.Add(Me.tabCtrlService)
        Me.wpARAServices.Controls.Add(Me.grpARA)
        Me.wpARAServices.Description = "Select the Services and Rate from the lists below."
        Me.wpARAServices.Heading = "Services"
        Me.wpARAServices.Location = New System.Drawing.Point(21, 71)
        Me.wpARAServices.Name = "wpARAServices"
        Me.wpARAServices.Size = New System.Drawing.Size(456, 230)
        Me.wpARAServices.TabIndex = 8
        '
        'pnlInventory
        '
        Me.pnlInventory.ContextHelpID = "pnlInventory"
        Me.pnlInventory.Location = New System.Drawing.Point(2, 146)
        Me.pnlInventory.Name = "pnlInventory"
        Me.pnlInventory.Size = New System.Drawing.Size(453, 81)
        Me.pnlInventory.TabIndex = 108
        '
        'icoTDMEvaluation
        '
        Me.icoTDMEvaluation.BackColor = System.Drawing.Color.Transparent
        Me.epWizard.SetIconAlignment(Me.icoTDMEvaluation, System.Windows.Forms.ErrorIconAlignment.BottomLeft)
        Me.icoTDMEvaluation.Image = CType(resources.GetObject("icoTDMEvaluation.Image"), System.Drawing.Image)
        Me.icoTDMEvaluation.Location = New System.Drawing.Point(8, 122)
        Me.icoTDMEvaluation.Name = "icoTDMEvaluation"
        Me.icoTDMEvaluation.Size = New System.Drawing.Size(16, 16)
        Me.icoTDMEvaluation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.icoTDMEvaluation.TabIndex = 107
        Me.icoTDMEvaluation.TabStop = False
        Me.icoTDMEvaluation.Visible = False
        '
        'lblARATDMEvaluation
        '
        Me.lblARATDMEvaluation.Location = New System.Drawing.Point(32, 122)
        Me.lblARATDMEvaluation.Name = "lblARATDMEvaluation"
        Me.lblARATDMEvaluation.Size = New System.Drawing.Size(336, 21)
        Me.lblARATDMEvaluation.TabIndex = 106
        Me.lblARATDMEvaluation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblARATDMEvaluation.Visible = False
        '
        'btnARATDMEvaluate
        '
        Me.btnARATDMEvaluate.Enabled = False
        Me.btnARATDMEvaluate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnARATDMEvaluate.Location = New System.Drawing.Point(382, 122)
        Me.btnARATDMEvaluate.Name = "btnARATDMEvaluate"
        Me.btnARATDMEvaluate.Size = New System.Drawing.Size(73, 21)
        Me.btnARATDMEvaluate.TabIndex = 2
        Me.btnARATDMEvaluate.Tag = "CPagePanelServicesTxt_btnARATDMEvaluate"
        Me.btnARATDMEvaluate.Text = "&Evaluate"
        '
        'tabCtrlService
        '
        Me.tabCtrlService.Controls.Add(Me.tpService)
        Me.tabCtrlService.Controls.Add(Me.tpTDMJitterBuffer)
        Me.tabCtrlService.Controls.Add(Me.tbRingProtection)
        Me.tabCtrlService.Location = New System.Drawing.Point(2, 0)
        Me.tabCtrlService.Name = "tabCtrlService"
        Me.tabCtrlService.Padding = New System.Drawing.Point(0, 0)
        Me.tabCtrlService.SelectedIndex = 0
        Me.tabCtrlService.Size = New System.Drawing.Size(453, 120)
        Me.tabCtrlService.TabIndex = 46
        Me.tabCtrlService.Visible = False
        '
        'tpService
        '
        Me.tpService.Location = New System.Drawing.Point(4, 22)
        Me.tpService.Name = "tpService"
        Me.tpService.Size = New System.Drawing.Size(445, 94)
        Me.tpService.TabIndex = 0
        Me.tpService.Tag = "CPagePanelServicesTxt_tpService"
        Me.tpService.Text = "Service Configuration"
        '
        'tpTDMJitterBuffer
        '
        Me.tpTDMJitterBuffer.BackColor = System.Drawing.Color.Transparent
        Me.tpTDMJitterBuffer.Controls.Add(Me.pnlTdmJitterBuffer)
        Me.tpTDMJitterBuffer.Location = New System.Drawing.Point(4, 22)
        Me.tpTDMJitterBuffer.Name = "tpTDMJitterBuffer"
        Me.tpTDMJitterBuffer.Size = New System.Drawing.Size(445, 94)
        Me.tpTDMJitterBuffer.TabIndex = 1
        Me.tpTDMJitterBuffer.Tag = "CPagePanelServicesTxt_tpTDMJitterBuffer"
        Me.tpTDMJitterBuffer.Text = "TDM Jitter Buffer"
        '
        'pnlTdmJitterBuffer
        '
        Me.pnlTdmJitterBuffer.ContextHelpID = "pnlTdmJitterBuffer"
        Me.pnlTdmJitterBuffer.Controls.Add(Me.lblJBWarning)
        Me.pnlTdmJitterBuffer.Controls.Add(Me.grpJBLocalSite)
        Me.pnlTdmJitterBuffer.Controls.Add(Me.grpJBRemoteSite)
        Me.pnlTdmJitterBuffer.Location = New System.Drawing.Point(3, 4)
        Me.pnlTdmJitterBuffer.Name = "pnlTdmJitterBuffer"
        Me.pnlTdmJitterBuffer.Size = New System.Drawing.Size(439, 87)
        Me.pnlTdmJitterBuffer.TabIndex = 0
        '
        'lblJBWarning
        '
        Me.lblJBWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblJBWarning.Image = CType(resources.GetObject("lblJBWarning.Image"), System.Drawing.Image)
        Me.lblJBWarning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJBWarning.Location = New System.Drawing.Point(4, 64)
        Me.lblJBWarning.Name = "lblJBWarning"
        Me.lblJBWarning.Size = New System.Drawing.Size(424, 16)
        Me.lblJBWarning.TabIndex = 22
        Me.lblJBWarning.Text = "                                                                                                                           "
        Me.lblJBWarning.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblJBWarning.TooltipText = ""
        '
        'grpJBLocalSite
        '
        Me.grpJBLocalSite.Controls.Add(Me.btnJBDefaultLocal)
        Me.grpJBLocalSite.Controls.Add(Me.nudJBSizeLocal)
        Me.grpJBLocalSite.Controls.Add(Me.lblJBSizeLocal)
        Me.grpJBLocalSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpJBLocalSite.Location = New System.Drawing.Point(4, 7)
        Me.grpJBLocalSite.Name = "grpJBLocalSite"
        Me.grpJBLocalSite.Size = New System.Drawing.Size(210, 48)
        Me.grpJBLocalSite.TabIndex = 21
        Me.grpJBLocalSite.TabStop = False
        Me.grpJBLocalSite.Tag = "genTxt_LocalSite"
        Me.grpJBLocalSite.Text = "Site1"
        '
        'btnJBDefaultLocal
        '
        Me.btnJBDefaultLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnJBDefaultLocal.Location = New System.Drawing.Point(136, 18)
        Me.btnJBDefaultLocal.Name = "btnJBDefaultLocal"
        Me.btnJBDefaultLocal.Size = New System.Drawing.Size(64, 21)
        Me.btnJBDefaultLocal.TabIndex = 5
        Me.btnJBDefaultLocal.Tag = "genTxt_Default"
        Me.btnJBDefaultLocal.Text = "Default"
        '
        'nudJBSizeLocal
        '
        Me.nudJBSizeLocal.BackColor = System.Drawing.Color.White
        Me.nudJBSizeLocal.DecimalPlaces = 1
        Me.nudJBSizeLocal.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudJBSizeLocal.IsReadOnly = False
        Me.nudJBSizeLocal.Location = New System.Drawing.Point(64, 18)
        Me.nudJBSizeLocal.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.nudJBSizeLocal.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudJBSizeLocal.Name = "nudJBSizeLocal"
        Me.nudJBSizeLocal.ReadOnly = True
        Me.nudJBSizeLocal.Size = New System.Drawing.Size(56, 21)
        Me.nudJBSizeLocal.TabIndex = 4
        Me.nudJBSizeLocal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudJBSizeLocal.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblJBSizeLocal
        '
        Me.lblJBSizeLocal.AutoSize = True
        Me.lblJBSizeLocal.Location = New System.Drawing.Point(8, 20)
        Me.lblJBSizeLocal.Name = "lblJBSizeLocal"
        Me.lblJBSizeLocal.Size = New System.Drawing.Size(54, 13)
        Me.lblJBSizeLocal.TabIndex = 3
        Me.lblJBSizeLocal.Tag = "CPagePanelServicesTxt_lblJBSize"
        Me.lblJBSizeLocal.Text = "Size [ms]:"
        '
        'grpJBRemoteSite
        '
        Me.grpJBRemoteSite.Controls.Add(Me.btnJBDefaultRemote)
        Me.grpJBRemoteSite.Controls.Add(Me.nudJBSizeRemote)
        Me.grpJBRemoteSite.Controls.Add(Me.lblJBSizeRemote)
        Me.grpJBRemoteSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpJBRemoteSite.Location = New System.Drawing.Point(224, 7)
        Me.grpJBRemoteSite.Name = "grpJBRemoteSite"
        Me.grpJBRemoteSite.Size = New System.Drawing.Size(210, 48)
        Me.grpJBRemoteSite.TabIndex = 20
        Me.grpJBRemoteSite.TabStop = False
        Me.grpJBRemoteSite.Tag = "genTxt_RemoteSite"
        Me.grpJBRemoteSite.Text = "Site2"
        '
        'btnJBDefaultRemote
        '
        Me.btnJBDefaultRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnJBDefaultRemote.Location = New System.Drawing.Point(136, 18)
        Me.btnJBDefaultRemote.Name = "btnJBDefaultRemote"
        Me.btnJBDefaultRemote.Size = New System.Drawing.Size(64, 21)
        Me.btnJBDefaultRemote.TabIndex = 2
        Me.btnJBDefaultRemote.Tag = "genTxt_Default"
        Me.btnJBDefaultRemote.Text = "Default"
        '
        'nudJBSizeRemote
        '
        Me.nudJBSizeRemote.BackColor = System.Drawing.Color.White
        Me.nudJBSizeRemote.DecimalPlaces = 1
        Me.nudJBSizeRemote.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudJBSizeRemote.IsReadOnly = False
        Me.nudJBSizeRemote.Location = New System.Drawing.Point(64, 18)
        Me.nudJBSizeRemote.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.nudJBSizeRemote.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudJBSizeRemote.Name = "nudJBSizeRemote"
        Me.nudJBSizeRemote.ReadOnly = True
        Me.nudJBSizeRemote.Size = New System.Drawing.Size(56, 21)
        Me.nudJBSizeRemote.TabIndex = 1
        Me.nudJBSizeRemote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudJBSizeRemote.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblJBSizeRemote
        '
        Me.lblJBSizeRemote.AutoSize = True
        Me.lblJBSizeRemote.Location = New System.Drawing.Point(8, 20)
        Me.lblJBSizeRemote.Name = "lblJBSizeRemote"
        Me.lblJBSizeRemote.Size = New System.Drawing.Size(54, 13)
        Me.lblJBSizeRemote.TabIndex = 0
        Me.lblJBSizeRemote.Tag = "CPagePanelServicesTxt_lblJBSize"
        Me.lblJBSizeRemote.Text = "Size [ms]:"
        '
        'tbRingProtection
        '
        Me.tbRingProtection.BackColor = System.Drawing.SystemColors.Control
        Me.tbRingProtection.Controls.Add(Me.pnlRing)
        Me.tbRingProtection.Location = New System.Drawing.Point(4, 22)
        Me.tbRingProtection.Name = "tbRingProtection"
        Me.tbRingProtection.Padding = New System.Windows.Forms.Padding(3)
        Me.tbRingProtection.Size = New System.Drawing.Size(445, 94)
        Me.tbRingProtection.TabIndex = 3
        Me.tbRingProtection.Tag = "ringTxt"
        Me.tbRingProtection.Text = "Ring"
        '
        'pnlRing
        '
        Me.pnlRing.ContextHelpID = "pnlRing"
        Me.pnlRing.Controls.Add(Me.lblRingNotSupported)
        Me.pnlRing.Controls.Add(Me.btnRingConfig)
        Me.pnlRing.Controls.Add(Me.pbRing)
        Me.pnlRing.Controls.Add(Me.lblRingConfiguration)
        Me.pnlRing.Location = New System.Drawing.Point(2, 3)
        Me.pnlRing.Name = "pnlRing"
        Me.pnlRing.Size = New System.Drawing.Size(440, 88)
        Me.pnlRing.TabIndex = 0
        '
        'lblRingNotSupported
        '
        Me.lblRingNotSupported.Font = New System.Drawing.Font("Microsoft Sans Serif", TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblRingNotSupported.Image = CType(resources.GetObject("lblRingNotSupported.Image"), System.Drawing.Image)
        Me.lblRingNotSupported.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRingNotSupported.Location = New System.Drawing.Point(12, 54)
        Me.lblRingNotSupported.Name = "lblRingNotSupported"
        Me.lblRingNotSupported.Size = New System.Drawing.Size(269, 20)
        Me.lblRingNotSupported.TabIndex = 41
        Me.lblRingNotSupported.Tag = "genTxt_FeatureNotSupported"
        Me.lblRingNotSupported.Text = "                                                                    Feature Not Supported "
        Me.lblRingNotSupported.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRingNotSupported.TooltipText = ""
        Me.lblRingNotSupported.Visible = False
        '
        'btnRingConfig
        '
        Me.btnRingConfig.Location = New System.Drawing.Point(346, 24)
        Me.btnRingConfig.Name = "btnRingConfig"
        Me.btnRingConfig.Size = New System.Drawing.Size(82, 21)
        Me.btnRingConfig.TabIndex = 40
        Me.btnRingConfig.Tag = "genTxt_Configure1"
        Me.btnRingConfig.Text = "Con&figure..."
        Me.btnRingConfig.UseVisualStyleBackColor = True
        '
        'pbRing
        '
        Me.pbRing.Image = CType(resources.GetObject("pbRing.Image"), System.Drawing.Image)
        Me.pbRing.Location = New System.Drawing.Point(13, 14)
        Me.pbRing.Name = "pbRing"
        Me.pbRing.Size = New System.Drawing.Size(36, 37)
        Me.pbRing.TabIndex = 39
        Me.pbRing.TabStop = False
        '
        'lblRingConfiguration
        '
        Me.lblRingConfiguration.AutoSize = True
        Me.lblRingConfiguration.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRingConfiguration.Location = New System.Drawing.Point(55, 24)
        Me.lblRingConfiguration.Name = "lblRingConfiguration"
        Me.lblRingConfiguration.Size = New System.Drawing.Size(165, 13)
        Me.lblRingConfiguration.TabIndex = 38
        Me.lblRingConfiguration.Tag = "RingFeatureLabel"
        Me.lblRingConfiguration.Text = "Configure Ethernet Ring Settings"
        '
        'grpARA
        '
        Me.grpARA.Controls.Add(Me.pnlServiceWiz)
        Me.grpARA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpARA.Location = New System.Drawing.Point(8, 0)
        Me.grpARA.Name = "grpARA"
        Me.grpARA.Size = New System.Drawing.Size(440, PROGRESS_BAR_LABEL_TOP_POSITION_Y)
        Me.grpARA.TabIndex = 0
        Me.grpARA.TabStop = False
        Me.grpARA.Tag = "CPagePanelServicesTxt_tpService"
        Me.grpARA.Text = "Service Configuration"
        '
        'pnlServiceWiz
        '
        Me.pnlServiceWiz.BackColor = System.Drawing.SystemColors.Control
        Me.pnlServiceWiz.ContextHelpID = "pnlServiceWiz"
        Me.pnlServiceWiz.Controls.Add(Me.pnlServiceIcon)
        Me.pnlServiceWiz.Controls.Add(Me.lblARALinkDistanceValues)
        Me.pnlServiceWiz.Controls.Add(Me.lblARADistanceTitle)
        Me.pnlServiceWiz.Controls.Add(Me.lblARARateTitle)
        Me.pnlServiceWiz.Controls.Add(Me.cbxARARates)
        Me.pnlServiceWiz.Controls.Add(Me.lblARAServicesTitle)
        Me.pnlServiceWiz.Controls.Add(Me.cbxARAServices)
        Me.pnlServiceWiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlServiceWiz.Location = New System.Drawing.Point(3, 17)
        Me.pnlServiceWiz.Name = "pnlServiceWiz"
        Me.pnlServiceWiz.Size = New System.Drawing.Size(434, 92)
        Me.pnlServiceWiz.TabIndex = 39
        '
        'pnlServiceIcon
        '
        Me.pnlServiceIcon.Location = New System.Drawing.Point(365, 2)
        Me.pnlServiceIcon.Name = "pnlServiceIcon"
        Me.pnlServiceIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlServiceIcon.TabIndex = 45
        '
        'lblARALinkDistanceValues
        '
        Me.lblARALinkDistanceValues.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblARALinkDistanceValues.Location = New System.Drawing.Point(189, 70)
        Me.lblARALinkDistanceValues.Name = "lblARALinkDistanceValues"
        Me.lblARALinkDistanceValues.Size = New System.Drawing.Size(170, 21)
        Me.lblARALinkDistanceValues.TabIndex = 44
        Me.lblARALinkDistanceValues.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblARADistanceTitle
        '
        Me.lblARADistanceTitle.AutoSize = True
        Me.lblARADistanceTitle.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblARADistanceTitle.Location = New System.Drawing.Point(45, 70)
        Me.lblARADistanceTitle.Name = "lblARADistanceTitle"
        Me.lblARADistanceTitle.Size = New System.Drawing.Size(48, 13)
        Me.lblARADistanceTitle.TabIndex = 43
        Me.lblARADistanceTitle.Tag = "CPagePanelServicesTxt_lblDistance"
        Me.lblARADistanceTitle.Text = "Distance"
        Me.lblARADistanceTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblARARateTitle
        '
        Me.lblARARateTitle.AutoSize = True
        Me.lblARARateTitle.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblARARateTitle.Location = New System.Drawing.Point(45, 37)
        Me.lblARARateTitle.Name = "lblARARateTitle"
        Me.lblARARateTitle.Size = New System.Drawing.Size(66, 13)
        Me.lblARARateTitle.TabIndex = 41
        Me.lblARARateTitle.Tag = "CPagePanelServicesTxt_lblRate"
        Me.lblARARateTitle.Text = "Rate [Mbps]"
        Me.lblARARateTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxARARates
        '
        Me.cbxARARates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxARARates.IsReadOnly = False
        Me.cbxARARates.Location = New System.Drawing.Point(189, 37)
        Me.cbxARARates.Name = "cbxARARates"
        Me.cbxARARates.Size = New System.Drawing.Size(170, 21)
        Me.cbxARARates.TabIndex = 34
        Me.cbxARARates.Text = Nothing
        '
        'lblARAServicesTitle
        '
        Me.lblARAServicesTitle.AutoSize = True
        Me.lblARAServicesTitle.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblARAServicesTitle.Location = New System.Drawing.Point(45, 4)
        Me.lblARAServicesTitle.Name = "lblARAServicesTitle"
        Me.lblARAServicesTitle.Size = New System.Drawing.Size(47, 13)
        Me.lblARAServicesTitle.TabIndex = 40
        Me.lblARAServicesTitle.Tag = "CPagePanelServicesTxt_lblServices"
        Me.lblARAServicesTitle.Text = "Services"
        Me.lblARAServicesTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxARAServices
        '
        Me.cbxARAServices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxARAServices.IsReadOnly = False
        Me.cbxARAServices.Location = New System.Drawing.Point(189, 4)
        Me.cbxARAServices.Name = "cbxARAServices"
        Me.cbxARAServices.Size = New System.Drawing.Size(170, 21)
        Me.cbxARAServices.TabIndex = TMCC_BITMASK_LENGTH
        Me.cbxARAServices.Text = Nothing
        '
        'wpMCServices
        '
        Me.wpMCServices.Description = "Select the Services and Rate."
        Me.wpMCServices.Heading = "Services"
        Me.wpMCServices.Location = New System.Drawing.Point(21, 71)
        Me.wpMCServices.Name = "wpMCServices"
        Me.wpMCServices.Size = New System.Drawing.Size(456, 230)
        Me.wpMCServices.TabIndex = 12
        '
        'wpTDMBackup
        '
        Me.wpTDMBackup.Description = "Backup Mode functionality configuration "
        Me.wpTDMBackup.Heading = "TDM Backup Service"
        Me.wpTDMBackup.Location = New System.Drawing.Point(21, 71)
        Me.wpTDMBackup.Name = "wpTDMBackup"
        Me.wpTDMBackup.Size = New System.Drawing.Size(456, 230)
        Me.wpTDMBackup.TabIndex = 9
        '
        'wpTDMParameters
        '
        Me.wpTDMParameters.Controls.Add(Me.pnlOther)
        Me.wpTDMParameters.Controls.Add(Me.pnlTMCC)
        Me.wpTDMParameters.Controls.Add(Me.pnlTDMClock)
        Me.wpTDMParameters.Description = "Configure the TDM Parameters below."
        Me.wpTDMParameters.Heading = "TDM Parameters"
        Me.wpTDMParameters.Location = New System.Drawing.Point(21, 71)
        Me.wpTDMParameters.Name = "wpTDMParameters"
        Me.wpTDMParameters.Size = New System.Drawing.Size(456, 230)
        Me.wpTDMParameters.TabIndex = 7
        '
        'pnlOther
        '
        Me.pnlOther.BackColor = System.Drawing.SystemColors.Control
        Me.pnlOther.Controls.Add(Me.grpLineCode)
        Me.pnlOther.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOther.Location = New System.Drawing.Point(0, 203)
        Me.pnlOther.Name = "pnlOther"
        Me.pnlOther.Size = New System.Drawing.Size(456, 40)
        Me.pnlOther.TabIndex = 1
        '
        'grpLineCode
        '
        Me.grpLineCode.Controls.Add(Me.rbtLineCode3)
        Me.grpLineCode.Controls.Add(Me.rbtLineCode4)
        Me.grpLineCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLineCode.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpLineCode.Location = New System.Drawing.Point(8, 0)
        Me.grpLineCode.Name = "grpLineCode"
        Me.grpLineCode.Size = New System.Drawing.Size(440, 32)
        Me.grpLineCode.TabIndex = 38
        Me.grpLineCode.TabStop = False
        Me.grpLineCode.Tag = "CPagePanelTDMParametersTxt_grpLineCode"
        Me.grpLineCode.Text = "Line Code"
        Me.grpLineCode.Visible = False
        '
        'rbtLineCode3
        '
        Me.rbtLineCode3.Checked = True
        Me.rbtLineCode3.IsDirty = False
        Me.rbtLineCode3.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.rbtLineCode3.Location = New System.Drawing.Point(144, 10)
        Me.rbtLineCode3.Name = "rbtLineCode3"
        Me.rbtLineCode3.Size = New System.Drawing.Size(62, 18)
        Me.rbtLineCode3.TabIndex = 8
        Me.rbtLineCode3.TabStop = True
        Me.rbtLineCode3.Tag = "CPagePanelTDMParametersTxt_rbtnB8ZS"
        Me.rbtLineCode3.Text = "B8ZS"
        '
        'rbtLineCode4
        '
        Me.rbtLineCode4.Location = New System.Drawing.Point(256, 10)
        Me.rbtLineCode4.Name = "rbtLineCode4"
        Me.rbtLineCode4.Size = New System.Drawing.Size(48, 18)
        Me.rbtLineCode4.TabIndex = 9
        Me.rbtLineCode4.Tag = "CPagePanelTDMParametersTxt_rbtnAMI"
        Me.rbtLineCode4.Text = "AMI"
        '
        'pnlTMCC
        '
        Me.pnlTMCC.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTMCC.Controls.Add(Me.grpMasterClock)
        Me.pnlTMCC.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTMCC.Location = New System.Drawing.Point(0, 144)
        Me.pnlTMCC.Name = "pnlTMCC"
        Me.pnlTMCC.Size = New System.Drawing.Size(456, 59)
        Me.pnlTMCC.TabIndex = 3
        '
        'grpMasterClock
        '
        Me.grpMasterClock.BackColor = System.Drawing.SystemColors.Control
        Me.grpMasterClock.Controls.Add(Me.lblTMCCActualTitle)
        Me.grpMasterClock.Controls.Add(Me.lblTMCCActualState)
        Me.grpMasterClock.Controls.Add(Me.lblTMCCDesiredTitle)
        Me.grpMasterClock.Controls.Add(Me.cbxTMCCDesiredState)
        Me.grpMasterClock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMasterClock.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMasterClock.Location = New System.Drawing.Point(8, 0)
        Me.grpMasterClock.Name = "grpMasterClock"
        Me.grpMasterClock.Size = New System.Drawing.Size(440, 56)
        Me.grpMasterClock.TabIndex = 0
        Me.grpMasterClock.TabStop = False
        Me.grpMasterClock.Tag = "CPagePanelTDMParametersTxt_grpMasterClock"
        Me.grpMasterClock.Text = "Master Clock"
        '
        'lblTMCCActualTitle
        '
        Me.lblTMCCActualTitle.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblTMCCActualTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTMCCActualTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTMCCActualTitle.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTMCCActualTitle.Location = New System.Drawing.Point(60, 16)
        Me.lblTMCCActualTitle.Name = "lblTMCCActualTitle"
        Me.lblTMCCActualTitle.Size = New System.Drawing.Size(160, 15)
        Me.lblTMCCActualTitle.TabIndex = 37
        Me.lblTMCCActualTitle.Tag = "LinkWizTxt_lblTMCCActualTitle"
        Me.lblTMCCActualTitle.Text = "Current"
        Me.lblTMCCActualTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTMCCActualState
        '
        Me.lblTMCCActualState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTMCCActualState.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTMCCActualState.Font = New System.Drawing.Font("Microsoft Sans Serif", TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblTMCCActualState.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTMCCActualState.Image = CType(resources.GetObject("lblTMCCActualState.Image"), System.Drawing.Image)
        Me.lblTMCCActualState.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTMCCActualState.Location = New System.Drawing.Point(60, TMCC_BITMASK_LENGTH)
        Me.lblTMCCActualState.Name = "lblTMCCActualState"
        Me.lblTMCCActualState.Size = New System.Drawing.Size(160, 22)
        Me.lblTMCCActualState.TabIndex = 39
        Me.lblTMCCActualState.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblTMCCActualState.TooltipText = ""
        '
        'lblTMCCDesiredTitle
        '
        Me.lblTMCCDesiredTitle.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblTMCCDesiredTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTMCCDesiredTitle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblTMCCDesiredTitle.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblTMCCDesiredTitle.Location = New System.Drawing.Point(220, 16)
        Me.lblTMCCDesiredTitle.Name = "lblTMCCDesiredTitle"
        Me.lblTMCCDesiredTitle.Size = New System.Drawing.Size(160, 15)
        Me.lblTMCCDesiredTitle.TabIndex = 38
        Me.lblTMCCDesiredTitle.Tag = "LinkWizTxt_lblTMCCDesiredTitle"
        Me.lblTMCCDesiredTitle.Text = "Mode"
        Me.lblTMCCDesiredTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxTMCCDesiredState
        '
        Me.cbxTMCCDesiredState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTMCCDesiredState.IsDirty = False
        Me.cbxTMCCDesiredState.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.cbxTMCCDesiredState.Location = New System.Drawing.Point(220, TMCC_BITMASK_LENGTH)
        Me.cbxTMCCDesiredState.Name = "cbxTMCCDesiredState"
        Me.cbxTMCCDesiredState.SearchByItem = False
        Me.cbxTMCCDesiredState.Size = New System.Drawing.Size(160, 21)
        Me.cbxTMCCDesiredState.TabIndex = 40
        '
        'pnlTDMClock
        '
        Me.pnlTDMClock.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTDMClock.Controls.Add(Me.grpTDMClock)
        Me.pnlTDMClock.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTDMClock.Location = New System.Drawing.Point(0, 0)
        Me.pnlTDMClock.Name = "pnlTDMClock"
        Me.pnlTDMClock.Size = New System.Drawing.Size(456, 144)
        Me.pnlTDMClock.TabIndex = 0
        '
        'grpTDMClock
        '
        Me.grpTDMClock.Controls.Add(Me.lstTTC)
        Me.grpTDMClock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTDMClock.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpTDMClock.Location = New System.Drawing.Point(8, 0)
        Me.grpTDMClock.Name = "grpTDMClock"
        Me.grpTDMClock.Size = New System.Drawing.Size(440, 136)
        Me.grpTDMClock.TabIndex = 0
        Me.grpTDMClock.TabStop = False
        Me.grpTDMClock.Tag = "CPagePanelTDMParametersTxt_grpTxClock"
        Me.grpTDMClock.Text = "TX Clock"
        '
        'lstTTC
        '
        Me.lstTTC.CurrentState = -1
        Me.lstTTC.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTTC.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstTTC.Location = New System.Drawing.Point(8, 16)
        Me.lstTTC.LockColumnSize = True
        Me.lstTTC.MultiSelect = False
        Me.lstTTC.Name = "lstTTC"
        Me.lstTTC.Size = New System.Drawing.Size(424, PROGRESS_BAR_LABEL_TOP_POSITION_Y)
        Me.lstTTC.TabIndex = 0
        Me.lstTTC.UseCompatibleStateImageBehavior = False
        Me.lstTTC.View = System.Windows.Forms.View.Details
        '
        'wpMCTdmParameters
        '
        Me.wpMCTdmParameters.Description = "Configure the TDM Parameters below."
        Me.wpMCTdmParameters.Heading = "TDM Parameters"
        Me.wpMCTdmParameters.Location = New System.Drawing.Point(21, 71)
        Me.wpMCTdmParameters.Name = "wpMCTdmParameters"
        Me.wpMCTdmParameters.Size = New System.Drawing.Size(456, 230)
        Me.wpMCTdmParameters.TabIndex = 13
        '
        'lblEvaluate
        '
        Me.lblEvaluate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEvaluate.Location = New System.Drawing.Point(168, 88)
        Me.lblEvaluate.Name = "lblEvaluate"
        Me.lblEvaluate.Size = New System.Drawing.Size(200, 17)
        Me.lblEvaluate.TabIndex = 104
        Me.lblEvaluate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblEvaluate.Visible = False
        '
        'pbData
        '
        Me.pbData.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbData.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbData.Location = New System.Drawing.Point(168, 71)
        Me.pbData.Maximum = 10
        Me.pbData.Name = "pbData"
        Me.pbData.Size = New System.Drawing.Size(200, 17)
        Me.pbData.TabIndex = 103
        Me.pbData.Visible = False
        '
        'pnlLineCode
        '
        Me.pnlLineCode.Controls.Add(Me.lblLC)
        Me.pnlLineCode.Controls.Add(Me.rbtLineCode2)
        Me.pnlLineCode.Controls.Add(Me.rbtLineCode1)
        Me.pnlLineCode.Location = New System.Drawing.Point(24, 103)
        Me.pnlLineCode.Name = "pnlLineCode"
        Me.pnlLineCode.Size = New System.Drawing.Size(322, 28)
        Me.pnlLineCode.TabIndex = 36
        Me.pnlLineCode.Visible = False
        '
        'lblLC
        '
        Me.lblLC.AutoSize = True
        Me.lblLC.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLC.Location = New System.Drawing.Point(-2, 0)
        Me.lblLC.Name = "lblLC"
        Me.lblLC.Size = New System.Drawing.Size(54, 13)
        Me.lblLC.TabIndex = 38
        Me.lblLC.Tag = "CPagePanelTDMParametersTxt_grpLineCode"
        Me.lblLC.Text = "Line Code"
        Me.lblLC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtLineCode2
        '
        Me.rbtLineCode2.Location = New System.Drawing.Point(240, -1)
        Me.rbtLineCode2.Name = "rbtLineCode2"
        Me.rbtLineCode2.Size = New System.Drawing.Size(48, 18)
        Me.rbtLineCode2.TabIndex = 9
        Me.rbtLineCode2.Tag = "CPagePanelTDMParametersTxt_rbtnAMI"
        Me.rbtLineCode2.Text = "AMI"
        '
        'rbtLineCode1
        '
        Me.rbtLineCode1.Checked = True
        Me.rbtLineCode1.IsDirty = False
        Me.rbtLineCode1.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.rbtLineCode1.Location = New System.Drawing.Point(144, -1)
        Me.rbtLineCode1.Name = "rbtLineCode1"
        Me.rbtLineCode1.Size = New System.Drawing.Size(62, 18)
        Me.rbtLineCode1.TabIndex = 8
        Me.rbtLineCode1.TabStop = True
        Me.rbtLineCode1.Tag = "CPagePanelTDMParametersTxt_rbtnB8ZS"
        Me.rbtLineCode1.Text = "B8ZS"
        '
        'epWizard
        '
        Me.epWizard.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epWizard.ContainerControl = Me
        '
        'XPander1
        '
        Me.XPander1.BackColor = System.Drawing.SystemColors.Control
        Me.XPander1.CaptionColor = System.Drawing.Color.FromArgb(CType(CType(198, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.XPander1.CaptionFont = New System.Drawing.Font(TTC_FONT_NAME, 8.0!, System.Drawing.FontStyle.Bold)
        Me.XPander1.CaptionText = "Monitor Link"
        Me.XPander1.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.XPander1.CaptionTextHighlightColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.XPander1.Controls.Add(Me.TDMViewARA)
        Me.XPander1.Controls.Add(Me.RadioView)
        Me.XPander1.Font = New System.Drawing.Font(TTC_FONT_NAME, 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XPander1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.XPander1.Location = New System.Drawing.Point(0, 368)
        Me.XPander1.Name = "XPander1"
        Me.XPander1.Padding = New System.Windows.Forms.Padding(0, 25, 0, 0)
        Me.XPander1.Size = New System.Drawing.Size(499, 125)
        Me.XPander1.TabIndex = 109
        '
        'TDMViewARA
        '
        Me.TDMViewARA.AutoResize = True
        Me.TDMViewARA.BackColor = System.Drawing.SystemColors.Control
        Me.TDMViewARA.BarBackColor = System.Drawing.SystemColors.ControlLight
        Me.TDMViewARA.BarColor = System.Drawing.Color.ForestGreen
        Me.TDMViewARA.BarSize = 66.7R
        Me.TDMViewARA.BarSizeW = 95.0R
        Me.TDMViewARA.BigFont = New System.Drawing.Font(TTC_FONT_NAME, 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewARA.BlendColor1 = System.Drawing.Color.LightGreen
        Me.TDMViewARA.BlendColor2 = System.Drawing.Color.LawnGreen
        Me.TDMViewARA.BlendColor3 = System.Drawing.Color.Green
        Me.TDMViewARA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TDMViewARA.Caption = ""
        Me.TDMViewARA.CaptionColor1 = ""
        Me.TDMViewARA.CaptionColor2 = ""
        Me.TDMViewARA.CaptionColor3 = ""
        Me.TDMViewARA.CaptionRelativePosition = True
        Me.TDMViewARA.CaptionSub = "    ETBE"
        Me.TDMViewARA.ExpectedValues = BraveRo.LinkQualityCtrl.eExpectedValues.Positive0100
        Me.TDMViewARA.Font = New System.Drawing.Font(TTC_FONT_NAME, 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewARA.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMViewARA.ImageSize = New System.Drawing.Size(16, 16)
        Me.TDMViewARA.LimitBorder = False
        Me.TDMViewARA.LimitColor = System.Drawing.Color.MediumSeaGreen
        Me.TDMViewARA.Location = New System.Drawing.Point(0, 80)
        Me.TDMViewARA.MaxWaterMarks = 0.0R
        Me.TDMViewARA.MinWaterMarks = 0.0R
        Me.TDMViewARA.MonitorEnabled = True
        Me.TDMViewARA.Name = "TDMViewARA"
        Me.TDMViewARA.Size = New System.Drawing.Size(499, 19)
        Me.TDMViewARA.SizeColor1 = "0.35"
        Me.TDMViewARA.SizeColor2 = "0.5"
        Me.TDMViewARA.SmallFont = New System.Drawing.Font(TTC_FONT_NAME, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TDMViewARA.Style = BraveRo.LinkQualityCtrl.eStyle.SingleColor
        Me.TDMViewARA.SubLimit = 0
        Me.TDMViewARA.TabIndex = 50
        Me.TDMViewARA.Title = ""
        Me.TDMViewARA.TittleLocal = ""
        Me.TDMViewARA.TittleRemote = ""
        Me.TDMViewARA.Type = BraveRo.LinkQualityCtrl.eBar.TDMARA
        '
        'RadioView
        '
        Me.RadioView.AutoResize = True
        Me.RadioView.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.RadioView.BarColor = System.Drawing.Color.ForestGreen
        Me.RadioView.BarSize = CType(44, Short)
        Me.RadioView.BarSizeW = 95.0R
        Me.RadioView.BigFont = New System.Drawing.Font(TTC_FONT_NAME, 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.CaptionSub = "    RSS [dBm]"
        Me.RadioView.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadioView.Font = New System.Drawing.Font(TTC_FONT_NAME, 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.RadioView.ImageSize = New System.Drawing.Size(24, 24)
        Me.RadioView.LimitBorder = False
        Me.RadioView.LimitColor = System.Drawing.Color.ForestGreen
        Me.RadioView.LittleFont = New System.Drawing.Font(TTC_FONT_NAME, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.Location = New System.Drawing.Point(0, 25)
        Me.RadioView.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioView.Name = "RadioView"
        Me.RadioView.RefreshData = True
        Me.RadioView.Size = New System.Drawing.Size(499, 74)
        Me.RadioView.StartBarColor = System.Drawing.Color.LightGreen
        Me.RadioView.TabIndex = 1
        Me.RadioView.Type = RadioViewCtrl.eType.Normal
        Me.RadioView.Wizard = True
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 100
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 20
        Me.ToolTip1.ShowAlways = True
        '
        'txtFinishedLabels
        '
        Me.txtFinishedLabels.BackColor = System.Drawing.Color.White
        Me.txtFinishedLabels.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFinishedLabels.Location = New System.Drawing.Point(174, 128)
        Me.txtFinishedLabels.Name = "txtFinishedLabels"
        Me.txtFinishedLabels.Size = New System.Drawing.Size(102, 148)
        Me.txtFinishedLabels.TabIndex = 0
        Me.txtFinishedLabels.Visible = False
        '
        'txtFinishedFields
        '
        Me.txtFinishedFields.BackColor = System.Drawing.Color.White
        Me.txtFinishedFields.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFinishedFields.Location = New System.Drawing.Point(293, 128)
        Me.txtFinishedFields.Name = "txtFinishedFields"
        Me.txtFinishedFields.Size = New System.Drawing.Size(198, 148)
        Me.txtFinishedFields.TabIndex = 1
        Me.txtFinishedFields.Visible = False
        '
        'tmrReselectChannel
        '
        Me.tmrReselectChannel.Interval = 1000
        '
        'toolTipTTC
        '
        Me.toolTipTTC.AutomaticDelay = 0
        Me.toolTipTTC.AutoPopDelay = 60000
        Me.toolTipTTC.InitialDelay = 500
        Me.toolTipTTC.ReshowDelay = 100
        Me.toolTipTTC.ShowAlways = True
        '
        'tmrTDMEvaluation
        '
        Me.tmrTDMEvaluation.Interval = 1000
        '
        'lblpbRetrievingData
        '
        Me.lblpbRetrievingData.BackColor = System.Drawing.SystemColors.Control
        Me.lblpbRetrievingData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblpbRetrievingData.Location = New System.Drawing.Point(56, 341)
        Me.lblpbRetrievingData.Name = "lblpbRetrievingData"
        Me.lblpbRetrievingData.Size = New System.Drawing.Size(171, 14)
        Me.lblpbRetrievingData.TabIndex = 114
        Me.lblpbRetrievingData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblpbRetrievingData.Visible = False
        '
        'pbRetrievingData
        '
        Me.pbRetrievingData.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbRetrievingData.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbRetrievingData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbRetrievingData.Location = New System.Drawing.Point(56, 326)
        Me.pbRetrievingData.Maximum = 10
        Me.pbRetrievingData.Name = "pbRetrievingData"
        Me.pbRetrievingData.Size = New System.Drawing.Size(171, 14)
        Me.pbRetrievingData.TabIndex = 113
        Me.pbRetrievingData.Visible = False
        '
        'udSpecific
        '
        Me.udSpecific.AccessibleDescription = "Up Down Numeric"
        Me.udSpecific.AccessibleName = "UpDownNumeric"
        Me.udSpecific.BackColor = System.Drawing.SystemColors.Window
        Me.udSpecific.DecimalPlaces = 3
        Me.udSpecific.Increment = New Decimal(New Integer() {5, 0, 0, 196608})
        Me.udSpecific.IsDirty = True
        Me.udSpecific.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.udSpecific.Location = New System.Drawing.Point(296, 17)
        Me.udSpecific.Name = "udSpecific"
        Me.udSpecific.ReadOnly = True
        Me.udSpecific.Size = New System.Drawing.Size(73, 20)
        Me.udSpecific.TabIndex = 1
        Me.udSpecific.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udSpecific.Visible = False
        '
        'cbxChannel
        '
        Me.cbxChannel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxChannel.IsDirty = False
        Me.cbxChannel.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.SNMP_CONFIGURATION
        Me.cbxChannel.Location = New System.Drawing.Point(168, 17)
        Me.cbxChannel.Name = "cbxChannel"
        Me.cbxChannel.SearchByItem = False
        Me.cbxChannel.Size = New System.Drawing.Size(120, 21)
        Me.cbxChannel.TabIndex = 2
        '
        'lblNotification
        '
        Me.lblNotification.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblNotification.AutoSize = True
        Me.lblNotification.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblNotification.Image = CType(resources.GetObject("lblNotification.Image"), System.Drawing.Image)
        Me.lblNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotification.Location = New System.Drawing.Point(-170, 58)
        Me.lblNotification.Name = "lblNotification"
        Me.lblNotification.Size = New System.Drawing.Size(49, 13)
        Me.lblNotification.TabIndex = 7
        Me.lblNotification.Text = "                                                                                                                                                   "
        Me.lblNotification.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblNotification.TooltipText = ""
        Me.lblNotification.Visible = False
        '
        'lblNotSupported
        '
        Me.lblNotSupported.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNotSupported.Font = New System.Drawing.Font(TTC_FONT_NAME, 9.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblNotSupported.Image = CType(resources.GetObject("lblNotSupported.Image"), System.Drawing.Image)
        Me.lblNotSupported.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotSupported.Location = New System.Drawing.Point(8, 8)
        Me.lblNotSupported.Name = "lblNotSupported"
        Me.lblNotSupported.Size = New System.Drawing.Size(170, CHK_AUTO_TOP_POSITION_NO_CBW)
        Me.lblNotSupported.TabIndex = 8
        Me.lblNotSupported.Tag = "genTxt_FeatureNotSupported"
        Me.lblNotSupported.Text = "                                                                                                                                                   Feature Not Supported"
        Me.lblNotSupported.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotSupported.TooltipText = ""
        Me.lblNotSupported.Visible = False
        '
        'LinkWiz
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(500, 469)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblpbRetrievingData)
        Me.Controls.Add(Me.pbRetrievingData)
        Me.Controls.Add(Me.XPander1)
        Me.Controls.Add(Me.WizardControl)
        Me.Controls.Add(Me.txtFinishedFields)
        Me.Controls.Add(Me.txtFinishedLabels)
        Me.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LinkWiz"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wizard"
        Me.WizardControl.ResumeLayout(False)
        Me.wpSystem.ResumeLayout(False)
        Me.pnlSystem.ResumeLayout(False)
        Me.pnlSystem.PerformLayout()
        Me.wpDFSChannels.ResumeLayout(False)
        Me.pnlChannels.ResumeLayout(False)
        Me.pnlChannels.PerformLayout()
        CType(Me.picDFS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAutoMode.ResumeLayout(False)
        Me.pnlInstallFreq.ResumeLayout(False)
        Me.pnlInstallFreq.PerformLayout()
        CType(Me.nudInstallFreq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udDFSSpecific, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpARAServices.ResumeLayout(False)
        Me.wpARAServices.PerformLayout()
        CType(Me.icoTDMEvaluation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCtrlService.ResumeLayout(False)
        Me.tpTDMJitterBuffer.ResumeLayout(False)
        Me.pnlTdmJitterBuffer.ResumeLayout(False)
        Me.grpJBLocalSite.ResumeLayout(False)
        Me.grpJBLocalSite.PerformLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpJBRemoteSite.ResumeLayout(False)
        Me.grpJBRemoteSite.PerformLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbRingProtection.ResumeLayout(False)
        Me.pnlRing.ResumeLayout(False)
        Me.pnlRing.PerformLayout()
        CType(Me.pbRing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpARA.ResumeLayout(False)
        Me.pnlServiceWiz.ResumeLayout(False)
        Me.pnlServiceWiz.PerformLayout()
        Me.wpTDMParameters.ResumeLayout(False)
        Me.pnlOther.ResumeLayout(False)
        Me.grpLineCode.ResumeLayout(False)
        Me.pnlTMCC.ResumeLayout(False)
        Me.grpMasterClock.ResumeLayout(False)
        Me.pnlTDMClock.ResumeLayout(False)
        Me.grpTDMClock.ResumeLayout(False)
        Me.pnlLineCode.ResumeLayout(False)
        Me.pnlLineCode.PerformLayout()
        CType(Me.epWizard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XPander1.ResumeLayout(False)
        CType(Me.udSpecific, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
