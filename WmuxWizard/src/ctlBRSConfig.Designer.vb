<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlBRSConfig
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not m_disposed Then
                If disposing Then

                    RemoveBRSEvents()
                    RemoveEvents()

                    m_epBRSConfig.Dispose()
                    m_epBRSConfig = Nothing

                    m_cbxFrequency.DataSource = Nothing
                    m_cbxFrequency.ValueMember = Nothing

                    m_cbxBandwidth.DataSource = Nothing
                    m_cbxBandwidth.ValueMember = Nothing

                    m_localODUReflectorObjRef = Nothing
                    m_remoteODUReflectorObjRef = Nothing
                    m_masterODUReflectorObjRef = Nothing
                    m_BRSObj = Nothing

                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If

            End If

            m_disposed = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents m_pnlMain As System.Windows.Forms.Panel
    Friend WithEvents m_grpBRSSettings As System.Windows.Forms.GroupBox
    Friend WithEvents m_pnlTransitionPlan As System.Windows.Forms.Panel
    Friend m_rbtnPreTransition As WmuxCommonCS.CRadioButton
    Friend m_rbtnPostTransition As WmuxCommonCS.CRadioButton
    Friend m_cbxFrequency As WmuxCommonCS.CComboBox
    Friend WithEvents m_lblFrequency As System.Windows.Forms.Label
    Friend WithEvents m_lblBandWidth As System.Windows.Forms.Label
    Friend WithEvents m_lblTransitionPlan As System.Windows.Forms.Label
    Friend WithEvents m_epBRSConfig As System.Windows.Forms.ErrorProvider
    Friend WithEvents m_lblNotify As WmuxCommonCS.CLabelNotify
    Friend WithEvents m_grpBRSNotation As System.Windows.Forms.GroupBox
    Friend m_chkBRSNotation As WmuxCommonCS.CCheckBox
    Friend WithEvents pnlCBWFreq As System.Windows.Forms.Panel
    Friend WithEvents pnlCbwRestIcon As System.Windows.Forms.Panel
    Friend m_cbxBandwidth As WmuxCommonCS.CComboBox

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlBRSConfig))
Me.m_pnlMain = New System.Windows.Forms.Panel
Me.m_grpBRSSettings = New System.Windows.Forms.GroupBox
Me.pnlCBWFreq = New System.Windows.Forms.Panel
Me.pnlCbwRestIcon = New System.Windows.Forms.Panel
Me.m_lblBandWidth = New System.Windows.Forms.Label
Me.m_lblFrequency = New System.Windows.Forms.Label
Me.m_cbxFrequency = New WmuxCommonCS.CComboBox(Me.components)
Me.m_cbxBandwidth = New WmuxCommonCS.CComboBox(Me.components)
Me.m_chkBRSNotation = New WmuxCommonCS.CCheckBox(Me.components)
Me.m_grpBRSNotation = New System.Windows.Forms.GroupBox
Me.m_pnlTransitionPlan = New System.Windows.Forms.Panel
Me.m_rbtnPreTransition = New WmuxCommonCS.CRadioButton(Me.components)
Me.m_rbtnPostTransition = New WmuxCommonCS.CRadioButton(Me.components)
Me.m_lblTransitionPlan = New System.Windows.Forms.Label
Me.m_lblNotify = New WmuxCommonCS.CLabelNotify(Me.components)
Me.m_epBRSConfig = New System.Windows.Forms.ErrorProvider(Me.components)
Me.m_pnlMain.SuspendLayout()
Me.m_grpBRSSettings.SuspendLayout()
Me.pnlCBWFreq.SuspendLayout()
Me.m_grpBRSNotation.SuspendLayout()
Me.m_pnlTransitionPlan.SuspendLayout()
CType(Me.m_epBRSConfig, System.ComponentModel.ISupportInitialize).BeginInit()
Me.SuspendLayout()
'
'm_pnlMain
'
Me.m_pnlMain.Controls.Add(Me.m_grpBRSSettings)
Me.m_pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
Me.m_pnlMain.Location = New System.Drawing.Point(0, 0)
Me.m_pnlMain.Name = "m_pnlMain"
Me.m_pnlMain.Size = New System.Drawing.Size(440, 136)
Me.m_pnlMain.TabIndex = 1
'
'm_grpBRSSettings
'
Me.m_grpBRSSettings.Controls.Add(Me.pnlCBWFreq)
Me.m_grpBRSSettings.Controls.Add(Me.m_chkBRSNotation)
Me.m_grpBRSSettings.Controls.Add(Me.m_grpBRSNotation)
Me.m_grpBRSSettings.Controls.Add(Me.m_lblNotify)
Me.m_grpBRSSettings.Dock = System.Windows.Forms.DockStyle.Top
Me.m_grpBRSSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
Me.m_grpBRSSettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
Me.m_grpBRSSettings.Location = New System.Drawing.Point(0, 0)
Me.m_grpBRSSettings.Name = "m_grpBRSSettings"
Me.m_grpBRSSettings.Size = New System.Drawing.Size(440, 128)
Me.m_grpBRSSettings.TabIndex = 0
Me.m_grpBRSSettings.TabStop = False
Me.m_grpBRSSettings.Tag = "ctlBRSConfigTxt_grpBRSSettings"
Me.m_grpBRSSettings.Text = "Configuration"
'
'pnlCBWFreq
'
Me.pnlCBWFreq.Controls.Add(Me.pnlCbwRestIcon)
Me.pnlCBWFreq.Controls.Add(Me.m_lblBandWidth)
Me.pnlCBWFreq.Controls.Add(Me.m_lblFrequency)
Me.pnlCBWFreq.Controls.Add(Me.m_cbxFrequency)
Me.pnlCBWFreq.Controls.Add(Me.m_cbxBandwidth)
Me.pnlCBWFreq.Location = New System.Drawing.Point(2, 48)
Me.pnlCBWFreq.Name = "pnlCBWFreq"
Me.pnlCBWFreq.Size = New System.Drawing.Size(347, 56)
Me.pnlCBWFreq.TabIndex = 12
'
'pnlCbwRestIcon
'
Me.pnlCbwRestIcon.Location = New System.Drawing.Point(252, 2)
Me.pnlCbwRestIcon.Name = "pnlCbwRestIcon"
Me.pnlCbwRestIcon.Size = New System.Drawing.Size(24, 24)
Me.pnlCbwRestIcon.TabIndex = 13
Me.pnlCbwRestIcon.Visible = True
'
'm_lblBandWidth
'
Me.m_lblBandWidth.AutoSize = True
Me.m_lblBandWidth.Location = New System.Drawing.Point(3, 7)
Me.m_lblBandWidth.Name = "m_lblBandWidth"
Me.m_lblBandWidth.Size = New System.Drawing.Size(61, 13)
Me.m_lblBandWidth.TabIndex = 2
Me.m_lblBandWidth.Tag = "ctlBRSConfigTxt_lblBandWidth"
Me.m_lblBandWidth.Text = "Bandwidth:"
Me.m_lblBandWidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'm_lblFrequency
'
Me.m_lblFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.m_lblFrequency.AutoSize = True
Me.m_lblFrequency.Location = New System.Drawing.Point(3, 35)
Me.m_lblFrequency.Name = "m_lblFrequency"
Me.m_lblFrequency.Size = New System.Drawing.Size(93, 13)
Me.m_lblFrequency.TabIndex = 3
Me.m_lblFrequency.Tag = "ctlBRSConfigTxt_lblFrequency"
Me.m_lblFrequency.Text = "Frequency [MHz]:"
Me.m_lblFrequency.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'm_cbxFrequency
'
Me.m_cbxFrequency.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.m_cbxFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.m_cbxFrequency.IsReadOnly = False
Me.m_cbxFrequency.Location = New System.Drawing.Point(102, 32)
Me.m_cbxFrequency.Name = "m_cbxFrequency"
Me.m_cbxFrequency.Size = New System.Drawing.Size(140, 21)
Me.m_cbxFrequency.TabIndex = 4
Me.m_cbxFrequency.Text = Nothing
'
'm_cbxBandwidth
'
Me.m_cbxBandwidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
Me.m_cbxBandwidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
Me.m_cbxBandwidth.IsReadOnly = False
Me.m_cbxBandwidth.Location = New System.Drawing.Point(102, 4)
Me.m_cbxBandwidth.Name = "m_cbxBandwidth"
Me.m_cbxBandwidth.Size = New System.Drawing.Size(140, 21)
Me.m_cbxBandwidth.TabIndex = 3
Me.m_cbxBandwidth.Text = Nothing
'
'm_chkBRSNotation
'
Me.m_chkBRSNotation.IsReadOnly = False
Me.m_chkBRSNotation.Location = New System.Drawing.Point(8, 23)
Me.m_chkBRSNotation.Name = "m_chkBRSNotation"
Me.m_chkBRSNotation.Size = New System.Drawing.Size(96, 16)
Me.m_chkBRSNotation.TabIndex = 0
Me.m_chkBRSNotation.Tag = "ctlBRSConfigTxt_chkBRSNotation"
Me.m_chkBRSNotation.Text = "BRS Notation"
'
'm_grpBRSNotation
'
Me.m_grpBRSNotation.Controls.Add(Me.m_pnlTransitionPlan)
Me.m_grpBRSNotation.Controls.Add(Me.m_lblTransitionPlan)
Me.m_grpBRSNotation.FlatStyle = System.Windows.Forms.FlatStyle.System
Me.m_grpBRSNotation.Location = New System.Drawing.Point(104, 11)
Me.m_grpBRSNotation.Name = "m_grpBRSNotation"
Me.m_grpBRSNotation.Size = New System.Drawing.Size(302, 34)
Me.m_grpBRSNotation.TabIndex = 11
Me.m_grpBRSNotation.TabStop = False
'
'm_pnlTransitionPlan
'
Me.m_pnlTransitionPlan.Controls.Add(Me.m_rbtnPreTransition)
Me.m_pnlTransitionPlan.Controls.Add(Me.m_rbtnPostTransition)
Me.m_pnlTransitionPlan.Location = New System.Drawing.Point(66, 10)
Me.m_pnlTransitionPlan.Name = "m_pnlTransitionPlan"
Me.m_pnlTransitionPlan.Size = New System.Drawing.Size(234, 22)
Me.m_pnlTransitionPlan.TabIndex = 7
'
'm_rbtnPreTransition
'
Me.m_rbtnPreTransition.IsReadOnly = False
Me.m_rbtnPreTransition.Location = New System.Drawing.Point(4, 4)
Me.m_rbtnPreTransition.Name = "m_rbtnPreTransition"
Me.m_rbtnPreTransition.Size = New System.Drawing.Size(100, 16)
Me.m_rbtnPreTransition.TabIndex = 1
Me.m_rbtnPreTransition.TabStop = True
Me.m_rbtnPreTransition.Tag = "ctlBRSConfigTxt_rbtnPreTransition"
Me.m_rbtnPreTransition.Text = "Pre - Transition"
'
'm_rbtnPostTransition
'
Me.m_rbtnPostTransition.IsReadOnly = False
Me.m_rbtnPostTransition.Location = New System.Drawing.Point(120, 4)
Me.m_rbtnPostTransition.Name = "m_rbtnPostTransition"
Me.m_rbtnPostTransition.Size = New System.Drawing.Size(104, 16)
Me.m_rbtnPostTransition.TabIndex = 2
Me.m_rbtnPostTransition.TabStop = True
Me.m_rbtnPostTransition.Tag = "ctlBRSConfigTxt_rbtnPostTransition"
Me.m_rbtnPostTransition.Text = "Post - Transition"
'
'm_lblTransitionPlan
'
Me.m_lblTransitionPlan.AutoSize = True
Me.m_lblTransitionPlan.Location = New System.Drawing.Point(4, 13)
Me.m_lblTransitionPlan.Name = "m_lblTransitionPlan"
Me.m_lblTransitionPlan.Size = New System.Drawing.Size(58, 13)
Me.m_lblTransitionPlan.TabIndex = 1
Me.m_lblTransitionPlan.Tag = "ctlBRSConfigTxt_lblTransitionPlan"
Me.m_lblTransitionPlan.Text = "Band Plan:"
Me.m_lblTransitionPlan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'm_lblNotify
'
Me.m_lblNotify.Dock = System.Windows.Forms.DockStyle.Bottom
Me.m_lblNotify.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
Me.m_lblNotify.Image = CType(resources.GetObject("m_lblNotify.Image"), System.Drawing.Image)
Me.m_lblNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
Me.m_lblNotify.Location = New System.Drawing.Point(3, 109)
Me.m_lblNotify.Name = "m_lblNotify"
Me.m_lblNotify.Size = New System.Drawing.Size(434, 16)
Me.m_lblNotify.TabIndex = 9
Me.m_lblNotify.TextAlign = System.Drawing.ContentAlignment.BottomLeft
Me.m_lblNotify.TooltipText = ""
'
'm_epBRSConfig
'
Me.m_epBRSConfig.ContainerControl = Me
'
'ctlBRSConfig
'
Me.Controls.Add(Me.m_pnlMain)
Me.Name = "ctlBRSConfig"
Me.Size = New System.Drawing.Size(440, 136)
Me.m_pnlMain.ResumeLayout(False)
Me.m_grpBRSSettings.ResumeLayout(False)
Me.pnlCBWFreq.ResumeLayout(False)
Me.pnlCBWFreq.PerformLayout()
Me.m_grpBRSNotation.ResumeLayout(False)
Me.m_grpBRSNotation.PerformLayout()
Me.m_pnlTransitionPlan.ResumeLayout(False)
CType(Me.m_epBRSConfig, System.ComponentModel.ISupportInitialize).EndInit()
Me.ResumeLayout(False)

    End Sub

End Class
