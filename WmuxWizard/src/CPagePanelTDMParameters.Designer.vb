<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelTDMParameters
    Inherits BraveRo.CPagePanel

    'Panel overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
            If Not ctlTDMPorts Is Nothing Then
                ctlTDMPorts.Dispose()
                ctlTDMPorts = Nothing
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CPagePanelTDMParameters))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlMasterClock = New System.Windows.Forms.Panel
        Me.grpMasterClock = New System.Windows.Forms.GroupBox
        Me.lblMasterClockNotification = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.pnlLineCode = New WmuxCommonCS.PanelEx
        Me.grpLineCode = New System.Windows.Forms.GroupBox
        Me.pnlLineCodeInternal = New System.Windows.Forms.Panel
        Me.rbtnAMI = New WmuxCommonCS.CRadioButton(Me.components)
        Me.rbtnB8ZS = New WmuxCommonCS.CRadioButton(Me.components)
        Me.pnlLineInterface = New System.Windows.Forms.Panel
        Me.cbxInterfaceRemote = New WmuxCommonCS.CComboBox(Me.components)
        Me.cbxInterfaceLocal = New WmuxCommonCS.CComboBox(Me.components)
        Me.lblInterfaceRemote = New System.Windows.Forms.Label
        Me.lblInterfaceLocal = New System.Windows.Forms.Label
        Me.pnlTxClock = New System.Windows.Forms.Panel
        Me.grpTxClock = New System.Windows.Forms.GroupBox
        Me.pnlTDMPorts = New System.Windows.Forms.Panel
        Me.tlsTxClock = New System.Windows.Forms.ToolStrip
        Me.tlsBtnConfigure = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuItmTT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmLR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmRL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmIR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuItmRI = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tlsBtnSelectAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tlsBtnDeselect = New System.Windows.Forms.ToolStripButton
        Me.pnlPorts = New System.Windows.Forms.Panel
        Me.mnuTT = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuIR = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRI = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlBase.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlMasterClock.SuspendLayout()
        Me.grpMasterClock.SuspendLayout()
        Me.pnlLineCode.SuspendLayout()
        Me.grpLineCode.SuspendLayout()
        Me.pnlLineCodeInternal.SuspendLayout()
        Me.pnlLineInterface.SuspendLayout()
        Me.pnlTxClock.SuspendLayout()
        Me.grpTxClock.SuspendLayout()
        Me.pnlTDMPorts.SuspendLayout()
        Me.tlsTxClock.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlMain)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlMasterClock)
        Me.pnlMain.Controls.Add(Me.pnlLineCode)
        Me.pnlMain.Controls.Add(Me.pnlTxClock)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(8, 8)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(440, 214)
        Me.pnlMain.TabIndex = 0
        '
        'pnlMasterClock
        '
        Me.pnlMasterClock.Controls.Add(Me.grpMasterClock)
        Me.pnlMasterClock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMasterClock.Location = New System.Drawing.Point(0, 122)
        Me.pnlMasterClock.Name = "pnlMasterClock"
        Me.pnlMasterClock.Size = New System.Drawing.Size(440, 45)
        Me.pnlMasterClock.TabIndex = 2
        '
        'grpMasterClock
        '
        Me.grpMasterClock.Controls.Add(Me.lblMasterClockNotification)
        Me.grpMasterClock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMasterClock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpMasterClock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpMasterClock.Location = New System.Drawing.Point(0, 0)
        Me.grpMasterClock.Name = "grpMasterClock"
        Me.grpMasterClock.Size = New System.Drawing.Size(440, 45)
        Me.grpMasterClock.TabIndex = 0
        Me.grpMasterClock.TabStop = False
        Me.grpMasterClock.Tag = "CPagePanelTDMParametersTxt_grpMasterClock"
        Me.grpMasterClock.Text = "Master Clock"
        '
        'lblMasterClockNotification
        '
        Me.lblMasterClockNotification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblMasterClockNotification.Image = CType(resources.GetObject("lblMasterClockNotification.Image"), System.Drawing.Image)
        Me.lblMasterClockNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMasterClockNotification.Location = New System.Drawing.Point(100, 17)
        Me.lblMasterClockNotification.Name = "lblMasterClockNotification"
        Me.lblMasterClockNotification.Size = New System.Drawing.Size(241, 21)
        Me.lblMasterClockNotification.TabIndex = 13
        Me.lblMasterClockNotification.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMasterClockNotification.TooltipText = ""
        '
        'pnlLineCode
        '
        Me.pnlLineCode.Controls.Add(Me.grpLineCode)
        Me.pnlLineCode.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLineCode.Location = New System.Drawing.Point(0, 167)
        Me.pnlLineCode.Name = "pnlLineCode"
        Me.pnlLineCode.Size = New System.Drawing.Size(440, 47)
        Me.pnlLineCode.TabIndex = 1
        '
        'grpLineCode
        '
        Me.grpLineCode.Controls.Add(Me.pnlLineCodeInternal)
        Me.grpLineCode.Controls.Add(Me.pnlLineInterface)
        Me.grpLineCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLineCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpLineCode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpLineCode.Location = New System.Drawing.Point(0, 0)
        Me.grpLineCode.Name = "grpLineCode"
        Me.grpLineCode.Size = New System.Drawing.Size(440, 47)
        Me.grpLineCode.TabIndex = 29
        Me.grpLineCode.TabStop = False
        Me.grpLineCode.Tag = "CPagePanelTDMParametersTxt_grpLineCode"
        Me.grpLineCode.Text = "Line Code"
        '
        'pnlLineCodeInternal
        '
        Me.pnlLineCodeInternal.Controls.Add(Me.rbtnAMI)
        Me.pnlLineCodeInternal.Controls.Add(Me.rbtnB8ZS)
        Me.pnlLineCodeInternal.Location = New System.Drawing.Point(6, 17)
        Me.pnlLineCodeInternal.Name = "pnlLineCodeInternal"
        Me.pnlLineCodeInternal.Size = New System.Drawing.Size(129, 24)
        Me.pnlLineCodeInternal.TabIndex = 4
        '
        'rbtnAMI
        '
        Me.rbtnAMI.AutoSize = True
        Me.rbtnAMI.IsReadOnly = False
        Me.rbtnAMI.Location = New System.Drawing.Point(74, 4)
        Me.rbtnAMI.Name = "rbtnAMI"
        Me.rbtnAMI.Size = New System.Drawing.Size(44, 17)
        Me.rbtnAMI.TabIndex = 2
        Me.rbtnAMI.TabStop = True
        Me.rbtnAMI.Tag = "CPagePanelTDMParametersTxt_rbtnAMI"
        Me.rbtnAMI.Text = "AMI"
        Me.rbtnAMI.UseVisualStyleBackColor = True
        '
        'rbtnB8ZS
        '
        Me.rbtnB8ZS.AutoSize = True
        Me.rbtnB8ZS.IsReadOnly = False
        Me.rbtnB8ZS.Location = New System.Drawing.Point(10, 4)
        Me.rbtnB8ZS.Name = "rbtnB8ZS"
        Me.rbtnB8ZS.Size = New System.Drawing.Size(49, 17)
        Me.rbtnB8ZS.TabIndex = 1
        Me.rbtnB8ZS.TabStop = True
        Me.rbtnB8ZS.Tag = "CPagePanelTDMParametersTxt_rbtnB8ZS"
        Me.rbtnB8ZS.Text = "B8ZS"
        Me.rbtnB8ZS.UseVisualStyleBackColor = True
        '
        'pnlLineInterface
        '
        Me.pnlLineInterface.Controls.Add(Me.cbxInterfaceRemote)
        Me.pnlLineInterface.Controls.Add(Me.cbxInterfaceLocal)
        Me.pnlLineInterface.Controls.Add(Me.lblInterfaceRemote)
        Me.pnlLineInterface.Controls.Add(Me.lblInterfaceLocal)
        Me.pnlLineInterface.Location = New System.Drawing.Point(141, 8)
        Me.pnlLineInterface.Name = "pnlLineInterface"
        Me.pnlLineInterface.Size = New System.Drawing.Size(296, 36)
        Me.pnlLineInterface.TabIndex = 3
        Me.pnlLineInterface.Visible = False
        '
        'cbxInterfaceRemote
        '
        Me.cbxInterfaceRemote.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxInterfaceRemote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbxInterfaceRemote.FormattingEnabled = True
        Me.cbxInterfaceRemote.IsReadOnly = False
        Me.cbxInterfaceRemote.Location = New System.Drawing.Point(150, 15)
        Me.cbxInterfaceRemote.Name = "cbxInterfaceRemote"
        Me.cbxInterfaceRemote.Size = New System.Drawing.Size(140, 21)
        Me.cbxInterfaceRemote.TabIndex = 3
        Me.cbxInterfaceRemote.Text = Nothing
        '
        'cbxInterfaceLocal
        '
        Me.cbxInterfaceLocal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxInterfaceLocal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cbxInterfaceLocal.FormattingEnabled = True
        Me.cbxInterfaceLocal.IsReadOnly = False
        Me.cbxInterfaceLocal.Location = New System.Drawing.Point(3, 15)
        Me.cbxInterfaceLocal.Name = "cbxInterfaceLocal"
        Me.cbxInterfaceLocal.Size = New System.Drawing.Size(140, 21)
        Me.cbxInterfaceLocal.TabIndex = 2
        Me.cbxInterfaceLocal.Text = Nothing
        '
        'lblInterfaceRemote
        '
        Me.lblInterfaceRemote.Location = New System.Drawing.Point(150, 1)
        Me.lblInterfaceRemote.Name = "lblInterfaceRemote"
        Me.lblInterfaceRemote.Size = New System.Drawing.Size(140, 13)
        Me.lblInterfaceRemote.TabIndex = 1
        Me.lblInterfaceRemote.Text = "Label2"
        Me.lblInterfaceRemote.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblInterfaceLocal
        '
        Me.lblInterfaceLocal.Location = New System.Drawing.Point(3, 1)
        Me.lblInterfaceLocal.Name = "lblInterfaceLocal"
        Me.lblInterfaceLocal.Size = New System.Drawing.Size(140, 13)
        Me.lblInterfaceLocal.TabIndex = 0
        Me.lblInterfaceLocal.Text = "Label1"
        Me.lblInterfaceLocal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnlTxClock
        '
        Me.pnlTxClock.Controls.Add(Me.grpTxClock)
        Me.pnlTxClock.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTxClock.Location = New System.Drawing.Point(0, 0)
        Me.pnlTxClock.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTxClock.Name = "pnlTxClock"
        Me.pnlTxClock.Size = New System.Drawing.Size(440, 122)
        Me.pnlTxClock.TabIndex = 0
        '
        'grpTxClock
        '
        Me.grpTxClock.Controls.Add(Me.pnlTDMPorts)
        Me.grpTxClock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpTxClock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpTxClock.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpTxClock.Location = New System.Drawing.Point(0, 0)
        Me.grpTxClock.Margin = New System.Windows.Forms.Padding(0)
        Me.grpTxClock.Name = "grpTxClock"
        Me.grpTxClock.Size = New System.Drawing.Size(440, 122)
        Me.grpTxClock.TabIndex = 1
        Me.grpTxClock.TabStop = False
        Me.grpTxClock.Tag = "CPagePanelTDMParametersTxt_grpTxClock"
        Me.grpTxClock.Text = "TX Clock "
        '
        'pnlTDMPorts
        '
        Me.pnlTDMPorts.Controls.Add(Me.tlsTxClock)
        Me.pnlTDMPorts.Controls.Add(Me.pnlPorts)
        Me.pnlTDMPorts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTDMPorts.Location = New System.Drawing.Point(3, 17)
        Me.pnlTDMPorts.Name = "pnlTDMPorts"
        Me.pnlTDMPorts.Size = New System.Drawing.Size(434, 102)
        Me.pnlTDMPorts.TabIndex = 2
        '
        'tlsTxClock
        '
        Me.tlsTxClock.BackColor = System.Drawing.SystemColors.Control
        Me.tlsTxClock.CanOverflow = False
        Me.tlsTxClock.Dock = System.Windows.Forms.DockStyle.None
        Me.tlsTxClock.GripMargin = New System.Windows.Forms.Padding(0)
        Me.tlsTxClock.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tlsTxClock.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsBtnConfigure, Me.ToolStripSeparator1, Me.tlsBtnSelectAll, Me.ToolStripSeparator2, Me.tlsBtnDeselect})
        Me.tlsTxClock.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.tlsTxClock.Location = New System.Drawing.Point(323, 10)
        Me.tlsTxClock.Name = "tlsTxClock"
        Me.tlsTxClock.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tlsTxClock.Size = New System.Drawing.Size(100, 80)
        Me.tlsTxClock.TabIndex = 0
        Me.tlsTxClock.Text = "ToolStrip1"
        '
        'tlsBtnConfigure
        '
        Me.tlsBtnConfigure.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tlsBtnConfigure.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItmTT, Me.mnuItmLR, Me.mnuItmRL, Me.mnuItmIR, Me.mnuItmRI})
        Me.tlsBtnConfigure.Image = CType(resources.GetObject("tlsBtnConfigure.Image"), System.Drawing.Image)
        Me.tlsBtnConfigure.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlsBtnConfigure.Name = "tlsBtnConfigure"
        Me.tlsBtnConfigure.Size = New System.Drawing.Size(98, 19)
        Me.tlsBtnConfigure.Tag = "genTxt_tlsBtnConfigure"
        Me.tlsBtnConfigure.Text = "Co&nfigure"
        '
        'mnuItmTT
        '
        Me.mnuItmTT.Name = "mnuItmTT"
        Me.mnuItmTT.Size = New System.Drawing.Size(211, 22)
        Me.mnuItmTT.Tag = "CPagePanelTDMParametersTxt_mnuTT"
        Me.mnuItmTT.Text = "Transparent - Transparent"
        '
        'mnuItmLR
        '
        Me.mnuItmLR.Name = "mnuItmLR"
        Me.mnuItmLR.Size = New System.Drawing.Size(211, 22)
        Me.mnuItmLR.Tag = "CPagePanelTDMParametersTxt_mnuLR"
        Me.mnuItmLR.Text = "Loop Timed - Recovered"
        '
        'mnuItmRL
        '
        Me.mnuItmRL.Name = "mnuItmRL"
        Me.mnuItmRL.Size = New System.Drawing.Size(211, 22)
        Me.mnuItmRL.Tag = "CPagePanelTDMParametersTxt_mnuRL"
        Me.mnuItmRL.Text = "Recovered - Loop Timed"
        '
        'mnuItmIR
        '
        Me.mnuItmIR.Name = "mnuItmIR"
        Me.mnuItmIR.Size = New System.Drawing.Size(211, 22)
        Me.mnuItmIR.Tag = "CPagePanelTDMParametersTxt_mnuIR"
        Me.mnuItmIR.Text = "Internal - Recovered"
        '
        'mnuItmRI
        '
        Me.mnuItmRI.Name = "mnuItmRI"
        Me.mnuItmRI.Size = New System.Drawing.Size(211, 22)
        Me.mnuItmRI.Tag = "CPagePanelTDMParametersTxt_mnuRI"
        Me.mnuItmRI.Text = "Recovered - Internal"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(98, 6)
        '
        'tlsBtnSelectAll
        '
        Me.tlsBtnSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tlsBtnSelectAll.Image = CType(resources.GetObject("tlsBtnSelectAll.Image"), System.Drawing.Image)
        Me.tlsBtnSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlsBtnSelectAll.Name = "tlsBtnSelectAll"
        Me.tlsBtnSelectAll.Size = New System.Drawing.Size(98, 19)
        Me.tlsBtnSelectAll.Tag = "genTxt_tlsBtnSelectMax"
        Me.tlsBtnSelectAll.Text = "&Select Maximum"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(98, 6)
        '
        'tlsBtnDeselect
        '
        Me.tlsBtnDeselect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tlsBtnDeselect.Image = CType(resources.GetObject("tlsBtnDeselect.Image"), System.Drawing.Image)
        Me.tlsBtnDeselect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tlsBtnDeselect.Name = "tlsBtnDeselect"
        Me.tlsBtnDeselect.Size = New System.Drawing.Size(98, 19)
        Me.tlsBtnDeselect.Tag = "genTxt_tlsBtnDeselectAll"
        Me.tlsBtnDeselect.Text = "&Deselect All"
        '
        'pnlPorts
        '
        Me.pnlPorts.Location = New System.Drawing.Point(19, 3)
        Me.pnlPorts.Name = "pnlPorts"
        Me.pnlPorts.Size = New System.Drawing.Size(280, 96)
        Me.pnlPorts.TabIndex = 2
        '
        'mnuTT
        '
        Me.mnuTT.Name = "mnuTT"
        Me.mnuTT.Size = New System.Drawing.Size(202, 22)
        Me.mnuTT.Tag = "CPagePanelTDMParametersTxt_mnuTT"
        Me.mnuTT.Text = "Transparent - Transparent"
        '
        'mnuLR
        '
        Me.mnuLR.Name = "mnuLR"
        Me.mnuLR.Size = New System.Drawing.Size(202, 22)
        Me.mnuLR.Tag = "CPagePanelTDMParametersTxt_mnuLR"
        Me.mnuLR.Text = "Loop Timed - Recovered"
        '
        'mnuRL
        '
        Me.mnuRL.Name = "mnuRL"
        Me.mnuRL.Size = New System.Drawing.Size(202, 22)
        Me.mnuRL.Tag = "CPagePanelTDMParametersTxt_mnuRL"
        Me.mnuRL.Text = "Recovered - Loop Timed"
        '
        'mnuIR
        '
        Me.mnuIR.Name = "mnuIR"
        Me.mnuIR.Size = New System.Drawing.Size(202, 22)
        Me.mnuIR.Tag = "CPagePanelTDMParametersTxt_mnuIR"
        Me.mnuIR.Text = "Internal - Recovered"
        '
        'mnuRI
        '
        Me.mnuRI.Name = "mnuRI"
        Me.mnuRI.Size = New System.Drawing.Size(202, 22)
        Me.mnuRI.Tag = "CPagePanelTDMParametersTxt_mnuRI"
        Me.mnuRI.Text = "Recovered - Internal"
        '
        'CPagePanelTDMParameters
        '
        Me.Name = "CPagePanelTDMParameters"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMasterClock.ResumeLayout(False)
        Me.grpMasterClock.ResumeLayout(False)
        Me.pnlLineCode.ResumeLayout(False)
        Me.grpLineCode.ResumeLayout(False)
        Me.pnlLineCodeInternal.ResumeLayout(False)
        Me.pnlLineCodeInternal.PerformLayout()
        Me.pnlLineInterface.ResumeLayout(False)
        Me.pnlTxClock.ResumeLayout(False)
        Me.grpTxClock.ResumeLayout(False)
        Me.pnlTDMPorts.ResumeLayout(False)
        Me.pnlTDMPorts.PerformLayout()
        Me.tlsTxClock.ResumeLayout(False)
        Me.tlsTxClock.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlLineCode As WmuxCommonCS.PanelEx
    Friend WithEvents pnlTxClock As System.Windows.Forms.Panel
    Friend WithEvents grpTxClock As System.Windows.Forms.GroupBox
    Friend WithEvents tlsTxClock As System.Windows.Forms.ToolStrip
    Friend WithEvents tlsBtnSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsBtnConfigure As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuItmTT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmLR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmRL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItmRI As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents grpLineCode As System.Windows.Forms.GroupBox
    Private WithEvents rbtnAMI As WmuxCommonCS.CRadioButton
    Private WithEvents rbtnB8ZS As WmuxCommonCS.CRadioButton
    Friend WithEvents pnlTDMPorts As System.Windows.Forms.Panel
    Friend WithEvents pnlPorts As System.Windows.Forms.Panel
    Friend WithEvents pnlMasterClock As System.Windows.Forms.Panel
    Friend WithEvents grpMasterClock As System.Windows.Forms.GroupBox
    Friend WithEvents lblMasterClockNotification As WmuxCommonCS.CLabelNotify
    Friend WithEvents mnuTT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsBtnDeselect As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlLineInterface As System.Windows.Forms.Panel
    Friend WithEvents lblInterfaceRemote As System.Windows.Forms.Label
    Friend WithEvents lblInterfaceLocal As System.Windows.Forms.Label
    Friend WithEvents cbxInterfaceRemote As WmuxCommonCS.CComboBox
    Friend WithEvents cbxInterfaceLocal As WmuxCommonCS.CComboBox
    Friend WithEvents pnlLineCodeInternal As System.Windows.Forms.Panel

End Class
