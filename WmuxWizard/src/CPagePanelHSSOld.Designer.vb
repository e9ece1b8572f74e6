<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelHSSOld
    Inherits BraveRo.CPagePanel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If Not m_disposed Then
            If disposing Then

                RemoveHandlers()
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
        Me.pnlHSSStatus = New System.Windows.Forms.Panel()
        Me.grpHSSCurrentStatus = New System.Windows.Forms.GroupBox()
        Me.pnlHSSStates = New System.Windows.Forms.Panel()
        Me.lblHSSLinkStatus = New System.Windows.Forms.Label()
        Me.pbHSSLinkStatus = New System.Windows.Forms.ProgressBar()
        Me.grpHSSStates = New System.Windows.Forms.GroupBox()
        Me.btnConfigHSS = New System.Windows.Forms.Button()
        Me.lblHSSManualConfigTitle = New System.Windows.Forms.Label()
        Me.chkHSSEnabled = New System.Windows.Forms.CheckBox()
        Me.pnlBase.SuspendLayout()
        Me.pnlHSSStatus.SuspendLayout()
        Me.pnlHSSStates.SuspendLayout()
        Me.grpHSSStates.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlHSSStates)
        Me.pnlBase.Controls.Add(Me.pnlHSSStatus)
        '
        'pnlHSSStatus
        '
        Me.pnlHSSStatus.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHSSStatus.Controls.Add(Me.grpHSSCurrentStatus)
        Me.pnlHSSStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHSSStatus.Location = New System.Drawing.Point(8, 8)
        Me.pnlHSSStatus.Name = "pnlHSSStatus"
        Me.pnlHSSStatus.Size = New System.Drawing.Size(440, 108)
        Me.pnlHSSStatus.TabIndex = 5
        '
        'grpHSSCurrentStatus
        '
        Me.grpHSSCurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSCurrentStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpHSSCurrentStatus.Location = New System.Drawing.Point(8, 0)
        Me.grpHSSCurrentStatus.Name = "grpHSSCurrentStatus"
        Me.grpHSSCurrentStatus.Size = New System.Drawing.Size(440, 105)
        Me.grpHSSCurrentStatus.TabIndex = 1
        Me.grpHSSCurrentStatus.TabStop = False
        Me.grpHSSCurrentStatus.Tag = "CPagePanelHSSTxt_grpHSSCurrentStatus"
        Me.grpHSSCurrentStatus.Text = "Synchronization Status"
        '
        'pnlHSSStates
        '
        Me.pnlHSSStates.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHSSStates.Controls.Add(Me.lblHSSLinkStatus)
        Me.pnlHSSStates.Controls.Add(Me.pbHSSLinkStatus)
        Me.pnlHSSStates.Controls.Add(Me.grpHSSStates)
        Me.pnlHSSStates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHSSStates.Location = New System.Drawing.Point(8, 116)
        Me.pnlHSSStates.Name = "pnlHSSStates"
        Me.pnlHSSStates.Size = New System.Drawing.Size(440, 106)
        Me.pnlHSSStates.TabIndex = 7
        '
        'lblHSSLinkStatus
        '
        Me.lblHSSLinkStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHSSLinkStatus.Location = New System.Drawing.Point(128, 100)
        Me.lblHSSLinkStatus.Name = "lblHSSLinkStatus"
        Me.lblHSSLinkStatus.Size = New System.Drawing.Size(200, 14)
        Me.lblHSSLinkStatus.TabIndex = 108
        Me.lblHSSLinkStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHSSLinkStatus.Visible = False
        '
        'pbHSSLinkStatus
        '
        Me.pbHSSLinkStatus.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbHSSLinkStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbHSSLinkStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbHSSLinkStatus.Location = New System.Drawing.Point(128, 84)
        Me.pbHSSLinkStatus.Maximum = 10
        Me.pbHSSLinkStatus.Name = "pbHSSLinkStatus"
        Me.pbHSSLinkStatus.Size = New System.Drawing.Size(200, 14)
        Me.pbHSSLinkStatus.TabIndex = 107
        Me.pbHSSLinkStatus.Visible = False
        '
        'grpHSSStates
        '
        Me.grpHSSStates.Controls.Add(Me.btnConfigHSS)
        Me.grpHSSStates.Controls.Add(Me.lblHSSManualConfigTitle)
        Me.grpHSSStates.Controls.Add(Me.chkHSSEnabled)
        Me.grpHSSStates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSStates.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpHSSStates.Location = New System.Drawing.Point(8, 0)
        Me.grpHSSStates.Name = "grpHSSStates"
        Me.grpHSSStates.Size = New System.Drawing.Size(440, 80)
        Me.grpHSSStates.TabIndex = 2
        Me.grpHSSStates.TabStop = False
        Me.grpHSSStates.Tag = "CPagePanelHSSTxt_grpHSSStates"
        Me.grpHSSStates.Text = "Configure Operational States"
        '
        'btnConfigHSS
        '
        Me.btnConfigHSS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnConfigHSS.Location = New System.Drawing.Point(190, 51)
        Me.btnConfigHSS.Name = "btnConfigHSS"
        Me.btnConfigHSS.Size = New System.Drawing.Size(100, 21)
        Me.btnConfigHSS.TabIndex = 37
        Me.btnConfigHSS.Tag = "genTxt_Configure1"
        Me.btnConfigHSS.Text = "Con&figure..."
        '
        'lblHSSManualConfigTitle
        '
        Me.lblHSSManualConfigTitle.AutoSize = True
        Me.lblHSSManualConfigTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHSSManualConfigTitle.Location = New System.Drawing.Point(8, 56)
        Me.lblHSSManualConfigTitle.Name = "lblHSSManualConfigTitle"
        Me.lblHSSManualConfigTitle.Size = New System.Drawing.Size(145, 13)
        Me.lblHSSManualConfigTitle.TabIndex = 36
        Me.lblHSSManualConfigTitle.Tag = "CPagePanelHSSTxt_lblHSSManualConfigTitle"
        Me.lblHSSManualConfigTitle.Text = "Expected Operational States"
        Me.lblHSSManualConfigTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkHSSEnabled
        '
        Me.chkHSSEnabled.Checked = True
        Me.chkHSSEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHSSEnabled.Location = New System.Drawing.Point(8, 24)
        Me.chkHSSEnabled.Name = "chkHSSEnabled"
        Me.chkHSSEnabled.Size = New System.Drawing.Size(409, 21)
        Me.chkHSSEnabled.TabIndex = 0
        Me.chkHSSEnabled.Tag = "CPagePanelHSSTxt_chkHSSEnabled"
        Me.chkHSSEnabled.Text = "Enabled (These settings will apply to both sites)"
        '
        'CPagePanelHSS
        '
        Me.Name = "CPagePanelHSS"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlHSSStatus.ResumeLayout(False)
        Me.pnlHSSStates.ResumeLayout(False)
        Me.grpHSSStates.ResumeLayout(False)
        Me.grpHSSStates.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlHSSStatus As System.Windows.Forms.Panel
    Friend WithEvents grpHSSCurrentStatus As System.Windows.Forms.GroupBox
    Friend WithEvents pnlHSSStates As System.Windows.Forms.Panel
    Friend WithEvents lblHSSLinkStatus As System.Windows.Forms.Label
    Friend WithEvents pbHSSLinkStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents grpHSSStates As System.Windows.Forms.GroupBox
    Friend WithEvents btnConfigHSS As System.Windows.Forms.Button
    Friend WithEvents lblHSSManualConfigTitle As System.Windows.Forms.Label
    Friend WithEvents chkHSSEnabled As System.Windows.Forms.CheckBox
End Class
