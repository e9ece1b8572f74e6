<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPassword))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.epLogin = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtConfirmNewPassword = New System.Windows.Forms.TextBox
        Me.txtNewPassword = New System.Windows.Forms.TextBox
        Me.txtOldPassword = New System.Windows.Forms.TextBox
        Me.lblConfirmPsw = New System.Windows.Forms.Label
        Me.lblNewPsw = New System.Windows.Forms.Label
        Me.lblOldPsw = New System.Windows.Forms.Label
        Me.gbPsw = New System.Windows.Forms.GroupBox
        CType(Me.epLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbPsw.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(264, 225)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Tag = "genTxt_btnCancel"
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.SystemColors.Control
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOk.Location = New System.Drawing.Point(184, 225)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(69, 24)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Tag = "genTxt_btnOk"
        Me.btnOk.Text = "&OK"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'epLogin
        '
        Me.epLogin.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epLogin.ContainerControl = Me
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImage = CType(resources.GetObject("Panel2.BackgroundImage"), System.Drawing.Image)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.epLogin.SetIconAlignment(Me.Panel2, System.Windows.Forms.ErrorIconAlignment.TopRight)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(346, 60)
        Me.Panel2.TabIndex = 17
        '
        'txtConfirmNewPassword
        '
        Me.txtConfirmNewPassword.AcceptsReturn = True
        Me.txtConfirmNewPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtConfirmNewPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtConfirmNewPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtConfirmNewPassword.Location = New System.Drawing.Point(104, 107)
        Me.txtConfirmNewPassword.MaxLength = 16
        Me.txtConfirmNewPassword.Name = "txtConfirmNewPassword"
        Me.txtConfirmNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmNewPassword.Size = New System.Drawing.Size(184, 20)
        Me.txtConfirmNewPassword.TabIndex = 11
        '
        'txtNewPassword
        '
        Me.txtNewPassword.AcceptsReturn = True
        Me.txtNewPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtNewPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNewPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNewPassword.Location = New System.Drawing.Point(104, 64)
        Me.txtNewPassword.MaxLength = 16
        Me.txtNewPassword.Name = "txtNewPassword"
        Me.txtNewPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPassword.Size = New System.Drawing.Size(184, 20)
        Me.txtNewPassword.TabIndex = 10
        '
        'txtOldPassword
        '
        Me.txtOldPassword.AcceptsReturn = True
        Me.txtOldPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtOldPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOldPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOldPassword.Location = New System.Drawing.Point(104, 23)
        Me.txtOldPassword.MaxLength = 16
        Me.txtOldPassword.Name = "txtOldPassword"
        Me.txtOldPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOldPassword.Size = New System.Drawing.Size(184, 20)
        Me.txtOldPassword.TabIndex = 9
        '
        'lblConfirmPsw
        '
        Me.lblConfirmPsw.AutoSize = True
        Me.lblConfirmPsw.BackColor = System.Drawing.SystemColors.Control
        Me.lblConfirmPsw.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblConfirmPsw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblConfirmPsw.Location = New System.Drawing.Point(16, 107)
        Me.lblConfirmPsw.Name = "lblConfirmPsw"
        Me.lblConfirmPsw.Size = New System.Drawing.Size(48, 13)
        Me.lblConfirmPsw.TabIndex = 14
        Me.lblConfirmPsw.Tag = "frmLinkPasswordTxt_lblRWConfirm"
        Me.lblConfirmPsw.Text = "Confirm:"
        '
        'lblNewPsw
        '
        Me.lblNewPsw.AutoSize = True
        Me.lblNewPsw.BackColor = System.Drawing.SystemColors.Control
        Me.lblNewPsw.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNewPsw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNewPsw.Location = New System.Drawing.Point(16, 66)
        Me.lblNewPsw.Name = "lblNewPsw"
        Me.lblNewPsw.Size = New System.Drawing.Size(32, 13)
        Me.lblNewPsw.TabIndex = 13
        Me.lblNewPsw.Tag = "frmLinkPasswordTxt_lblRWNew"
        Me.lblNewPsw.Text = "New:"
        '
        'lblOldPsw
        '
        Me.lblOldPsw.AutoSize = True
        Me.lblOldPsw.BackColor = System.Drawing.SystemColors.Control
        Me.lblOldPsw.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOldPsw.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblOldPsw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOldPsw.Location = New System.Drawing.Point(16, 25)
        Me.lblOldPsw.Name = "lblOldPsw"
        Me.lblOldPsw.Size = New System.Drawing.Size(44, 13)
        Me.lblOldPsw.TabIndex = 12
        Me.lblOldPsw.Tag = "frmPasswordTxt_lblOldPsw"
        Me.lblOldPsw.Text = "Current:"
        '
        'gbPsw
        '
        Me.gbPsw.Controls.Add(Me.lblNewPsw)
        Me.gbPsw.Controls.Add(Me.txtConfirmNewPassword)
        Me.gbPsw.Controls.Add(Me.txtNewPassword)
        Me.gbPsw.Controls.Add(Me.lblConfirmPsw)
        Me.gbPsw.Controls.Add(Me.lblOldPsw)
        Me.gbPsw.Controls.Add(Me.txtOldPassword)
        Me.gbPsw.Location = New System.Drawing.Point(5, 68)
        Me.gbPsw.Name = "gbPsw"
        Me.gbPsw.Size = New System.Drawing.Size(331, 144)
        Me.gbPsw.TabIndex = 16
        Me.gbPsw.TabStop = False
        Me.gbPsw.Tag = "frmPasswordTxt_gbPsw"
        Me.gbPsw.Text = "Password"
        '
        'frmPassword
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(346, 256)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.gbPsw)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmPasswordTitle"
        Me.Text = "Change Password"
        CType(Me.epLogin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbPsw.ResumeLayout(False)
        Me.gbPsw.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents btnCancel As System.Windows.Forms.Button
	Public WithEvents btnOk As System.Windows.Forms.Button
	Friend WithEvents epLogin As System.Windows.Forms.ErrorProvider
	Public WithEvents txtConfirmNewPassword As System.Windows.Forms.TextBox
	Public WithEvents txtNewPassword As System.Windows.Forms.TextBox
	Public WithEvents txtOldPassword As System.Windows.Forms.TextBox
	Friend WithEvents lblConfirmPsw As System.Windows.Forms.Label
    Public WithEvents lblNewPsw As System.Windows.Forms.Label
    Public WithEvents lblOldPsw As System.Windows.Forms.Label
	Friend WithEvents gbPsw As System.Windows.Forms.GroupBox
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
#End Region 
End Class
