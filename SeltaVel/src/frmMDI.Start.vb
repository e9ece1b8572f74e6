' Written for the build: the frmMDI members that CUIManager and frmMDI's own files call, or that
' IfrmMDI requires, and that no file of the part held, and the handlers of the events nothing joined (MainToolb.ButtonClick,
' Splitter3.SplitterMoved, mnuAbout, mnuClearCounters, mnuSoftwareUpgrade, m_TmrBroadcast.Tick and
' the wizard's FormClosed). Written from their callers.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxMVCInterfaces
Imports BraveRo
Imports BraveRo.Components.TrapViewer
Imports Caliburn.Micro
Imports DalIF = WmuxDALIntefaces

Partial Public Class frmMDI

    ''' <summary>Broadcast sessions poll this often for the address the unit really has.</summary>
    Private Const BROADCAST_POLL_MS As Integer = 1000
    ''' <summary>Seconds between two rows of the monitor file when no setting names the period.</summary>
    Private Const DEFAULT_MONITOR_PERIOD As Integer = 5

    Private m_started As Boolean

#Region "IfrmMDI"

    ''' <summary>
    ''' Set by the host (004 PelveTroViewModel): gives the software-upgrade manager for the list of
    ''' unit addresses. The Software Upgrade menu item calls it.
    ''' </summary>
    Public Property OnSwuButtonPressed As Func(Of List(Of String), DalIF.ISwuManager) Implements DalIF.IfrmMDI.OnSwuButtonPressed
        Get
            Return _OnSwuButtonPressed
        End Get
        Set(value As Func(Of List(Of String), DalIF.ISwuManager))
            _OnSwuButtonPressed = value
        End Set
    End Property

#End Region

#Region "Start"

    ''' <summary>The live link panel (ctlMonitor) as the monitor interface.</summary>
    Public ReadOnly Property Monitor As IMonitor
        Get
            Return ctlMonitor
        End Get
    End Property

    ''' <summary>
    ''' Text of an empty status-bar panel: blanks, so the panel keeps a visible width.
    ''' </summary>
    Private ReadOnly Property completeEmptySpace As String
        Get
            Return New String(" "c, 10)
        End Get
    End Property

    ''' <summary>
    ''' Starts the main screen on the link that the login opened: the services, the event log and
    ''' its trap catcher, the read-only state, the status bar, the menus and the monitor.
    ''' p_quickLaunch keeps the screen taking quick-launch requests (WndProc) for another unit.
    ''' </summary>
    Public Sub Start(ByVal p_quickLaunch As Boolean)
        Try
            m_quickLaunchMode = p_quickLaunch
            m_settings = IoC.Get(Of DalIF.IRuntimeSettings)()
            m_dataAccess = IoC.Get(Of DalIF.IDataAccess)()
            m_readOnlyMode = Link.BLCLAdapter IsNot Nothing AndAlso Link.BLCLAdapter.ReadOnlyMode

            ' The event log and the traps it catches.
            If m_ctlTrapsViewer Is Nothing AndAlso Link.BLCLAdapter IsNot Nothing AndAlso m_dataAccess IsNot Nothing AndAlso m_dataAccess.TrapCatcherManager IsNot Nothing Then
                m_ctlTrapsViewer = New ctlTrapsViewer(Link.BLCLAdapter, m_dataAccess.TrapCatcherManager)
                m_ctlTrapsViewer.Dock = DockStyle.Fill
                LoggerPanel.Controls.Add(m_ctlTrapsViewer)
            End If
            ctlMonitor.TrapViewer = m_ctlTrapsViewer

            If m_QuickInstall Is Nothing Then m_QuickInstall = New CQuickInstall()

            If m_dataAccess IsNot Nothing AndAlso m_dataAccess.ProjectDetector IsNot Nothing Then
                RemoveHandler m_dataAccess.ProjectDetector.ReadOnlyModeActivated, AddressOf ReadOnlyModeActivated
                AddHandler m_dataAccess.ProjectDetector.ReadOnlyModeActivated, AddressOf ReadOnlyModeActivated
                RemoveHandler m_dataAccess.ProjectDetector.ReadOnlyModeDeactivated, AddressOf ReadOnlyModeDeactivated
                AddHandler m_dataAccess.ProjectDetector.ReadOnlyModeDeactivated, AddressOf ReadOnlyModeDeactivated
            End If

            ' Status bar: how the program reaches the unit, and which unit.
            Dim caption As String = String.Empty
            If m_dataAccess IsNot Nothing AndAlso m_dataAccess.ProjectDetector IsNot Nothing Then caption = getConnectionCaption()
            UpdateStatusBarPanels(eSbPanels.eConnectionMode, caption, GlobalResource.frmMDIMsg_ConnectionMode, Nothing)
            UpdateStatusBarPanels(eSbPanels.eMode, If(m_readOnlyMode, ReadOnlyCaption, String.Empty), String.Empty, Nothing)
            If Link.BLCLAdapter IsNot Nothing Then
                UpdateStatusBarPanels(eSbPanels.eIp, Link.BLCLAdapter.IpAddress, GlobalResource.frmMDIMsg_ConnectedTo, Nothing)
            End If
            If m_readOnlyMode Then MainTitleChanged(ReadOnlyCaption)

            ' A broadcast session learns the unit's address from the unit.
            If Link.BLCLAdapter IsNot Nothing AndAlso IsBroadcast Then
                If m_TmrBroadcast Is Nothing Then m_TmrBroadcast = New System.Windows.Forms.Timer()
                m_TmrBroadcast.Interval = BROADCAST_POLL_MS
                m_TmrBroadcast.Start()
            End If

            GetWebUpdatesRegistry()
            InitHelpMenu()
            ClearSiteDetails()
            ClearIpDetails()

            ' The monitor file period of the preferences.
            If ctlMonitor.Period <= 0 Then ctlMonitor.Period = DEFAULT_MONITOR_PERIOD

            UpdateMenu(If(Link.BasicDataObj Is Nothing, CType(-1, eLinkStatus), Link.BasicDataObj.LinkStatus))
            Me.Visible = True
            m_started = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The link details and both sites in the left pane (SDM/SRM links).
    ''' </summary>
    Public Sub AddLinkDetails()
        Try
            XPanderList.Controls.Clear()
            XPanderList.Expandos.AddRange(New XPExplorerBar.Expando() {XPDetails, xpRTLocal, xpRTRemote, XpUpdates})
            xpRTRemote.Visible = True
            XPDetails.Visible = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The single site of a GPS sync unit in the left pane.
    ''' </summary>
    Public Sub AddGSSDetails()
        Try
            XPanderList.Controls.Clear()
            XPanderList.Expandos.AddRange(New XPExplorerBar.Expando() {xpRTLocal, XpUpdates})
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Status bar and sites"

    ''' <summary>Writes one status-bar panel: its text, tooltip and icon.</summary>
    Public Sub UpdateStatusBarPanels(ByVal p_index As Integer, ByVal p_text As String, ByVal p_toolTip As String, ByVal p_icon As System.Drawing.Icon)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New Action(Of Integer, String, String, System.Drawing.Icon)(AddressOf UpdateStatusBarPanels), p_index, p_text, p_toolTip, p_icon)
                Return
            End If
            Dim panels As StatusBar.StatusBarPanelCollection = DirectCast(sbMain, StatusBar).Panels
            If p_index < 0 OrElse p_index >= panels.Count Then Return
            Dim panel As StatusBarPanel = panels(p_index)
            panel.Text = If(String.IsNullOrEmpty(p_text), completeEmptySpace, p_text)
            panel.ToolTipText = If(p_toolTip, String.Empty)
            panel.Icon = p_icon
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows both sites' names and addresses (left pane, toolbar buttons and menus).
    ''' </summary>
    Public Sub UpdateSitesDetails()
        Try
            ShowSite(Link.LocalDeviceReflector, xpRTLocal, SiteLocalConfigureBtn, mnuLocalActiveAlarms, mnuResetLocalRT, mnuCfgRtLocal,
                     lblLLocalIpVal, lblLLocalSubVal, lblLLocalTrapVal, GlobalConsts.LOCAL_SITE_NAME)
            If Link.LinkType <> eProjectType.GSS Then
                ShowSite(Link.RemoteDeviceReflector, xpRTRemote, SiteRemoteConfigureBtn, mnuRemoteActiveAlarms, mnuResetRemoteRT, mnuCfgRtLocalRemote,
                         lblRLocalIpVal, lblRLocalSubVal, lblRLocalTrapVal, GlobalConsts.REMOTE_SITE_NAME)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ShowSite(ByVal p_site As CDeviceReflection, ByVal p_pane As XPExplorerBar.Expando, ByVal p_button As ToolBarButton,
                         ByVal p_mnuAlarms As ToolStripItem, ByVal p_mnuReset As ToolStripItem, ByVal p_mnuConfigure As ToolStripItem,
                         ByVal p_lblIp As Label, ByVal p_lblSubnet As Label, ByVal p_lblTrap As Label, ByVal p_defaultName As String)
        Dim name As String = p_defaultName
        If p_site IsNot Nothing AndAlso Not String.IsNullOrEmpty(p_site.Name) Then name = p_site.Name
        If p_pane.Text <> name Then p_pane.Text = name
        p_button.Text = name
        p_button.ToolTipText = name
        p_mnuAlarms.Text = name
        p_mnuReset.Text = name
        p_mnuConfigure.Text = name
        If p_site Is Nothing OrElse p_site.IPParamsObj Is Nothing Then Return
        p_lblIp.Text = If(p_site.IPParamsObj.IPAddress, String.Empty)
        p_lblSubnet.Text = If(p_site.IPParamsObj.SubnetMask, String.Empty)
        p_lblTrap.Text = If(p_site.IPParamsObj.DefaultGateway, String.Empty)
    End Sub

    ''' <summary>
    ''' Shows the link state on both sites and in the link details (status text and colour).
    ''' </summary>
    Public Sub UpdateSitesStatus(ByVal p_status As eLinkStatus)
        Try
            m_currentLinkStatus = p_status
            Dim text As String = LinkStatusText(p_status)
            lblStatus.Text = text
            Dim linkUp As Boolean = Link.LinkManager IsNot Nothing AndAlso Link.LinkManager.LinkAvailable
            lblStatusMsgLocal.Text = String.Empty
            lblStatusMsgRemote.Text = If(linkUp OrElse Link.LinkType = eProjectType.GSS, String.Empty, text)
            xpRTRemote.Enabled = linkUp
            UpdateStatusBarPanels(eSbPanels.eMode, If(m_readOnlyMode, ReadOnlyCaption & " ", String.Empty) & text, text, If(linkUp, icoGreen, icoRed))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Shared Function LinkStatusText(ByVal p_status As eLinkStatus) As String
        If CInt(p_status) = -1 Then Return GlobalResource.LinkWzdMsg_LinkDown
        Return p_status.ToString()
    End Function

    ''' <summary>Fills the link details pane from the link's basic data.</summary>
    Public Sub UpdateLinkDetails(ByVal p_details As CBasicDataObj.LinkDetails)
        Try
            lblXPCaption.Text = If(p_details.LinkName, String.Empty)
            lblDSSIDVal.Text = If(p_details.SSID, String.Empty)
            lblDFrequencyVal.Text = If(p_details.Freq, String.Empty)
            lblDRateVal.Text = If(p_details.CurrentRate, String.Empty)
            lblDServicesVal.Text = If(p_details.Trunks, String.Empty)
            lblStatus.Text = LinkStatusText(p_details.LinkStatus)
            If Link.BasicDataObj IsNot Nothing AndAlso Link.BasicDataObj.CBWObj IsNot Nothing Then
                lblCBWValue.Text = Link.BasicDataObj.CBWObj.AttrValue.ToString()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Names the way the program reaches the unit (status bar panel 0).</summary>
    Public Sub UpdateMdiPreferences(ByVal p_caption As String)
        UpdateStatusBarPanels(eSbPanels.eConnectionMode, p_caption, GlobalResource.frmMDIMsg_ConnectionMode, Nothing)
    End Sub

#End Region

#Region "Menus"

    ''' <summary>
    ''' Enables the menus and toolbar for the link state (-1: no connection) and the read-only
    ''' mode: configuration and installation need a writable session; the remote site needs the
    ''' link to be up.
    ''' </summary>
    Public Sub UpdateMenu(ByVal p_status As eLinkStatus)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New Action(Of eLinkStatus)(AddressOf UpdateMenu), p_status)
                Return
            End If
            Dim connected As Boolean = CInt(p_status) <> -1 AndAlso Link.LocalDeviceReflector IsNot Nothing
            Dim linkUp As Boolean = connected AndAlso Link.LinkManager IsNot Nothing AndAlso Link.LinkManager.LinkAvailable
            Dim writable As Boolean = connected AndAlso Not m_readOnlyMode
            Dim gss As Boolean = Link.LinkType = eProjectType.GSS

            mnuCfgRtLocal.Enabled = connected
            mnuCfgRtLocalRemote.Enabled = linkUp AndAlso Not gss
            SiteLocalConfigureBtn.Enabled = connected
            SiteRemoteConfigureBtn.Enabled = linkUp AndAlso Not gss
            mnuInstall.Enabled = writable AndAlso Not gss
            Install.Enabled = mnuInstall.Enabled
            mnuCfgLink.Enabled = writable AndAlso linkUp AndAlso Not gss
            Configure.Enabled = mnuCfgLink.Enabled
            QuickInstall.Enabled = writable AndAlso Not gss
            If QuickInstall.Enabled Then
                QuickInstall.Text = If(p_status = eLinkStatus.InstallMode, GlobalResource.frmMDITxt_mnuBtnQuickActive, GlobalResource.frmMDITxt_mnuBtnQuickInstall)
            End If

            mnuToolsPM.Enabled = connected
            mnuActiveAlarms.Enabled = connected
            mnuLocalActiveAlarms.Enabled = connected
            mnuRemoteActiveAlarms.Enabled = linkUp AndAlso Not gss
            mnuHistoryEvents.Enabled = connected
            mnuSoftwareUpgrade.Enabled = connected AndAlso Not m_readOnlyMode
            mnuComboConfiguration.Enabled = writable AndAlso Not gss
            mnuSpectrumView.Enabled = connected AndAlso Not gss
            mnuPassword.Enabled = connected
            mnuClearCounters.Enabled = linkUp
            Zero.Enabled = linkUp
            mnuLoopback.Enabled = writable AndAlso linkUp
            mnuEstimateEthernet.Enabled = writable AndAlso linkUp
            mnuReset.Enabled = writable
            mnuResetLocalRT.Enabled = writable
            mnuResetRemoteRT.Enabled = writable AndAlso linkUp AndAlso Not gss
            GetLinkInfoBtn.Enabled = connected
            mnuHelpInfo.Enabled = connected
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The menus of a GPS sync unit: its one site only.</summary>
    Public Sub UpdateMenuGSS(ByVal p_status As eLinkStatus)
        UpdateMenu(p_status)
    End Sub

    ''' <summary>Loopback needs trunks; called when the TDM services are up.</summary>
    Public Sub UpdatedTDMMenu()
        Try
            mnuLoopback.Enabled = Not m_readOnlyMode AndAlso Link.BasicDataObj IsNot Nothing AndAlso Link.BasicDataObj.CurrentTrunksNbr > 0
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Help menu: the help file is offered when it exists.</summary>
    Private Sub InitHelpMenu()
        Try
            mnuAppHelp.Enabled = Not String.IsNullOrEmpty(HelpUtility.HelpPath)
            mnuBudgetCalculator.Enabled = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Link events"

    ''' <summary>
    ''' Asks the unit of the community (local first) for its active-alarm table; TableResponse then
    ''' shows the rescue alarm when one of them is set.
    ''' </summary>
    Public Sub HandleActiveAlarms(Optional ByVal p_community As eCommunityType = eCommunityType.Local)
        Try
            If Link.BLCLAdapter Is Nothing Then Return
            If m_pnlRescue Is Nothing Then InitRescueApplicationPanel()
            RemoveHandler Link.BLCLAdapter.TableAsynchResponse, AddressOf TableResponse
            AddHandler Link.BLCLAdapter.TableAsynchResponse, AddressOf TableResponse
            Dim request As New SSNMPCommunication()
            request.Variables = New List(Of String) From {ATTR_CURR_ALARM_TRAP_ID}
            request.CommunityType = p_community
            request.QueryStage = eQueryStages.GET_ACTIVE_ALARMS
            request.IsAsinc = True
            Link.BLCLAdapter.GetSubTreeAsynch(request)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The connection to the unit came or went: the monitor runs while it is up.
    ''' </summary>
    Public Sub HandleConnectionChange(ByVal p_connected As Boolean)
        Try
            If p_connected Then
                ctlMonitor.StartMonitor()
                UpdateSitesDetails()
            Else
                ctlMonitor.StopMonitor()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The local unit stopped answering: the screen shows the link as down.</summary>
    Public Sub LocalFailed()
        Try
            ctlMonitor.StopMonitor()
            ctlMonitor.Clear()
            lblStatusMsgLocal.Text = GlobalResource.LinkWzdMsg_LinkDown
            UpdateStatusBarPanels(eSbPanels.eMode, GlobalResource.LinkWzdMsg_LinkDown, GlobalResource.LinkWzdMsg_LinkDown, icoGray)
            DFSOff()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The two sites' software does not fully match: the remote site shows the mismatch and the
    ''' event log gets a line.
    ''' </summary>
    Public Sub HandleDetailsMismatch()
        Try
            If Link.RemoteProductId Is Nothing Then Return
            Dim mode As CProductID.eMismatch = Link.RemoteProductId.ForwardsCompatibility
            Dim mismatch As Boolean = mode <> CProductID.eMismatch.eMSMNormal AndAlso mode <> CProductID.eMismatch.eMSMUnknown AndAlso CInt(mode) <> 0
            Dim text As String = If(mismatch, GlobalResource.frmMDIMsg_LinkConfigurationMismatch, String.Empty)
            If lblStatusMsgRemote.Text <> text Then
                lblStatusMsgRemote.Text = text
                If mismatch AndAlso m_ctlTrapsViewer IsNot Nothing Then m_ctlTrapsViewer.AddLine(text, eTrapType.STATUS_TRAP)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The remote unit stopped answering over the link.</summary>
    Public Sub HandleRemoteNotResponding()
        Try
            lblStatusMsgRemote.Text = GlobalResource.LinkWzdMsg_LinkDown
            ctlMonitor.ClearRemote()
            mnuCfgRtLocalRemote.Enabled = False
            SiteRemoteConfigureBtn.Enabled = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A limited unit (unsupported release and the like) is told once per start, in a message box;
    ''' the caller's flag is then cleared.
    ''' </summary>
    Public Sub UpdateLimitedStateMessage(ByVal p_community As eCommunityType, ByRef p_popupNeeded As Boolean)
        Try
            If Link.LimitedStatesManager Is Nothing OrElse Not p_popupNeeded Then Return
            If Link.LimitedStatesManager.CheckLimitedState() <> CLimitedStatesManager.eApplicationStates.eLimited Then Return
            Dim site As eSites = If(p_community = eCommunityType.Local, eSites.LocalSite, eSites.RemoteSite)
            Dim message As String = Link.LimitedStatesManager.GetLimitedStateMessage(CLimitedStatesManager.eActions.eOpenApplication, site)
            If String.IsNullOrEmpty(message) Then Return
            p_popupNeeded = False
            MessageBox.Show(Me, message.Replace(";", Environment.NewLine), GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The unit became read-only: write actions are disabled and the title says so.</summary>
    Public Sub HandleReadOnlyState()
        If m_readOnlyMode Then Return
        m_readOnlyMode = True
        MainTitleChanged(ReadOnlyCaption)
        UpdateMenu(m_currentLinkStatus)
    End Sub

    ''' <summary>The unit is writable again.</summary>
    Public Sub ClearReadOnlyState()
        If Not m_readOnlyMode Then Return
        m_readOnlyMode = False
        If Link.BLCLAdapter IsNot Nothing Then Link.BLCLAdapter.TempReadOnly = False
        MainTitleChanged(ReadOnlyCaption, False)
        UpdateMenu(m_currentLinkStatus)
    End Sub

    ''' <summary>
    ''' A broadcast session (255.255.255.255) shows the unit's own address once the unit told it.
    ''' </summary>
    Private Sub m_TmrBroadcast_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_TmrBroadcast.Tick
        Try
            Dim ip As String = LocalIpAddress
            If String.IsNullOrEmpty(ip) OrElse ip = Net.IPAddress.Broadcast.ToString() OrElse ip = "0.0.0.0" Then Return
            m_TmrBroadcast.Stop()
            UpdateStatusBarPanels(eSbPanels.eIp, ip, GlobalResource.frmMDIMsg_ConnectedTo, Nothing)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' Logs off: the host closes the session (SendLogOffRequest) after the link is released. With
    ''' p_ask the user confirms first; p_newIp is the address the unit was given, if any.
    ''' </summary>
    Private Sub CallLoggOff(Optional ByVal p_ask As Boolean = True, Optional ByVal p_newIp As String = "")
        Try
            If IsSwuActive Then
                MessageBox.Show(Me, GlobalResource.frmMDIMsg_CloseSWUwindow, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If p_ask AndAlso MessageBox.Show(Me, GlobalResource.frmMDIMsg_WantLogOff, GlobalConsts.SeltaVelName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return
            End If
            If Not String.IsNullOrEmpty(p_newIp) AndAlso m_ctlTrapsViewer IsNot Nothing Then
                m_ctlTrapsViewer.AddLine(GlobalResource.frmMDIMsg_ConnectedTo & " " & p_newIp, eTrapType.STATUS_TRAP)
            End If
            If m_TmrBroadcast IsNot Nothing Then m_TmrBroadcast.Stop()
            ctlMonitor.StopMonitor()
            SendLogOffRequest()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The installation wizard of the link type (1000 or 2000 series).</summary>
    Private Sub InstallLink()
        RunLinkWizard(eOperation.Install)
    End Sub

    ''' <summary>The configuration wizard of an installed link.</summary>
    Private Sub ConfigureLink()
        RunLinkWizard(eOperation.Configure)
    End Sub

    Private Sub RunLinkWizard(ByVal p_operation As eOperation)
        Try
            If m_readOnlyMode OrElse Not m_OpenDialogs.Alone() Then Return
            If p_operation = eOperation.Install AndAlso Link.LinkManager IsNot Nothing AndAlso Link.LinkManager.LinkAvailable AndAlso Not m_isCheckDone Then Return
            m_OpenDialogs.Add("LinkWizard")
            Dim encryptedMac As String = String.Empty
            If Link.LocalSiteReflector IsNot Nothing AndAlso Link.LocalSiteReflector.ODUObj IsNot Nothing Then
                encryptedMac = CAESCrypto.EncryptString(Link.LocalSiteReflector.ODUObj.ODUMacAddress)
            End If
            AddHandler Application.Idle, AddressOf CatchWizardForm
            If Link.LinkType = eProjectType.prjMilRT2000 Then
                m_wizardManager2000 = New WmuxWizard.CWizardMgr2000(Link.BLCLAdapter, Nothing, Nothing, GlobalConsts.m_Info, p_operation,
                                                                    GlobalConsts.SeltaVelName, GlobalConsts.WmuxCompany, m_readOnlyMode, encryptedMac)
                m_wizardManager2000.Init(Me)
                m_wizardManager2000.Dispose()
                m_wizardManager2000 = Nothing
            Else
                m_wizardManager = New WmuxWizard.CWizardMgr(Link.BLCLAdapter, Nothing, Nothing, GlobalConsts.m_Info, p_operation,
                                                            GlobalConsts.SeltaVelName, GlobalConsts.WmuxCompany, m_readOnlyMode, encryptedMac)
                m_wizardManager.Init(Me)
                m_wizardManager.Dispose()
                m_wizardManager = Nothing
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            RemoveHandler Application.Idle, AddressOf CatchWizardForm
            WizLink = Nothing
            m_OpenDialogs.Remove("LinkWizard")
            UpdateMenu(If(Link.BasicDataObj Is Nothing, CType(-1, eLinkStatus), Link.BasicDataObj.LinkStatus))
        End Try
    End Sub

    ''' <summary>Takes the 1000 series wizard window (LinkWiz) once it shows, so its events reach WizLink.</summary>
    Private Sub CatchWizardForm(ByVal sender As Object, ByVal e As EventArgs)
        If WizLink IsNot Nothing Then Return
        For Each f As Form In Application.OpenForms
            If TypeOf f Is WmuxWizard.LinkWiz Then
                WizLink = DirectCast(f, WmuxWizard.LinkWiz)
                RemoveHandler Application.Idle, AddressOf CatchWizardForm
                Exit For
            End If
        Next
    End Sub

    ''' <summary>The wizard closed: the sites and the link details show what it wrote.</summary>
    Private Sub WizLink_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles WizLink.FormClosed
        Try
            UpdateSitesDetails()
            If Link.BasicDataObj IsNot Nothing Then UpdateLinkDetails(Link.BasicDataObj.Details)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Resets the unit of one site after the user confirms.</summary>
    Private Sub ResetRT(ByVal p_community As eCommunityType)
        Try
            If m_readOnlyMode Then Return
            Dim site As CDeviceReflection = If(p_community = eCommunityType.Local, Link.LocalDeviceReflector, Link.RemoteDeviceReflector)
            If site Is Nothing Then Return
            If MessageBox.Show(Me, GlobalResource.genMsg_ResetSites & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE,
                               GlobalConsts.SeltaVelName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return
            End If
            If site.ResetOdu() AndAlso m_ctlTrapsViewer IsNot Nothing Then
                m_ctlTrapsViewer.AddLine(site.Name & " " & GlobalResource.frmMDIMsg_SiteWillbeReset, eTrapType.CLEAR_TRAP)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Toolbar: each button does what its menu item does.</summary>
    Private Sub MainToolb_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs) Handles MainToolb.ButtonClick
        Try
            If e.Button Is Configure Then
                mnuCfgLink_Click(sender, e)
            ElseIf e.Button Is Install Then
                mnuInstall_Click(sender, e)
            ElseIf e.Button Is QuickInstall Then
                If m_QuickInstall IsNot Nothing AndAlso Link.BLCLAdapter IsNot Nothing Then
                    m_QuickInstall.ChangeLinkState(QuickInstall.Text, Link.BLCLAdapter.IpAddress)
                End If
            ElseIf e.Button Is SiteLocalConfigureBtn Then
                mnuCfgRtLocal_Click(sender, e)
            ElseIf e.Button Is SiteRemoteConfigureBtn Then
                mnuCfgRtLocalRemote_Click(sender, e)
            ElseIf e.Button Is GetLinkInfoBtn Then
                mnuHelpInfo_Click(sender, e)
            ElseIf e.Button Is Zero Then
                mnuClearCounters_Click(sender, e)
            ElseIf e.Button Is Logoff Then
                MnuLogOff_Click(sender, e)
            ElseIf e.Button Is tbtnHelp Then
                mnuAppHelp_Click(sender, e)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Clears the monitor's counters of both sites.</summary>
    Private Sub mnuClearCounters_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearCounters.Click
        Try
            ctlMonitor.ClearCounters()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The program's about box: version and build of this part.</summary>
    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAbout.Click
        Try
            About = New BraveRo.frmAbout(GlobalConsts.SeltaVelName, CommonAssembly.m_Version, CommonAssembly.m_Build)
            About.ShowDialog(Me)
            About.Dispose()
            About = Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Software upgrade: the host's upgrade window for both sites' addresses (OnSwuButtonPressed);
    ''' its traps go to the event log until it closes.
    ''' </summary>
    Private Sub mnuSoftwareUpgrade_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSoftwareUpgrade.Click
        Try
            If m_swuManager IsNot Nothing OrElse _OnSwuButtonPressed Is Nothing Then Return
            Dim addresses As New List(Of String)
            If Not String.IsNullOrEmpty(LocalIpAddress) Then addresses.Add(LocalIpAddress)
            If Not String.IsNullOrEmpty(RemoteIpAddress) AndAlso Link.LinkManager IsNot Nothing AndAlso Link.LinkManager.LinkAvailable Then addresses.Add(RemoteIpAddress)
            m_swuManager = _OnSwuButtonPressed(addresses)
            If m_swuManager Is Nothing Then Return
            AddHandler m_swuManager.SendTrapToLogger, AddressOf SoftwareUpgradeMain_SendTrap
            AddHandler m_swuManager.SoftwareUpgradeMainClosed, AddressOf SoftwareUpgradeMain_FormClosed
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>The splitter beside the site pane moved: the monitor takes the new width.</summary>
    Private Sub Splitter3_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles Splitter3.SplitterMoved
        Try
            MonitorPanel.PerformLayout()
            ctlMonitor.Width = Math.Max(ctlMonitor.MinimumSize.Width, MonitorPanel.ClientSize.Width - ctlMonitor.Left)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

End Class
