<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAvailableChannels
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.lstAvailableChannels = New WmuxCommonCS.WmuxChannelListView
        Me.clmChannel = New System.Windows.Forms.ColumnHeader
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnCheckAll = New System.Windows.Forms.Button
        Me.btnUncheckAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lstAvailableChannels
        '
        Me.lstAvailableChannels.CheckBoxes = True
        Me.lstAvailableChannels.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmChannel})
        Me.lstAvailableChannels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAvailableChannels.IsReadOnly = False
        Me.lstAvailableChannels.LabelWrap = False
        Me.lstAvailableChannels.Location = New System.Drawing.Point(7, 4)
        Me.lstAvailableChannels.MultiSelect = False
        Me.lstAvailableChannels.Name = "lstAvailableChannels"
        Me.lstAvailableChannels.Size = New System.Drawing.Size(386, 107)
        Me.lstAvailableChannels.TabIndex = 0
        Me.lstAvailableChannels.UseCompatibleStateImageBehavior = False
        Me.lstAvailableChannels.View = System.Windows.Forms.View.List
        '
        'clmChannel
        '
        Me.clmChannel.Width = 76
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(229, 117)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 26)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Tag = "genTxt_btnOk"
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(314, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Tag = "genTxt_btnCancel"
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCheckAll
        '
        Me.btnCheckAll.Location = New System.Drawing.Point(7, 117)
        Me.btnCheckAll.Name = "btnCheckAll"
        Me.btnCheckAll.Size = New System.Drawing.Size(79, 26)
        Me.btnCheckAll.TabIndex = 3
        Me.btnCheckAll.Tag = "genTxt_btnSelectAll"
        Me.btnCheckAll.Text = "Select All"
        Me.btnCheckAll.UseVisualStyleBackColor = True
        '
        'btnUncheckAll
        '
        Me.btnUncheckAll.Location = New System.Drawing.Point(92, 117)
        Me.btnUncheckAll.Name = "btnUncheckAll"
        Me.btnUncheckAll.Size = New System.Drawing.Size(79, 26)
        Me.btnUncheckAll.TabIndex = 4
        Me.btnUncheckAll.Tag = "frmServicesConfigurationTxt_btnDisableAll"
        Me.btnUncheckAll.Text = "Clear All"
        Me.btnUncheckAll.UseVisualStyleBackColor = True
        '
        'frmAvailableChannels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 149)
        Me.Controls.Add(Me.btnUncheckAll)
        Me.Controls.Add(Me.btnCheckAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lstAvailableChannels)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAvailableChannels"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "frmAvailableChannelsTitle"
        Me.Text = "Available Channels List"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstAvailableChannels As WmuxCommonCS.WmuxChannelListView
    Friend WithEvents clmChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCheckAll As System.Windows.Forms.Button
    Friend WithEvents btnUncheckAll As System.Windows.Forms.Button
End Class
