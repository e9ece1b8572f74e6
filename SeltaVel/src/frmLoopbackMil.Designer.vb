<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLoopbackMil
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblLocal As System.Windows.Forms.Label
    Friend WithEvents lblRemote As System.Windows.Forms.Label
    Friend WithEvents lblFirst As System.Windows.Forms.Label
    Public WithEvents lbRTrunk1 As WmuxCommonCS.WmLoopbackSelect
    Public WithEvents lbLTrunk1 As WmuxCommonCS.WmLoopbackSelect
    Friend WithEvents lblSecond As System.Windows.Forms.Label
    Public WithEvents lbRTrunk2 As WmuxCommonCS.WmLoopbackSelect
    Public WithEvents lbLTrunk2 As WmuxCommonCS.WmLoopbackSelect
    Friend WithEvents pnlFirst As System.Windows.Forms.Panel
    Friend WithEvents pnlSecond As System.Windows.Forms.Panel
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents epLBack As System.Windows.Forms.ErrorProvider
    Public WithEvents lbLTrunk4 As WmuxCommonCS.WmLoopbackSelect
    Public WithEvents lbLTrunk3 As WmuxCommonCS.WmLoopbackSelect
    Public WithEvents lbRTrunk4 As WmuxCommonCS.WmLoopbackSelect
    Public WithEvents lbRTrunk3 As WmuxCommonCS.WmLoopbackSelect
    Friend WithEvents lblFourth As System.Windows.Forms.Label
    Friend WithEvents lblThird As System.Windows.Forms.Label
    Friend WithEvents pnlFourth As System.Windows.Forms.Panel
    Friend WithEvents lblNotification As WmuxCommonCS.CLabelNotify
    Friend WithEvents pnlThird As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLoopbackMil))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblLocal = New System.Windows.Forms.Label()
        Me.lblRemote = New System.Windows.Forms.Label()
        Me.pnlFirst = New System.Windows.Forms.Panel()
        Me.lblFirst = New System.Windows.Forms.Label()
        Me.lbRTrunk1 = New WmuxCommonCS.WmLoopbackSelect()
        Me.lbLTrunk1 = New WmuxCommonCS.WmLoopbackSelect()
        Me.pnlSecond = New System.Windows.Forms.Panel()
        Me.lblSecond = New System.Windows.Forms.Label()
        Me.lbRTrunk2 = New WmuxCommonCS.WmLoopbackSelect()
        Me.lbLTrunk2 = New WmuxCommonCS.WmLoopbackSelect()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.epLBack = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlFourth = New System.Windows.Forms.Panel()
        Me.lblFourth = New System.Windows.Forms.Label()
        Me.lbRTrunk4 = New WmuxCommonCS.WmLoopbackSelect()
        Me.lbLTrunk4 = New WmuxCommonCS.WmLoopbackSelect()
        Me.pnlThird = New System.Windows.Forms.Panel()
        Me.lblThird = New System.Windows.Forms.Label()
        Me.lbRTrunk3 = New WmuxCommonCS.WmLoopbackSelect()
        Me.lbLTrunk3 = New WmuxCommonCS.WmLoopbackSelect()
        Me.lblNotification = New WmuxCommonCS.CLabelNotify(Me.components)
        Me.pnlFirst.SuspendLayout()
        Me.pnlSecond.SuspendLayout()
        CType(Me.epLBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFourth.SuspendLayout()
        Me.pnlThird.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(383, 215)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 25)
        Me.cmdCancel.TabIndex = 3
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
        Me.cmdOk.Location = New System.Drawing.Point(295, 215)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(79, 25)
        Me.cmdOk.TabIndex = 2
        Me.cmdOk.Tag = "genTxt_btnOk"
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = False
        '
        'lblLocal
        '
        Me.lblLocal.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocal.Location = New System.Drawing.Point(125, 9)
        Me.lblLocal.Name = "lblLocal"
        Me.lblLocal.Size = New System.Drawing.Size(147, 18)
        Me.lblLocal.TabIndex = 10
        Me.lblLocal.Tag = "genTxt_LocalSite"
        Me.lblLocal.Text = "Site1"
        '
        'lblRemote
        '
        Me.lblRemote.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemote.Location = New System.Drawing.Point(287, 9)
        Me.lblRemote.Name = "lblRemote"
        Me.lblRemote.Size = New System.Drawing.Size(147, 18)
        Me.lblRemote.TabIndex = 13
        Me.lblRemote.Tag = "genTxt_RemoteSite"
        Me.lblRemote.Text = "Site2"
        '
        'pnlFirst
        '
        Me.pnlFirst.Controls.Add(Me.lblFirst)
        Me.pnlFirst.Controls.Add(Me.lbRTrunk1)
        Me.pnlFirst.Controls.Add(Me.lbLTrunk1)
        Me.pnlFirst.Location = New System.Drawing.Point(21, 30)
        Me.pnlFirst.Name = "pnlFirst"
        Me.pnlFirst.Size = New System.Drawing.Size(424, 34)
        Me.pnlFirst.TabIndex = 0
        Me.pnlFirst.Visible = False
        '
        'lblFirst
        '
        Me.lblFirst.AutoSize = True
        Me.lblFirst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirst.Location = New System.Drawing.Point(9, 5)
        Me.lblFirst.Name = "lblFirst"
        Me.lblFirst.Size = New System.Drawing.Size(58, 13)
        Me.lblFirst.TabIndex = 1
        Me.lblFirst.Tag = "frmLoopbackMilTxt_lblFirst"
        Me.lblFirst.Text = "First Trunk"
        '
        'lbRTrunk1
        '
        Me.lbRTrunk1.Location = New System.Drawing.Point(264, 4)
        Me.lbRTrunk1.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbRTrunk1.Name = "lbRTrunk1"
        Me.lbRTrunk1.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidRT
        Me.lbRTrunk1.Size = New System.Drawing.Size(139, 25)
        Me.lbRTrunk1.TabIndex = 1
        '
        'lbLTrunk1
        '
        Me.lbLTrunk1.Location = New System.Drawing.Point(104, 4)
        Me.lbLTrunk1.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbLTrunk1.Name = "lbLTrunk1"
        Me.lbLTrunk1.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidBSU
        Me.lbLTrunk1.Size = New System.Drawing.Size(139, 25)
        Me.lbLTrunk1.TabIndex = 0
        '
        'pnlSecond
        '
        Me.pnlSecond.Controls.Add(Me.lblSecond)
        Me.pnlSecond.Controls.Add(Me.lbRTrunk2)
        Me.pnlSecond.Controls.Add(Me.lbLTrunk2)
        Me.pnlSecond.Location = New System.Drawing.Point(21, 78)
        Me.pnlSecond.Name = "pnlSecond"
        Me.pnlSecond.Size = New System.Drawing.Size(424, 34)
        Me.pnlSecond.TabIndex = 1
        Me.pnlSecond.Visible = False
        '
        'lblSecond
        '
        Me.lblSecond.AutoSize = True
        Me.lblSecond.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSecond.Location = New System.Drawing.Point(9, 6)
        Me.lblSecond.Name = "lblSecond"
        Me.lblSecond.Size = New System.Drawing.Size(72, 13)
        Me.lblSecond.TabIndex = 2
        Me.lblSecond.Tag = "frmLoopbackMilTxt_lblSecond"
        Me.lblSecond.Text = "Second Trunk"
        '
        'lbRTrunk2
        '
        Me.lbRTrunk2.Location = New System.Drawing.Point(264, 5)
        Me.lbRTrunk2.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbRTrunk2.Name = "lbRTrunk2"
        Me.lbRTrunk2.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidRT
        Me.lbRTrunk2.Size = New System.Drawing.Size(139, 25)
        Me.lbRTrunk2.TabIndex = 1
        '
        'lbLTrunk2
        '
        Me.lbLTrunk2.Location = New System.Drawing.Point(104, 5)
        Me.lbLTrunk2.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbLTrunk2.Name = "lbLTrunk2"
        Me.lbLTrunk2.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidBSU
        Me.lbLTrunk2.Size = New System.Drawing.Size(139, 25)
        Me.lbLTrunk2.TabIndex = 0
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.White
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        '
        'epLBack
        '
        Me.epLBack.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.epLBack.ContainerControl = Me
        '
        'pnlFourth
        '
        Me.pnlFourth.Controls.Add(Me.lblFourth)
        Me.pnlFourth.Controls.Add(Me.lbRTrunk4)
        Me.pnlFourth.Controls.Add(Me.lbLTrunk4)
        Me.pnlFourth.Location = New System.Drawing.Point(21, 175)
        Me.pnlFourth.Name = "pnlFourth"
        Me.pnlFourth.Size = New System.Drawing.Size(424, 34)
        Me.pnlFourth.TabIndex = 15
        Me.pnlFourth.Visible = False
        '
        'lblFourth
        '
        Me.lblFourth.AutoSize = True
        Me.lblFourth.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFourth.Location = New System.Drawing.Point(9, 6)
        Me.lblFourth.Name = "lblFourth"
        Me.lblFourth.Size = New System.Drawing.Size(69, 13)
        Me.lblFourth.TabIndex = 2
        Me.lblFourth.Tag = "frmLoopbackMilTxt_lblFourth"
        Me.lblFourth.Text = "Fourth Trunk"
        '
        'lbRTrunk4
        '
        Me.lbRTrunk4.Location = New System.Drawing.Point(264, 5)
        Me.lbRTrunk4.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbRTrunk4.Name = "lbRTrunk4"
        Me.lbRTrunk4.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidRT
        Me.lbRTrunk4.Size = New System.Drawing.Size(139, 25)
        Me.lbRTrunk4.TabIndex = 1
        '
        'lbLTrunk4
        '
        Me.lbLTrunk4.Location = New System.Drawing.Point(104, 5)
        Me.lbLTrunk4.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbLTrunk4.Name = "lbLTrunk4"
        Me.lbLTrunk4.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidBSU
        Me.lbLTrunk4.Size = New System.Drawing.Size(139, 25)
        Me.lbLTrunk4.TabIndex = 0
        '
        'pnlThird
        '
        Me.pnlThird.Controls.Add(Me.lblThird)
        Me.pnlThird.Controls.Add(Me.lbRTrunk3)
        Me.pnlThird.Controls.Add(Me.lbLTrunk3)
        Me.pnlThird.Location = New System.Drawing.Point(21, 127)
        Me.pnlThird.Name = "pnlThird"
        Me.pnlThird.Size = New System.Drawing.Size(424, 34)
        Me.pnlThird.TabIndex = 14
        Me.pnlThird.Visible = False
        '
        'lblThird
        '
        Me.lblThird.AutoSize = True
        Me.lblThird.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThird.Location = New System.Drawing.Point(9, 5)
        Me.lblThird.Name = "lblThird"
        Me.lblThird.Size = New System.Drawing.Size(61, 13)
        Me.lblThird.TabIndex = 1
        Me.lblThird.Tag = "frmLoopbackMilTxt_lblThird"
        Me.lblThird.Text = "Third Trunk"
        '
        'lbRTrunk3
        '
        Me.lbRTrunk3.Location = New System.Drawing.Point(264, 4)
        Me.lbRTrunk3.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbRTrunk3.Name = "lbRTrunk3"
        Me.lbRTrunk3.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidRT
        Me.lbRTrunk3.Size = New System.Drawing.Size(139, 25)
        Me.lbRTrunk3.TabIndex = 1
        '
        'lbLTrunk3
        '
        Me.lbLTrunk3.Location = New System.Drawing.Point(104, 4)
        Me.lbLTrunk3.Loopback = WmuxCommonCS.WmLoopbackSelect.eLoopback.eLBNone
        Me.lbLTrunk3.Name = "lbLTrunk3"
        Me.lbLTrunk3.Side = WmuxCommonCS.WmLoopbackSelect.eSide.sidBSU
        Me.lbLTrunk3.Size = New System.Drawing.Size(139, 25)
        Me.lbLTrunk3.TabIndex = 0
        '
        'lblNotification
        '
        Me.lblNotification.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNotification.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblNotification.Image = CType(resources.GetObject("lblNotification.Image"), System.Drawing.Image)
        Me.lblNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblNotification.Location = New System.Drawing.Point(7, 221)
        Me.lblNotification.Name = "lblNotification"
        Me.lblNotification.Size = New System.Drawing.Size(282, 13)
        Me.lblNotification.TabIndex = 16
        Me.lblNotification.Text = "              "
        Me.lblNotification.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblNotification.TooltipText = ""
        Me.lblNotification.Visible = False
        '
        'frmLoopbackMil
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(466, 244)
        Me.Controls.Add(Me.lblNotification)
        Me.Controls.Add(Me.pnlFourth)
        Me.Controls.Add(Me.pnlThird)
        Me.Controls.Add(Me.pnlSecond)
        Me.Controls.Add(Me.pnlFirst)
        Me.Controls.Add(Me.lblRemote)
        Me.Controls.Add(Me.lblLocal)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLoopbackMil"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "frmLoopback2000Title"
        Me.Text = "Loopback"
        Me.pnlFirst.ResumeLayout(False)
        Me.pnlFirst.PerformLayout()
        Me.pnlSecond.ResumeLayout(False)
        Me.pnlSecond.PerformLayout()
        CType(Me.epLBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFourth.ResumeLayout(False)
        Me.pnlFourth.PerformLayout()
        Me.pnlThird.ResumeLayout(False)
        Me.pnlThird.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
