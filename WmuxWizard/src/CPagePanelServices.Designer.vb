Option Explicit On
Imports WmuxCommonCS
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelServices
    Inherits BraveRo.CPagePanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            RemoveHandlers()
            m_epServices.Dispose()
            m_epServices = Nothing

            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CPagePanelServices))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlAtddControl = New WmuxCommonCS.PanelEx()
        Me.ctlATDD = New BraveRo.ctlTxRatioConfig()
        Me.pnlEvaluate = New System.Windows.Forms.Panel()
        Me.icoTDMEvaluation = New System.Windows.Forms.PictureBox()
        Me.lblARATDMEvaluation = New System.Windows.Forms.Label()
        Me.btnARATDMEvaluate = New System.Windows.Forms.Button()
        Me.pnlInventory = New WmuxCommonCS.PanelEx()
        Me.pnlServices = New System.Windows.Forms.Panel()
        Me.tabCtrlService = New System.Windows.Forms.TabControl()
        Me.tpService = New System.Windows.Forms.TabPage()
        Me.pnlServiceWiz = New WmuxCommonCS.PanelEx()
        Me.pnlServiceIcon = New System.Windows.Forms.Panel()
        Me.btnServiceConfig = New System.Windows.Forms.Button()
        Me.lblDistanceValue = New System.Windows.Forms.Label()
        Me.cbxRate = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblServicesValue = New System.Windows.Forms.Label()
        Me.lblDistance = New System.Windows.Forms.Label()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.lblServices = New System.Windows.Forms.Label()
        Me.tpTDMJitterBuffer = New System.Windows.Forms.TabPage()
        Me.pnlTdmJitterBuffer = New WmuxCommonCS.PanelEx()
        Me.lblJBWarning = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.grpJBLocalSite = New System.Windows.Forms.GroupBox()
        Me.btnJBDefaultLocal = New System.Windows.Forms.Button()
        Me.nudJBSizeLocal = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeLocal = New System.Windows.Forms.Label()
        Me.grpJBRemoteSite = New System.Windows.Forms.GroupBox()
        Me.btnJBDefaultRemote = New System.Windows.Forms.Button()
        Me.nudJBSizeRemote = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblJBSizeRemote = New System.Windows.Forms.Label()
        Me.tpHotStandby = New System.Windows.Forms.TabPage()
        Me.ctlHotStanby = New BraveRo.ctlHotStanbyConfig()
        Me.tbRingProtection = New System.Windows.Forms.TabPage()
        Me.pnlRing = New WmuxCommonCS.PanelEx()
        Me.lblRingNotSupported = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.btnRingConfig = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblRingConfiguration = New System.Windows.Forms.Label()
        Me.tpQoS = New System.Windows.Forms.TabPage()
        Me.pnlQoS = New WmuxCommonCS.PanelEx()
        Me.lblDescriptionQos = New System.Windows.Forms.Label()
        Me.grpRemoteQos = New System.Windows.Forms.GroupBox()
        Me.btnRemoteQosConfig = New System.Windows.Forms.Button()
        Me.grpLocalQos = New System.Windows.Forms.GroupBox()
        Me.btnLocalQosConfig = New System.Windows.Forms.Button()
        Me.lblQosNotSupported = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.m_epServices = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlBase.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlAtddControl.SuspendLayout()
        Me.pnlEvaluate.SuspendLayout()
        CType(Me.icoTDMEvaluation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlServices.SuspendLayout()
        Me.tabCtrlService.SuspendLayout()
        Me.tpService.SuspendLayout()
        Me.pnlServiceWiz.SuspendLayout()
        Me.tpTDMJitterBuffer.SuspendLayout()
        Me.pnlTdmJitterBuffer.SuspendLayout()
        Me.grpJBLocalSite.SuspendLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpJBRemoteSite.SuspendLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpHotStandby.SuspendLayout()
        Me.tbRingProtection.SuspendLayout()
        Me.pnlRing.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpQoS.SuspendLayout()
        Me.pnlQoS.SuspendLayout()
        Me.grpRemoteQos.SuspendLayout()
        Me.grpLocalQos.SuspendLayout()
        CType(Me.m_epServices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlMain)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlAtddControl)
        Me.pnlMain.Controls.Add(Me.pnlEvaluate)
        Me.pnlMain.Controls.Add(Me.pnlInventory)
        Me.pnlMain.Controls.Add(Me.pnlServices)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(8, 8)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(440, 214)
        Me.pnlMain.TabIndex = 2
        '
        'pnlAtddControl
        '
        Me.pnlAtddControl.Controls.Add(Me.ctlATDD)
        Me.pnlAtddControl.Location = New System.Drawing.Point(19, 113)
        Me.pnlAtddControl.Name = "pnlAtddControl"
        Me.pnlAtddControl.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlAtddControl.Size = New System.Drawing.Size(402, 97)
        Me.pnlAtddControl.TabIndex = 8
        Me.pnlAtddControl.Visible = False
        '
        'ctlATDD
        '
        Me.ctlATDD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlATDD.ForceSet = False
        Me.ctlATDD.IsReadOnly = False
        Me.ctlATDD.Location = New System.Drawing.Point(1, 1)
        Me.ctlATDD.Name = "ctlATDD"
        Me.ctlATDD.Size = New System.Drawing.Size(400, 95)
        Me.ctlATDD.TabIndex = 0
        '
        'pnlEvaluate
        '
        Me.pnlEvaluate.BackColor = System.Drawing.SystemColors.Control
        Me.pnlEvaluate.Controls.Add(Me.icoTDMEvaluation)
        Me.pnlEvaluate.Controls.Add(Me.lblARATDMEvaluation)
        Me.pnlEvaluate.Controls.Add(Me.btnARATDMEvaluate)
        Me.pnlEvaluate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEvaluate.Location = New System.Drawing.Point(0, 107)
        Me.pnlEvaluate.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlEvaluate.Name = "pnlEvaluate"
        Me.pnlEvaluate.Size = New System.Drawing.Size(440, 27)
        Me.pnlEvaluate.TabIndex = 7
        '
        'icoTDMEvaluation
        '
        Me.icoTDMEvaluation.BackColor = System.Drawing.Color.Transparent
        Me.icoTDMEvaluation.Image = CType(resources.GetObject("icoTDMEvaluation.Image"), System.Drawing.Image)
        Me.icoTDMEvaluation.Location = New System.Drawing.Point(3, 6)
        Me.icoTDMEvaluation.Name = "icoTDMEvaluation"
        Me.icoTDMEvaluation.Size = New System.Drawing.Size(16, 16)
        Me.icoTDMEvaluation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.icoTDMEvaluation.TabIndex = 0
        Me.icoTDMEvaluation.TabStop = False
        Me.icoTDMEvaluation.Visible = False
        '
        'lblARATDMEvaluation
        '
        Me.lblARATDMEvaluation.Location = New System.Drawing.Point(25, 3)
        Me.lblARATDMEvaluation.Name = "lblARATDMEvaluation"
        Me.lblARATDMEvaluation.Size = New System.Drawing.Size(336, 21)
        Me.lblARATDMEvaluation.TabIndex = 109
        Me.lblARATDMEvaluation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblARATDMEvaluation.Visible = False
        '
        'btnARATDMEvaluate
        '
        Me.btnARATDMEvaluate.Enabled = False
        Me.btnARATDMEvaluate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnARATDMEvaluate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnARATDMEvaluate.Location = New System.Drawing.Point(364, 3)
        Me.btnARATDMEvaluate.Name = "btnARATDMEvaluate"
        Me.btnARATDMEvaluate.Size = New System.Drawing.Size(73, 21)
        Me.btnARATDMEvaluate.TabIndex = 108
        Me.btnARATDMEvaluate.Tag = "CPagePanelServicesTxt_btnARATDMEvaluate"
        Me.btnARATDMEvaluate.Text = "&Evaluate"
        '
        'pnlInventory
        '
        Me.pnlInventory.BackColor = System.Drawing.SystemColors.Control
        Me.pnlInventory.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlInventory.Location = New System.Drawing.Point(0, 134)
        Me.pnlInventory.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlInventory.Name = "pnlInventory"
        Me.pnlInventory.Size = New System.Drawing.Size(440, 80)
        Me.pnlInventory.TabIndex = 6
        '
        'pnlServices
        '
        Me.pnlServices.BackColor = System.Drawing.SystemColors.Control
        Me.pnlServices.Controls.Add(Me.tabCtrlService)
        Me.pnlServices.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlServices.Location = New System.Drawing.Point(0, 0)
        Me.pnlServices.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlServices.Name = "pnlServices"
        Me.pnlServices.Size = New System.Drawing.Size(440, 107)
        Me.pnlServices.TabIndex = 4
        '
        'tabCtrlService
        '
        Me.tabCtrlService.Controls.Add(Me.tpService)
        Me.tabCtrlService.Controls.Add(Me.tpTDMJitterBuffer)
        Me.tabCtrlService.Controls.Add(Me.tpHotStandby)
        Me.tabCtrlService.Controls.Add(Me.tbRingProtection)
        Me.tabCtrlService.Controls.Add(Me.tpQoS)
        Me.tabCtrlService.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCtrlService.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.tabCtrlService.Location = New System.Drawing.Point(0, 0)
        Me.tabCtrlService.Margin = New System.Windows.Forms.Padding(0)
        Me.tabCtrlService.Name = "tabCtrlService"
        Me.tabCtrlService.Padding = New System.Drawing.Point(0, 0)
        Me.tabCtrlService.SelectedIndex = 0
        Me.tabCtrlService.Size = New System.Drawing.Size(440, 107)
        Me.tabCtrlService.TabIndex = 47
        Me.tabCtrlService.Tag = ""
        '
        'tpService
        '
        Me.tpService.Controls.Add(Me.pnlServiceWiz)
        Me.tpService.Location = New System.Drawing.Point(4, 22)
        Me.tpService.Name = "tpService"
        Me.tpService.Size = New System.Drawing.Size(432, 81)
        Me.tpService.TabIndex = 0
        Me.tpService.Tag = "CPagePanelServicesTxt_tpService"
        Me.tpService.Text = "Service Configuration"
        '
        'pnlServiceWiz
        '
        Me.pnlServiceWiz.ContextHelpID = "pnlServiceWiz"
        Me.pnlServiceWiz.Controls.Add(Me.pnlServiceIcon)
        Me.pnlServiceWiz.Controls.Add(Me.btnServiceConfig)
        Me.pnlServiceWiz.Controls.Add(Me.lblDistanceValue)
        Me.pnlServiceWiz.Controls.Add(Me.cbxRate)
        Me.pnlServiceWiz.Controls.Add(Me.lblServicesValue)
        Me.pnlServiceWiz.Controls.Add(Me.lblDistance)
        Me.pnlServiceWiz.Controls.Add(Me.lblRate)
        Me.pnlServiceWiz.Controls.Add(Me.lblServices)
        Me.pnlServiceWiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlServiceWiz.Location = New System.Drawing.Point(0, 0)
        Me.pnlServiceWiz.Name = "pnlServiceWiz"
        Me.pnlServiceWiz.Size = New System.Drawing.Size(432, 81)
        Me.pnlServiceWiz.TabIndex = 0
        '
        'pnlServiceIcon
        '
        Me.pnlServiceIcon.Location = New System.Drawing.Point(388, 5)
        Me.pnlServiceIcon.Name = "pnlServiceIcon"
        Me.pnlServiceIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlServiceIcon.TabIndex = 54
        '
        'btnServiceConfig
        '
        Me.btnServiceConfig.Location = New System.Drawing.Point(300, 7)
        Me.btnServiceConfig.Name = "btnServiceConfig"
        Me.btnServiceConfig.Size = New System.Drawing.Size(82, 21)
        Me.btnServiceConfig.TabIndex = 53
        Me.btnServiceConfig.Tag = "genTxt_Configure1"
        Me.btnServiceConfig.Text = "Con&figure..."
        Me.btnServiceConfig.UseVisualStyleBackColor = True
        '
        'lblDistanceValue
        '
        Me.lblDistanceValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDistanceValue.Location = New System.Drawing.Point(134, 55)
        Me.lblDistanceValue.Name = "lblDistanceValue"
        Me.lblDistanceValue.Size = New System.Drawing.Size(160, 21)
        Me.lblDistanceValue.TabIndex = 52
        Me.lblDistanceValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxRate
        '
        Me.cbxRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRate.FormattingEnabled = True
        Me.cbxRate.IsReadOnly = False
        Me.cbxRate.Location = New System.Drawing.Point(134, 31)
        Me.cbxRate.MaxDropDownItems = 9
        Me.cbxRate.Name = "cbxRate"
        Me.cbxRate.Size = New System.Drawing.Size(160, 21)
        Me.cbxRate.TabIndex = 51
        Me.cbxRate.Text = Nothing
        '
        'lblServicesValue
        '
        Me.lblServicesValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblServicesValue.Location = New System.Drawing.Point(134, 7)
        Me.lblServicesValue.Name = "lblServicesValue"
        Me.lblServicesValue.Size = New System.Drawing.Size(160, 21)
        Me.lblServicesValue.TabIndex = 50
        Me.lblServicesValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDistance
        '
        Me.lblDistance.AutoSize = True
        Me.lblDistance.Location = New System.Drawing.Point(50, 59)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(48, 13)
        Me.lblDistance.TabIndex = 49
        Me.lblDistance.Tag = "CPagePanelServicesTxt_lblDistance"
        Me.lblDistance.Text = "Distance"
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(50, 34)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(66, 13)
        Me.lblRate.TabIndex = 48
        Me.lblRate.Tag = "CPagePanelServicesTxt_lblRate"
        Me.lblRate.Text = "Rate [Mbps]"
        '
        'lblServices
        '
        Me.lblServices.AutoSize = True
        Me.lblServices.Location = New System.Drawing.Point(51, 11)
        Me.lblServices.Name = "lblServices"
        Me.lblServices.Size = New System.Drawing.Size(47, 13)
        Me.lblServices.TabIndex = 47
        Me.lblServices.Tag = "CPagePanelServicesTxt_lblServices"
        Me.lblServices.Text = "Services"
        '
        'tpTDMJitterBuffer
        '
        Me.tpTDMJitterBuffer.BackColor = System.Drawing.SystemColors.Control
        Me.tpTDMJitterBuffer.Controls.Add(Me.pnlTdmJitterBuffer)
        Me.tpTDMJitterBuffer.Location = New System.Drawing.Point(4, 22)
        Me.tpTDMJitterBuffer.Margin = New System.Windows.Forms.Padding(0)
        Me.tpTDMJitterBuffer.Name = "tpTDMJitterBuffer"
        Me.tpTDMJitterBuffer.Size = New System.Drawing.Size(432, 81)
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
        Me.pnlTdmJitterBuffer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTdmJitterBuffer.Location = New System.Drawing.Point(0, 0)
        Me.pnlTdmJitterBuffer.Name = "pnlTdmJitterBuffer"
        Me.pnlTdmJitterBuffer.Size = New System.Drawing.Size(432, 81)
        Me.pnlTdmJitterBuffer.TabIndex = 0
        '
        'lblJBWarning
        '
        Me.lblJBWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblJBWarning.Image = CType(resources.GetObject("lblJBWarning.Image"), System.Drawing.Image)
        Me.lblJBWarning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJBWarning.Location = New System.Drawing.Point(4, 60)
        Me.lblJBWarning.Name = "lblJBWarning"
        Me.lblJBWarning.Size = New System.Drawing.Size(424, 16)
        Me.lblJBWarning.TabIndex = 22
        Me.lblJBWarning.Text = resources.GetString("lblJBWarning.Text")
        Me.lblJBWarning.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblJBWarning.TooltipText = ""
        '
        'grpJBLocalSite
        '
        Me.grpJBLocalSite.Controls.Add(Me.btnJBDefaultLocal)
        Me.grpJBLocalSite.Controls.Add(Me.nudJBSizeLocal)
        Me.grpJBLocalSite.Controls.Add(Me.lblJBSizeLocal)
        Me.grpJBLocalSite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpJBLocalSite.Location = New System.Drawing.Point(4, 4)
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
        Me.grpJBRemoteSite.Location = New System.Drawing.Point(218, 4)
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
        'tpHotStandby
        '
        Me.tpHotStandby.BackColor = System.Drawing.SystemColors.Control
        Me.tpHotStandby.Controls.Add(Me.ctlHotStanby)
        Me.tpHotStandby.Location = New System.Drawing.Point(4, 22)
        Me.tpHotStandby.Name = "tpHotStandby"
        Me.tpHotStandby.Padding = New System.Windows.Forms.Padding(3)
        Me.tpHotStandby.Size = New System.Drawing.Size(432, 81)
        Me.tpHotStandby.TabIndex = 2
        Me.tpHotStandby.Tag = "frmCnfgMilRTTxt_grpHotStandby"
        Me.tpHotStandby.Text = "Hot Standby"
        '
        'ctlHotStanby
        '
        Me.ctlHotStanby.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlHotStanby.Location = New System.Drawing.Point(3, 3)
        Me.ctlHotStanby.Name = "ctlHotStanby"
        Me.ctlHotStanby.Padding = New System.Windows.Forms.Padding(8)
        Me.ctlHotStanby.Size = New System.Drawing.Size(426, 75)
        Me.ctlHotStanby.TabIndex = 0
        '
        'tbRingProtection
        '
        Me.tbRingProtection.BackColor = System.Drawing.SystemColors.Control
        Me.tbRingProtection.Controls.Add(Me.pnlRing)
        Me.tbRingProtection.Location = New System.Drawing.Point(4, 22)
        Me.tbRingProtection.Name = "tbRingProtection"
        Me.tbRingProtection.Padding = New System.Windows.Forms.Padding(3)
        Me.tbRingProtection.Size = New System.Drawing.Size(432, 81)
        Me.tbRingProtection.TabIndex = 3
        Me.tbRingProtection.Tag = "ringTxt"
        Me.tbRingProtection.Text = "Ring"
        '
        'pnlRing
        '
        Me.pnlRing.ContextHelpID = "pnlRing"
        Me.pnlRing.Controls.Add(Me.lblRingNotSupported)
        Me.pnlRing.Controls.Add(Me.btnRingConfig)
        Me.pnlRing.Controls.Add(Me.PictureBox1)
        Me.pnlRing.Controls.Add(Me.lblRingConfiguration)
        Me.pnlRing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRing.Location = New System.Drawing.Point(3, 3)
        Me.pnlRing.Name = "pnlRing"
        Me.pnlRing.Size = New System.Drawing.Size(426, 75)
        Me.pnlRing.TabIndex = 0
        '
        'lblRingNotSupported
        '
        Me.lblRingNotSupported.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblRingNotSupported.Image = CType(resources.GetObject("lblRingNotSupported.Image"), System.Drawing.Image)
        Me.lblRingNotSupported.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRingNotSupported.Location = New System.Drawing.Point(12, 48)
        Me.lblRingNotSupported.Name = "lblRingNotSupported"
        Me.lblRingNotSupported.Size = New System.Drawing.Size(269, 20)
        Me.lblRingNotSupported.TabIndex = 40
        Me.lblRingNotSupported.Tag = "genTxt_FeatureNotSupported"
        Me.lblRingNotSupported.Text = "                                               Feature Not Supported "
        Me.lblRingNotSupported.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRingNotSupported.TooltipText = ""
        Me.lblRingNotSupported.Visible = False
        '
        'btnRingConfig
        '
        Me.btnRingConfig.Location = New System.Drawing.Point(333, 11)
        Me.btnRingConfig.Name = "btnRingConfig"
        Me.btnRingConfig.Size = New System.Drawing.Size(82, 21)
        Me.btnRingConfig.TabIndex = 39
        Me.btnRingConfig.Tag = "genTxt_Configure1"
        Me.btnRingConfig.Text = "Con&figure..."
        Me.btnRingConfig.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(13, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(36, 37)
        Me.PictureBox1.TabIndex = 38
        Me.PictureBox1.TabStop = False
        '
        'lblRingConfiguration
        '
        Me.lblRingConfiguration.AutoSize = True
        Me.lblRingConfiguration.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRingConfiguration.Location = New System.Drawing.Point(65, 16)
        Me.lblRingConfiguration.Name = "lblRingConfiguration"
        Me.lblRingConfiguration.Size = New System.Drawing.Size(165, 13)
        Me.lblRingConfiguration.TabIndex = 37
        Me.lblRingConfiguration.Tag = "RingFeatureLabel"
        Me.lblRingConfiguration.Text = "Configure Ethernet Ring Settings"
        '
        'tpQoS
        '
        Me.tpQoS.BackColor = System.Drawing.SystemColors.Control
        Me.tpQoS.Controls.Add(Me.pnlQoS)
        Me.tpQoS.Location = New System.Drawing.Point(4, 22)
        Me.tpQoS.Name = "tpQoS"
        Me.tpQoS.Padding = New System.Windows.Forms.Padding(3)
        Me.tpQoS.Size = New System.Drawing.Size(432, 81)
        Me.tpQoS.TabIndex = 4
        Me.tpQoS.Tag = "qosTabTitle"
        Me.tpQoS.Text = "Ethernet QoS"
        '
        'pnlQoS
        '
        Me.pnlQoS.ContextHelpID = "pnlQoS"
        Me.pnlQoS.Controls.Add(Me.lblDescriptionQos)
        Me.pnlQoS.Controls.Add(Me.grpRemoteQos)
        Me.pnlQoS.Controls.Add(Me.grpLocalQos)
        Me.pnlQoS.Controls.Add(Me.lblQosNotSupported)
        Me.pnlQoS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlQoS.Location = New System.Drawing.Point(3, 3)
        Me.pnlQoS.Name = "pnlQoS"
        Me.pnlQoS.Size = New System.Drawing.Size(426, 75)
        Me.pnlQoS.TabIndex = 0
        '
        'lblDescriptionQos
        '
        Me.lblDescriptionQos.Location = New System.Drawing.Point(9, 13)
        Me.lblDescriptionQos.Name = "lblDescriptionQos"
        Me.lblDescriptionQos.Size = New System.Drawing.Size(191, 13)
        Me.lblDescriptionQos.TabIndex = 38
        Me.lblDescriptionQos.Tag = "qosDescriptionMsg"
        Me.lblDescriptionQos.Text = "Configure Ethernet Quality of Service."
        '
        'grpRemoteQos
        '
        Me.grpRemoteQos.Controls.Add(Me.btnRemoteQosConfig)
        Me.grpRemoteQos.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRemoteQos.Location = New System.Drawing.Point(271, 37)
        Me.grpRemoteQos.Margin = New System.Windows.Forms.Padding(0)
        Me.grpRemoteQos.Name = "grpRemoteQos"
        Me.grpRemoteQos.Padding = New System.Windows.Forms.Padding(0)
        Me.grpRemoteQos.Size = New System.Drawing.Size(146, 38)
        Me.grpRemoteQos.TabIndex = 36
        Me.grpRemoteQos.TabStop = False
        Me.grpRemoteQos.Tag = "genTxt_RemoteSite"
        Me.grpRemoteQos.Text = "Site2"
        '
        'btnRemoteQosConfig
        '
        Me.btnRemoteQosConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoteQosConfig.Location = New System.Drawing.Point(54, 14)
        Me.btnRemoteQosConfig.Name = "btnRemoteQosConfig"
        Me.btnRemoteQosConfig.Size = New System.Drawing.Size(80, 21)
        Me.btnRemoteQosConfig.TabIndex = 6
        Me.btnRemoteQosConfig.Tag = "genTxt_Configure2"
        Me.btnRemoteQosConfig.Text = "Configure..."
        '
        'grpLocalQos
        '
        Me.grpLocalQos.Controls.Add(Me.btnLocalQosConfig)
        Me.grpLocalQos.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLocalQos.Location = New System.Drawing.Point(271, -2)
        Me.grpLocalQos.Margin = New System.Windows.Forms.Padding(0)
        Me.grpLocalQos.Name = "grpLocalQos"
        Me.grpLocalQos.Padding = New System.Windows.Forms.Padding(0)
        Me.grpLocalQos.Size = New System.Drawing.Size(146, 38)
        Me.grpLocalQos.TabIndex = 37
        Me.grpLocalQos.TabStop = False
        Me.grpLocalQos.Tag = "genTxt_LocalSite"
        Me.grpLocalQos.Text = "Site1"
        '
        'btnLocalQosConfig
        '
        Me.btnLocalQosConfig.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnLocalQosConfig.Location = New System.Drawing.Point(54, 14)
        Me.btnLocalQosConfig.Name = "btnLocalQosConfig"
        Me.btnLocalQosConfig.Size = New System.Drawing.Size(80, 21)
        Me.btnLocalQosConfig.TabIndex = 5
        Me.btnLocalQosConfig.Tag = "genTxt_Configure1"
        Me.btnLocalQosConfig.Text = "Configure..."
        '
        'lblQosNotSupported
        '
        Me.lblQosNotSupported.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblQosNotSupported.Image = CType(resources.GetObject("lblQosNotSupported.Image"), System.Drawing.Image)
        Me.lblQosNotSupported.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblQosNotSupported.Location = New System.Drawing.Point(-1, 54)
        Me.lblQosNotSupported.Name = "lblQosNotSupported"
        Me.lblQosNotSupported.Size = New System.Drawing.Size(269, 20)
        Me.lblQosNotSupported.TabIndex = 35
        Me.lblQosNotSupported.Tag = "genTxt_FeatureNotSupported"
        Me.lblQosNotSupported.Text = "                                           Feature Not Supported "
        Me.lblQosNotSupported.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblQosNotSupported.TooltipText = ""
        Me.lblQosNotSupported.Visible = False
        '
        'm_epServices
        '
        Me.m_epServices.ContainerControl = Me
        '
        'CPagePanelServices
        '
        Me.Name = "CPagePanelServices"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlAtddControl.ResumeLayout(False)
        Me.pnlEvaluate.ResumeLayout(False)
        Me.pnlEvaluate.PerformLayout()
        CType(Me.icoTDMEvaluation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlServices.ResumeLayout(False)
        Me.tabCtrlService.ResumeLayout(False)
        Me.tpService.ResumeLayout(False)
        Me.pnlServiceWiz.ResumeLayout(False)
        Me.pnlServiceWiz.PerformLayout()
        Me.tpTDMJitterBuffer.ResumeLayout(False)
        Me.pnlTdmJitterBuffer.ResumeLayout(False)
        Me.grpJBLocalSite.ResumeLayout(False)
        Me.grpJBLocalSite.PerformLayout()
        CType(Me.nudJBSizeLocal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpJBRemoteSite.ResumeLayout(False)
        Me.grpJBRemoteSite.PerformLayout()
        CType(Me.nudJBSizeRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpHotStandby.ResumeLayout(False)
        Me.tbRingProtection.ResumeLayout(False)
        Me.pnlRing.ResumeLayout(False)
        Me.pnlRing.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpQoS.ResumeLayout(False)
        Me.pnlQoS.ResumeLayout(False)
        Me.grpRemoteQos.ResumeLayout(False)
        Me.grpLocalQos.ResumeLayout(False)
        CType(Me.m_epServices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlInventory As WmuxCommonCS.PanelEx
    Friend WithEvents pnlServices As System.Windows.Forms.Panel
    Friend WithEvents pnlEvaluate As System.Windows.Forms.Panel
    Friend WithEvents tabCtrlService As System.Windows.Forms.TabControl
    Friend WithEvents tpService As System.Windows.Forms.TabPage
    Friend WithEvents tpTDMJitterBuffer As System.Windows.Forms.TabPage
    Friend WithEvents lblARATDMEvaluation As System.Windows.Forms.Label
    Friend WithEvents btnARATDMEvaluate As System.Windows.Forms.Button
    Friend WithEvents m_epServices As System.Windows.Forms.ErrorProvider
    Friend WithEvents tpHotStandby As System.Windows.Forms.TabPage
    Friend WithEvents ctlHotStanby As BraveRo.ctlHotStanbyConfig
    Friend WithEvents pnlAtddControl As WmuxCommonCS.PanelEx
    Friend WithEvents ctlATDD As BraveRo.ctlTxRatioConfig
    Friend WithEvents icoTDMEvaluation As System.Windows.Forms.PictureBox
    Friend WithEvents tbRingProtection As System.Windows.Forms.TabPage
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tpQoS As System.Windows.Forms.TabPage
    Friend WithEvents pnlTdmJitterBuffer As WmuxCommonCS.PanelEx
    Friend WithEvents lblJBWarning As WmuxCommonCS.CLabelNotify
    Friend WithEvents grpJBLocalSite As System.Windows.Forms.GroupBox
    Friend WithEvents btnJBDefaultLocal As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeLocal As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeLocal As System.Windows.Forms.Label
    Friend WithEvents grpJBRemoteSite As System.Windows.Forms.GroupBox
    Friend WithEvents btnJBDefaultRemote As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeRemote As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeRemote As System.Windows.Forms.Label
    Friend WithEvents pnlQoS As WmuxCommonCS.PanelEx
    Friend WithEvents lblDescriptionQos As System.Windows.Forms.Label
    Friend WithEvents grpRemoteQos As System.Windows.Forms.GroupBox
    Friend WithEvents btnRemoteQosConfig As System.Windows.Forms.Button
    Friend WithEvents grpLocalQos As System.Windows.Forms.GroupBox
    Friend WithEvents btnLocalQosConfig As System.Windows.Forms.Button
    Friend WithEvents lblQosNotSupported As WmuxCommonCS.CLabelNotify
    Friend WithEvents pnlServiceWiz As WmuxCommonCS.PanelEx
    Friend WithEvents pnlServiceIcon As System.Windows.Forms.Panel
    Friend WithEvents btnServiceConfig As System.Windows.Forms.Button
    Friend WithEvents lblDistanceValue As System.Windows.Forms.Label
    Friend WithEvents cbxRate As WmuxCommonCS.CComboBox
    Friend WithEvents lblServicesValue As System.Windows.Forms.Label
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents lblServices As System.Windows.Forms.Label
    Friend WithEvents pnlRing As WmuxCommonCS.PanelEx
    Friend WithEvents lblRingNotSupported As WmuxCommonCS.CLabelNotify
    Friend WithEvents btnRingConfig As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblRingConfiguration As System.Windows.Forms.Label

End Class
