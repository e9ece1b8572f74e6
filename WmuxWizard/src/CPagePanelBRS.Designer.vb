<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelBRS
    Inherits BraveRo.CPagePanel


    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not m_disposed Then
            If disposing Then
                If Not m_ctlBRSConfigWizard Is Nothing Then
                    m_ctlBRSConfigWizard.Dispose()
                    m_ctlBRSConfigWizard = Nothing
                End If
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        End If

        m_disposed = True

        MyBase.Dispose(disposing)

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_lblLinkStatus = New System.Windows.Forms.Label
        Me.m_pbReselectChannel = New System.Windows.Forms.ProgressBar
        Me.m_ctlBRSConfigWizard = New ctlBRSConfig
        Me.pnlBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.m_lblLinkStatus)
        Me.pnlBase.Controls.Add(Me.m_pbReselectChannel)
        Me.pnlBase.Controls.Add(Me.m_ctlBRSConfigWizard)
        '
        'm_lblLinkStatus
        '
        Me.m_lblLinkStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.m_lblLinkStatus.Location = New System.Drawing.Point(128, 168)
        Me.m_lblLinkStatus.Name = "m_lblLinkStatus"
        Me.m_lblLinkStatus.Size = New System.Drawing.Size(200, 14)
        Me.m_lblLinkStatus.TabIndex = 111
        Me.m_lblLinkStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.m_lblLinkStatus.Visible = False
        '
        'm_pbReselectChannel
        '
        Me.m_pbReselectChannel.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.m_pbReselectChannel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_pbReselectChannel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.m_pbReselectChannel.Location = New System.Drawing.Point(128, 152)
        Me.m_pbReselectChannel.Maximum = 10
        Me.m_pbReselectChannel.Name = "m_pbReselectChannel"
        Me.m_pbReselectChannel.Size = New System.Drawing.Size(200, 14)
        Me.m_pbReselectChannel.TabIndex = 110
        Me.m_pbReselectChannel.Visible = False
        '
        'm_ctlBRSConfigWizard
        '
        Me.m_ctlBRSConfigWizard.Dock = System.Windows.Forms.DockStyle.Top
        Me.m_ctlBRSConfigWizard.Location = New System.Drawing.Point(8, 8)
        Me.m_ctlBRSConfigWizard.Name = "m_ctlBRSConfigWizard"
        Me.m_ctlBRSConfigWizard.NotificationLabelVisible = False
        Me.m_ctlBRSConfigWizard.Padding = New System.Windows.Forms.Padding(8)
        Me.m_ctlBRSConfigWizard.Size = New System.Drawing.Size(440, 144)
        Me.m_ctlBRSConfigWizard.TabIndex = 109
        '
        'CPagePanelBRS1
        '
        Me.Name = "CPagePanelBRS1"
        Me.pnlBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_lblLinkStatus As System.Windows.Forms.Label
    Friend WithEvents m_pbReselectChannel As System.Windows.Forms.ProgressBar
    Friend WithEvents m_ctlBRSConfigWizard As ctlBRSConfig

End Class
