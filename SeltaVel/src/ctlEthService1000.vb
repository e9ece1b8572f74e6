' Shows Ethernet traffic for the two ends of a link. A two-row list holds receive in row 0 and
' transmit in row 1, with the local site in column 2 and the remote site in column 3. A bar
' control, EthViewARA, shows the throughput range. UpdateControl is called once per side. It gets
' a time delta and rates from CEthernetTraficCalculatorModel, shows frame or byte rates according
' to rbtKbps, and then refreshes the ring RPL caption. ARAEthTroughputUpdate pushes new values to
' the bar only when CompareEthValues finds a change above a 0.05 tolerance. Each side keeps its
' own history in Static locals, and errors are logged instead of thrown; Option Compare Text makes
' the = and <> string tests case-insensitive.
Option Compare Text

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo.Interfaces
Imports BraveRo

Public Class ctlEthService1000
    Implements IEthServiceControl

#Region "Constructors, and Initializers"

    ''' <summary>
    ''' The designer must create at least one list item before this runs, because the height is
    ''' taken from the bounds of Items(0).
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        ' Culture is applied before UpdateItemsTexts, so the localized resource strings are the
        ' ones that get padded and shown.
        UIMethods.ApplyCultureToForm(Me)

        ' Sizes the list to all its rows plus a fifth of a row as margin; with two rows 17 pixels
        ' high, 17 * 2.2 = 37.4, which converts to a height of 37.
        EthView.Height = EthView.Items(0).Bounds.Height * (EthView.Items.Count + 0.2)
        EthView.killFlicking()

        ' Fills the Rx/Tx row captions and the bar title; Adjust repeats this after restyling the
        ' bar.
        UpdateItemsTexts()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Forwarded directly to the bar control, so the bar alone decides what enabling the monitor
    ''' does.
    ''' </summary>
    Public Property MonitorEnabled() As Boolean Implements IEthServiceControl.MonitorEnabled
        Get
            Return EthViewARA.MonitorEnabled
        End Get
        Set(ByVal value As Boolean)
            EthViewARA.MonitorEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Hides or shows only the bar control, not the whole user control; compare Visible below.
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
    ''' Shadows the inherited Name so the interface member maps onto the base control's value.
    ''' </summary>
    Public Shadows Property Name() As String Implements IEthServiceControl.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the instance itself, so callers holding only the interface can add it to a form's
    ''' Controls collection.
    ''' </summary>
    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IEthServiceControl.Control
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Write-only because the interface only needs to set docking; reads still go through the
    ''' inherited Dock.
    ''' </summary>
    Public Shadows WriteOnly Property Dock() As DockStyle Implements IEthServiceControl.Dock
        Set(ByVal value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides the whole user control, whereas VisibleEth affects only the bar inside it.
    ''' </summary>
    Public Shadows Property Visible() As Boolean Implements IEthServiceControl.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

#End Region

#Region "Update Control Values"

    ''' <summary>
    ''' Main Method Update and Monitor sync between Monitor and UI control 
    ''' </summary>
    ''' <param name="p_isLocal"></param>
    ''' <remarks></remarks>
    Public Sub UpdateControl(ByVal p_isLocal As Boolean) Implements IEthServiceControl.UpdateControl
        ' Everything in the Try is guarded; any failure, such as a missing monitor object or list
        ' item, is only logged, and the cells keep their previous text.
        Try

            ' Static locals persist between calls on this instance; local and remote each get
            ' their own set because the same method serves both sides, and sharing one set would
            ' mix samples from the two sites.
            Static lastRxLocalEthSnmpPeritoicTime As UInt32 = 0
            Static lastRxRemoteEthSnmpPeritoicTime As UInt32 = 0

            ' Previous-sample holders for receive/transmit frames and octets per side; each TpPort
            ' call gets only the holder for its own side and direction.
            Static lastRxLocalTPValueEth As UInt32
            Static lastRxLocalOctTPValueEth As UInt32
            Static lastTxLocalTPValueEth As UInt32
            Static lastTxLocalOctTPValueEth As UInt32
            Static lastRxRemoteTPValueEth As UInt32
            Static lastRxRemoteOctTPValueEth As UInt32
            Static lastTxRemoteTPValueEth As UInt32
            Static lastTxRemoteOctTPValueEth As UInt32

            Dim deltaTime As Double
            Dim tableColumn As Integer
            Dim value As String

            If p_isLocal Then

                Dim MonitorDataObj As CMonitorDataObj = Link.LocalMonitor.MonitorDataObj

                ' Column 2 is the local-site column; the remote branch uses column 3.
                tableColumn = 2

                ' The result is used as the time span for every rate below, so it must be computed
                ' before any of them.
                deltaTime = CEthernetTraficCalculatorModel.CalculateTotalFramesAndDelta(MonitorDataObj.TotalFrames, _
                                                                                        Link.LinkManager.CLAdapter.BackgroundInterval, _
                                                                                        lastRxLocalEthSnmpPeritoicTime)

                ' Both the frame rate and the byte rate are computed on every call, whichever unit
                ' is selected; only the one that matches rbtKbps is written to the cell.
                value = CEthernetTraficCalculatorModel.TpPortInFrames(MonitorDataObj, _
                                                                      deltaTime, _
                                                                      lastRxLocalTPValueEth)
                ' A cell is written only when its text differs, so unchanged values are not
                ' reassigned on every poll.
                If (Not rbtKbps.Checked) Then
                    If (Not EthView.Items(0).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(0).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                ' Receive byte rate, written into the same row 0 cell as the frame rate when the
                ' Kbps option is checked.
                value = CEthernetTraficCalculatorModel.TpPortInBytes(MonitorDataObj, _
                                                                     deltaTime, _
                                                                     lastRxLocalOctTPValueEth)
                If (rbtKbps.Checked) Then
                    If (Not EthView.Items(0).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(0).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                ' Transmit rates go to row 1; the unit selection works the same way as for the
                ' receive row.
                value = CEthernetTraficCalculatorModel.TpPortOutFrames(MonitorDataObj, _
                                                                      deltaTime, _
                                                                      lastTxLocalTPValueEth)
                If (Not rbtKbps.Checked) Then
                    If (Not EthView.Items(1).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(1).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                value = CEthernetTraficCalculatorModel.TpPortOutBytes(MonitorDataObj, _
                                                                     deltaTime, _
                                                                     lastTxLocalOctTPValueEth)

                If (rbtKbps.Checked) Then

                    If (Not EthView.Items(1).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(1).SubItems.Item(tableColumn).Text = value
                    End If

                End If


            Else

                ' The remote branch mirrors the local one, but with RemoteMonitor, column 3 and
                ' the remote static holders.
                Dim MonitorDataObj As CMonitorDataObj = Link.RemoteMonitor.MonitorDataObj

                tableColumn = 3

                ' Uses the remote periodic-time holder, which keeps the remote time delta separate
                ' from the local one.
                deltaTime = CEthernetTraficCalculatorModel.CalculateTotalFramesAndDelta(MonitorDataObj.TotalFrames, _
                                                                                        Link.LinkManager.CLAdapter.BackgroundInterval, _
                                                                                        lastRxRemoteEthSnmpPeritoicTime)

                value = CEthernetTraficCalculatorModel.TpPortInFrames(MonitorDataObj, _
                                                                      deltaTime, _
                                                                      lastRxRemoteTPValueEth)

                If (Not rbtKbps.Checked) Then
                    If (Not EthView.Items(0).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(0).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                value = CEthernetTraficCalculatorModel.TpPortInBytes(MonitorDataObj, _
                                                                     deltaTime, _
                                                                     lastRxRemoteOctTPValueEth)

                If (rbtKbps.Checked) Then
                    If (Not EthView.Items(0).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(0).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                value = CEthernetTraficCalculatorModel.TpPortOutFrames(MonitorDataObj, _
                                                                      deltaTime, _
                                                                      lastTxRemoteTPValueEth)
                If (Not rbtKbps.Checked) Then
                    If (Not EthView.Items(1).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(1).SubItems.Item(tableColumn).Text = value
                    End If
                End If

                value = CEthernetTraficCalculatorModel.TpPortOutBytes(MonitorDataObj, _
                                                                      deltaTime, _
                                                                      lastTxRemoteOctTPValueEth)
                If (rbtKbps.Checked) Then
                    If (Not EthView.Items(1).SubItems.Item(tableColumn).Text.Equals(value)) Then
                        EthView.Items(1).SubItems.Item(tableColumn).Text = value
                    End If
                End If

            End If

            ' The ring caption is refreshed after either side updates, whether the local or the
            ' remote branch ran.
            HandleRingRPLState()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Set to Blank String when control can not recive update anny more, 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear(ByVal p_isARASupported As Boolean) Implements IEthServiceControl.Clear
        ' Blanks both site columns of every row; the ARA cells are blanked only when the caller
        ' says ARA is supported.
        Try

            ' X has no explicit type; Option Strict is not on in this file, so the loop variable
            ' is inferred from the Integer bounds.
            For X = 0 To EthView.Items.Count - 1
                EthView.Items(X).SubItems.Item(2).Text = ""
                EthView.Items(X).SubItems.Item(3).Text = ""
            Next
            If p_isARASupported Then
                For X As Integer = 0 To EthViewARA.Items.Count - 1
                    ' In the bar's items, sub-item 1 is the local value and sub-item 2 the remote
                    ' value, matching the texts read by ARAEthTroughputUpdate.
                    EthViewARA.Items(X).SubItems.Item(1).Text = ""
                    EthViewARA.Items(X).SubItems.Item(2).Text = ""
                Next
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Clear but limited to the remote side: list column 3 and bar sub-item 2; the local
    ''' values are left alone.
    ''' </summary>
    Public Sub ClearRemoteMonitor(ByVal p_isARASupported As Boolean) Implements IEthServiceControl.ClearRemoteMonitor
        Try

            For X = 0 To EthView.Items.Count - 1
                EthView.Items(X).SubItems(3).Text = ""
            Next

            If p_isARASupported Then
                For X As Integer = 0 To EthViewARA.Items.Count - 1
                    EthViewARA.Items(X).SubItems.Item(2).Text = ""
                Next
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the bar to a fixed single-colour green style with a 40.0 bar size and a sub limit of
    ''' 100, then reapplies the localized captions.
    ''' </summary>
    Public Sub Adjust() Implements IEthServiceControl.Adjust
        Try

            'ARA
            EthViewARA.CaptionRelativePosition = False
            EthViewARA.SubLimit = 100
            EthViewARA.BarSize = 40.0
            EthViewARA.BarColor = Color.LightGreen
            EthViewARA.Style = LinkQualityCtrl.eStyle.SingleColor
            EthViewARA.BlendColor1 = Color.LightGreen
            EthViewARA.BlendColor2 = Color.ForestGreen
            UpdateItemsTexts()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the local and remote write-community values are handled; any other community type falls
    ''' through the Select, and nothing is updated.
    ''' </summary>
    Public Sub ARAEthTroughputUpdate(ByVal p_communityType As GlobalConsts.eCommunityType) Implements IEthServiceControl.ARAEthTroughputUpdate
        Try

            ' Per-side snapshots of the last values pushed to the bar; CompareEthValues compares
            ' against them and overwrites them ByRef when it reports a change.
            Static localEthMin As Double
            Static remoteEthMin As Double
            Static localEthMax As Double
            Static remoteEthMax As Double
            Static localCurrentEthThroughput As Double
            Static remoteCurrentEthThroughput As Double
            Static localRemaingRates As List(Of Double)
            Static remoteRemaingRates As List(Of Double)
            Static localCapacityDirection As BLConsts.eCapacityDirection
            Static remoteCapacityDirection As BLConsts.eCapacityDirection

            Dim Estimated = False
            Dim priority = False
            Dim speed = False
            ' A change counts only if it is more than 0.05; for example, a current value moving
            ' from 10.32 to 10.35 stays inside the tolerance and triggers no redraw.
            Dim Sensitivity = 0.05

            Select Case (p_communityType)
                Case GlobalConsts.eCommunityType.ST_SNMP_WRITE_COMMUNITY_LOCAL_SITE

                    ' The cell's current text is passed in so the shown value is also checked
                    ' against the monitor; a blank or "--" cell with nonzero throughput forces an
                    ' update.
                    Estimated = CompareEthValues(Link.LocalMonitor, localEthMin, localEthMax, localCurrentEthThroughput, localRemaingRates, Sensitivity, EthViewARA.Items.Item(0).SubItems(1).Text)

                    ' For VS Access products, a change in capacity direction forces an update even
                    ' when no throughput value moved; the static keeps the last direction seen.
                    If Link.LocalProductId.IsVSAccessProduct Then
                        If localCapacityDirection <> Link.LocalSiteReflector.CapacityDirection Then
                            localCapacityDirection = Link.LocalSiteReflector.CapacityDirection
                            Estimated = True
                        End If
                    End If

                    If (Estimated) Then
                        If Link.LocalProductId.IsVSAccessProduct Then

                            ' speed and priority start False on each call and are set only when
                            ' capacity faces the remote site; they are passed only by the extended
                            ' overload.
                            If Link.LocalSiteReflector.CapacityDirection = BLConsts.eCapacityDirection.REMOTE_SITE Then
                                speed = True
                                priority = True
                            End If
                            EthViewARA.EthUpdatedData(p_communityType, _
                                                      Link.LocalMonitor.MinPeriodicEthThroughput, _
                                                       Link.LocalMonitor.MaxPeriodicEthThroughput, _
                                                        Link.LocalMonitor.CurrentEthThroughput, _
                                                        Link.LocalMonitor.RemaingRatesMaster, _
                                                        speed, _
                                                        priority)
                        Else
                            EthViewARA.EthUpdatedData(p_communityType, _
                                          Link.LocalMonitor.MinPeriodicEthThroughput, _
                                          Link.LocalMonitor.MaxPeriodicEthThroughput, _
                                          Link.LocalMonitor.CurrentEthThroughput, _
                                          Link.LocalMonitor.RemaingRatesMaster)
                        End If
                    End If

                ' The remote case mirrors the local one, but uses RemoteMonitor,
                ' RemoteSiteReflector, the remote statics and bar sub-item 2.
                Case GlobalConsts.eCommunityType.ST_SNMP_WRITE_COMMUNITY_REMOTE_SITE

                    Estimated = CompareEthValues(Link.RemoteMonitor, remoteEthMin, remoteEthMax, remoteCurrentEthThroughput, remoteRemaingRates, Sensitivity, EthViewARA.Items.Item(0).SubItems(2).Text)

                    If Link.RemoteProductId.IsVSAccessProduct Then
                        If remoteCapacityDirection <> Link.RemoteSiteReflector.CapacityDirection Then
                            remoteCapacityDirection = Link.RemoteSiteReflector.CapacityDirection
                            Estimated = True

                        End If
                    End If

                    If (Estimated) Then
                        If Link.RemoteProductId.IsVSAccessProduct Then

                            If Link.RemoteSiteReflector.CapacityDirection = BLConsts.eCapacityDirection.REMOTE_SITE Then
                                speed = True
                                priority = True
                            End If
                            EthViewARA.EthUpdatedData(p_communityType, _
                                                       Link.RemoteMonitor.MinPeriodicEthThroughput, _
                                                       Link.RemoteMonitor.MaxPeriodicEthThroughput, _
                                                       Link.RemoteMonitor.CurrentEthThroughput, _
                                                       Link.RemoteMonitor.RemaingRatesMaster, _
                                                       speed, _
                                                       priority)
                        Else
                            EthViewARA.EthUpdatedData(p_communityType, _
                                           Link.RemoteMonitor.MinPeriodicEthThroughput, _
                                           Link.RemoteMonitor.MaxPeriodicEthThroughput, _
                                           Link.RemoteMonitor.CurrentEthThroughput, _
                                           Link.RemoteMonitor.RemaingRatesMaster)
                        End If
                    End If

            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when anything differs from the stored snapshot by more than Sensitivity, and
    ''' then copies the monitor's values into the ByRef snapshot. A null monitor gives False. An
    ''' exception is logged and also gives False, because the return value has not been set yet.
    ''' </summary>
    Private Function CompareEthValues(ByRef p_monitorReflectionObj As CMonitorReflectionObj, _
                                     ByRef EthMin As Double, _
                                     ByRef EthMax As Double, _
                                     ByRef Current As Double, _
                                     ByRef RemaingRates As List(Of Double), _
                                     ByVal Sensitivity As Double, _
                                     ByVal strValue As String) As Boolean
        Try
            Dim TheSame As Boolean = False

            If (Not (p_monitorReflectionObj Is Nothing)) Then

                ' Because of Option Compare Text, these string comparisons are case-insensitive;
                ' non-numeric text other than blank or "--" skips the shown-value check entirely.
                If strValue <> "" AndAlso strValue <> "--" Then
                    If GlobalMethods.IsNumeric(strValue) Then
                        ' The monitor value is rounded to one decimal before the check. Current
                        ' 12.34 rounds to 12.3; against a shown "12.2" the gap is 0.1 > 0.05, so
                        ' an update is due.
                        If Math.Abs(Math.Round(p_monitorReflectionObj.CurrentEthThroughput, 1) - Convert.ToDouble(strValue)) > Sensitivity Then
                            TheSame = True
                        End If
                    End If
                Else
                    If p_monitorReflectionObj.CurrentEthThroughput <> 0 Then
                        TheSame = True
                    End If
                End If

                ' Min and max are compared unrounded, while current is compared after both sides
                ' are rounded to one decimal.
                If Math.Abs(EthMin - p_monitorReflectionObj.MinPeriodicEthThroughput) > Sensitivity Then
                    TheSame = True
                End If
                If Math.Abs(EthMax - p_monitorReflectionObj.MaxPeriodicEthThroughput) > Sensitivity Then
                    TheSame = True
                End If
                If Math.Abs(Math.Round(Current, 1) - Math.Round(p_monitorReflectionObj.CurrentEthThroughput, 1)) > Sensitivity Then
                    TheSame = True
                End If
                ' The remaining-rates list is compared element-wise by the calculator model using
                ' the same tolerance.
                If Not CEthernetTraficCalculatorModel.CompareArrays(RemaingRates, p_monitorReflectionObj.RemaingRatesMaster, Sensitivity) Then
                    TheSame = True
                End If

                ' The snapshot is refreshed only on a change, so slow drift that stays under
                ' Sensitivity on each call is measured against the last pushed value.
                If TheSame Then

                    EthMax = p_monitorReflectionObj.MaxPeriodicEthThroughput
                    Current = p_monitorReflectionObj.CurrentEthThroughput
                    EthMin = p_monitorReflectionObj.MinPeriodicEthThroughput
                    If (Not p_monitorReflectionObj.RemaingRatesMaster Is Nothing) Then
                        ' GetRange returns a new list, so the stored rates do not change when the
                        ' monitor later modifies its own list; a null source leaves the old
                        ' snapshot in place.
                        RemaingRates = p_monitorReflectionObj.RemaingRatesMaster.GetRange(0, p_monitorReflectionObj.RemaingRatesMaster.Count)
                    End If

                End If

            End If

            CompareEthValues = TheSame

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#End Region

#Region "Set Control Text"

    ''' <summary>
    ''' Updete text to be on the control labels
    ''' </summary>    
    ''' <remarks>
    ''' Called in Case of language changes
    ''' </remarks>
    Private Sub UpdateItemsTexts()
        ' Sets the texts of the second sub-item (index 1) of both rows and the bar title from
        ' resources, then adds four leading spaces to each for indentation.
        Try

            'EntehView
            Me.EthView.Items(0).SubItems.Item(1).Text = GlobalResource.ctlEthServiceTxt_EthViewRx
            Me.EthView.Items(1).SubItems.Item(1).Text = GlobalResource.ctlEthServiceTxt_EthViewTx

            'SubItems.Strings
            Me.EthView.Items(0).SubItems.Item(1).Text = Me.EthView.Items(0).SubItems.Item(1).Text.PadLeft(4 + Me.EthView.Items(0).SubItems.Item(1).Text.Length)
            Me.EthView.Items(1).SubItems.Item(1).Text = Me.EthView.Items(1).SubItems.Item(1).Text.PadLeft(4 + Me.EthView.Items(1).SubItems.Item(1).Text.Length)
            'EthernetARA Strings
            Me.EthViewARA.CaptionSub = GlobalResource.ctlEthServiceTxt_Title
            ' Padding is applied to the freshly assigned resource title, so repeated calls do not
            ' add more spaces.
            Me.EthViewARA.CaptionSub = Me.EthViewARA.CaptionSub.PadLeft(4 + Me.EthViewARA.CaptionSub.Length)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Acts only when the master and slave reflectors both exist and both report ring support; the
    ''' caption and colours are then chosen from the master's ring state alone.
    ''' </summary>
    Private Sub HandleRingRPLState()

        If (Link.MasterSiteReflector IsNot Nothing AndAlso _
               Link.MasterSiteReflector.RingObj IsNot Nothing AndAlso _
               Link.SlaveSiteReflector IsNot Nothing AndAlso _
               Link.SlaveSiteReflector.RingObj IsNot Nothing) Then

            If Link.MasterSiteReflector.RingObj.Supported AndAlso Link.SlaveSiteReflector.RingObj.Supported Then
                ' Unblocked RPL link: the caption gets the idle-mode suffix and both header
                ' colours are set to InactiveCaption, giving a flat, muted header.
                If Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.UnBlocked AndAlso Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL Then
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth + " " + GlobalResource.RingIdleMode) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth + " " + GlobalResource.RingIdleMode
                    End If
                    lblgEthService.BackColorDark = SystemColors.InactiveCaption
                    lblgEthService.BackColorLight = SystemColors.InactiveCaption
                End If

                ' Blocked RPL link: the caption shows the active-mode suffix and the header uses
                ' the Highlight colour.
                If Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.Blocked AndAlso Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL Then
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth + " " + GlobalResource.RingActiveMode) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth + " " + GlobalResource.RingActiveMode
                    End If
                    lblgEthService.BackColorDark = SystemColors.Highlight
                    lblgEthService.BackColorLight = SystemColors.InactiveCaption
                End If

                ' A non-RPL link or a not-applicable status restores the plain caption; an RPL
                ' link with any status other than these three leaves the header as it was.
                If Link.MasterSiteReflector.RingObj.LinkMode <> CRingDataObj.eRingLinkMode.RPL OrElse Link.MasterSiteReflector.RingObj.RPLStatus = CRingDataObj.eRPLStatuses.NotApplicable Then
                    If Not lblgEth.Text.Equals(GlobalResource.ctlEthService1000Txt_lblgEth) Then
                        lblgEth.Text = GlobalResource.ctlEthService1000Txt_lblgEth
                    End If
                    lblgEthService.BackColorDark = SystemColors.Highlight
                    lblgEthService.BackColorLight = SystemColors.InactiveCaption
                End If
            End If
        End If

    End Sub
#End Region

#Region "Dispose"

    ''' <summary>
    ''' Runs the disposing overload first; the Finally block then calls the base overload with the
    ''' control's Disposing flag even if the first call throws.
    ''' </summary>
    Protected Overloads Sub Dispose() Implements IEthServiceControl.Dispose
        Try
            Dispose(True)
        Finally
            MyBase.Dispose(Me.Disposing)
        End Try
    End Sub

#End Region

End Class
