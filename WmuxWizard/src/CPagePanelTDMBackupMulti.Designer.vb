<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelTDMBackupMulti
    Inherits BraveRo.CPagePanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If m_disposed = False Then
            If disposing Then
                RemoveHandlers()

                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            m_disposed = True
            MyBase.Dispose(disposing)
        End If
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "Repeater", "Line"}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "Line", "Repeater"}, -1)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CPagePanelTDMBackupMulti))
        Me.pnlBackupMode = New System.Windows.Forms.Panel()
        Me.grpEnabled = New System.Windows.Forms.GroupBox()
        Me.lstCascaded = New BraveRo.CListViewRadio(Me.components)
        Me.colheadRadio = New System.Windows.Forms.ColumnHeader()
        Me.colheadLocalSite = New System.Windows.Forms.ColumnHeader()
        Me.colheadRemoteSite = New System.Windows.Forms.ColumnHeader()
        Me.chkCascaded = New WmuxCommonCS.CCheckBox(Me.components)
        Me.chkEnabled = New WmuxCommonCS.CCheckBox(Me.components)
        Me.grpMainLink = New System.Windows.Forms.GroupBox()
        Me.pnlNotification = New System.Windows.Forms.Panel()
        Me.lblNotification = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.rbtnUseExternal = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnUseAir = New WmuxCommonCS.CRadioButton(Me.components)
        Me.pnlBase.SuspendLayout()
        Me.pnlBackupMode.SuspendLayout()
        Me.grpEnabled.SuspendLayout()
        Me.grpMainLink.SuspendLayout()
        Me.pnlNotification.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlBackupMode)
        '
        'pnlBackupMode
        '
        Me.pnlBackupMode.Controls.Add(Me.grpEnabled)
        Me.pnlBackupMode.Controls.Add(Me.grpMainLink)
        Me.pnlBackupMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBackupMode.Location = New System.Drawing.Point(8, 8)
        Me.pnlBackupMode.Name = "pnlBackupMode"
        Me.pnlBackupMode.Size = New System.Drawing.Size(440, 214)
        Me.pnlBackupMode.TabIndex = 45
        '
        'grpEnabled
        '
        Me.grpEnabled.Controls.Add(Me.lstCascaded)
        Me.grpEnabled.Controls.Add(Me.chkCascaded)
        Me.grpEnabled.Controls.Add(Me.chkEnabled)
        Me.grpEnabled.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpEnabled.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpEnabled.Location = New System.Drawing.Point(0, 70)
        Me.grpEnabled.Name = "grpEnabled"
        Me.grpEnabled.Padding = New System.Windows.Forms.Padding(12)
        Me.grpEnabled.Size = New System.Drawing.Size(440, 144)
        Me.grpEnabled.TabIndex = 43
        Me.grpEnabled.TabStop = False
        Me.grpEnabled.Tag = "CPagePanelTDMBackupTxt_chkEnabled"
        Me.grpEnabled.Text = "      Enable Backup"
        '
        'lstCascaded
        '
        Me.lstCascaded.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colheadRadio, Me.colheadLocalSite, Me.colheadRemoteSite})
        Me.lstCascaded.CurrentState = -1
        Me.lstCascaded.GridLines = True
        Me.lstCascaded.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstCascaded.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lstCascaded.Location = New System.Drawing.Point(33, 55)
        Me.lstCascaded.LockColumnSize = False
        Me.lstCascaded.MultiSelect = False
        Me.lstCascaded.Name = "lstCascaded"
        Me.lstCascaded.Scrollable = False
        Me.lstCascaded.Size = New System.Drawing.Size(356, 52)
        Me.lstCascaded.TabIndex = 3
        Me.lstCascaded.UseCompatibleStateImageBehavior = False
        Me.lstCascaded.View = System.Windows.Forms.View.Details
        '
        'colheadRadio
        '
        Me.colheadRadio.Text = ""
        Me.colheadRadio.Width = 20
        '
        'colheadLocalSite
        '
        Me.colheadLocalSite.Tag = "genTxt_LocalSite"
        Me.colheadLocalSite.Text = "Site1"
        Me.colheadLocalSite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colheadLocalSite.Width = 165
        '
        'colheadRemoteSite
        '
        Me.colheadRemoteSite.Tag = "genTxt_RemoteSite"
        Me.colheadRemoteSite.Text = "Site2"
        Me.colheadRemoteSite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colheadRemoteSite.Width = 165
        '
        'chkCascaded
        '
        Me.chkCascaded.AutoSize = True
        Me.chkCascaded.IsReadOnly = False
        Me.chkCascaded.Location = New System.Drawing.Point(22, 29)
        Me.chkCascaded.Name = "chkCascaded"
        Me.chkCascaded.Size = New System.Drawing.Size(94, 17)
        Me.chkCascaded.TabIndex = 2
        Me.chkCascaded.Tag = "CPagePanelTDMBackupMultiTxt_chkCascaded"
        Me.chkCascaded.Text = "Cascaded Link"
        Me.chkCascaded.UseVisualStyleBackColor = True
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.IsReadOnly = False
        Me.chkEnabled.Location = New System.Drawing.Point(9, 1)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(15, 14)
        Me.chkEnabled.TabIndex = 0
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'grpMainLink
        '
        Me.grpMainLink.Controls.Add(Me.pnlNotification)
        Me.grpMainLink.Controls.Add(Me.rbtnUseExternal)
        Me.grpMainLink.Controls.Add(Me.rbtnUseAir)
        Me.grpMainLink.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpMainLink.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMainLink.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMainLink.Location = New System.Drawing.Point(0, 0)
        Me.grpMainLink.Name = "grpMainLink"
        Me.grpMainLink.Size = New System.Drawing.Size(440, 64)
        Me.grpMainLink.TabIndex = 42
        Me.grpMainLink.TabStop = False
        Me.grpMainLink.Tag = "CPagePanelTDMBackupTxt_grpMainLink"
        Me.grpMainLink.Text = "Main Link Selection"
        '
        'pnlNotification
        '
        Me.pnlNotification.Controls.Add(Me.lblNotification)
        Me.pnlNotification.Location = New System.Drawing.Point(5, 15)
        Me.pnlNotification.Name = "pnlNotification"
        Me.pnlNotification.Padding = New System.Windows.Forms.Padding(1, 4, 0, 0)
        Me.pnlNotification.Size = New System.Drawing.Size(22, 22)
        Me.pnlNotification.TabIndex = 2
        Me.pnlNotification.Visible = False
        '
        'lblNotification
        '
        Me.lblNotification.AutoSize = True
        Me.lblNotification.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNotification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblNotification.Image = CType(resources.GetObject("lblNotification.Image"), System.Drawing.Image)
        Me.lblNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotification.Location = New System.Drawing.Point(1, 4)
        Me.lblNotification.Margin = New System.Windows.Forms.Padding(0)
        Me.lblNotification.Name = "lblNotification"
        Me.lblNotification.Size = New System.Drawing.Size(154, 13)
        Me.lblNotification.TabIndex = 0
        Me.lblNotification.Text = "                                                 "
        Me.lblNotification.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotification.TooltipText = ""
        '
        'rbtnUseExternal
        '
        Me.rbtnUseExternal.AutoSize = True
        Me.rbtnUseExternal.IsReadOnly = False
        Me.rbtnUseExternal.Location = New System.Drawing.Point(33, 39)
        Me.rbtnUseExternal.Name = "rbtnUseExternal"
        Me.rbtnUseExternal.Size = New System.Drawing.Size(160, 17)
        Me.rbtnUseExternal.TabIndex = 1
        Me.rbtnUseExternal.TabStop = True
        Me.rbtnUseExternal.Tag = "CPagePanelTDMBackupTxt_rbtnUseExternal"
        Me.rbtnUseExternal.Text = "Use External Equipment Link"
        Me.rbtnUseExternal.UseVisualStyleBackColor = True
        '
        'rbtnUseAir
        '
        Me.rbtnUseAir.AutoSize = True
        Me.rbtnUseAir.IsReadOnly = False
        Me.rbtnUseAir.Location = New System.Drawing.Point(33, 16)
        Me.rbtnUseAir.Name = "rbtnUseAir"
        Me.rbtnUseAir.Size = New System.Drawing.Size(80, 17)
        Me.rbtnUseAir.TabIndex = 0
        Me.rbtnUseAir.TabStop = True
        Me.rbtnUseAir.Tag = "CPagePanelTDMBackupTxt_rbtnUseAir"
        Me.rbtnUseAir.Text = "Use Air Link"
        Me.rbtnUseAir.UseVisualStyleBackColor = True
        '
        'CPagePanelTDMBackupMulti
        '
        Me.Name = "CPagePanelTDMBackupMulti"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlBackupMode.ResumeLayout(False)
        Me.grpEnabled.ResumeLayout(False)
        Me.grpEnabled.PerformLayout()
        Me.grpMainLink.ResumeLayout(False)
        Me.grpMainLink.PerformLayout()
        Me.pnlNotification.ResumeLayout(False)
        Me.pnlNotification.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackupMode As System.Windows.Forms.Panel
    Friend WithEvents grpMainLink As System.Windows.Forms.GroupBox
    Friend WithEvents grpEnabled As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnUseExternal As WmuxCommonCS.CRadioButton
    Friend WithEvents rbtnUseAir As WmuxCommonCS.CRadioButton
    Friend WithEvents chkCascaded As WmuxCommonCS.CCheckBox
    Friend WithEvents chkEnabled As WmuxCommonCS.CCheckBox
    Friend WithEvents lstCascaded As BraveRo.CListViewRadio
    Private WithEvents colheadRadio As System.Windows.Forms.ColumnHeader
    Private WithEvents colheadLocalSite As System.Windows.Forms.ColumnHeader
    Private WithEvents colheadRemoteSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblNotification As WmuxCommonCS.CLabelNotify
    Friend WithEvents pnlNotification As System.Windows.Forms.Panel

End Class
