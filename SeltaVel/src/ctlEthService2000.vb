' Shows Ethernet throughput for the local and remote ends of a link, as text in the EthView list
' and as bars in EthViewARA. A caller polls UpdateControl once per end. Each call computes a frame
' delta, fills the in and out rows for that end in frames or in bytes according to rbtKbps, and
' then adjusts the header for frame-fill mode and ring RPL state. ARAEthTroughputUpdate keeps
' cached min, max, current and rate values for each end in Static locals and pushes them to
' EthViewARA only when CompareEthValues finds a change larger than its sensitivity. Clear and
' ClearRemoteMonitor blank the value columns and reset the notifier and header colors.
Option Compare Text

Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo.Interfaces

''' <summary>
''' Value columns are shared by every method here: in EthView, column 1 holds the row label, column
''' 2 the local value and column 3 the remote value; in EthViewARA, column 1 is local and column 2
''' is remote.
''' </summary>
Public Class ctlEthService2000
    Implements IEthServiceControl
    
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Culture is applied before the item texts are set at the end of the constructor, so the
        ' localized resource strings set there are not overwritten.
        BraveRo.UIMethods.ApplyCultureToForm(Me)
        ' Add any initialization after the InitializeComponent() call.

        EthView.Height = EthView.Items(0).Bounds.Height * (EthView.Items.Count + 0.2) 'Setting the view height that it will be adjust as wanted each Item is one ro 
        EthView.killFlicking() 'Initilize Flickering

        ' The notifier starts with no text; only its tooltip, set in UpdateItemsTexts, carries the
        ' message.
        m_notifierFrameFillMode.Text = String.Empty
        m_notifierFrameFillMode.AddTooltipEvent()
        Me.UpdateItemsTexts()

    End Sub

#Region "Methods"
    ''' <summary>
    ''' Local polls write column 2 and remote polls write column 3. Row 0 is the incoming direction
    ''' and row 1 is the outgoing one, matching the Rx and Tx labels.
    ''' </summary>
    Public Sub UpdateControl(ByVal p_isLocal As Boolean) Implements IEthServiceControl.UpdateControl
        Try
            ' Static locals in an instance method keep their values between calls on this control,
            ' so each end keeps its own previous and absolute counters from one poll to the next.
            Static iLocalPreviousTotalFrames As UInt32 = 0
            Static iRemotePreviousTotalFrames As UInt32 = 0

            Static iLocalAbsoluteTotalFrames As UInt32
            Static iLocalAbsoluteTotalBytes As UInt32
            Static iLocalPreviousOutFrames As UInt32
            Static iLocalPreviousOutBytes As UInt32
            Static iRemoteAbsoluteTotalFrames As UInt32
            Static iRemoteAbsoluteTotalBytes As UInt32
            Static iRemotePreviousOutFrames As UInt32
            Static iRemotePreviousOutBytes As UInt32

            ' The delta is computed once per call and shared by all four text calculations, so
            ' frames and bytes describe the same interval.
            Dim iLocalDeltaFrames As Double
            Dim iRemoteDeltaFrames As Double
            Dim iCurrentItemIndex As Integer
            Dim sItemText As String

            If p_isLocal Then
                With Link.LocalMonitor.MonitorDataObj
                    iCurrentItemIndex = 2
                    ' The background interval is passed along with the current and previous
                    ' totals, so the delta depends on the polling period configured on the
                    ' adapter.
                    iLocalDeltaFrames = CEthernetTraficCalculatorModel.CalculateTotalFramesAndDelta( _
                        .TotalFrames, _
                        Link.LinkManager.CLAdapter.BackgroundInterval, _
                        iLocalPreviousTotalFrames)

                    ' Both the frames text and the bytes text are computed on every call,
                    ' whichever unit is selected, so the counters handed to the model advance even
                    ' while their row is not shown.
                    sItemText = CEthernetTraficCalculatorModel.TpPortInFrames( _
                        Link.LocalMonitor.MonitorDataObj, _
                        iLocalDeltaFrames, iLocalAbsoluteTotalFrames)
                    ' Rows are written only when the text changed, which avoids repainting the
                    ' list on every poll while the value stays the same.
                    If Not rbtKbps.Checked AndAlso Not EthView.Items(0).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(0).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortInBytes( _
                        Link.LocalMonitor.MonitorDataObj, _
                        iLocalDeltaFrames, iLocalAbsoluteTotalBytes)
                    If rbtKbps.Checked AndAlso Not EthView.Items(0).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(0).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortOutFrames(Link.LocalMonitor.MonitorDataObj, iLocalDeltaFrames, iLocalPreviousOutFrames)
                    If Not rbtKbps.Checked AndAlso Not EthView.Items(1).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(1).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortOutBytes(Link.LocalMonitor.MonitorDataObj, iLocalDeltaFrames, iLocalPreviousOutBytes)
                    If rbtKbps.Checked AndAlso Not EthView.Items(1).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(1).SubItems(iCurrentItemIndex).Text = sItemText
                    End If
                End With
            Else
                With Link.RemoteMonitor.MonitorDataObj
                    ' Same sequence as the local branch, but it reads the remote monitor, writes
                    ' column 3 and uses the remote set of Static counters, so the two ends never
                    ' share state.
                    iCurrentItemIndex = 3
                    iRemoteDeltaFrames = CEthernetTraficCalculatorModel.CalculateTotalFramesAndDelta( _
                        .TotalFrames, _
                        Link.LinkManager.CLAdapter.BackgroundInterval, _
                        iRemotePreviousTotalFrames)

                    sItemText = CEthernetTraficCalculatorModel.TpPortInFrames( _
                        Link.RemoteMonitor.MonitorDataObj, _
                        iRemoteDeltaFrames, iRemoteAbsoluteTotalFrames)
                    If Not rbtKbps.Checked AndAlso Not EthView.Items(0).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(0).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortInBytes( _
                        Link.RemoteMonitor.MonitorDataObj, _
                        iRemoteDeltaFrames, iRemoteAbsoluteTotalBytes)
                    If rbtKbps.Checked AndAlso Not EthView.Items(0).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(0).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortOutFrames(Link.RemoteMonitor.MonitorDataObj, iRemoteDeltaFrames, iRemotePreviousOutFrames)
                    If Not rbtKbps.Checked AndAlso Not EthView.Items(1).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(1).SubItems(iCurrentItemIndex).Text = sItemText
                    End If

                    sItemText = CEthernetTraficCalculatorModel.TpPortOutBytes(Link.RemoteMonitor.MonitorDataObj, iRemoteDeltaFrames, iRemotePreviousOutBytes)
                    If rbtKbps.Checked AndAlso Not EthView.Items(1).SubItems(iCurrentItemIndex).Text.Equals(sItemText) Then
                        EthView.Items(1).SubItems(iCurrentItemIndex).Text = sItemText
                    End If
                End With
            End If

            ' Show info message if in full fill mode
            ShowInfoIfFullMode()

            'Handle Ring RPL state
            HandleRingRPLState()

        Catch ex As Exception
            ' The exception is logged and swallowed; the next poll simply tries again with the
            ' same Static state.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks both value columns of every row. The ARA columns are touched only when the caller
    ''' says ARA is supported.
    ''' </summary>
    Public Sub Clear(ByVal p_isARASupported As Boolean) Implements IEthServiceControl.Clear
        Try
            Dim i As Integer
            For i = 0 To EthView.Items.Count - 1 Step 1
                EthView.Items(i).SubItems(2).Text = ""
                EthView.Items(i).SubItems(3).Text = ""
            Next

            If p_isARASupported Then
                For i = 0 To EthViewARA.Items.Count - 1
                    EthViewARA.Items(i).SubItems(1).Text = ""
                    EthViewARA.Items(i).SubItems(2).Text = ""
                Next i
            End If

            ' Hiding the notifier matters: ShowInfoIfFullMode shows it again only while it is
            ' hidden, so this lets the full-mode message and the cyan header reappear on the next
            ' update.
            m_notifierFrameFillMode.Visible = False
            lblgEthService.BackColorDark = SystemColors.Highlight
            lblgEthService.BackColorLight = SystemColors.InactiveCaption

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the remote columns, but the notifier and header colors are reset for the whole
    ''' control, as in Clear.
    ''' </summary>
    Public Sub ClearRemoteMonitor(ByVal p_isARASupported As Boolean) Implements IEthServiceControl.ClearRemoteMonitor
        Try
            Dim i As Integer
            For i = 0 To EthView.Items.Count - 1 Step 1
                EthView.Items(i).SubItems(3).Text = ""
            Next

            If p_isARASupported Then
                For i = 0 To EthViewARA.Items.Count - 1
                    EthViewARA.Items(i).SubItems(2).Text = ""
                Next i
            End If

            m_notifierFrameFillMode.Visible = False
            lblgEthService.BackColorDark = SystemColors.Highlight
            lblgEthService.BackColorLight = SystemColors.InactiveCaption

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the bar appearance of EthViewARA and then reapplies the localized captions and labels.
    ''' </summary>
    Public Sub Adjust() Implements IEthServiceControl.Adjust
        Try
            EthViewARA.CaptionRelativePosition = False
            EthViewARA.SubLimit = 100
            EthViewARA.BarSize = 40.0
            EthViewARA.BarColor = Color.LightGreen
            EthViewARA.Style = BraveRo.LinkQualityCtrl.eStyle.SingleColor
            EthViewARA.BlendColor1 = Color.LightGreen
            EthViewARA.BlendColor2 = Color.ForestGreen

            Me.UpdateItemsTexts()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Subscriber maps to the local end and Agent to the remote end. Any other community type does
    ''' nothing. The E1 statics belong to the local end and the E2 statics to the remote end, and
    ''' each keeps its values between calls.
    ''' </summary>
    Public Sub ARAEthTroughputUpdate(ByVal p_communityType As GlobalConsts.eCommunityType) Implements IEthServiceControl.ARAEthTroughputUpdate
        Static m_fEthMinE1 As Double
        Static m_fEthMinE2 As Double
        Static m_fEthMaxE1 As Double
        Static m_fEthMaxE2 As Double
        Static m_fEthCurrentE1 As Double
        Static m_fEthCurrentE2 As Double
        ' These lists start as Nothing and are filled only once CompareEthValues reports a change
        ' and the monitor supplies rates.
        Static m_colRemaingRatesE1 As List(Of Double)
        Static m_colRemaingRatesE2 As List(Of Double)

        Try
            ' Example: a cached minimum of 10.00 against a reported 10.04 differs by 0.04, so it
            ' counts as unchanged; 10.10 differs by 0.10, so it counts as changed.
            Const SENSITIVITY As Double = 0.05
            Select Case p_communityType
                Case GlobalConsts.eCommunityType.Subscriber        'Local
                    ' The third argument is the text already shown in the local ARA column; the
                    ' cached values are updated through ByRef before EthUpdatedData reads them.
                    If CompareEthValues(Link.LocalMonitor, _
                                        m_fEthMinE1, _
                                        m_fEthMaxE1, _
                                        m_fEthCurrentE1, _
                                        m_colRemaingRatesE1, _
                                        SENSITIVITY, _
                                        EthViewARA.Items(0).SubItems(1).Text) Then
                        EthViewARA.EthUpdatedData(p_communityType, m_fEthMinE1, m_fEthMaxE1, m_fEthCurrentE1, m_colRemaingRatesE1)
                    End If

                Case GlobalConsts.eCommunityType.Agent       'Remote
                    If CompareEthValues(Link.RemoteMonitor, _
                                       m_fEthMinE2, _
                                       m_fEthMaxE2, _
                                       m_fEthCurrentE2, _
                                       m_colRemaingRatesE2, _
                                       SENSITIVITY, _
                                       EthViewARA.Items(0).SubItems(2).Text) Then
                        EthViewARA.EthUpdatedData(p_communityType, m_fEthMinE2, m_fEthMaxE2, m_fEthCurrentE2, m_colRemaingRatesE2)
                    End If
            End Select

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any tracked value moved by more than Sensitivity, and in that case copies
    ''' the new values into the ByRef caches. If an exception occurs it is logged and the function
    ''' ends without a Return, so it yields False.
    ''' </summary>
    Private Function CompareEthValues(ByRef p_monitorReflectionObj As CMonitorReflectionObj, _
                                      ByRef EthMin As Double, _
                                      ByRef EthMax As Double, _
                                      ByRef Current As Double, _
                                      ByRef RemaingRates As List(Of Double), _
                                      ByVal Sensitivity As Double, _
                                      ByVal strValue As String) As Boolean
        Try
            ' Each check below can only raise the flag, so every check runs and any one change is
            ' enough.
            Dim bResult As Boolean = False
            ' While the monitor passed in is Nothing, nothing is compared or cached for that end,
            ' and the result is False.
            If p_monitorReflectionObj IsNot Nothing Then
                'Current Throughput in ARA is compared to the value on EthView Control that is calculated a bit faster than the ARA clicker
                If Not strValue = "" AndAlso Not strValue = "--" Then
                    ' Non-numeric text skips this comparison. Both sides are rounded to one
                    ' decimal: 12.34 against a shown 12.4 gives 0.06, which is more than 0.05, so
                    ' it counts as a change.
                    If WmuxCommonCS.GlobalMethods.IsNumeric(strValue) AndAlso _
                        Math.Abs(Math.Round(p_monitorReflectionObj.CurrentEthThroughput, 1) - Convert.ToDouble(strValue)) > Sensitivity Then
                        bResult = True
                    End If
                Else
                    ' With no displayed value, "" or "--", any nonzero throughput counts as a
                    ' change, so the first real reading is always pushed.
                    If Not p_monitorReflectionObj.CurrentEthThroughput = 0 Then
                        bResult = True
                    End If
                End If

                If Math.Abs(EthMin - p_monitorReflectionObj.MinPeriodicEthThroughput) > Sensitivity Then
                    bResult = True
                End If
                If Math.Abs(EthMax - p_monitorReflectionObj.MaxPeriodicEthThroughput) > Sensitivity Then
                    bResult = True
                End If
                ' After rounding to one decimal, two different values differ by at least 0.1, so
                ' any change in the first decimal passes the 0.05 limit. For example, 12.34 and
                ' 12.36 round to 12.3 and 12.4.
                If Math.Abs(Math.Round(Current, 1) - Math.Round(p_monitorReflectionObj.CurrentEthThroughput, 1)) > Sensitivity Then
                    bResult = True
                End If
                ' IsAtddSupported decides which rate list is compared here and copied below, so
                ' the check and the cache always use the same source.
                If IsAtddSupported Then
                    If Not CEthernetTraficCalculatorModel.CompareArrays(RemaingRates, p_monitorReflectionObj.RemaingRates, Sensitivity) Then
                        bResult = True
                    End If
                Else
                    If Not CEthernetTraficCalculatorModel.CompareArrays(RemaingRates, p_monitorReflectionObj.RemaingRatesMaster, Sensitivity) Then
                        bResult = True
                    End If
                End If

                If bResult Then
                    EthMax = p_monitorReflectionObj.MaxPeriodicEthThroughput
                    Current = p_monitorReflectionObj.CurrentEthThroughput
                    EthMin = p_monitorReflectionObj.MinPeriodicEthThroughput

                    If IsAtddSupported Then
                        If p_monitorReflectionObj.RemaingRates IsNot Nothing Then
                            ' GetRange over the whole count makes a new list, so later changes to
                            ' the monitor's list do not change the cached copy. A Nothing source
                            ' leaves the previous cache as it is.
                            RemaingRates = p_monitorReflectionObj.RemaingRates.GetRange(0, p_monitorReflectionObj.RemaingRates.Count)
                        End If
                    Else
                        If p_monitorReflectionObj.RemaingRatesMaster IsNot Nothing Then
                            RemaingRates = p_monitorReflectionObj.RemaingRatesMaster.GetRange(0, p_monitorReflectionObj.RemaingRatesMaster.Count)
                        End If
                    End If
                End If
            End If

            Return bResult
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' When both ends are in Full mode, the notifier and cyan header are set once and the method
    ''' returns early. Otherwise they are reverted, but only if they had been shown, so default
    ''' colors are not written on every poll.
    ''' </summary>
    Private Sub ShowInfoIfFullMode()
        If Link.LocalSiteReflector.FrameFillMode = WmuxCommonCS.GlobalConsts.eFrameFillMode.Full Then
            If Link.RemoteSiteReflector.FrameFillMode = WmuxCommonCS.GlobalConsts.eFrameFillMode.Full Then
                ' Only show message once
                If m_notifierFrameFillMode.Visible = False Then
                    m_notifierFrameFillMode.Visible = True

                    lblgEthService.BackColorDark = Color.DarkCyan
                    lblgEthService.BackColorLight = Color.Cyan
                End If

                ' Returning here keeps the revert block below from running while both ends are
                ' still in Full mode.
                Return
            End If
        End If

        If m_notifierFrameFillMode.Visible = True Then
            m_notifierFrameFillMode.Visible = False

            lblgEthService.BackColorDark = SystemColors.Highlight
            lblgEthService.BackColorLight = SystemColors.InactiveCaption
        End If
    End Sub

    ''' <summary>
    ''' The Rx and Tx labels and the ARA caption are each indented by four leading spaces. Example:
    ''' "Rx" becomes "    Rx" with a length of 6.
    ''' </summary>
    Private Sub UpdateItemsTexts()
        Try
            EthView.Items(0).SubItems(1).Text = WmuxCommonCS.GlobalResource.ctlEthServiceTxt_EthViewRx
            EthView.Items(1).SubItems(1).Text = WmuxCommonCS.GlobalResource.ctlEthServiceTxt_EthViewTx

            EthView.Items(0).SubItems(1).Text = EthView.Items(0).SubItems(1).Text.PadLeft(4 + EthView.Items(0).SubItems(1).Text.Length)
            EthView.Items(1).SubItems(1).Text = EthView.Items(1).SubItems(1).Text.PadLeft(4 + EthView.Items(1).SubItems(1).Text.Length)

            EthViewARA.CaptionSub = WmuxCommonCS.GlobalResource.ctlEthServiceTxt_Title
            EthViewARA.CaptionSub = EthViewARA.CaptionSub.PadLeft(4 + EthViewARA.CaptionSub.Length)


            m_notifierFrameFillMode.TooltipText = WmuxCommonCS.GlobalResource.genMsg_estimatedThrouhputTooltip

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the master reflector exists and both ring objects exist and report support;
    ''' otherwise the header text is left as it is. Idle ring: the suffix is added and the header
    ''' goes grey regardless of frame-fill. Active ring, or no ring/NoRPL: the default colors come
    ''' back when the two ends are not both in Full mode; otherwise the cyan frame-fill colors
    ''' are set.
    ''' </summary>
    Private Sub HandleRingRPLState()
        ' Runs after ShowInfoIfFullMode on every update, so the header colors set here replace the
        ' ones set there.
        If Link.MasterSiteReflector IsNot Nothing Then
            If Link.MasterSiteReflector.RingObj IsNot Nothing AndAlso _
               Link.SlaveSiteReflector IsNot Nothing AndAlso _
               Link.SlaveSiteReflector.RingObj IsNot Nothing AndAlso _
               Link.MasterSiteReflector.RingObj.Supported AndAlso Link.SlaveSiteReflector.RingObj.Supported Then

                ' Idle ring: the header turns grey whatever the frame-fill mode, so the cyan
                ' full-mode color is hidden while the ring is idle.
                If Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.UnBlocked AndAlso Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL Then
                    ' The label text is compared before it is assigned, so an unchanged header is
                    ' not redrawn.
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth & " " & GlobalResource.RingIdleMode) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth & " " & GlobalResource.RingIdleMode
                    End If
                    lblgEthService.BackColorDark = SystemColors.InactiveCaption
                    lblgEthService.BackColorLight = SystemColors.InactiveCaption
                End If


                If Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.Blocked AndAlso Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL Then
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth & " " & GlobalResource.RingActiveMode) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth & " " & GlobalResource.RingActiveMode
                    End If

                    ' Active ring: the same rule as the full-mode notifier, cyan only when both
                    ' ends are Full.
                    If Not Link.LocalSiteReflector.FrameFillMode = GlobalConsts.eFrameFillMode.Full OrElse Not Link.RemoteSiteReflector.FrameFillMode = GlobalConsts.eFrameFillMode.Full Then
                        lblgEthService.BackColorDark = SystemColors.Highlight
                        lblgEthService.BackColorLight = SystemColors.InactiveCaption
                    Else
                        lblgEthService.BackColorDark = Color.DarkCyan
                        lblgEthService.BackColorLight = Color.Cyan
                    End If
                End If

                ' No RPL link, or an RPL status marked not applicable: the plain label comes back
                ' without the ring suffix.
                If Link.MasterSiteReflector.RingObj.LinkMode <> CRingDataObj.eRingLinkMode.RPL OrElse Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.NotApplicable Then
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth
                    End If

                    If Not Link.LocalSiteReflector.FrameFillMode = GlobalConsts.eFrameFillMode.Full OrElse Not Link.RemoteSiteReflector.FrameFillMode = GlobalConsts.eFrameFillMode.Full Then
                        lblgEthService.BackColorDark = SystemColors.Highlight
                        lblgEthService.BackColorLight = SystemColors.InactiveCaption
                    Else
                        lblgEthService.BackColorDark = Color.DarkCyan
                        lblgEthService.BackColorLight = Color.Cyan
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Properties"
    Public Property MonitorEnabled() As Boolean Implements IEthServiceControl.MonitorEnabled
        Get
            ' Reads and writes only the ARA bar view, not the whole control.
            Return EthViewARA.MonitorEnabled
        End Get
        Set(ByVal value As Boolean)
            EthViewARA.MonitorEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides only the ARA bar view; Visible below controls the whole control.
    ''' </summary>
    Public Property VisibleEth() As Boolean Implements IEthServiceControl.VisibleEth
        Get
            Return EthViewARA.Visible
        End Get
        Set(ByVal value As Boolean)
            EthViewARA.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Name so the interface member maps onto the control's own name.
    ''' </summary>
    Public Shadows Property Name() As String Implements IEthServiceControl.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IEthServiceControl.Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Write-only, so the interface can set docking but cannot read it back.
    ''' </summary>
    Public WriteOnly Property Dock() As System.Windows.Forms.DockStyle Implements BraveRo.Interfaces.IEthServiceControl.Dock
        Set(ByVal value As System.Windows.Forms.DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Routes the interface Dispose to the Dispose(Boolean) path. The base call sits in Finally, so
    ''' it runs even when Dispose(True) throws.
    ''' </summary>
    Protected Overloads Sub Dispose() Implements IEthServiceControl.Dispose
        Try
            Dispose(True)
        Finally
            MyBase.Dispose(Me.Disposing)
        End Try
    End Sub

    Public Shadows Property Visible() As Boolean Implements IEthServiceControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#End Region

#Region "PrivateProperties"
    ''' <summary>
    ''' True only when both the local and the remote product IDs report Atdd support; one end
    ''' without it selects the master rate list.
    ''' </summary>
    Private ReadOnly Property IsAtddSupported() As Boolean
        Get
            If Link.LocalProductId.AtddSupported AndAlso Link.RemoteProductId.AtddSupported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
#End Region
End Class
