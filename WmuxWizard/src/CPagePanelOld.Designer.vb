Partial Public Class CPagePanelOld
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents pnlBase As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlBase = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnlBase
        '
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBase.DockPadding.All = 8
        Me.pnlBase.Location = New System.Drawing.Point(0, 0)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(456, 230)
        Me.pnlBase.TabIndex = 42
        '
        'CPagePanel
        '
        Me.Controls.Add(Me.pnlBase)
        Me.Name = "CPagePanel"
        Me.Size = New System.Drawing.Size(456, 230)
        Me.ResumeLayout(False)

    End Sub

End Class
