<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommunity
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCommunity))
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Line1 = New WmuxCommonCS.Line()
        Me.pnlCurrentRW = New System.Windows.Forms.Panel()
        Me.txtRWOld = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.ICOPass = New System.Windows.Forms.PictureBox()
        Me.lblCurrentRW = New System.Windows.Forms.Label()
        Me.pnlGeneral = New System.Windows.Forms.Panel()
        Me.btnForgottenCommunity = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkMaskChars = New System.Windows.Forms.CheckBox()
        Me.grpTrap = New System.Windows.Forms.GroupBox()
        Me.chkTrap = New System.Windows.Forms.CheckBox()
        Me.txtTrapConfirm = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.txtTrapNew = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.lblTrapConfirm = New System.Windows.Forms.Label()
        Me.lblTrapNew = New System.Windows.Forms.Label()
        Me.grpRO = New System.Windows.Forms.GroupBox()
        Me.chkRO = New System.Windows.Forms.CheckBox()
        Me.txtROConfirm = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.txtRONew = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.lblROConfirm = New System.Windows.Forms.Label()
        Me.lblRONew = New System.Windows.Forms.Label()
        Me.grpRW = New System.Windows.Forms.GroupBox()
        Me.chkRW = New System.Windows.Forms.CheckBox()
        Me.txtRWConfirm = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.txtRWNew = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.lblRWConfirm = New System.Windows.Forms.Label()
        Me.lblRWNew = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.pnlCurrentRW.SuspendLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGeneral.SuspendLayout()
        Me.grpTrap.SuspendLayout()
        Me.grpRO.SuspendLayout()
        Me.grpRW.SuspendLayout()
        Me.SuspendLayout()
        '
        'errProvider
        '
        Me.errProvider.BlinkRate = 250 ' (never blinks; Mono needs a rate above 0 to show an error)
        Me.errProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errProvider.ContainerControl = Me
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMain.Controls.Add(Me.Line1)
        Me.pnlMain.Controls.Add(Me.pnlCurrentRW)
        Me.pnlMain.Controls.Add(Me.pnlGeneral)
        Me.pnlMain.Controls.Add(Me.grpTrap)
        Me.pnlMain.Controls.Add(Me.grpRO)
        Me.pnlMain.Controls.Add(Me.grpRW)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(402, 433)
        Me.pnlMain.TabIndex = 100
        '
        'Line1
        '
        Me.Line1.Location = New System.Drawing.Point(6, 76)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(391, 4)
        Me.Line1.TabIndex = 220
        Me.Line1.TabStop = False
        '
        'pnlCurrentRW
        '
        Me.pnlCurrentRW.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCurrentRW.Controls.Add(Me.txtRWOld)
        Me.pnlCurrentRW.Controls.Add(Me.ICOPass)
        Me.pnlCurrentRW.Controls.Add(Me.lblCurrentRW)
        Me.pnlCurrentRW.Location = New System.Drawing.Point(6, 4)
        Me.pnlCurrentRW.Name = "pnlCurrentRW"
        Me.pnlCurrentRW.Size = New System.Drawing.Size(391, 63)
        Me.pnlCurrentRW.TabIndex = 2
        '
        'txtRWOld
        '
        Me.txtRWOld.BackColor = System.Drawing.SystemColors.Window
        Me.txtRWOld.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRWOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRWOld.Location = New System.Drawing.Point(110, 34)
        Me.txtRWOld.MaxLength = 32
        Me.txtRWOld.Name = "txtRWOld"
        Me.txtRWOld.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtRWOld.Size = New System.Drawing.Size(255, 20)
        Me.txtRWOld.TabIndex = 5
        '
        'ICOPass
        '
        Me.ICOPass.Image = CType(resources.GetObject("ICOPass.Image"), System.Drawing.Image)
        Me.ICOPass.Location = New System.Drawing.Point(35, 36)
        Me.ICOPass.Name = "ICOPass"
        Me.ICOPass.Size = New System.Drawing.Size(16, 16)
        Me.ICOPass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ICOPass.TabIndex = 18
        Me.ICOPass.TabStop = False
        '
        'lblCurrentRW
        '
        Me.lblCurrentRW.AutoSize = True
        Me.lblCurrentRW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentRW.Location = New System.Drawing.Point(35, 11)
        Me.lblCurrentRW.Name = "lblCurrentRW"
        Me.lblCurrentRW.Size = New System.Drawing.Size(335, 13)
        Me.lblCurrentRW.TabIndex = 100
        Me.lblCurrentRW.Tag = "frmCommunityTitleTxt_lblCurrentRW"
        Me.lblCurrentRW.Text = "Enter current Read-Write Community / SNMPv3 Password:"
        '
        'pnlGeneral
        '
        Me.pnlGeneral.Controls.Add(Me.btnForgottenCommunity)
        Me.pnlGeneral.Controls.Add(Me.btnCancel)
        Me.pnlGeneral.Controls.Add(Me.btnOK)
        Me.pnlGeneral.Controls.Add(Me.chkMaskChars)
        Me.pnlGeneral.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlGeneral.Location = New System.Drawing.Point(0, 372)
        Me.pnlGeneral.Name = "pnlGeneral"
        Me.pnlGeneral.Size = New System.Drawing.Size(402, 61)
        Me.pnlGeneral.TabIndex = 200
        '
        'btnForgottenCommunity
        '
        Me.btnForgottenCommunity.BackColor = System.Drawing.Color.Transparent
        Me.btnForgottenCommunity.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnForgottenCommunity.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnForgottenCommunity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnForgottenCommunity.Location = New System.Drawing.Point(6, 28)
        Me.btnForgottenCommunity.Name = "btnForgottenCommunity"
        Me.btnForgottenCommunity.Size = New System.Drawing.Size(166, 24)
        Me.btnForgottenCommunity.TabIndex = 75
        Me.btnForgottenCommunity.Tag = "frmCommunityTitleTxt_btnForgottenCommunity"
        Me.btnForgottenCommunity.Text = "&Forgot Community/Password?"
        Me.btnForgottenCommunity.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(328, 28)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 90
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
        Me.btnOK.Location = New System.Drawing.Point(256, 28)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 24)
        Me.btnOK.TabIndex = 80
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
        Me.chkMaskChars.Location = New System.Drawing.Point(6, 2)
        Me.chkMaskChars.Name = "chkMaskChars"
        Me.chkMaskChars.Size = New System.Drawing.Size(110, 24)
        Me.chkMaskChars.TabIndex = 70
        Me.chkMaskChars.Tag = "frmLinkPasswordTxt_chkMaskChars"
        Me.chkMaskChars.Text = "Hide characters"
        '
        'grpTrap
        '
        Me.grpTrap.Controls.Add(Me.chkTrap)
        Me.grpTrap.Controls.Add(Me.txtTrapConfirm)
        Me.grpTrap.Controls.Add(Me.txtTrapNew)
        Me.grpTrap.Controls.Add(Me.lblTrapConfirm)
        Me.grpTrap.Controls.Add(Me.lblTrapNew)
        Me.grpTrap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTrap.Location = New System.Drawing.Point(6, 277)
        Me.grpTrap.Name = "grpTrap"
        Me.grpTrap.Size = New System.Drawing.Size(391, 89)
        Me.grpTrap.TabIndex = 140
        Me.grpTrap.TabStop = False
        Me.grpTrap.Tag = "genTrapCommunity"
        Me.grpTrap.Text = "         Trap Community"
        '
        'chkTrap
        '
        Me.chkTrap.BackColor = System.Drawing.SystemColors.Control
        Me.chkTrap.Checked = True
        Me.chkTrap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrap.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkTrap.Location = New System.Drawing.Point(16, -2)
        Me.chkTrap.Name = "chkTrap"
        Me.chkTrap.Size = New System.Drawing.Size(14, 19)
        Me.chkTrap.TabIndex = 55
        Me.chkTrap.UseVisualStyleBackColor = False
        '
        'txtTrapConfirm
        '
        Me.txtTrapConfirm.AcceptsReturn = True
        Me.txtTrapConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtTrapConfirm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTrapConfirm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTrapConfirm.Location = New System.Drawing.Point(110, 57)
        Me.txtTrapConfirm.MaxLength = 32
        Me.txtTrapConfirm.Name = "txtTrapConfirm"
        Me.txtTrapConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtTrapConfirm.Size = New System.Drawing.Size(255, 20)
        Me.txtTrapConfirm.TabIndex = 65
        '
        'txtTrapNew
        '
        Me.txtTrapNew.AcceptsReturn = True
        Me.txtTrapNew.BackColor = System.Drawing.SystemColors.Window
        Me.txtTrapNew.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTrapNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTrapNew.Location = New System.Drawing.Point(110, 25)
        Me.txtTrapNew.MaxLength = 32
        Me.txtTrapNew.Name = "txtTrapNew"
        Me.txtTrapNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtTrapNew.Size = New System.Drawing.Size(255, 20)
        Me.txtTrapNew.TabIndex = 60
        '
        'lblTrapConfirm
        '
        Me.lblTrapConfirm.AutoSize = True
        Me.lblTrapConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblTrapConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTrapConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTrapConfirm.Location = New System.Drawing.Point(35, 61)
        Me.lblTrapConfirm.Name = "lblTrapConfirm"
        Me.lblTrapConfirm.Size = New System.Drawing.Size(45, 13)
        Me.lblTrapConfirm.TabIndex = 200
        Me.lblTrapConfirm.Tag = "frmLinkPasswordTxt_lblRWConfirm"
        Me.lblTrapConfirm.Text = "Confirm:"
        '
        'lblTrapNew
        '
        Me.lblTrapNew.AutoSize = True
        Me.lblTrapNew.BackColor = System.Drawing.Color.Transparent
        Me.lblTrapNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTrapNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTrapNew.Location = New System.Drawing.Point(35, 25)
        Me.lblTrapNew.Name = "lblTrapNew"
        Me.lblTrapNew.Size = New System.Drawing.Size(32, 13)
        Me.lblTrapNew.TabIndex = 190
        Me.lblTrapNew.Tag = "frmLinkPasswordTxt_lblRWNew"
        Me.lblTrapNew.Text = "New:"
        '
        'grpRO
        '
        Me.grpRO.Controls.Add(Me.chkRO)
        Me.grpRO.Controls.Add(Me.txtROConfirm)
        Me.grpRO.Controls.Add(Me.txtRONew)
        Me.grpRO.Controls.Add(Me.lblROConfirm)
        Me.grpRO.Controls.Add(Me.lblRONew)
        Me.grpRO.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRO.Location = New System.Drawing.Point(6, 181)
        Me.grpRO.Name = "grpRO"
        Me.grpRO.Size = New System.Drawing.Size(391, 89)
        Me.grpRO.TabIndex = 130
        Me.grpRO.TabStop = False
        Me.grpRO.Tag = "frmCommunityTitleTxt_grpRO"
        Me.grpRO.Text = "         Read-Only Community / SNMPv3 Password"
        '
        'chkRO
        '
        Me.chkRO.BackColor = System.Drawing.SystemColors.Control
        Me.chkRO.Checked = True
        Me.chkRO.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRO.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRO.Location = New System.Drawing.Point(16, -2)
        Me.chkRO.Name = "chkRO"
        Me.chkRO.Size = New System.Drawing.Size(14, 19)
        Me.chkRO.TabIndex = 40
        Me.chkRO.UseVisualStyleBackColor = False
        '
        'txtROConfirm
        '
        Me.txtROConfirm.AcceptsReturn = True
        Me.txtROConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtROConfirm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtROConfirm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtROConfirm.Location = New System.Drawing.Point(110, 57)
        Me.txtROConfirm.MaxLength = 32
        Me.txtROConfirm.Name = "txtROConfirm"
        Me.txtROConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtROConfirm.Size = New System.Drawing.Size(255, 20)
        Me.txtROConfirm.TabIndex = 50
        '
        'txtRONew
        '
        Me.txtRONew.AcceptsReturn = True
        Me.txtRONew.BackColor = System.Drawing.SystemColors.Window
        Me.txtRONew.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRONew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRONew.Location = New System.Drawing.Point(110, 25)
        Me.txtRONew.MaxLength = 32
        Me.txtRONew.Name = "txtRONew"
        Me.txtRONew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtRONew.Size = New System.Drawing.Size(255, 20)
        Me.txtRONew.TabIndex = 45
        '
        'lblROConfirm
        '
        Me.lblROConfirm.AutoSize = True
        Me.lblROConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblROConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblROConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblROConfirm.Location = New System.Drawing.Point(35, 57)
        Me.lblROConfirm.Name = "lblROConfirm"
        Me.lblROConfirm.Size = New System.Drawing.Size(45, 13)
        Me.lblROConfirm.TabIndex = 170
        Me.lblROConfirm.Tag = "frmLinkPasswordTxt_lblRWConfirm"
        Me.lblROConfirm.Text = "Confirm:"
        '
        'lblRONew
        '
        Me.lblRONew.AutoSize = True
        Me.lblRONew.BackColor = System.Drawing.Color.Transparent
        Me.lblRONew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRONew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRONew.Location = New System.Drawing.Point(35, 25)
        Me.lblRONew.Name = "lblRONew"
        Me.lblRONew.Size = New System.Drawing.Size(32, 13)
        Me.lblRONew.TabIndex = 160
        Me.lblRONew.Tag = "frmLinkPasswordTxt_lblRWNew"
        Me.lblRONew.Text = "New:"
        '
        'grpRW
        '
        Me.grpRW.Controls.Add(Me.chkRW)
        Me.grpRW.Controls.Add(Me.txtRWConfirm)
        Me.grpRW.Controls.Add(Me.txtRWNew)
        Me.grpRW.Controls.Add(Me.lblRWConfirm)
        Me.grpRW.Controls.Add(Me.lblRWNew)
        Me.grpRW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRW.Location = New System.Drawing.Point(6, 85)
        Me.grpRW.Name = "grpRW"
        Me.grpRW.Size = New System.Drawing.Size(391, 89)
        Me.grpRW.TabIndex = 120
        Me.grpRW.TabStop = False
        Me.grpRW.Tag = "frmCommunityTitleTxt_grpRW"
        Me.grpRW.Text = "         Read-Write Community / SNMPv3 Password "
        '
        'chkRW
        '
        Me.chkRW.BackColor = System.Drawing.SystemColors.Control
        Me.chkRW.Checked = True
        Me.chkRW.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRW.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRW.Location = New System.Drawing.Point(16, -3)
        Me.chkRW.Name = "chkRW"
        Me.chkRW.Size = New System.Drawing.Size(14, 19)
        Me.chkRW.TabIndex = 10
        Me.chkRW.UseVisualStyleBackColor = False
        '
        'txtRWConfirm
        '
        Me.txtRWConfirm.AcceptsReturn = True
        Me.txtRWConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtRWConfirm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRWConfirm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRWConfirm.Location = New System.Drawing.Point(110, 56)
        Me.txtRWConfirm.MaxLength = 32
        Me.txtRWConfirm.Name = "txtRWConfirm"
        Me.txtRWConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtRWConfirm.Size = New System.Drawing.Size(255, 20)
        Me.txtRWConfirm.TabIndex = 35
        '
        'txtRWNew
        '
        Me.txtRWNew.AcceptsReturn = True
        Me.txtRWNew.BackColor = System.Drawing.SystemColors.Window
        Me.txtRWNew.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRWNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRWNew.Location = New System.Drawing.Point(110, 24)
        Me.txtRWNew.MaxLength = 32
        Me.txtRWNew.Name = "txtRWNew"
        Me.txtRWNew.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtRWNew.Size = New System.Drawing.Size(255, 20)
        Me.txtRWNew.TabIndex = 30
        '
        'lblRWConfirm
        '
        Me.lblRWConfirm.AutoSize = True
        Me.lblRWConfirm.BackColor = System.Drawing.Color.Transparent
        Me.lblRWConfirm.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRWConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRWConfirm.Location = New System.Drawing.Point(35, 56)
        Me.lblRWConfirm.Name = "lblRWConfirm"
        Me.lblRWConfirm.Size = New System.Drawing.Size(45, 13)
        Me.lblRWConfirm.TabIndex = 140
        Me.lblRWConfirm.Tag = "frmLinkPasswordTxt_lblRWConfirm"
        Me.lblRWConfirm.Text = "Confirm:"
        '
        'lblRWNew
        '
        Me.lblRWNew.AutoSize = True
        Me.lblRWNew.BackColor = System.Drawing.Color.Transparent
        Me.lblRWNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRWNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRWNew.Location = New System.Drawing.Point(35, 24)
        Me.lblRWNew.Name = "lblRWNew"
        Me.lblRWNew.Size = New System.Drawing.Size(32, 13)
        Me.lblRWNew.TabIndex = 130
        Me.lblRWNew.Tag = "frmLinkPasswordTxt_lblRWNew"
        Me.lblRWNew.Text = "New:"
        '
        'frmCommunity
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(402, 434)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommunity"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmCommunityTitle"
        Me.Text = "Change Community/Password"
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlCurrentRW.ResumeLayout(False)
        Me.pnlCurrentRW.PerformLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGeneral.ResumeLayout(False)
        Me.grpTrap.ResumeLayout(False)
        Me.grpTrap.PerformLayout()
        Me.grpRO.ResumeLayout(False)
        Me.grpRO.PerformLayout()
        Me.grpRW.ResumeLayout(False)
        Me.grpRW.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpRW As System.Windows.Forms.GroupBox
    Friend WithEvents chkRW As System.Windows.Forms.CheckBox
    Public WithEvents txtRWConfirm As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents txtRWNew As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Friend WithEvents grpRO As System.Windows.Forms.GroupBox
    Friend WithEvents chkRO As System.Windows.Forms.CheckBox
    Public WithEvents txtROConfirm As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents txtRONew As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Friend WithEvents grpTrap As System.Windows.Forms.GroupBox
    Friend WithEvents chkTrap As System.Windows.Forms.CheckBox
    Public WithEvents txtTrapConfirm As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents txtTrapNew As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Friend WithEvents chkMaskChars As System.Windows.Forms.CheckBox
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents Line1 As WmuxCommonCS.Line
    Friend WithEvents pnlCurrentRW As System.Windows.Forms.Panel
    Friend WithEvents ICOPass As System.Windows.Forms.PictureBox
    Friend WithEvents lblCurrentRW As System.Windows.Forms.Label
    Friend WithEvents pnlGeneral As System.Windows.Forms.Panel
    Public WithEvents txtRWOld As WmuxCommonCS.ctlPasswordTextBoxWrapper
    Public WithEvents btnForgottenCommunity As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents lblTrapConfirm As System.Windows.Forms.Label
    Public WithEvents lblTrapNew As System.Windows.Forms.Label
    Friend WithEvents lblROConfirm As System.Windows.Forms.Label
    Public WithEvents lblRONew As System.Windows.Forms.Label
    Friend WithEvents lblRWConfirm As System.Windows.Forms.Label
    Public WithEvents lblRWNew As System.Windows.Forms.Label
End Class
