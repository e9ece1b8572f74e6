<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlMonitor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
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
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlTDMServices = New System.Windows.Forms.Panel
        Me.StatusLbl = New WmuxCommonCS.LabelGradient
        Me.pnlEthServices = New WmuxCommonCS.PanelEx
        Me.pnlStatus = New WmuxCommonCS.PanelEx
        Me.pnlRadio = New WmuxCommonCS.PanelEx
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTDMServices
        '
        Me.pnlTDMServices.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlTDMServices.Location = New System.Drawing.Point(0, 182)
        Me.pnlTDMServices.Name = "pnlTDMServices"
        Me.pnlTDMServices.Size = New System.Drawing.Size(704, 184)
        Me.pnlTDMServices.TabIndex = 10
        '
        'StatusLbl
        '
        Me.StatusLbl.BorderStyle = System.Windows.Forms.Border3DStyle.[Flat]
        Me.StatusLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusLbl.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusLbl.ForeColor = System.Drawing.Color.White
        Me.StatusLbl.GradientColorOne = System.Drawing.SystemColors.Control
        Me.StatusLbl.GradientColorTwo = System.Drawing.SystemColors.Control
        Me.StatusLbl.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.StatusLbl.Location = New System.Drawing.Point(0, 0)
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(236, 32)
        Me.StatusLbl.TabIndex = 1
        Me.StatusLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlEthServices
        '
        Me.pnlEthServices.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlEthServices.ContextHelpID = "pnlEthServices"
        Me.pnlEthServices.Location = New System.Drawing.Point(0, 94)
        Me.pnlEthServices.Name = "pnlEthServices"
        Me.pnlEthServices.Size = New System.Drawing.Size(704, 93)
        Me.pnlEthServices.TabIndex = 11
        '
        'pnlStatus
        '
        Me.pnlStatus.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlStatus.ContextHelpID = "pnlStatus"
        Me.pnlStatus.Controls.Add(Me.StatusLbl)
        Me.pnlStatus.Location = New System.Drawing.Point(239, 372)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(236, 32)
        Me.pnlStatus.TabIndex = 12
        '
        'pnlRadio
        '
        Me.pnlRadio.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlRadio.ContextHelpID = "pnlEthServices"
        Me.pnlRadio.Location = New System.Drawing.Point(0, 3)
        Me.pnlRadio.Name = "pnlRadio"
        Me.pnlRadio.Size = New System.Drawing.Size(704, 85)
        Me.pnlRadio.TabIndex = 12
        '
        'ctlMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnlRadio)
        Me.Controls.Add(Me.pnlEthServices)
        Me.Controls.Add(Me.pnlTDMServices)
        Me.Controls.Add(Me.pnlStatus)
        Me.Name = "ctlMonitor"
        Me.Size = New System.Drawing.Size(722, 437)
        Me.pnlStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents StatusLbl As WmuxCommonCS.LabelGradient
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pnlTDMServices As System.Windows.Forms.Panel
    Friend WithEvents pnlEthServices As WmuxCommonCS.PanelEx
    Friend WithEvents pnlStatus As WmuxCommonCS.PanelEx
    Friend WithEvents pnlRadio As WmuxCommonCS.PanelEx
End Class
