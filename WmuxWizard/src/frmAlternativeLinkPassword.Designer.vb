<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlternativeLinkPassword
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ICOPass As System.Windows.Forms.PictureBox
    Friend WithEvents lblCurrentRW As System.Windows.Forms.Label
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Line1 As WmuxCommonCS.Line
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlData As System.Windows.Forms.Panel
    Friend WithEvents Line2 As WmuxCommonCS.Line
    Public WithEvents txtAlternativeLinkPassword As WmuxCommonCS.ctlPasswordTextBoxWrapper
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAlternativeLinkPassword))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.Line2 = New WmuxCommonCS.Line()
        Me.txtAlternativeLinkPassword = New WmuxCommonCS.ctlPasswordTextBoxWrapper()
        Me.ICOPass = New System.Windows.Forms.PictureBox()
        Me.lblCurrentRW = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.errProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Line1 = New WmuxCommonCS.Line()
        Me.lblData = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlData = New System.Windows.Forms.Panel()
        Me.pnlMain.SuspendLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlData.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Line2)
        Me.pnlMain.Controls.Add(Me.txtAlternativeLinkPassword)
        Me.pnlMain.Controls.Add(Me.ICOPass)
        Me.pnlMain.Controls.Add(Me.lblCurrentRW)
        Me.pnlMain.Location = New System.Drawing.Point(0, 98)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(440, 104)
        Me.pnlMain.TabIndex = 2
        '
        'Line2
        '
        Me.Line2.Location = New System.Drawing.Point(0, 0)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(392, 1)
        Me.Line2.TabIndex = 180
        Me.Line2.TabStop = False
        '
        'txtAlternativeLinkPassword
        '
        Me.txtAlternativeLinkPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtAlternativeLinkPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAlternativeLinkPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlternativeLinkPassword.Location = New System.Drawing.Point(55, 40)
        Me.txtAlternativeLinkPassword.MaxLength = frmAlternativeLinkPassword.ALTERNATIVE_LP_LENGTH
        Me.txtAlternativeLinkPassword.Name = "txtAlternativeLinkPassword"
        Me.txtAlternativeLinkPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtAlternativeLinkPassword.Size = New System.Drawing.Size(255, 20)
        Me.txtAlternativeLinkPassword.TabIndex = 3
        '
        'ICOPass
        '
        Me.ICOPass.Image = CType(resources.GetObject("ICOPass.Image"), System.Drawing.Image)
        Me.ICOPass.Location = New System.Drawing.Point(25, 40)
        Me.ICOPass.Name = "ICOPass"
        Me.ICOPass.Size = New System.Drawing.Size(16, 16)
        Me.ICOPass.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.ICOPass.TabIndex = 21
        Me.ICOPass.TabStop = False
        '
        'lblCurrentRW
        '
        Me.lblCurrentRW.AutoSize = True
        Me.lblCurrentRW.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentRW.Location = New System.Drawing.Point(25, 16)
        Me.lblCurrentRW.Name = "lblCurrentRW"
        Me.lblCurrentRW.Size = New System.Drawing.Size(182, 13)
        Me.lblCurrentRW.TabIndex = 130
        Me.lblCurrentRW.Tag = "frmAlternativeLinkPasswordTxt_lblCurrentRW"
        Me.lblCurrentRW.Text = "Enter the Alternative Link Password:"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(292, 222)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 20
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
        Me.btnOK.Location = New System.Drawing.Point(220, 222)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 24)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'errProvider
        '
        Me.errProvider.BlinkRate = 0
        Me.errProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errProvider.ContainerControl = Me
        '
        'Line1
        '
        Me.Line1.Location = New System.Drawing.Point(-11, 214)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(391, 1)
        Me.Line1.TabIndex = 170
        Me.Line1.TabStop = False
        '
        'lblData
        '
        Me.lblData.BackColor = System.Drawing.Color.Transparent
        Me.lblData.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.lblData.Location = New System.Drawing.Point(25, 28)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(348, 56)
        Me.lblData.TabIndex = 250
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.SystemColors.Window
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(160, 16)
        Me.lblTitle.TabIndex = 200
        Me.lblTitle.Tag = "frmAlternativeLinkPasswordTitle"
        Me.lblTitle.Text = "Alternative Link Password"
        '
        'pnlData
        '
        Me.pnlData.BackColor = System.Drawing.SystemColors.Window
        Me.pnlData.Controls.Add(Me.lblTitle)
        Me.pnlData.Controls.Add(Me.lblData)
        Me.pnlData.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlData.Location = New System.Drawing.Point(0, 0)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(372, 98)
        Me.pnlData.TabIndex = 300
        '
        'frmAlternativeLinkPassword
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(372, 256)
        Me.Controls.Add(Me.pnlData)
        Me.Controls.Add(Me.Line1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlternativeLinkPassword"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmAlternativeLinkPasswordTitle"
        Me.Text = "Alternative Link Password"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.ICOPass, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.errProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlData.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
