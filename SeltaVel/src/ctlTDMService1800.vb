' A Windows Forms user control that shows TDM service status for both ends of a link: drop
' counters, per-trunk port states, an ARA quality bar view and the hot-standby state, all read
' from the shared Link object. A host drives it through ITDMServiceControl. On each poll it calls
' setTdmCurrentDrops, setLineStatuses and araTdmQualityUpdate, and it calls clear or ClearRemote
' when a device is lost. Drop counts are shown either raw or relative to a per-side baseline held
' in two fields, which setTdmCurrentDrops and araTdmQualityUpdate both update. The update and
' clear methods log their own exceptions and do not pass them on. Option Compare Text makes the =
' and <> string comparisons in this file case-insensitive, while String.Equals calls are
' unaffected.
Option Compare Text

Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxCommonCS
Imports BraveRo
Imports BraveRo.Interfaces

Public Class ctlTDMService1800
    Implements ITDMServiceControl

#Region "Fields"
    ''' <summary>
    ''' Baseline drop count for the local end. It holds the reading captured when counters were last
    ''' cleared, or 0 after the device reading fell below it. Current mode displays the reading
    ''' minus this value.
    ''' </summary>
    Private m_tdmCurrentDropsLocal As UInt32 = 0
    ''' <summary>
    ''' Same baseline for the remote end, kept by the remote branches of setTdmCurrentDrops and
    ''' araTdmQualityUpdate.
    ''' </summary>
    Private m_tdmCurrentDropsRemote As UInt32 = 0

    ''' <summary>
    ''' Caption texts compared with TDMViewARA.CaptionSub. They carry five leading spaces, while the
    ''' constructor pads the initial caption with four, so the first non-evaluated quality update
    ''' sees a different caption, resets it and repaints.
    ''' </summary>
    Private ReadOnly TDM_QUALITY As String = "     " + GlobalResource.ctlTDMService1000Txt_TdmViewARA
    Private ReadOnly TDM_QUALITY_EVAL As String = "     " + GlobalResource.genMsg_ETBE_Eval

    ''' <summary>
    ''' Resolved from the IoC container in the constructor. It is the only source of UserType, which
    ''' updateContextMenu reads.
    ''' </summary>
    Private m_settings As IRuntimeSettings
#End Region

#Region "Methods"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UIMethods.ApplyCultureToForm(Me)

        m_settings = Caliburn.Micro.IoC.Get(Of IRuntimeSettings)()

        TDMViewARA.CaptionSub = GlobalResource.ctlTDMService1000Txt_TdmViewARA
        ' PadLeft(4 + Length) adds exactly four leading spaces whatever the text. For example, a
        ' 7-character caption is padded to 11.
        TDMViewARA.CaptionSub = TDMViewARA.CaptionSub.PadLeft(4 + TDMViewARA.CaptionSub.Length)
        lblErrors.Text = lblErrors.Text.PadLeft(4 + lblErrors.Text.Length)
        lblPorts.Text = lblPorts.Text.PadLeft(4 + lblPorts.Text.Length)

        ' The port grids are sized from each site's mounted trunk count, and the Boolean marks the
        ' local grid. The site reflectors must already exist when the control is built, because
        ' the constructor has no Try block.
        TDMPortsLocal.Init(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, True)
        TDMPortsRemote.Init(Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr, False)
    End Sub

    ''' <summary>
    ''' Shows the drop count for one side in lblLocalErrors or lblRemoteErrors. It parses the
    ''' monitor's text counter, maintains that side's baseline field, and formats either the raw
    ''' reading or the reading minus the baseline, depending on the radio buttons. It returns True
    ''' on success; on any exception it logs and returns False.
    ''' </summary>
    Friend Function setTdmCurrentDrops(ByVal p_clearCounters As Boolean, _
                                       ByVal p_isLocal As Boolean) As Boolean _
    Implements ITDMServiceControl.setTdmCurrentDrops
        Dim m_str As String
        Dim m_tdmCurrentDropsUInt As UInt32
        Dim m_tdmCurrentDropsAccumulative As UInt32
        Try
            Dim m_tdmCurrentDropsRead As UInt32

            ' If p_clearCounters is True or the counter < current reflection will be reseated the current state
            If p_isLocal Then
                ' When parsing fails, m_tdmCurrentDropsUInt keeps its default of 0, so an
                ' unreadable counter is handled as zero drops, and a nonzero baseline is then
                ' reset to 0 below.
                If UInt32.TryParse(Link.LocalMonitor.MonitorDataObj.TDMCurrentDrops, m_tdmCurrentDropsRead) AndAlso _
                   m_tdmCurrentDropsRead > -1 Then
                    m_tdmCurrentDropsUInt = m_tdmCurrentDropsRead
                End If

                ' Clearing sets the baseline to the current reading, so current mode shows 0.
                ' Otherwise a reading below the baseline means the device counter restarted, and
                ' the baseline drops to 0. Either way the baseline never exceeds the reading, so
                ' the UInt32 subtraction below cannot go negative.
                If p_clearCounters Then
                    m_tdmCurrentDropsLocal = m_tdmCurrentDropsUInt
                Else
                    If m_tdmCurrentDropsLocal > m_tdmCurrentDropsUInt Then
                        m_tdmCurrentDropsLocal = 0
                    End If
                End If

                ' Despite its name, this variable holds the baseline for the chosen side, not a
                ' running sum.
                m_tdmCurrentDropsAccumulative = m_tdmCurrentDropsLocal
            Else
                If UInt32.TryParse(Link.RemoteMonitor.MonitorDataObj.TDMCurrentDrops, m_tdmCurrentDropsRead) AndAlso _
                   m_tdmCurrentDropsRead > -1 Then
                    m_tdmCurrentDropsUInt = m_tdmCurrentDropsRead
                End If

                If p_clearCounters Then
                    m_tdmCurrentDropsRemote = m_tdmCurrentDropsUInt
                Else
                    If m_tdmCurrentDropsRemote > m_tdmCurrentDropsUInt Then
                        m_tdmCurrentDropsRemote = 0
                    End If
                End If

                m_tdmCurrentDropsAccumulative = m_tdmCurrentDropsRemote
            End If

            ' If user chose Accumulative mode display accumulative counters but current otherwise
            If rbtnAccumulative.Checked Then
                ' Accumulative mode shows the device reading itself. For example, with a baseline
                ' of 40 and a reading of 55, accumulative mode shows 55 and current mode shows 15.
                ' If the reading then falls to 10, the baseline resets to 0 and current mode shows
                ' 10.
                m_str = m_tdmCurrentDropsUInt.ToString()
            Else
                m_str = Convert.ToString(m_tdmCurrentDropsUInt - _
                                         m_tdmCurrentDropsAccumulative)
            End If

            If p_isLocal Then
                ' The label is assigned only when the text differs, so an unchanged count leaves
                ' the label untouched.
                If Not lblLocalErrors.Text.Equals(m_str) Then lblLocalErrors.Text = m_str
            ElseIf Not lblRemoteErrors.Text.Equals(m_str) Then
                lblRemoteErrors.Text = m_str
            End If

            ' Activates the radiobuttons used to choose the display mode of TDM Counters
            If Not rbtnAccumulative.Enabled Then
                rbtnAccumulative.Enabled = True
                rbtnCurrent.Enabled = True
            End If
            setTdmCurrentDrops = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
            setTdmCurrentDrops = False
        End Try
    End Function

    ''' <summary>
    ''' Refreshes one side's port grid from the monitor's line-status string, then refreshes the
    ''' trunk-type label and, when both ends support it, the hot-standby banner. It returns False
    ''' only when an exception was logged.
    ''' </summary>
    Friend Function setLineStatuses(ByVal p_isLocal As Boolean) As Boolean _
    Implements ITDMServiceControl.setLineStatuses
        Try
            Dim m_TDMLineStatuses As String
            If p_isLocal Then
                m_TDMLineStatuses = Link.LocalMonitor.MonitorDataObj.TDMLineStatuses

                ' A null or empty status string skips the port update, but the trunk-type label
                ' and hot-standby state below are still refreshed.
                If Not String.IsNullOrEmpty(m_TDMLineStatuses) Then
                    ' The product's own OPOSupported flag picks the overload. Without that flag,
                    ' the site's loopback table is passed as well. Both overloads take the master
                    ' site's active trunks. This flag is distinct from the private OPOSupported
                    ' property used further down.
                    If Link.LocalProductId.OPOSupported Then
                        TDMPortsLocal.updateTDMPorts(CMonitorDataObj.ConvertTrunksStatusesToArray(m_TDMLineStatuses), _
                                                     Link.MasterSiteReflector.ActiveTrunks)
                    Else
                        TDMPortsLocal.updateTDMPorts(CMonitorDataObj.ConvertTrunksStatusesToArray(m_TDMLineStatuses), _
                                                     Link.LocalSiteReflector.LoopbackTable, _
                                                     Link.MasterSiteReflector.ActiveTrunks)
                    End If
                End If
            Else
                m_TDMLineStatuses = Link.RemoteMonitor.MonitorDataObj.TDMLineStatuses

                If Not String.IsNullOrEmpty(m_TDMLineStatuses) Then
                    If Link.RemoteProductId.OPOSupported Then
                        TDMPortsRemote.updateTDMPorts(CMonitorDataObj.ConvertTrunksStatusesToArray(m_TDMLineStatuses), _
                                                      Link.MasterSiteReflector.ActiveTrunks)
                    Else
                        TDMPortsRemote.updateTDMPorts(CMonitorDataObj.ConvertTrunksStatusesToArray(m_TDMLineStatuses), _
                                                      Link.RemoteSiteReflector.LoopbackTable, _
                                                      Link.MasterSiteReflector.ActiveTrunks)
                    End If
                End If
            End If

            setTDMType()

            ' Hot Standby information is obtained from the master site and displayed above the TDM element Window
            If OPOSupported Then
                HotStandbyUpdate()
            End If

            setLineStatuses = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
            setLineStatuses = False
        End Try
    End Function

    ''' <summary>
    ''' Resets the whole control to its disconnected look. The drop baselines are not reset here, so
    ''' the next update keeps the old baseline unless the reading is below it.
    ''' </summary>
    Public Sub clear(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.clear
        Try
            If p_isARASupported Then
                ' SubItems(1) is the local column and SubItems(2) the remote column, matching what
                ' araTdmQualityUpdate compares. Image index 0 is the reset state.
                For i As Integer = 0 To TDMViewARA.Items.Count() - 1
                    TDMViewARA.Items(i).SubItems(1).Text = ""
                    TDMViewARA.Items(i).SubItems(2).Text = ""

                    If TDMViewARA.Items(i).ImageIndex > 0 Then
                        TDMViewARA.Items(i).ImageIndex = 0
                    End If
                Next
            End If

            lblLocalErrors.Text = String.Empty
            lblRemoteErrors.Text = String.Empty

            ' Clears the Hot Standby Active Link
            If lblHotStandbyActive.Visible Then
                lblHotStandbyActive.Visible = False
                lblgTDM.BackColor = SystemColors.Highlight
                lblgTDM.BackColorDark = SystemColors.Highlight
                lblgTDM.BackColorLight = SystemColors.InactiveCaption
            End If

            TDMPortsLocal.clear()
            TDMPortsRemote.clear()

            ClearTDMType()

            rbtnAccumulative.Enabled = False
            rbtnCurrent.Enabled = False

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the remote side: the remote ARA column, the remote error label and the remote
    ''' port grid. The row's ImageIndex belongs to the whole item, so its icon is reset for the
    ''' local side too. The hot-standby banner and trunk-type label are left unchanged.
    ''' </summary>
    Public Sub ClearRemote(ByVal p_isARASupported As Boolean) Implements BraveRo.Interfaces.ITDMServiceControl.ClearRemote
        Try
            If p_isARASupported Then
                For i As Integer = 0 To TDMViewARA.Items.Count() - 1
                    TDMViewARA.Items(i).SubItems(2).Text = ""

                    If TDMViewARA.Items(i).ImageIndex > 0 Then
                        TDMViewARA.Items(i).ImageIndex = 0
                    End If
                Next
            End If

            lblRemoteErrors.Text = String.Empty

            TDMPortsRemote.clear()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    Public Sub araTdmQualityUpdate(ByVal p_clearCounters As Boolean, ByVal p_communityType As GlobalConsts.eCommunityType) Implements BraveRo.Interfaces.ITDMServiceControl.araTdmQualityUpdate
        ' Static locals persist across calls on this instance and hold the last quality painted
        ' for each side. The starting value of -1 makes the first call report a change unless the
        ' quality is also -1.
        Static previousLocalTDM As Int32 = -1
        Static previousRemoteTDM As Int32 = -1
        Try
            Dim paintIsNeeded As Boolean = False
            Dim m_str As String = String.Empty
            If TDMViewARA.Items.Count() > 0 Then
                Dim m_tdmCurrentDropsUInt As UInt32
                ' Community_1 reads the local monitor and Community_2 reads the remote one. Any
                ' other value updates neither, so m_str stays empty and only a caption change can
                ' trigger a paint.
                Select Case p_communityType
                    Case GlobalConsts.eCommunityType.Community_1
                        If Link.LocalMonitor IsNot Nothing Then
                            Dim m_tdmCurrentDropsRead As UInt32

                            ' If p_clearCounters is True or the counter < current reflection will be reseated the current state
                            If UInt32.TryParse(Link.LocalMonitor.MonitorDataObj.TDMCurrentDrops, m_tdmCurrentDropsRead) AndAlso _
                               m_tdmCurrentDropsRead > -1 Then
                                m_tdmCurrentDropsUInt = m_tdmCurrentDropsRead
                            End If

                            ' The baseline update mirrors setTdmCurrentDrops, but no label is
                            ' written here. A failed parse again counts as zero.
                            If p_clearCounters Then
                                m_tdmCurrentDropsLocal = m_tdmCurrentDropsUInt
                            Else
                                If m_tdmCurrentDropsLocal > m_tdmCurrentDropsUInt Then
                                    m_tdmCurrentDropsLocal = 0
                                End If
                            End If

                            ' The local value is compared with both the stored previous value and
                            ' the text currently shown in the local column.
                            paintIsNeeded = CompareTDMValues(previousLocalTDM, TDMViewARA.Items(0).SubItems(1).Text, Link.LocalMonitor.TDMQuality)
                            m_str = Link.LocalMonitor.TDMQuality.ToString()
                        End If
                    Case GlobalConsts.eCommunityType.Community_2
                        If Link.RemoteMonitor IsNot Nothing Then
                            Dim m_tdmCurrentDropsRead As UInt32

                            ' If p_clearCounters is True or the counter < current reflection will be reseated the current state
                            If UInt32.TryParse(Link.RemoteMonitor.MonitorDataObj.TDMCurrentDrops, m_tdmCurrentDropsRead) AndAlso _
                               m_tdmCurrentDropsRead > -1 Then
                                m_tdmCurrentDropsUInt = m_tdmCurrentDropsRead
                            End If

                            If p_clearCounters Then
                                m_tdmCurrentDropsRemote = m_tdmCurrentDropsUInt
                            Else
                                If m_tdmCurrentDropsRemote > m_tdmCurrentDropsUInt Then
                                    m_tdmCurrentDropsRemote = 0
                                End If
                            End If

                            paintIsNeeded = CompareTDMValues(previousRemoteTDM, TDMViewARA.Items(0).SubItems(2).Text, Link.RemoteMonitor.TDMQuality)
                            m_str = Link.RemoteMonitor.TDMQuality.ToString()
                        End If
                End Select

                ' The evaluation caption depends on the local monitor's flag, whichever side is
                ' being updated. A missing local monitor falls through to the ordinary caption.
                If Link.LocalMonitor IsNot Nothing AndAlso Link.LocalMonitor.IsTDMEvaluated Then
                    If TDMViewARA.CaptionSub <> TDM_QUALITY_EVAL Then
                        TDMViewARA.CaptionSub = TDM_QUALITY_EVAL
                        paintIsNeeded = True
                    End If
                ElseIf TDMViewARA.CaptionSub <> TDM_QUALITY Then
                    TDMViewARA.CaptionSub = TDM_QUALITY
                    paintIsNeeded = True
                End If

                ' The view is pushed new data only when the value or the caption changed, which
                ' limits repaints on polls where nothing changed.
                If paintIsNeeded Then
                    TDMViewARA.TDMUpdatedData(p_communityType, m_str)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    Public Sub adjust() Implements BraveRo.Interfaces.ITDMServiceControl.adjust
        Try
            ' Sets the Bar Size
            TDMViewARA.BarSize = 90

            ' Sets the Size values location
            TDMViewARA.CaptionRelativePosition = True

            ' Sets the bars graphic style
            TDMViewARA.Style = LinkQualityCtrl.eStyle.MultipleColor

            ' Colors used to paint the flat gradients
            TDMViewARA.BlendColor1 = Color.LightGreen
            TDMViewARA.BlendColor2 = Color.ForestGreen

            ' Draws a border limit line
            TDMViewARA.LimitBorder = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Loopback configuration is offered only when at least one trunk is present and the user is
    ''' not a VIP_User. The click handler itself re-checks the limited state and the trunk count.
    ''' </summary>
    Public Sub updateContextMenu() Implements BraveRo.Interfaces.ITDMServiceControl.updateContextMenu
        If Link.BasicDataObj.CurrentTrunksNbr > 0 AndAlso _
            UserType <> GlobalConsts.eUserType.VIP_User Then
            mnuItmLoopbacks.Enabled = True
        Else
            mnuItmLoopbacks.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' These Shadows properties forward to the base control, so the interface members resolve to
    ''' the real control members.
    ''' </summary>
    Public Shadows Property Anchor() As AnchorStyles Implements BraveRo.Interfaces.ITDMServiceControl.Anchor
        Get
            Return MyBase.Anchor
        End Get
        Set(ByVal value As AnchorStyles)
            MyBase.Anchor = value
        End Set
    End Property

    ''' <summary>
    ''' Resizes both port grids to the sites' current mounted trunk counts, using the same flag
    ''' convention as Init in the constructor.
    ''' </summary>
    Public Sub UpdatePorts() Implements BraveRo.Interfaces.ITDMServiceControl.UpdatePorts
        Try
            TDMPortsLocal.Update(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, True)
            TDMPortsRemote.Update(Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr, False)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Returns the control itself so a host holding only the interface can place it on a form.
    ''' </summary>
    Public Shadows ReadOnly Property Control() As System.Windows.Forms.Control _
    Implements ITDMServiceControl.Control
        Get
            Return Me
        End Get
    End Property

    Public Shadows Property Height() As Integer _
    Implements ITDMServiceControl.Height
        Get
            Return MyBase.Height
        End Get
        Set(ByVal value As Integer)
            MyBase.Height = value
        End Set
    End Property

    Public Shadows Property Location() As System.Drawing.Point _
    Implements ITDMServiceControl.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As Point)
            MyBase.Location = value
        End Set
    End Property

    Public Shadows Property Name() As String _
    Implements ITDMServiceControl.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public Shadows Property Size() As System.Drawing.Size _
    Implements ITDMServiceControl.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As Size)
            MyBase.Size = value
        End Set
    End Property

    Public Shadows Property TabIndex() As Integer _
    Implements ITDMServiceControl.TabIndex
        Get
            Return MyBase.TabIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property

    Public Shadows Property Top() As Integer _
    Implements ITDMServiceControl.Top
        Get
            Return MyBase.Top
        End Get
        Set(ByVal value As Integer)
            MyBase.Top = value
        End Set
    End Property

    Public Shadows Property Visible() As Boolean _
    Implements ITDMServiceControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Property MonitorEnabled() As Boolean _
    Implements ITDMServiceControl.MonitorEnabled
        Get
            Return TDMViewARA.MonitorEnabled
        End Get
        Set(ByVal Value As Boolean)
            TDMViewARA.MonitorEnabled = Value
        End Set
    End Property

    Public Property VisibleTDMViewAra() As Boolean _
    Implements ITDMServiceControl.VisibleTDMViewAra
        Get
            Return TDMViewARA.Visible
        End Get
        Set(ByVal Value As Boolean)
            TDMViewARA.Visible = Value
        End Set
    End Property

    Public Property CountersCurrentMode() As Boolean _
    Implements ITDMServiceControl.CountersCurrentMode
        Get
            Return rbtnCurrent.Checked
        End Get
        Set(ByVal value As Boolean)
            ' The two radio buttons share lblgTDM, so True checks rbtnCurrent and False checks
            ' rbtnAccumulative. setTdmCurrentDrops tests only rbtnAccumulative.
            rbtnCurrent.Checked = value
            rbtnAccumulative.Checked = Not value
        End Set
    End Property


    ''' <summary>
    ''' The Finally block makes the base Dispose run even if Dispose(True) throws. Its argument is
    ''' the control's own Disposing flag.
    ''' </summary>
    Protected Overloads Sub Dispose() Implements ITDMServiceControl.Dispose
        Try
            Dispose(True)
        Finally
            MyBase.Dispose(Me.Disposing)
        End Try
    End Sub
#End Region
#Region "Manage_Window_Messages"
    ''' <summary>
    ''' Returns True when the quality must be repainted, either because the shown text differs from
    ''' the quality or because the stored previous value differs. On True, the new quality is
    ''' written back through the ByRef parameter. For example, shown "" with quality 0 and previous
    ''' 0 gives False; the same with previous -1 gives True and stores 0.
    ''' </summary>
    Private Function CompareTDMValues(ByRef CurrentValue As Int32, ByVal CurrentDisplayedString As String, ByVal TDMQuality As Int32) As Boolean
        Dim Result As Boolean
        Try
            Result = False
            If CurrentDisplayedString.Equals(String.Empty) Then
                If TDMQuality <> 0 Then
                    Result = True
                End If
            ElseIf TDMQuality.ToString.Equals(CurrentDisplayedString) = False Then
                Result = True
            End If
            If CurrentValue <> TDMQuality Then
                Result = True
            End If
            If Result Then
                CurrentValue = TDMQuality
            End If
            CompareTDMValues = Result
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
            ' Nothing in a Boolean function yields False, so a failed comparison does not trigger
            ' a repaint.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Updates TDM type label with connected IDU type description 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setTDMType()
        Try
            ' The label is rewritten only when it lacks the current type description. An empty
            ' description makes IndexOf return 0, so the label is left as is. ClearTDMType
            ' restores the generic text, and the next call rewrites it.
            If lblPorts.Text.IndexOf(Link.LocalSiteReflector.IDUObj.TrunksTypeDesc) < 0 Then
                lblPorts.Text = "     " + Link.LocalSiteReflector.IDUObj.TrunksTypeDesc + " " + _
                                GlobalResource.ctlTDMService1800Msg_Ports
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    Private Sub DrawRectangle(ByVal p_color As Color, _
                              ByVal p_borderPixels As Integer, _
                              ByVal e As PaintEventArgs)
        Try
            Using borderBrush As New SolidBrush(p_color), borderPen As New Pen(borderBrush, p_borderPixels)
                ' Width - 1 and Height - 1 keep the right and bottom border lines inside the
                ' panel's drawable area. Using disposes the brush and pen after each draw.
                e.Graphics.DrawRectangle(borderPen, _
                                         New Rectangle(0, 0, pnlTDM.Width - 1, pnlTDM.Height - 1))
            End Using
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Resets the TDM type label to the default text (after device being disconnected)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearTDMType()
        Try
            lblPorts.Text = "     " + GlobalResource.genTxt_TdmPorts
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

#End Region
#Region "ManagePopupWindow"
    Private Sub mnuItmLoopbacks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItmLoopbacks.Click
        Try
            ' In the limited application state, a message is shown instead of the dialog.
            ' Otherwise the loopback dialog opens only when trunks exist, and it is read-only if
            ' either site is.
            If Link.LimitedStatesManager IsNot Nothing AndAlso _
               Link.LimitedStatesManager.CheckLimitedState() = CLimitedStatesManager.eApplicationStates.eLimited Then
                MessageBox.Show(GlobalConsts.UNSUPPORTED_DUE_LIMITED, _
                                GlobalConsts.SeltaVelName, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Information)
            ElseIf Link.BasicDataObj.CurrentTrunksNbr > 0 Then
                Dim TrunksProp As New frmLoopback2000(ReadOnlyMode)
                TrunksProp.ShowDialog()
                ' A form shown with ShowDialog is hidden rather than disposed when closed, so it
                ' is disposed explicitly here.
                TrunksProp.Dispose()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub
#End Region

#Region "Custom My Draws"
    Private Sub pnlTDM_Paint(ByVal sender As Object, _
                             ByVal e As System.Windows.Forms.PaintEventArgs) _
                             Handles pnlTDM.Paint
        Try
            Dim borderPixels As Integer = 1
            ' Redraws a 1-pixel Highlight border around pnlTDM on every paint of the panel.
            DrawRectangle(SystemColors.Highlight, _
                          borderPixels, _
                          e)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub
#End Region

#Region "Custom Subclasses"
    ' Gives the focus to the clicked control
    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblErrors.MouseClick, lblPorts.MouseClick
        CType(sender, System.Windows.Forms.Control).Focus()
        Return
    End Sub
#End Region

#Region "Controls Subclasses"

    ''' <summary>
    ''' Shows the master site's hot-standby text. The title bar turns red when the master is active
    ''' in secondary mode or not active in primary mode; for any other status the banner is hidden
    ''' and the default colours return. A missing hot-standby object throws on first use and is
    ''' logged, leaving the display unchanged.
    ''' </summary>
    Private Sub HotStandbyUpdate()
        Try
            Dim HotStandby As CHotStandby

            ' Gets the Hot Standby information of the master site
            HotStandby = Link.MasterSiteReflector.HotStandbyObj

            ' Under Option Compare Text this = ignores case, so text differing only in case is not
            ' reassigned.
            If Not lblHotStandbyActive.Text = HotStandby.HotStandbyDisplayValue Then
                lblHotStandbyActive.Text = HotStandby.HotStandbyDisplayValue
            End If

            If HotStandby.Status = CHotStandby.eHotStandbyStatuses.active Then
                lblHotStandbyActive.ForeColor = SystemColors.HighlightText
                lblHotStandbyActive.Visible = True

                If HotStandby.Mode = CHotStandby.eHotStandbyModes.secondary Then
                    lblgTDM.BackColor = Color.Red
                    lblgTDM.BackColorDark = Color.Red
                    lblgTDM.BackColorLight = Color.Red
                Else
                    lblgTDM.BackColor = SystemColors.Highlight
                    lblgTDM.BackColorDark = SystemColors.Highlight
                    lblgTDM.BackColorLight = SystemColors.InactiveCaption
                End If


            ElseIf HotStandby.Status = CHotStandby.eHotStandbyStatuses.notActive Then
                lblHotStandbyActive.ForeColor = SystemColors.InactiveCaptionText
                lblHotStandbyActive.Visible = True

                If HotStandby.Mode = CHotStandby.eHotStandbyModes.primary Then
                    lblgTDM.BackColor = Color.Red
                    lblgTDM.BackColorDark = Color.Red
                    lblgTDM.BackColorLight = Color.Red
                Else
                    lblgTDM.BackColor = SystemColors.Highlight
                    lblgTDM.BackColorDark = SystemColors.Highlight
                    lblgTDM.BackColorLight = SystemColors.InactiveCaption
                End If


            Else
                lblHotStandbyActive.Visible = False
                lblgTDM.BackColor = SystemColors.Highlight
                lblgTDM.BackColorDark = SystemColors.Highlight
                lblgTDM.BackColorLight = SystemColors.InactiveCaption
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' True only when the two agent versions share a feature set with OPO enabled, and both sites
    ''' have a hot-standby object that reports Supported. Any exception is logged and gives False.
    ''' </summary>
    Private ReadOnly Property OPOSupported() As Boolean
        Get
            Try
                Dim commonFeatures As New CProductID.Features()
                If Link.LocalProductId.CommonSupportedFeatures(Link.LocalProductId.AgentVersion, _
                                                               Link.RemoteProductId.AgentVersion, _
                                                               commonFeatures) AndAlso _
                commonFeatures.OPO AndAlso _
                Link.LocalSiteReflector.HotStandbyObj IsNot Nothing AndAlso _
                    Link.LocalSiteReflector.HotStandbyObj.Supported AndAlso _
                Link.RemoteSiteReflector.HotStandbyObj IsNot Nothing AndAlso _
                    Link.RemoteSiteReflector.HotStandbyObj.Supported Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
                Return False
            End Try
        End Get
    End Property

#Region "Properties"

    ''' <summary>
    ''' Passed to the loopback dialog. A read-only flag on either site is enough to open it
    ''' read-only.
    ''' </summary>
    Private ReadOnly Property ReadOnlyMode() As Boolean
        Get
            Return Link.LocalSiteReflector.ReadOnly OrElse _
                    Link.RemoteSiteReflector.ReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Read through the settings resolved in the constructor and used by updateContextMenu to hide
    ''' loopbacks from VIP_User.
    ''' </summary>
    Private ReadOnly Property UserType() As GlobalConsts.eUserType
        Get
            Return m_settings.UserType()
        End Get
    End Property
#End Region
End Class
