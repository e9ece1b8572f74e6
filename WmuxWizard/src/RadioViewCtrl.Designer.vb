Partial Class RadioViewCtrl
    Inherits WmuxCommonCS.UserControlEx

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not m_disposed Then
                If disposing Then
                    Call Me.RemoveEvents()

                    If Not LocalLQ Is Nothing Then
                        LocalLQ.GetArr = Nothing
                        LocalLQ.Dispose()
                        LocalLQ = Nothing
                    End If

                    If Not RemoteLQ Is Nothing Then
                        RemoteLQ.GetArr = Nothing
                        RemoteLQ.Dispose()
                        RemoteLQ = Nothing
                    End If

                    If Not m_percentageFormat Is Nothing Then
                        m_percentageFormat.Dispose()
                        m_percentageFormat = Nothing
                    End If

                    If Not m_RedBrush Is Nothing Then
                        m_RedBrush.Dispose()
                        m_RedBrush = Nothing
                    End If

                    If Not m_fillBrushRSS Is Nothing Then
                        m_fillBrushRSS.Dispose()
                    End If

                    If Not m_fillBrushLQ(0) Is Nothing Then
                        m_fillBrushLQ(0).Dispose()
                    End If

                    If Not m_fillBrushLQ(1) Is Nothing Then
                        m_fillBrushLQ(1).Dispose()
                    End If

                    Me.m_lbColors = Nothing
                    Me.m_Icon = Nothing

                    If Not components Is Nothing Then
                        components.Dispose()
                    End If

                    m_disposed = True

                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clhRadioInterface As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhSite1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhSite2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents RadioView As WmuxCommonCS.ListViewEx

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RadioViewCtrl))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.RadioView = New WmuxCommonCS.ListViewEx
        Me.clhRadioInterface = New System.Windows.Forms.ColumnHeader
        Me.clhSite1 = New System.Windows.Forms.ColumnHeader
        Me.clhSite2 = New System.Windows.Forms.ColumnHeader
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(589, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 22)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(591, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 22)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'RadioView
        '
        Me.RadioView.BackColor = System.Drawing.SystemColors.Window
        Me.RadioView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clhRadioInterface, Me.clhSite1, Me.clhSite2})
        Me.RadioView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadioView.Enabled = False
        Me.RadioView.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioView.GridLines = True
        Me.RadioView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.RadioView.LabelWrap = False
        Me.RadioView.Location = New System.Drawing.Point(0, 0)
        Me.RadioView.Name = "RadioView"
        Me.RadioView.OwnerDraw = True
        Me.RadioView.Scrollable = False
        Me.RadioView.Size = New System.Drawing.Size(604, 80)
        Me.RadioView.SmallImageList = Me.ImageList1
        Me.RadioView.TabIndex = 22
        Me.RadioView.UseCompatibleStateImageBehavior = False
        Me.RadioView.View = System.Windows.Forms.View.Details
        '
        'clhRadioInterface
        '
        Me.clhRadioInterface.Tag = "RadioViewCtrlTxt_clhRadioInterface"
        Me.clhRadioInterface.Text = "Radio Interface"
        Me.clhRadioInterface.Width = 200
        '
        'clhSite1
        '
        Me.clhSite1.Tag = "genTxt_LocalSite"
        Me.clhSite1.Text = "Site1"
        Me.clhSite1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clhSite1.Width = 200
        '
        'clhSite2
        '
        Me.clhSite2.Tag = "genTxt_RemoteSite"
        Me.clhSite2.Text = "Site2"
        Me.clhSite2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clhSite2.Width = 200
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'RadioViewCtrl
        '
        Me.Controls.Add(Me.RadioView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "RadioViewCtrl"
        Me.Size = New System.Drawing.Size(604, 80)
        Me.ResumeLayout(False)

    End Sub

End Class
