' Connects the business-logic link layer to the MDI main form. RunMainForm starts the form,
' resolves services from the Caliburn.Micro IoC container, subscribes to monitor-update,
' state-transition and unsupported-release events, and then starts the device work. It subscribes
' on DeviceManager for GSS and on LinkManager for other link types. Each event handler first
' re-posts itself onto the form's UI thread with BeginInvoke, then refreshes status bar panels,
' menus, site status and trap lines. Shared state is a snapshot of the last shown link details and
' one-shot flags that are re-armed by events and cleared once their check has run. ClearMonitor
' removes the handlers and disconnects the link. Option Compare Text makes the VB = and <> string
' operators in this file case-insensitive; String.Equals calls are not affected.
Option Compare Text

#Region " Imports "

Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS.BLConsts
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxBusinessLogic.CBasicDataObj
Imports WmuxBusinessLogic.CMonitorDataObj
Imports BraveRo.Interfaces
Imports WmuxBusinessLogic.CTDMBackupState
Imports WmuxBusinessLogic.CRingDataObj
Imports WmuxCommonCS.GlobalResource
Imports BraveRo
Imports Caliburn.Micro

#End Region

Public Class CUIManager
    Implements IDisposable, WmuxDALIntefaces.IUIManager

#Region " Class Attributes "

    ''' <summary>
    ''' Concrete main form that every handler drives. It is assigned through the MainForm property
    ''' and set to Nothing by Dispose, which is why most handlers test it for Nothing first.
    ''' </summary>
    Dim m_MainForm As frmMDI

    ''' <summary> Stores the Former Link Details
    ''' Used in order to avoid repeating the status and menu updates in frmMDI
    ''' when we try to update the Link Details, but not all the Link Details has been changed
    ''' </summary>
    Dim m_FormerLinkDetails As New LinkDetails

    ''' <summary>
    ''' One-shot flag for the local-versus-remote IP check. It is armed at startup and on connection
    ''' loss, and cleared by CheckLocalVsRemoteIP once both IP objects are present.
    ''' </summary>
    Private m_ipDetectionNeeded As Boolean = False
    ''' <summary>
    ''' One-shot flag for the IDU detection mode comparison. It is armed by
    ''' EIDVersionMismatchChanged and cleared by CheckLocalVsRemoteIDUDetectionMode once its
    ''' preconditions hold.
    ''' </summary>
    Private m_detectionIDUNeeded As Boolean = False
    ''' <summary>
    ''' Set on the form's first run and passed to UpdateLimitedStateMessage on link-off, product-ID
    ''' and agent-version events.
    ''' </summary>
    Private m_isLimitedPopupNeeded As Boolean = False


    ''' <summary>
    ''' Trap list of the main form. Limited-state, identical-IP, IDU-mismatch and
    ''' unsupported-release messages are written to it as error lines.
    ''' </summary>
    Private m_ctlTrapsViewer As ICtlTrapsViewer
    Private m_dataAccess As IDataAccess
    Private m_settings As IRuntimeSettings


#End Region

#Region "Main form"

    ''' <summary>
    ''' Startup sequence. The order matters: the trap viewer must be assigned before handlers that
    ''' write to it are subscribed. Handlers must also be attached before StartWork, so that no
    ''' event raised while the link starts is lost.
    ''' </summary>
    Public Sub RunMainForm(ByVal firstTime As Boolean) Implements WmuxDALIntefaces.IUIManager.RunMainForm

        Try
            ' The form's own FirstTime flag decides the dummy-form step. It is set to False only
            ' at the end of a successful run.
            If m_MainForm.FirstTime Then
                ' if first time, show dummy form first, this solves the application size first time problems
                Dim frm As Form = New frmDummy
                ' The dummy form is owned by the main form and is closed straight away.
                frm.Show(m_MainForm)
                frm.Close()

                m_isLimitedPopupNeeded = True

            End If

            ' if not first, normal start
            m_MainForm.Start(False)
            ' These services are resolved only after Start has run on the form.
            m_settings = IoC.Get(Of IRuntimeSettings)()
            m_dataAccess = IoC.Get(Of IDataAccess)()

            ' Assign Control to m_ctlTrapsViewer
            m_ctlTrapsViewer = m_MainForm.TrapViewer

            ' Add Basic Events from the Link Manager
            AddBasicEvents()

            ' Update the Expander Control (different in GSS and SDM/SRM
            UpdateExpanderControl()

            ' Set before the link starts: the first update check (on the product ID) can answer
            ' while WaitProcessStart still waits.
            CWebUpdates.IsStartUp = True

            ' Start Link
            WmuxBusinessLogic.Link.DeviceManager.StartWork()

            ' Set WaitProcessStart of mdiClass
            m_MainForm.WaitProcessStart()

            ' Arms the IP comparison so that the first monitor update carrying both sites' IP
            ' parameters performs it.
            m_ipDetectionNeeded = True


            ' Sets FirstTime to False
            m_MainForm.FirstTime = False

        Catch ex As Exception
            ' Any failure is logged and swallowed. If it happens before the last step, FirstTime
            ' stays True, so a later call repeats the first-time path.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Chooses the event source by LinkType. GSS uses DeviceManager with the GSS handlers. Every
    ''' other type uses LinkManager with the SDM/SRM handlers and also the form's frequency manager
    ''' events. OnUnsupportedReleaseDetected is shared by both paths.
    ''' </summary>
    Private Sub AddBasicEvents()
        Try
            If LinkType = eProjectType.GSS Then
                If DeviceManager Is Nothing Then Return
                AddHandler DeviceManager.DeviceMonitorDataUpdated, AddressOf UpdateDeviceMonitorDetailsGSS
                AddHandler DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
                AddHandler DeviceManager.UnsupportedReleaseDetected, AddressOf OnUnsupportedReleaseDetected

            Else
                If LinkManager Is Nothing Then Return
                AddHandler LinkManager.DeviceMonitorDataUpdated, AddressOf UpdateDeviceMonitorDetails
                AddHandler LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
                AddHandler LinkManager.UnsupportedReleaseDetected, AddressOf OnUnsupportedReleaseDetected
                ' m_mainForm is the same field as m_MainForm, because VB identifiers are
                ' case-insensitive.
                m_mainForm.AddfrequencyManagerEvents()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the handler re-post itself to the UI thread with the original sender and arguments.
    ''' </summary>
    Private Delegate Sub UpdateDeviceMonitorDetailsDelegate(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)
    ''' <summary>
    ''' Monitor-update handler for LinkManager. It refreshes the TDM backup and ring panels, the
    ''' lock indication and site details. It runs the heavier status and menu refresh only when key
    ''' link details changed, then stores the new snapshot and runs the one-shot coherency checks.
    ''' </summary>
    Private Sub UpdateDeviceMonitorDetails(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)
        Try
            If m_MainForm Is Nothing Then Return
            ' BeginInvoke is asynchronous: the worker thread returns at once, and this same method
            ' runs again on the UI thread, where InvokeRequired is False.
            If m_MainForm.InvokeRequired Then
                m_MainForm.BeginInvoke(New UpdateDeviceMonitorDetailsDelegate(AddressOf UpdateDeviceMonitorDetails), sender, e)
                Exit Sub
            End If

            If LinkManager Is Nothing Then Return

            ' Both calls write status bar panel 4, and the ring call runs second. If both sites
            ' support the ring, it overwrites the TDM backup text: it shows the ring icon for RPL
            ' or NonRPL mode and clears the panel for any other mode. If the ring is unsupported
            ' it exits, and the TDM text stays.
            TDMBackupStateUpdated()
            RingRPLStateUpdated()

            m_MainForm.UpdateLinkLockIndication()
            m_MainForm.UpdateSitesDetails()

#Region "Check if basic link details was changed"

            ' Check if LinkStatus or Trunks or Freq was changed before and update the status if yes
            If Not m_FormerLinkDetails.LinkStatus = BasicDataObj.Details.LinkStatus OrElse _
                        Not m_FormerLinkDetails.Trunks = BasicDataObj.Details.Trunks OrElse _
                        Not m_FormerLinkDetails.Freq = BasicDataObj.Details.Freq Then

                m_MainForm.Monitor.UpdateStatus()
                m_MainForm.UpdateSitesStatus(BasicDataObj.LinkStatus)
                m_MainForm.UpdateMenu(BasicDataObj.LinkStatus)
            End If

            ' Update Link Details
            m_MainForm.UpdateLinkDetails(BasicDataObj.Details)

            'Clone BasicDataObj.Details to m_FormerLinkDetails
            If Not BasicDataObj.Details.CompareTo(m_FormerLinkDetails) Then BasicDataObj.Details.CopyTo(m_FormerLinkDetails)

#End Region

            ' Runs after the details refresh, so both checks read the site reflectors as updated
            ' by this monitor cycle.
            CheckLocalVsRemoteIP()

            CheckLocalVsRemoteIDUDetectionMode()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Monitor-update handler for DeviceManager. It only refreshes site details and keeps no
    ''' snapshot, TDM or ring state.
    ''' </summary>
    Private Sub UpdateDeviceMonitorDetailsGSS(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)
        Try
            If m_MainForm Is Nothing Then Return
            If m_MainForm.InvokeRequired Then
                m_MainForm.BeginInvoke(New UpdateDeviceMonitorDetailsDelegate(AddressOf UpdateDeviceMonitorDetailsGSS), sender, e)
                Exit Sub
            End If

            If DeviceManager Is Nothing Then Return

            m_MainForm.UpdateSitesDetails()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Delegate Sub TransitionCompletedDelegate(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
    ''' <summary>
    ''' Maps each link state machine event to form updates. Event IDs not listed are ignored.
    ''' </summary>
    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
        If m_MainForm Is Nothing Then Return
        If m_MainForm.InvokeRequired Then
            m_MainForm.BeginInvoke(New TransitionCompletedDelegate(AddressOf TransitionCompleted), sender, e)
            Exit Sub
        End If
        ' Read before the Try block so that the Catch block can still tell whether a
        ' connection-off event failed.
        Dim linkMngEventID As CBLStateMachine.EventID = e.eventID
        Try
            Select Case linkMngEventID
                ' On link off, the sites show Connecting rather than a failed state, and any
                ' progress bar is closed.
                Case CBLStateMachine.EventID.EIDLinkOff

                    m_MainForm.HandleActiveAlarms()

                    Call m_MainForm.UpdateLimitedStateMessage(e.Community, m_isLimitedPopupNeeded)

                    m_MainForm.HandleConnectionChange(False)

                    m_MainForm.Monitor.UpdateStatus()
                    m_MainForm.UpdateSitesStatus(eLinkStatus.Connecting)

                    UpdateTDMBackupStatusBar()

                    CheckProduct()

                    m_MainForm.CloseProgressBar()

                    GlobalMethods.Log("*************   CUIManager : The State changed to Link Off", False)

                Case CBLStateMachine.EventID.EIDLinkOn

                    m_MainForm.HandleActiveAlarms()

                    m_MainForm.HandleConnectionChange(True)

                    m_MainForm.Monitor.UpdateStatus()
                    m_MainForm.UpdateSitesStatus(eLinkStatus.LinkOn)

                    UpdateTDMBackupStatusBar()

                    CheckProduct()

                    GlobalMethods.Log("*************   CUIManager : The State changed to Link On", False)

                ' Connection lost. ClearMonitor removes this class's handlers and disconnects the
                ' link, so no further monitor updates arrive here until the handlers are added
                ' again.
                Case CBLStateMachine.EventID.EIDConnectionOff

                    m_MainForm.HandleConnectionChange(False)

                    m_MainForm.UpdateMenu(-1)
                    m_MainForm.LocalFailed()

                    ' Resets the snapshot so the first update after reconnecting runs the full
                    ' status and menu refresh.
                    m_FormerLinkDetails.Clear()

                    ClearMonitor()

                    ' Restart Core Parameters Detection
                    m_ipDetectionNeeded = True

                    GlobalMethods.Log("*************   CUIManager : The State changed toConnection Off", False)

                ' The details mismatch check applies only to SDM and SRM, and only while
                ' LinkManager reports the link as available. The same guard recurs in later cases.
                Case CBLStateMachine.EventID.EIDTDMOn

                    m_MainForm.UpdatedTDMMenu()

                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.HandleDetailsMismatch()
                        End If
                    End If

                    m_MainForm.CloseProgressBar()

                    GlobalMethods.Log("*************   CUIManager : The State changed to TDM On (Link On)", False)

                ' Arms the IDU detection comparison, which runs on the next monitor update once
                ' both sites report a detection mode.
                Case CBLStateMachine.EventID.EIDVersionMismatchChanged
                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.UpdateMenu(BasicDataObj.LinkStatus)

                        End If
                    End If
                    m_MainForm.Monitor.UpdateStatus()

                    ' The IDU check flag is set here, after the menu and status refresh; the check
                    ' itself runs in UpdateDeviceMonitorDetails.
                    m_detectionIDUNeeded = True

                    GlobalMethods.Log("*************   CUIManager : The State changed to Version Mismatch Changed", False)


                ' ReadIniFile must run before CheckProduct, because CheckProduct reads the family
                ' names that ReadINI loads into LocalProductId.
                Case CBLStateMachine.EventID.EIDProductIDChanged
                    ReadIniFile(e.Community)
                    CheckProduct()
                    Call m_MainForm.UpdateLimitedStateMessage(e.Community, m_isLimitedPopupNeeded)
                    AddLimitedStateTrap(e.Community)

                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.HandleDetailsMismatch()
                        End If
                    End If

                    m_MainForm.UpdateSitesStatus(BasicDataObj.LinkStatus)
                    UpdateReadOnlyMode()

                    GlobalMethods.Log("*************   CUIManager : The State changed to Product Id Changed", False)

                ' Only the limited-state message and trap are refreshed; menus and status are left
                ' unchanged.
                Case CBLStateMachine.EventID.EIDAgentVersionChanged
                    Call m_MainForm.UpdateLimitedStateMessage(e.Community, m_isLimitedPopupNeeded)
                    AddLimitedStateTrap(e.Community)

                    GlobalMethods.Log("*************   CUIManager : The State changed to Agent Version Changed", False)

                Case CBLStateMachine.EventID.EIDEthernetOn

                    m_MainForm.CloseProgressBar()

                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.HandleDetailsMismatch()
                        End If
                    End If

                    GlobalMethods.Log("*************   CUIManager : The State changed to Ethernet On", False)

                ' Install mode gets the same connection, status, TDM panel and product refresh as
                ' link on, but the sites show InstallOn.
                Case CBLStateMachine.EventID.EIDInstallOn

                    m_MainForm.HandleConnectionChange(True)

                    m_MainForm.Monitor.UpdateStatus()
                    m_MainForm.UpdateSitesStatus(eLinkStatus.InstallOn)

                    UpdateTDMBackupStatusBar()

                    CheckProduct()

                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.HandleDetailsMismatch()
                        End If
                    End If


                    GlobalMethods.Log("*************   CUIManager : The State changed to Install On", False)
                Case CBLStateMachine.EventID.EIDNoServices
                    m_MainForm.CloseProgressBar()

                    GlobalMethods.Log("*************   CUIManager : The State changed to No Services", False)

                ' This event is only logged.
                Case CBLStateMachine.EventID.EIDOperationModeChanged

                    GlobalMethods.Log("*************   CUIManager : The State changed to Operation Mode Changed", False)

                Case CBLStateMachine.EventID.EIDTDMChanged
                    If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                        If LinkManager.LinkAvailable Then
                            m_MainForm.HandleDetailsMismatch()
                        End If
                    End If
                    GlobalMethods.Log("*************   CUIManager : The State changed to TDM Changed", False)

                Case CBLStateMachine.EventID.EIDRemoteNotResponding
                    GlobalMethods.Log("*************   CUIManager : The State changed to RemoteNotResponding", False)

                    m_MainForm.HandleRemoteNotResponding()
                ' When the remote responds again, the site status and menu are rebuilt from the
                ' current BasicDataObj.LinkStatus.
                Case CBLStateMachine.EventID.EIDRemoteWakedUp
                    GlobalMethods.Log("*************   CUIManager : The State changed to EIDRemoteWakedUp", False)

                    m_MainForm.UpdateSitesStatus(BasicDataObj.LinkStatus)
                    m_MainForm.UpdateMenu(BasicDataObj.LinkStatus)


                Case CBLStateMachine.EventID.EIDReadOnlyStateChanged
                    GlobalMethods.Log("*************   CUIManager : ReadOnlyStateChanged", False)
                    UpdateReadOnlyMode()
            End Select
        Catch ex As Exception

            ' If a connection-off update fails partway, the disconnect cleanup is still completed
            ' here. This may call ClearMonitor a second time; RemoveHandler for a handler that is
            ' no longer attached does not throw.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            If linkMngEventID = CBLStateMachine.EventID.EIDConnectionOff Then
                ClearMonitor()
                m_MainForm.UpdateMenu(-1)
                ' Restart Core Parameters Detection
                m_ipDetectionNeeded = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Transition handler for the GSS state machine, marshalled to the UI thread the same way as
    ''' TransitionCompleted.
    ''' </summary>
    Private Sub TransitionCompletedGSS(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
        If m_MainForm Is Nothing Then Return
        If m_MainForm.InvokeRequired Then
            m_MainForm.BeginInvoke(New TransitionCompletedDelegate(AddressOf TransitionCompletedGSS), sender, e)
            Exit Sub
        End If

        ' The same event args carry GSS event IDs, read here as CGSSStateMachine.EventID.
        Dim deviceManagerEventID As CGSSStateMachine.EventID = e.eventID

        Try
            Select Case deviceManagerEventID

                ' The INI data is loaded before CheckProduct so that panel 3 shows the current
                ' family name.
                Case CGSSStateMachine.EventID.ConnectionOn
                    ReadIniFileGSS()
                    CheckProduct()

                    m_MainForm.HandleActiveAlarms()

                    m_MainForm.HandleConnectionChange(True)

                    m_mainForm.UpdateSitesStatus(eLinkStatus.LinkOn)

                    CheckProduct()

                    m_MainForm.CloseProgressBar()
                    m_MainForm.UpdateMenuGSS(BasicDataObj.LinkStatus)
                    GlobalMethods.Log("*************   CUIManager : The State changed to Link On", False)

                ' Connection lost on GSS. The menu is reset, handlers are removed and the link is
                ' disconnected through ClearMonitor, and the IP check is re-armed.
                Case CGSSStateMachine.EventID.ConnectionOff
                    m_MainForm.HandleConnectionChange(False)
                    m_MainForm.UpdateMenuGSS(-1)
                    m_MainForm.LocalFailed()
                    ClearMonitor()
                    m_MainForm.UpdateMenu(-1)

                    ' Restart Core Parameters Detection
                    m_ipDetectionNeeded = True
                    GlobalMethods.Log("*************   CUIManager : The State changed toConnection Off", False)

                Case CGSSStateMachine.EventID.ReadOnlyStateChanged
                    GlobalMethods.Log("*************   CUIManager : ReadOnlyStateChanged", False)
                    UpdateReadOnlyMode()

                ' Only the GSS menu is rebuilt from the new link status.
                Case CGSSStateMachine.EventID.LinkStatusChanged
                    m_MainForm.UpdateMenuGSS(BasicDataObj.LinkStatus)
                    GlobalMethods.Log("*************   CUIManager : Link status changed event", False)
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            If deviceManagerEventID = CGSSStateMachine.EventID.ConnectionOff Then
                ClearMonitor()
                m_MainForm.UpdateMenu(-1)

                ' Restart Core Parameters Detection
                m_ipDetectionNeeded = True
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the shared product info from the local and remote product IDs, then loads INI data
    ''' into the product ID of the given community. Only the local case also prepares the form's
    ''' URL. It returns False only when an exception was logged.
    ''' </summary>
    Private Function ReadIniFile(ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Try
            Dim isCreateNewFile As Boolean = False
            Dim ErrorsNumbers As eErrorsNumbers
            ' The file name prefix is the first space-separated word of the company info name:
            ' "Foo Bar" gives "Foo". A name with no space is used whole.
            Dim strFileNamePrefix = GlobalConsts.WmuxCompanyInfoName.Split(New Char() {" "c})(0)
            ' The error numbers are logged only when Refresh returns True and reports that a new
            ' file was created.
            If GlobalConsts.m_Info.Refresh(strFileNamePrefix, LocalProductId.ProductId, RemoteProductId.ProductId, isCreateNewFile, ErrorsNumbers) Then
                If isCreateNewFile Then ErrorLogger.addToLog(ErrorsNumbers.ToString(), "m_Info.Refresh failure in UpdateLink Metthod")
            End If
            Select Case p_community
                Case eCommunityType.Local
                    LocalProductId.ReadINI(GlobalConsts.m_Info)
                    m_mainForm.PrepareURL(True)
                Case eCommunityType.Remote
                    RemoteProductId.ReadINI(GlobalConsts.m_Info)
            End Select

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' GSS variant of ReadIniFile. It has no remote product, so an empty remote ID is passed and
    ''' only the local product is loaded.
    ''' </summary>
    Private Function ReadIniFileGSS() As Boolean
        Try

            Dim isCreateNewFile As Boolean = False
            Dim ErrorsNumbers As eErrorsNumbers
            Dim strFileNamePrefix = GlobalConsts.WmuxCompanyInfoName.Split(New Char() {" "c})(0)
            If GlobalConsts.m_Info.Refresh(strFileNamePrefix, LocalProductId.ProductId, "", isCreateNewFile, ErrorsNumbers) Then
                If isCreateNewFile Then ErrorLogger.addToLog(ErrorsNumbers.ToString(), "m_Info.Refresh failure in UpdateLink Metthod")
            End If

            LocalProductId.ReadINI(GlobalConsts.m_Info)

            m_mainForm.PrepareURL(True)

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears panel 4 when TDM backup is supported and there is no active service, or the active
    ''' ServiceIndex is -1 or 0. An index above 0 leaves the panel for TDMBackupStateUpdated to
    ''' fill. When TDM backup is unsupported, nothing is done.
    ''' </summary>
    Private Sub UpdateTDMBackupStatusBar()
        Try
            If TDMBackupSupported Then
                If Not MasterSiteReflector Is Nothing AndAlso Not MasterSiteReflector.ActiveService Is Nothing Then
                    Dim activeServiceIndex As Integer = MasterSiteReflector.ActiveService.ServiceIndex
                    If activeServiceIndex = -1 OrElse activeServiceIndex = 0 Then
                        m_MainForm.UpdateStatusBarPanels(4, String.Empty, String.Empty, Nothing)
                    End If
                Else
                    m_MainForm.UpdateStatusBarPanels(4, String.Empty, String.Empty, Nothing)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets status bar panel 3 to a product family name. Checks run in order: Access product, VS
    ''' access product, then the family name for the current LinkType. The first non-empty name
    ''' wins; otherwise the panel is cleared. For example, an Access product with an empty Access
    ''' name on SDM falls through and shows the WL1000 name if it is set.
    ''' </summary>
    Private Sub CheckProduct()
        Try
            If Not LocalProductId Is Nothing Then
                If LocalProductId.IsAccessProduct AndAlso Not String.IsNullOrEmpty(LocalProductId.FamilyNames.Access) Then

                    m_MainForm.UpdateStatusBarPanels(3, LocalProductId.FamilyNames.Access, LocalProductId.FamilyNames.Access, Nothing)
                ElseIf LocalProductId.IsVSAccessProduct AndAlso Not String.IsNullOrEmpty(LocalProductId.FamilyNames.VsAccess) Then

                    m_MainForm.UpdateStatusBarPanels(3, LocalProductId.FamilyNames.VsAccess, LocalProductId.FamilyNames.VsAccess, Nothing)
                ElseIf LinkType = eProjectType.SDM AndAlso Not String.IsNullOrEmpty(LocalProductId.FamilyNames.WL1000) Then

                    m_MainForm.UpdateStatusBarPanels(3, LocalProductId.FamilyNames.WL1000, LocalProductId.FamilyNames.WL1000, Nothing)

                ElseIf LinkType = eProjectType.SRM AndAlso Not String.IsNullOrEmpty(LocalProductId.FamilyNames.EVNELIA2000) Then

                    m_MainForm.UpdateStatusBarPanels(3, LocalProductId.FamilyNames.EVNELIA2000, LocalProductId.FamilyNames.EVNELIA2000, Nothing)

                ElseIf LinkType = eProjectType.GSS AndAlso Not String.IsNullOrEmpty(LocalProductId.FamilyNames.GSS) Then

                    m_MainForm.UpdateStatusBarPanels(3, LocalProductId.FamilyNames.GSS, LocalProductId.FamilyNames.GSS, Nothing)

                Else
                    m_MainForm.UpdateStatusBarPanels(3, String.Empty, String.Empty, Nothing)
                End If
            Else
                m_MainForm.UpdateStatusBarPanels(3, String.Empty, String.Empty, Nothing)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Adds limited-state trap lines only when LimitedStatesManager reports eLimited. The {Local}
    ''' or {Remote} placeholder is replaced with the site name. The message is split at its first
    ''' semicolon into two lines, so "A;B;C" yields "A" and "B;C". Nothing is added when the message
    ''' or the site name is empty.
    ''' </summary>
    Private Sub AddLimitedStateTrap(ByVal l_community As eCommunityType)
        Try
            Dim trapMessage As String = ""
            If LimitedStatesManager Is Nothing Then Exit Sub

            If LimitedStatesManager.CheckLimitedState = CLimitedStatesManager.eApplicationStates.eLimited Then
                Select Case l_community
                    Case eCommunityType.Local
                        trapMessage = LimitedStatesManager.GetLimitedStateMessage(CLimitedStatesManager.eActions.eOpenApplication, eSites.LocalSite)
                        If Not trapMessage.Equals("") AndAlso Not LocalSiteReflector.Name.Equals("") Then
                            trapMessage = trapMessage.Replace("{Local}", LocalSiteReflector.Name)
                            Dim ilocation As Integer = trapMessage.IndexOf(";")
                            If ilocation <> -1 Then
                                m_ctlTrapsViewer.AddLine(trapMessage.Substring(0, ilocation), eTrapType.TrapErr)
                                m_ctlTrapsViewer.AddLine(trapMessage.Substring(ilocation + 1), eTrapType.TrapErr)
                            Else
                                m_ctlTrapsViewer.AddLine(trapMessage, eTrapType.TrapErr)
                            End If
                        End If

                    Case eCommunityType.Remote
                        trapMessage = LimitedStatesManager.GetLimitedStateMessage(CLimitedStatesManager.eActions.eOpenApplication, eSites.RemoteSite)
                        If Not trapMessage.Equals("") AndAlso Not RemoteSiteReflector.Name.Equals("") Then
                            trapMessage = trapMessage.Replace("{Remote}", RemoteSiteReflector.Name)
                            Dim ilocation As Integer = trapMessage.IndexOf(";")
                            If ilocation <> -1 Then
                                m_ctlTrapsViewer.AddLine(trapMessage.Substring(0, ilocation), eTrapType.TrapErr)
                                m_ctlTrapsViewer.AddLine(trapMessage.Substring(ilocation + 1), eTrapType.TrapErr)
                            Else
                                m_ctlTrapsViewer.AddLine(trapMessage, eTrapType.TrapErr)
                            End If

                        End If
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region "TDM Backup section"

    ''' <summary>
    ''' True only when all of these hold: the agents' common features include TDMBackup, the local
    ''' monitor has a TDM backup state, and both sites have an IDU of type AccessIDU. Any exception,
    ''' such as a missing remote product, yields False.
    ''' </summary>
    Private ReadOnly Property TDMBackupSupported() As Boolean

        Get
            Dim commonSupportedFeatures As CProductID.Features
            Try
                ' AndAlso short-circuits, so commonSupportedFeatures is read only after
                ' CommonSupportedFeatures has returned True.
                If LocalProductId.CommonSupportedFeatures(LocalProductId.AgentVersion, _
                                                          RemoteProductId.AgentVersion, _
                                                          commonSupportedFeatures) AndAlso _
                                                          commonSupportedFeatures.TDMBackup AndAlso _
                                                          Not LocalMonitor Is Nothing AndAlso _
                                                          Not LocalMonitor.TDMBackupState(1) Is Nothing AndAlso _
                                                          Not LocalSiteReflector.IDUObj Is Nothing AndAlso _
                                                          LocalSiteReflector.IDUObj.Type = eIDUType.AccessIDU AndAlso _
                                                          Not RemoteSiteReflector.IDUObj Is Nothing AndAlso _
                                                          RemoteSiteReflector.IDUObj.Type = eIDUType.AccessIDU Then

                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' When TDM backup is supported and the active service index is above 0, panel 4 shows the
    ''' local TDM backup mode. Backup-link modes get the enabled icon, main-link modes the disabled
    ''' icon, and any other mode clears the panel.
    ''' </summary>
    Private Sub TDMBackupStateUpdated()
        Dim TDMBackupState As CTDMBackupState

        Try
            If TDMBackupSupported Then
                If Not MasterSiteReflector Is Nothing AndAlso Not MasterSiteReflector.ActiveService Is Nothing AndAlso MasterSiteReflector.ActiveService.ServiceIndex > 0 Then
                    TDMBackupState = LocalMonitor.TDMBackupState(eSites.LocalSite)
                    Select Case TDMBackupState.TDMBackupMode
                        Case eTDMBackupModes.eUseAirLinkAsBackupLink, eTDMBackupModes.eUseExternalLinkAsBackupLink
                            m_MainForm.UpdateStatusBarPanels(4, TDMBackupState.TDMBackupModeDisplayValue, TDMBackupState.TDMBackupModeTooltip, m_MainForm.icoTDMBackupEnabled)
                        Case eTDMBackupModes.eUseExternalLinkAsMainLink, eTDMBackupModes.eUseAirLinkAsMainLink
                            m_MainForm.UpdateStatusBarPanels(4, TDMBackupState.TDMBackupModeDisplayValue, TDMBackupState.TDMBackupModeTooltip, m_MainForm.icoTDMBackupDisabled)
                        Case Else
                            m_MainForm.UpdateStatusBarPanels(4, String.Empty, String.Empty, Nothing)
                    End Select
                Else
                    m_MainForm.UpdateStatusBarPanels(4, String.Empty, String.Empty, Nothing)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Shows the ring icon and tooltip in panel 4, with no text, when both master and slave ring
    ''' objects exist and are supported and the master link mode is RPL or NonRPL.
    ''' </summary>
    Private Sub RingRPLStateUpdated()
        Try
            If MasterSiteReflector Is Nothing Then Exit Sub

            If MasterSiteReflector.RingObj Is Nothing OrElse SlaveSiteReflector.RingObj Is Nothing Then Exit Sub

            If Not MasterSiteReflector.RingObj.Supported OrElse Not SlaveSiteReflector.RingObj.Supported Then Exit Sub


            If MasterSiteReflector.RingObj.LinkMode = eRingLinkMode.RPL OrElse MasterSiteReflector.RingObj.LinkMode = eRingLinkMode.NonRPL Then

                m_MainForm.UpdateStatusBarPanels(4, String.Empty, RingIconTooltip, My.Resources.ring16x16)

            Else

                m_MainForm.UpdateStatusBarPanels(4, String.Empty, String.Empty, Nothing)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' QuickInstall is hidden first. SDM and SRM then show link details, and show QuickInstall only
    ''' when the registry setting enables it; GSS gets the GSS details panel.
    ''' </summary>
    Private Sub UpdateExpanderControl()
        m_MainForm.QuickInstall.Visible = False

        If LinkType = eProjectType.SRM OrElse LinkType = eProjectType.SDM Then
            m_MainForm.AddLinkDetails()
            m_MainForm.QuickInstall.Visible = CQuickInstall.IsQuickInstallEnabledViaReg
        End If

        If LinkType = eProjectType.GSS Then
            m_MainForm.AddGSSDetails()
        End If
    End Sub

    Public Sub InitLinkTest()


    End Sub


    ''' <summary>
    ''' Compares the two sites' IP addresses and adds an error trap when they are equal. The flag is
    ''' cleared only once both IP objects exist, so the check keeps retrying on each monitor update
    ''' until both sites have reported.
    ''' </summary>
    Private Sub CheckLocalVsRemoteIP()
        Try
            ' Check p2p coherency
            If m_ipDetectionNeeded AndAlso Not LocalMonitor Is Nothing AndAlso Not RemoteMonitor Is Nothing Then
                ' Verify that we got both local and remote IP
                If Not LocalSiteReflector.IPParamsObj Is Nothing AndAlso Not RemoteSiteReflector.IPParamsObj Is Nothing Then
                    ' Compare local and remote IP
                    If LocalSiteReflector.IPParamsObj.IPAddress.Equals(RemoteSiteReflector.IPParamsObj.IPAddress) Then
                        m_ctlTrapsViewer.AddLine(String.Format(CUIManagerMsg_IdenticalIp, RemoteSiteReflector.Name, LocalSiteReflector.Name), eTrapType.TrapErr)
                    End If
                    ' Disable check
                    m_ipDetectionNeeded = False
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Compares the IDU detection modes only when the link is available, both modes are above
    ''' NoDetection and the remote name is non-empty. The flag stays set until those conditions
    ''' hold, so an early update does not consume the check.
    ''' </summary>
    Private Sub CheckLocalVsRemoteIDUDetectionMode()
        Try
            If LinkManager.LinkAvailable AndAlso LocalSiteReflector.IDUDetectionMode > eIDUDetectionMode.NoDetection AndAlso RemoteSiteReflector.IDUDetectionMode > eIDUDetectionMode.NoDetection AndAlso Not RemoteSiteReflector.Name.Equals(String.Empty) Then
                If m_detectionIDUNeeded Then
                    If LocalSiteReflector.IDUDetectionMode <> RemoteSiteReflector.IDUDetectionMode Then
                        m_ctlTrapsViewer.AddLine(String.Format(CUIManagerMsg_DifferentIduDetection, RemoteSiteReflector.Name, LocalSiteReflector.Name), eTrapType.TrapErr)
                    End If
                    'Disable check
                    m_detectionIDUNeeded = False
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub HandleConnectionTypeChange()
        Try
            Dim connectionTypeCaption As String = m_mainForm.getConnectionCaption

            If Not connectionTypeCaption.Equals(String.Empty) Then
                m_mainForm.UpdateMdiPreferences(connectionTypeCaption)
            Else
                Dim localTcpcaption As String
                If LocalSiteReflector.IPParamsObj.IPAddress = "255.255.255.255" Then
                    localTcpcaption = LOCAL_PREFERENCES
                Else
                    localTcpcaption = NETWORK_PREFERENCES
                End If
                m_MainForm.UpdateMdiPreferences(localTcpcaption)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Delegate Sub UnsupportedReleaseDelegate(ByVal sender As Object, ByVal e As UnsupportedReleaseEventArgs)
    ''' <summary>
    ''' Shared by both link types. The local message is used as is, while the remote one is
    ''' formatted with the remote panel's text. The menu is then reset and ClearMonitor drops the
    ''' handlers and disconnects the link.
    ''' </summary>
    Private Sub OnUnsupportedReleaseDetected(ByVal sender As Object, ByVal e As UnsupportedReleaseEventArgs)
        Try
            If m_MainForm.InvokeRequired Then
                m_MainForm.BeginInvoke(New UnsupportedReleaseDelegate(AddressOf OnUnsupportedReleaseDetected), sender, e)
                Exit Sub
            End If

            If e.CommunityType = eCommunityType.Local Then
                m_ctlTrapsViewer.AddLine(CUIManagerMsg_UnsupportedODU, eTrapType.TrapErr)
            Else
                m_ctlTrapsViewer.AddLine(String.Format(CUIManagerMsg_UnsupportedODU, m_MainForm.xpRTRemote.Text), eTrapType.TrapErr)
            End If
            m_MainForm.UpdateMenu(-1)
            ClearMonitor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enters read-only mode if the local device is read-only, or if a remote device exists and is
    ''' read-only. Otherwise read-only mode is cleared, but only when BLCLAdapter.TempReadOnly is
    ''' set.
    ''' </summary>
    Private Sub UpdateReadOnlyMode()
        If LocalDeviceReflector.ReadOnly OrElse (Not RemoteDeviceReflector Is Nothing AndAlso RemoteDeviceReflector.ReadOnly) Then
            m_MainForm.HandleReadOnlyState()
        Else
            If BLCLAdapter.TempReadOnly Then
                m_MainForm.ClearReadOnlyState()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handlers are removed before DisconnectLink, so events raised while disconnecting do not
    ''' reach this class. Only the handlers for the current link type are removed, and each removal
    ''' is skipped when its manager is Nothing.
    ''' </summary>
    Public Sub ClearMonitor() Implements WmuxDALIntefaces.IUIManager.ClearMonitor

        Try

            If LinkType = eProjectType.GSS Then
                ' On disconnect - Remove handlers from base links
                If Not DeviceManager Is Nothing Then
                    RemoveHandler DeviceManager.DeviceMonitorDataUpdated, AddressOf UpdateDeviceMonitorDetailsGSS
                    RemoveHandler DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
                    RemoveHandler DeviceManager.UnsupportedReleaseDetected, AddressOf OnUnsupportedReleaseDetected
                End If
            End If

            If LinkType = eProjectType.SDM OrElse LinkType = eProjectType.SRM Then
                If Not LinkManager Is Nothing Then
                    RemoveHandler LinkManager.DeviceMonitorDataUpdated, AddressOf UpdateDeviceMonitorDetails
                    RemoveHandler LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
                    RemoveHandler LinkManager.UnsupportedReleaseDetected, AddressOf OnUnsupportedReleaseDetected
                    m_mainForm.RemovefrequencyManagerEvents()
                End If
            End If

            WmuxBusinessLogic.Link.DisconnectLink()

            If Not m_MainForm Is Nothing Then
                ' The monitor status is refreshed after the disconnect so that it reflects the
                ' closed link.
                m_MainForm.Monitor.UpdateStatus()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region " IDisposable Support "
    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub Dispose() Implements IDisposable.Dispose, WmuxDALIntefaces.IUIManager.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposing only drops the main form reference. disposedValue is set on every call, so
        ' later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                m_MainForm = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
#End Region

#Region "IUIManager implementation"

    ''' <summary>
    ''' The setter assigns an IfrmMDI to a frmMDI field, so a value that is not a frmMDI throws
    ''' InvalidCastException. RunMainForm dereferences this field at once, so it must be set before
    ''' that call.
    ''' </summary>
    Public Property MainForm() As IfrmMDI Implements WmuxDALIntefaces.IUIManager.MainForm
        Get
            Return m_MainForm
        End Get

        Set(ByVal value As IfrmMDI)
            m_MainForm = value
        End Set
    End Property

#End Region

End Class
