Imports WmuxCommonCS

Partial Class ctlHSSStatusListOld
    Inherits System.Windows.Forms.Control

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.m_disposed Then
                If disposing Then

                    Me.RemoveHandlers()

                    If Not (Me.components Is Nothing) Then
                        Me.components.Dispose()
                    End If

                End If
            End If
            Me.m_disposed = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents HSSStatusList As System.Windows.Forms.ListView
    Friend WithEvents HSSToolTip As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HSSStatusList = New System.Windows.Forms.ListView
        Me.HSSToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'HSSStatusList
        '
        Me.HSSStatusList.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.HSSStatusList.GridLines = True
        Me.HSSStatusList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.HSSStatusList.Location = New System.Drawing.Point(0, 0)
        Me.HSSStatusList.Name = "HSSStatusList"
        Me.HSSStatusList.Scrollable = False
        Me.HSSStatusList.Size = New System.Drawing.Size(434, 68)
        Me.HSSStatusList.TabIndex = 0
        Me.HSSStatusList.View = System.Windows.Forms.View.Details
        '
        'ctlHSSStatusList
        '
        Me.Controls.Add(Me.HSSStatusList)
        Me.Name = "ctlHSSStatusList"
        Me.Size = New System.Drawing.Size(434, 68)
        Me.ResumeLayout(False)

    End Sub

End Class
