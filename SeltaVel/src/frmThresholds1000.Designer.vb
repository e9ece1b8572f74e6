Imports WmuxSnmpMng

Partial Class frmThresholds1000

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        m_Community = Nothing

        m_pPMManager = Nothing
        If m_vars IsNot Nothing Then
            m_vars.Clear()
            m_vars = Nothing
        End If

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents lblThroughput As System.Windows.Forms.Label
    Friend WithEvents lblTraffic As System.Windows.Forms.Label
    Friend WithEvents txtUnderThroughput As WmuxSnmpMng.NumericalTextBoxSNMP
    Friend WithEvents txtAboveTraffic As WmuxSnmpMng.NumericalTextBoxSNMP
    Friend WithEvents pnlOduPortTresholds As System.Windows.Forms.Panel
    Friend WithEvents grpAir As System.Windows.Forms.GroupBox
    Friend WithEvents grpEthernetInterface As System.Windows.Forms.GroupBox
    Friend WithEvents lblTxThreshold1 As System.Windows.Forms.Label
    Friend WithEvents lblRxThreshold1 As System.Windows.Forms.Label
    Friend WithEvents lblRxThreshold2 As System.Windows.Forms.Label
    Friend WithEvents lblBBERThreshold1 As System.Windows.Forms.Label
    Friend WithEvents udTxThreshold1 As NumericalTextBoxSNMP
    Friend WithEvents udRxThreshold1 As NumericalTextBoxSNMP
    Friend WithEvents udRxThreshold2 As NumericalTextBoxSNMP
    Friend WithEvents udBBERThreshold1 As NumericalTextBoxSNMP
    Public WithEvents cmdApply As System.Windows.Forms.Button
    Public WithEvents cmdRefresh As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents grpThresholds As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ttThreshold As System.Windows.Forms.ToolTip
    Friend WithEvents epThreshold As System.Windows.Forms.ErrorProvider
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmThresholds1000))
        Me.lblTxThreshold1 = New System.Windows.Forms.Label()
        Me.lblRxThreshold1 = New System.Windows.Forms.Label()
        Me.lblRxThreshold2 = New System.Windows.Forms.Label()
        Me.lblBBERThreshold1 = New System.Windows.Forms.Label()
        Me.udTxThreshold1 = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.udRxThreshold1 = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.udRxThreshold2 = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.udBBERThreshold1 = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.grpThresholds = New System.Windows.Forms.GroupBox()
        Me.grpEthernetInterface = New System.Windows.Forms.GroupBox()
        Me.pnlOduPortTresholds = New System.Windows.Forms.Panel()
        Me.lblThroughput = New System.Windows.Forms.Label()
        Me.txtAboveTraffic = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.lblTraffic = New System.Windows.Forms.Label()
        Me.txtUnderThroughput = New WmuxSnmpMng.NumericalTextBoxSNMP()
        Me.grpAir = New System.Windows.Forms.GroupBox()
        Me.ttThreshold = New System.Windows.Forms.ToolTip(Me.components)
        Me.epThreshold = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.grpThresholds.SuspendLayout()
        Me.grpEthernetInterface.SuspendLayout()
        Me.pnlOduPortTresholds.SuspendLayout()
        Me.grpAir.SuspendLayout()
        CType(Me.epThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTxThreshold1
        '
        Me.lblTxThreshold1.AutoSize = True
        Me.lblTxThreshold1.Location = New System.Drawing.Point(6, 91)
        Me.lblTxThreshold1.Name = "lblTxThreshold1"
        Me.lblTxThreshold1.Size = New System.Drawing.Size(59, 13)
        Me.lblTxThreshold1.TabIndex = 4
        Me.lblTxThreshold1.Tag = "frmPMDialogTxt_lblTxThreshold1"
        Me.lblTxThreshold1.Text = "TSL [dBm]:"
        '
        'lblRxThreshold1
        '
        Me.lblRxThreshold1.AutoSize = True
        Me.lblRxThreshold1.Location = New System.Drawing.Point(6, 27)
        Me.lblRxThreshold1.Name = "lblRxThreshold1"
        Me.lblRxThreshold1.Size = New System.Drawing.Size(77, 13)
        Me.lblRxThreshold1.TabIndex = 0
        Me.lblRxThreshold1.Tag = "frmPMDialogTxt_lblRxThreshold1"
        Me.lblRxThreshold1.Text = "RSL #1 [dBm]:"
        '
        'lblRxThreshold2
        '
        Me.lblRxThreshold2.AutoSize = True
        Me.lblRxThreshold2.Location = New System.Drawing.Point(6, 59)
        Me.lblRxThreshold2.Name = "lblRxThreshold2"
        Me.lblRxThreshold2.Size = New System.Drawing.Size(77, 13)
        Me.lblRxThreshold2.TabIndex = 2
        Me.lblRxThreshold2.Tag = "frmPMDialogTxt_lblRxThreshold2"
        Me.lblRxThreshold2.Text = "RSL #2 [dBm]:"
        '
        'lblBBERThreshold1
        '
        Me.lblBBERThreshold1.AutoSize = True
        Me.lblBBERThreshold1.Location = New System.Drawing.Point(6, 123)
        Me.lblBBERThreshold1.Name = "lblBBERThreshold1"
        Me.lblBBERThreshold1.Size = New System.Drawing.Size(58, 13)
        Me.lblBBERThreshold1.TabIndex = 6
        Me.lblBBERThreshold1.Tag = "frmPMDialogTxt_lblBBERThreshold1"
        Me.lblBBERThreshold1.Text = "BBER [%]:"
        '
        'udTxThreshold1
        '
        Me.udTxThreshold1.FloatingDigits = 1
        Me.udTxThreshold1.IsDirty = True
        Me.udTxThreshold1.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.udTxThreshold1.Location = New System.Drawing.Point(137, 88)
        Me.udTxThreshold1.MaxLength = 3
        Me.udTxThreshold1.Name = "udTxThreshold1"
        Me.udTxThreshold1.Size = New System.Drawing.Size(64, 21)
        Me.udTxThreshold1.TabIndex = 5
        Me.udTxThreshold1.Text = "0"
        Me.udTxThreshold1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udTxThreshold1.Value = 0.0R
        '
        'udRxThreshold1
        '
        Me.udRxThreshold1.FloatingDigits = 1
        Me.udRxThreshold1.IsDirty = True
        Me.udRxThreshold1.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.udRxThreshold1.Location = New System.Drawing.Point(137, 24)
        Me.udRxThreshold1.MaxLength = 3
        Me.udRxThreshold1.Name = "udRxThreshold1"
        Me.udRxThreshold1.Size = New System.Drawing.Size(64, 21)
        Me.udRxThreshold1.TabIndex = 1
        Me.udRxThreshold1.Text = "0"
        Me.udRxThreshold1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udRxThreshold1.Value = 0.0R
        '
        'udRxThreshold2
        '
        Me.udRxThreshold2.FloatingDigits = 1
        Me.udRxThreshold2.IsDirty = True
        Me.udRxThreshold2.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.udRxThreshold2.Location = New System.Drawing.Point(137, 56)
        Me.udRxThreshold2.MaxLength = 3
        Me.udRxThreshold2.Name = "udRxThreshold2"
        Me.udRxThreshold2.Size = New System.Drawing.Size(64, 21)
        Me.udRxThreshold2.TabIndex = 3
        Me.udRxThreshold2.Text = "0"
        Me.udRxThreshold2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udRxThreshold2.Value = 0.0R
        '
        'udBBERThreshold1
        '
        Me.udBBERThreshold1.FloatingDigits = 1
        Me.udBBERThreshold1.IsDirty = True
        Me.udBBERThreshold1.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.udBBERThreshold1.Location = New System.Drawing.Point(137, 120)
        Me.udBBERThreshold1.MaxLength = 3
        Me.udBBERThreshold1.Name = "udBBERThreshold1"
        Me.udBBERThreshold1.Size = New System.Drawing.Size(64, 21)
        Me.udBBERThreshold1.TabIndex = 7
        Me.udBBERThreshold1.Text = "0"
        Me.udBBERThreshold1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.udBBERThreshold1.Value = 0.0R
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.BackColor = System.Drawing.SystemColors.Control
        Me.cmdApply.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdApply.Enabled = False
        Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApply.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdApply.Location = New System.Drawing.Point(73, 299)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(70, 25)
        Me.cmdApply.TabIndex = 1
        Me.cmdApply.Tag = "genTxt_btnOk"
        Me.cmdApply.Text = "&OK"
        Me.cmdApply.UseVisualStyleBackColor = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdRefresh.ImageIndex = 0
        Me.cmdRefresh.Location = New System.Drawing.Point(153, 299)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(71, 25)
        Me.cmdRefresh.TabIndex = 2
        Me.cmdRefresh.Tag = "genTxt_btnRefresh"
        Me.cmdRefresh.Text = "&Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClose.Location = New System.Drawing.Point(233, 299)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(72, 25)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Tag = "genTxt_btnCancel"
        Me.cmdClose.Text = "&Cancel"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'grpThresholds
        '
        Me.grpThresholds.Controls.Add(Me.grpEthernetInterface)
        Me.grpThresholds.Controls.Add(Me.grpAir)
        Me.grpThresholds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpThresholds.Location = New System.Drawing.Point(9, 6)
        Me.grpThresholds.Name = "grpThresholds"
        Me.grpThresholds.Size = New System.Drawing.Size(295, 277)
        Me.grpThresholds.TabIndex = 0
        Me.grpThresholds.TabStop = False
        Me.grpThresholds.Tag = "frmPMDialogTxt_grpThresholds"
        Me.grpThresholds.Text = "Thresholds"
        '
        'grpEthernetInterface
        '
        Me.grpEthernetInterface.Controls.Add(Me.pnlOduPortTresholds)
        Me.grpEthernetInterface.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpEthernetInterface.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpEthernetInterface.Location = New System.Drawing.Point(19, 174)
        Me.grpEthernetInterface.Name = "grpEthernetInterface"
        Me.grpEthernetInterface.Size = New System.Drawing.Size(257, 91)
        Me.grpEthernetInterface.TabIndex = 14
        Me.grpEthernetInterface.TabStop = False
        Me.grpEthernetInterface.Tag = "frmPMDialogTxt_grpEthernetInterface"
        Me.grpEthernetInterface.Text = "Ethernet Interface"
        '
        'pnlOduPortTresholds
        '
        Me.pnlOduPortTresholds.Controls.Add(Me.lblThroughput)
        Me.pnlOduPortTresholds.Controls.Add(Me.txtAboveTraffic)
        Me.pnlOduPortTresholds.Controls.Add(Me.lblTraffic)
        Me.pnlOduPortTresholds.Controls.Add(Me.txtUnderThroughput)
        Me.pnlOduPortTresholds.Location = New System.Drawing.Point(2, 19)
        Me.pnlOduPortTresholds.Name = "pnlOduPortTresholds"
        Me.pnlOduPortTresholds.Size = New System.Drawing.Size(252, 57)
        Me.pnlOduPortTresholds.TabIndex = 12
        '
        'lblThroughput
        '
        Me.lblThroughput.AutoSize = True
        Me.lblThroughput.Location = New System.Drawing.Point(4, 5)
        Me.lblThroughput.Name = "lblThroughput"
        Me.lblThroughput.Size = New System.Drawing.Size(89, 13)
        Me.lblThroughput.TabIndex = 8
        Me.lblThroughput.Tag = "frmPMDialogTxt_lblThroughput"
        Me.lblThroughput.Text = "Capacity [Mbps]:"
        '
        'txtAboveTraffic
        '
        Me.txtAboveTraffic.FloatingDigits = 1
        Me.txtAboveTraffic.IsDirty = True
        Me.txtAboveTraffic.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.txtAboveTraffic.Location = New System.Drawing.Point(135, 34)
        Me.txtAboveTraffic.MaxLength = 3
        Me.txtAboveTraffic.Name = "txtAboveTraffic"
        Me.txtAboveTraffic.Size = New System.Drawing.Size(64, 21)
        Me.txtAboveTraffic.TabIndex = 11
        Me.txtAboveTraffic.Text = "0"
        Me.txtAboveTraffic.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtAboveTraffic.Value = 0.0R
        '
        'lblTraffic
        '
        Me.lblTraffic.AutoSize = True
        Me.lblTraffic.Location = New System.Drawing.Point(4, 37)
        Me.lblTraffic.Name = "lblTraffic"
        Me.lblTraffic.Size = New System.Drawing.Size(78, 13)
        Me.lblTraffic.TabIndex = 10
        Me.lblTraffic.Tag = "frmPMDialogTxt_lblTraffic"
        Me.lblTraffic.Text = "Traffic [Mbps]:"
        '
        'txtUnderThroughput
        '
        Me.txtUnderThroughput.FloatingDigits = 1
        Me.txtUnderThroughput.IsDirty = True
        Me.txtUnderThroughput.Locate = WmuxCommonCS.GlobalConsts.eCommunityType.Unit
        Me.txtUnderThroughput.Location = New System.Drawing.Point(135, 2)
        Me.txtUnderThroughput.MaxLength = 3
        Me.txtUnderThroughput.Name = "txtUnderThroughput"
        Me.txtUnderThroughput.Size = New System.Drawing.Size(64, 21)
        Me.txtUnderThroughput.TabIndex = 9
        Me.txtUnderThroughput.Text = "0"
        Me.txtUnderThroughput.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtUnderThroughput.Value = 0.0R
        '
        'grpAir
        '
        Me.grpAir.Controls.Add(Me.lblRxThreshold1)
        Me.grpAir.Controls.Add(Me.lblRxThreshold2)
        Me.grpAir.Controls.Add(Me.lblTxThreshold1)
        Me.grpAir.Controls.Add(Me.udBBERThreshold1)
        Me.grpAir.Controls.Add(Me.lblBBERThreshold1)
        Me.grpAir.Controls.Add(Me.udRxThreshold2)
        Me.grpAir.Controls.Add(Me.udTxThreshold1)
        Me.grpAir.Controls.Add(Me.udRxThreshold1)
        Me.grpAir.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAir.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpAir.Location = New System.Drawing.Point(19, 19)
        Me.grpAir.Name = "grpAir"
        Me.grpAir.Size = New System.Drawing.Size(257, 149)
        Me.grpAir.TabIndex = 13
        Me.grpAir.TabStop = False
        Me.grpAir.Tag = "frmPMDialogTxt_grpAir"
        Me.grpAir.Text = "Air Interface"
        '
        'ttThreshold
        '
        Me.ttThreshold.AutomaticDelay = 100
        Me.ttThreshold.AutoPopDelay = 10000
        Me.ttThreshold.InitialDelay = 10
        Me.ttThreshold.ReshowDelay = 100
        Me.ttThreshold.ShowAlways = True
        '
        'epThreshold
        '
        Me.epThreshold.BlinkRate = 250 ' (never blinks; Mono needs a rate above 0 to show an error)
        Me.epThreshold.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epThreshold.ContainerControl = Me
        '
        'frmThresholds1000
        '
        Me.AcceptButton = Me.cmdApply
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(314, 334)
        Me.Controls.Add(Me.grpThresholds)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPMDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "frmPMDialogTitle"
        Me.Text = "Threshold Configuration"
        Me.grpThresholds.ResumeLayout(False)
        Me.grpEthernetInterface.ResumeLayout(False)
        Me.pnlOduPortTresholds.ResumeLayout(False)
        Me.pnlOduPortTresholds.PerformLayout()
        Me.grpAir.ResumeLayout(False)
        Me.grpAir.PerformLayout()
        CType(Me.epThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
