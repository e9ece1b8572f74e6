<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelTDMBackup
    Inherits BraveRo.CPagePanel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not m_disposed Then
            If disposing Then
                RemoveHandlers()
                If (Not (components) Is Nothing) Then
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
        Me.components = New System.ComponentModel.Container
        Me.pnlBackupMode = New System.Windows.Forms.Panel
        Me.chkEnabled = New WmuxCommonCS.CCheckBox(Me.components)
        Me.grpMainLink = New System.Windows.Forms.GroupBox
        Me.rbtnUseExternal = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnUseAir = New WmuxCommonCS.CRadioButton(Me.components)
        Me.pnlBase.SuspendLayout()
        Me.pnlBackupMode.SuspendLayout()
        Me.grpMainLink.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlBackupMode)
        '
        'pnlBackupMode
        '
        Me.pnlBackupMode.Controls.Add(Me.chkEnabled)
        Me.pnlBackupMode.Controls.Add(Me.grpMainLink)
        Me.pnlBackupMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBackupMode.Location = New System.Drawing.Point(8, 8)
        Me.pnlBackupMode.Name = "pnlBackupMode"
        Me.pnlBackupMode.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlBackupMode.Size = New System.Drawing.Size(440, 208)
        Me.pnlBackupMode.TabIndex = 45
        '
        'chkEnabled
        '
        Me.chkEnabled.AutoSize = True
        Me.chkEnabled.IsReadOnly = False
        Me.chkEnabled.Location = New System.Drawing.Point(13, 90)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.Size = New System.Drawing.Size(99, 17)
        Me.chkEnabled.TabIndex = 2
        Me.chkEnabled.Tag = "CPagePanelTDMBackupTxt_chkEnabled"
        Me.chkEnabled.Text = "Enable Backup"
        Me.chkEnabled.UseVisualStyleBackColor = True
        '
        'grpMainLink
        '
        Me.grpMainLink.Controls.Add(Me.rbtnUseExternal)
        Me.grpMainLink.Controls.Add(Me.rbtnUseAir)
        Me.grpMainLink.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMainLink.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMainLink.Location = New System.Drawing.Point(13, 20)
        Me.grpMainLink.Name = "grpMainLink"
        Me.grpMainLink.Size = New System.Drawing.Size(415, 64)
        Me.grpMainLink.TabIndex = 43
        Me.grpMainLink.TabStop = False
        Me.grpMainLink.Tag = "CPagePanelTDMBackupTxt_grpMainLink"
        Me.grpMainLink.Text = "Main Link Selection"
        '
        'rbtnUseExternal
        '
        Me.rbtnUseExternal.AutoSize = True
        Me.rbtnUseExternal.IsReadOnly = False
        Me.rbtnUseExternal.Location = New System.Drawing.Point(18, 40)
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
        Me.rbtnUseAir.Location = New System.Drawing.Point(18, 17)
        Me.rbtnUseAir.Name = "rbtnUseAir"
        Me.rbtnUseAir.Size = New System.Drawing.Size(80, 17)
        Me.rbtnUseAir.TabIndex = 0
        Me.rbtnUseAir.TabStop = True
        Me.rbtnUseAir.Tag = "CPagePanelTDMBackupTxt_rbtnUseAir"
        Me.rbtnUseAir.Text = "Use Air Link"
        Me.rbtnUseAir.UseVisualStyleBackColor = True
        '
        'CPagePanelTDMBackup
        '
        Me.Name = "CPagePanelTDMBackup"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlBackupMode.ResumeLayout(False)
        Me.pnlBackupMode.PerformLayout()
        Me.grpMainLink.ResumeLayout(False)
        Me.grpMainLink.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBackupMode As System.Windows.Forms.Panel
    Friend WithEvents grpMainLink As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnUseExternal As WmuxCommonCS.CRadioButton
    Friend WithEvents rbtnUseAir As WmuxCommonCS.CRadioButton
    Friend WithEvents chkEnabled As WmuxCommonCS.CCheckBox
End Class
