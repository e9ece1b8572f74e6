<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelAntennaGain2000
    Inherits BraveRo.CPagePanel

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not m_disposed Then
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If
                m_disposed = True
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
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
        Me.btnConfigLocal = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnConfigRemote = New System.Windows.Forms.Button()
        Me.lblAntennaTypeStatus = New System.Windows.Forms.Label()
        Me.pbAntennaTypeStatus = New System.Windows.Forms.ProgressBar()
        Me.txpowerAntennaFieldsList = New BraveRo.ListViewFixedHeaders()
        Me.ColumnHeaderDemo = New System.Windows.Forms.ColumnHeader()
        Me.headerField = New System.Windows.Forms.ColumnHeader()
        Me.headerLocalSite = New System.Windows.Forms.ColumnHeader()
        Me.headerRemoteSite = New System.Windows.Forms.ColumnHeader()
        Me.grpAntTxMode = New System.Windows.Forms.GroupBox()
        Me.rbtnDiversity = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnMimo = New WmuxCommonCS.CRadioButton(Me.components)
        Me.grpAntStatus = New System.Windows.Forms.GroupBox()
        Me.pbxStatus = New System.Windows.Forms.PictureBox()
        Me.pnlBase.SuspendLayout()
        Me.grpAntTxMode.SuspendLayout()
        Me.grpAntStatus.SuspendLayout()
        CType(Me.pbxStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.grpAntStatus)
        Me.pnlBase.Controls.Add(Me.grpAntTxMode)
        Me.pnlBase.Controls.Add(Me.lblAntennaTypeStatus)
        Me.pnlBase.Controls.Add(Me.pbAntennaTypeStatus)
        Me.pnlBase.Controls.Add(Me.btnConfigRemote)
        Me.pnlBase.Controls.Add(Me.btnConfigLocal)
        Me.pnlBase.Controls.Add(Me.txpowerAntennaFieldsList)
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.pnlBase.Size = New System.Drawing.Size(476, 216)
        '
        'btnConfigLocal
        '
        Me.btnConfigLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnConfigLocal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnConfigLocal.Location = New System.Drawing.Point(202, 115)
        Me.btnConfigLocal.Name = "btnConfigLocal"
        Me.btnConfigLocal.Size = New System.Drawing.Size(92, 21)
        Me.btnConfigLocal.TabIndex = 1
        Me.btnConfigLocal.Tag = "genTxt_Configure1"
        Me.btnConfigLocal.Text = "Con&figure..."
        Me.btnConfigLocal.UseVisualStyleBackColor = True
        '
        'btnConfigRemote
        '
        Me.btnConfigRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnConfigRemote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnConfigRemote.Location = New System.Drawing.Point(330, 115)
        Me.btnConfigRemote.Name = "btnConfigRemote"
        Me.btnConfigRemote.Size = New System.Drawing.Size(92, 21)
        Me.btnConfigRemote.TabIndex = 2
        Me.btnConfigRemote.Tag = "genTxt_Configure2"
        Me.btnConfigRemote.Text = "Confi&gure..."
        Me.btnConfigRemote.UseVisualStyleBackColor = True
        '
        'lblAntennaTypeStatus
        '
        Me.lblAntennaTypeStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAntennaTypeStatus.Location = New System.Drawing.Point(20, 131)
        Me.lblAntennaTypeStatus.Name = "lblAntennaTypeStatus"
        Me.lblAntennaTypeStatus.Size = New System.Drawing.Size(161, 17)
        Me.lblAntennaTypeStatus.TabIndex = 110
        Me.lblAntennaTypeStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblAntennaTypeStatus.Visible = False
        '
        'pbAntennaTypeStatus
        '
        Me.pbAntennaTypeStatus.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pbAntennaTypeStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pbAntennaTypeStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.pbAntennaTypeStatus.Location = New System.Drawing.Point(20, 115)
        Me.pbAntennaTypeStatus.Maximum = 10
        Me.pbAntennaTypeStatus.Name = "pbAntennaTypeStatus"
        Me.pbAntennaTypeStatus.Size = New System.Drawing.Size(161, 14)
        Me.pbAntennaTypeStatus.TabIndex = 109
        Me.pbAntennaTypeStatus.Visible = False
        '
        'txpowerAntennaFieldsList
        '
        Me.txpowerAntennaFieldsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderDemo, Me.headerField, Me.headerLocalSite, Me.headerRemoteSite})
        Me.txpowerAntennaFieldsList.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txpowerAntennaFieldsList.GridLines = True
        Me.txpowerAntennaFieldsList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.txpowerAntennaFieldsList.Location = New System.Drawing.Point(20, 4)
        Me.txpowerAntennaFieldsList.LockColumnSize = False
        Me.txpowerAntennaFieldsList.MultiSelect = False
        Me.txpowerAntennaFieldsList.Name = "txpowerAntennaFieldsList"
        Me.txpowerAntennaFieldsList.ShowItemToolTips = True
        Me.txpowerAntennaFieldsList.Size = New System.Drawing.Size(420, 105)
        Me.txpowerAntennaFieldsList.TabIndex = 0
        Me.txpowerAntennaFieldsList.UseCompatibleStateImageBehavior = False
        Me.txpowerAntennaFieldsList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderDemo
        '
        Me.ColumnHeaderDemo.DisplayIndex = 3
        Me.ColumnHeaderDemo.Width = 0
        '
        'headerField
        '
        Me.headerField.DisplayIndex = 0
        Me.headerField.Text = ""
        Me.headerField.Width = 180
        '
        'headerLocalSite
        '
        Me.headerLocalSite.DisplayIndex = 1
        Me.headerLocalSite.Tag = "genTxt_LocalSite"
        Me.headerLocalSite.Text = "Site 1"
        Me.headerLocalSite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.headerLocalSite.Width = 118
        '
        'headerRemoteSite
        '
        Me.headerRemoteSite.DisplayIndex = 2
        Me.headerRemoteSite.Tag = "genTxt_RemoteSite"
        Me.headerRemoteSite.Text = "Site 2"
        Me.headerRemoteSite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.headerRemoteSite.Width = 118
        '
        'grpAntTxMode
        '
        Me.grpAntTxMode.Controls.Add(Me.rbtnDiversity)
        Me.grpAntTxMode.Controls.Add(Me.rbtnMimo)
        Me.grpAntTxMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAntTxMode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpAntTxMode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpAntTxMode.Location = New System.Drawing.Point(20, 151)
        Me.grpAntTxMode.Name = "grpAntTxMode"
        Me.grpAntTxMode.Size = New System.Drawing.Size(161, 49)
        Me.grpAntTxMode.TabIndex = 111
        Me.grpAntTxMode.TabStop = False
        Me.grpAntTxMode.Tag = "CPagePanelAntennaGain2000Txt_grpAntTxMode"
        Me.grpAntTxMode.Text = "Dual Antenna Mode"
        Me.grpAntTxMode.Visible = False
        '
        'rbtnDiversity
        '
        Me.rbtnDiversity.AutoSize = True
        Me.rbtnDiversity.IsReadOnly = False
        Me.rbtnDiversity.Location = New System.Drawing.Point(77, 20)
        Me.rbtnDiversity.Name = "rbtnDiversity"
        Me.rbtnDiversity.Size = New System.Drawing.Size(67, 17)
        Me.rbtnDiversity.TabIndex = 1
        Me.rbtnDiversity.TabStop = True
        Me.rbtnDiversity.Tag = "CPagePanelAntennaGain2000Txt_rbtnDiversity"
        Me.rbtnDiversity.Text = "Diversity"
        Me.rbtnDiversity.UseVisualStyleBackColor = True
        '
        'rbtnMimo
        '
        Me.rbtnMimo.AutoSize = True
        Me.rbtnMimo.IsReadOnly = False
        Me.rbtnMimo.Location = New System.Drawing.Point(18, 19)
        Me.rbtnMimo.Name = "rbtnMimo"
        Me.rbtnMimo.Size = New System.Drawing.Size(53, 17)
        Me.rbtnMimo.TabIndex = 0
        Me.rbtnMimo.TabStop = True
        Me.rbtnMimo.Tag = "CPagePanelAntennaGain2000Txt_rbtnMimo"
        Me.rbtnMimo.Text = "MIMO"
        Me.rbtnMimo.UseVisualStyleBackColor = True
        '
        'grpAntStatus
        '
        Me.grpAntStatus.Controls.Add(Me.pbxStatus)
        Me.grpAntStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAntStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpAntStatus.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grpAntStatus.Location = New System.Drawing.Point(202, 151)
        Me.grpAntStatus.Name = "grpAntStatus"
        Me.grpAntStatus.Size = New System.Drawing.Size(220, 49)
        Me.grpAntStatus.TabIndex = 112
        Me.grpAntStatus.TabStop = False
        Me.grpAntStatus.Tag = "CPagePanelAntennaGain2000Txt_grpAntStatus"
        Me.grpAntStatus.Text = "Antenna Configuration"
        Me.grpAntStatus.Visible = False
        '
        'pbxStatus
        '
        Me.pbxStatus.BackColor = System.Drawing.SystemColors.Control
        Me.pbxStatus.Location = New System.Drawing.Point(62, 14)
        Me.pbxStatus.Name = "pbxStatus"
        Me.pbxStatus.Size = New System.Drawing.Size(97, 31)
        Me.pbxStatus.TabIndex = 0
        Me.pbxStatus.TabStop = False
        '
        'CPagePanelAntennaGain2000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "CPagePanelAntennaGain2000"
        Me.Size = New System.Drawing.Size(479, 219)
        Me.pnlBase.ResumeLayout(False)
        Me.grpAntTxMode.ResumeLayout(False)
        Me.grpAntTxMode.PerformLayout()
        Me.grpAntStatus.ResumeLayout(False)
        CType(Me.pbxStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txpowerAntennaFieldsList As BraveRo.ListViewFixedHeaders
    Friend WithEvents headerField As System.Windows.Forms.ColumnHeader
    Friend WithEvents headerLocalSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents headerRemoteSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderDemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnConfigRemote As System.Windows.Forms.Button
    Friend WithEvents btnConfigLocal As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblAntennaTypeStatus As System.Windows.Forms.Label
    Friend WithEvents pbAntennaTypeStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents grpAntTxMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbtnMimo As WmuxCommonCS.CRadioButton
    Friend WithEvents rbtnDiversity As WmuxCommonCS.CRadioButton
    Friend WithEvents grpAntStatus As System.Windows.Forms.GroupBox
    Friend WithEvents pbxStatus As System.Windows.Forms.PictureBox

End Class
