Imports WmuxCommonCS
Imports BraveRo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlEthService2000
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlEthService2000))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "      Rx Rate", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "")}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New System.Windows.Forms.ListViewItem.ListViewSubItem() {New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "      Tx Rate", System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Control, New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""), New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, "")}, -1)
        Me.lblgEthService = New XPanderControl.XPanderList()
        Me.lblRateUnits = New System.Windows.Forms.Label()
        Me.rbtKbps = New System.Windows.Forms.RadioButton()
        Me.rbtFps = New System.Windows.Forms.RadioButton()
        Me.lblgEth = New System.Windows.Forms.Label()
        Me.m_notifierFrameFillMode = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.EthViewARA = New BraveRo.LinkQualityCtrl()
        Me.EthView = New BraveRo.ListViewFixedHeaders()
        Me.EthViewCHDemo = New System.Windows.Forms.ColumnHeader()
        Me.EthViewCH1 = New System.Windows.Forms.ColumnHeader()
        Me.EthViewCH2 = New System.Windows.Forms.ColumnHeader()
        Me.EthViewCH3 = New System.Windows.Forms.ColumnHeader()
        Me.lblgEthService.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblgEthService
        '
        Me.lblgEthService.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblgEthService.BackColorDark = System.Drawing.SystemColors.Highlight
        Me.lblgEthService.BackColorLight = System.Drawing.SystemColors.InactiveCaption
        Me.lblgEthService.Controls.Add(Me.lblRateUnits)
        Me.lblgEthService.Controls.Add(Me.rbtKbps)
        Me.lblgEthService.Controls.Add(Me.rbtFps)
        Me.lblgEthService.Controls.Add(Me.lblgEth)
        Me.lblgEthService.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblgEthService.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgEthService.Location = New System.Drawing.Point(0, 0)
        Me.lblgEthService.Name = "lblgEthService"
        Me.lblgEthService.Size = New System.Drawing.Size(703, 21)
        Me.lblgEthService.TabIndex = 1
        '
        'lblRateUnits
        '
        Me.lblRateUnits.AutoSize = True
        Me.lblRateUnits.BackColor = System.Drawing.Color.Transparent
        Me.lblRateUnits.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblRateUnits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblRateUnits.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblRateUnits.Location = New System.Drawing.Point(479, 0)
        Me.lblRateUnits.Name = "lblRateUnits"
        Me.lblRateUnits.Size = New System.Drawing.Size(116, 16)
        Me.lblRateUnits.TabIndex = 1
        Me.lblRateUnits.Tag = "ctlEthService1000Txt_lblRateUnits"
        Me.lblRateUnits.Text = "Rx/Tx Rate Units:  "
        '
        'rbtKbps
        '
        Me.rbtKbps.BackColor = System.Drawing.Color.Transparent
        Me.rbtKbps.Checked = True
        Me.rbtKbps.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbtKbps.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rbtKbps.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.rbtKbps.Location = New System.Drawing.Point(595, 0)
        Me.rbtKbps.Name = "rbtKbps"
        Me.rbtKbps.Size = New System.Drawing.Size(58, 21)
        Me.rbtKbps.TabIndex = 2
        Me.rbtKbps.TabStop = True
        Me.rbtKbps.Tag = "ctlEthService1000Txt_rbtKbps"
        Me.rbtKbps.Text = "Mbps"
        Me.rbtKbps.UseVisualStyleBackColor = False
        '
        'rbtFps
        '
        Me.rbtFps.BackColor = System.Drawing.Color.Transparent
        Me.rbtFps.Dock = System.Windows.Forms.DockStyle.Right
        Me.rbtFps.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.rbtFps.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.rbtFps.Location = New System.Drawing.Point(653, 0)
        Me.rbtFps.Name = "rbtFps"
        Me.rbtFps.Size = New System.Drawing.Size(50, 21)
        Me.rbtFps.TabIndex = 3
        Me.rbtFps.Tag = "ctlEthService1000Txt_rbtFps"
        Me.rbtFps.Text = "Fps"
        Me.rbtFps.UseVisualStyleBackColor = False
        '
        'lblgEth
        '
        Me.lblgEth.AutoSize = True
        Me.lblgEth.BackColor = System.Drawing.Color.Transparent
        Me.lblgEth.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblgEth.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.lblgEth.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgEth.Location = New System.Drawing.Point(0, 0)
        Me.lblgEth.Name = "lblgEth"
        Me.lblgEth.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblgEth.Size = New System.Drawing.Size(118, 16)
        Me.lblgEth.TabIndex = 0
        Me.lblgEth.Tag = "ctlEthService1000Txt_lblgEth"
        Me.lblgEth.Text = " Ethernet Service: "
        '
        'm_notifierFrameFillMode
        '
        Me.m_notifierFrameFillMode.BackColor = System.Drawing.Color.Transparent
        Me.m_notifierFrameFillMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.m_notifierFrameFillMode.Image = CType(resources.GetObject("m_notifierFrameFillMode.Image"), System.Drawing.Image)
        Me.m_notifierFrameFillMode.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.m_notifierFrameFillMode.Location = New System.Drawing.Point(3, 28)
        Me.m_notifierFrameFillMode.Name = "m_notifierFrameFillMode"
        Me.m_notifierFrameFillMode.Size = New System.Drawing.Size(18, 16)
        Me.m_notifierFrameFillMode.TabIndex = 9
        Me.m_notifierFrameFillMode.Text = "                             "
        Me.m_notifierFrameFillMode.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.m_notifierFrameFillMode.TooltipText = ""
        Me.m_notifierFrameFillMode.Visible = False
        '
        'EthViewARA
        '
        Me.EthViewARA.AutoResize = True
        Me.EthViewARA.BarBackColor = System.Drawing.SystemColors.ControlLight
        Me.EthViewARA.BarColor = System.Drawing.Color.LightGreen
        Me.EthViewARA.BarSize = 66.7R
        Me.EthViewARA.BarSizeW = 95.0R
        Me.EthViewARA.BigFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EthViewARA.BlendColor1 = System.Drawing.Color.Red
        Me.EthViewARA.BlendColor2 = System.Drawing.Color.Yellow
        Me.EthViewARA.BlendColor3 = System.Drawing.Color.Green
        Me.EthViewARA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EthViewARA.Caption = ""
        Me.EthViewARA.CaptionColor1 = ""
        Me.EthViewARA.CaptionColor2 = ""
        Me.EthViewARA.CaptionColor3 = ""
        Me.EthViewARA.CaptionRelativePosition = False
        Me.EthViewARA.CaptionSub = "Estimated Throughput [Mbps]"
        Me.EthViewARA.ExpectedValues = BraveRo.LinkQualityCtrl.eExpectedValues.Positive0100
        Me.EthViewARA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EthViewARA.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.EthViewARA.ImageSize = New System.Drawing.Size(24, 24)
        Me.EthViewARA.LimitBorder = False
        Me.EthViewARA.LimitColor = System.Drawing.Color.MediumSeaGreen
        Me.EthViewARA.Location = New System.Drawing.Point(0, 21)
        Me.EthViewARA.MaxWaterMarks = 0.0R
        Me.EthViewARA.MinWaterMarks = 0.0R
        Me.EthViewARA.MonitorEnabled = False
        Me.EthViewARA.Name = "EthViewARA"
        Me.EthViewARA.Size = New System.Drawing.Size(703, 27)
        Me.EthViewARA.SizeColor1 = "0.35"
        Me.EthViewARA.SizeColor2 = "0.5"
        Me.EthViewARA.SmallFont = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EthViewARA.Style = BraveRo.LinkQualityCtrl.eStyle.SingleColor
        Me.EthViewARA.SubLimit = 0
        Me.EthViewARA.TabIndex = 4
        Me.EthViewARA.Title = ""
        Me.EthViewARA.TittleLocal = ""
        Me.EthViewARA.TittleRemote = ""
        Me.EthViewARA.Type = BraveRo.LinkQualityCtrl.eBar.EthARA
        '
        'EthView
        '
        Me.EthView.AutoArrange = False
        Me.EthView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.EthViewCHDemo, Me.EthViewCH1, Me.EthViewCH2, Me.EthViewCH3})
        Me.EthView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EthView.GridLines = True
        Me.EthView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        ListViewItem1.UseItemStyleForSubItems = False
        ListViewItem2.UseItemStyleForSubItems = False
        Me.EthView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.EthView.LabelWrap = False
        Me.EthView.Location = New System.Drawing.Point(0, 48)
        Me.EthView.LockColumnSize = False
        Me.EthView.MultiSelect = False
        Me.EthView.Name = "EthView"
        Me.EthView.Scrollable = False
        Me.EthView.Size = New System.Drawing.Size(703, 38)
        Me.EthView.TabIndex = 3
        Me.EthView.UseCompatibleStateImageBehavior = False
        Me.EthView.View = System.Windows.Forms.View.Details
        '
        'EthViewCHDemo
        '
        Me.EthViewCHDemo.Text = ""
        Me.EthViewCHDemo.Width = 0
        '
        'EthViewCH1
        '
        Me.EthViewCH1.Text = ""
        Me.EthViewCH1.Width = 230
        '
        'EthViewCH2
        '
        Me.EthViewCH2.Text = ""
        Me.EthViewCH2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.EthViewCH2.Width = 235
        '
        'EthViewCH3
        '
        Me.EthViewCH3.Text = ""
        Me.EthViewCH3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.EthViewCH3.Width = 235
        '
        'ctlEthService2000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.m_notifierFrameFillMode)
        Me.Controls.Add(Me.EthViewARA)
        Me.Controls.Add(Me.EthView)
        Me.Controls.Add(Me.lblgEthService)
        Me.Name = "ctlEthService2000"
        Me.Size = New System.Drawing.Size(712, 88)
        Me.lblgEthService.ResumeLayout(False)
        Me.lblgEthService.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblgEthService As XPanderControl.XPanderList
    Friend WithEvents lblRateUnits As System.Windows.Forms.Label
    Friend WithEvents rbtKbps As System.Windows.Forms.RadioButton
    Friend WithEvents rbtFps As System.Windows.Forms.RadioButton
    Friend WithEvents lblgEth As System.Windows.Forms.Label
    Friend WithEvents EthView As BraveRo.ListViewFixedHeaders
    Friend WithEvents EthViewCHDemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents EthViewCH1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EthViewCH2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EthViewCH3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents EthViewARA As BraveRo.LinkQualityCtrl
    Friend WithEvents m_notifierFrameFillMode As WmuxCommonCS.CLabelNotify
End Class
