Partial Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem16 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem17 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem18 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem19 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem20 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem21 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem22 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim ListViewItem23 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("5.730")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LinkWizd2000))
        Me.WizardControl = New WizardControl.Wizard
        Me.wpSystem = New WizardControl.WizardPage
        Me.pnlSystem = New WmuxCommonCS.PanelEx
        Me.lblSSID = New System.Windows.Forms.Label
        Me.txtRemoteLocation = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblLocalLocation = New System.Windows.Forms.Label
        Me.txtLocalLocation = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblLinkName = New System.Windows.Forms.Label
        Me.txtLinkName = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblRemoteLocation = New System.Windows.Forms.Label
        Me.txtSSID = New WmuxCommonCS.CTextBox(Me.components)
        Me.lblLinkPassword = New System.Windows.Forms.Label
        Me.txtLinkPassword = New System.Windows.Forms.TextBox
        Me.btnChangeLinkPassword = New System.Windows.Forms.Button
        Me.wpDFSChannels = New WizardControl.WizardPage
        Me.pnlChannels = New WmuxCommonCS.PanelEx
        Me.pnlCbwRestIcon = New System.Windows.Forms.Panel
        Me.pnlCBWIcon = New System.Windows.Forms.Panel
        Me.cmbCBWValues = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblCBWName = New System.Windows.Forms.Label
        Me.picDFS = New System.Windows.Forms.PictureBox
        Me.chkAutoChannelSelection = New WmuxCommonCS.CCheckBox(Me.components)
        Me.udDFSSpecific = New WmuxSnmpMng.UpDownSNMP
        Me.cbxDFSChannels = New WmuxSnmpMng.ComboBoxSNMP
        Me.lblOperatingChannel = New System.Windows.Forms.Label
        Me.lblInstallationChannel = New System.Windows.Forms.Label
        Me.grpAutoMode = New System.Windows.Forms.GroupBox
        Me.btnClearAll = New WmuxCommonCS.CButton
        Me.btnSelectAll = New WmuxCommonCS.CButton
        Me.lblLinkStatus = New System.Windows.Forms.Label
        Me.pbReselectChannel = New System.Windows.Forms.ProgressBar
        Me.btnReselectChannel = New WmuxCommonCS.CButton
        Me.lstAvailableChannels = New WmuxCommonCS.WmuxChannelListView
        Me.clmChannel = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.btnPreferedChannels = New WmuxCommonCS.CButton
        Me.pnlInstallFreq = New System.Windows.Forms.Panel
        Me.nudInstallFreq = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblInstallFreq = New System.Windows.Forms.Label
        Me.wpBRS = New WizardControl.WizardPage
        Me.wpAntennaGain = New WizardControl.WizardPage
        Me.wpHSS = New WizardControl.WizardPage
        Me.wpARAServices = New WizardControl.WizardPage
        Me.wpTDMBackup = New WizardControl.WizardPage
        Me.wpTDMParameters = New WizardControl.WizardPage
        Me.lblARATDMEvaluation = New System.Windows.Forms.Label
        Me.tabCtrlService = New System.Windows.Forms.TabControl
        Me.tpService = New System.Windows.Forms.TabPage
        Me.tpTDMJitterBuffer = New System.Windows.Forms.TabPage
        Me.lblJBWarning = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.grpJBLocalSite = New System.Windows.Forms.GroupBox
        Me.btnJBDefaultLocal = New System.Windows.Forms.Button
        Me.nudJBSizeLocal = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeLocal = New System.Windows.Forms.Label
        Me.grpJBRemoteSite = New System.Windows.Forms.GroupBox
        Me.btnJBDefaultRemote = New System.Windows.Forms.Button
        Me.nudJBSizeRemote = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeRemote = New System.Windows.Forms.Label
        Me.grpARA = New System.Windows.Forms.GroupBox
        Me.pnlARA = New System.Windows.Forms.Panel
        Me.pnlServiceIcon = New System.Windows.Forms.Panel
        Me.lblARALinkDistanceValues = New System.Windows.Forms.Label
        Me.lblARADistanceTitle = New System.Windows.Forms.Label
        Me.lblARARateTitle = New System.Windows.Forms.Label
        Me.cbxARARates = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblARAServicesTitle = New System.Windows.Forms.Label
        Me.cbxARAServices = New WmuxCommonCS.CComboBox(Me.components)
        Me.epWizard = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.XPander1 = New XPanderControl.XPander
        Me.TDMViewAMA = New BraveRo.LinkQualityCtrl
        Me.RadioView = New RadioViewCtrl
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFinishedLabels = New System.Windows.Forms.Label
        Me.txtFinishedFields = New System.Windows.Forms.Label
        Me.tmrReselectChannel = New System.Windows.Forms.Timer(Me.components)
        Me.lblpbRetrievingData = New System.Windows.Forms.Label
        Me.pbRetrievingData = New System.Windows.Forms.ProgressBar
        Me.WizardControl.SuspendLayout()
        Me.wpSystem.SuspendLayout()
        Me.pnlSystem.SuspendLayout()
        Me.wpDFSChannels.SuspendLayout()
        Me.pnlChannels.SuspendLayout()
        CType(Me.picDFS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udDFSSpecific, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAutoMode.SuspendLayout()
        Me.pnlInstallFreq.SuspendLayout()
        CType(Me.nudInstallFreq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCtrlService.SuspendLayout()
        Me.tpTDMJitterBuffer.SuspendLayout()
        Me.grpJBLocalSite.SuspendLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpJBRemoteSite.SuspendLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpARA.SuspendLayout()
        Me.pnlARA.SuspendLayout()
        CType(Me.epWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XPander1.SuspendLayout()
        Me.SuspendLayout()
        '
        'WizardControl
        '
        Me.WizardControl.BackColor = System.Drawing.SystemColors.Control
        Me.WizardControl.BannerBitmap = CType(resources.GetObject("WizardControl.BannerBitmap"), System.Drawing.Image)
        Me.WizardControl.CloseForm = False
        Me.WizardControl.Controls.Add(Me.wpSystem)
        Me.WizardControl.Controls.Add(Me.wpDFSChannels)
        Me.WizardControl.Controls.Add(Me.wpBRS)
        Me.WizardControl.Controls.Add(Me.wpAntennaGain)
        Me.WizardControl.Controls.Add(Me.wpHSS)
        Me.WizardControl.Controls.Add(Me.wpARAServices)
        Me.WizardControl.Controls.Add(Me.wpTDMBackup)
        Me.WizardControl.Controls.Add(Me.wpTDMParameters)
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
        Me.pnlSystem.Controls.Add(Me.txtRemoteLocation)
        Me.pnlSystem.Controls.Add(Me.lblLocalLocation)
        Me.pnlSystem.Controls.Add(Me.txtLocalLocation)
        Me.pnlSystem.Controls.Add(Me.lblLinkName)
        Me.pnlSystem.Controls.Add(Me.txtLinkName)
        Me.pnlSystem.Controls.Add(Me.lblRemoteLocation)
        Me.pnlSystem.Controls.Add(Me.txtSSID)
        Me.pnlSystem.Controls.Add(Me.lblLinkPassword)
        Me.pnlSystem.Controls.Add(Me.txtLinkPassword)
        Me.pnlSystem.Controls.Add(Me.btnChangeLinkPassword)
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
        'txtRemoteLocation
        '
        Me.txtRemoteLocation.IsReadOnly = False
        Me.txtRemoteLocation.Location = New System.Drawing.Point(168, 118)
        Me.txtRemoteLocation.MaxLength = 15
        Me.txtRemoteLocation.Name = "txtRemoteLocation"
        Me.txtRemoteLocation.Size = New System.Drawing.Size(171, 21)
        Me.txtRemoteLocation.TabIndex = 108
        '
        'lblLocalLocation
        '
        Me.lblLocalLocation.AutoSize = True
        Me.lblLocalLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblLocalLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLocalLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLocalLocation.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocalLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocalLocation.Location = New System.Drawing.Point(21, 86)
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
        Me.txtLocalLocation.MaxLength = 15
        Me.txtLocalLocation.Name = "txtLocalLocation"
        Me.txtLocalLocation.Size = New System.Drawing.Size(171, 21)
        Me.txtLocalLocation.TabIndex = 107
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
        'txtLinkName
        '
        Me.txtLinkName.IsReadOnly = False
        Me.txtLinkName.Location = New System.Drawing.Point(168, 48)
        Me.txtLinkName.MaxLength = 15
        Me.txtLinkName.Name = "txtLinkName"
        Me.txtLinkName.Size = New System.Drawing.Size(171, 21)
        Me.txtLinkName.TabIndex = 106
        '
        'lblRemoteLocation
        '
        Me.lblRemoteLocation.AutoSize = True
        Me.lblRemoteLocation.BackColor = System.Drawing.SystemColors.Control
        Me.lblRemoteLocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRemoteLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRemoteLocation.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemoteLocation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRemoteLocation.Location = New System.Drawing.Point(21, 121)
        Me.lblRemoteLocation.Name = "lblRemoteLocation"
        Me.lblRemoteLocation.Size = New System.Drawing.Size(37, 13)
        Me.lblRemoteLocation.TabIndex = 99
        Me.lblRemoteLocation.Tag = "genTxt_RemoteSite"
        Me.lblRemoteLocation.Text = " Site 2"
        Me.lblRemoteLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSSID
        '
        Me.txtSSID.IsReadOnly = False
        Me.txtSSID.Location = New System.Drawing.Point(168, 13)
        Me.txtSSID.MaxLength = 24
        Me.txtSSID.Name = "txtSSID"
        Me.txtSSID.Size = New System.Drawing.Size(171, 21)
        Me.txtSSID.TabIndex = 105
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
        Me.lblLinkPassword.Location = New System.Drawing.Point(21, 156)
        Me.lblLinkPassword.Name = "lblLinkPassword"
        Me.lblLinkPassword.Size = New System.Drawing.Size(74, 13)
        Me.lblLinkPassword.TabIndex = 101
        Me.lblLinkPassword.Tag = "LinkWizTxt_lblLinkPassword"
        Me.lblLinkPassword.Text = "Link Password"
        Me.lblLinkPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLinkPassword
        '
        Me.txtLinkPassword.AcceptsReturn = True
        Me.txtLinkPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtLinkPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLinkPassword.Enabled = False
        Me.txtLinkPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLinkPassword.Location = New System.Drawing.Point(168, 153)
        Me.txtLinkPassword.MaxLength = 15
        Me.txtLinkPassword.Name = "txtLinkPassword"
        Me.txtLinkPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtLinkPassword.Size = New System.Drawing.Size(171, 21)
        Me.txtLinkPassword.TabIndex = 104
        Me.txtLinkPassword.Tag = "1"
        Me.txtLinkPassword.Text = "1234567890123456"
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
        Me.pnlChannels.Controls.Add(Me.pnlCbwRestIcon)
        Me.pnlChannels.Controls.Add(Me.pnlCBWIcon)
        Me.pnlChannels.Controls.Add(Me.cmbCBWValues)
        Me.pnlChannels.Controls.Add(Me.lblCBWName)
        Me.pnlChannels.Controls.Add(Me.picDFS)
        Me.pnlChannels.Controls.Add(Me.chkAutoChannelSelection)
        Me.pnlChannels.Controls.Add(Me.udDFSSpecific)
        Me.pnlChannels.Controls.Add(Me.cbxDFSChannels)
        Me.pnlChannels.Controls.Add(Me.lblOperatingChannel)
        Me.pnlChannels.Controls.Add(Me.lblInstallationChannel)
        Me.pnlChannels.Controls.Add(Me.grpAutoMode)
        Me.pnlChannels.Controls.Add(Me.pnlInstallFreq)
        Me.pnlChannels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChannels.Location = New System.Drawing.Point(0, 0)
        Me.pnlChannels.Name = "pnlChannels"
        Me.pnlChannels.Size = New System.Drawing.Size(456, 230)
        Me.pnlChannels.TabIndex = 0
        '
        'pnlCbwRestIcon
        '
        Me.pnlCbwRestIcon.Location = New System.Drawing.Point(315, 40)
        Me.pnlCbwRestIcon.Name = "pnlCbwRestIcon"
        Me.pnlCbwRestIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlCbwRestIcon.TabIndex = 33
        '
        'pnlCBWIcon
        '
        Me.pnlCBWIcon.Location = New System.Drawing.Point(0, 40)
        Me.pnlCBWIcon.Name = "pnlCBWIcon"
        Me.pnlCBWIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlCBWIcon.TabIndex = 31
        Me.pnlCBWIcon.Visible = False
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
        'lblCBWName
        '
        Me.lblCBWName.AutoSize = True
        Me.lblCBWName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCBWName.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCBWName.Location = New System.Drawing.Point(24, 46)
        Me.lblCBWName.Name = "lblCBWName"
        Me.lblCBWName.Size = New System.Drawing.Size(130, 13)
        Me.lblCBWName.TabIndex = 15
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
        'chkAutoChannelSelection
        '
        Me.chkAutoChannelSelection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoChannelSelection.IsReadOnly = False
        Me.chkAutoChannelSelection.Location = New System.Drawing.Point(24, 67)
        Me.chkAutoChannelSelection.Name = "chkAutoChannelSelection"
        Me.chkAutoChannelSelection.Size = New System.Drawing.Size(189, 21)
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
        Me.udDFSSpecific.Locate = CType(101, WmuxCommonCS.GlobalConsts.eCommunityType)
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
        Me.cbxDFSChannels.Locate = CType(101, WmuxCommonCS.GlobalConsts.eCommunityType)
        Me.cbxDFSChannels.Location = New System.Drawing.Point(187, 12)
        Me.cbxDFSChannels.Name = "cbxDFSChannels"
        Me.cbxDFSChannels.SearchByItem = False
        Me.cbxDFSChannels.Size = New System.Drawing.Size(120, 21)
        Me.cbxDFSChannels.TabIndex = 22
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
        Me.grpAutoMode.Controls.Add(Me.btnPreferedChannels)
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
        Me.btnClearAll.Size = New System.Drawing.Size(100, 23)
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
        Me.btnSelectAll.Size = New System.Drawing.Size(100, 23)
        Me.btnSelectAll.TabIndex = 107
        Me.btnSelectAll.Tag = "genTxt_btnSelectAll"
        Me.btnSelectAll.Text = "&Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'lblLinkStatus
        '
        Me.lblLinkStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLinkStatus.Location = New System.Drawing.Point(187, 110)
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
        Me.pbReselectChannel.Location = New System.Drawing.Point(187, 110)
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
        Me.btnReselectChannel.Size = New System.Drawing.Size(100, 23)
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
        ListViewItem1.Checked = True
        ListViewItem1.StateImageIndex = 1
        ListViewItem2.Checked = True
        ListViewItem2.StateImageIndex = 1
        ListViewItem3.Checked = True
        ListViewItem3.StateImageIndex = 1
        ListViewItem4.Checked = True
        ListViewItem4.StateImageIndex = 1
        ListViewItem5.Checked = True
        ListViewItem5.StateImageIndex = 1
        ListViewItem6.Checked = True
        ListViewItem6.StateImageIndex = 1
        ListViewItem7.Checked = True
        ListViewItem7.StateImageIndex = 1
        ListViewItem8.Checked = True
        ListViewItem8.StateImageIndex = 1
        ListViewItem9.Checked = True
        ListViewItem9.StateImageIndex = 1
        ListViewItem10.Checked = True
        ListViewItem10.StateImageIndex = 1
        ListViewItem11.Checked = True
        ListViewItem11.StateImageIndex = 1
        ListViewItem12.Checked = True
        ListViewItem12.StateImageIndex = 1
        ListViewItem13.Checked = True
        ListViewItem13.StateImageIndex = 1
        ListViewItem14.Checked = True
        ListViewItem14.StateImageIndex = 1
        ListViewItem15.Checked = True
        ListViewItem15.StateImageIndex = 1
        ListViewItem16.Checked = True
        ListViewItem16.StateImageIndex = 1
        ListViewItem17.Checked = True
        ListViewItem17.StateImageIndex = 1
        ListViewItem18.Checked = True
        ListViewItem18.StateImageIndex = 1
        ListViewItem19.Checked = True
        ListViewItem19.StateImageIndex = 1
        ListViewItem20.Checked = True
        ListViewItem20.StateImageIndex = 1
        ListViewItem21.Checked = True
        ListViewItem21.StateImageIndex = 1
        ListViewItem22.Checked = True
        ListViewItem22.StateImageIndex = 1
        ListViewItem23.Checked = True
        ListViewItem23.StateImageIndex = 1
        Me.lstAvailableChannels.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9, ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13, ListViewItem14, ListViewItem15, ListViewItem16, ListViewItem17, ListViewItem18, ListViewItem19, ListViewItem20, ListViewItem21, ListViewItem22, ListViewItem23})
        Me.lstAvailableChannels.LabelWrap = False
        Me.lstAvailableChannels.Location = New System.Drawing.Point(5, 19)
        Me.lstAvailableChannels.MultiSelect = False
        Me.lstAvailableChannels.Name = "lstAvailableChannels"
        Me.lstAvailableChannels.Size = New System.Drawing.Size(446, 68)
        Me.lstAvailableChannels.TabIndex = 4
        Me.lstAvailableChannels.UseCompatibleStateImageBehavior = False
        Me.lstAvailableChannels.View = System.Windows.Forms.View.List
        '
        'clmChannel
        '
        Me.clmChannel.Width = 76
        '
        'btnPreferedChannels
        '
        Me.btnPreferedChannels.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPreferedChannels.IsReadOnly = False
        Me.btnPreferedChannels.Location = New System.Drawing.Point(323, 94)
        Me.btnPreferedChannels.Name = "btnPreferedChannels"
        Me.btnPreferedChannels.Size = New System.Drawing.Size(100, 23)
        Me.btnPreferedChannels.TabIndex = 109
        Me.btnPreferedChannels.Tag = "frmServicesConfigurationTxt_btnPreferedChannels"
        Me.btnPreferedChannels.Text = "&Prefered"
        Me.btnPreferedChannels.UseVisualStyleBackColor = True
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
        'wpBRS
        '
        Me.wpBRS.Description = "Any changes to the Channel field may result in a Link re-synchronization."
        Me.wpBRS.Heading = "BRS Channel Settings"
        Me.wpBRS.Location = New System.Drawing.Point(21, 71)
        Me.wpBRS.Name = "wpBRS"
        Me.wpBRS.Size = New System.Drawing.Size(456, 230)
        Me.wpBRS.TabIndex = 10
        '
        'wpAntennaGain
        '
        Me.wpAntennaGain.Description = "Fill the Tx Power and Antenna fields of local and remote sites."
        Me.wpAntennaGain.Heading = "Tx Power and Antenna parameters"
        Me.wpAntennaGain.Location = New System.Drawing.Point(21, 71)
        Me.wpAntennaGain.Name = "wpAntennaGain"
        Me.wpAntennaGain.Size = New System.Drawing.Size(456, 230)
        Me.wpAntennaGain.TabIndex = 11
        '
        'wpHSS
        '
        Me.wpHSS.Description = "Settings for reducing mutual interference between multiple units at the Hub Site" & _
            "."
        Me.wpHSS.Heading = "Hub Site Synchronization Settings"
        Me.wpHSS.Location = New System.Drawing.Point(21, 71)
        Me.wpHSS.Name = "wpHSS"
        Me.wpHSS.Size = New System.Drawing.Size(456, 230)
        Me.wpHSS.TabIndex = 9
        '
        'wpARAServices
        '
        Me.wpARAServices.Description = "Select the Services and Rate."
        Me.wpARAServices.Heading = "Services"
        Me.wpARAServices.Location = New System.Drawing.Point(21, 71)
        Me.wpARAServices.Name = "wpARAServices"
        Me.wpARAServices.Size = New System.Drawing.Size(456, 230)
        Me.wpARAServices.TabIndex = 8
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
        Me.wpTDMParameters.Description = "Configure the TDM Parameters below."
        Me.wpTDMParameters.Heading = "TDM Parameters"
        Me.wpTDMParameters.Location = New System.Drawing.Point(21, 71)
        Me.wpTDMParameters.Name = "wpTDMParameters"
        Me.wpTDMParameters.Size = New System.Drawing.Size(456, 230)
        Me.wpTDMParameters.TabIndex = 7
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
        'tabCtrlService
        '
        Me.tabCtrlService.Controls.Add(Me.tpService)
        Me.tabCtrlService.Controls.Add(Me.tpTDMJitterBuffer)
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
        Me.tpTDMJitterBuffer.BackColor = System.Drawing.SystemColors.Control
        Me.tpTDMJitterBuffer.Controls.Add(Me.lblJBWarning)
        Me.tpTDMJitterBuffer.Controls.Add(Me.grpJBLocalSite)
        Me.tpTDMJitterBuffer.Controls.Add(Me.grpJBRemoteSite)
        Me.tpTDMJitterBuffer.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tpTDMJitterBuffer.Location = New System.Drawing.Point(4, 22)
        Me.tpTDMJitterBuffer.Name = "tpTDMJitterBuffer"
        Me.tpTDMJitterBuffer.Size = New System.Drawing.Size(445, 94)
        Me.tpTDMJitterBuffer.TabIndex = 1
        Me.tpTDMJitterBuffer.Tag = "CPagePanelServicesTxt_tpTDMJitterBuffer"
        Me.tpTDMJitterBuffer.Text = "TDM Jitter Buffer"
        '
        'lblJBWarning
        '
        Me.lblJBWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblJBWarning.Image = CType(resources.GetObject("lblJBWarning.Image"), System.Drawing.Image)
        Me.lblJBWarning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJBWarning.Location = New System.Drawing.Point(8, 68)
        Me.lblJBWarning.Name = "lblJBWarning"
        Me.lblJBWarning.Size = New System.Drawing.Size(424, 16)
        Me.lblJBWarning.TabIndex = 19
        Me.lblJBWarning.Text = "                                                        "
        Me.lblJBWarning.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblJBWarning.TooltipText = ""
        '
        'grpJBLocalSite
        '
        Me.grpJBLocalSite.Controls.Add(Me.btnJBDefaultLocal)
        Me.grpJBLocalSite.Controls.Add(Me.nudJBSizeLocal)
        Me.grpJBLocalSite.Controls.Add(Me.lblJBSizeLocal)
        Me.grpJBLocalSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpJBLocalSite.Location = New System.Drawing.Point(8, 11)
        Me.grpJBLocalSite.Name = "grpJBLocalSite"
        Me.grpJBLocalSite.Size = New System.Drawing.Size(210, 48)
        Me.grpJBLocalSite.TabIndex = 18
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
        Me.grpJBRemoteSite.Location = New System.Drawing.Point(228, 11)
        Me.grpJBRemoteSite.Name = "grpJBRemoteSite"
        Me.grpJBRemoteSite.Size = New System.Drawing.Size(210, 48)
        Me.grpJBRemoteSite.TabIndex = 17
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
        'grpARA
        '
        Me.grpARA.Controls.Add(Me.pnlARA)
        Me.grpARA.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpARA.Location = New System.Drawing.Point(8, 0)
        Me.grpARA.Name = "grpARA"
        Me.grpARA.Size = New System.Drawing.Size(440, 112)
        Me.grpARA.TabIndex = 0
        Me.grpARA.TabStop = False
        Me.grpARA.Tag = "CPagePanelServicesTxt_tpService"
        Me.grpARA.Text = "Service Configuration"
        '
        'pnlARA
        '
        Me.pnlARA.BackColor = System.Drawing.SystemColors.Control
        Me.pnlARA.Controls.Add(Me.pnlServiceIcon)
        Me.pnlARA.Controls.Add(Me.lblARALinkDistanceValues)
        Me.pnlARA.Controls.Add(Me.lblARADistanceTitle)
        Me.pnlARA.Controls.Add(Me.lblARARateTitle)
        Me.pnlARA.Controls.Add(Me.cbxARARates)
        Me.pnlARA.Controls.Add(Me.lblARAServicesTitle)
        Me.pnlARA.Controls.Add(Me.cbxARAServices)
        Me.pnlARA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlARA.Location = New System.Drawing.Point(3, 16)
        Me.pnlARA.Name = "pnlARA"
        Me.pnlARA.Size = New System.Drawing.Size(434, 93)
        Me.pnlARA.TabIndex = 39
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
        Me.cbxARAServices.TabIndex = 30
        Me.cbxARAServices.Text = Nothing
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
        Me.XPander1.Controls.Add(Me.TDMViewAMA)
        Me.XPander1.Controls.Add(Me.RadioView)
        Me.XPander1.Font = New System.Drawing.Font(TTC_FONT_NAME, 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XPander1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.XPander1.Location = New System.Drawing.Point(0, 368)
        Me.XPander1.Name = "XPander1"
        Me.XPander1.Padding = New System.Windows.Forms.Padding(0, 25, 0, 0)
        Me.XPander1.Size = New System.Drawing.Size(499, 125)
        Me.XPander1.TabIndex = 109
        '
        'TDMViewAMA
        '
        Me.TDMViewAMA.AutoResize = True
        Me.TDMViewAMA.BackColor = System.Drawing.SystemColors.Control
        Me.TDMViewAMA.BarBackColor = System.Drawing.SystemColors.ControlLight
        Me.TDMViewAMA.BarColor = System.Drawing.Color.ForestGreen
        Me.TDMViewAMA.BarSize = CType(66.7, Double)
        Me.TDMViewAMA.BarSizeW = 95.0R
        Me.TDMViewAMA.BigFont = New System.Drawing.Font(TTC_FONT_NAME, 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewAMA.BlendColor1 = System.Drawing.Color.LightGreen
        Me.TDMViewAMA.BlendColor2 = System.Drawing.Color.LawnGreen
        Me.TDMViewAMA.BlendColor3 = System.Drawing.Color.Green
        Me.TDMViewAMA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TDMViewAMA.Caption = ""
        Me.TDMViewAMA.CaptionColor1 = ""
        Me.TDMViewAMA.CaptionColor2 = ""
        Me.TDMViewAMA.CaptionColor3 = ""
        Me.TDMViewAMA.CaptionRelativePosition = True
        Me.TDMViewAMA.CaptionSub = "    TBFR ( Evaluation)"
        Me.TDMViewAMA.ExpectedValues = CType(0, BraveRo.LinkQualityCtrl.eExpectedValues)
        Me.TDMViewAMA.Font = New System.Drawing.Font(TTC_FONT_NAME, 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewAMA.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMViewAMA.ImageSize = New System.Drawing.Size(24, 24)
        Me.TDMViewAMA.LimitBorder = False
        Me.TDMViewAMA.LimitColor = System.Drawing.Color.MediumSeaGreen
        Me.TDMViewAMA.Location = New System.Drawing.Point(0, 80)
        Me.TDMViewAMA.MaxWaterMarks = 0.0R
        Me.TDMViewAMA.MinWaterMarks = 0.0R
        Me.TDMViewAMA.MonitorEnabled = True
        Me.TDMViewAMA.Name = "TDMViewAMA"
        Me.TDMViewAMA.Size = New System.Drawing.Size(499, 27)
        Me.TDMViewAMA.SizeColor1 = "0.35"
        Me.TDMViewAMA.SizeColor2 = "0.5"
        Me.TDMViewAMA.SmallFont = New System.Drawing.Font(TTC_FONT_NAME, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TDMViewAMA.Style = CType(0, BraveRo.LinkQualityCtrl.eStyle)
        Me.TDMViewAMA.SubLimit = 0
        Me.TDMViewAMA.TabIndex = 50
        Me.TDMViewAMA.Title = ""
        Me.TDMViewAMA.TittleLocal = ""
        Me.TDMViewAMA.TittleRemote = ""
        Me.TDMViewAMA.Type = CType(4, BraveRo.LinkQualityCtrl.eBar)
        '
        'RadioView
        '
        Me.RadioView.AutoResize = True
        Me.RadioView.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.RadioView.BarColor = System.Drawing.Color.ForestGreen
        Me.RadioView.BarSize = 44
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
        'lblpbRetrievingData
        '
        Me.lblpbRetrievingData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblpbRetrievingData.Location = New System.Drawing.Point(172, 341)
        Me.lblpbRetrievingData.Name = "lblpbRetrievingData"
        Me.lblpbRetrievingData.Size = New System.Drawing.Size(171, 14)
        Me.lblpbRetrievingData.TabIndex = 110
        Me.lblpbRetrievingData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblpbRetrievingData.Visible = False
        '
        'pbRetrievingData
        '
        Me.pbRetrievingData.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbRetrievingData.Font = New System.Drawing.Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbRetrievingData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbRetrievingData.Location = New System.Drawing.Point(172, 326)
        Me.pbRetrievingData.Maximum = 10
        Me.pbRetrievingData.Name = "pbRetrievingData"
        Me.pbRetrievingData.Size = New System.Drawing.Size(171, 14)
        Me.pbRetrievingData.TabIndex = 111
        Me.pbRetrievingData.Visible = False
        '
        'LinkWizd2000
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
        Me.Name = "LinkWizd2000"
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
        CType(Me.udDFSSpecific, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAutoMode.ResumeLayout(False)
        Me.pnlInstallFreq.ResumeLayout(False)
        Me.pnlInstallFreq.PerformLayout()
        CType(Me.nudInstallFreq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCtrlService.ResumeLayout(False)
        Me.tpTDMJitterBuffer.ResumeLayout(False)
        Me.grpJBLocalSite.ResumeLayout(False)
        Me.grpJBLocalSite.PerformLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpJBRemoteSite.ResumeLayout(False)
        Me.grpJBRemoteSite.PerformLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpARA.ResumeLayout(False)
        Me.pnlARA.ResumeLayout(False)
        Me.pnlARA.PerformLayout()
        CType(Me.epWizard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XPander1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
