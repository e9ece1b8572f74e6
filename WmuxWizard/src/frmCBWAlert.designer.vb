<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCBWAlert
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

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblNoteMessage As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents rbtnSecondChoice As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFirstChoice As System.Windows.Forms.RadioButton
    Friend WithEvents lblMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents lineSeparator As WmuxCommonCS.Line
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCBWAlert))
        Me.lblNoteMessage = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.rbtnSecondChoice = New System.Windows.Forms.RadioButton()
        Me.rbtnFirstChoice = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblQuestion = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.RichTextBox()
        Me.pbxIcon = New System.Windows.Forms.PictureBox()
        Me.lineSeparator = New WmuxCommonCS.Line()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.pnlTop.SuspendLayout()
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNoteMessage
        '
        Me.lblNoteMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNoteMessage.AutoSize = True
        Me.lblNoteMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblNoteMessage.Location = New System.Drawing.Point(16, 24)
        Me.lblNoteMessage.Name = "lblNoteMessage"
        Me.lblNoteMessage.Size = New System.Drawing.Size(0, 13)
        Me.lblNoteMessage.TabIndex = 19
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(8, 8)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(104, 16)
        Me.lblNote.TabIndex = 18
        Me.lblNote.Tag = "frmCBWAlertTxt_lblNote"
        Me.lblNote.Text = "Important Note:"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rbtnSecondChoice
        '
        Me.rbtnSecondChoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtnSecondChoice.Location = New System.Drawing.Point(64, 72)
        Me.rbtnSecondChoice.Name = "rbtnSecondChoice"
        Me.rbtnSecondChoice.Size = New System.Drawing.Size(320, 16)
        Me.rbtnSecondChoice.TabIndex = 16
        '
        'rbtnFirstChoice
        '
        Me.rbtnFirstChoice.Checked = True
        Me.rbtnFirstChoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbtnFirstChoice.Location = New System.Drawing.Point(64, 52)
        Me.rbtnFirstChoice.Name = "rbtnFirstChoice"
        Me.rbtnFirstChoice.Size = New System.Drawing.Size(320, 16)
        Me.rbtnFirstChoice.TabIndex = 15
        Me.rbtnFirstChoice.TabStop = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(296, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(85, 25)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Tag = "genTxt_No"
        Me.btnCancel.Text = "&No"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(200, 120)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(85, 25)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Tag = "genTxt_Yes"
        Me.btnOK.Text = "&Yes"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblQuestion)
        Me.pnlTop.Controls.Add(Me.lblMessage)
        Me.pnlTop.Controls.Add(Me.pbxIcon)
        Me.pnlTop.Controls.Add(Me.lineSeparator)
        Me.pnlTop.Controls.Add(Me.btnCancel)
        Me.pnlTop.Controls.Add(Me.btnOK)
        Me.pnlTop.Controls.Add(Me.rbtnSecondChoice)
        Me.pnlTop.Controls.Add(Me.rbtnFirstChoice)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(394, 160)
        Me.pnlTop.TabIndex = 21
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(48, 96)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(336, 16)
        Me.lblQuestion.TabIndex = 44
        Me.lblQuestion.Tag = "frmCBWAlertTxt_lblQuestion"
        Me.lblQuestion.Text = "Do you want to proceed with the operation?"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.SystemColors.Control
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblMessage.Location = New System.Drawing.Point(48, 8)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.ReadOnly = True
        Me.lblMessage.Size = New System.Drawing.Size(336, 40)
        Me.lblMessage.TabIndex = 42
        Me.lblMessage.Tag = "frmCBWAlertTxt_lblMessage"
        Me.lblMessage.Text = "The selected CBW doesn’t comply with the RFP of the HSS External Sync Pulses. You" & _
            " must choose between:"
        '
        'pbxIcon
        '
        Me.pbxIcon.BackColor = System.Drawing.Color.Transparent
        Me.pbxIcon.Location = New System.Drawing.Point(8, 8)
        Me.pbxIcon.Name = "pbxIcon"
        Me.pbxIcon.Size = New System.Drawing.Size(32, 32)
        Me.pbxIcon.TabIndex = 43
        Me.pbxIcon.TabStop = False
        '
        'lineSeparator
        '
        Me.lineSeparator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lineSeparator.Location = New System.Drawing.Point(0, 152)
        Me.lineSeparator.Name = "lineSeparator"
        Me.lineSeparator.Size = New System.Drawing.Size(394, 8)
        Me.lineSeparator.TabIndex = 31
        Me.lineSeparator.TabStop = False
        '
        'PanelBottom
        '
        Me.PanelBottom.AutoSize = True
        Me.PanelBottom.Controls.Add(Me.lblNoteMessage)
        Me.PanelBottom.Controls.Add(Me.lblNote)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBottom.Location = New System.Drawing.Point(0, 160)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(394, 80)
        Me.PanelBottom.TabIndex = 22
        '
        'frmCBWAlert
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(394, 240)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCBWAlert"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlTop.ResumeLayout(False)
        CType(Me.pbxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
End Class
