' Shows live monitoring for a radio link in a WinForms control: a radio interface panel, Ethernet
' and TDM service panels and a colored status label, or a GSS panel instead of radio and services
' on ALTO_AR links. StartMonitor subscribes to business-logic events from Link.LinkManager or
' Link.DeviceManager. The handlers marshal onto the UI thread, then Monitoring or the GSS update
' push fresh values into the child panels, while state-machine transitions run serviceUpdated to
' create, enable or disable those panels. Child panels are created on demand and torn down by
' RemoveMonitorControls when the link type changes, with m_linkType recording the type they were
' built for. A separate WinForms timer appends one row per Period to the monitor output file while
' LogToFile is on, and any write failure turns logging off. Option Compare Text makes the <>
' string checks on the status label case-insensitive.
Option Compare Text
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.ErrorLogger
Imports BraveRo.Interfaces
Imports WmuxMVCInterfaces
Imports WmuxCommonCS.BLConsts
Imports System.IO

''' <summary>
''' Monitor user control
''' </summary>
''' <remarks></remarks>
Public Class ctlMonitor
    Implements IMonitor


#Region "Public"

    ''' <summary>
    '''	Get/Set the Period of time between 2 records in the Monitor file (sec)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Period() As Integer Implements IMonitor.Period
        Get
            Return m_Period
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative values are ignored and the previous period is kept. m_Period starts
            ' at 0, so until a positive value is set the LogToFile setter leaves the timer at its
            ' existing interval.
            If Value > 0 Then
                m_Period = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clears pointer system counters for the next monitor time clock.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearCounters() Implements IMonitor.ClearCounters
        Try
            ' The counters-mode prompt applies only to ALTO_NT links or when both ends support
            ' MC-type TDM. Other link types just raise the two clear flags below.
            If (Link.LinkType = GlobalConsts.eProjectType.ALTO_NT OrElse TdmTypeSupportedWithMC) Then
                If Not (m_ctlTDMService.CountersCurrentMode) Then
                    ' The prompt comes before the mode switch, and only when the TDM control is
                    ' not yet in current-counters mode, so repeated clears in that mode do not
                    ' prompt again.
                    PromptClearCountersAlert()
                    m_ctlTDMService.CountersCurrentMode = True
                End If
            End If
            ' Nothing is cleared here. The next Monitoring pass hands these flags to the TDM
            ' control, and its Finally resets the flag that matches the community type: local for
            ' CommunityAll, remote otherwise.
            m_clearLocalCounters = True
            m_clearRemoteCounters = True
            ' Reached only when the steps above did not throw. Otherwise the exception is only
            ' logged and no trap line is added.
            m_ctlTrapsViewer.AddLine(GlobalResource.ctlMonitorMsg_TdmCountersCleared, eTrapType.Comment)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Updating status methods"
    ''' <summary>
    ''' Updates the monitor status of the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateStatus() Implements IMonitor.UpdateStatus
        Dim strFreq As String
        ' This GHz default is always replaced below once the early-return check has passed.
        Dim strUnits As String = GenTxtGHzUnits
        ' Without a link manager or basic data there is nothing to show. The label is blanked and
        ' greyed only when it still holds text, so repeated calls in this state leave it
        ' untouched.
        If Link.LinkManager Is Nothing OrElse Link.BasicDataObj Is Nothing Then
            If StatusLbl.Text <> String.Empty Then
                StatusLbl.GradientColorOne = SystemColors.Control
                StatusLbl.GradientColorTwo = SystemColors.Control
                StatusLbl.Text = String.Empty
            End If
            Return
        End If
        Try
            ' The frequency text is formatted once and reused by every case that shows a
            ' frequency. See CalculateFreq for the high-resolution padding and the fallback to the
            ' raw text.
            strFreq = CalculateFreq(Link.BasicDataObj.Details.Freq)

            ' High-resolution local products are labelled in MHz and all others in GHz. This
            ' matches the four-integer-digit padding CalculateFreq applies only in the
            ' high-resolution case.
            If Link.LocalProductId.IsHighResolution Then
                strUnits = WmuxCommonCS.GlobalResource.genTxtMHzUnits
            Else
                strUnits = WmuxCommonCS.GlobalResource.genTxtGHzUnits
            End If
            ' Each branch assigns the text only when it differs, then sets both gradient colors
            ' unconditionally. A status value without a case leaves the label exactly as it was.
            Select Case Link.BasicDataObj.LinkStatus
                Case eLinkStatus.IDLE, eLinkStatus.LinkModeOff   'off
                    If StatusLbl.Text <> GlobalResource.LinkWzdMsg_LinkDown Then
                        StatusLbl.Text = GlobalResource.LinkWzdMsg_LinkDown
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                Case eLinkStatus.INACTIVE
                    If StatusLbl.Text <> genMsg_LinkStateInactive Then
                        StatusLbl.Text = genMsg_LinkStateInactive
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                Case eLinkStatus.REFLECTION_FAILED
                    If StatusLbl.Text <> genMsg_LinkStateIncompatibleIDU Then
                        StatusLbl.Text = genMsg_LinkStateIncompatibleIDU
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                ' Not connected and LBIT blank the label and use the system control color, the
                ' same look as the early return for missing data.
                Case eLinkStatus.NOT_CONNECTED, eLinkStatus.LBIT      ' not connected
                    If StatusLbl.Text <> String.Empty Then
                        StatusLbl.Text = String.Empty
                    End If
                    StatusLbl.GradientColorOne = SystemColors.Control
                    StatusLbl.GradientColorTwo = SystemColors.Control
                ' Connected shows the frequency on a green gradient. For example, a
                ' high-resolution frequency of 5800 gives the frequency resource text followed by
                ' ': 5800.00 MHz'.
                Case eLinkStatus.CONNECTED, eLinkStatus.CONNECTED_PENDING        ' connected
                    If StatusLbl.Text <> GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq & " " & strUnits Then
                        StatusLbl.Text = GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq & " " & strUnits
                    End If
                    StatusLbl.GradientColorOne = Color.LightGreen
                    StatusLbl.GradientColorTwo = Color.ForestGreen
                    ' RLS: connected
                Case eLinkStatus.SPECTRUM_ANALYSIS, eLinkStatus.TX_MUTING_INTERRUPT
                    ' Spectrum analysis and TX muting keep the frequency text but take their
                    ' colors from the remote product's forwards compatibility rather than a fixed
                    ' pair.
                    If StatusLbl.Text <> GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq & " " & strUnits Then
                        StatusLbl.Text = GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq.ToString & " " & strUnits
                    End If
                    ' need to show colors according to forwards compatibility
                    Try
                        ' Normal and full compatibility are green, restricted compatibility is
                        ' magenta, software upgrade required is maroon and version incompatibility
                        ' is red. Other values keep the previous colors. A failure reading the
                        ' remote product ID is logged here, so the frequency text already set
                        ' stays.
                        Select Case Link.RemoteProductId.ForwardsCompatibility
                            Case CProductID.eMismatch.eMSMNormal
                                StatusLbl.GradientColorOne = Color.LightGreen
                                StatusLbl.GradientColorTwo = Color.ForestGreen
                            Case CProductID.eMismatch.eMSMFullCompatibilityRemoteUpgradeAvailable, CProductID.eMismatch.eMSMFullCompatibilityLocalUpgradeAvailable
                                StatusLbl.GradientColorOne = Color.LightGreen
                                StatusLbl.GradientColorTwo = Color.ForestGreen
                            Case CProductID.eMismatch.eMSMRestrictedCompatibilityRemoteUpgradeRecomended, CProductID.eMismatch.eMSMRestrictedCompatibilityLocalUpgradeRecomended
                                StatusLbl.GradientColorOne = Color.White
                                StatusLbl.GradientColorTwo = Color.Magenta
                            Case CProductID.eMismatch.eMSMSoftwareUpgradeRemoteUpgradeRequired, CProductID.eMismatch.eMSMSoftwareUpgradeLocalUpgradeRequired
                                StatusLbl.GradientColorOne = Color.White
                                StatusLbl.GradientColorTwo = Color.Maroon
                            Case CProductID.eMismatch.eMSMVersionsIncompatibilityRemoteUpgradeRequired, CProductID.eMismatch.eMSMVersionsIncompatibilityLocalUpgradeRequired
                                StatusLbl.GradientColorOne = Color.Red
                                StatusLbl.GradientColorTwo = Color.MistyRose
                        End Select
                    Catch ex As Exception
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                    End Try
                ' Scan and park still show the frequency, but in magenta. Monitoring skips these
                ' two states entirely.
                Case eLinkStatus.SCAN, eLinkStatus.PARK    ' scan
                    If StatusLbl.Text <> GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq & " " & strUnits Then
                        StatusLbl.Text = GlobalResource.frmInventoryMsg_Frequency & ": " & strFreq & " " & strUnits
                    End If
                    StatusLbl.GradientColorOne = Color.White
                    StatusLbl.GradientColorTwo = Color.Magenta
                ' Prepare-to-connect shows the scanning message without a frequency, in red.
                Case eLinkStatus.PREPARE_TO_CONNECT    ' scanning
                    If StatusLbl.Text <> GlobalResource.LinkWzdMsg_Scanning Then
                        StatusLbl.Text = GlobalResource.LinkWzdMsg_Scanning
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                ' Prepare-to-scan puts the frequency after the probing text with a space between
                ' them, in red.
                Case eLinkStatus.PREPARE_TO_SCAN    ' probing
                    If StatusLbl.Text <> GlobalResource.LinkWzdMsg_Probing & " " & strFreq & " " & strUnits Then
                        StatusLbl.Text = GlobalResource.LinkWzdMsg_Probing & " " & strFreq & " " & strUnits
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                Case eLinkStatus.TRANSMITTING   ' Transmitting
                    If StatusLbl.Text <> GlobalResource.LinkWzdMsg_Transmitting & strFreq & " " & strUnits Then
                        StatusLbl.Text = GlobalResource.LinkWzdMsg_Transmitting & " " & strFreq & " " & strUnits
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
                ' SPECTRUM_INTERFERENCE shows the spectrum analysis message in red. It is distinct
                ' from the SPECTRUM_ANALYSIS status handled in the compatibility-colored branch
                ' above.
                Case eLinkStatus.SPECTRUM_INTERFERENCE  ' Spectrum Analysis
                    If StatusLbl.Text <> genMsg_SpectrumAnalysis Then
                        StatusLbl.Text = genMsg_SpectrumAnalysis
                    End If
                    StatusLbl.GradientColorOne = Color.Red
                    StatusLbl.GradientColorTwo = Color.MistyRose
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Updates the monitor GPSS status of the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateGSSStatus() Implements IMonitor.UpdateGSSStatus

        Try

            ' GSS status depends on the device manager, whereas UpdateStatus depends on the link
            ' manager.
            If Link.DeviceManager Is Nothing OrElse Link.BasicDataObj Is Nothing Then
                ' this to prevent resizing with empty stausLbl and to prevent it for the first time that the status is updated
                ' when an empty string is updated //
                If StatusLbl.Text <> String.Empty Then
                    StatusLbl.GradientColorOne = SystemColors.Control
                    StatusLbl.GradientColorTwo = SystemColors.Control
                    StatusLbl.Text = String.Empty
                End If
                Return
            End If

            ' The defaults are empty text on the control color, so a detection status not listed
            ' below ends with a blank grey label.
            Dim txtGss As String = String.Empty
            Dim colorOne As Color = SystemColors.Control
            Dim colorTwo As Color = SystemColors.Control

            ' LBIT on the link overrides the GSS detection status entirely, and the reflector is
            ' not read.
            If Link.BasicDataObj.LinkStatus = eLinkStatus.LBIT Then
                txtGss = genMsg_WmuxLSBITFailed
                colorOne = Color.Red
                colorTwo = Color.MistyRose
            Else
                ' DirectCast requires the local reflector to be a CGSSReflection. Any other type
                ' throws, and the exception is only logged without changing the label.
                Dim enumStatus As eHSSExtPulsesDetectionStatus = DirectCast(Link.LocalDeviceReflector, CGSSReflection).GSSStatus
                ' in case the file is loaded from replay we also check the local reflector
                ' because in this case the Link.LinkStatus.GSSLoss will not be updated at all
                If enumStatus = eHSSExtPulsesDetectionStatus.detected Then
                    txtGss = GSSGenerating
                    colorOne = Color.LightGreen
                    colorTwo = Color.ForestGreen
                ElseIf enumStatus = eHSSExtPulsesDetectionStatus.lost Then
                    txtGss = GSSNotGenerating
                    colorOne = Color.Red
                    colorTwo = Color.MistyRose
                ElseIf enumStatus = eHSSExtPulsesDetectionStatus.nonGss Then
                    txtGss = GSSNotGenerating
                    colorOne = Color.LightGreen
                    colorTwo = Color.ForestGreen
                ElseIf enumStatus = eHSSExtPulsesDetectionStatus.nms Then
                    txtGss = GSSGenerating
                    colorOne = Color.Red
                    colorTwo = Color.MistyRose
                ElseIf enumStatus = eHSSExtPulsesDetectionStatus.unknown Then
                    txtGss = GSSNotGenerating
                    colorOne = Color.Red
                    colorTwo = Color.MistyRose
                End If
            End If

            ' Equals is not affected by Option Compare Text, so this check is case-sensitive,
            ' unlike the <> checks in UpdateStatus.
            If Not StatusLbl.Text.Equals(txtGss) Then
                StatusLbl.Text = txtGss
            End If
            StatusLbl.GradientColorOne = colorOne
            StatusLbl.GradientColorTwo = colorTwo

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    '''Clears all monitor data, except that of the remote monitor if "ClearRemoteMonitor" is set to False
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear() Implements IMonitor.Clear
        Try
            ' The radio monitor is stopped with True before the service panels are cleared.
            m_ctlRadioInterface.stopMonitor(True)

            ' TDM counters are cleared only if the last Monitoring pass saw at least one active
            ' trunk. m_activeTDMTrunks is refreshed only in Monitoring.
            If m_activeTDMTrunks > 0 AndAlso Not m_ctlTDMService Is Nothing Then
                m_ctlTDMService.clear(ARASupported)
            End If

            If Not m_ctlEthService Is Nothing Then
                m_ctlEthService.Clear(ARASupported)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    '''  Clears the remote monitor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearRemote() Implements IMonitor.ClearRemote
        Try
            ' Each child is null-checked here, so clearing remote data works with whichever panels
            ' currently exist.
            If Not m_ctlRadioInterface Is Nothing Then
                m_ctlRadioInterface.ClearRemoteData()
            End If

            ' The same trunk-count guard as in Clear applies to the remote TDM counters.
            If m_activeTDMTrunks > 0 AndAlso Not m_ctlTDMService Is Nothing Then
                m_ctlTDMService.ClearRemote(ARASupported)
            End If
            If (Not m_ctlEthService Is Nothing) Then
                m_ctlEthService.ClearRemoteMonitor(ARASupported)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dispose
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Dispose() Implements IMonitor.Dispose
        ' Forwards to the base control's Dispose so that callers holding only the IMonitor
        ' interface can release the control.
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Starts the monitoring of the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartMonitor() Implements IMonitor.StartMonitor
        Try
            ' ALTO and ALTO_NT start only when not already running and the link manager reports
            ' the link available. Otherwise the call does nothing for these types and can simply
            ' be repeated later.
            If Link.LinkType = eProjectType.ALTO_NT OrElse Link.LinkType = eProjectType.ALTO Then
                If m_monitorIsRunning = False Then
                    If Not Link.LinkManager Is Nothing AndAlso Link.LinkManager.LinkAvailable = True Then
                        ' Add Events
                        AddEvents()

                        ' The running flag is set after subscribing and before the panels are
                        ' built. Handlers queued through BeginInvoke therefore find it set, and
                        ' StopMonitor clears it after unsubscribing.
                        m_monitorIsRunning = True

                        ' UpdateServiceControls rebuilds panels if the link or IDU type changed,
                        ' and serviceUpdated then creates or enables them for the current trunk
                        ' count. monitorsAdjustment runs last so it acts on the controls just
                        ' made.
                        UpdateServiceControls()
                        serviceUpdated()

                        ' Run ctlRadioButton
                        If Not m_ctlRadioInterface Is Nothing Then
                            m_ctlRadioInterface.startMonitor()
                        End If

                        monitorsAdjustment()
                    End If
                End If
            End If

            ' The AR path is checked independently of the block above. It needs only a device
            ' manager, discards panels built for another link type and installs the GSS panel
            ' instead of the radio and service panels.
            If Link.LinkType = eProjectType.ALTO_AR AndAlso m_monitorIsRunning = False Then
                If Not Link.DeviceManager Is Nothing Then
                    If m_linkType <> Link.LinkType Then
                        RemoveMonitorControls()
                        m_linkType = Link.LinkType
                    End If
                    ' Add Events
                    AddEvents()
                    m_monitorIsRunning = True
                    CreateGSSControl()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the monitoring of the device.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopMonitor() Implements IMonitor.StopMonitor
        Try
            ' Stopping does nothing unless StartMonitor set the running flag. Events are removed
            ' first so no handler runs during teardown.
            If m_monitorIsRunning = True Then
                ' Remove events
                RemoveEvents()
                m_monitorIsRunning = False

                ' For ALTO and ALTO_NT, clearing and then re-running UpdateServiceControls and
                ' serviceUpdated leaves the panels in place, with their monitors set as the
                ' current trunk count implies.
                If Link.LinkType = eProjectType.ALTO_NT OrElse Link.LinkType = eProjectType.ALTO Then
                    Clear()
                    UpdateServiceControls()
                    serviceUpdated()
                End If

                ' For AR links the GSS panel data and the status label are reset. The label text
                ' is assigned only when it is not already empty.
                If Link.LinkType = eProjectType.ALTO_AR Then
                    m_ctlGSSMonitor.ClearGSSMonitorData()
                    If Not StatusLbl.Text.Equals(String.Empty) Then
                        StatusLbl.Text = String.Empty
                    End If
                    StatusLbl.GradientColorOne = SystemColors.Control
                    StatusLbl.GradientColorTwo = SystemColors.Control
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the monitor controls
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveMonitorControls() Implements IMonitor.RemoveMonitorControls
        ' Each child is detached from its panel before Dispose and its field set to Nothing, so
        ' the Create methods build fresh ones later.
        Try
            ' Service counters
            If Not m_ctlTDMService Is Nothing Then
                ' Remove
                Me.pnlTDMServices.Controls.Remove(m_ctlTDMService.Control)
                ' Remove Object
                m_ctlTDMService.Dispose()
                m_ctlTDMService = Nothing
            End If

            ' Ratio monitor
            If Not m_ctlRadioInterface Is Nothing Then
                ' Dispose
                pnlRadio.Controls.Remove(m_ctlRadioInterface)
                'Remove Object
                m_ctlRadioInterface.Dispose()
                m_ctlRadioInterface = Nothing
            End If

            ' The GSS monitor sits in pnlRadio, the same panel the radio interface uses on the
            ' other link types.
            If Not m_ctlGSSMonitor Is Nothing Then
                ' Dispose
                pnlRadio.Controls.Remove(m_ctlGSSMonitor)
                'Remove Object
                m_ctlGSSMonitor.Dispose()
                m_ctlGSSMonitor = Nothing
            End If

            ' Ethernet monitor
            If Not m_ctlEthService Is Nothing Then
                ' Dispose
                Me.pnlEthServices.Controls.Remove(m_ctlEthService.Control)
                ' Remove object
                m_ctlEthService.Dispose()
                m_ctlEthService = Nothing
            End If

            ' pnlRadio returns to 704 by 85. The Create methods later resize it to their control's
            ' height plus 3.
            If Not pnlRadio Is Nothing Then
                pnlRadio.Size = New System.Drawing.Size(704, 85)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' The link type is recorded in Finally, even after an error, which marks the now-empty
            ' panels as belonging to the current type. UpdateServiceControls and StartMonitor
            ' compare against this value.
            m_linkType = Link.LinkType
        End Try
    End Sub

#Region "File managing"
    ''' <summary>
    ''' Closes the open monitor file (the output file)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CloseFile() As Boolean 
        Dim bResult As Boolean
        Try

            ' Closing is delegated to COutput, and any exception from it is ignored.
            If Not m_MonitorOutput Is Nothing Then
                m_MonitorOutput.CloseFile()
            End If
        Catch ex As Exception
            ' Do Nothing
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Get/Set the flag indicating whether log to file is active or not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogToFile() As Boolean 
        Get
            ' The flag is read from and written to COutput directly, so when WriteToMonitor or
            ' SaveFile turn it off after a failed write, the change shows here.
            Return m_MonitorOutput.LogToFile
        End Get
        Set(ByVal Value As Boolean)
            m_MonitorOutput.LogToFile = Value
            ' Enabling converts the period from seconds to timer milliseconds, for example Period
            ' 5 gives 5000. If Period was never set, the timer keeps its earlier interval, 1000
            ' from InitMonitorFileTimer.
            If Value Then
                'log timer interval
                If m_Period > 0 Then
                    m_monitorFileTimer.Interval = m_Period * 1000
                End If
                'set active
                m_monitorFileTimer.Enabled = True
            Else
                'disable timer
                m_monitorFileTimer.Enabled = False
                ' The timer is stopped before the file is closed, so no tick writes to a closed
                ' file.
                m_MonitorOutput.CloseFile()
            End If
        End Set
    End Property

    Public ReadOnly Property FilePath() As String 
        Get
            ' The path comes straight from the COutput writer that OpenFile configured.
            Return m_MonitorOutput.FilePath
        End Get
    End Property

    ''' <summary>
    ''' Opens the specific file and associates it with the UI object.
    ''' </summary>
    ''' <param name="sFilePath">File name with its directory</param>
    ''' <param name="Caption">File caption</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenFile(ByVal sFilePath As String, ByVal Caption As String) As Boolean 
        ' Opens without appending. Caption is passed on, but the three-argument overload does not
        ' use it.
        Return OpenFile(sFilePath, Caption, False)
    End Function

    ''' <summary>
    ''' Opens the specific file and associates it with the UI object.
    ''' </summary>
    ''' <param name="sFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenFile(ByVal sFilePath As String) As Boolean 
        ' Uses an empty caption and chains through the two-argument overload to a non-append open.
        Return OpenFile(sFilePath, "")

    End Function

    ''' <summary>
    ''' Opens the specific file and associates it with the UI object.
    ''' </summary>
    ''' <param name="sFilePath">File name with its directory</param>
    ''' <param name="Caption">File caption</param>
    ''' <param name="bAppend">Whether there is a request to append to an existing file</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenFile(ByVal sFilePath As String, ByVal Caption As String, ByVal bAppend As Boolean) As Boolean 
        Try
            ' The header written at open is the collector's monitor title, not Caption. Unlike
            ' most methods here, exceptions go back to the caller instead of being logged.
            m_MonitorOutput.OpenFile(sFilePath, m_MonitorDataCollector.GetMonitorTitle(), bAppend)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Adds the events
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddEvents()
        Try
            ' AR links listen only to the device manager's data event. Other types listen to the
            ' link manager's data event and its state-machine transitions. A missing manager means
            ' nothing is subscribed.
            If Link.LinkType = eProjectType.ALTO_AR Then
                If Link.DeviceManager Is Nothing Then
                    Return
                Else
                    AddHandler Link.DeviceManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdatedGSS
                End If
            Else
                If Link.LinkManager Is Nothing Then
                    Return
                End If
                ' StartMonitor calls this only while not running, so each handler is attached once
                ' per start.
                AddHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
                ' RLS
                AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the events
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveEvents()
        Try

            ' Removal mirrors AddEvents using the current Link.LinkType. It must run before the
            ' link type changes, or the handlers of the other branch are looked for.
            If Link.LinkType = eProjectType.ALTO_AR Then
                If Not Link.DeviceManager Is Nothing Then
                    RemoveHandler Link.DeviceManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdatedGSS
                End If
            End If
            If Link.LinkType = eProjectType.ALTO_NT OrElse Link.LinkType = eProjectType.ALTO Then
                ' Remove events
                If Not Link.LinkManager Is Nothing Then
                    RemoveHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
                    ' RLS
                    RemoveHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the frequency according to the IDU type (Alto ,Alto 2000)
    ''' </summary>
    ''' <param name="Freq"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalculateFreq(ByVal Freq As String) As String
        Dim strTmpFreq As String
        Dim dFreq As Double
        Try
            strTmpFreq = Freq
            ' High-resolution values are padded to four integer digits and two decimals in the
            ' current culture, for example 12.345 becomes 0012.35. Other products keep the text as
            ' given.
            If Link.LocalProductId.IsHighResolution Then
                If GlobalMethods.IsNumeric(Freq) Then
                    strTmpFreq = String.Format("{0:0000.00}", Convert.ToDouble(Freq))
                End If
            End If
            If GlobalMethods.IsNumeric(Freq) Then
                dFreq = Convert.ToDouble(strTmpFreq)
                ' Values of 1 or less return the original text instead of the padded form. For
                ' example, high-resolution 0.5 pads to 0000.50 but '0.5' is returned, while 5800
                ' returns 5800.00.
                If dFreq > 1 Then
                    Return strTmpFreq
                Else
                    Return Freq
                End If
            Else
                ' Non-numeric text and any conversion failure fall back to the unchanged input
                ' string.
                Return Freq
            End If
        Catch ex As Exception
            Return Freq
        End Try
    End Function

    ''' <summary>
    ''' Device Monitor Data Updated.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeviceMonitorDataUpdated(ByVal sender As Object, ByVal e As WmuxBusinessLogic.DeviceMonitorDataUpdatedEventArgs)
        Try

            ' Events arrive on business-logic threads. BeginInvoke queues this same handler on the
            ' UI thread and returns without waiting, so the code below always runs on the
            ' control's thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New UpdateDeviceMonitorDetailsDelegate(AddressOf DeviceMonitorDataUpdated), sender, e)
                Return
            End If

            If Link.LinkManager Is Nothing Then
                Return
            End If

            ' Site names are refreshed even while the monitor is stopped, because this runs before
            ' the running check.
            SetSiteNames()
            If Not m_monitorIsRunning Then Return

            ' Monitoring is skipped while the link is unavailable and during SCAN and PARK. The
            ' event's community type decides whether the pass is treated as local or remote.
            If Link.LinkManager.LinkAvailable AndAlso _
                Link.BasicDataObj.LinkStatus <> eLinkStatus.SCAN AndAlso _
                Link.BasicDataObj.LinkStatus <> eLinkStatus.PARK Then
                Monitoring(e.CommunityType)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Device Monitor Data Updated.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeviceMonitorDataUpdatedGSS(ByVal sender As Object, ByVal e As WmuxBusinessLogic.DeviceMonitorDataUpdatedEventArgs)
        Try

            If Me.InvokeRequired Then
                ' GSS events are marshalled to the UI thread the same way as link-manager events.
                Me.BeginInvoke(New UpdateDeviceMonitorDetailsDelegate(AddressOf DeviceMonitorDataUpdatedGSS), sender, e)
                Return
            End If

            If Link.DeviceManager Is Nothing Then
                Return
            End If

            If Not m_monitorIsRunning Then Return
            ' The GSS time, position, satellite count and TX phase are read from the local
            ' reflector, not from the event arguments. The status label is then recomputed from
            ' the same reflector.
            Dim reflector As CGSSReflection = DirectCast(Link.LocalDeviceReflector, CGSSReflection)
            m_ctlGSSMonitor.UpdateGSSMonitorData(reflector.GSSTime, reflector.GSSLatitude, _
            reflector.GSSLongitude, reflector.GSSNumOfSatellites, reflector.GSSTxPhaseDisplay)
            UpdateGSSStatus()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A transition has been occured on the BL state machine
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
        Try

            If Me.InvokeRequired Then
                ' State-machine transitions are also marshalled to the UI thread before any panel
                ' is touched.
                Me.BeginInvoke(New TransitionCompletedDelegate(AddressOf TransitionCompleted), sender, e)
                Return
            End If

            ' Each transition is logged, and those that affect services call serviceUpdated so the
            ' panels follow the new trunk and Ethernet state.
            Select Case e.EventID
                Case CBLStateMachine.EventID.EIDLinkOff
                    GlobalMethods.Log("*************   Monitor : The State changed to Link Off", False)
                Case CBLStateMachine.EventID.EIDLinkOn
                    GlobalMethods.Log("*************   Monitor : The State changed to Link On", False)
                Case CBLStateMachine.EventID.EIDConnectionOff
                    GlobalMethods.Log("*************   Monitor : The State changed to Connection Off", False)
                Case CBLStateMachine.EventID.EIDTDMOn
                    GlobalMethods.Log("*************   Monitor : The State changed to TDM On", False)
                    serviceUpdated()
                Case CBLStateMachine.EventID.EIDEthernetOn
                    GlobalMethods.Log("*************   Monitor : The State changed to EIDEthernetOn", False)
                    serviceUpdated()
                Case CBLStateMachine.EventID.EIDNoServices
                    ' On no services, serviceUpdated runs first and the monitors are then forced
                    ' off, overriding any enabling it did from ARA support. The TDM counters are
                    ' also cleared.
                    serviceUpdated()
                    ' we need to disable the monitors in case that it is enabled before
                    ' due to the disconnection of the service we don't want that the monitor will be enabled.
                    If Not m_ctlEthService Is Nothing Then
                        m_ctlEthService.MonitorEnabled = False
                    End If

                    If Not m_ctlTDMService Is Nothing Then
                        m_ctlTDMService.MonitorEnabled = False
                        m_ctlTDMService.clear(ARASupported)
                    End If

                    If Not m_ctlRadioInterface Is Nothing Then
                        m_ctlRadioInterface.TxRatioMonitorEnabled = False
                    End If

                Case CBLStateMachine.EventID.EIDNoServices
                    GlobalMethods.Log("*************   Monitor : The State changed to No Services", False)
                    serviceUpdated()
                Case CBLStateMachine.EventID.EIDTDMChanged
                    GlobalMethods.Log("*************   Monitor : The State changed to TDM Changed", False)
                    serviceUpdated()
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether it is ARA supported or not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property ARASupported() As Boolean
        Get
            Try
                ' ARA support comes from the local product ID, and is False when there is none. On
                ' an exception the getter ends without a Return, so Visual Basic yields the
                ' Boolean default False.
                If Not Link.LocalProductId Is Nothing Then
                    Return Link.LocalProductId.ARASupported
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Current resolution update the controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResolutionIssues()

    End Sub

    ''' <summary>
    ''' Updates the controls according to the current size of the ctlMonitor container
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMonitorMil_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim iMargin As Integer
        Try
            ' Panels are spread with equal gaps: three gaps around two panels on AR links, which
            ' hide the service panels, and five gaps around four panels otherwise.
            If Link.LinkType = eProjectType.ALTO_AR Then
                ' For example, Height 300 with pnlRadio 150 and pnlStatus 30 gives (300-180)/3 =
                ' 40, so the radio panel starts at 40 and status at 230. Convert.ToInt32 rounds
                ' the Double to the nearest even value on ties.
                iMargin = Convert.ToInt32((Me.Height - (pnlRadio.Height + pnlStatus.Height)) / 3)
                ' A control too short for its panels would give a zero or negative gap. Clamping
                ' to 1 keeps the panels stacked downward, running past the bottom edge.
                If iMargin < 1 Then
                    iMargin = 1
                End If
                pnlRadio.Top = iMargin
                pnlStatus.Top = pnlRadio.Top + pnlRadio.Height + iMargin

                pnlTDMServices.Visible = False
                pnlEthServices.Visible = False
            Else
                pnlTDMServices.Visible = True
                pnlEthServices.Visible = True

                ' For example, Height 500 with radio 88, Ethernet 100, TDM 120 and status 30
                ' leaves 162, which gives 32.4 and a gap of 32. The tops are then 32, 152, 284 and
                ' 436.
                iMargin = Convert.ToInt32((Me.Height - (pnlEthServices.Height + pnlRadio.Height + pnlTDMServices.Height + pnlStatus.Height)) / 5)
                If iMargin < 1 Then
                    iMargin = 1
                End If
                pnlRadio.Top = iMargin
                pnlEthServices.Top = pnlRadio.Top + pnlRadio.Height + iMargin

                pnlTDMServices.Top = pnlEthServices.Top + pnlEthServices.Height + iMargin
                pnlStatus.Top = pnlTDMServices.Top + pnlTDMServices.Height + iMargin
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adjust the monitors according to ARA support
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub monitorsAdjustment()
        Try
            ' The radio control adapts to ARA support. The Ethernet panel is shown only when ARA
            ' is supported, and only then adjusted.
            If Not Link.LinkManager Is Nothing Then
                If Not m_ctlRadioInterface Is Nothing Then
                    m_ctlRadioInterface.adjust(ARASupported)
                End If

                If Not m_ctlEthService Is Nothing Then
                    m_ctlEthService.Visible = ARASupported
                    If ARASupported Then
                        m_ctlEthService.Adjust()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates TDM control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateTDMControl()
        Try
            If Not (Link.LinkManager Is Nothing) Then
                ' No TDM control is built when the link manager reports no mountable trunks.
                If (Link.LinkManager.MaximalMountedTrunks > 0) Then
                    ' ALTO picks the 1800 control when both ends support MC-type TDM and the 1000
                    ' control otherwise. ALTO_NT always uses the 2000 control. IsIduTypeChanged
                    ' tests against these same classes.
                    Select Case Link.LinkType
                        Case eProjectType.ALTO
                            If (TdmTypeSupportedWithMC) Then
                                m_ctlTDMService = New ctlTDMService1800
                            Else
                                m_ctlTDMService = New ctlTDMService1000
                            End If
                        Case eProjectType.ALTO_NT
                            m_ctlTDMService = New ctlTDMService2000
                    End Select

                    m_ctlTDMService.Name = "m_ctlTDMService"
                    m_ctlTDMService.TabIndex = 10
                    ' The control is added through its Control property because the field holds
                    ' the ITDMServiceControl interface, not the control itself.
                    Me.pnlTDMServices.Controls.Add(m_ctlTDMService.Control)

                    m_ctlTDMService.adjust()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates Ethernet control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateEthControl()
        Try
            If Not (Link.LinkManager Is Nothing) Then
                ' ALTO uses the 1000 Ethernet control and ALTO_NT the 2000 one.
                Select Case Link.LinkType
                    Case eProjectType.ALTO
                        m_ctlEthService = New ctlEthService1000
                    Case eProjectType.ALTO_NT
                        m_ctlEthService = New ctlEthService2000
                End Select
                m_ctlEthService.Dock = DockStyle.Fill
                ' The control is created with monitoring off. serviceUpdated and Monitoring enable
                ' it once services are known.
                m_ctlEthService.MonitorEnabled = False
                m_ctlEthService.Name = "m_ctlEthService"
                m_ctlEthService.VisibleEth = True

                Me.pnlEthServices.Controls.Add(m_ctlEthService.Control)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates Radio control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateRadioControl()
        Try
            If Not (Link.LinkManager Is Nothing) Then
                ' Built only while the field is Nothing, and RemoveMonitorControls resets it to
                ' allow a rebuild.
                If m_ctlRadioInterface Is Nothing Then
                    m_ctlRadioInterface = New ctlRadioInterface
                    m_ctlRadioInterface.Dock = DockStyle.Fill
                    m_ctlRadioInterface.Name = "m_ctlRadioInterface"

                    ' adjust runs before sizing so the panel height reflects the control's layout
                    ' after ARA adjustment.
                    m_ctlRadioInterface.adjust(ARASupported)

                    ' The panel is 704 wide and 3 pixels taller than the control, for example a
                    ' 120-high control gives 704 by 123. The minimum size stops later layout from
                    ' shrinking it.
                    pnlRadio.MinimumSize = New System.Drawing.Size(704, m_ctlRadioInterface.Height + 3)
                    pnlRadio.Size = New System.Drawing.Size(704, m_ctlRadioInterface.Height + 3)

                    pnlRadio.Controls.Add(m_ctlRadioInterface)

                    ' The resize layout runs again because pnlRadio's height changed and the
                    ' panels below it must move.
                    Call frmMonitorMil_Resize(Me, EventArgs.Empty)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Creates GSS control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateGSSControl()
        Try
            If Not (Link.DeviceManager Is Nothing) Then
                ' Returns early when a GSS control already exists, so repeated AR starts reuse it.
                If Not m_ctlGSSMonitor Is Nothing Then Return
                m_ctlGSSMonitor = New BraveRo.ctlGSSMonitor
                m_ctlGSSMonitor.Dock = DockStyle.Fill
                m_ctlGSSMonitor.Name = "m_ctlGSSMonitor"
                pnlRadio.MinimumSize = New System.Drawing.Size(704, m_ctlGSSMonitor.Height + 3)
                pnlRadio.Size = New System.Drawing.Size(704, m_ctlGSSMonitor.Height + 3)
                pnlRadio.Controls.Add(m_ctlGSSMonitor)
                frmMonitorMil_Resize(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' It is called when Number of trunks or ASU capacity  are changed
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub serviceUpdated()
        Dim previousTrunksNumber As Integer
        Try
            ' previousTrunksNumber stays 0 when there is no link manager or basic data, which
            ' routes the call to the 0 branch.
            If Not Link.LinkManager Is Nothing AndAlso Not Link.BasicDataObj Is Nothing Then
                previousTrunksNumber = Link.BasicDataObj.CurrentTrunksNbr
            End If

            ' Controls are reconciled with the link and IDU type before the trunk count decides
            ' what to enable.
            UpdateServiceControls()

            ' No trunk -> trunks
            Select Case previousTrunksNumber
                ' At -1 the Ethernet and radio controls are ensured, but all monitors are switched
                ' off and the TDM counters cleared before the TDM view is rebuilt for the maximal
                ' service.
                Case -1
                    If m_ctlEthService Is Nothing Then
                        CreateEthControl()
                    End If
                    If m_ctlRadioInterface Is Nothing Then
                        CreateRadioControl()
                    End If
                    If Not m_ctlEthService Is Nothing Then
                        m_ctlEthService.MonitorEnabled = False
                    End If
                    If Not m_ctlTDMService Is Nothing Then
                        m_ctlTDMService.MonitorEnabled = False
                        m_ctlTDMService.clear(ARASupported)
                    End If
                    m_ctlRadioInterface.TxRatioMonitorEnabled = False

                    BuildTDMViewAccordingToMaximalService()
                ' At 0 trunks, a TDM panel is kept, shown and enabled by ARA support only if
                ' trunks can be mounted; otherwise it is disposed. Ethernet is enabled by ARA
                ' support unless SpecialCase applies.
                Case 0
                    If Link.LinkManager.MaximalMountedTrunks > 0 Then
                        If m_ctlTDMService Is Nothing Then
                            CreateTDMControl()
                        End If
                        m_ctlTDMService.MonitorEnabled = ARASupported
                        m_ctlTDMService.VisibleTDMViewAra = ARASupported
                        m_ctlTDMService.Visible = ARASupported

                        m_ctlTDMService.clear(ARASupported) 'reset counters
                    Else

                        If Not m_ctlTDMService Is Nothing Then
                            m_ctlTDMService.Dispose()
                            m_ctlTDMService = Nothing
                        End If
                    End If
                    If m_ctlEthService Is Nothing Then
                        CreateEthControl()
                    End If
                    If m_ctlRadioInterface Is Nothing Then
                        CreateRadioControl()
                    End If
                    If Not m_ctlEthService Is Nothing Then
                        m_ctlEthService.MonitorEnabled = ARASupported AndAlso Not SpecialCase
                    End If
                    m_ctlRadioInterface.TxRatioMonitorEnabled = ARASupported

                ' Any other count, normally positive, enables Ethernet and the TX ratio by ARA
                ' support and rebuilds the TDM view.
                Case Else
                    If m_ctlEthService Is Nothing Then
                        CreateEthControl()
                    End If
                    If m_ctlRadioInterface Is Nothing Then
                        CreateRadioControl()
                    End If
                    If Not m_ctlEthService Is Nothing Then
                        m_ctlEthService.MonitorEnabled = ARASupported
                    End If
                    m_ctlRadioInterface.TxRatioMonitorEnabled = ARASupported

                    BuildTDMViewAccordingToMaximalService()
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-builds the TDM view according to a change of the services
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BuildTDMViewAccordingToMaximalService()
        Try
            ' Nothing happens when no trunks can be mounted. Otherwise the TDM control is ensured,
            ' and its view, visibility and monitoring follow ARA support.
            If Link.LinkManager.MaximalMountedTrunks > 0 Then
                If m_ctlTDMService Is Nothing Then
                    CreateTDMControl()
                End If

                m_ctlTDMService.VisibleTDMViewAra = ARASupported
                m_ctlTDMService.Visible = ARASupported
                m_ctlTDMService.MonitorEnabled = ARASupported

                ' m_CurrentService starts at -1, so the first call writes the title header. Later
                ' headers are written only when the maximal service changes, and the write comes
                ' before the new value is cached.
                If (m_CurrentService <> Link.LinkManager.MaximalService) Then
                    WriteToMonitor()
                    m_CurrentService = Link.LinkManager.MaximalService
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Write data to the monitor file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WriteToMonitor()
        Try
            ' The log file is big enough to prevent from checking if data should be written
            If m_lLogFileLines < 99998 Then
                m_lLogFileLines = m_lLogFileLines + 1
            Else
                m_lLogFileLines = m_lLogFileLines
            End If

            ' Only the title line is written here. A False result or any exception turns logging
            ' off, adds a trap comment and closes the file, so the timer's SaveFile stops writing
            ' too.
            If m_MonitorOutput.LogToFile And m_lLogFileLines < 100000 Then
                Try
                    If Not m_MonitorOutput.WriteToFile(m_MonitorDataCollector.GetMonitorTitle()) Then
                        m_MonitorOutput.LogToFile = False
                        m_ctlTrapsViewer.AddLine(GlobalResource.frmOptionsMsg_CannotWriteMonitor, eTrapType.Comment)
                        m_MonitorOutput.CloseFile()
                    End If
                Catch ex As UnauthorizedAccessException
                    ' An access-denied failure reports the exception message after the standard
                    ' cannot-write text.
                    m_ctlTrapsViewer.AddLine(GlobalResource.frmOptionsMsg_CannotWriteMonitor & " " & ex.Message, eTrapType.Comment)
                    m_MonitorOutput.LogToFile = False
                    m_MonitorOutput.CloseFile()
                Catch ex As IOException
                    m_MonitorOutput.LogToFile = False
                    ' An IOException is reported with the no-space text appended. Other exceptions
                    ' below report their HRESULT instead.
                    m_ctlTrapsViewer.AddLine(GlobalResource.frmOptionsMsg_CannotWriteMonitor & ". " & GlobalResource.frmLoggerMsg_NoSpace & ex.Message, eTrapType.Comment)
                    m_MonitorOutput.CloseFile()
                Catch ex As Exception
                    m_MonitorOutput.LogToFile = False
                    m_ctlTrapsViewer.AddLine(GlobalResource.frmOptionsMsg_CannotWriteMonitor & ". - " & GlobalResource.frmLoggerMsg_WindowsError & " " & Runtime.InteropServices.Marshal.GetHRForException(ex), eTrapType.Comment)
                    m_MonitorOutput.CloseFile()
                End Try
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' remove monitor controls and add new ones corresponded to the current device
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateServiceControls()
        Try
            ' A link type change discards every child panel and recreates Ethernet and radio.
            ' RemoveMonitorControls also updates m_linkType in its Finally.
            If m_linkType <> Link.LinkType Then
                ' Remove monitor controls from the tree
                RemoveMonitorControls()
                CreateEthControl()
                CreateRadioControl()
            End If

            ' After that removal m_linkType already equals Link.LinkType, so this test then
            ' depends on IsIduTypeChanged. The TDM control is otherwise rebuilt later through
            ' BuildTDMViewAccordingToMaximalService. With no change, only the TDM ports are
            ' refreshed.
            If (m_linkType <> Link.LinkType OrElse IsIduTypeChanged) Then
                If Not m_ctlTDMService Is Nothing Then
                    m_ctlTDMService.Dispose()
                    m_ctlTDMService = Nothing
                End If

                CreateTDMControl()
            Else
                UpdateTDMPorts()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Records the type the panels now match, even if creation failed.
            m_linkType = Link.LinkType
        End Try
    End Sub

    ''' <summary>
    ''' Updates the output monitor file the latest values of the monitor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveFile()
        Dim s As System.Text.StringBuilder = Nothing
        Try
            ' Runs on each timer tick while logging is on, and appends one collector row per tick.
            If m_MonitorOutput.LogToFile Then
                Dim m_MonitorDataLocal As CMonitorDataObj = Link.LocalMonitor.MonitorDataObj
                Dim m_MonitorDataRemote As CMonitorDataObj = Link.RemoteMonitor.MonitorDataObj

                ' The log file is big enough to prevent from checking if data should be written
                If m_lLogFileLines < 99998 Then
                    m_lLogFileLines = m_lLogFileLines + 1
                Else
                    m_lLogFileLines = m_lLogFileLines
                End If

                If m_lLogFileLines < 100000 Then
                    s = m_MonitorDataCollector.CollectOneRowMonitor()
                    Try
                        If Not m_MonitorOutput.WriteToFile(s.ToString()) Then
                            m_MonitorOutput.LogToFile = False
                            m_ctlTrapsViewer.AddLine(GlobalResource.frmOptionsMsg_CannotWriteMonitor, eTrapType.Comment)
                            m_MonitorOutput.CloseFile()
                        End If
                    Catch ex As Exception
                        ' A write exception turns logging off. The HRESULT, compared as text with
                        ' one specific value, selects the no-space message; any other value is
                        ' shown as a Windows error code.
                        m_MonitorOutput.LogToFile = False
                        Dim msg As String
                        If GlobalMethods.HResult(ex).ToString = "-2147024784" Then
                            msg = GlobalResource.frmOptionsMsg_CannotWriteMonitor & ". " & GlobalResource.frmLoggerMsg_NoSpace
                        Else
                            msg = GlobalResource.frmLoggerMsg_WindowsError & " " & GlobalMethods.HResult(ex) _
                                & ". " & GlobalResource.frmOptionsMsg_CannotWriteMonitor
                        End If

                        m_ctlTrapsViewer.AddLine(msg, eTrapType.Comment)
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' performs monitoring of the device according to the device status and the service (ethernet, or TDM).
    ''' </summary>
    ''' <param name="p_communityType">eCommunityType denoting radio only, mux only or all generators.</param>
    ''' <remarks></remarks>
    Private Sub Monitoring(ByVal p_communityType As eCommunityType)
        Dim bIsLocal As Boolean = True
        Dim bARAMode As Boolean = True
        Try

            ' The trunk count is cached here for Clear, ClearRemote and the Ethernet check below.
            m_activeTDMTrunks = Link.BasicDataObj.CurrentTrunksNbr

            ' CommunityAll is treated as the ARA (local) pass and every other community type as
            ' remote. This choice decides which clear flag the TDM control receives.
            If p_communityType = eCommunityType.CommunityAll Then
                bARAMode = True
            Else
                bARAMode = False
            End If
            If Not m_ctlTDMService Is Nothing Then
                m_ctlTDMService.updateContextMenu()
            End If

            ' TDM monitoring runs only outside the connection-off state, with a TDM control
            ' present and at least one active trunk. For example, 4 trunks while connected enable
            ' it, and 0 trunks skip it.
            If Link.LinkManager.BLStateMachine.CurrentStateID <> CBLStateMachine.StateID.SIDConnectionOff AndAlso Not m_ctlTDMService Is Nothing AndAlso m_activeTDMTrunks > 0 Then

                m_ctlTDMService.MonitorEnabled = True

                ' Monitor BER
                If bARAMode Then
                    m_ctlTDMService.araTdmQualityUpdate(m_clearLocalCounters, p_communityType)
                    m_ctlTDMService.setTdmCurrentDrops(m_clearLocalCounters, bARAMode)
                Else
                    m_ctlTDMService.araTdmQualityUpdate(m_clearRemoteCounters, p_communityType)
                    m_ctlTDMService.setTdmCurrentDrops(m_clearRemoteCounters, bARAMode)
                End If
                ' Monitor Lines statuses
                ' Not enabled in ARA to prevent affecting the radio
                m_ctlTDMService.setLineStatuses(bARAMode)

            End If

            '---- ETH
            If m_activeTDMTrunks <> -1 AndAlso Not m_ctlEthService Is Nothing AndAlso Not SpecialCase Then
                ' Ethernet monitoring is enabled whenever the trunk count is not -1, including 0,
                ' unless SpecialCase holds. The TX ratio then follows only if the radio supports
                ' ATDD.
                m_ctlEthService.MonitorEnabled = True
                m_ctlEthService.ARAEthTroughputUpdate(p_communityType)
                'teh TX ratio monitor is enable only if the service is enable
                If Not m_ctlRadioInterface Is Nothing AndAlso m_ctlRadioInterface.IsAtddSupported Then
                    m_ctlRadioInterface.TxRatioMonitorEnabled = True
                    m_ctlRadioInterface.AtddUpdatedData(p_communityType)
                End If
            Else
                ' When SpecialCase holds, the Ethernet monitor is forced off.
                If SpecialCase Then
                    m_ctlEthService.MonitorEnabled = False
                End If
            End If

            If Not m_ctlEthService Is Nothing Then
                ' The Ethernet panel refreshes on every pass, whatever the enable decision above
                ' was.
                m_ctlEthService.UpdateControl(bARAMode)
            End If


            ' RSSI : in Alto 2000 the RssiBalance must be updated independent
            ' from the current monitors on in order to actually really make the balance.
            ' according to the state information that will be updated from the state machine since
            ' in monitor state anyway we will not get this information from the radio
            If Link.LinkType = eProjectType.ALTO_NT AndAlso Not m_ctlRadioInterface Is Nothing Then
                m_ctlRadioInterface.MonitorRSSBalance()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' bIsLocal is always True, so a CommunityAll pass clears the local flag and any other
            ' pass clears the remote one. Being in Finally, each flag raised by ClearCounters is
            ' consumed once even if monitoring threw, for example CommunityAll resets local and a
            ' later radio-only event resets remote.
            If (bARAMode) Then
                If (bARAMode = bIsLocal) Then
                    m_clearLocalCounters = False
                End If
            Else
                m_clearRemoteCounters = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets the site names
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSiteNames()
        Try
            ' Both names come from site reflectors cast to CDeviceReflection and go to labels
            ' owned by the radio interface, with tooltips. A missing radio control or reflector is
            ' only logged.
            GlobalMethods.SetSiteName(CType(Link.LocalSiteReflector, CDeviceReflection).Name, lblLocal, ToolTip1, LOCAL_SITE_NAME)
            GlobalMethods.SetSiteName(CType(Link.RemoteSiteReflector, CDeviceReflection).Name, lblRemote, ToolTip1, REMOTE_SITE_NAME)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the ports in tdm control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateTDMPorts()
        'dynamic update of TDM ports
        Try
            Dim tdmSupported As Boolean = False

            ' Ports are updated only with a positive maximal service and a TDM type that supports
            ' it. ALTO requires MC support on both ends, and ALTO_NT always qualifies.
            If Link.LinkManager Is Nothing OrElse Link.LinkManager.MaximalService <= 0 Then
                Return
            End If

            Select Case Link.LinkType
                Case eProjectType.ALTO
                    If TdmTypeSupportedWithMC Then
                        tdmSupported = True
                    End If
                Case eProjectType.ALTO_NT
                    tdmSupported = True
            End Select
            If tdmSupported Then
                If Not m_ctlTDMService Is Nothing Then
                    m_ctlTDMService.UpdatePorts()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Manage prompting the user to clean counters
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PromptClearCountersAlert()
        Try
            ' The message box is looked up by name, so a box created earlier is reused and only
            ' the first call builds it.
            Dim msgBoxRemoteLossGone As BraveRo.MessageBoxEx = BraveRo.MessageBoxExManager.GetMessageBox("Clear TDM Counters")

            If msgBoxRemoteLossGone Is Nothing Then
                msgBoxRemoteLossGone = InitClearCountersMessageBox()
            End If

            If Not (msgBoxRemoteLossGone Is Nothing) Then
                msgBoxRemoteLossGone.Show(Me)
            End If
            msgBoxRemoteLossGone = Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Initialize the clear counters message box
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitClearCountersMessageBox() As BraveRo.MessageBoxEx
        Try
            ' The box gets a single OK button, an information icon and saved-response options,
            ' with its registry key path taken from getMessageBoxRegKeyPath.
            Dim msgBoxRemoteLossGone As BraveRo.MessageBoxEx = BraveRo.MessageBoxExManager.CreateMessageBox("Clear TDM Counters")

            msgBoxRemoteLossGone.AddButton(DialogResult.OK)
            msgBoxRemoteLossGone.Caption = MSG_BOX_CLEAR_COUNTERS_NAME
            msgBoxRemoteLossGone.Icon = BraveRo.UIConsts.MessageBoxExIcon.Information
            msgBoxRemoteLossGone.SaveResponseText = MSG_BOX_CLEAR_COUNTERS_RESPONSE_TEXT
            msgBoxRemoteLossGone.Text = MSG_BOX_CLEAR_COUNTERS_TEXT
            msgBoxRemoteLossGone.AllowSaveResponse = True
            msgBoxRemoteLossGone.UseSavedResponse = True
            msgBoxRemoteLossGone.RegistryKeyPath = GlobalMethods.getMessageBoxRegKeyPath

            Return msgBoxRemoteLossGone
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Returning Nothing makes PromptClearCountersAlert skip showing the box.
            Return Nothing
        End Try
    End Function

    Private Sub InitMonitorFileTimer()
        ' The timer is created once, disabled, at 1 second, with its Tick handler attached. The
        ' LogToFile setter later sets the interval and enables it.
        If m_monitorFileTimer Is Nothing Then
            m_monitorFileTimer = New System.Windows.Forms.Timer
            m_monitorFileTimer.Interval = 1000
            m_monitorFileTimer.Enabled = False
            AddHandler m_monitorFileTimer.Tick, AddressOf MonitorFilTimer_Tick
        End If
    End Sub

    Private Sub MonitorFilTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Rows are written only while the link is available. Ticks during an outage write
            ' nothing, but the timer keeps running.
            If Not Link.LinkManager Is Nothing AndAlso Link.LinkManager.LinkAvailable Then
                SaveFile()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusLbl.MouseClick
        ' Clicking the status label gives it focus.
        CType(sender, Control).Focus()
    End Sub

#End Region

#Region "Members"
    Public Sub New()

        ' Creates the disabled file timer before the designer builds the child controls.
        InitMonitorFileTimer()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Set by ClearCounters and consumed by Monitoring: the local flag on CommunityAll passes, the
    ''' remote flag on other passes.
    ''' </summary>
    Private m_clearLocalCounters As Boolean = False
    Private m_clearRemoteCounters As Boolean = False
    ''' <summary>
    ''' The last MaximalService for which a title header was written. -1 forces the first write.
    ''' </summary>
    Private m_CurrentService As Integer = -1
    ''' <summary>
    ''' The link type the child panels were built for. Starting at 0, the first comparison sees a
    ''' change unless Link.LinkType has that value.
    ''' </summary>
    Private m_linkType As eProjectType = 0
    ''' <summary>
    ''' True between a successful StartMonitor and StopMonitor. Event handlers return early while it
    ''' is False.
    ''' </summary>
    Private m_monitorIsRunning As Boolean = False

    ''' <summary>
    ''' File writer and row collector shared by LogToFile, OpenFile, WriteToMonitor and SaveFile.
    ''' </summary>
    Private m_MonitorOutput As New BraveRo.COutput
    Private m_MonitorDataCollector As New CMonitorDataCollectorModel
    ''' <summary>
    ''' The trunk count from the last Monitoring pass. serviceUpdated and Monitoring treat -1 and 0
    ''' differently.
    ''' </summary>
    Private m_activeTDMTrunks As Integer

    ' Members
    Private m_monitorFileTimer As System.Windows.Forms.Timer
    'stores the number of lines within the log file
    Private m_lLogFileLines As Long
    'Period of time between 2 records in the monitor file (sec)
    Private m_Period As Integer
#End Region

#Region "Class Referenses"

    Private ReadOnly Property lblLocal() As Label
        Get
            ' Both label properties read through the radio interface, so they throw if it has not
            ' been created.
            Return m_ctlRadioInterface.lblLocal
        End Get
    End Property

    Private ReadOnly Property lblRemote() As Label
        Get
            Return m_ctlRadioInterface.lblRemote
        End Get
    End Property

#End Region

#Region "Properties - External"

    Public WriteOnly Property TrapViewer() As BraveRo.Interfaces.ICtlTrapsViewer
        Set(ByVal value As BraveRo.Interfaces.ICtlTrapsViewer)
            ' The traps viewer must be set before ClearCounters or a failed monitor-file write
            ' adds a line to it.
            m_ctlTrapsViewer = value
        End Set
    End Property

#End Region

#Region "Monitor Properties"
    Private m_ctlTrapsViewer As BraveRo.Interfaces.ICtlTrapsViewer
    Private m_ctlRadioInterface As ctlRadioInterface
    Private m_ctlEthService As BraveRo.Interfaces.IEthServiceControl
    Private m_ctlTDMService As BraveRo.Interfaces.ITDMServiceControl
    Private m_ctlGSSMonitor As BraveRo.ctlGSSMonitor
#End Region

#Region "IDu Type check"

    ''' <summary>
    ''' Check method that checks whether the IDU has been changed.    
    ''' </summary>
    ''' <value></value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private ReadOnly Property IsIduTypeChanged() As Boolean
        Get
            ' False unless the link is ALTO, trunks can be mounted and a TDM control already
            ' exists.
            Dim returnValue As Boolean = False

            If Link.LinkType = eProjectType.ALTO Then
                ' Check whether the tdm control is not created, it might be if we are in state of MuxLBIT failed for example, or nothing link
                ' or the mc is not enable or not all reflection were done or the service are not configured correctly
                If Link.LinkManager.MaximalMountedTrunks > 0 AndAlso _
                    Not m_ctlTDMService Is Nothing Then
                    ' This is true when the existing TDM control class no longer matches MC
                    ' support: a 1000 control while MC is now supported, or an 1800 control while
                    ' it is not. The match compares the control's full type name.
                    If ((m_ctlTDMService.Control.GetType().FullName.Equals(GetType(ctlTDMService1000).FullName) AndAlso TdmTypeSupportedWithMC) _
                     OrElse (m_ctlTDMService.Control.GetType().FullName.Equals(GetType(ctlTDMService1800).FullName) AndAlso Not TdmTypeSupportedWithMC)) Then
                        returnValue = True
                    End If
                End If
            End If

            Return returnValue

        End Get


    End Property

#End Region

#Region "TdmTypeSupportedWithMC"
    Friend ReadOnly Property TdmTypeSupportedWithMC() As Boolean
        Get
            ' All four must hold: both product IDs support the TDM type, and both sites have an
            ' IDU object of type NewSPMCNP. AndAlso short-circuits, so a missing IDU object ends
            ' the check before its Type is read.
            Return Link.LocalProductId.TdmTypeSupported AndAlso _
                    Link.RemoteProductId().TdmTypeSupported AndAlso _
                    (Not Link.LocalSiteReflector.IDUObj Is Nothing AndAlso Link.LocalSiteReflector.IDUObj.Type = eIDUType.NewSPMCNP) AndAlso _
                    (Not Link.RemoteSiteReflector.IDUObj Is Nothing AndAlso Link.RemoteSiteReflector.IDUObj.Type() = eIDUType.NewSPMCNP)


        End Get
    End Property

#End Region

#Region "SpecialCase - used to solve the problem where Ethernet monitor is down when the device is R2 hardware"
    Private ReadOnly Property SpecialCase() As Boolean
        Get
            ' True only during SPECTRUM_ANALYSIS with a software-upgrade-required mismatch on
            ' either side. Monitoring and serviceUpdated then keep the Ethernet monitor off.
            If Link.BasicDataObj.LinkStatus = eLinkStatus.SPECTRUM_ANALYSIS Then
                If Link.RemoteProductId.ForwardsCompatibility = CProductID.eMismatch.eMSMSoftwareUpgradeLocalUpgradeRequired OrElse _
                    Link.RemoteProductId.ForwardsCompatibility = CProductID.eMismatch.eMSMSoftwareUpgradeRemoteUpgradeRequired Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property
#End Region


End Class
