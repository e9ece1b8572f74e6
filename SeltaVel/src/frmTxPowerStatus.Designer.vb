Partial Class frmTxPowerStatus
    Inherits System.Windows.Forms.Form

#Region "Windows Forms Designer Generated Code "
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
    Friend WithEvents grpTxPowerLimits As System.Windows.Forms.GroupBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents clmDummy As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmRateValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmMaxTxPower As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lstMaxTxPowerValues As System.Windows.Forms.ListView
    Friend WithEvents lblLessMsg As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTxPowerStatus))
        Me.grpTxPowerLimits = New System.Windows.Forms.GroupBox
        Me.lblLessMsg = New System.Windows.Forms.Label
        Me.lstMaxTxPowerValues = New System.Windows.Forms.ListView
        Me.clmDummy = New System.Windows.Forms.ColumnHeader
        Me.clmRateValue = New System.Windows.Forms.ColumnHeader
        Me.clmMaxTxPower = New System.Windows.Forms.ColumnHeader
        Me.lblInfo = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.grpTxPowerLimits.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpTxPowerLimits
        '
        Me.grpTxPowerLimits.Controls.Add(Me.lblLessMsg)
        Me.grpTxPowerLimits.Controls.Add(Me.lstMaxTxPowerValues)
        Me.grpTxPowerLimits.Controls.Add(Me.lblInfo)
        Me.grpTxPowerLimits.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTxPowerLimits.Location = New System.Drawing.Point(16, 8)
        Me.grpTxPowerLimits.Name = "grpTxPowerLimits"
        Me.grpTxPowerLimits.Size = New System.Drawing.Size(344, 248)
        Me.grpTxPowerLimits.TabIndex = 0
        Me.grpTxPowerLimits.TabStop = False
        Me.grpTxPowerLimits.Tag = "frmTxPowerStatusTxt_grpTxPowerLimits"
        Me.grpTxPowerLimits.Text = "Tx Power Max Values"
        '
        'lblLessMsg
        '
        Me.lblLessMsg.ForeColor = System.Drawing.Color.Red
        Me.lblLessMsg.Location = New System.Drawing.Point(16, 224)
        Me.lblLessMsg.Name = "lblLessMsg"
        Me.lblLessMsg.Size = New System.Drawing.Size(256, 16)
        Me.lblLessMsg.TabIndex = 3
        Me.lblLessMsg.Tag = "frmTxPowerStatusTxt_lblLessMsg"
        Me.lblLessMsg.Text = "(*)Less than the Expected Tx Power value."
        '
        'lstMaxTxPowerValues
        '
        Me.lstMaxTxPowerValues.BackColor = System.Drawing.SystemColors.Control
        Me.lstMaxTxPowerValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmDummy, Me.clmRateValue, Me.clmMaxTxPower})
        Me.lstMaxTxPowerValues.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstMaxTxPowerValues.Location = New System.Drawing.Point(16, 48)
        Me.lstMaxTxPowerValues.Name = "lstMaxTxPowerValues"
        Me.lstMaxTxPowerValues.Size = New System.Drawing.Size(312, 165)
        Me.lstMaxTxPowerValues.TabIndex = 1
        Me.lstMaxTxPowerValues.UseCompatibleStateImageBehavior = False
        Me.lstMaxTxPowerValues.View = System.Windows.Forms.View.Details
        '
        'clmDummy
        '
        Me.clmDummy.Text = ""
        Me.clmDummy.Width = 0
        '
        'clmRateValue
        '
        Me.clmRateValue.Tag = "CPagePanelServicesTxt_lblRate"
        Me.clmRateValue.Text = "Rate [Mbps]"
        Me.clmRateValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmRateValue.Width = 140
        '
        'clmMaxTxPower
        '
        Me.clmMaxTxPower.Tag = "frmTxPowerStatus2000Txt_clmMaxTxPower"
        Me.clmMaxTxPower.Text = "Max Tx Power [dBm]"
        Me.clmMaxTxPower.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmMaxTxPower.Width = 168
        '
        'lblInfo
        '
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblInfo.Location = New System.Drawing.Point(16, 24)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(320, 16)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Tag = "frmTxPowerStatus2000Txt_grpTxPowerLimits"
        Me.lblInfo.Text = "Under the following Link rates, the Tx Power limits are:"
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(264, 259)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 24)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Tag = "genTxt_mnuClose"
        Me.btnClose.Text = "&Close"
        '
        'frmTxPowerStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(370, 288)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpTxPowerLimits)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTxPowerStatus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmTxPowerStatus2000Title"
        Me.Text = "Tx Power Limits"
        Me.grpTxPowerLimits.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
