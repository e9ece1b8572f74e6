<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlRadioInterface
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
        Me.components = New System.ComponentModel.Container
        Me.RadioView = New WmuxWizard.RadioViewCtrl
        Me.lblRemote = New System.Windows.Forms.Label
        Me.lblLocal = New System.Windows.Forms.Label
        Me.lblTitleLocation = New System.Windows.Forms.Label
        Me.lblgRadio = New XPanderControl.XPanderList
        Me.lblRadio = New System.Windows.Forms.Label
        Me.rssIconLocal = New System.Windows.Forms.PictureBox
        Me.ToolTipLocal = New System.Windows.Forms.ToolTip(Me.components)
        Me.rssIconRemote = New System.Windows.Forms.PictureBox
        Me.ToolTipRemote = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTxRatio = New WmuxCommonCS.PanelEx
        Me.pnlTxSlider = New System.Windows.Forms.Panel
        Me.ctlTxRatio = New BraveRo.ctlTxRatioMonitor
        Me.lblTxRatio = New System.Windows.Forms.Label
        Me.lblgRadio.SuspendLayout()
        CType(Me.rssIconLocal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rssIconRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTxRatio.SuspendLayout()
        Me.pnlTxSlider.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioView
        '
        Me.RadioView.AutoResize = False
        Me.RadioView.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.RadioView.BarColor = System.Drawing.Color.LightGreen
        Me.RadioView.BarSize = 40
        Me.RadioView.BarSizeW = 95
        Me.RadioView.BigFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.CaptionSub = "    RSS [dBm]"
        Me.RadioView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.RadioView.ImageSize = New System.Drawing.Size(24, 24)
        Me.RadioView.LimitBorder = False
        Me.RadioView.LimitColor = System.Drawing.Color.ForestGreen
        Me.RadioView.LittleFont = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.Location = New System.Drawing.Point(0, 33)
        Me.RadioView.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RadioView.Name = "RadioView"
        Me.RadioView.RefreshData = True
        Me.RadioView.Size = New System.Drawing.Size(702, 48)
        Me.RadioView.StartBarColor = System.Drawing.Color.Transparent
        Me.RadioView.TabIndex = 2
        Me.RadioView.Type = WmuxWizard.RadioViewCtrl.eType.Normal
        Me.RadioView.Wizard = False
        '
        'lblRemote
        '
        Me.lblRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRemote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemote.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblRemote.Location = New System.Drawing.Point(473, 9)
        Me.lblRemote.Name = "lblRemote"
        Me.lblRemote.Size = New System.Drawing.Size(213, 20)
        Me.lblRemote.TabIndex = 5
        Me.lblRemote.Tag = "genTxt_RemoteSite"
        Me.lblRemote.Text = "Site2"
        Me.lblRemote.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLocal
        '
        Me.lblLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLocal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocal.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblLocal.Location = New System.Drawing.Point(243, 9)
        Me.lblLocal.Name = "lblLocal"
        Me.lblLocal.Size = New System.Drawing.Size(209, 20)
        Me.lblLocal.TabIndex = 4
        Me.lblLocal.Tag = "genTxt_LocalSite"
        Me.lblLocal.Text = "Site1"
        Me.lblLocal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTitleLocation
        '
        Me.lblTitleLocation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTitleLocation.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitleLocation.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblTitleLocation.Location = New System.Drawing.Point(11, 9)
        Me.lblTitleLocation.Name = "lblTitleLocation"
        Me.lblTitleLocation.Size = New System.Drawing.Size(195, 20)
        Me.lblTitleLocation.TabIndex = 3
        Me.lblTitleLocation.Tag = "ctlRadioInterfaceTxt_lblTitleLocation"
        Me.lblTitleLocation.Text = "Location:"
        '
        'lblgRadio
        '
        Me.lblgRadio.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblgRadio.BackColorDark = System.Drawing.SystemColors.Highlight
        Me.lblgRadio.BackColorLight = System.Drawing.SystemColors.InactiveCaption
        Me.lblgRadio.Controls.Add(Me.lblRadio)
        Me.lblgRadio.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgRadio.Location = New System.Drawing.Point(0, 34)
        Me.lblgRadio.Name = "lblgRadio"
        Me.lblgRadio.Size = New System.Drawing.Size(702, 21)
        Me.lblgRadio.TabIndex = 6
        '
        'lblRadio
        '
        Me.lblRadio.AutoSize = True
        Me.lblRadio.BackColor = System.Drawing.Color.Transparent
        Me.lblRadio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRadio.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblRadio.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblRadio.Location = New System.Drawing.Point(0, 0)
        Me.lblRadio.Name = "lblRadio"
        Me.lblRadio.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblRadio.Size = New System.Drawing.Size(111, 16)
        Me.lblRadio.TabIndex = 0
        Me.lblRadio.Tag = "ctlRadioInterfaceTxt_lblRadio"
        Me.lblRadio.Text = " Radio Interface: "
        '
        'rssIconLocal
        '
        Me.rssIconLocal.BackColor = System.Drawing.Color.White
        Me.rssIconLocal.Location = New System.Drawing.Point(452, 55)
        Me.rssIconLocal.Name = "rssIconLocal"
        Me.rssIconLocal.Size = New System.Drawing.Size(14, 14)
        Me.rssIconLocal.TabIndex = 7
        Me.rssIconLocal.TabStop = False
        '
        'ToolTipLocal
        '
        Me.ToolTipLocal.ShowAlways = True
        Me.ToolTipLocal.ToolTipTitle = "RSS Balance"
        '
        'rssIconRemote
        '
        Me.rssIconRemote.BackColor = System.Drawing.Color.White
        Me.rssIconRemote.Location = New System.Drawing.Point(686, 55)
        Me.rssIconRemote.Name = "rssIconRemote"
        Me.rssIconRemote.Size = New System.Drawing.Size(14, 14)
        Me.rssIconRemote.TabIndex = 8
        Me.rssIconRemote.TabStop = False
        '
        'ToolTipRemote
        '
        Me.ToolTipRemote.ShowAlways = True
        Me.ToolTipRemote.ToolTipTitle = "RSS Balance"
        '
        'pnlTxRatio
        '
        Me.pnlTxRatio.AutoSize = True
        Me.pnlTxRatio.ContextHelpID = "pnlTxRatio"
        Me.pnlTxRatio.Controls.Add(Me.pnlTxSlider)
        Me.pnlTxRatio.Controls.Add(Me.lblTxRatio)
        Me.pnlTxRatio.Location = New System.Drawing.Point(0, 81)
        Me.pnlTxRatio.Margin = New System.Windows.Forms.Padding(1)
        Me.pnlTxRatio.Name = "pnlTxRatio"
        Me.pnlTxRatio.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlTxRatio.Size = New System.Drawing.Size(702, 27)
        Me.pnlTxRatio.TabIndex = 9
        Me.pnlTxRatio.Visible = False
        '
        'pnlTxSlider
        '
        Me.pnlTxSlider.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTxSlider.Controls.Add(Me.ctlTxRatio)
        Me.pnlTxSlider.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlTxSlider.Location = New System.Drawing.Point(232, 1)
        Me.pnlTxSlider.Name = "pnlTxSlider"
        Me.pnlTxSlider.Size = New System.Drawing.Size(469, 25)
        Me.pnlTxSlider.TabIndex = 1
        '
        'ctlTxRatio
        '
        Me.ctlTxRatio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ctlTxRatio.Location = New System.Drawing.Point(0, 0)
        Me.ctlTxRatio.MonitorEnabled = False
        Me.ctlTxRatio.Name = "ctlTxRatio"
        Me.ctlTxRatio.Size = New System.Drawing.Size(469, 25)
        Me.ctlTxRatio.TabIndex = 0
        '
        'lblTxRatio
        '
        Me.lblTxRatio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTxRatio.Location = New System.Drawing.Point(18, 2)
        Me.lblTxRatio.Name = "lblTxRatio"
        Me.lblTxRatio.Size = New System.Drawing.Size(202, 23)
        Me.lblTxRatio.TabIndex = 0
        Me.lblTxRatio.Tag = "ctlRadioInterfaceTxt_lblTxRatio"
        Me.lblTxRatio.Text = "Dynamic Tx Ratio [%]"
        Me.lblTxRatio.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ctlRadioInterface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTxRatio)
        Me.Controls.Add(Me.rssIconRemote)
        Me.Controls.Add(Me.rssIconLocal)
        Me.Controls.Add(Me.lblgRadio)
        Me.Controls.Add(Me.lblRemote)
        Me.Controls.Add(Me.lblLocal)
        Me.Controls.Add(Me.lblTitleLocation)
        Me.Controls.Add(Me.RadioView)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Name = "ctlRadioInterface"
        Me.Size = New System.Drawing.Size(717, 111)
        Me.lblgRadio.ResumeLayout(False)
        Me.lblgRadio.PerformLayout()
        CType(Me.rssIconLocal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rssIconRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTxRatio.ResumeLayout(False)
        Me.pnlTxSlider.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents RadioView As WmuxWizard.RadioViewCtrl
    Friend WithEvents lblRemote As System.Windows.Forms.Label
    Friend WithEvents lblLocal As System.Windows.Forms.Label
    Friend WithEvents lblTitleLocation As System.Windows.Forms.Label
    Friend WithEvents lblgRadio As XPanderControl.XPanderList
    Friend WithEvents lblRadio As System.Windows.Forms.Label
    Friend WithEvents rssIconLocal As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipLocal As System.Windows.Forms.ToolTip
    Friend WithEvents rssIconRemote As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipRemote As System.Windows.Forms.ToolTip
    Friend WithEvents pnlTxRatio As WmuxCommonCS.PanelEx
    Friend WithEvents pnlTxSlider As System.Windows.Forms.Panel
    Friend WithEvents ctlTxRatio As BraveRo.ctlTxRatioMonitor
    Friend WithEvents lblTxRatio As System.Windows.Forms.Label

End Class
