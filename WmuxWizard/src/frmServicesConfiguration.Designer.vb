<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServicesConfiguration
    Inherits BraveRo.FormEx

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()

                If Not ctlTDMPorts Is Nothing Then
                    ctlTDMPorts.Dispose()
                    ctlTDMPorts = Nothing
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grpTDMType = New System.Windows.Forms.GroupBox()
        Me.rbtnT1 = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnE1 = New WmuxCommonCS.CRadioButton(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.stsTDM = New System.Windows.Forms.StatusStrip()
        Me.stsLblCurrentSelection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsLblCurrentSelectionValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsLblRemainingSelection = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stsLblRemainingSelectionValue = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlTDMType = New System.Windows.Forms.Panel()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pnlServices = New System.Windows.Forms.Panel()
        Me.grpTDMPorts = New System.Windows.Forms.GroupBox()
        Me.pnlServiceIcon = New System.Windows.Forms.Panel()
        Me.pnlEnableN = New System.Windows.Forms.Panel()
        Me.nupEnableN = New WmuxCommonCS.CNumericUpDown(Me.components)
        Me.lblEnableN = New System.Windows.Forms.Label()
        Me.btnDisableAll = New System.Windows.Forms.Button()
        Me.btnEnableMaximum = New System.Windows.Forms.Button()
        Me.lblMaxServices = New System.Windows.Forms.Label()
        Me.lblMaxServicesValue = New System.Windows.Forms.Label()
        Me.pnlTDMPorts = New System.Windows.Forms.Panel()
        Me.pnlNotoification = New System.Windows.Forms.Panel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.grpTDMType.SuspendLayout()
        Me.stsTDM.SuspendLayout()
        Me.pnlTDMType.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlServices.SuspendLayout()
        Me.grpTDMPorts.SuspendLayout()
        Me.pnlEnableN.SuspendLayout()
        CType(Me.nupEnableN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpTDMType
        '
        Me.grpTDMType.Controls.Add(Me.rbtnT1)
        Me.grpTDMType.Controls.Add(Me.rbtnE1)
        Me.grpTDMType.Location = New System.Drawing.Point(4, 4)
        Me.grpTDMType.Name = "grpTDMType"
        Me.grpTDMType.Size = New System.Drawing.Size(313, 48)
        Me.grpTDMType.TabIndex = 10
        Me.grpTDMType.TabStop = False
        Me.grpTDMType.Tag = "frmServicesConfigurationTxt_grpTDMType"
        Me.grpTDMType.Text = "TDM Type"
        '
        'rbtnT1
        '
        Me.rbtnT1.AutoSize = True
        Me.rbtnT1.IsReadOnly = False
        Me.rbtnT1.Location = New System.Drawing.Point(175, 19)
        Me.rbtnT1.Name = "rbtnT1"
        Me.rbtnT1.Size = New System.Drawing.Size(37, 17)
        Me.rbtnT1.TabIndex = 1
        Me.rbtnT1.Tag = "genTxt_T1"
        Me.rbtnT1.Text = "T1"
        Me.rbtnT1.UseVisualStyleBackColor = True
        '
        'rbtnE1
        '
        Me.rbtnE1.AutoSize = True
        Me.rbtnE1.IsReadOnly = False
        Me.rbtnE1.Location = New System.Drawing.Point(66, 19)
        Me.rbtnE1.Name = "rbtnE1"
        Me.rbtnE1.Size = New System.Drawing.Size(37, 17)
        Me.rbtnE1.TabIndex = 0
        Me.rbtnE1.Tag = "genTxt_E1"
        Me.rbtnE1.Text = "E1"
        Me.rbtnE1.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(245, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 174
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
        Me.btnOK.Location = New System.Drawing.Point(170, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 24)
        Me.btnOK.TabIndex = 173
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'stsTDM
        '
        Me.stsTDM.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stsLblCurrentSelection, Me.stsLblCurrentSelectionValue, Me.stsLblRemainingSelection, Me.stsLblRemainingSelectionValue})
        Me.stsTDM.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.stsTDM.Location = New System.Drawing.Point(0, 320)
        Me.stsTDM.Name = "stsTDM"
        Me.stsTDM.Size = New System.Drawing.Size(321, 18)
        Me.stsTDM.SizingGrip = False
        Me.stsTDM.TabIndex = 175
        Me.stsTDM.Text = "statusStrip1"
        '
        'stsLblCurrentSelection
        '
        Me.stsLblCurrentSelection.Name = "stsLblCurrentSelection"
        Me.stsLblCurrentSelection.Size = New System.Drawing.Size(52, 13)
        Me.stsLblCurrentSelection.Tag = "frmServicesConfigurationTxt_stsLblCurrentSelection"
        Me.stsLblCurrentSelection.Text = "Selected:"
        '
        'stsLblCurrentSelectionValue
        '
        Me.stsLblCurrentSelectionValue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.stsLblCurrentSelectionValue.Name = "stsLblCurrentSelectionValue"
        Me.stsLblCurrentSelectionValue.Size = New System.Drawing.Size(14, 13)
        Me.stsLblCurrentSelectionValue.Text = "0"
        '
        'stsLblRemainingSelection
        '
        Me.stsLblRemainingSelection.Name = "stsLblRemainingSelection"
        Me.stsLblRemainingSelection.Size = New System.Drawing.Size(60, 13)
        Me.stsLblRemainingSelection.Tag = "frmServicesConfigurationTxt_stsLblRemainingSelection"
        Me.stsLblRemainingSelection.Text = "Remaining:"
        '
        'stsLblRemainingSelectionValue
        '
        Me.stsLblRemainingSelectionValue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.stsLblRemainingSelectionValue.Name = "stsLblRemainingSelectionValue"
        Me.stsLblRemainingSelectionValue.Size = New System.Drawing.Size(14, 13)
        Me.stsLblRemainingSelectionValue.Text = "0"
        '
        'pnlTDMType
        '
        Me.pnlTDMType.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTDMType.Controls.Add(Me.grpTDMType)
        Me.pnlTDMType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTDMType.Location = New System.Drawing.Point(0, 0)
        Me.pnlTDMType.Name = "pnlTDMType"
        Me.pnlTDMType.Size = New System.Drawing.Size(321, 58)
        Me.pnlTDMType.TabIndex = 176
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 273)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(321, 47)
        Me.pnlBottom.TabIndex = 177
        '
        'pnlServices
        '
        Me.pnlServices.BackColor = System.Drawing.SystemColors.Control
        Me.pnlServices.Controls.Add(Me.grpTDMPorts)
        Me.pnlServices.Controls.Add(Me.pnlNotoification)
        Me.pnlServices.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlServices.Location = New System.Drawing.Point(0, 58)
        Me.pnlServices.Name = "pnlServices"
        Me.pnlServices.Size = New System.Drawing.Size(321, 215)
        Me.pnlServices.TabIndex = 178
        '
        'grpTDMPorts
        '
        Me.grpTDMPorts.Controls.Add(Me.pnlServiceIcon)
        Me.grpTDMPorts.Controls.Add(Me.pnlEnableN)
        Me.grpTDMPorts.Controls.Add(Me.btnDisableAll)
        Me.grpTDMPorts.Controls.Add(Me.btnEnableMaximum)
        Me.grpTDMPorts.Controls.Add(Me.lblMaxServices)
        Me.grpTDMPorts.Controls.Add(Me.lblMaxServicesValue)
        Me.grpTDMPorts.Controls.Add(Me.pnlTDMPorts)
        Me.grpTDMPorts.Enabled = False
        Me.grpTDMPorts.Location = New System.Drawing.Point(4, 6)
        Me.grpTDMPorts.Name = "grpTDMPorts"
        Me.grpTDMPorts.Size = New System.Drawing.Size(313, 173)
        Me.grpTDMPorts.TabIndex = 19
        Me.grpTDMPorts.TabStop = False
        Me.grpTDMPorts.Tag = "genTxt_TdmPorts"
        Me.grpTDMPorts.Text = "TDM Ports"
        '
        'pnlServiceIcon
        '
        Me.pnlServiceIcon.Location = New System.Drawing.Point(13, 115)
        Me.pnlServiceIcon.Name = "pnlServiceIcon"
        Me.pnlServiceIcon.Size = New System.Drawing.Size(24, 24)
        Me.pnlServiceIcon.TabIndex = 47
        '
        'pnlEnableN
        '
        Me.pnlEnableN.Controls.Add(Me.nupEnableN)
        Me.pnlEnableN.Controls.Add(Me.lblEnableN)
        Me.pnlEnableN.Location = New System.Drawing.Point(8, 143)
        Me.pnlEnableN.Name = "pnlEnableN"
        Me.pnlEnableN.Size = New System.Drawing.Size(93, 24)
        Me.pnlEnableN.TabIndex = 18
        '
        'nupEnableN
        '
        Me.nupEnableN.BackColor = System.Drawing.SystemColors.Window
        Me.nupEnableN.IsReadOnly = False
        Me.nupEnableN.Location = New System.Drawing.Point(47, 2)
        Me.nupEnableN.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.nupEnableN.Name = "nupEnableN"
        Me.nupEnableN.ReadOnly = True
        Me.nupEnableN.Size = New System.Drawing.Size(38, 21)
        Me.nupEnableN.TabIndex = 19
        Me.nupEnableN.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblEnableN
        '
        Me.lblEnableN.AutoSize = True
        Me.lblEnableN.Location = New System.Drawing.Point(3, 6)
        Me.lblEnableN.Name = "lblEnableN"
        Me.lblEnableN.Size = New System.Drawing.Size(40, 13)
        Me.lblEnableN.TabIndex = 18
        Me.lblEnableN.Tag = "frmServicesConfigurationTxt_lblEnableN"
        Me.lblEnableN.Text = "Select:"
        '
        'btnDisableAll
        '
        Me.btnDisableAll.Location = New System.Drawing.Point(207, 143)
        Me.btnDisableAll.Name = "btnDisableAll"
        Me.btnDisableAll.Size = New System.Drawing.Size(100, 24)
        Me.btnDisableAll.TabIndex = 15
        Me.btnDisableAll.Tag = "frmServicesConfigurationTxt_btnDisableAll"
        Me.btnDisableAll.Text = "Clear All"
        Me.btnDisableAll.UseVisualStyleBackColor = True
        '
        'btnEnableMaximum
        '
        Me.btnEnableMaximum.Location = New System.Drawing.Point(101, 143)
        Me.btnEnableMaximum.Name = "btnEnableMaximum"
        Me.btnEnableMaximum.Size = New System.Drawing.Size(100, 24)
        Me.btnEnableMaximum.TabIndex = 14
        Me.btnEnableMaximum.Tag = "genTxt_tlsBtnSelectMax"
        Me.btnEnableMaximum.Text = "Select Maximum"
        Me.btnEnableMaximum.UseVisualStyleBackColor = True
        '
        'lblMaxServices
        '
        Me.lblMaxServices.AutoSize = True
        Me.lblMaxServices.Location = New System.Drawing.Point(43, 121)
        Me.lblMaxServices.Name = "lblMaxServices"
        Me.lblMaxServices.Size = New System.Drawing.Size(144, 13)
        Me.lblMaxServices.TabIndex = 6
        Me.lblMaxServices.Tag = "frmServicesConfigurationTxt_lblMaxServices"
        Me.lblMaxServices.Text = "Maximum Available Services:"
        '
        'lblMaxServicesValue
        '
        Me.lblMaxServicesValue.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaxServicesValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMaxServicesValue.Location = New System.Drawing.Point(193, 117)
        Me.lblMaxServicesValue.Name = "lblMaxServicesValue"
        Me.lblMaxServicesValue.Size = New System.Drawing.Size(114, 20)
        Me.lblMaxServicesValue.TabIndex = 11
        Me.lblMaxServicesValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTDMPorts
        '
        Me.pnlTDMPorts.Location = New System.Drawing.Point(19, 18)
        Me.pnlTDMPorts.Name = "pnlTDMPorts"
        Me.pnlTDMPorts.Size = New System.Drawing.Size(280, 96)
        Me.pnlTDMPorts.TabIndex = 13
        '
        'pnlNotoification
        '
        Me.pnlNotoification.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNotoification.Location = New System.Drawing.Point(4, 185)
        Me.pnlNotoification.Name = "pnlNotoification"
        Me.pnlNotoification.Size = New System.Drawing.Size(313, 24)
        Me.pnlNotoification.TabIndex = 20
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlTDMType)
        Me.pnlMain.Controls.Add(Me.pnlServices)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(321, 273)
        Me.pnlMain.TabIndex = 11
        '
        'frmServicesConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(321, 338)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.stsTDM)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmServicesConfiguration"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "frmServicesConfigurationTitle"
        Me.Text = "Services Configuration"
        Me.grpTDMType.ResumeLayout(False)
        Me.grpTDMType.PerformLayout()
        Me.stsTDM.ResumeLayout(False)
        Me.stsTDM.PerformLayout()
        Me.pnlTDMType.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlServices.ResumeLayout(False)
        Me.grpTDMPorts.ResumeLayout(False)
        Me.grpTDMPorts.PerformLayout()
        Me.pnlEnableN.ResumeLayout(False)
        Me.pnlEnableN.PerformLayout()
        CType(Me.nupEnableN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents grpTDMType As System.Windows.Forms.GroupBox
    Private WithEvents rbtnT1 As WmuxCommonCS.CRadioButton
    Private WithEvents rbtnE1 As WmuxCommonCS.CRadioButton
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents stsTDM As System.Windows.Forms.StatusStrip
    Private WithEvents stsLblCurrentSelection As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents stsLblCurrentSelectionValue As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents stsLblRemainingSelection As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents stsLblRemainingSelectionValue As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlTDMType As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlServices As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Private WithEvents grpTDMPorts As System.Windows.Forms.GroupBox
    Private WithEvents lblMaxServices As System.Windows.Forms.Label
    Private WithEvents lblMaxServicesValue As System.Windows.Forms.Label
    Friend WithEvents pnlTDMPorts As System.Windows.Forms.Panel
    Friend WithEvents pnlNotoification As System.Windows.Forms.Panel
    Friend WithEvents btnDisableAll As System.Windows.Forms.Button
    Friend WithEvents btnEnableMaximum As System.Windows.Forms.Button
    Friend WithEvents pnlEnableN As System.Windows.Forms.Panel
    Friend WithEvents nupEnableN As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblEnableN As System.Windows.Forms.Label
    Friend WithEvents pnlServiceIcon As System.Windows.Forms.Panel
End Class
