<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClock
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

    Friend WithEvents tmrClock As System.Windows.Forms.Timer
    Friend WithEvents btnSetTime As System.Windows.Forms.Button
    Friend WithEvents dtpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDT As System.Windows.Forms.Label
    Friend WithEvents chkUsePCTime As System.Windows.Forms.CheckBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClock))
        Me.tmrClock = New System.Windows.Forms.Timer(Me.components)
        Me.btnSetTime = New System.Windows.Forms.Button
        Me.dtpTime = New System.Windows.Forms.DateTimePicker
        Me.dtpDate = New System.Windows.Forms.DateTimePicker
        Me.lblDT = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkUsePCTime = New System.Windows.Forms.CheckBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tmrClock
        '
        Me.tmrClock.Interval = 900
        '
        'btnSetTime
        '
        Me.btnSetTime.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSetTime.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSetTime.Location = New System.Drawing.Point(128, 104)
        Me.btnSetTime.Name = "btnSetTime"
        Me.btnSetTime.Size = New System.Drawing.Size(83, 24)
        Me.btnSetTime.TabIndex = 3
        Me.btnSetTime.Tag = "genTxt_btnOk"
        Me.btnSetTime.Text = "&OK"
        '
        'dtpTime
        '
        Me.dtpTime.CustomFormat = ""
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtpTime.Location = New System.Drawing.Point(192, 24)
        Me.dtpTime.MinDate = New Date(1970, 1, 1, 0, 0, 0, 0)
        Me.dtpTime.Name = "dtpTime"
        Me.dtpTime.ShowUpDown = True
        Me.dtpTime.Size = New System.Drawing.Size(103, 20)
        Me.dtpTime.TabIndex = 1
        '
        'dtpDate
        '
        Me.dtpDate.CustomFormat = ""
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDate.Location = New System.Drawing.Point(80, 24)
        Me.dtpDate.MinDate = New Date(1970, 1, 1, 0, 0, 0, 0)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpDate.TabIndex = 0
        '
        'lblDT
        '
        Me.lblDT.AutoSize = True
        Me.lblDT.Location = New System.Drawing.Point(8, 26)
        Me.lblDT.Name = "lblDT"
        Me.lblDT.Size = New System.Drawing.Size(68, 13)
        Me.lblDT.TabIndex = 42
        Me.lblDT.Tag = "frmClockTxt_lblDT"
        Me.lblDT.Text = "Date && Time:"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(216, 104)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(83, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Tag = "genTxt_btnCancel"
        Me.btnCancel.Text = "&Cancel"
        '
        'chkUsePCTime
        '
        Me.chkUsePCTime.Location = New System.Drawing.Point(80, 64)
        Me.chkUsePCTime.Name = "chkUsePCTime"
        Me.chkUsePCTime.Size = New System.Drawing.Size(215, 17)
        Me.chkUsePCTime.TabIndex = 2
        Me.chkUsePCTime.Tag = "frmClockTxt_chkUsePCTime"
        Me.chkUsePCTime.Text = "Use Managing Computer Time"
        '
        'btnRefresh
        '
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.Location = New System.Drawing.Point(8, 104)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(83, 24)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Tag = "genTxt_btnRefresh"
        Me.btnRefresh.Text = "&Refresh"
        '
        'frmClock
        '
        Me.AcceptButton = Me.btnSetTime
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(308, 137)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.chkUsePCTime)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblDT)
        Me.Controls.Add(Me.btnSetTime)
        Me.Controls.Add(Me.dtpTime)
        Me.Controls.Add(Me.dtpDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClock"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "frmClockTitle"
        Me.Text = "Change Date & Time"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
