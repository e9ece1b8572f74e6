<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlTDMService1000
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlTDMService1000))
        Me.lblgTDMExternal = New XPanderControl.XPanderList
        Me.lblTDMBackupActive = New System.Windows.Forms.Label
        Me.lblTDMExternal = New System.Windows.Forms.Label
        Me.lblTDM = New System.Windows.Forms.Label
        Me.TDMViewExternal = New BraveRo.ListViewFixedHeaders
        Me.ColumnHeaderDemoEx = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TDMViewARA = New BraveRo.LinkQualityCtrl
        Me.pnlTDM = New System.Windows.Forms.Panel
        Me.pnlTdmViewARA = New WmuxCommonCS.PanelEx
        Me.lblgTDM = New XPanderControl.XPanderList
        Me.TDMView = New BraveRo.ListViewFixedHeaders
        Me.ColumnHeaderDemo = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.lblgTDMExternal.SuspendLayout()
        Me.pnlTDM.SuspendLayout()
        Me.pnlTdmViewARA.SuspendLayout()
        Me.lblgTDM.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblgTDMExternal
        '
        Me.lblgTDMExternal.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblgTDMExternal.BackColorDark = System.Drawing.SystemColors.Highlight
        Me.lblgTDMExternal.BackColorLight = System.Drawing.SystemColors.InactiveCaption
        Me.lblgTDMExternal.Controls.Add(Me.lblTDMBackupActive)
        Me.lblgTDMExternal.Controls.Add(Me.lblTDMExternal)
        Me.lblgTDMExternal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblgTDMExternal.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgTDMExternal.Location = New System.Drawing.Point(0, 80)
        Me.lblgTDMExternal.Name = "lblgTDMExternal"
        Me.lblgTDMExternal.Size = New System.Drawing.Size(702, 21)
        Me.lblgTDMExternal.TabIndex = 3
        Me.lblgTDMExternal.Visible = False
        '
        'lblTDMBackupActive
        '
        Me.lblTDMBackupActive.AutoSize = True
        Me.lblTDMBackupActive.BackColor = System.Drawing.Color.Transparent
        Me.lblTDMBackupActive.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTDMBackupActive.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTDMBackupActive.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTDMBackupActive.Location = New System.Drawing.Point(184, 0)
        Me.lblTDMBackupActive.Name = "lblTDMBackupActive"
        Me.lblTDMBackupActive.Size = New System.Drawing.Size(68, 16)
        Me.lblTDMBackupActive.TabIndex = 1
        Me.lblTDMBackupActive.Text = "Active Link"
        Me.lblTDMBackupActive.Visible = False
        '
        'lblTDMExternal
        '
        Me.lblTDMExternal.AutoSize = True
        Me.lblTDMExternal.BackColor = System.Drawing.Color.Transparent
        Me.lblTDMExternal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTDMExternal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTDMExternal.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTDMExternal.Location = New System.Drawing.Point(0, 0)
        Me.lblTDMExternal.Name = "lblTDMExternal"
        Me.lblTDMExternal.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblTDMExternal.Size = New System.Drawing.Size(184, 16)
        Me.lblTDMExternal.TabIndex = 0
        Me.lblTDMExternal.Tag = "ctlTDMService1000Txt_lblTDMExternal"
        Me.lblTDMExternal.Text = " External Equipment  Service: "
        '
        'lblTDM
        '
        Me.lblTDM.AutoSize = True
        Me.lblTDM.BackColor = System.Drawing.Color.Transparent
        Me.lblTDM.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTDM.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblTDM.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTDM.Location = New System.Drawing.Point(0, 0)
        Me.lblTDM.Name = "lblTDM"
        Me.lblTDM.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblTDM.Size = New System.Drawing.Size(96, 16)
        Me.lblTDM.TabIndex = 0
        Me.lblTDM.Tag = "ctlTDMService1000Txt_lblTDM"
        Me.lblTDM.Text = " TDM Service: "
        '
        'TDMViewExternal
        '
        Me.TDMViewExternal.AutoArrange = False
        Me.TDMViewExternal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderDemoEx, Me.ColumnHeader2, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.TDMViewExternal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewExternal.GridLines = True
        Me.TDMViewExternal.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMViewExternal.LabelWrap = False
        Me.TDMViewExternal.Location = New System.Drawing.Point(0, 104)
        Me.TDMViewExternal.LockColumnSize = True
        Me.TDMViewExternal.Name = "TDMViewExternal"
        Me.TDMViewExternal.Scrollable = False
        Me.TDMViewExternal.Size = New System.Drawing.Size(702, 20)
        Me.TDMViewExternal.SmallImageList = Me.ImageList1
        Me.TDMViewExternal.TabIndex = 4
        Me.TDMViewExternal.UseCompatibleStateImageBehavior = False
        Me.TDMViewExternal.View = System.Windows.Forms.View.Details
        Me.TDMViewExternal.Visible = False
        '
        'ColumnHeaderDemoEx
        '
        Me.ColumnHeaderDemoEx.Width = 20
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "TDM Service"
        Me.ColumnHeader2.Width = 210
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Local"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader5.Width = 235
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Remote"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader6.Width = 235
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
        'TDMViewARA
        '
        Me.TDMViewARA.AutoResize = True
        Me.TDMViewARA.BarBackColor = System.Drawing.SystemColors.ControlLight
        Me.TDMViewARA.BarColor = System.Drawing.Color.LightGreen
        Me.TDMViewARA.BarSize = 66.7R
        Me.TDMViewARA.BarSizeW = 95.0R
        Me.TDMViewARA.BigFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewARA.BlendColor1 = System.Drawing.Color.LightGreen
        Me.TDMViewARA.BlendColor2 = System.Drawing.Color.LawnGreen
        Me.TDMViewARA.BlendColor3 = System.Drawing.Color.Green
        Me.TDMViewARA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TDMViewARA.Caption = ""
        Me.TDMViewARA.CaptionColor1 = ""
        Me.TDMViewARA.CaptionColor2 = ""
        Me.TDMViewARA.CaptionColor3 = ""
        Me.TDMViewARA.CaptionRelativePosition = False
        Me.TDMViewARA.CaptionSub = "     Estimated Time Between Errors"
        Me.TDMViewARA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TDMViewARA.ExpectedValues = BraveRo.LinkQualityCtrl.eExpectedValues.Positive0100
        Me.TDMViewARA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMViewARA.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMViewARA.ImageSize = New System.Drawing.Size(16, 16)
        Me.TDMViewARA.LimitBorder = False
        Me.TDMViewARA.LimitColor = System.Drawing.Color.MediumSeaGreen
        Me.TDMViewARA.Location = New System.Drawing.Point(0, 0)
        Me.TDMViewARA.MaxWaterMarks = 0
        Me.TDMViewARA.MinWaterMarks = 0
        Me.TDMViewARA.MonitorEnabled = False
        Me.TDMViewARA.Name = "TDMViewARA"
        Me.TDMViewARA.Size = New System.Drawing.Size(702, 19)
        Me.TDMViewARA.SizeColor1 = "0.35"
        Me.TDMViewARA.SizeColor2 = "0.5"
        Me.TDMViewARA.SmallFont = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TDMViewARA.Style = BraveRo.LinkQualityCtrl.eStyle.MultipleColor
        Me.TDMViewARA.SubLimit = 0
        Me.TDMViewARA.TabIndex = 1
        Me.TDMViewARA.Title = ""
        Me.TDMViewARA.TittleLocal = "Local"
        Me.TDMViewARA.TittleRemote = "Remote"
        Me.TDMViewARA.Type = BraveRo.LinkQualityCtrl.eBar.TDMARA
        '
        'pnlTDM
        '
        Me.pnlTDM.Controls.Add(Me.pnlTdmViewARA)
        Me.pnlTDM.Controls.Add(Me.lblgTDMExternal)
        Me.pnlTDM.Controls.Add(Me.TDMViewExternal)
        Me.pnlTDM.Controls.Add(Me.lblgTDM)
        Me.pnlTDM.Controls.Add(Me.TDMView)
        Me.pnlTDM.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTDM.Location = New System.Drawing.Point(0, 0)
        Me.pnlTDM.Name = "pnlTDM"
        Me.pnlTDM.Size = New System.Drawing.Size(716, 229)
        Me.pnlTDM.TabIndex = 6
        '
        'pnlTdmViewARA
        '
        Me.pnlTdmViewARA.ContextHelpID = "pnlTdmViewARA"
        Me.pnlTdmViewARA.Controls.Add(Me.TDMViewARA)
        Me.pnlTdmViewARA.Location = New System.Drawing.Point(0, 25)
        Me.pnlTdmViewARA.Name = "pnlTdmViewARA"
        Me.pnlTdmViewARA.Size = New System.Drawing.Size(702, 19)
        Me.pnlTdmViewARA.TabIndex = 5
        '
        'lblgTDM
        '
        Me.lblgTDM.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblgTDM.BackColorDark = System.Drawing.SystemColors.Highlight
        Me.lblgTDM.BackColorLight = System.Drawing.SystemColors.InactiveCaption
        Me.lblgTDM.Controls.Add(Me.lblTDM)
        Me.lblgTDM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblgTDM.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblgTDM.Location = New System.Drawing.Point(0, 4)
        Me.lblgTDM.Name = "lblgTDM"
        Me.lblgTDM.Size = New System.Drawing.Size(702, 20)
        Me.lblgTDM.TabIndex = 0
        '
        'TDMView
        '
        Me.TDMView.AutoArrange = False
        Me.TDMView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderDemo, Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.TDMView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TDMView.GridLines = True
        Me.TDMView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TDMView.LabelWrap = False
        Me.TDMView.Location = New System.Drawing.Point(0, 45)
        Me.TDMView.LockColumnSize = True
        Me.TDMView.MultiSelect = False
        Me.TDMView.Name = "TDMView"
        Me.TDMView.Scrollable = False
        Me.TDMView.Size = New System.Drawing.Size(702, 26)
        Me.TDMView.SmallImageList = Me.ImageList1
        Me.TDMView.TabIndex = 2
        Me.TDMView.UseCompatibleStateImageBehavior = False
        Me.TDMView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderDemo
        '
        Me.ColumnHeaderDemo.Width = 20
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "TDM Service"
        Me.ColumnHeader1.Width = 210
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Local"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 235
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Remote"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 235
        '
        'ctlTDMService1000
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlTDM)
        Me.Name = "ctlTDMService1000"
        Me.Size = New System.Drawing.Size(716, 232)
        Me.lblgTDMExternal.ResumeLayout(False)
        Me.lblgTDMExternal.PerformLayout()
        Me.pnlTDM.ResumeLayout(False)
        Me.pnlTdmViewARA.ResumeLayout(False)
        Me.lblgTDM.ResumeLayout(False)
        Me.lblgTDM.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblgTDMExternal As XPanderControl.XPanderList
    Friend WithEvents lblTDMBackupActive As System.Windows.Forms.Label
    Friend WithEvents lblTDMExternal As System.Windows.Forms.Label
    Friend WithEvents lblTDM As System.Windows.Forms.Label
    Friend WithEvents TDMViewExternal As BraveRo.ListViewFixedHeaders
    Friend WithEvents ColumnHeaderDemoEx As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TDMViewARA As BraveRo.LinkQualityCtrl
    Friend WithEvents pnlTDM As System.Windows.Forms.Panel
    Friend WithEvents lblgTDM As XPanderControl.XPanderList
    Friend WithEvents TDMView As BraveRo.ListViewFixedHeaders
    Friend WithEvents ColumnHeaderDemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlTdmViewARA As WmuxCommonCS.PanelEx

End Class
