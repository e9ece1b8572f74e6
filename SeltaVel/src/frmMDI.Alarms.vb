' Drives the main window's status-bar indicators and its alarm, diagnostics and alert dialogs.
' Frequency-manager events are moved onto the UI thread, then update status panel 6 or add a line
' to the traps viewer; link-password status drives panel 7. Active-alarm tables arrive
' asynchronously in TableResponse, which matches alarm IDs against the adapter's list and sets the
' rescue panel icon through HandleRescueAlarmDisplay. For LrStar and WMUX_1000 links, a local
' result chains a remote query. m_localAlarmsFound and m_remoteAlarmsFound are shared by
' TableResponse and the panel-click handler, and each dialog is registered in m_OpenDialogs and
' removed again in a Finally block.
Option Compare Text
Option Explicit On

Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.ResponseGetEventArgs
Imports WmuxBusinessLogic.CRedundantManager
Imports WmuxBusinessLogic
Imports WmuxMVCInterfaces
Imports WmuxDALIntefaces
Imports WmuxMVCControllers


Imports BraveRo.UIConsts
Imports BraveRo
Imports BraveRo.Components.TrapViewer


Partial Public Class frmMDI
    Inherits WmuxCommonCS.UserControlEx
    Implements IfrmMDI

#Region "Members"

#End Region

#Region "DFS"
    'check as method of the class to avoid event from get it.
    Private Sub DFSMismatchDetected()
        Try
            ' The frequency manager can raise this event off the UI thread, so BeginInvoke queues
            ' the same method on the UI thread and returns without waiting.
            If InvokeRequired Then
                BeginInvoke(New DFSDelegate(AddressOf DFSMismatchDetected))
            Else
                ' The state is read again when the queued call runs, so a mismatch that has
                ' already cleared by then adds no trap line.
                If Link.FrequencyManager.State = CFrequencyManager.eStates.Mismatch Then
                    m_ctlTrapsViewer.AddLine(GlobalResource.frmMDIMsg_LinkConfigurationMismatch, eTrapType.STATUS_TRAP)
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the event source never sees a failure
            ' from this handler.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the DFS handlers, this does not marshal to the UI thread; it writes to status panel
    ''' index 7 directly.
    ''' </summary>
    Private Sub LinkPasswordStatus(ByVal Status As eLinkPasswordStatus)
        Dim pnlLinkPasswordStatus As StatusBarPanel
        Try
            pnlLinkPasswordStatus = DirectCast(sbMain, StatusBar).Panels(7)

            ' For DEFINED and MISMATCHED, an early exit when the panel already shows the same
            ' message skips rewriting the icon and tooltip. DEFAULT has no such check and always
            ' rewrites.
            Select Case Status
                Case eLinkPasswordStatus.DEFAULT
                    pnlLinkPasswordStatus.Icon = Me.icoLPDefault
                    pnlLinkPasswordStatus.Text = completeEmptySpace
                Case eLinkPasswordStatus.DEFINED
                    If pnlLinkPasswordStatus.Text = GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK Then Exit Sub
                    pnlLinkPasswordStatus.Icon = Me.icoLPDefined
                    pnlLinkPasswordStatus.Text = GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK
                Case eLinkPasswordStatus.MISMATCHED
                    If pnlLinkPasswordStatus.Text = GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH Then Exit Sub
                    pnlLinkPasswordStatus.Icon = Me.icoLPMismatch
                    pnlLinkPasswordStatus.Text = GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH
                Case eLinkPasswordStatus.NO_STATUS
                    ' This branch compares against String.Empty, but the panel text it writes is
                    ' completeEmptySpace.
                    If pnlLinkPasswordStatus.Text = String.Empty Then Exit Sub
                    pnlLinkPasswordStatus.Icon = Nothing
                    pnlLinkPasswordStatus.Text = completeEmptySpace
            End Select
            ' The tooltip mirrors the panel text, so hovering shows the same message.
            pnlLinkPasswordStatus.ToolTipText = pnlLinkPasswordStatus.Text
            pnlLinkPasswordStatus = Nothing
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub DFSOn()
        Try
            If InvokeRequired Then
                ' Same UI-thread marshalling as DFSMismatchDetected; panel index 6 holds the
                ' radio/DFS indicator.
                BeginInvoke(New DFSDelegate(AddressOf DFSOn))
            Else
                Dim pnlRadio As StatusBarPanel
                pnlRadio = DirectCast(sbMain, StatusBar).Panels(6)
                pnlRadio.Icon = icoDFS
                pnlRadio.ToolTipText = "DFS"
                pnlRadio.Text = "DFS"
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' AddHandler attaches a new delegate on every call, so calling this twice without
    ''' RemovefrequencyManagerEvents makes each event fire its handler twice.
    ''' </summary>
    Friend Sub AddfrequencyManagerEvents()
        Try
            AddHandler Link.FrequencyManager.RadarDetectionOff, AddressOf DFSOff
            AddHandler Link.FrequencyManager.RadarDetectionOn, AddressOf DFSOn
            AddHandler Link.FrequencyManager.MismatchDetected, AddressOf DFSMismatchDetected
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the same three method addresses that AddfrequencyManagerEvents attached.
    ''' </summary>
    Friend Sub RemovefrequencyManagerEvents()
        Try
            RemoveHandler Link.FrequencyManager.RadarDetectionOff, AddressOf DFSOff
            RemoveHandler Link.FrequencyManager.RadarDetectionOn, AddressOf DFSOn
            RemoveHandler Link.FrequencyManager.MismatchDetected, AddressOf DFSMismatchDetected
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing when Monitor is Nothing. The log target is cleared first, then monitoring is
    ''' stopped and its controls removed. Any exception is swallowed without logging.
    ''' </summary>
    Private Sub killMonitor()
        Try
            If Not Me.Monitor Is Nothing Then
                Me.ctlMonitor.LogToFile = Nothing
                Me.Monitor.StopMonitor()
                Me.Monitor.RemoveMonitorControls()
            End If
        Catch ex As Exception
        End Try
    End Sub


#Region "Performance Monitor"

    ''' <summary>
    ''' WMUX_1000 links get frmPerformanceMonitor1000; every other link type gets
    ''' frmPerformanceMonitor2000. Nothing opens unless m_OpenDialogs.Alone is true.
    ''' </summary>
    Private Sub PMDialog()

        Try
            If m_OpenDialogs.Alone Then
                Dim noPM As Boolean = False
                If Link.LinkType = eProjectType.WMUX_1000 Then
                    Dim frm As frmPerformanceMonitor1000 = New frmPerformanceMonitor1000(noPM)
                    m_OpenDialogs.Add("frmPerformanceMonitor")
                    ' noPM is read after construction; it can differ from False only if the
                    ' constructor takes it by reference.
                    If frm IsNot Nothing AndAlso noPM = False Then
                        frm.ShowDialog(Me)
                    End If
                    ' The form is disposed whether or not it was shown.
                    If frm IsNot Nothing Then
                        frm.Dispose()
                        frm = Nothing
                    End If
                Else
                    Dim frm As frmPerformanceMonitor2000 = New frmPerformanceMonitor2000(noPM)
                    m_OpenDialogs.Add("frmPerformanceMonitor2000")
                    If frm IsNot Nothing AndAlso noPM = False Then
                        frm.ShowDialog(Me)
                    End If
                    If frm IsNot Nothing Then
                        frm.Dispose()
                        frm = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Both keys are removed whichever branch ran, so the key added by either branch is
            ' cleared even after an exception.
            m_OpenDialogs.Remove("frmPerformanceMonitor")
            m_OpenDialogs.Remove("frmPerformanceMonitor2000")
        End Try

    End Sub

#End Region

#Region "Alarms"
    Private Sub mnuToolsPM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsPM.Click
        PMDialog()
    End Sub

    ''' <summary>
    ''' Both menu handlers pass the two menu texts as site names; only the community type differs.
    ''' </summary>
    Private Sub mnuLocalActiveAlarms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLocalActiveAlarms.Click

        Try
            showActiveAlarmsForm(mnuLocalActiveAlarms.Text, mnuRemoteActiveAlarms.Text, eCommunityType.LOCAL_COMMUNITY)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    Private Sub mnuRemoteActiveAlarms_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoteActiveAlarms.Click

        Try
            showActiveAlarmsForm(mnuLocalActiveAlarms.Text, mnuRemoteActiveAlarms.Text, eCommunityType.REMOTE_COMMUNITY)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Two guards apply: the m_OpenDialogs key and the m_ActiveAlarmsDialogIsOpened flag. The flag
    ''' is cleared after the modal dialog closes and also in Catch, so a failed open does not block
    ''' later ones.
    ''' </summary>
    Private Sub showActiveAlarmsForm(ByVal p_localSiteName As String, ByVal p_remoteSiteName As String, ByVal p_communityType As eCommunityType)

        Try
            'Prevent from dialog to open more than once.
            If m_OpenDialogs.Add("frmActiveAlarms") Then

                If Not m_ActiveAlarmsDialogIsOpened Then
                    m_ActiveAlarmsDialogIsOpened = True
                    ' Nothing site names become empty strings before reaching the form
                    ' constructor.
                    If p_localSiteName Is Nothing Then p_localSiteName = String.Empty
                    If p_remoteSiteName Is Nothing Then p_remoteSiteName = String.Empty
                    With New frmActiveAlarms(p_localSiteName, p_remoteSiteName, p_communityType)
                        .ShowDialog(Me)
                        .Dispose()
                    End With
                    m_ActiveAlarmsDialogIsOpened = False
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            m_ActiveAlarmsDialogIsOpened = False
        Finally
            m_OpenDialogs.Remove("frmActiveAlarms")
        End Try
    End Sub
#End Region

#Region "Rescue"

    ''' <summary>
    ''' The panel object is created only once and reset each call. It is added to the status bar
    ''' only if not already present. Returns True when the panel exists and is in the bar, and False
    ''' on any exception.
    ''' </summary>
    Private Function InitRescueApplicationPanel() As Boolean


        Try
            Dim HasPanel As Boolean = False

            If Me.m_pnlRescue Is Nothing Then
                m_pnlRescue = New StatusBarPanel
            End If

            HasPanel = Me.resetRescueApplicationPanelData()

            If HasPanel Then
                If Not DirectCast(Me.sbMain, StatusBar).Panels.Contains(Me.m_pnlRescue) Then
                    DirectCast(Me.sbMain, StatusBar).Panels.Add(Me.m_pnlRescue)
                End If
                HasPanel = True
            End If

            Return HasPanel

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns False only when the panel is Nothing or an exception occurs. Otherwise it sets
    ''' content autosize, a 16 minimum and 80 width, and empties text and tooltip.
    ''' </summary>
    Private Function resetRescueApplicationPanelData() As Boolean

        Try
            Dim ResetedCorrectly As Boolean = False
            If Not Me.m_pnlRescue Is Nothing Then
                Me.m_pnlRescue.AutoSize = StatusBarPanelAutoSize.Contents
                Me.m_pnlRescue.MinWidth = 16
                Me.m_pnlRescue.Width = 80
                Me.m_pnlRescue.Text = ""
                Me.m_pnlRescue.ToolTipText = ""
                ResetedCorrectly = True
            End If
            Return ResetedCorrectly
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Records the alarm state for one community, then shows the icon if either community has
    ''' alarms. Example: local True followed by remote False keeps the icon, because the local flag
    ''' is still True.
    ''' </summary>
    Private Function HandleRescueAlarmDisplay(ByVal p_communityType As eCommunityType, ByVal p_showAlert As Boolean) As Boolean

        Try

            Dim DisplayAlert As Boolean = False

            ' When the panel is missing or not in the bar, returns False before touching either
            ' flag, so the flags keep their previous values.
            If Me.m_pnlRescue Is Nothing OrElse Not DirectCast(Me.sbMain, StatusBar).Panels.Contains(Me.m_pnlRescue) Then
                Return False 'Don't display alert.
            End If

            If p_communityType = eCommunityType.LOCAL_COMMUNITY Then
                Me.m_localAlarmsFound = p_showAlert
            Else
                Me.m_remoteAlarmsFound = p_showAlert
            End If

            If (Me.m_localAlarmsFound = True) Or (Me.m_remoteAlarmsFound = True) Then
                DisplayAlert = True
            End If

            If DisplayAlert Then 'Displays rescue alert
                Me.m_pnlRescue.Icon = icoRescueAlarmLow
                Me.m_pnlRescue.ToolTipText = WmuxCommonCS.GlobalConsts.WmuxRescueAlarmsFound
            Else 'Hides Rescue Alerts
                Me.m_pnlRescue.Icon = Nothing
                Me.m_pnlRescue.ToolTipText = ""
            End If

            ' True means the panel was updated, not that an alert is showing.
            Return True

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    Private Sub TableResponse(ByVal sender As Object, _
                              ByVal e As WmuxCommonCS.ResponseTableEventArgs(Of System.Collections.Generic.Dictionary(Of Integer, WmuxCommonCS.SNMPVariables)))


        Try
            ' Any stage other than GET_ACTIVE_ALARMS detaches this handler from the adapter's
            ' table responses and ends processing.
            If e.QueryStage <> eQueryStages.GET_ACTIVE_ALARMS Then
                If Link.BLCLAdapter IsNot Nothing Then
                    RemoveHandler Link.BLCLAdapter.TableAsynchResponse, AddressOf Me.TableResponse
                End If
                Exit Sub
            End If

            ' Before queuing to the UI thread, a new dictionary with the same entries is swapped
            ' into the event args, so the UI-thread call iterates its own dictionary rather than
            ' the sender's.
            If InvokeRequired Then
                'Deep copy.
                Dim copyOf As New Dictionary(Of Integer, WmuxCommonCS.SNMPVariables)(e.MessageData.Count)
                For Each key As Integer In e.MessageData.Keys
                    copyOf.Add(key, e.MessageData(key))
                Next
                e.MessageData = copyOf

                BeginInvoke(New EventHandler(Of WmuxCommonCS.ResponseTableEventArgs(Of Dictionary(Of Integer, WmuxCommonCS.SNMPVariables)))(AddressOf Me.TableResponse), _
                            New Object() {sender, e})
            Else
                Dim IdAlarm As Integer
                For Each Sv As WmuxCommonCS.SNMPVariables In e.MessageData.Values
                    ' The first variable of each row is taken as the alarm ID. A non-numeric value
                    ' throws, and the exception is logged with the panel unchanged.
                    IdAlarm = Convert.ToInt32(Sv(0).Value)
                    ' The first ID found in AlarmsIDs ends the scan. Example: rows with IDs 5 and
                    ' 12 and AlarmsIDs {12}: 5 finds nothing, 12 matches, the alert shows and the
                    ' method exits.
                    For Each IdAlarm2 As Integer In Link.BLCLAdapter.AlarmsIDs
                        If IdAlarm = IdAlarm2 Then
                            HandleRescueAlarmDisplay(e.Community, True)   'Display Rescue Alerts
                            ' For LrStar and WMUX_1000, a local match goes on to query the remote
                            ' side when the link is available. This match path never detaches the
                            ' handler.
                            If Link.LinkType = eProjectType.LrStar OrElse Link.LinkType = eProjectType.WMUX_1000 Then
                                If e.Community = eCommunityType.LOCAL_COMMUNITY Then
                                    If Link.LinkManager.LinkAvailable Then HandleActiveAlarms(eCommunityType.REMOTE_COMMUNITY)
                                End If
                            End If
                            Exit Sub
                        End If
                    Next
                Next
                'No rescue alarm found.
                HandleRescueAlarmDisplay(e.Community, False)   'Hide Rescue Alert
                ' A remote result ends the chain by detaching the handler. Otherwise, LrStar and
                ' WMUX_1000 links query the remote side next.
                If e.Community = eCommunityType.REMOTE_COMMUNITY AndAlso Link.BLCLAdapter IsNot Nothing Then
                    RemoveHandler Link.BLCLAdapter.TableAsynchResponse, AddressOf Me.TableResponse
                Else
                    If (Link.LinkType = eProjectType.LrStar OrElse Link.LinkType = eProjectType.WMUX_1000) Then
                        If Link.LinkManager.LinkAvailable Then HandleActiveAlarms(eCommunityType.REMOTE_COMMUNITY)
                    End If
                End If
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub sbMain_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles sbMain.PanelClick

        Dim l_localSiteName As String = String.Empty
        Dim l_remoteSiteName As String = String.Empty
        Try
            ' Focus moves to the status bar before the click is evaluated.
            sbMain.Focus()
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Opens the active-alarms dialog only on a left click on the rescue panel, when
                ' that panel is in the bar, shows an icon (an alert is up) and a device manager
                ' exists.
                If Not Me.m_pnlRescue Is Nothing Then
                    'Display Active Alarms Form
                    If DirectCast(Me.sbMain, StatusBar).Panels.Contains(Me.m_pnlRescue) AndAlso _
                        Not Me.m_pnlRescue.Icon Is Nothing AndAlso e.StatusBarPanel Is Me.m_pnlRescue AndAlso Not Link.DeviceManager Is Nothing Then
                        ' A missing reflector leaves its site name empty.
                        If Not Link.LocalDeviceReflector Is Nothing Then l_localSiteName = Link.LocalDeviceReflector.Name
                        If Not Link.RemoteDeviceReflector Is Nothing Then l_remoteSiteName = Link.RemoteDeviceReflector.Name
                        Dim l_communityType As eCommunityType
                        ' When both flags are set, the local community wins. With neither set, the
                        ' click does nothing.
                        If m_localAlarmsFound Then
                            l_communityType = eCommunityType.LOCAL_COMMUNITY
                        ElseIf m_remoteAlarmsFound Then
                            l_communityType = eCommunityType.REMOTE_COMMUNITY
                        Else
                            Return
                        End If
                        showActiveAlarmsForm(l_localSiteName, l_remoteSiteName, l_communityType)
                    End If
                End If

            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "Help"

    Private Sub mnuHelpInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpInfo.Click

        Try
            ' The controller receives the viewer and model factories and is disposed as soon as
            ' construction returns. The frmInventory key stays in m_OpenDialogs for that whole
            ' span and is removed in Finally.
            If m_OpenDialogs.Add("frmInventory") Then
                With New CGetGiagnosticsController(AddressOf GetGiagnosticsViewerFactory,
                    AddressOf GetGiagnosticsModelFactory)
                    .Dispose()
                End With
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmInventory")
        End Try

    End Sub

    Private Function GetGiagnosticsModelFactory() As IGetDiagnosticsModel
        ' LrSc gets the GSS model; LrStar and every other link type get CGetDiagnosticsModel.
        Select Case Link.LinkType
            Case eProjectType.LrSc
                Return New CGetDiagnosticsModelGSS(Me)
            Case eProjectType.LrStar
                Return New CGetDiagnosticsModel(Me)
            Case Else
                Return New CGetDiagnosticsModel(Me)
        End Select
    End Function

    Private Function GetGiagnosticsViewerFactory() As IGetDiagnosticsViewer
        ' The diagnostics viewer is built around the main traps viewer.
        Return New BraveRo.frmGetDiagnostics(m_ctlTrapsViewer)
    End Function

#End Region

#Region " Direct Connection "

    Private Sub checkConnectionType()

        Try
            Dim l_IPAddress As String = ""
            ' Only direct connections prompt, using the adapter's IP address for the caption.
            If Me.m_dataAccess.ProjectDetector.ConnectionType = eConnectionTypes.DIRECT_COMMUNITY Then
                l_IPAddress = Link.BLCLAdapter.IpAddress
                Me.promptInDirectDisconnectionAlert(l_IPAddress)
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reuses the message box registered as "Indirect Disconnection" and only refreshes its
    ''' caption; otherwise it builds one. Returns True on OK, or when no box could be made. Returns
    ''' False on exception, and also when the m_OpenDialogs key could not be added, because the
    ''' function then ends without a Return.
    ''' </summary>
    Private Function promptInDirectDisconnectionAlert(ByVal p_IPAddress As String) As Boolean

        Try
            If Me.m_OpenDialogs.Add("l_alertMessage") Then

                Dim l_closedOK As Boolean = False

                Dim l_caption As String = MSG_BOX_INDIRECT_ALERT_TITLE
                Dim l_messageBox As BraveRo.MessageBoxEx = BraveRo.MessageBoxExManager.GetMessageBox("Indirect Disconnection")

                If l_messageBox Is Nothing Then
                    l_messageBox = Me.InitInDirectDisconnectionMessageBox(p_IPAddress)
                Else
                    ' The caption is the title alone, or the title, MINUS_SPACED_STR and the IP
                    ' when an IP is given; this matches the caption built by
                    ' InitInDirectDisconnectionMessageBox.
                    If p_IPAddress IsNot Nothing AndAlso Not p_IPAddress.Equals(String.Empty) Then
                        l_caption &= MINUS_SPACED_STR & p_IPAddress
                    End If
                    l_messageBox.Caption = l_caption
                End If

                If l_messageBox Is Nothing Then
                    l_closedOK = True
                Else
                    Dim l_dialogResult As DialogResult = l_messageBox.Show(Me)
                    If l_dialogResult = Windows.Forms.DialogResult.OK Then l_closedOK = True
                End If

                l_messageBox = Nothing
                Return l_closedOK
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            m_OpenDialogs.Remove("l_alertMessage")
        End Try

    End Function

    ''' <summary>
    ''' Checks the manager again and creates the box only if none is registered. It has a single OK
    ''' button and an information icon, and allows and uses a saved response stored under the
    ''' registry key path.
    ''' </summary>
    Private Function InitInDirectDisconnectionMessageBox(ByVal p_IPAddress As String) As BraveRo.MessageBoxEx

        Try
            Dim l_messageBox As BraveRo.MessageBoxEx
            Dim l_caption As String = ""
            l_messageBox = BraveRo.MessageBoxExManager.GetMessageBox("Indirect Disconnection")
            If l_messageBox Is Nothing Then
                l_messageBox = BraveRo.MessageBoxExManager.CreateMessageBox("Indirect Disconnection")
                l_messageBox.AddButton(Windows.Forms.DialogResult.OK)
                l_caption = MSG_BOX_INDIRECT_ALERT_TITLE
                If p_IPAddress IsNot Nothing AndAlso Not p_IPAddress.Equals(String.Empty) Then
                    l_caption &= MINUS_SPACED_STR & p_IPAddress
                End If
                l_messageBox.Caption = l_caption
                l_messageBox.Icon = UIConsts.MessageBoxExIcon.Information
                l_messageBox.SaveResponseText = GlobalConsts.MSG_BOX_RESPONSE_TEXT
                l_messageBox.Text = GlobalConsts.WmuxInDirectDisconnectionAlert

                l_messageBox.AllowSaveResponse = True
                l_messageBox.UseSavedResponse = True
                l_messageBox.RegistryKeyPath = WmuxCommonCS.GlobalMethods.getMessageBoxRegKeyPath
            End If
            Return l_messageBox
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return Nothing
        End Try

    End Function

#End Region

#Region "Application Traps"

    ''' <summary>
    ''' Maps the connection type to a caption; a direct connection uses REMOTE_PREFERENCES. Unknown
    ''' types and exceptions both yield an empty string.
    ''' </summary>
    Friend Function getConnectionCaption() As String

        Try
            Dim l_linkTypeStr As String = ""

            Select Case Me.m_dataAccess.ProjectDetector.ConnectionType

                Case eConnectionTypes.LOCAL_COMMUNITY
                    l_linkTypeStr = LOCAL_PREFERENCES
                Case eConnectionTypes.NETWORK_COMMUNITY
                    l_linkTypeStr = NETWORK_PREFERENCES
                Case eConnectionTypes.DIRECT_COMMUNITY
                    l_linkTypeStr = REMOTE_PREFERENCES
                Case Else
                    l_linkTypeStr = ""
            End Select

            Return l_linkTypeStr
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return ""
        End Try

    End Function


#End Region


#Region "Properties"
    ''' <summary>
    ''' False when LocalProductId is missing. After a logged exception, the getter ends without a
    ''' Return and so yields False.
    ''' </summary>
    Private ReadOnly Property ARASupported() As Boolean
        Get
            Try

                If Not Link.LocalProductId Is Nothing Then Return Link.LocalProductId.ARASupported

                Return False
            Catch ex As Exception
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' True only when both local and remote product IDs exist and both report high resolution.
    ''' </summary>
    Private ReadOnly Property HighResolutionSupported() As Boolean
        Get
            Try

                If Not Link.LocalProductId Is Nothing AndAlso Not Link.RemoteProductId Is Nothing Then
                    If Link.LocalProductId.IsHighResolution AndAlso Link.RemoteProductId.IsHighResolution Then
                        Return True

                    End If
                End If

            Catch ex As Exception
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
            Return False
        End Get
    End Property
    ''' <summary>
    ''' LocalProductId is used without a Nothing check; if it is Nothing, the access throws and the
    ''' Catch returns False. Otherwise the result is True only for a supported, LOCKED local site.
    ''' </summary>
    Private Function IsLinkLockActive() As Boolean
        Try

            If Link.LocalProductId.LinkLockSupported Then
                If Not Link.LocalSiteReflector Is Nothing Then
                    If Link.LocalSiteReflector.LinkLock = eLinkLock.LOCKED Then
                        Return True
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
#End Region

End Class
