<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoopback2000
    Inherits BraveRo.FormEx

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not ctlTDMLocalPorts Is Nothing Then
                ctlTDMLocalPorts.Dispose()
                ctlTDMLocalPorts = Nothing
            End If

            If Not ctlTDMRemotePorts Is Nothing Then
                ctlTDMRemotePorts.Dispose()
                ctlTDMRemotePorts = Nothing
            End If

            m_localLoopbackTable = Nothing
            m_remoteLoopbackTable = Nothing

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoopback2000))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.grpLoopback = New System.Windows.Forms.GroupBox
        Me.mnuStripLoopbackRemote = New System.Windows.Forms.MenuStrip
        Me.tlsMnuItmConfigureRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmNoneRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmReverseRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmLineRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.tlsMnuItmSelectRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.tlsMnuItmDeselectRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlTDMPorts = New System.Windows.Forms.Panel
        Me.grpRemote = New System.Windows.Forms.GroupBox
        Me.pnlRemotePorts = New System.Windows.Forms.Panel
        Me.grpLocal = New System.Windows.Forms.GroupBox
        Me.pnlLocalPorts = New System.Windows.Forms.Panel
        Me.mnuStripLoopbackLocal = New System.Windows.Forms.MenuStrip
        Me.tlsMnuItmConfigureLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmNoneLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmReverseLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmLineLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.tlsMnuItmSelectLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.tlsMnuItmDeselectLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStripLoopbackMain = New System.Windows.Forms.MenuStrip
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAppHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNoneLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReverseLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineLocal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNoneRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReverseRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLineRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.grpLoopback.SuspendLayout()
        Me.mnuStripLoopbackRemote.SuspendLayout()
        Me.pnlTDMPorts.SuspendLayout()
        Me.grpRemote.SuspendLayout()
        Me.grpLocal.SuspendLayout()
        Me.mnuStripLoopbackLocal.SuspendLayout()
        Me.mnuStripLoopbackMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(535, 207)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 25)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Tag = "genTxt_btnCancel"
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOk.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOk.Location = New System.Drawing.Point(450, 207)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(79, 25)
        Me.cmdOk.TabIndex = 4
        Me.cmdOk.Tag = "genTxt_btnOk"
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'grpLoopback
        '
        Me.grpLoopback.Controls.Add(Me.mnuStripLoopbackRemote)
        Me.grpLoopback.Controls.Add(Me.pnlTDMPorts)
        Me.grpLoopback.Controls.Add(Me.mnuStripLoopbackLocal)
        Me.grpLoopback.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLoopback.Location = New System.Drawing.Point(7, 26)
        Me.grpLoopback.Margin = New System.Windows.Forms.Padding(0)
        Me.grpLoopback.Name = "grpLoopback"
        Me.grpLoopback.Size = New System.Drawing.Size(606, 173)
        Me.grpLoopback.TabIndex = 6
        Me.grpLoopback.TabStop = False
        Me.grpLoopback.Tag = "frmLoopback2000Txt_grpLoopback"
        Me.grpLoopback.Text = "Loopback Configuration"
        '
        'mnuStripLoopbackRemote
        '
        Me.mnuStripLoopbackRemote.AutoSize = False
        Me.mnuStripLoopbackRemote.BackColor = System.Drawing.SystemColors.Control
        Me.mnuStripLoopbackRemote.Dock = System.Windows.Forms.DockStyle.None
        Me.mnuStripLoopbackRemote.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMnuItmConfigureRemote, Me.tlsMnuItmSelectRemote, Me.tlsMnuItmDeselectRemote})
        Me.mnuStripLoopbackRemote.Location = New System.Drawing.Point(308, 13)
        Me.mnuStripLoopbackRemote.Name = "mnuStripLoopbackRemote"
        Me.mnuStripLoopbackRemote.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.mnuStripLoopbackRemote.Size = New System.Drawing.Size(296, 24)
        Me.mnuStripLoopbackRemote.TabIndex = 6
        Me.mnuStripLoopbackRemote.Text = "MenuStrip2"
        '
        'tlsMnuItmConfigureRemote
        '
        Me.tlsMnuItmConfigureRemote.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItmNoneRemote, Me.mnuItmReverseRemote, Me.mnuItmLineRemote})
        Me.tlsMnuItmConfigureRemote.Name = "tlsMnuItmConfigureRemote"
        Me.tlsMnuItmConfigureRemote.Size = New System.Drawing.Size(66, 20)
        Me.tlsMnuItmConfigureRemote.Tag = "frmLoopbackMenuConfigureRemote"
        Me.tlsMnuItmConfigureRemote.Text = "Con&figure"
        '
        'mnuItmNoneRemote
        '
        Me.mnuItmNoneRemote.Name = "mnuItmNoneRemote"
        Me.mnuItmNoneRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuItmNoneRemote.Size = New System.Drawing.Size(152, 22)
        Me.mnuItmNoneRemote.Tag = "genTxtNone"
        Me.mnuItmNoneRemote.Text = "None"
        '
        'mnuItmReverseRemote
        '
        Me.mnuItmReverseRemote.Name = "mnuItmReverseRemote"
        Me.mnuItmReverseRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuItmReverseRemote.Size = New System.Drawing.Size(152, 22)
        Me.mnuItmReverseRemote.Tag = "frmLoopback2000Txt_mnuReverse"
        Me.mnuItmReverseRemote.Text = "Reverse"
        '
        'mnuItmLineRemote
        '
        Me.mnuItmLineRemote.Name = "mnuItmLineRemote"
        Me.mnuItmLineRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuItmLineRemote.Size = New System.Drawing.Size(152, 22)
        Me.mnuItmLineRemote.Tag = "frmLoopback2000Txt_mnuLine"
        Me.mnuItmLineRemote.Text = "Line"
        '
        'tlsMnuItmSelectRemote
        '
        Me.tlsMnuItmSelectRemote.Name = "tlsMnuItmSelectRemote"
        Me.tlsMnuItmSelectRemote.Size = New System.Drawing.Size(95, 20)
        Me.tlsMnuItmSelectRemote.Tag = "genTxt_tlsBtnSelectMax"
        Me.tlsMnuItmSelectRemote.Text = "&Select Maximum"
        '
        'tlsMnuItmDeselectRemote
        '
        Me.tlsMnuItmDeselectRemote.Name = "tlsMnuItmDeselectRemote"
        Me.tlsMnuItmDeselectRemote.Size = New System.Drawing.Size(74, 20)
        Me.tlsMnuItmDeselectRemote.Tag = "frmLoopbackMenuDeselectAllRemote"
        Me.tlsMnuItmDeselectRemote.Text = "D&eselect All"
        '
        'pnlTDMPorts
        '
        Me.pnlTDMPorts.Controls.Add(Me.grpRemote)
        Me.pnlTDMPorts.Controls.Add(Me.grpLocal)
        Me.pnlTDMPorts.Location = New System.Drawing.Point(3, 40)
        Me.pnlTDMPorts.Name = "pnlTDMPorts"
        Me.pnlTDMPorts.Size = New System.Drawing.Size(600, 130)
        Me.pnlTDMPorts.TabIndex = 5
        '
        'grpRemote
        '
        Me.grpRemote.Controls.Add(Me.pnlRemotePorts)
        Me.grpRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpRemote.Location = New System.Drawing.Point(305, 3)
        Me.grpRemote.Name = "grpRemote"
        Me.grpRemote.Size = New System.Drawing.Size(290, 120)
        Me.grpRemote.TabIndex = 5
        Me.grpRemote.TabStop = False
        Me.grpRemote.Tag = "genTxt_RemoteSite"
        Me.grpRemote.Text = "Site2"
        '
        'pnlRemotePorts
        '
        Me.pnlRemotePorts.Location = New System.Drawing.Point(5, 18)
        Me.pnlRemotePorts.Name = "pnlRemotePorts"
        Me.pnlRemotePorts.Size = New System.Drawing.Size(280, 96)
        Me.pnlRemotePorts.TabIndex = 3
        '
        'grpLocal
        '
        Me.grpLocal.Controls.Add(Me.pnlLocalPorts)
        Me.grpLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLocal.Location = New System.Drawing.Point(6, 3)
        Me.grpLocal.Name = "grpLocal"
        Me.grpLocal.Size = New System.Drawing.Size(290, 120)
        Me.grpLocal.TabIndex = 4
        Me.grpLocal.TabStop = False
        Me.grpLocal.Tag = "genTxt_LocalSite"
        Me.grpLocal.Text = "Site1"
        '
        'pnlLocalPorts
        '
        Me.pnlLocalPorts.Location = New System.Drawing.Point(5, 18)
        Me.pnlLocalPorts.Name = "pnlLocalPorts"
        Me.pnlLocalPorts.Size = New System.Drawing.Size(280, 96)
        Me.pnlLocalPorts.TabIndex = 2
        '
        'mnuStripLoopbackLocal
        '
        Me.mnuStripLoopbackLocal.AutoSize = False
        Me.mnuStripLoopbackLocal.BackColor = System.Drawing.SystemColors.Control
        Me.mnuStripLoopbackLocal.Dock = System.Windows.Forms.DockStyle.None
        Me.mnuStripLoopbackLocal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMnuItmConfigureLocal, Me.tlsMnuItmSelectLocal, Me.tlsMnuItmDeselectLocal})
        Me.mnuStripLoopbackLocal.Location = New System.Drawing.Point(3, 13)
        Me.mnuStripLoopbackLocal.Name = "mnuStripLoopbackLocal"
        Me.mnuStripLoopbackLocal.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.mnuStripLoopbackLocal.Size = New System.Drawing.Size(296, 24)
        Me.mnuStripLoopbackLocal.TabIndex = 4
        Me.mnuStripLoopbackLocal.Text = "MenuStrip1"
        '
        'tlsMnuItmConfigureLocal
        '
        Me.tlsMnuItmConfigureLocal.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItmNoneLocal, Me.mnuItmReverseLocal, Me.mnuItmLineLocal})
        Me.tlsMnuItmConfigureLocal.Name = "tlsMnuItmConfigureLocal"
        Me.tlsMnuItmConfigureLocal.ShortcutKeyDisplayString = ""
        Me.tlsMnuItmConfigureLocal.Size = New System.Drawing.Size(66, 20)
        Me.tlsMnuItmConfigureLocal.Tag = "frmLoopbackMenuConfigureLocal"
        Me.tlsMnuItmConfigureLocal.Text = "Confi&gure"
        '
        'mnuItmNoneLocal
        '
        Me.mnuItmNoneLocal.Name = "mnuItmNoneLocal"
        Me.mnuItmNoneLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuItmNoneLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuItmNoneLocal.Tag = "genTxtNone"
        Me.mnuItmNoneLocal.Text = "None"
        '
        'mnuItmReverseLocal
        '
        Me.mnuItmReverseLocal.Name = "mnuItmReverseLocal"
        Me.mnuItmReverseLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuItmReverseLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuItmReverseLocal.Tag = "frmLoopback2000Txt_mnuReverse"
        Me.mnuItmReverseLocal.Text = "Reverse"
        '
        'mnuItmLineLocal
        '
        Me.mnuItmLineLocal.Name = "mnuItmLineLocal"
        Me.mnuItmLineLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuItmLineLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuItmLineLocal.Tag = "frmLoopback2000Txt_mnuLine"
        Me.mnuItmLineLocal.Text = "Line"
        '
        'tlsMnuItmSelectLocal
        '
        Me.tlsMnuItmSelectLocal.Name = "tlsMnuItmSelectLocal"
        Me.tlsMnuItmSelectLocal.Size = New System.Drawing.Size(95, 20)
        Me.tlsMnuItmSelectLocal.Tag = "frmLoopbackMenuSelectAllLocal"
        Me.tlsMnuItmSelectLocal.Text = "Select M&aximum"
        '
        'tlsMnuItmDeselectLocal
        '
        Me.tlsMnuItmDeselectLocal.Name = "tlsMnuItmDeselectLocal"
        Me.tlsMnuItmDeselectLocal.Size = New System.Drawing.Size(74, 20)
        Me.tlsMnuItmDeselectLocal.Tag = "genTxt_tlsBtnDeselectAll"
        Me.tlsMnuItmDeselectLocal.Text = "&Deselect All"
        '
        'mnuStripLoopbackMain
        '
        Me.mnuStripLoopbackMain.BackColor = System.Drawing.SystemColors.Control
        Me.mnuStripLoopbackMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp})
        Me.mnuStripLoopbackMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuStripLoopbackMain.Name = "mnuStripLoopbackMain"
        Me.mnuStripLoopbackMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.mnuStripLoopbackMain.Size = New System.Drawing.Size(620, 24)
        Me.mnuStripLoopbackMain.TabIndex = 3
        Me.mnuStripLoopbackMain.Text = "mnuStripLoopback"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAppHelp})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.ShowShortcutKeys = False
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Tag = "genTxt_mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuAppHelp
        '
        Me.mnuAppHelp.Name = "mnuAppHelp"
        Me.mnuAppHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuAppHelp.Size = New System.Drawing.Size(152, 22)
        Me.mnuAppHelp.Text = "<Manager>"
        '
        'mnuNoneLocal
        '
        Me.mnuNoneLocal.Name = "mnuNoneLocal"
        Me.mnuNoneLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNoneLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuNoneLocal.Text = "None"
        '
        'mnuReverseLocal
        '
        Me.mnuReverseLocal.Name = "mnuReverseLocal"
        Me.mnuReverseLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuReverseLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuReverseLocal.Text = "Reverse"
        '
        'mnuLineLocal
        '
        Me.mnuLineLocal.Name = "mnuLineLocal"
        Me.mnuLineLocal.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuLineLocal.Size = New System.Drawing.Size(153, 22)
        Me.mnuLineLocal.Text = "Line"
        '
        'mnuNoneRemote
        '
        Me.mnuNoneRemote.Name = "mnuNoneRemote"
        Me.mnuNoneRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuNoneRemote.Size = New System.Drawing.Size(149, 22)
        Me.mnuNoneRemote.Text = "None"
        '
        'mnuReverseRemote
        '
        Me.mnuReverseRemote.Name = "mnuReverseRemote"
        Me.mnuReverseRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.mnuReverseRemote.Size = New System.Drawing.Size(149, 22)
        Me.mnuReverseRemote.Text = "Reverse"
        '
        'mnuLineRemote
        '
        Me.mnuLineRemote.Name = "mnuLineRemote"
        Me.mnuLineRemote.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuLineRemote.Size = New System.Drawing.Size(149, 22)
        Me.mnuLineRemote.Text = "Line"
        '
        'frmLoopback2000
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(620, 244)
        Me.Controls.Add(Me.grpLoopback)
        Me.Controls.Add(Me.mnuStripLoopbackMain)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuStripLoopbackMain
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoopback2000"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmLoopback2000Title"
        Me.Text = "Loopback"
        Me.grpLoopback.ResumeLayout(False)
        Me.mnuStripLoopbackRemote.ResumeLayout(False)
        Me.mnuStripLoopbackRemote.PerformLayout()
        Me.pnlTDMPorts.ResumeLayout(False)
        Me.grpRemote.ResumeLayout(False)
        Me.grpLocal.ResumeLayout(False)
        Me.mnuStripLoopbackLocal.ResumeLayout(False)
        Me.mnuStripLoopbackLocal.PerformLayout()
        Me.mnuStripLoopbackMain.ResumeLayout(False)
        Me.mnuStripLoopbackMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents grpLoopback As System.Windows.Forms.GroupBox
    Friend WithEvents mnuStripLoopbackMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuNoneLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReverseLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStripLoopbackRemote As System.Windows.Forms.MenuStrip
    Friend WithEvents tlsMnuItmConfigureRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmNoneRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmReverseRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmLineRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlTDMPorts As System.Windows.Forms.Panel
    Friend WithEvents grpRemote As System.Windows.Forms.GroupBox
    Friend WithEvents pnlRemotePorts As System.Windows.Forms.Panel
    Friend WithEvents grpLocal As System.Windows.Forms.GroupBox
    Friend WithEvents pnlLocalPorts As System.Windows.Forms.Panel
    Friend WithEvents mnuStripLoopbackLocal As System.Windows.Forms.MenuStrip
    Friend WithEvents tlsMnuItmConfigureLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmNoneLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmReverseLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmLineLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoneRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReverseRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLineRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMnuItmSelectRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMnuItmDeselectRemote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMnuItmSelectLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMnuItmDeselectLocal As System.Windows.Forms.ToolStripMenuItem

End Class
