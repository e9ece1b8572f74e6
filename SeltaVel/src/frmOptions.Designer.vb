Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
		Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("")
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.btnMonitorFindFile = New System.Windows.Forms.Button
		Me.chkMonitorLogToFile = New System.Windows.Forms.CheckBox
		Me.lblPeriod = New System.Windows.Forms.Label
		Me.lblSNMPMonitor = New System.Windows.Forms.Label
		Me.CommonDialog = New System.Windows.Forms.SaveFileDialog
		Me.btnSubmit = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.epOptions = New System.Windows.Forms.ErrorProvider(Me.components)
		Me.grpMonitor = New System.Windows.Forms.GroupBox
		Me.Period1 = New System.Windows.Forms.NumericUpDown
		Me.txtMonitorPath = New System.Windows.Forms.TextBox
		Me.lblMonitor = New System.Windows.Forms.Label
		Me.lblTime = New System.Windows.Forms.Label
		Me.btnApply = New System.Windows.Forms.Button
		Me.cdSeverity = New System.Windows.Forms.ColorDialog
		Me.tcOptions = New System.Windows.Forms.TabControl
		Me.TP0 = New System.Windows.Forms.TabPage
		Me.TP1 = New System.Windows.Forms.TabPage
		Me.pnlPrefEvents = New WmuxCommonCS.PanelEx
		Me.grpTrapAuth = New System.Windows.Forms.GroupBox
		Me.txtTrapPswd = New WmuxCommonCS.ctlPasswordTextBoxWrapper
		Me.lblPsw = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtTrapUser = New WmuxCommonCS.CTextBox(Me.components)
		Me.Label3 = New System.Windows.Forms.Label
		Me.OptionsFrm = New System.Windows.Forms.GroupBox
		Me.lblLogger = New System.Windows.Forms.Label
		Me.btnLoggerFindFile = New System.Windows.Forms.Button
		Me.txtLoggerPath = New System.Windows.Forms.TextBox
		Me.chkLoggerLogToFile = New System.Windows.Forms.CheckBox
		Me.lblEventLog = New System.Windows.Forms.Label
		Me.grpEventsPriority = New System.Windows.Forms.GroupBox
		Me.btnReset = New System.Windows.Forms.Button
		Me.btnLogger = New System.Windows.Forms.Button
		Me.btnInfo = New System.Windows.Forms.Button
		Me.btnNormal = New System.Windows.Forms.Button
		Me.btnWarning = New System.Windows.Forms.Button
		Me.btnMinor = New System.Windows.Forms.Button
		Me.btnMajor = New System.Windows.Forms.Button
		Me.btnSevere = New System.Windows.Forms.Button
		Me.btnCritical = New System.Windows.Forms.Button
		Me.lvwSeverity = New System.Windows.Forms.ListView
		Me.chPriority = New System.Windows.Forms.ColumnHeader
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.TP2 = New System.Windows.Forms.TabPage
		Me.pnlQuickInstall = New System.Windows.Forms.Panel
		Me.grpQuickInstall = New WmuxCommonCS.GroupBoxEx
		Me.chkEnableQuickInstall = New WmuxCommonCS.CCheckBox(Me.components)
		Me.gbSNMPParams = New WmuxCommonCS.GroupBoxEx
		Me.lblSNMPTimeout = New System.Windows.Forms.Label
		Me.numSNMPTimeout = New System.Windows.Forms.NumericUpDown
		Me.Label2 = New System.Windows.Forms.Label
		Me.numMonitorInterval = New System.Windows.Forms.NumericUpDown
		Me.lblMiliSec = New System.Windows.Forms.Label
		Me.grpLanguage = New WmuxCommonCS.GroupBoxEx
		Me.cbxLanguage = New WmuxCommonCS.CComboBox(Me.components)
		Me.grpCheckUpdates = New WmuxCommonCS.GroupBoxEx
		Me.chkEnableCheckUpdates = New WmuxCommonCS.CCheckBox(Me.components)
		Me.grpAdvanced = New WmuxCommonCS.GroupBoxEx
		Me.btnRestoreAlertsDefaults = New System.Windows.Forms.Button
		Me.TP3 = New System.Windows.Forms.TabPage
		Me.grpGSU = New WmuxCommonCS.GroupBoxEx
		Me.rdDegreesMinutesSeconds = New WmuxCommonCS.CRadioButton(Me.components)
		Me.rdDecimalDegrees = New WmuxCommonCS.CRadioButton(Me.components)
		CType(Me.epOptions, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpMonitor.SuspendLayout()
		CType(Me.Period1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tcOptions.SuspendLayout()
		Me.TP0.SuspendLayout()
		Me.TP1.SuspendLayout()
		Me.pnlPrefEvents.SuspendLayout()
		Me.grpTrapAuth.SuspendLayout()
		Me.OptionsFrm.SuspendLayout()
		Me.grpEventsPriority.SuspendLayout()
		Me.TP2.SuspendLayout()
		Me.pnlQuickInstall.SuspendLayout()
		Me.grpQuickInstall.SuspendLayout()
		Me.gbSNMPParams.SuspendLayout()
		CType(Me.numSNMPTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.numMonitorInterval, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grpLanguage.SuspendLayout()
		Me.grpCheckUpdates.SuspendLayout()
		Me.grpAdvanced.SuspendLayout()
		Me.TP3.SuspendLayout()
		Me.grpGSU.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnMonitorFindFile
		'
		Me.btnMonitorFindFile.BackColor = System.Drawing.SystemColors.Control
		Me.btnMonitorFindFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnMonitorFindFile.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnMonitorFindFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnMonitorFindFile.Location = New System.Drawing.Point(301, 36)
		Me.btnMonitorFindFile.Name = "btnMonitorFindFile"
		Me.btnMonitorFindFile.Size = New System.Drawing.Size(25, 21)
		Me.btnMonitorFindFile.TabIndex = 3
		Me.btnMonitorFindFile.Text = "..."
		Me.btnMonitorFindFile.UseVisualStyleBackColor = False
		'
		'chkMonitorLogToFile
		'
		Me.chkMonitorLogToFile.BackColor = System.Drawing.SystemColors.Control
		Me.chkMonitorLogToFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkMonitorLogToFile.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkMonitorLogToFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkMonitorLogToFile.Location = New System.Drawing.Point(61, 36)
		Me.chkMonitorLogToFile.Name = "chkMonitorLogToFile"
		Me.chkMonitorLogToFile.Size = New System.Drawing.Size(18, 21)
		Me.chkMonitorLogToFile.TabIndex = 1
		Me.chkMonitorLogToFile.UseVisualStyleBackColor = False
		'
		'lblPeriod
		'
		Me.lblPeriod.AutoSize = True
		Me.lblPeriod.BackColor = System.Drawing.SystemColors.Control
		Me.lblPeriod.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPeriod.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPeriod.Location = New System.Drawing.Point(9, 82)
		Me.lblPeriod.Name = "lblPeriod"
		Me.lblPeriod.Size = New System.Drawing.Size(49, 13)
		Me.lblPeriod.TabIndex = 4
		Me.lblPeriod.Tag = "frmOptionsTxt_lblPeriod"
		Me.lblPeriod.Text = "Interval:"
		'
		'lblSNMPMonitor
		'
		Me.lblSNMPMonitor.AutoSize = True
		Me.lblSNMPMonitor.BackColor = System.Drawing.SystemColors.Control
		Me.lblSNMPMonitor.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSNMPMonitor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSNMPMonitor.Location = New System.Drawing.Point(12, 24)
		Me.lblSNMPMonitor.Name = "lblSNMPMonitor"
		Me.lblSNMPMonitor.Size = New System.Drawing.Size(88, 13)
		Me.lblSNMPMonitor.TabIndex = 7
		Me.lblSNMPMonitor.Tag = "frmOptionsTxt_lblMonitor"
		Me.lblSNMPMonitor.Text = "Monitor Interval:"
		'
		'btnSubmit
		'
		Me.btnSubmit.BackColor = System.Drawing.SystemColors.Control
		Me.btnSubmit.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnSubmit.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.btnSubmit.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnSubmit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnSubmit.Location = New System.Drawing.Point(127, 365)
		Me.btnSubmit.Name = "btnSubmit"
		Me.btnSubmit.Size = New System.Drawing.Size(80, 23)
		Me.btnSubmit.TabIndex = 1
		Me.btnSubmit.Tag = "genTxt_btnOk"
		Me.btnSubmit.Text = "&OK"
		Me.btnSubmit.UseVisualStyleBackColor = False
		'
		'btnCancel
		'
		Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
		Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCancel.Location = New System.Drawing.Point(214, 365)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 23)
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Tag = "genTxt_btnCancel"
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = False
		'
		'epOptions
		'
		Me.epOptions.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
		Me.epOptions.ContainerControl = Me
		'
		'grpMonitor
		'
		Me.grpMonitor.BackColor = System.Drawing.SystemColors.Control
		Me.grpMonitor.Controls.Add(Me.Period1)
		Me.grpMonitor.Controls.Add(Me.btnMonitorFindFile)
		Me.grpMonitor.Controls.Add(Me.txtMonitorPath)
		Me.grpMonitor.Controls.Add(Me.chkMonitorLogToFile)
		Me.grpMonitor.Controls.Add(Me.lblPeriod)
		Me.grpMonitor.Controls.Add(Me.lblMonitor)
		Me.grpMonitor.Controls.Add(Me.lblTime)
		Me.grpMonitor.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grpMonitor.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpMonitor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpMonitor.Location = New System.Drawing.Point(7, 7)
		Me.grpMonitor.Name = "grpMonitor"
		Me.grpMonitor.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grpMonitor.Size = New System.Drawing.Size(354, 320)
		Me.grpMonitor.TabIndex = 0
		Me.grpMonitor.TabStop = False
		Me.grpMonitor.Tag = "frmOptionsTxt_grpMonitor"
		Me.grpMonitor.Text = "Monitor File"
		'
		'Period1
		'
		Me.Period1.BackColor = System.Drawing.SystemColors.Window
		Me.Period1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Period1.Location = New System.Drawing.Point(80, 80)
		Me.Period1.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
		Me.Period1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.Period1.Name = "Period1"
		Me.Period1.ReadOnly = True
		Me.Period1.Size = New System.Drawing.Size(40, 21)
		Me.Period1.TabIndex = 5
		Me.Period1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Period1.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'txtMonitorPath
		'
		Me.txtMonitorPath.AcceptsReturn = True
		Me.txtMonitorPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtMonitorPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtMonitorPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtMonitorPath.Location = New System.Drawing.Point(80, 36)
		Me.txtMonitorPath.MaxLength = 0
		Me.txtMonitorPath.Name = "txtMonitorPath"
		Me.txtMonitorPath.Size = New System.Drawing.Size(220, 21)
		Me.txtMonitorPath.TabIndex = 2
		Me.txtMonitorPath.Text = "C:\Temp\Monitor.txt"
		'
		'lblMonitor
		'
		Me.lblMonitor.AutoSize = True
		Me.lblMonitor.BackColor = System.Drawing.SystemColors.Control
		Me.lblMonitor.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMonitor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMonitor.Location = New System.Drawing.Point(9, 38)
		Me.lblMonitor.Name = "lblMonitor"
		Me.lblMonitor.Size = New System.Drawing.Size(27, 13)
		Me.lblMonitor.TabIndex = 0
		Me.lblMonitor.Tag = "genTxt_lblFile"
		Me.lblMonitor.Text = "File:"
		'
		'lblTime
		'
		Me.lblTime.AutoSize = True
		Me.lblTime.BackColor = System.Drawing.SystemColors.Control
		Me.lblTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblTime.Location = New System.Drawing.Point(127, 83)
		Me.lblTime.Name = "lblTime"
		Me.lblTime.Size = New System.Drawing.Size(28, 13)
		Me.lblTime.TabIndex = 6
		Me.lblTime.Tag = "frmOptionsTxt_lblTime"
		Me.lblTime.Text = "Sec."
		'
		'btnApply
		'
		Me.btnApply.BackColor = System.Drawing.SystemColors.Control
		Me.btnApply.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnApply.Enabled = False
		Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnApply.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnApply.Location = New System.Drawing.Point(295, 365)
		Me.btnApply.Name = "btnApply"
		Me.btnApply.Size = New System.Drawing.Size(80, 23)
		Me.btnApply.TabIndex = 3
		Me.btnApply.Tag = "genTxt_Apply"
		Me.btnApply.Text = "&Apply"
		Me.btnApply.UseVisualStyleBackColor = False
		'
		'tcOptions
		'
		Me.tcOptions.Controls.Add(Me.TP0)
		Me.tcOptions.Controls.Add(Me.TP1)
		Me.tcOptions.Controls.Add(Me.TP2)
		Me.tcOptions.Controls.Add(Me.TP3)
		Me.tcOptions.Location = New System.Drawing.Point(0, 0)
		Me.tcOptions.Name = "tcOptions"
		Me.tcOptions.SelectedIndex = 0
		Me.tcOptions.Size = New System.Drawing.Size(376, 360)
		Me.tcOptions.TabIndex = 0
		'
		'TP0
		'
		Me.TP0.Controls.Add(Me.grpMonitor)
		Me.TP0.Location = New System.Drawing.Point(4, 22)
		Me.TP0.Name = "TP0"
		Me.TP0.Padding = New System.Windows.Forms.Padding(7)
		Me.TP0.Size = New System.Drawing.Size(368, 334)
		Me.TP0.TabIndex = 0
		Me.TP0.Tag = "frmOptionsTxt_TP0"
		Me.TP0.Text = "Monitor"
		'
		'TP1
		'
		Me.TP1.Controls.Add(Me.pnlPrefEvents)
		Me.TP1.Location = New System.Drawing.Point(4, 22)
		Me.TP1.Name = "TP1"
		Me.TP1.Padding = New System.Windows.Forms.Padding(7)
		Me.TP1.Size = New System.Drawing.Size(368, 334)
		Me.TP1.TabIndex = 1
		Me.TP1.Tag = "frmOptionsTxt_TP1"
		Me.TP1.Text = "Events"
		'
		'pnlPrefEvents
		'
		Me.pnlPrefEvents.ContextHelpID = "pnlPrefEvents"
		Me.pnlPrefEvents.Controls.Add(Me.grpTrapAuth)
		Me.pnlPrefEvents.Controls.Add(Me.OptionsFrm)
		Me.pnlPrefEvents.Controls.Add(Me.grpEventsPriority)
		Me.pnlPrefEvents.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlPrefEvents.Location = New System.Drawing.Point(7, 7)
		Me.pnlPrefEvents.Name = "pnlPrefEvents"
		Me.pnlPrefEvents.Size = New System.Drawing.Size(354, 320)
		Me.pnlPrefEvents.TabIndex = 0
		'
		'grpTrapAuth
		'
		Me.grpTrapAuth.BackColor = System.Drawing.SystemColors.Control
		Me.grpTrapAuth.Controls.Add(Me.txtTrapPswd)
		Me.grpTrapAuth.Controls.Add(Me.lblPsw)
		Me.grpTrapAuth.Controls.Add(Me.Label1)
		Me.grpTrapAuth.Controls.Add(Me.txtTrapUser)
		Me.grpTrapAuth.Controls.Add(Me.Label3)
		Me.grpTrapAuth.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grpTrapAuth.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpTrapAuth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.grpTrapAuth.Location = New System.Drawing.Point(0, 271)
		Me.grpTrapAuth.Name = "grpTrapAuth"
		Me.grpTrapAuth.Size = New System.Drawing.Size(354, 49)
		Me.grpTrapAuth.TabIndex = 4
		Me.grpTrapAuth.TabStop = False
		Me.grpTrapAuth.Tag = ""
		Me.grpTrapAuth.Text = "SNMPv3 Trap Authentication"
		'
		'txtTrapPswd
		'
		Me.txtTrapPswd.Location = New System.Drawing.Point(219, 21)
		Me.txtTrapPswd.MaxLength = 32
		Me.txtTrapPswd.Name = "txtTrapPswd"
		Me.txtTrapPswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
		Me.txtTrapPswd.Size = New System.Drawing.Size(129, 21)
		Me.txtTrapPswd.TabIndex = 6
		'
		'lblPsw
		'
		Me.lblPsw.AutoSize = True
		Me.lblPsw.BackColor = System.Drawing.SystemColors.Control
		Me.lblPsw.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPsw.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPsw.Location = New System.Drawing.Point(158, 24)
		Me.lblPsw.Name = "lblPsw"
		Me.lblPsw.Size = New System.Drawing.Size(57, 13)
		Me.lblPsw.TabIndex = 5
		Me.lblPsw.Tag = ""
		Me.lblPsw.Text = "Password:"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(9, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(33, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Tag = ""
		Me.Label1.Text = "User:"
		'
		'txtTrapUser
		'
		Me.txtTrapUser.AcceptsReturn = True
		Me.txtTrapUser.BackColor = System.Drawing.SystemColors.Window
		Me.txtTrapUser.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtTrapUser.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtTrapUser.IsReadOnly = False
		Me.txtTrapUser.Location = New System.Drawing.Point(48, 21)
		Me.txtTrapUser.MaxLength = 0
		Me.txtTrapUser.Name = "txtTrapUser"
		Me.txtTrapUser.Size = New System.Drawing.Size(100, 21)
		Me.txtTrapUser.TabIndex = 2
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(9, 62)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(0, 13)
		Me.Label3.TabIndex = 4
		'
		'OptionsFrm
		'
		Me.OptionsFrm.BackColor = System.Drawing.SystemColors.Control
		Me.OptionsFrm.Controls.Add(Me.lblLogger)
		Me.OptionsFrm.Controls.Add(Me.btnLoggerFindFile)
		Me.OptionsFrm.Controls.Add(Me.txtLoggerPath)
		Me.OptionsFrm.Controls.Add(Me.chkLoggerLogToFile)
		Me.OptionsFrm.Controls.Add(Me.lblEventLog)
		Me.OptionsFrm.Dock = System.Windows.Forms.DockStyle.Top
		Me.OptionsFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.OptionsFrm.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptionsFrm.Location = New System.Drawing.Point(0, 215)
		Me.OptionsFrm.Name = "OptionsFrm"
		Me.OptionsFrm.Size = New System.Drawing.Size(354, 56)
		Me.OptionsFrm.TabIndex = 3
		Me.OptionsFrm.TabStop = False
		Me.OptionsFrm.Tag = "frmOptionsTxt_OptionsFrm"
		Me.OptionsFrm.Text = "Events Log File"
		'
		'lblLogger
		'
		Me.lblLogger.AutoSize = True
		Me.lblLogger.BackColor = System.Drawing.SystemColors.Control
		Me.lblLogger.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLogger.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblLogger.Location = New System.Drawing.Point(9, 24)
		Me.lblLogger.Name = "lblLogger"
		Me.lblLogger.Size = New System.Drawing.Size(27, 13)
		Me.lblLogger.TabIndex = 0
		Me.lblLogger.Tag = "genTxt_lblFile"
		Me.lblLogger.Text = "File:"
		'
		'btnLoggerFindFile
		'
		Me.btnLoggerFindFile.BackColor = System.Drawing.SystemColors.Control
		Me.btnLoggerFindFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnLoggerFindFile.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnLoggerFindFile.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnLoggerFindFile.Location = New System.Drawing.Point(301, 23)
		Me.btnLoggerFindFile.Name = "btnLoggerFindFile"
		Me.btnLoggerFindFile.Size = New System.Drawing.Size(25, 21)
		Me.btnLoggerFindFile.TabIndex = 3
		Me.btnLoggerFindFile.Text = "..."
		Me.btnLoggerFindFile.UseVisualStyleBackColor = False
		'
		'txtLoggerPath
		'
		Me.txtLoggerPath.AcceptsReturn = True
		Me.txtLoggerPath.BackColor = System.Drawing.SystemColors.Window
		Me.txtLoggerPath.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLoggerPath.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLoggerPath.Location = New System.Drawing.Point(80, 22)
		Me.txtLoggerPath.MaxLength = 0
		Me.txtLoggerPath.Name = "txtLoggerPath"
		Me.txtLoggerPath.Size = New System.Drawing.Size(220, 21)
		Me.txtLoggerPath.TabIndex = 2
		'
		'chkLoggerLogToFile
		'
		Me.chkLoggerLogToFile.BackColor = System.Drawing.SystemColors.Control
		Me.chkLoggerLogToFile.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkLoggerLogToFile.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.chkLoggerLogToFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.chkLoggerLogToFile.Location = New System.Drawing.Point(61, 22)
		Me.chkLoggerLogToFile.Name = "chkLoggerLogToFile"
		Me.chkLoggerLogToFile.Size = New System.Drawing.Size(18, 21)
		Me.chkLoggerLogToFile.TabIndex = 1
		Me.chkLoggerLogToFile.UseVisualStyleBackColor = False
		'
		'lblEventLog
		'
		Me.lblEventLog.AutoSize = True
		Me.lblEventLog.BackColor = System.Drawing.SystemColors.Control
		Me.lblEventLog.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEventLog.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEventLog.Location = New System.Drawing.Point(9, 62)
		Me.lblEventLog.Name = "lblEventLog"
		Me.lblEventLog.Size = New System.Drawing.Size(0, 13)
		Me.lblEventLog.TabIndex = 4
		'
		'grpEventsPriority
		'
		Me.grpEventsPriority.Controls.Add(Me.btnReset)
		Me.grpEventsPriority.Controls.Add(Me.btnLogger)
		Me.grpEventsPriority.Controls.Add(Me.btnInfo)
		Me.grpEventsPriority.Controls.Add(Me.btnNormal)
		Me.grpEventsPriority.Controls.Add(Me.btnWarning)
		Me.grpEventsPriority.Controls.Add(Me.btnMinor)
		Me.grpEventsPriority.Controls.Add(Me.btnMajor)
		Me.grpEventsPriority.Controls.Add(Me.btnSevere)
		Me.grpEventsPriority.Controls.Add(Me.btnCritical)
		Me.grpEventsPriority.Controls.Add(Me.lvwSeverity)
		Me.grpEventsPriority.Dock = System.Windows.Forms.DockStyle.Top
		Me.grpEventsPriority.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpEventsPriority.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.grpEventsPriority.Location = New System.Drawing.Point(0, 0)
		Me.grpEventsPriority.Name = "grpEventsPriority"
		Me.grpEventsPriority.Size = New System.Drawing.Size(354, 215)
		Me.grpEventsPriority.TabIndex = 2
		Me.grpEventsPriority.TabStop = False
		Me.grpEventsPriority.Tag = "frmOptionsTxt_grpEventsPriority"
		Me.grpEventsPriority.Text = "Event Priority"
		'
		'btnReset
		'
		Me.btnReset.BackColor = System.Drawing.SystemColors.Control
		Me.btnReset.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnReset.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnReset.Location = New System.Drawing.Point(15, 188)
		Me.btnReset.Name = "btnReset"
		Me.btnReset.Size = New System.Drawing.Size(112, 23)
		Me.btnReset.TabIndex = 8
		Me.btnReset.Tag = "frmOptionsTxt_btnReset"
		Me.btnReset.Text = "&Reset Settings"
		Me.btnReset.UseVisualStyleBackColor = False
		'
		'btnLogger
		'
		Me.btnLogger.BackColor = System.Drawing.SystemColors.Control
		Me.btnLogger.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnLogger.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnLogger.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnLogger.Location = New System.Drawing.Point(225, 188)
		Me.btnLogger.Name = "btnLogger"
		Me.btnLogger.Size = New System.Drawing.Size(112, 23)
		Me.btnLogger.TabIndex = 9
		Me.btnLogger.Tag = "frmOptionsTxt_btnLogger"
		Me.btnLogger.Text = "&Background Color..."
		Me.btnLogger.UseVisualStyleBackColor = False
		'
		'btnInfo
		'
		Me.btnInfo.BackColor = System.Drawing.SystemColors.Control
		Me.btnInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnInfo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnInfo.Location = New System.Drawing.Point(319, 162)
		Me.btnInfo.Name = "btnInfo"
		Me.btnInfo.Size = New System.Drawing.Size(21, 18)
		Me.btnInfo.TabIndex = 7
		Me.btnInfo.Text = "..."
		Me.btnInfo.UseVisualStyleBackColor = False
		'
		'btnNormal
		'
		Me.btnNormal.BackColor = System.Drawing.SystemColors.Control
		Me.btnNormal.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnNormal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnNormal.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnNormal.Location = New System.Drawing.Point(319, 142)
		Me.btnNormal.Name = "btnNormal"
		Me.btnNormal.Size = New System.Drawing.Size(21, 18)
		Me.btnNormal.TabIndex = 6
		Me.btnNormal.Text = "..."
		Me.btnNormal.UseVisualStyleBackColor = False
		'
		'btnWarning
		'
		Me.btnWarning.BackColor = System.Drawing.SystemColors.Control
		Me.btnWarning.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnWarning.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnWarning.Location = New System.Drawing.Point(319, 121)
		Me.btnWarning.Name = "btnWarning"
		Me.btnWarning.Size = New System.Drawing.Size(21, 18)
		Me.btnWarning.TabIndex = 5
		Me.btnWarning.Text = "..."
		Me.btnWarning.UseVisualStyleBackColor = False
		'
		'btnMinor
		'
		Me.btnMinor.BackColor = System.Drawing.SystemColors.Control
		Me.btnMinor.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnMinor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnMinor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnMinor.Location = New System.Drawing.Point(319, 103)
		Me.btnMinor.Name = "btnMinor"
		Me.btnMinor.Size = New System.Drawing.Size(21, 18)
		Me.btnMinor.TabIndex = 4
		Me.btnMinor.Text = "..."
		Me.btnMinor.UseVisualStyleBackColor = False
		'
		'btnMajor
		'
		Me.btnMajor.BackColor = System.Drawing.SystemColors.Control
		Me.btnMajor.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnMajor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnMajor.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnMajor.Location = New System.Drawing.Point(319, 82)
		Me.btnMajor.Name = "btnMajor"
		Me.btnMajor.Size = New System.Drawing.Size(21, 18)
		Me.btnMajor.TabIndex = 3
		Me.btnMajor.Text = "..."
		Me.btnMajor.UseVisualStyleBackColor = False
		'
		'btnSevere
		'
		Me.btnSevere.BackColor = System.Drawing.SystemColors.Control
		Me.btnSevere.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnSevere.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnSevere.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnSevere.Location = New System.Drawing.Point(319, 64)
		Me.btnSevere.Name = "btnSevere"
		Me.btnSevere.Size = New System.Drawing.Size(21, 18)
		Me.btnSevere.TabIndex = 2
		Me.btnSevere.Text = "..."
		Me.btnSevere.UseVisualStyleBackColor = False
		'
		'btnCritical
		'
		Me.btnCritical.BackColor = System.Drawing.SystemColors.Control
		Me.btnCritical.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnCritical.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.btnCritical.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnCritical.Location = New System.Drawing.Point(319, 40)
		Me.btnCritical.Name = "btnCritical"
		Me.btnCritical.Size = New System.Drawing.Size(21, 18)
		Me.btnCritical.TabIndex = 1
		Me.btnCritical.Text = "..."
		Me.btnCritical.UseVisualStyleBackColor = False
		'
		'lvwSeverity
		'
		Me.lvwSeverity.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chPriority})
		Me.lvwSeverity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
		Me.lvwSeverity.FullRowSelect = True
		Me.lvwSeverity.GridLines = True
		Me.lvwSeverity.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvwSeverity.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7})
		Me.lvwSeverity.Location = New System.Drawing.Point(15, 18)
		Me.lvwSeverity.MultiSelect = False
		Me.lvwSeverity.Name = "lvwSeverity"
		Me.lvwSeverity.Scrollable = False
		Me.lvwSeverity.Size = New System.Drawing.Size(322, 148)
		Me.lvwSeverity.StateImageList = Me.ImageList1
		Me.lvwSeverity.TabIndex = 0
		Me.lvwSeverity.TabStop = False
		Me.lvwSeverity.UseCompatibleStateImageBehavior = False
		Me.lvwSeverity.View = System.Windows.Forms.View.Details
		'
		'chPriority
		'
		Me.chPriority.Tag = "frmOptionsTxt_chPriority"
		Me.chPriority.Text = "Event Color"
		Me.chPriority.Width = 524
		'
		'ImageList1
		'
		Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
		Me.ImageList1.ImageSize = New System.Drawing.Size(1, 19)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'TP2
		'
		Me.TP2.Controls.Add(Me.pnlQuickInstall)
		Me.TP2.Controls.Add(Me.gbSNMPParams)
		Me.TP2.Controls.Add(Me.grpLanguage)
		Me.TP2.Controls.Add(Me.grpCheckUpdates)
		Me.TP2.Controls.Add(Me.grpAdvanced)
		Me.TP2.Location = New System.Drawing.Point(4, 22)
		Me.TP2.Name = "TP2"
		Me.TP2.Padding = New System.Windows.Forms.Padding(7)
		Me.TP2.Size = New System.Drawing.Size(368, 334)
		Me.TP2.TabIndex = 2
		Me.TP2.Tag = "frmOptionsTxt_TP2"
		Me.TP2.Text = "Advanced"
		'
		'pnlQuickInstall
		'
		Me.pnlQuickInstall.Controls.Add(Me.grpQuickInstall)
		Me.pnlQuickInstall.Location = New System.Drawing.Point(0, 130)
		Me.pnlQuickInstall.Name = "pnlQuickInstall"
		Me.pnlQuickInstall.Size = New System.Drawing.Size(365, 61)
		Me.pnlQuickInstall.TabIndex = 11
		'
		'grpQuickInstall
		'
		Me.grpQuickInstall.ContextHelpID = "grpQuickInstall"
		Me.grpQuickInstall.Controls.Add(Me.chkEnableQuickInstall)
		Me.grpQuickInstall.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpQuickInstall.Location = New System.Drawing.Point(7, 4)
		Me.grpQuickInstall.Name = "grpQuickInstall"
		Me.grpQuickInstall.Size = New System.Drawing.Size(347, 53)
		Me.grpQuickInstall.TabIndex = 4
		Me.grpQuickInstall.TabStop = False
		Me.grpQuickInstall.Tag = "genMsgQuickInstallTitle"
		Me.grpQuickInstall.Text = "Quick Install"
		'
		'chkEnableQuickInstall
		'
		Me.chkEnableQuickInstall.AutoSize = True
		Me.chkEnableQuickInstall.IsReadOnly = False
		Me.chkEnableQuickInstall.Location = New System.Drawing.Point(14, 20)
		Me.chkEnableQuickInstall.Name = "chkEnableQuickInstall"
		Me.chkEnableQuickInstall.Size = New System.Drawing.Size(119, 17)
		Me.chkEnableQuickInstall.TabIndex = 1
		Me.chkEnableQuickInstall.Tag = "frmOptionsTxt_chkEnableQuickInstall"
		Me.chkEnableQuickInstall.Text = "Enable Quick Install"
		Me.chkEnableQuickInstall.UseVisualStyleBackColor = True
		'
		'gbSNMPParams
		'
		Me.gbSNMPParams.ContextHelpID = "gbSNMPParams"
		Me.gbSNMPParams.Controls.Add(Me.lblSNMPTimeout)
		Me.gbSNMPParams.Controls.Add(Me.numSNMPTimeout)
		Me.gbSNMPParams.Controls.Add(Me.Label2)
		Me.gbSNMPParams.Controls.Add(Me.lblSNMPMonitor)
		Me.gbSNMPParams.Controls.Add(Me.numMonitorInterval)
		Me.gbSNMPParams.Controls.Add(Me.lblMiliSec)
		Me.gbSNMPParams.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.gbSNMPParams.Location = New System.Drawing.Point(7, 248)
		Me.gbSNMPParams.Name = "gbSNMPParams"
		Me.gbSNMPParams.Size = New System.Drawing.Size(354, 76)
		Me.gbSNMPParams.TabIndex = 10
		Me.gbSNMPParams.TabStop = False
		Me.gbSNMPParams.Tag = "frmOptionsTxt_grpSNMP"
		Me.gbSNMPParams.Text = "SNMP parameters"
		'
		'lblSNMPTimeout
		'
		Me.lblSNMPTimeout.AutoSize = True
		Me.lblSNMPTimeout.BackColor = System.Drawing.SystemColors.Control
		Me.lblSNMPTimeout.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSNMPTimeout.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSNMPTimeout.Location = New System.Drawing.Point(12, 53)
		Me.lblSNMPTimeout.Name = "lblSNMPTimeout"
		Me.lblSNMPTimeout.Size = New System.Drawing.Size(49, 13)
		Me.lblSNMPTimeout.TabIndex = 10
		Me.lblSNMPTimeout.Tag = "frmOptionsTxt_lblTimeout"
		Me.lblSNMPTimeout.Text = "Timeout:"
		'
		'numSNMPTimeout
		'
		Me.numSNMPTimeout.BackColor = System.Drawing.SystemColors.Window
		Me.numSNMPTimeout.ForeColor = System.Drawing.SystemColors.WindowText
		Me.numSNMPTimeout.Location = New System.Drawing.Point(124, 49)
		Me.numSNMPTimeout.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
		Me.numSNMPTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numSNMPTimeout.Name = "numSNMPTimeout"
		Me.numSNMPTimeout.ReadOnly = True
		Me.numSNMPTimeout.Size = New System.Drawing.Size(40, 21)
		Me.numSNMPTimeout.TabIndex = 11
		Me.numSNMPTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.numSNMPTimeout.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(178, 53)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(28, 13)
		Me.Label2.TabIndex = 12
		Me.Label2.Tag = "frmOptionsTxt_lblTime"
		Me.Label2.Text = "Sec."
		'
		'numMonitorInterval
		'
		Me.numMonitorInterval.BackColor = System.Drawing.SystemColors.Window
		Me.numMonitorInterval.ForeColor = System.Drawing.SystemColors.WindowText
		Me.numMonitorInterval.Location = New System.Drawing.Point(124, 20)
		Me.numMonitorInterval.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
		Me.numMonitorInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numMonitorInterval.Name = "numMonitorInterval"
		Me.numMonitorInterval.ReadOnly = True
		Me.numMonitorInterval.Size = New System.Drawing.Size(40, 21)
		Me.numMonitorInterval.TabIndex = 8
		Me.numMonitorInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.numMonitorInterval.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'lblMiliSec
		'
		Me.lblMiliSec.AutoSize = True
		Me.lblMiliSec.BackColor = System.Drawing.SystemColors.Control
		Me.lblMiliSec.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblMiliSec.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblMiliSec.Location = New System.Drawing.Point(178, 24)
		Me.lblMiliSec.Name = "lblMiliSec"
		Me.lblMiliSec.Size = New System.Drawing.Size(28, 13)
		Me.lblMiliSec.TabIndex = 9
		Me.lblMiliSec.Tag = "frmOptionsTxt_lblTime"
		Me.lblMiliSec.Text = "Sec."
		'
		'grpLanguage
		'
		Me.grpLanguage.ContextHelpID = "grpLanguage"
		Me.grpLanguage.Controls.Add(Me.cbxLanguage)
		Me.grpLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpLanguage.Location = New System.Drawing.Point(7, 189)
		Me.grpLanguage.Name = "grpLanguage"
		Me.grpLanguage.Size = New System.Drawing.Size(354, 53)
		Me.grpLanguage.TabIndex = 2
		Me.grpLanguage.TabStop = False
		Me.grpLanguage.Tag = "frmOptionsTxt_grpLanguage"
		Me.grpLanguage.Text = "Interface Language"
		'
		'cbxLanguage
		'
		Me.cbxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbxLanguage.FormattingEnabled = True
		Me.cbxLanguage.IsReadOnly = False
		Me.cbxLanguage.Location = New System.Drawing.Point(15, 20)
		Me.cbxLanguage.Name = "cbxLanguage"
		Me.cbxLanguage.Size = New System.Drawing.Size(151, 21)
		Me.cbxLanguage.TabIndex = 0
		Me.cbxLanguage.Text = Nothing
		'
		'grpCheckUpdates
		'
		Me.grpCheckUpdates.ContextHelpID = "grpCheckUpdates"
		Me.grpCheckUpdates.Controls.Add(Me.chkEnableCheckUpdates)
		Me.grpCheckUpdates.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpCheckUpdates.Location = New System.Drawing.Point(7, 73)
		Me.grpCheckUpdates.Name = "grpCheckUpdates"
		Me.grpCheckUpdates.Size = New System.Drawing.Size(354, 50)
		Me.grpCheckUpdates.TabIndex = 1
		Me.grpCheckUpdates.TabStop = False
		Me.grpCheckUpdates.Tag = "frmOptionsTxt_grpCheckUpdates"
		Me.grpCheckUpdates.Text = "Check for Updates"
		'
		'chkEnableCheckUpdates
		'
		Me.chkEnableCheckUpdates.AutoSize = True
		Me.chkEnableCheckUpdates.IsReadOnly = False
		Me.chkEnableCheckUpdates.Location = New System.Drawing.Point(16, 20)
		Me.chkEnableCheckUpdates.Name = "chkEnableCheckUpdates"
		Me.chkEnableCheckUpdates.Size = New System.Drawing.Size(150, 17)
		Me.chkEnableCheckUpdates.TabIndex = 0
		Me.chkEnableCheckUpdates.Tag = "frmOptionsTxt_chkEnableCheckUpdates"
		Me.chkEnableCheckUpdates.Text = "Enable Check for Updates"
		Me.chkEnableCheckUpdates.UseVisualStyleBackColor = True
		'
		'grpAdvanced
		'
		Me.grpAdvanced.ContextHelpID = "grpAdvanced"
		Me.grpAdvanced.Controls.Add(Me.btnRestoreAlertsDefaults)
		Me.grpAdvanced.Dock = System.Windows.Forms.DockStyle.Top
		Me.grpAdvanced.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpAdvanced.Location = New System.Drawing.Point(7, 7)
		Me.grpAdvanced.Name = "grpAdvanced"
		Me.grpAdvanced.Size = New System.Drawing.Size(354, 60)
		Me.grpAdvanced.TabIndex = 0
		Me.grpAdvanced.TabStop = False
		Me.grpAdvanced.Tag = "frmOptionsTxt_grpAdvanced"
		Me.grpAdvanced.Text = "Alerts"
		'
		'btnRestoreAlertsDefaults
		'
		Me.btnRestoreAlertsDefaults.BackColor = System.Drawing.SystemColors.Control
		Me.btnRestoreAlertsDefaults.Cursor = System.Windows.Forms.Cursors.Default
		Me.btnRestoreAlertsDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnRestoreAlertsDefaults.ForeColor = System.Drawing.SystemColors.ControlText
		Me.btnRestoreAlertsDefaults.Location = New System.Drawing.Point(15, 28)
		Me.btnRestoreAlertsDefaults.Name = "btnRestoreAlertsDefaults"
		Me.btnRestoreAlertsDefaults.Size = New System.Drawing.Size(112, 23)
		Me.btnRestoreAlertsDefaults.TabIndex = 9
		Me.btnRestoreAlertsDefaults.Tag = "frmOptionsTxt_btnRestoreAlertsDefaults"
		Me.btnRestoreAlertsDefaults.Text = "Restore &Alerts"
		Me.btnRestoreAlertsDefaults.UseVisualStyleBackColor = False
		'
		'TP3
		'
		Me.TP3.BackColor = System.Drawing.SystemColors.Control
		Me.TP3.Controls.Add(Me.grpGSU)
		Me.TP3.Location = New System.Drawing.Point(4, 22)
		Me.TP3.Name = "TP3"
		Me.TP3.Size = New System.Drawing.Size(368, 334)
		Me.TP3.TabIndex = 3
		Me.TP3.Tag = "frmOptionsTxt_TP3"
		Me.TP3.Text = "GSU"
		'
		'grpGSU
		'
		Me.grpGSU.ContextHelpID = "grpGSU"
		Me.grpGSU.Controls.Add(Me.rdDegreesMinutesSeconds)
		Me.grpGSU.Controls.Add(Me.rdDecimalDegrees)
		Me.grpGSU.Dock = System.Windows.Forms.DockStyle.Top
		Me.grpGSU.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpGSU.Location = New System.Drawing.Point(0, 0)
		Me.grpGSU.Name = "grpGSU"
		Me.grpGSU.Size = New System.Drawing.Size(368, 83)
		Me.grpGSU.TabIndex = 1
		Me.grpGSU.TabStop = False
		Me.grpGSU.Tag = "frmOptionsTxt_grpGSU"
		Me.grpGSU.Text = "Show Latitude/Longitude"
		'
		'rdDegreesMinutesSeconds
		'
		Me.rdDegreesMinutesSeconds.AutoSize = True
		Me.rdDegreesMinutesSeconds.IsReadOnly = False
		Me.rdDegreesMinutesSeconds.Location = New System.Drawing.Point(18, 47)
		Me.rdDegreesMinutesSeconds.Name = "rdDegreesMinutesSeconds"
		Me.rdDegreesMinutesSeconds.Size = New System.Drawing.Size(156, 17)
		Me.rdDegreesMinutesSeconds.TabIndex = 1
		Me.rdDegreesMinutesSeconds.TabStop = True
		Me.rdDegreesMinutesSeconds.Tag = "GSSDegreesMinutesSeconds"
		Me.rdDegreesMinutesSeconds.Text = "Degrees, Minutes, Seconds"
		Me.rdDegreesMinutesSeconds.UseVisualStyleBackColor = True
		'
		'rdDecimalDegrees
		'
		Me.rdDecimalDegrees.AutoSize = True
		Me.rdDecimalDegrees.IsReadOnly = False
		Me.rdDecimalDegrees.Location = New System.Drawing.Point(18, 24)
		Me.rdDecimalDegrees.Name = "rdDecimalDegrees"
		Me.rdDecimalDegrees.Size = New System.Drawing.Size(104, 17)
		Me.rdDecimalDegrees.TabIndex = 0
		Me.rdDecimalDegrees.TabStop = True
		Me.rdDecimalDegrees.Tag = "GSSDecimalDegrees"
		Me.rdDecimalDegrees.Text = "Decimal Degrees"
		Me.rdDecimalDegrees.UseVisualStyleBackColor = True
		'
		'frmOptions
		'
		Me.AcceptButton = Me.btnSubmit
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(377, 390)
		Me.Controls.Add(Me.tcOptions)
		Me.Controls.Add(Me.btnApply)
		Me.Controls.Add(Me.btnSubmit)
		Me.Controls.Add(Me.btnCancel)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(336, 330)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmOptions"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Tag = "frmOptionsTitle"
		Me.Text = "Preferences"
		CType(Me.epOptions, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpMonitor.ResumeLayout(False)
		Me.grpMonitor.PerformLayout()
		CType(Me.Period1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tcOptions.ResumeLayout(False)
		Me.TP0.ResumeLayout(False)
		Me.TP1.ResumeLayout(False)
		Me.pnlPrefEvents.ResumeLayout(False)
		Me.grpTrapAuth.ResumeLayout(False)
		Me.grpTrapAuth.PerformLayout()
		Me.OptionsFrm.ResumeLayout(False)
		Me.OptionsFrm.PerformLayout()
		Me.grpEventsPriority.ResumeLayout(False)
		Me.TP2.ResumeLayout(False)
		Me.pnlQuickInstall.ResumeLayout(False)
		Me.grpQuickInstall.ResumeLayout(False)
		Me.grpQuickInstall.PerformLayout()
		Me.gbSNMPParams.ResumeLayout(False)
		Me.gbSNMPParams.PerformLayout()
		CType(Me.numSNMPTimeout, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.numMonitorInterval, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grpLanguage.ResumeLayout(False)
		Me.grpCheckUpdates.ResumeLayout(False)
		Me.grpCheckUpdates.PerformLayout()
		Me.grpAdvanced.ResumeLayout(False)
		Me.TP3.ResumeLayout(False)
		Me.grpGSU.ResumeLayout(False)
		Me.grpGSU.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CommonDialog As System.Windows.Forms.SaveFileDialog
	Public WithEvents btnSubmit As System.Windows.Forms.Button
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents epOptions As System.Windows.Forms.ErrorProvider
	Public WithEvents grpMonitor As System.Windows.Forms.GroupBox
    Friend WithEvents Period1 As System.Windows.Forms.NumericUpDown
	Public WithEvents btnMonitorFindFile As System.Windows.Forms.Button
	Public WithEvents txtMonitorPath As System.Windows.Forms.TextBox
	Public WithEvents chkMonitorLogToFile As System.Windows.Forms.CheckBox
	Public WithEvents lblPeriod As System.Windows.Forms.Label
	Public WithEvents lblMonitor As System.Windows.Forms.Label
	Public WithEvents btnApply As System.Windows.Forms.Button
	Friend WithEvents cdSeverity As System.Windows.Forms.ColorDialog
	Friend WithEvents tcOptions As System.Windows.Forms.TabControl
	Friend WithEvents TP0 As System.Windows.Forms.TabPage
	Friend WithEvents TP1 As System.Windows.Forms.TabPage
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Public WithEvents lblTime As System.Windows.Forms.Label
	Friend WithEvents TP2 As System.Windows.Forms.TabPage
	Friend WithEvents grpAdvanced As WmuxCommonCS.GroupBoxEx
	Friend WithEvents grpCheckUpdates As WmuxCommonCS.GroupBoxEx
	Friend WithEvents chkEnableCheckUpdates As WmuxCommonCS.CCheckBox
	Friend WithEvents grpLanguage As WmuxCommonCS.GroupBoxEx
	Friend WithEvents cbxLanguage As WmuxCommonCS.CComboBox
	Friend WithEvents gbSNMPParams As WmuxCommonCS.GroupBoxEx
	Public WithEvents lblSNMPMonitor As System.Windows.Forms.Label
    Friend WithEvents numMonitorInterval As System.Windows.Forms.NumericUpDown
	Public WithEvents lblMiliSec As System.Windows.Forms.Label
	Public WithEvents lblSNMPTimeout As System.Windows.Forms.Label
    Friend WithEvents numSNMPTimeout As System.Windows.Forms.NumericUpDown
	Public WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents pnlPrefEvents As WmuxCommonCS.PanelEx
	Public WithEvents OptionsFrm As System.Windows.Forms.GroupBox
	Public WithEvents lblLogger As System.Windows.Forms.Label
	Public WithEvents btnLoggerFindFile As System.Windows.Forms.Button
	Public WithEvents txtLoggerPath As System.Windows.Forms.TextBox
	Public WithEvents chkLoggerLogToFile As System.Windows.Forms.CheckBox
	Public WithEvents lblEventLog As System.Windows.Forms.Label
	Friend WithEvents grpEventsPriority As System.Windows.Forms.GroupBox
	Public WithEvents btnReset As System.Windows.Forms.Button
	Friend WithEvents btnLogger As System.Windows.Forms.Button
	Friend WithEvents btnInfo As System.Windows.Forms.Button
	Friend WithEvents btnNormal As System.Windows.Forms.Button
	Friend WithEvents btnWarning As System.Windows.Forms.Button
	Friend WithEvents btnMinor As System.Windows.Forms.Button
	Friend WithEvents btnMajor As System.Windows.Forms.Button
	Friend WithEvents btnSevere As System.Windows.Forms.Button
	Friend WithEvents btnCritical As System.Windows.Forms.Button
	Friend WithEvents lvwSeverity As System.Windows.Forms.ListView
	Friend WithEvents chPriority As System.Windows.Forms.ColumnHeader
	Friend WithEvents TP3 As System.Windows.Forms.TabPage
	Friend WithEvents grpGSU As WmuxCommonCS.GroupBoxEx
	Friend WithEvents rdDegreesMinutesSeconds As WmuxCommonCS.CRadioButton
	Friend WithEvents rdDecimalDegrees As WmuxCommonCS.CRadioButton
	Friend WithEvents pnlQuickInstall As System.Windows.Forms.Panel
	Friend WithEvents grpQuickInstall As WmuxCommonCS.GroupBoxEx
	Friend WithEvents chkEnableQuickInstall As WmuxCommonCS.CCheckBox
	Public WithEvents grpTrapAuth As System.Windows.Forms.GroupBox
	Public WithEvents lblPsw As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents txtTrapUser As WmuxCommonCS.CTextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents txtTrapPswd As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents btnRestoreAlertsDefaults As System.Windows.Forms.Button
End Class
