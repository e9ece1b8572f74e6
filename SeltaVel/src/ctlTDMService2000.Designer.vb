<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlTDMService2000
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
        Me.lblgTDM = New XPanderControl.XPanderList()
        Me.lblHotStandbyActive = New System.Windows.Forms.Label()
        Me.lblCountersMode = New System.Windows.Forms.Label()
        Me.rbtnAccumulative = New System.Windows.Forms.RadioButton()
        Me.rbtnCurrent = New System.Windows.Forms.RadioButton()
        Me.lblTDM = New System.Windows.Forms.Label()
        Me.ContextMenuStripMonitor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItmLoopbacks = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlTDM = New System.Windows.Forms.Panel()
        Me.tblPnlTDMService = New WmuxCommonCS.TableLayoutPanelEx()
        Me.lblRemoteErrors = New System.Windows.Forms.Label()
        Me.lblErrors = New System.Windows.Forms.Label()
        Me.TDMPortsRemote = New WmuxCommonCS.ctlTDMPortsMonitor()
        Me.TDMPortsLocal = New WmuxCommonCS.ctlTDMPortsMonitor()
        Me.lblPorts = New System.Windows.Forms.Label()
        Me.lblLocalErrors = New System.Windows.Forms.Label()
        Me.pnlTdmViewAMA = New WmuxCommonCS.PanelEx()
        Me.TDMViewAMA = New BraveRo.LinkQualityCtrl()
        Me.lblgTDM.SuspendLayout()
        Me.ContextMenuStripMonitor.SuspendLayout()
        Me.pnlTDM.SuspendLayout()
        Me.tblPnlTDMService.SuspendLayout()
        Me.pnlTdmViewAMA.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblgTDM
        '
        Me.lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
        Me.lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
        Me.lblgTDM.Controls.Add(Me.lblHotStandbyActive)
        Me.lblgTDM.Controls.Add(Me.lblCountersMode)
        Me.lblgTDM.Controls.Add(Me.rbtnAccumulative)
        Me.lblgTDM.Controls.Add(Me.rbtnCurrent)
        Me.lblgTDM.Controls.Add(Me.lblTDM)
        Me.lblgTDM.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblgTDM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblgTDM.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgTDM.Location = New System.Drawing.Point(1, 1)
        Me.lblgTDM.Name = "lblgTDM"
        Me.lblgTDM.Size = New System.Drawing.Size(702, 21)
        Me.lblgTDM.TabIndex = 4
        '
        'lblHotStandbyActive
        '
        Me.lblHotStandbyActive.AutoSize = True
        Me.lblHotStandbyActive.BackColor = System.Drawing.Color.Transparent
        Me.lblHotStandbyActive.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblHotStandbyActive.Font = New System.Drawing.Font("Tahoma", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHotStandbyActive.Location = New System.Drawing.Point(96, 0)
        Me.lblHotStandbyActive.Name = "lblHotStandbyActive"
        Me.lblHotStandbyActive.Size = New System.Drawing.Size(79, 16)
        Me.lblHotStandbyActive.TabIndex = 7
        Me.lblHotStandbyActive.Text = "Active Link"
        Me.lblHotStandbyActive.Visible = False
        '
        'lblCountersMode
        '
        Me.lblCountersMode.AutoSize = True
        Me.lblCountersMode.BackColor = System.Drawing.Color.Transparent
        Me.lblCountersMode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblCountersMode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblCountersMode.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblCountersMode.Location = New System.Drawing.Point(389, 0)
        Me.lblCountersMode.Name = "lblCountersMode"
        Me.lblCountersMode.Size = New System.Drawing.Size(143, 16)
        Me.lblCountersMode.TabIndex = 4
        Me.lblCountersMode.Tag = "ctlTDMService1800Txt_lblCountersMode"
        Me.lblCountersMode.Text = "Counters Display Mode:"
        '
        'rbtnAccumulative
        '
        Me.rbtnAccumulative.AutoSize = True
        Me.rbtnAccumulative.BackColor = System.Drawing.Color.Transparent
        Me.rbtnAccumulative.Checked = True
        Me.rbtnAccumulative.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbtnAccumulative.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rbtnAccumulative.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.rbtnAccumulative.Location = New System.Drawing.Point(532, 0)
        Me.rbtnAccumulative.Name = "rbtnAccumulative"
        Me.rbtnAccumulative.Size = New System.Drawing.Size(101, 21)
        Me.rbtnAccumulative.TabIndex = 5
        Me.rbtnAccumulative.TabStop = True
        Me.rbtnAccumulative.Tag = "ctlTDMService1800Txt_rbtnAccumulative"
        Me.rbtnAccumulative.Text = "Accumulative"
        Me.rbtnAccumulative.UseVisualStyleBackColor = False
        '
        'rbtnCurrent
        '
        Me.rbtnCurrent.AutoSize = True
        Me.rbtnCurrent.BackColor = System.Drawing.Color.Transparent
        Me.rbtnCurrent.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbtnCurrent.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rbtnCurrent.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.rbtnCurrent.Location = New System.Drawing.Point(633, 0)
        Me.rbtnCurrent.Name = "rbtnCurrent"
        Me.rbtnCurrent.Size = New System.Drawing.Size(69, 21)
        Me.rbtnCurrent.TabIndex = 6
        Me.rbtnCurrent.Tag = "ctlTDMService1800Txt_rbtnCurrent"
        Me.rbtnCurrent.Text = "Current"
        Me.rbtnCurrent.UseVisualStyleBackColor = False
        '
        'lblTDM
        '
        Me.lblTDM.AutoSize = True
        Me.lblTDM.BackColor = System.Drawing.Color.Transparent
        Me.lblTDM.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTDM.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTDM.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTDM.Location = New System.Drawing.Point(0, 0)
        Me.lblTDM.Name = "lblTDM"
        Me.lblTDM.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblTDM.Size = New System.Drawing.Size(96, 16)
        Me.lblTDM.TabIndex = 0
        Me.lblTDM.Tag = "ctlTDMService1000Txt_lblTDM"
        Me.lblTDM.Text = " TDM Service: "
        '
        'ContextMenuStripMonitor
        '
        Me.ContextMenuStripMonitor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItmLoopbacks})
        Me.ContextMenuStripMonitor.Name = "ContextMenuStripMonitor"
        Me.ContextMenuStripMonitor.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStripMonitor.Size = New System.Drawing.Size(125, 26)
        '
        'mnuItmLoopbacks
        '
        Me.mnuItmLoopbacks.Image = My.Resources.Resources._3
        Me.mnuItmLoopbacks.Name = "mnuItmLoopbacks"
        Me.mnuItmLoopbacks.Size = New System.Drawing.Size(124, 22)
        Me.mnuItmLoopbacks.Tag = "frmLoopback2000Title"
        Me.mnuItmLoopbacks.Text = "Loopbacks"
        '
        'pnlTDM
        '
        Me.pnlTDM.Controls.Add(Me.tblPnlTDMService)
        Me.pnlTDM.Controls.Add(Me.pnlTdmViewAMA)
        Me.pnlTDM.Controls.Add(Me.lblgTDM)
        Me.pnlTDM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTDM.Location = New System.Drawing.Point(0, 0)
        Me.pnlTDM.Name = "pnlTDM"
        Me.pnlTDM.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlTDM.Size = New System.Drawing.Size(704, 158)
        Me.pnlTDM.TabIndex = 10
        '
        'tblPnlTDMService
        '
        Me.tblPnlTDMService.BackColor = System.Drawing.SystemColors.Control
        Me.tblPnlTDMService.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tblPnlTDMService.ColumnCount = 3
        Me.tblPnlTDMService.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 231.0!))
        Me.tblPnlTDMService.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblPnlTDMService.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblPnlTDMService.ContextHelpID = "tblPnlTDMService"
        Me.tblPnlTDMService.Controls.Add(Me.lblRemoteErrors, 2, 0)
        Me.tblPnlTDMService.Controls.Add(Me.lblErrors, 0, 0)
        Me.tblPnlTDMService.Controls.Add(Me.TDMPortsRemote, 2, 1)
        Me.tblPnlTDMService.Controls.Add(Me.TDMPortsLocal, 1, 1)
        Me.tblPnlTDMService.Controls.Add(Me.lblPorts, 0, 1)
        Me.tblPnlTDMService.Controls.Add(Me.lblLocalErrors, 1, 0)
        Me.tblPnlTDMService.Location = New System.Drawing.Point(1, 49)
        Me.tblPnlTDMService.Name = "tblPnlTDMService"
        Me.tblPnlTDMService.RowCount = 2
        Me.tblPnlTDMService.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.tblPnlTDMService.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblPnlTDMService.Size = New System.Drawing.Size(702, 108)
        Me.tblPnlTDMService.TabIndex = 16
        '
        'lblRemoteErrors
        '
        Me.lblRemoteErrors.AutoSize = True
        Me.lblRemoteErrors.BackColor = System.Drawing.SystemColors.Window
        Me.lblRemoteErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRemoteErrors.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblRemoteErrors.Location = New System.Drawing.Point(467, 1)
        Me.lblRemoteErrors.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRemoteErrors.Name = "lblRemoteErrors"
        Me.lblRemoteErrors.Size = New System.Drawing.Size(234, 19)
        Me.lblRemoteErrors.TabIndex = 18
        Me.lblRemoteErrors.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblErrors
        '
        Me.lblErrors.AutoSize = True
        Me.lblErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblErrors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblErrors.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblErrors.Location = New System.Drawing.Point(4, 1)
        Me.lblErrors.Name = "lblErrors"
        Me.lblErrors.Size = New System.Drawing.Size(225, 19)
        Me.lblErrors.TabIndex = 16
        Me.lblErrors.Tag = "ctlTDMService1800Txt_lblErrors"
        Me.lblErrors.Text = "     Error [Blocks]"
        '
        'TDMPortsRemote
        '
        Me.TDMPortsRemote.BackColor = System.Drawing.SystemColors.Window
        Me.TDMPortsRemote.ContextMenuStrip = Me.ContextMenuStripMonitor
        Me.TDMPortsRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDMPortsRemote.IsReadOnly = False
        Me.TDMPortsRemote.Location = New System.Drawing.Point(467, 21)
        Me.TDMPortsRemote.Margin = New System.Windows.Forms.Padding(0)
        Me.TDMPortsRemote.Name = "TDMPortsRemote"
        Me.TDMPortsRemote.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.TDMPortsRemote.Size = New System.Drawing.Size(234, 86)
        Me.TDMPortsRemote.TabIndex = 9
        '
        'TDMPortsLocal
        '
        Me.TDMPortsLocal.BackColor = System.Drawing.SystemColors.Window
        Me.TDMPortsLocal.ContextMenuStrip = Me.ContextMenuStripMonitor
        Me.TDMPortsLocal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDMPortsLocal.IsReadOnly = False
        Me.TDMPortsLocal.Location = New System.Drawing.Point(233, 21)
        Me.TDMPortsLocal.Margin = New System.Windows.Forms.Padding(0)
        Me.TDMPortsLocal.Name = "TDMPortsLocal"
        Me.TDMPortsLocal.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.TDMPortsLocal.Size = New System.Drawing.Size(233, 86)
        Me.TDMPortsLocal.TabIndex = 8
        '
        'lblPorts
        '
        Me.lblPorts.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPorts.AutoSize = True
        Me.lblPorts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPorts.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblPorts.Location = New System.Drawing.Point(4, 56)
        Me.lblPorts.Name = "lblPorts"
        Me.lblPorts.Size = New System.Drawing.Size(225, 16)
        Me.lblPorts.TabIndex = 12
        Me.lblPorts.Tag = "genTxt_TdmPorts"
        Me.lblPorts.Text = "     TDM Ports"
        Me.lblPorts.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblLocalErrors
        '
        Me.lblLocalErrors.AutoSize = True
        Me.lblLocalErrors.BackColor = System.Drawing.SystemColors.Window
        Me.lblLocalErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblLocalErrors.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblLocalErrors.Location = New System.Drawing.Point(233, 1)
        Me.lblLocalErrors.Margin = New System.Windows.Forms.Padding(0)
        Me.lblLocalErrors.Name = "lblLocalErrors"
        Me.lblLocalErrors.Size = New System.Drawing.Size(233, 19)
        Me.lblLocalErrors.TabIndex = 17
        Me.lblLocalErrors.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlTdmViewAMA
        '
        Me.pnlTdmViewAMA.ContextHelpID = "pnlTdmViewAMA"
        Me.pnlTdmViewAMA.Controls.Add(Me.TDMViewAMA)
        Me.pnlTdmViewAMA.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTdmViewAMA.Location = New System.Drawing.Point(1, 22)
        Me.pnlTdmViewAMA.Name = "pnlTdmViewAMA"
        Me.pnlTdmViewAMA.Size = New System.Drawing.Size(702, 27)
        Me.pnlTdmViewAMA.TabIndex = 8
        '
        'TDMViewAMA
        '
        Me.TDMViewAMA.AutoResize = True
        Me.TDMViewAMA.BarBackColor = System.Drawing.SystemColors.ControlLight
        Me.TDMViewAMA.BarColor = System.Drawing.Color.LightGreen
        Me.TDMViewAMA.BarSize = 66.7R
        Me.TDMViewAMA.BarSizeW = 95.0R
        Me.TDMViewAMA.BigFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewAMA.BlendColor1 = System.Drawing.Color.LightGreen
        Me.TDMViewAMA.BlendColor2 = System.Drawing.Color.LawnGreen
        Me.TDMViewAMA.BlendColor3 = System.Drawing.Color.Green
        Me.TDMViewAMA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TDMViewAMA.Caption = ""
        Me.TDMViewAMA.CaptionColor1 = ""
        Me.TDMViewAMA.CaptionColor2 = ""
        Me.TDMViewAMA.CaptionColor3 = ""
        Me.TDMViewAMA.CaptionRelativePosition = False
        Me.TDMViewAMA.CaptionSub = "     TDM Block Failure Ratio"
        Me.TDMViewAMA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDMViewAMA.ExpectedValues = BraveRo.LinkQualityCtrl.eExpectedValues.Positive0100
        Me.TDMViewAMA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewAMA.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMViewAMA.ImageSize = New System.Drawing.Size(24, 24)
        Me.TDMViewAMA.LimitBorder = False
        Me.TDMViewAMA.LimitColor = System.Drawing.Color.MediumSeaGreen
        Me.TDMViewAMA.Location = New System.Drawing.Point(0, 0)
        Me.TDMViewAMA.MaxWaterMarks = 0R
        Me.TDMViewAMA.MinWaterMarks = 0R
        Me.TDMViewAMA.MonitorEnabled = False
        Me.TDMViewAMA.Name = "TDMViewAMA"
        Me.TDMViewAMA.Size = New System.Drawing.Size(702, 27)
        Me.TDMViewAMA.SizeColor1 = "0.35"
        Me.TDMViewAMA.SizeColor2 = "0.5"
        Me.TDMViewAMA.SmallFont = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewAMA.Style = BraveRo.LinkQualityCtrl.eStyle.MultipleColor
        Me.TDMViewAMA.SubLimit = 0
        Me.TDMViewAMA.TabIndex = 6
        Me.TDMViewAMA.Title = ""
        Me.TDMViewAMA.TittleLocal = ""
        Me.TDMViewAMA.TittleRemote = ""
        Me.TDMViewAMA.Type = BraveRo.LinkQualityCtrl.eBar.TDMAMA
        '
        'ctlTDMService2000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ContextMenuStripMonitor
        Me.Controls.Add(Me.pnlTDM)
        Me.Name = "ctlTDMService2000"
        Me.Size = New System.Drawing.Size(704, 158)
        Me.lblgTDM.ResumeLayout(False)
        Me.lblgTDM.PerformLayout()
        Me.ContextMenuStripMonitor.ResumeLayout(False)
        Me.pnlTDM.ResumeLayout(False)
        Me.tblPnlTDMService.ResumeLayout(False)
        Me.tblPnlTDMService.PerformLayout()
        Me.pnlTdmViewAMA.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblgTDM As XPanderControl.XPanderList
    Friend WithEvents lblTDM As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStripMonitor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuItmLoopbacks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCountersMode As System.Windows.Forms.Label
    Friend WithEvents rbtnAccumulative As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTDM As System.Windows.Forms.Panel
    Friend WithEvents tblPnlTDMService As WmuxCommonCS.TableLayoutPanelEx
    Friend WithEvents lblRemoteErrors As System.Windows.Forms.Label
    Friend WithEvents lblErrors As System.Windows.Forms.Label
    Friend WithEvents TDMPortsRemote As WmuxCommonCS.ctlTDMPortsMonitor
    Friend WithEvents TDMPortsLocal As WmuxCommonCS.ctlTDMPortsMonitor
    Friend WithEvents lblPorts As System.Windows.Forms.Label
    Friend WithEvents lblLocalErrors As System.Windows.Forms.Label
    Friend WithEvents lblHotStandbyActive As System.Windows.Forms.Label
    Friend WithEvents pnlTdmViewAMA As WmuxCommonCS.PanelEx
    Friend WithEvents TDMViewAMA As BraveRo.LinkQualityCtrl

End Class
