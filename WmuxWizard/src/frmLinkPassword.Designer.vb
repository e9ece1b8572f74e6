<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLinkPassword
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblRWConfirm As System.Windows.Forms.Label
    Public WithEvents lblRWNew As System.Windows.Forms.Label
    Friend WithEvents ICOPass As System.Windows.Forms.PictureBox
    Public WithEvents btnForgottenPassword As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkMaskChars As System.Windows.Forms.CheckBox
    Public WithEvents txtLPOld As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents txtLPConfirm As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents txtLPNew As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Friend WithEvents lineMain As WmuxCommonCS.Line
    Friend WithEvents lblCurrentLP As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLinkPassword))
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.btnForgottenPassword = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkMaskChars = New System.Windows.Forms.CheckBox()
        Me.txtLPOld = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.ICOPass = New System.Windows.Forms.PictureBox()
        Me.lblCurrentLP = New System.Windows.Forms.Label()
        Me.txtLPConfirm = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.txtLPNew = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.lblRWConfirm = New System.Windows.Forms.Label()
        Me.lblRWNew = New System.Windows.Forms.Label()
        Me.lineMain = New WmuxCommonCS.Line()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'errProvider
        '
        Me.errProvider.BlinkRate = 0
        Me.errProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errProvider.ContainerControl = Me
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMain.Controls.Add(Me.btnForgottenPassword)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnOK)
        Me.pnlMain.Controls.Add(Me.chkMaskChars)
        Me.pnlMain.Controls.Add(Me.txtLPOld)
        Me.pnlMain.Controls.Add(Me.ICOPass)
        Me.pnlMain.Controls.Add(Me.lblCurrentLP)
        Me.pnlMain.Controls.Add(Me.txtLPConfirm)
        Me.pnlMain.Controls.Add(Me.txtLPNew)
        Me.pnlMain.Controls.Add(Me.lblRWConfirm)
        Me.pnlMain.Controls.Add(Me.lblRWNew)
        Me.pnlMain.Controls.Add(Me.lineMain)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(370, 223)
        Me.pnlMain.TabIndex = 500
        '
        'btnForgottenPassword
        '
        Me.btnForgottenPassword.BackColor = System.Drawing.Color.Transparent
        Me.btnForgottenPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnForgottenPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnForgottenPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnForgottenPassword.Location = New System.Drawing.Point(35, 188)
        Me.btnForgottenPassword.Name = "btnForgottenPassword"
        Me.btnForgottenPassword.Size = New System.Drawing.Size(124, 24)
        Me.btnForgottenPassword.TabIndex = 20
        Me.btnForgottenPassword.Tag = "frmLinkPasswordTxt_btnForgottenPassword"
        Me.btnForgottenPassword.Text = "&Forgot Link Password?"
        Me.btnForgottenPassword.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(272, 188)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 30
        Me.btnCancel.Tag = "genTxt_btnCancel"
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.Transparent
        Me.btnOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnOK.Location = New System.Drawing.Point(192, 188)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 24)
        Me.btnOK.TabIndex = 25
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'chkMaskChars
        '
        Me.chkMaskChars.Checked = True
        Me.chkMaskChars.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMaskChars.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMaskChars.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkMaskChars.Location = New System.Drawing.Point(110, 144)
        Me.chkMaskChars.Name = "chkMaskChars"
        Me.chkMaskChars.Size = New System.Drawing.Size(110, 24)
        Me.chkMaskChars.TabIndex = 15
        Me.chkMaskChars.Tag = "frmLinkPasswordTxt_chkMaskChars"
        Me.chkMaskChars.Text = "Hide characters"
        '
        'txtLPOld
        '
        Me.txtLPOld.BackColor = System.Drawing.SystemColors.Window
        Me.txtLPOld.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLPOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLPOld.Location = New System.Drawing.Point(110, 38)
        Me.txtLPOld.MaxLength = 16
        Me.txtLPOld.Name = "txtLPOld"
        Me.txtLPOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtLPOld.Size = New System.Drawing.Size(234, 20)
        Me.txtLPOld.TabIndex = 1
        '
        'ICOPass
        '
        Me.ICOPass.Image = CType(resources.GetObject("ICOPass.Image"), System.Drawing.Image)
        Me.ICOPass.Location = New System.Drawing.Point(35, 40)
        Me.ICOPass.Name = "ICOPass"
        Me.ICOPass.Size = New System.Drawing.Size(16, 16)
        Me.ICOPass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ICOPass.TabIndex = 226
        Me.ICOPass.TabStop = False
        '
        'lblCurrentLP
        '
        Me.lblCurrentLP.AutoSize = True
        Me.lblCurrentLP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentLP.Location = New System.Drawing.Point(35, 15)
        Me.lblCurrentLP.Name = "lblCurrentLP"
        Me.lblCurrentLP.Size = New System.Drawing.Size(168, 13)
        Me.lblCurrentLP.TabIndex = 300
        Me.lblCurrentLP.Tag = "frmLinkPasswordTxt_lblCurrentLP"
        Me.lblCurrentLP.Text = "Enter current Link Password:"
        '
        'txtLPConfirm
        '
        Me.txtLPConfirm.AcceptsReturn = True
        Me.txtLPConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtLPConfirm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLPConfirm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLPConfirm.Location = New System.Drawing.Point(110, 120)
        Me.txtLPConfirm.MaxLength = 16
        Me.txtLPConfirm.Name = "txtLPConfirm"
        Me.txtLPConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtLPConfirm.Size = New System.Drawing.Size(234, 20)
        Me.txtLPConfirm.TabIndex = 10
        '
        'txtLPNew
        '
        Me.txtLPNew.AcceptsReturn = True
        Me.txtLPNew.BackColor = System.Drawing.SystemColors.Window
        Me.txtLPNew.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLPNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLPNew.Location = New System.Drawing.Point(110, 88)
        Me.txtLPNew.MaxLength = 16
        Me.txtLPNew.Name = "txtLPNew"
        Me.txtLPNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtLPNew.Size = New System.Drawing.Size(234, 20)
        Me.txtLPNew.TabIndex = 5
        '
        'lblRWConfirm
        '
        Me.lblRWConfirm.AutoSize = True
        Me.lblRWConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblRWConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRWConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRWConfirm.Location = New System.Drawing.Point(35, 120)
        Me.lblRWConfirm.Name = "lblRWConfirm"
        Me.lblRWConfirm.Size = New System.Drawing.Size(48, 13)
        Me.lblRWConfirm.TabIndex = 350
        Me.lblRWConfirm.Tag = "frmLinkPasswordTxt_lblRWConfirm"
        Me.lblRWConfirm.Text = "Confirm:"
        '
        'lblRWNew
        '
        Me.lblRWNew.AutoSize = True
        Me.lblRWNew.BackColor = System.Drawing.Color.Transparent
        Me.lblRWNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRWNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRWNew.Location = New System.Drawing.Point(35, 88)
        Me.lblRWNew.Name = "lblRWNew"
        Me.lblRWNew.Size = New System.Drawing.Size(32, 13)
        Me.lblRWNew.TabIndex = 400
        Me.lblRWNew.Tag = "frmLinkPasswordTxt_lblRWNew"
        Me.lblRWNew.Text = "New:"
        '
        'lineMain
        '
        Me.lineMain.Location = New System.Drawing.Point(8, 76)
        Me.lineMain.Name = "lineMain"
        Me.lineMain.Size = New System.Drawing.Size(341, 4)
        Me.lineMain.TabIndex = 450
        Me.lineMain.TabStop = False
        '
        'frmLinkPassword
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(370, 223)
        Me.Controls.Add(Me.pnlMain)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLinkPassword"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmLinkPasswordTitle"
        Me.Text = "Change Link Password"
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
