Partial Class frmHSSConfigurationOld
    Inherits BraveRo.FormEx

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not m_disposed Then
                If disposing Then
                    'unsubscribe to global events
                    RemoveHandlers()
                    ResetHSSOperStatesList()
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                    If Not (m_CtlHSSRFPStatus Is Nothing) Then
                        m_CtlHSSRFPStatus.Dispose()
                    End If

                End If
            End If
            m_disposed = True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents grpHubSiteConfiguration As System.Windows.Forms.GroupBox
    Friend WithEvents Line As WmuxCommonCS.Line
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblRemoteOperState As System.Windows.Forms.Label
    Friend WithEvents lblLocalOperState As System.Windows.Forms.Label
    Friend WithEvents pnlConfigControls As System.Windows.Forms.Panel
    Friend WithEvents rbtnRemote As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnLocal As System.Windows.Forms.RadioButton
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlOperStates As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend cbxHSSOperStates As WmuxCommonCS.CComboBox
    Friend WithEvents HSSToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlHSSListView As System.Windows.Forms.Panel
    Friend WithEvents grpHSSRFPStatus As System.Windows.Forms.GroupBox
    Friend WithEvents lblHSSChannelBandwidth As System.Windows.Forms.Label
    Friend WithEvents lblRFPNote As WmuxCommonCS.CLabelNotify
    Friend WithEvents pnlHSSRFPTable As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHSSConfigurationOld))
        Me.pnlConfigControls = New System.Windows.Forms.Panel
        Me.cbxHSSOperStates = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblLocalOperState = New System.Windows.Forms.Label
        Me.lblRemoteOperState = New System.Windows.Forms.Label
        Me.rbtnRemote = New System.Windows.Forms.RadioButton
        Me.rbtnLocal = New System.Windows.Forms.RadioButton
        Me.grpHubSiteConfiguration = New System.Windows.Forms.GroupBox
        Me.lblDesc = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlOperStates = New System.Windows.Forms.Panel
        Me.grpHSSRFPStatus = New System.Windows.Forms.GroupBox
        Me.lblRFPNote = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.lblHSSChannelBandwidth = New System.Windows.Forms.Label
        Me.pnlHSSRFPTable = New System.Windows.Forms.Panel
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlHSSListView = New System.Windows.Forms.Panel
        Me.Line = New WmuxCommonCS.Line
        Me.HSSToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlConfigControls.SuspendLayout()
        Me.grpHubSiteConfiguration.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlOperStates.SuspendLayout()
        Me.grpHSSRFPStatus.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlConfigControls
        '
        Me.pnlConfigControls.Controls.Add(Me.cbxHSSOperStates)
        Me.pnlConfigControls.Controls.Add(Me.lblLocalOperState)
        Me.pnlConfigControls.Controls.Add(Me.lblRemoteOperState)
        Me.pnlConfigControls.Controls.Add(Me.rbtnRemote)
        Me.pnlConfigControls.Controls.Add(Me.rbtnLocal)
        Me.pnlConfigControls.Location = New System.Drawing.Point(13, 40)
        Me.pnlConfigControls.Name = "pnlConfigControls"
        Me.pnlConfigControls.Size = New System.Drawing.Size(415, 48)
        Me.pnlConfigControls.TabIndex = 6
        '
        'cbxHSSOperStates
        '
        Me.cbxHSSOperStates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHSSOperStates.IsReadOnly = False
        Me.cbxHSSOperStates.Location = New System.Drawing.Point(8, 24)
        Me.cbxHSSOperStates.Name = "cbxHSSOperStates"
        Me.cbxHSSOperStates.Size = New System.Drawing.Size(200, 21)
        Me.cbxHSSOperStates.TabIndex = 67
        Me.cbxHSSOperStates.Text = Nothing
        '
        'lblLocalOperState
        '
        Me.lblLocalOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLocalOperState.Location = New System.Drawing.Point(8, 24)
        Me.lblLocalOperState.Name = "lblLocalOperState"
        Me.lblLocalOperState.Size = New System.Drawing.Size(200, 21)
        Me.lblLocalOperState.TabIndex = 66
        Me.lblLocalOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLocalOperState.Visible = False
        '
        'lblRemoteOperState
        '
        Me.lblRemoteOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRemoteOperState.Location = New System.Drawing.Point(209, 24)
        Me.lblRemoteOperState.Name = "lblRemoteOperState"
        Me.lblRemoteOperState.Size = New System.Drawing.Size(200, 21)
        Me.lblRemoteOperState.TabIndex = 65
        Me.lblRemoteOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRemoteOperState.Visible = False
        '
        'rbtnRemote
        '
        Me.rbtnRemote.BackColor = System.Drawing.SystemColors.ControlDark
        Me.rbtnRemote.Font = New System.Drawing.Font("Tahoma", 8.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnRemote.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.rbtnRemote.Location = New System.Drawing.Point(209, 6)
        Me.rbtnRemote.Name = "rbtnRemote"
        Me.rbtnRemote.Size = New System.Drawing.Size(200, 17)
        Me.rbtnRemote.TabIndex = 63
        Me.rbtnRemote.UseVisualStyleBackColor = False
        '
        'rbtnLocal
        '
        Me.rbtnLocal.BackColor = System.Drawing.SystemColors.ControlDark
        Me.rbtnLocal.Font = New System.Drawing.Font("Tahoma", 8.725!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnLocal.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.rbtnLocal.Location = New System.Drawing.Point(8, 6)
        Me.rbtnLocal.Name = "rbtnLocal"
        Me.rbtnLocal.Size = New System.Drawing.Size(200, 17)
        Me.rbtnLocal.TabIndex = 62
        Me.rbtnLocal.UseVisualStyleBackColor = False
        '
        'grpHubSiteConfiguration
        '
        Me.grpHubSiteConfiguration.Controls.Add(Me.lblDesc)
        Me.grpHubSiteConfiguration.Controls.Add(Me.pnlConfigControls)
        Me.grpHubSiteConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHubSiteConfiguration.Location = New System.Drawing.Point(5, 8)
        Me.grpHubSiteConfiguration.Name = "grpHubSiteConfiguration"
        Me.grpHubSiteConfiguration.Size = New System.Drawing.Size(440, 96)
        Me.grpHubSiteConfiguration.TabIndex = 7
        Me.grpHubSiteConfiguration.TabStop = False
        Me.grpHubSiteConfiguration.Tag = "frmHSSConfigurationTxt_grpHubSiteConfiguration"
        Me.grpHubSiteConfiguration.Text = "Operational States"
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(20, 24)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(195, 16)
        Me.lblDesc.TabIndex = 7
        Me.lblDesc.Tag = "frmHSSConfigurationTxt_lblDesc"
        Me.lblDesc.Text = "These settings will apply to both sites"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnCancel.Location = New System.Drawing.Point(376, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(69, 24)
        Me.btnCancel.TabIndex = 172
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
        Me.btnOK.Location = New System.Drawing.Point(296, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(69, 24)
        Me.btnOK.TabIndex = 171
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTop.Controls.Add(Me.pnlOperStates)
        Me.pnlTop.Controls.Add(Me.grpHSSRFPStatus)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(450, 336)
        Me.pnlTop.TabIndex = 179
        '
        'pnlOperStates
        '
        Me.pnlOperStates.BackColor = System.Drawing.SystemColors.Control
        Me.pnlOperStates.Controls.Add(Me.grpHubSiteConfiguration)
        Me.pnlOperStates.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlOperStates.Location = New System.Drawing.Point(0, 0)
        Me.pnlOperStates.Name = "pnlOperStates"
        Me.pnlOperStates.Size = New System.Drawing.Size(450, 104)
        Me.pnlOperStates.TabIndex = 8
        '
        'grpHSSRFPStatus
        '
        Me.grpHSSRFPStatus.BackColor = System.Drawing.SystemColors.Control
        Me.grpHSSRFPStatus.Controls.Add(Me.lblHSSChannelBandwidth)
        Me.grpHSSRFPStatus.Controls.Add(Me.pnlHSSRFPTable)
        Me.grpHSSRFPStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpHSSRFPStatus.Location = New System.Drawing.Point(5, 112)
        Me.grpHSSRFPStatus.Name = "grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Padding = New System.Windows.Forms.Padding(2)
        Me.grpHSSRFPStatus.Size = New System.Drawing.Size(440, 180)
        Me.grpHSSRFPStatus.TabIndex = 71
        Me.grpHSSRFPStatus.TabStop = False
        Me.grpHSSRFPStatus.Tag = "frmHSSConfigurationTxt_grpHSSRFPStatus"
        Me.grpHSSRFPStatus.Text = "Radio Frame Pattern (RFP) Configuration"
        '
        'lblRFPNote
        '
        Me.lblRFPNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblRFPNote.Image = CType(resources.GetObject("lblRFPNote.Image"), System.Drawing.Image)
        Me.lblRFPNote.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRFPNote.Location = New System.Drawing.Point(8, 298)
        Me.lblRFPNote.Name = "lblRFPNote"
        Me.lblRFPNote.Size = New System.Drawing.Size(424, 21)
        Me.lblRFPNote.TabIndex = 79
        Me.lblRFPNote.Text = "                                                 "
        Me.lblRFPNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRFPNote.TooltipText = ""
        '
        'lblHSSChannelBandwidth
        '
        Me.lblHSSChannelBandwidth.Location = New System.Drawing.Point(56, 16)
        Me.lblHSSChannelBandwidth.Name = "lblHSSChannelBandwidth"
        Me.lblHSSChannelBandwidth.Size = New System.Drawing.Size(288, 21)
        Me.lblHSSChannelBandwidth.TabIndex = 71
        Me.lblHSSChannelBandwidth.Tag = "frmHSSConfigurationTxt_lblHSSChannelBandwidth"
        Me.lblHSSChannelBandwidth.Text = "Channel Bandwidth (MHz)"
        Me.lblHSSChannelBandwidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlHSSRFPTable
        '
        Me.pnlHSSRFPTable.BackColor = System.Drawing.SystemColors.Control
        Me.pnlHSSRFPTable.Location = New System.Drawing.Point(3, 37)
        Me.pnlHSSRFPTable.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlHSSRFPTable.Name = "pnlHSSRFPTable"
        Me.pnlHSSRFPTable.Size = New System.Drawing.Size(424, 138)
        Me.pnlHSSRFPTable.TabIndex = 174
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.pnlHSSListView)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Controls.Add(Me.Line)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 339)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(450, 136)
        Me.pnlBottom.TabIndex = 180
        '
        'pnlHSSListView
        '
        Me.pnlHSSListView.Location = New System.Drawing.Point(9, 49)
        Me.pnlHSSListView.Name = "pnlHSSListView"
        Me.pnlHSSListView.Size = New System.Drawing.Size(434, 82)
        Me.pnlHSSListView.TabIndex = 173
        '
        'Line
        '
        Me.Line.Enabled = False
        Me.Line.Location = New System.Drawing.Point(-3, 40)
        Me.Line.Name = "Line"
        Me.Line.Size = New System.Drawing.Size(462, 3)
        Me.Line.TabIndex = 174
        '
        'frmHSSConfiguration
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(450, 475)
        Me.Controls.Add(Me.lblRFPNote)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHSSConfiguration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmHSSConfigurationTitle"
        Me.Text = "Hub Site Configuration"
        Me.pnlConfigControls.ResumeLayout(False)
        Me.grpHubSiteConfiguration.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlOperStates.ResumeLayout(False)
        Me.grpHSSRFPStatus.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
