<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CPagePanelServicesACC
    Inherits BraveRo.CPagePanel

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            RemoveHandlers()
            components.Dispose()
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
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "High", "Low"}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"", "Low", "High"}, -1)
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlServices = New System.Windows.Forms.Panel
        Me.grpTransDirections = New System.Windows.Forms.GroupBox
        Me.lstCapacity = New BraveRo.CListViewRadio(Me.components)
        Me.colheadRadio = New System.Windows.Forms.ColumnHeader
        Me.colheadLocalSite = New System.Windows.Forms.ColumnHeader
        Me.colheadRemoteSite = New System.Windows.Forms.ColumnHeader
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblRateValue = New System.Windows.Forms.Label
        Me.lblDistanceValue = New System.Windows.Forms.Label
        Me.lblServicesValue = New System.Windows.Forms.Label
        Me.lblDistance = New System.Windows.Forms.Label
        Me.lblRate = New System.Windows.Forms.Label
        Me.lblServices = New System.Windows.Forms.Label
        Me.pnlBase.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlServices.SuspendLayout()
        Me.grpTransDirections.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlMain)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlServices)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(8, 8)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(440, 214)
        Me.pnlMain.TabIndex = 2
        '
        'pnlServices
        '
        Me.pnlServices.BackColor = System.Drawing.SystemColors.Control
        Me.pnlServices.Controls.Add(Me.grpTransDirections)
        Me.pnlServices.Controls.Add(Me.GroupBox1)
        Me.pnlServices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlServices.Location = New System.Drawing.Point(0, 0)
        Me.pnlServices.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlServices.Name = "pnlServices"
        Me.pnlServices.Size = New System.Drawing.Size(440, 214)
        Me.pnlServices.TabIndex = 4
        '
        'grpTransDirections
        '
        Me.grpTransDirections.Controls.Add(Me.lstCapacity)
        Me.grpTransDirections.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.grpTransDirections.Location = New System.Drawing.Point(27, 110)
        Me.grpTransDirections.Name = "grpTransDirections"
        Me.grpTransDirections.Padding = New System.Windows.Forms.Padding(6)
        Me.grpTransDirections.Size = New System.Drawing.Size(387, 95)
        Me.grpTransDirections.TabIndex = 54
        Me.grpTransDirections.TabStop = False
        Me.grpTransDirections.Tag = "CPagePanelServicesACCTxt_grpTransDirections"
        Me.grpTransDirections.Text = "Transmission Capacity"
        '
        'lstCapacity
        '
        Me.lstCapacity.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colheadRadio, Me.colheadLocalSite, Me.colheadRemoteSite})
        Me.lstCapacity.CurrentState = -1
        Me.lstCapacity.GridLines = True
        Me.lstCapacity.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lstCapacity.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2})
        Me.lstCapacity.Location = New System.Drawing.Point(51, 27)
        Me.lstCapacity.LockColumnSize = False
        Me.lstCapacity.MultiSelect = False
        Me.lstCapacity.Name = "lstCapacity"
        Me.lstCapacity.Scrollable = False
        Me.lstCapacity.Size = New System.Drawing.Size(284, 52)
        Me.lstCapacity.TabIndex = 4
        Me.lstCapacity.UseCompatibleStateImageBehavior = False
        Me.lstCapacity.View = System.Windows.Forms.View.Details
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
        Me.colheadLocalSite.Width = 130
        '
        'colheadRemoteSite
        '
        Me.colheadRemoteSite.Tag = "genTxt_RemoteSite"
        Me.colheadRemoteSite.Text = "Site2"
        Me.colheadRemoteSite.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colheadRemoteSite.Width = 130
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblRateValue)
        Me.GroupBox1.Controls.Add(Me.lblDistanceValue)
        Me.GroupBox1.Controls.Add(Me.lblServicesValue)
        Me.GroupBox1.Controls.Add(Me.lblDistance)
        Me.GroupBox1.Controls.Add(Me.lblRate)
        Me.GroupBox1.Controls.Add(Me.lblServices)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(27, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 94)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "CPagePanelServicesTxt_tpService"
        Me.GroupBox1.Text = "Service Configuration"
        '
        'lblRateValue
        '
        Me.lblRateValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRateValue.Location = New System.Drawing.Point(155, 41)
        Me.lblRateValue.Name = "lblRateValue"
        Me.lblRateValue.Size = New System.Drawing.Size(160, 21)
        Me.lblRateValue.TabIndex = 53
        Me.lblRateValue.Text = "Adaptive"
        Me.lblRateValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDistanceValue
        '
        Me.lblDistanceValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDistanceValue.Location = New System.Drawing.Point(155, 65)
        Me.lblDistanceValue.Name = "lblDistanceValue"
        Me.lblDistanceValue.Size = New System.Drawing.Size(160, 21)
        Me.lblDistanceValue.TabIndex = 52
        Me.lblDistanceValue.Text = "0 Km / 0 Miles"
        Me.lblDistanceValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblServicesValue
        '
        Me.lblServicesValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblServicesValue.Location = New System.Drawing.Point(155, 17)
        Me.lblServicesValue.Name = "lblServicesValue"
        Me.lblServicesValue.Size = New System.Drawing.Size(160, 21)
        Me.lblServicesValue.TabIndex = 51
        Me.lblServicesValue.Text = "Ethernet Only"
        Me.lblServicesValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDistance
        '
        Me.lblDistance.AutoSize = True
        Me.lblDistance.Location = New System.Drawing.Point(72, 69)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(48, 13)
        Me.lblDistance.TabIndex = 50
        Me.lblDistance.Tag = "CPagePanelServicesTxt_lblDistance"
        Me.lblDistance.Text = "Distance"
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(72, 45)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(66, 13)
        Me.lblRate.TabIndex = 49
        Me.lblRate.Tag = "CPagePanelServicesTxt_lblRate"
        Me.lblRate.Text = "Rate [Mbps]"
        '
        'lblServices
        '
        Me.lblServices.AutoSize = True
        Me.lblServices.Location = New System.Drawing.Point(72, 21)
        Me.lblServices.Name = "lblServices"
        Me.lblServices.Size = New System.Drawing.Size(47, 13)
        Me.lblServices.TabIndex = 48
        Me.lblServices.Tag = "CPagePanelServicesTxt_lblServices"
        Me.lblServices.Text = "Services"
        '
        'CPagePanelServicesACC
        '
        Me.Name = "CPagePanelServicesACC"
        Me.pnlBase.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlServices.ResumeLayout(False)
        Me.grpTransDirections.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlServices As System.Windows.Forms.Panel
    Friend WithEvents grpTransDirections As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblRateValue As System.Windows.Forms.Label
    Friend WithEvents lblDistanceValue As System.Windows.Forms.Label
    Friend WithEvents lblServicesValue As System.Windows.Forms.Label
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents lblServices As System.Windows.Forms.Label
    Friend WithEvents lstCapacity As BraveRo.CListViewRadio
    Private WithEvents colheadRadio As System.Windows.Forms.ColumnHeader
    Private WithEvents colheadLocalSite As System.Windows.Forms.ColumnHeader
    Private WithEvents colheadRemoteSite As System.Windows.Forms.ColumnHeader
End Class
