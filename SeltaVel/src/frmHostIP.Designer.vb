<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHostIP
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents cbxModel As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPswd As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Friend WithEvents pnlSnmpV3 As System.Windows.Forms.Panel
    Friend WithEvents txtTrapDest As WmuxSnmpMng.IpAddressSNMP
    Public WithEvents lblTrapDestination As System.Windows.Forms.Label
    Friend WithEvents txtPort As WmuxCommonCS.NumericalTextBox
    Public WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents epHostIP As System.Windows.Forms.ErrorProvider
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtTrapDest = New WmuxSnmpMng.IpAddressSNMP(Me.components)
        Me.lblTrapDestination = New System.Windows.Forms.Label
        Me.txtPort = New WmuxCommonCS.NumericalTextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.epHostIP = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbxModel = New System.Windows.Forms.ComboBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPswd = New WmuxCommonCS.ctlPasswordTextBoxWrapper
        Me.pnlSnmpV3 = New System.Windows.Forms.Panel
        CType(Me.epHostIP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSnmpV3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTrapDest
        '
        Me.txtTrapDest.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTrapDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTrapDest.IsDirty = False
        Me.txtTrapDest.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Link
        Me.txtTrapDest.Location = New System.Drawing.Point(120, 8)
        Me.txtTrapDest.Name = "txtTrapDest"
        Me.txtTrapDest.Size = New System.Drawing.Size(129, 21)
        Me.txtTrapDest.SizeDefault = False
        Me.txtTrapDest.TabIndex = 0
        '
        'lblTrapDestination
        '
        Me.lblTrapDestination.AutoSize = True
        Me.lblTrapDestination.BackColor = System.Drawing.SystemColors.Control
        Me.lblTrapDestination.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTrapDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTrapDestination.Location = New System.Drawing.Point(13, 10)
        Me.lblTrapDestination.Name = "lblTrapDestination"
        Me.lblTrapDestination.Size = New System.Drawing.Size(63, 13)
        Me.lblTrapDestination.TabIndex = 44
        Me.lblTrapDestination.Tag = "frmLoginTxt_lblIP"
        Me.lblTrapDestination.Text = "IP Address:"
        '
        'txtPort
        '
        Me.txtPort.FloatingDigits = 1
        Me.txtPort.Location = New System.Drawing.Point(120, 43)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer
        Me.txtPort.Size = New System.Drawing.Size(129, 21)
        Me.txtPort.TabIndex = 1
        Me.txtPort.Text = "0"
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPort.Value = CType(0, Short)
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.BackColor = System.Drawing.SystemColors.Control
        Me.lblPort.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPort.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPort.Location = New System.Drawing.Point(13, 45)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(31, 13)
        Me.lblPort.TabIndex = 46
        Me.lblPort.Tag = "frmHostIPTxt_lblPort"
        Me.lblPort.Text = "Port:"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(155, 194)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 22)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(236, 194)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 22)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Tag = "genTxt_btnCancel"
        Me.btnCancel.Text = "&Cancel"
        '
        'epHostIP
        '
        Me.epHostIP.BlinkRate = 250 ' (never blinks; Mono needs a rate above 0 to show an error)
        Me.epHostIP.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epHostIP.ContainerControl = Me
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 47
        Me.Label1.Tag = "SNMP Model:"
        Me.Label1.Text = "SNMP Model:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(5, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 48
        Me.Label2.Tag = "User Name:"
        Me.Label2.Text = "User Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(5, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 49
        Me.Label3.Tag = "Password:"
        Me.Label3.Text = "Password:"
        '
        'cbxModel
        '
        Me.cbxModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxModel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbxModel.FormattingEnabled = True
        Me.cbxModel.Items.AddRange(New Object() {"SNMPv1", "SNMPv3"})
        Me.cbxModel.Location = New System.Drawing.Point(112, 7)
        Me.cbxModel.MaxDropDownItems = 2
        Me.cbxModel.Name = "cbxModel"
        Me.cbxModel.Size = New System.Drawing.Size(129, 21)
        Me.cbxModel.TabIndex = 2
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(112, 42)
        Me.txtUser.MaxLength = 32
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(129, 21)
        Me.txtUser.TabIndex = 3
        '
        'txtPswd
        '
        Me.txtPswd.Location = New System.Drawing.Point(112, 76)
        Me.txtPswd.MaxLength = 32
        Me.txtPswd.Name = "txtPswd"
        Me.txtPswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtPswd.Size = New System.Drawing.Size(129, 21)
        Me.txtPswd.TabIndex = 4
        '
        'pnlSnmpV3
        '
        Me.pnlSnmpV3.Controls.Add(Me.cbxModel)
        Me.pnlSnmpV3.Controls.Add(Me.txtPswd)
        Me.pnlSnmpV3.Controls.Add(Me.Label1)
        Me.pnlSnmpV3.Controls.Add(Me.txtUser)
        Me.pnlSnmpV3.Controls.Add(Me.Label2)
        Me.pnlSnmpV3.Controls.Add(Me.Label3)
        Me.pnlSnmpV3.Location = New System.Drawing.Point(8, 76)
        Me.pnlSnmpV3.Name = "pnlSnmpV3"
        Me.pnlSnmpV3.Size = New System.Drawing.Size(248, 107)
        Me.pnlSnmpV3.TabIndex = 50
        '
        'frmHostIP
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(322, 230)
        Me.Controls.Add(Me.pnlSnmpV3)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblTrapDestination)
        Me.Controls.Add(Me.txtTrapDest)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHostIP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "genTrapDestination"
        Me.Text = "Trap Destination"
        CType(Me.epHostIP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSnmpV3.ResumeLayout(False)
        Me.pnlSnmpV3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
