' Keeps the main window's link-security status panel, web-updates pane, read-only mode and
' quick-launch retargeting in step with the current link, and passes close, log-off and title
' changes to its host through the WinFormMesage event. GetWebUpdatesRegistry sets
' CWebUpdates.Enabled, which PrepareURL then reads to show or hide the updates UI, and
' OnWebUpdatesChanged feeds back into PrepareURL. The project detector's read-only events share
' m_readOnlyMode with the menu, Ethernet estimation and the community dialog. In quick-launch mode
' only, WndProc takes a command line from another process and restarts against a new address.
' Option Compare Text makes the = comparisons of strings here case-insensitive, but String.Equals
' and Contains stay case-sensitive.
Option Compare Text

Imports BraveRo.Events
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.BLConsts
Imports WmuxCommonCS.GlobalMethods
Imports BraveRo
Imports System.Runtime.InteropServices
Imports WmuxBusinessLogic
Imports WmuxSnmpMng.Win32
Imports WmuxWizard
Imports WmuxDALIntefaces
Imports WmuxCommonCS

Partial Public Class frmMDI
    Inherits WmuxCommonCS.UserControlEx
    Implements WmuxDALIntefaces.IfrmMDI

    Private Delegate Sub DelegateTableResponse(ByVal p_table As Dictionary(Of Integer, SNMPVariables), ByVal p_communityType As eCommunityType, ByVal p_queryStage As eQueryStages)

    Private Enum eIconColors As Integer
        eIconColorsGray = 1
        eIconColorsGreen = 2
        eIconColorsRed = 3
        eIconColorsMaroon = 4
        eIconColorsYellow = 5
        eIconColorsMagenta = 6
    End Enum

    ''' <summary>
    ''' Values match status bar panel indexes: eLinkStatus is 7, the same panel that
    ''' UpdateLinkLockIndication reads directly as sbMain.Panels(7).
    ''' </summary>
    Friend Enum eSbPanels As Integer
        eConnectionMode = 0
        eMode = 1
        eIp = 2
        eFamily = 3
        eBackup = 4
        eSpring = 5
        eDfs = 6
        eLinkStatus = 7
    End Enum

    Private Enum eSiteStatusType As Integer
        NotResponding = 0
        SWUInProcess = 1
        Inactive = 2
        NewerVersion = 3
        SWVersionStatus = 4
    End Enum

#Region "Close Application"

    ''' <summary>
    ''' Uses the tooltip of panel 7 as the current security state and adds or removes the lock on
    ''' top of it. With the lock active, an empty tooltip becomes locked, encrypted becomes
    ''' encrypted and locked, and password mismatch becomes mismatch and locked. Any other tooltip,
    ''' such as one already locked, is left alone, so repeated calls change nothing. With the lock
    ''' inactive, only the three locked states are taken back to their unlocked forms.
    ''' </summary>
    Public Sub UpdateLinkLockIndication()
        Try
            If IsLinkLockActive() Then
                ' With no link, or an IDU mismatch, no lock is shown and the panel is cleared
                ' whatever it held.
                If Not Link.BasicDataObj Is Nothing AndAlso Link.BasicDataObj.LinkStatus <> eLinkStatus.eLinkNone AndAlso _
                  Link.BasicDataObj.LinkStatus <> eLinkStatus.eLinkIDUMismatch Then
                    If sbMain.Panels(7).ToolTipText = String.Empty Then
                        UpdateStatusBarPanels(eSbPanels.eLinkStatus, "", GlobalResource.frmMDIMsg_SECURITY_LOCKED_LINK, icoLinkLock)
                    ElseIf sbMain.Panels(7).ToolTipText = GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK Then
                        UpdateStatusBarPanels(eSbPanels.eLinkStatus, GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK, GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_AND_LOCKED_LINK, icoLinkEncryptedLock)
                    ElseIf sbMain.Panels(7).ToolTipText = GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH Then
                        UpdateStatusBarPanels(eSbPanels.eLinkStatus, GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH, GlobalResource.frmMDIMsg_SECURITY_LINK_LOCKED_AND_PASSWORD_MISMATCH, icoLinkMismatchLock)
                    End If
                Else
                    UpdateStatusBarPanels(eSbPanels.eLinkStatus, "", "", Nothing)
                End If
            Else
                ' Tooltips that carry no lock fall through every branch and stay as they are.
                If sbMain.Panels(7).ToolTipText = GlobalResource.frmMDIMsg_SECURITY_LOCKED_LINK Then
                    UpdateStatusBarPanels(eSbPanels.eLinkStatus, "", "", Nothing)
                ElseIf sbMain.Panels(7).ToolTipText = GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_AND_LOCKED_LINK Then
                    UpdateStatusBarPanels(eSbPanels.eLinkStatus, GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK, GlobalResource.frmMDIMsg_SECURITY_ENCRYPTED_LINK, icoLPDefined)
                ElseIf sbMain.Panels(7).ToolTipText = GlobalResource.frmMDIMsg_SECURITY_LINK_LOCKED_AND_PASSWORD_MISMATCH Then
                    UpdateStatusBarPanels(eSbPanels.eLinkStatus, GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH, GlobalResource.frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH, icoLPMismatch)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the updates pane and menu only when the local product has a URL and
    ''' CWebUpdates.Enabled is set. Otherwise it hides both and aborts the updates. A refresh is
    ''' requested only when p_needtoRefresh is True.
    ''' </summary>
    Friend Sub PrepareURL(ByVal p_needtoRefresh As Boolean)
        Try
            If Not String.IsNullOrEmpty(Link.LocalProductId.UrlAddress) AndAlso CWebUpdates.Enabled Then
                XpUpdates.Visible = True
                mnuUpdates.Visible = True

                CWebUpdates.CreateWebUpdates(WebBrowser1, Link.BLCLAdapter, Me)
                If p_needtoRefresh Then
                    CWebUpdates.RefreshUrl(p_needtoRefresh)
                End If
            Else
                XpUpdates.Visible = False
                mnuUpdates.Visible = False
                CWebUpdates.AbortWebUpdates()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads CheckUpdates from the current user's key first and falls back to the local machine
    ''' when the key or the value is missing or empty. Only the exact text "Yes" enables updates,
    ''' because String.Equals is ordinal despite Option Compare Text. For example, a missing user
    ''' value with a machine value of "yes" leaves updates disabled.
    ''' </summary>
    Private Sub GetWebUpdatesRegistry()
        Try
            Dim currentUser As Microsoft.Win32.RegistryKey

            Dim regpath As String = GetRegistryPath("")
            ' Without a registry path the method returns before touching CWebUpdates.Enabled, so
            ' the earlier setting stays in force.
            If String.IsNullOrEmpty(regpath) Then
                Return
            End If
            Dim showStartup As String = String.Empty
            Dim getFromLocalMachine As Boolean = False

            currentUser = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regpath)
            If (Not currentUser Is Nothing) Then
                showStartup = CStr(currentUser.GetValue("CheckUpdates"))
                If String.IsNullOrEmpty(showStartup) Then
                    getFromLocalMachine = True
                End If
            Else
                getFromLocalMachine = True
            End If

            If (getFromLocalMachine) Then
                ' The same variable is reused for the local machine key, so from here on it no
                ' longer refers to the user key.
                currentUser = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regpath)
                If (Not currentUser Is Nothing) Then
                    showStartup = CStr(currentUser.GetValue("CheckUpdates"))
                End If
            End If

            If Not String.IsNullOrEmpty(showStartup) Then
                If showStartup.Equals("Yes") Then
                    CWebUpdates.Enabled = True
                Else
                    CWebUpdates.Enabled = False
                End If
            Else
                CWebUpdates.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ClearIpDetails()
        Try
            lblRLocalIpVal.Text = String.Empty
            lblRLocalSubVal.Text = String.Empty
            lblRLocalTrapVal.Text = String.Empty

            lblLLocalIpVal.Text = String.Empty
            lblLLocalSubVal.Text = String.Empty
            lblLLocalTrapVal.Text = String.Empty
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ClearSiteDetails()
        Try
            ' Puts back the default local and remote site names in both the tooltips and the
            ' button texts.
            SiteLocalConfigureBtn.ToolTipText = GlobalConsts.LOCAL_SITE_NAME
            SiteRemoteConfigureBtn.ToolTipText = GlobalConsts.REMOTE_SITE_NAME

            SiteLocalConfigureBtn.Text = GlobalConsts.LOCAL_SITE_NAME
            SiteRemoteConfigureBtn.Text = GlobalConsts.REMOTE_SITE_NAME
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmMDI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Every key goes to the debug handler first. Ctrl+N then asks for a URL refresh with the
        ' flag False.
        UIMethods.Debug_KeyDownHandler(DeviceManager, e)
        If e.KeyCode = Keys.N AndAlso e.Control Then
            CWebUpdates.RefreshUrl(False)
        End If
    End Sub

    Private Sub frmMDI_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        UIMethods.Debug_KeyUpHandler(sender, e)
    End Sub

    Private Sub OnWebUpdatesChanged(ByVal p_create As Boolean)
        Try
            ' The p_create flag is passed on as PrepareURL's refresh flag, so a creation request
            ' also forces a refresh.
            prepareURL(p_create)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUpdates.Click
        ' Keeps one updates window and builds a new one only when none exists or the old one was
        ' disposed. An existing window keeps the notify, version and URL values it was built with.
        If m_frmUpdates Is Nothing OrElse m_frmUpdates.IsDisposed Then
            m_frmUpdates = New BraveRo.frmUpdates(CWebUpdates.UpdatesData.Notify, CWebUpdates.UpdatesData.ManagerVersion, CWebUpdates.UpdatesData.ManagerURL)
        End If
        m_frmUpdates.Show()
        m_frmUpdates.BringToFront()
    End Sub

    Friend ReadOnly Property TdmTypeSupportedWithMC() As Boolean
        Get
            ' AndAlso stops at the first false term, so a missing IDU on either site gives False
            ' rather than an exception. Both products must support the TDM type, and both IDUs
            ' must be of MC type.
            Return (Link.LocalProductId.TdmTypeSupported AndAlso Link.RemoteProductId.TdmTypeSupported AndAlso _
                Link.LocalSiteReflector.IDUObj IsNot Nothing AndAlso _
                Link.LocalSiteReflector.IDUObj.Type = eIDUType.eIDUTypeMC AndAlso _
                Link.RemoteSiteReflector.IDUObj IsNot Nothing AndAlso _
                Link.RemoteSiteReflector.IDUObj.Type = eIDUType.eIDUTypeMC)
        End Get
    End Property

    Private Sub mnuHistoryEvents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHistoryEvents.Click
        Try
            ' For these two link types the dialog is refused only when neither side supports
            ' history events, so one supporting side is enough. Other link types skip the check.
            If _
              Link.LinkType = eProjectType.ePmW2EHOP OrElse Link.LinkType = eProjectType.ePmW2W Then

                If Not Link.LocalProductId.HistoryEventsSupported AndAlso Not Link.RemoteProductId.HistoryEventsSupported Then
                    MessageBox.Show(GlobalResource.frmMDIMsg_HistoryNotSupported, GlobalResource.frmHistoryEventsTitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If
            End If

            ' The name stays in m_OpenDialogs while the modal form is up, which makes WndProc
            ' refuse copy-data commands in the meantime.
            m_OpenDialogs.Add("frmHistoryEvents")
            Dim frmHistoryEvents As New frmHistoryEvents(GlobalConsts.LanmeraCompany, GlobalConsts.SeltaVelName)
            frmHistoryEvents.ShowDialog(Me)
            frmHistoryEvents.Dispose()
            m_OpenDialogs.Remove("frmHistoryEvents")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub WaitProcessStart()
        Try
            ' The guard stops a second progress dialog. ShowDialog blocks until the form is
            ' dismissed, and m_progress stays set during that time, which CloseProgressBar relies
            ' on.
            If Not m_progress Is Nothing Then Exit Sub

            m_progress = New ProgressFrm(GlobalResource.frmMDIMsg_Loading & " " & GlobalConsts.SeltaVelName & "...", WAIT_PROCESS_IN_SEC)
            m_progress.Width = 300
            m_progress.Height = 115
            m_progress.ShowDialog(Me)
            m_progress.Close()
            m_progress = Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub CloseProgressBar()
        ' Does nothing when no progress dialog is open.
        If Not m_progress Is Nothing Then m_progress.convergeProgress(1)
    End Sub

    Private Sub mnuMeasureEthernet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEstimateEthernet.Click
        Try

            Dim bShowErrMsg As Boolean = False

            Dim msgbres As DialogResult = Windows.Forms.DialogResult.None

            If Not MeasureEthernetEnabled Then Exit Sub

            If IsLimitedFunctionality Then
                MessageBox.Show(GlobalConsts.UNSUPPORTED_DUE_LIMITED, _
                                GlobalConsts.SeltaVelName, _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Asterisk)
                Exit Sub
            End If

            ' A Nothing sender marks the retry path called from below, so the confirmation is
            ' skipped.
            If Not sender Is Nothing Then
                msgbres = MessageBox.Show(GlobalResource.genMsg_estimateThrouhputMessage, _
                                                 GlobalResource.genMsg_estimatedThroughputMenu.Replace("&", ""), _
                                                 MessageBoxButtons.YesNo, _
                                                 MessageBoxIcon.Question)
            Else

                msgbres = DialogResult.Yes
            End If
            If msgbres = DialogResult.Yes Then
                Link.RemoteSiteReflector.FrameFillMode = eFrameFillMode.eFrameFillModeAll
                ' A True result from setObjData counts as success here, despite the variable's
                ' name. The remote site is set first, and the local site is set only if the remote
                ' one succeeded.
                bShowErrMsg = Link.RemoteSiteReflector.setObjData()

                If bShowErrMsg Then
                    Link.LocalSiteReflector.FrameFillMode = eFrameFillMode.eFrameFillModeAll
                    bShowErrMsg = Link.LocalSiteReflector.setObjData()
                End If
                ' Example: the remote set fails, so the local site is not touched and the error
                ' box appears. Retry calls this method again with a Nothing sender, which checks
                ' the enabled and limited conditions again and sets the remote site first.
                If Not bShowErrMsg Then
                    msgbres = MessageBox.Show(GlobalResource.genMsg_estimateThrouhputSetFailed, _
                                                 GlobalResource.genMsg_estimatedThroughputMenu.Replace("&", ""), _
                                                 MessageBoxButtons.RetryCancel, _
                                                 MessageBoxIcon.Error)
                    If msgbres = DialogResult.Retry Then
                        mnuMeasureEthernet_Click(Nothing, e)
                    End If
                End If


            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private ReadOnly Property MeasureEthernetEnabled() As Boolean
        Get
            ' Read-only mode always disables the estimate. Otherwise both local and remote
            ' products must support frame fill.
            If m_readOnlyMode Then
                Return False
            Else                'm_readOnlyMode
                If Link.LocalProductId.FrameFillSupported AndAlso _
                     Link.RemoteProductId.FrameFillSupported Then
                    Return True
                Else
                    Return False
                End If
            End If  'm_readOnlyMode
        End Get
    End Property

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Ends the application directly, without going through CanClose or the WinFormMesage close
        ' request.
        Application.Exit()
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        ' Shows the window again from the tray icon.
        Me.Show()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Outside quick-launch mode every message goes straight to the base handler.
        If Not m_quickLaunchMode Then
            MyBase.WndProc(m)
            Return
        End If
        Const WM_COPYDATA As Integer = &H4A
        ' In quick-launch mode WM_COPYDATA carries a Unicode command line at lpData from another
        ' process. That message is handled here and is not passed to the base handler.
        Select Case m.Msg
            Case WM_COPYDATA
                ' The command is refused while any tracked dialog is open, so the target does not
                ' change under a modal form.
                If m_OpenDialogs.Alone = False Then
                    MessageBox.Show("The command cannot be performed because a dialog box is open, Click OK, and then close open dialog boxes to continue.", _
                                    GlobalConsts.SeltaVelName, MessageBoxButtons.OK)
                    Return
                End If
                Dim objNext As Object = Marshal.PtrToStructure(m.LParam, GetType(WmuxSnmpMng.Win32.CopyDataStruct))

                Dim cs As WmuxSnmpMng.Win32.CopyDataStruct = If(objNext Is Nothing, New WmuxSnmpMng.Win32.CopyDataStruct(), DirectCast(objNext, WmuxSnmpMng.Win32.CopyDataStruct))
                ' Splits on single spaces, so two spaces in a row produce an empty token.
                Dim input As NMSParams = GetNMSParams(Marshal.PtrToStringUni(cs.lpData).Split(New Char() {" "c}))


                ' Only a different address causes a restart. The same address just brings the
                ' window back with Show.
                If Not Link.BLCLAdapter.IpAddress.Equals(input.ODUIPENDPoint.Address.ToString()) Then
                    m_ctlTrapsViewer.Dispose()
                    m_ctlTrapsViewer = Nothing
                    ' Removing each handler before adding it leaves exactly one subscription per
                    ' event, even if one was already attached.
                    RemoveHandler m_dataAccess.ProjectDetector.ReadOnlyModeActivated, AddressOf ReadOnlyModeActivated
                    AddHandler m_dataAccess.ProjectDetector.ReadOnlyModeActivated, AddressOf ReadOnlyModeActivated
                    RemoveHandler m_dataAccess.ProjectDetector.ReadOnlyModeDeactivated, AddressOf ReadOnlyModeDeactivated
                    AddHandler m_dataAccess.ProjectDetector.ReadOnlyModeDeactivated, AddressOf ReadOnlyModeDeactivated
                    Link.BLCLAdapter.ChangeTarget(input)
                    NotifyIcon1.BalloonTipText = "Changed to target " & input.ODUIPENDPoint.Address.ToString()
                    NotifyIcon1.ShowBalloonTip(3000)
                    ' The tip is already on screen with its text, so clearing the text afterwards
                    ' only resets it for later use.
                    NotifyIcon1.BalloonTipText = ""

                    ' The project type is detected again for the new target before Start rebuilds
                    ' the UI for it.
                    m_dataAccess.ProjectDetector.DetectProjectType(False)

                    Start(m_quickLaunchMode)
                End If
                Show()
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Private Sub ReadOnlyModeActivated()
        ' The detector can raise this event off the UI thread, so the call is posted to the UI
        ' thread and returns at once.
        If InvokeRequired Then
            BeginInvoke(New Action(AddressOf ReadOnlyModeActivated))
            Return
        End If
        ' If read-only mode is already on, for example the permanent mode, TempReadOnly is not
        ' set, and a later deactivation then does nothing.
        If m_readOnlyMode Then Return
        m_readOnlyMode = True

        ' TempReadOnly marks this mode as temporary, which is the condition
        ' ReadOnlyModeDeactivated checks before undoing it.
        Link.BLCLAdapter.TempReadOnly = True
        Me.m_ctlTrapsViewer.AddLine(GlobalResource.frmMDIMsg_ReadOnlyActivated, eTrapType.eStatus)
        Me.UpdateMenu(Link.BasicDataObj.LinkStatus)
        mnuSoftwareUpgrade.Enabled = False
        MainTitleChanged(ReadOnlyCaption)

    End Sub

    Private Sub ReadOnlyModeDeactivated()
        If InvokeRequired Then
            BeginInvoke(New Action(AddressOf ReadOnlyModeDeactivated))
            Return
        End If

        ' Undoes only a temporary read-only mode. m_readOnlyMode then falls back to the adapter's
        ' own ReadOnlyMode, so a permanently read-only adapter keeps the upgrade menu disabled.
        If Link.BLCLAdapter.TempReadOnly Then
            Link.BLCLAdapter.TempReadOnly = False
            m_readOnlyMode = Link.BLCLAdapter.ReadOnlyMode
            Me.m_ctlTrapsViewer.AddLine(GlobalResource.frmMDIMsg_ReadOnlyDeactivated, eTrapType.eStatus)
            Me.UpdateMenu(Link.BasicDataObj.LinkStatus)
            mnuSoftwareUpgrade.Enabled = Not m_readOnlyMode
        End If
    End Sub

    ' The chat of the 2000 link: 019 holds its model when the unit supports chat, and 023's
    ' controller joins it to the chat form (one window at a time).
    Private Sub RunChat()
        ' Exits when there is no device manager, no chat model, or a chat controller is already
        ' open. The new form is handed to a new controller and is not otherwise kept here.
        If DeviceManager Is Nothing OrElse DeviceManager.ChatDataModel Is Nothing OrElse WmuxMVCControllers.CChatDataController.IsOpened Then Exit Sub
        Dim l_chat As New frmChat()
        l_chat.SetController(New WmuxMVCControllers.CChatDataController(DeviceManager.ChatDataModel, l_chat))
    End Sub

    Private Sub mnuChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuChat.Click
        RunChat()
    End Sub

#End Region

#Region " Library Property & Methods "

    Private ReadOnly Property DeviceManager() As IDeviceReflectionManager
        Get
            Try
                ' The two link-manager project types map to Link.LinkManager and ePmR2 maps to
                ' Link.DeviceManager. Any other type, or an exception, returns Nothing, which
                ' callers such as RunChat check for.
                If Link.LinkType = eProjectType.ePmW2EHOP OrElse Link.LinkType = eProjectType.ePmW2W Then
                    Return Link.LinkManager
                ElseIf Link.LinkType = eProjectType.ePmR2 Then
                    Return Link.DeviceManager
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property TrapViewer() As BraveRo.Interfaces.ICtlTrapsViewer
        Get
            Return Me.m_ctlTrapsViewer
        End Get
    End Property
#End Region

    Public Event WinFormMesage As Action(Of WmuxDALIntefaces.IWinFormMainEventArgs) Implements WmuxDALIntefaces.IfrmMDI.WinFormMesage

    Private Sub SendCloseRequest()
        ' Raised only when CanClose allows it. The host reads IsCloseRequired from the arguments,
        ' and with no subscribers RaiseEvent does nothing.
        If CanClose() Then
            Dim args As New Events.WinFormMainEventArgs
            args.IsCloseRequired = True
            RaiseEvent WinFormMesage(args)
        End If
    End Sub

    Private Sub SendLogOffRequest()
        ' Same gate as SendCloseRequest, but it sets IsLogOffRequired for the host instead.
        If CanClose() Then
            Dim args As New Events.WinFormMainEventArgs
            args.IsLogOffRequired = True
            RaiseEvent WinFormMesage(args)
        End If
    End Sub

    Private Sub MainTitleChanged(ByVal titleAddition As String, Optional ByVal toAdd As Boolean = True)

        ' Adding appends the text only if it is not already in the title. Removing rebuilds the
        ' title without every copy of it. Example: an empty title plus the read-only caption
        ' becomes that caption, and adding it again changes nothing.
        If toAdd AndAlso MainTitle.Contains(titleAddition) = False Then
            _mainTitleAdditionStr += titleAddition
        ElseIf toAdd = False AndAlso MainTitle.Contains(titleAddition) Then
            _mainTitleAdditionStr = MainTitle.Replace(titleAddition, "")
        End If

        ' The title-changed event is raised even when the title did not change.
        Dim args As New Events.WinFormMainEventArgs
        args.IsTitleChanged = True
        RaiseEvent WinFormMesage(args)

    End Sub

    Public Function CanClose() As Boolean Implements WmuxDALIntefaces.IfrmMDI.CanClose
        Try
            ' Closing is blocked only while a software upgrade is active. If reading that state
            ' throws, the method allows closing.
            If IsSwuActive Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return True
    End Function

    Public ReadOnly Property MainTitle() As String Implements WmuxDALIntefaces.IfrmMDI.MainTitle
        Get
            Return _mainTitleAdditionStr
        End Get
    End Property

    Public ReadOnly Property MainIcon() As String Implements WmuxDALIntefaces.IfrmMDI.MainIcon
        Get
            Return _mainIconStr
        End Get
    End Property

    Public Property FirstTime() As Boolean

    Public Sub OpenChangeCommunityDialog(ByVal community As String) Implements WmuxDALIntefaces.IfrmMDI.OpenChangeCommunityDialog
        Try
            ' Read-only mode suppresses the dialog. The site name comes from the local reflector
            ' cast to CDeviceReflection, and a failed cast is caught and logged.
            If m_readOnlyMode Then Return
            Dim objName As String = ""
            If Not Link.LocalSiteReflector Is Nothing AndAlso Not CType(Link.LocalSiteReflector, CDeviceReflection).Name Is Nothing Then
                objName = CType(Link.LocalSiteReflector, CDeviceReflection).Name
            End If
            ' Opens the write-community dialog with the given community prefilled, modal, and
            ' disposes it once it closes.
            Dim frmCommunity As New frmCommunity(eCommunityType.ideviceWriteCom, False, False, objName, community)
            frmCommunity.ShowDialog()
            frmCommunity.Dispose()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub CloseTrapCatcher() Implements WmuxDALIntefaces.IfrmMDI.CloseTrapCatcher
        Try

            ' Setting the field to Nothing after Dispose makes a repeated call do nothing.
            If Not m_ctlTrapsViewer Is Nothing Then
                m_ctlTrapsViewer.Dispose()
                m_ctlTrapsViewer = Nothing
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
End Class
