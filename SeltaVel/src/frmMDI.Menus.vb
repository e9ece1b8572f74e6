' Handles the main control's menu commands: link and device configuration, loopback, band change,
' spectrum view, preferences, password, reset, help and trap-log actions, plus a few read-only
' properties describing the current link. Each handler wraps its work in Try/Catch and sends
' failures to ErrorLogger instead of showing them. Modal dialogs are registered by name in
' m_OpenDialogs while shown and removed again in a Finally block. Most handlers check
' m_OpenDialogs.Alone() or the Boolean result of m_OpenDialogs.Add before opening anything. Which
' dialog opens depends on Link.LinkType, the limited-state check and product feature queries
' against the shared Link object.
Option Strict Off
Option Explicit On 

Imports WmuxBusinessLogic
Imports System.Windows.Forms
Imports System.Threading
Imports WmuxCommonCS
Imports BraveRo
Imports BraveRo.CCommon
Imports BrireNor.WinForm
Imports BraveRo.Components
Imports BraveRo.Components.TrapViewer
Imports Caliburn.Micro
Imports ServiceStarter

Imports System.Net

Partial Public Class frmMDI
    Inherits UserControlEx
    Implements WmuxDALIntefaces.IfrmMDI

#Region "Windows Form Designer generated code "

    'Required by the Windows Form Designer

#End Region

    ' Form Members


    Private Sub mnuCfgRtLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCfgRtLocal.Click
        ' LinkType is read once from Link.LinkType and picks one of three configuration dialogs.
        ' CurrentRTIP is only filled when a dialog closes with Abort.
        Dim LinkType As GlobalConsts.eProjectType
        Dim CurrentRTIP As String = String.Empty

        Try
            ' checkConnectionType runs before the Alone gate, so it runs on every click, even when
            ' another dialog then blocks this one.
            checkConnectionType()
            ' Nothing opens unless Alone() returns True. In that case the click is silently
            ' ignored, with no message.
            If m_OpenDialogs.Alone() Then

                LinkType = Link.LinkType
                ' Only the three listed project types open a dialog. Any other LinkType leaves the
                ' Select without doing anything.
                Select Case LinkType
                    Case GlobalConsts.eProjectType.prjMilRT
                        CfgMilRT = New frmCnfgMilRT(GlobalConsts.eCommunityType.local, IsSwuActive, m_ctlTrapsViewer)

                        ' The name is registered while the modal dialog is shown, so other
                        ' handlers' Alone() checks see that a dialog is open.
                        m_OpenDialogs.Add("frmCnfgMilRT")
                        ' An Abort result is the trigger for logging off. The address is read
                        ' after the dialog closes, so it is whatever value the local reflector
                        ' holds at that moment.
                        If CfgMilRT.ShowDialog(Me) = System.Windows.Forms.DialogResult.Abort Then
                            CurrentRTIP = Link.LocalDeviceReflector.IPParamsObj.DesiredIPAddress
                            ' In login mode, SendCloseRequest runs before CallLoggOff, so the
                            ' close request always goes first.
                            If m_settings.WithLoginMode Then
                                SendCloseRequest()
                            End If

                            CallLoggOff(False, CurrentRTIP)
                        End If
                        ' Dispose is followed by clearing the field, so it never keeps a disposed
                        ' form. The next click builds a fresh dialog.
                        CfgMilRT.Dispose()
                        CfgMilRT = Nothing

                    Case GlobalConsts.eProjectType.prjMilRT2000
                        CfgMilRT2000 = New frmCnfgMilRT2000(GlobalConsts.eCommunityType.local, IsSwuActive, m_ctlTrapsViewer)
                        m_OpenDialogs.Add("frmCnfgMilRT2000")
                        If CfgMilRT2000.ShowDialog(Me) = System.Windows.Forms.DialogResult.Abort Then
                            CurrentRTIP = Link.LocalDeviceReflector.IPParamsObj.DesiredIPAddress
                            If m_settings.WithLoginMode Then
                                SendCloseRequest()
                            End If

                            CallLoggOff(False, CurrentRTIP)
                        End If
                        CfgMilRT2000.Dispose()
                        CfgMilRT2000 = Nothing

                    Case GlobalConsts.eProjectType.prjGeneric

                        ' The generic project type uses a dialog that takes no community argument.
                        ' Otherwise it follows the same Abort-then-log-off sequence as the other
                        ' two cases.
                        CfgMilRTGSS = New frmCnfgMilRTGSS(IsSwuActive, m_ctlTrapsViewer)
                        m_OpenDialogs.Add("frmCnfgMilRTGSS")
                        If CfgMilRTGSS.ShowDialog(Me) = System.Windows.Forms.DialogResult.Abort Then
                            CurrentRTIP = Link.LocalDeviceReflector.IPParamsObj.DesiredIPAddress
                            If m_settings.WithLoginMode Then
                                SendCloseRequest()
                            End If

                            CallLoggOff(False, CurrentRTIP)
                        End If
                        CfgMilRTGSS.Dispose()
                        CfgMilRTGSS = Nothing
                End Select
            End If
        Catch ex As Exception
            ' Errors are only logged. The user gets no message, and the Finally block still runs.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' All three names are removed whichever case ran, or if none did. This clears the
            ' registry even after an exception.
            m_OpenDialogs.Remove("frmCnfgMilRT")
            m_OpenDialogs.Remove("frmCnfgMilRT2000")
            m_OpenDialogs.Remove("frmCnfgMilRTGSS")
        End Try
    End Sub

    Private Sub mnuBudgetCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBudgetCalculator.Click
        Dim folderName As String
        ' The calculator is a fixed HTML file under the DATA folder next to the executable.
        ' Process.Start opens it with the shell's default handler for that file type.
        folderName = System.Windows.Forms.Application.StartupPath & ("\DATA\Link Budget Calculator.htm")

        Try
            ' A missing file produces a message that includes the full path. An exception from
            ' Process.Start produces the same message without the path.
            If System.IO.File.Exists(folderName) Then
                Call System.Diagnostics.Process.Start(folderName)
            Else
                MessageBox.Show(Me, WmuxCommonCS.GlobalResource.frmMDIMsg_CannotOpenFile + Environment.NewLine + folderName, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, WmuxCommonCS.GlobalResource.frmMDIMsg_CannotOpenFile, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuAppHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
        Try
            ' If the help call throws, the message appends HelpUtility.HelpPath so the user can
            ' see which file failed.
            HelpUtility.ShowContextHelp(Me, False)
        Catch ex As Exception
            MessageBox.Show(Me, WmuxCommonCS.GlobalResource.frmMDIMsg_CannotOpenFile + Environment.NewLine + HelpUtility.HelpPath, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Try
            ' InitHelpMenu runs every time the Help menu is clicked, so the help items are rebuilt
            ' on each open.
            InitHelpMenu()
        Catch Exp As System.Exception
            WmuxCommonCS.ErrorLogger.addToLog(Exp.StackTrace, Exp.Message)
        End Try

    End Sub

    Private Sub MnuLogOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogOff.Click
        Try
            CallLoggOff()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuPreferences_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPreferences.Click

        Try
            ' Here the Boolean returned by Add gates the dialog, not Alone(). When Add returns
            ' False, nothing opens and the Finally block still removes the name.
            If m_OpenDialogs.Add("frmOptions") Then
                Cursor.Current = Cursors.WaitCursor
                Options = New frmOptions(m_ctlTrapsViewer, Monitor)

                ' The WebUpdatesChanged handler is attached only while the modal dialog is up. It
                ' is removed before Dispose so the disposed form no longer holds a delegate to
                ' this control.
                AddHandler Options.WebUpdatesChanged, AddressOf OnWebUpdatesChanged

                Options.ShowDialog(Me)

                RemoveHandler Options.WebUpdatesChanged, AddressOf OnWebUpdatesChanged

                Options.Dispose()
                Cursor.Current = Cursors.Default
                ' Quick Install visibility is recomputed after the dialog closes. It is shown only
                ' when m_QuickInstall.IsEnabled is True and the link type is not prjGeneric.
                QuickInstall.Visible = (m_QuickInstall.IsEnabled AndAlso (WmuxBusinessLogic.Link.LinkType <> WmuxCommonCS.GlobalConsts.eProjectType.prjGeneric))
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmOptions")
        End Try
    End Sub

    Private Sub mnuLoopback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoopback.Click

        Try
            ' In the limited application state, loopback is refused with a message before any link
            ' data is read.
            If IsLimitedFunctionality() Then
                MessageBox.Show(GlobalConsts.UNSUPPORTED_DUE_LIMITED, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' At least one trunk is required. With zero trunks the click does nothing and shows no
            ' message.
            If Link.BasicDataObj.CurrentTrunksNbr > 0 Then
                If m_OpenDialogs.Alone() Then
                    Cursor.Current = Cursors.WaitCursor
                    ' frmLoopbackMil opens only for prjMilRT when TdmTypeSupportedWithMC is False.
                    ' Every other combination opens frmLoopback2000 with the read-only flag.
                    If Link.LinkType = GlobalConsts.eProjectType.prjMilRT Then
                        If TdmTypeSupportedWithMC Then

                            Dim Two0Mil As New frmLoopback2000(m_readOnlyMode)
                            m_OpenDialogs.Add("frmLoopback2000")
                            Two0Mil.ShowDialog()
                            Two0Mil.Dispose()

                        Else

                            Dim MilLoopBack As New frmLoopbackMil
                            m_OpenDialogs.Add("frmLoopbackMil")
                            MilLoopBack.ShowDialog((Me))
                            MilLoopBack.Dispose()
                        End If
                    Else
                        Dim Two0Mil As New frmLoopback2000(m_readOnlyMode)
                        m_OpenDialogs.Add("frmLoopback2000")
                        Two0Mil.ShowDialog()
                        Two0Mil.Dispose()
                    End If
                    Cursor.Current = Cursors.Default

                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Both loopback names are removed whichever dialog was used.
            m_OpenDialogs.Remove("frmLoopbackMil")
            m_OpenDialogs.Remove("frmLoopback2000")
        End Try

    End Sub

    Private Sub mnuInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInstall.Click
        Try
            ' All install logic is in InstallLink. This handler only adds error logging.
            InstallLink()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuCfgLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCfgLink.Click
        Try
            ' All configuration logic is in ConfigureLink. This handler only adds error logging.
            ConfigureLink()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPassword.Click
        Try
            ' Uses the same Add-result gate as Preferences, so a second click while the password
            ' dialog is registered opens nothing.
            If m_OpenDialogs.Add("frmPassword") Then
                Cursor.Current = Cursors.WaitCursor
                ' The current user type from m_settings is passed to the dialog.
                Password = New frmPassword(m_settings.UserType)
                Password.ShowDialog(Me)
                Password.Dispose()
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmPassword")
        End Try
    End Sub

    Private Sub mnuCfgRtLocalRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles mnuCfgRtLocalRemote.Click
        Try
            If m_OpenDialogs.Alone() Then
                Cursor.Current = Cursors.WaitCursor

                ' Any link type other than prjMilRT, including prjGeneric, opens frmCnfgMilRT2000
                ' for the remote community. Unlike the local handler, the dialog result is ignored
                ' and no log-off follows.
                If Link.LinkType = GlobalConsts.eProjectType.prjMilRT Then
                    CfgMilRT = New frmCnfgMilRT(GlobalConsts.eCommunityType.remote, IsSwuActive, m_ctlTrapsViewer)
                    m_OpenDialogs.Add("frmCnfgMilRT")
                    CfgMilRT.ShowDialog(Me)
                    CfgMilRT.Dispose()
                    CfgMilRT = Nothing
                Else
                    CfgMilRT2000 = New frmCnfgMilRT2000(GlobalConsts.eCommunityType.remote, IsSwuActive, m_ctlTrapsViewer)
                    m_OpenDialogs.Add("frmCnfgMilRT2000")
                    CfgMilRT2000.ShowDialog(Me)
                    CfgMilRT2000.Dispose()
                    CfgMilRT2000 = Nothing
                End If
                Cursor.Current = Cursors.Default

            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmCnfgMilRT")
            m_OpenDialogs.Remove("frmCnfgMilRT2000")
        End Try

    End Sub

    Private Sub mnuResetRemote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetRemoteRT.Click
        Try
            ' The remote and local reset menu items differ only in the community passed to
            ' ResetRT.
            ResetRT(GlobalConsts.eCommunityType.remote)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuResetLocal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetLocalRT.Click
        Try
            ResetRT(GlobalConsts.eCommunityType.local)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuLogClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLogClear.Click
        Try
            ' Clearing the log and saving it to file are both delegated entirely to the trap
            ' viewer control.
            m_ctlTrapsViewer.ClearLogger()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuSave2File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave2File.Click
        Try
            ' Saving goes through the trap viewer control; only failures are handled here, by
            ' logging.
            m_ctlTrapsViewer.Save2File()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Public Properties"

    ''' <summary>
    ''' Returns Nothing, not an empty string, when the reflector, its IP parameters or the address
    ''' is missing, or when the address is empty. Callers can therefore test with Is Nothing.
    ''' </summary>
    Public ReadOnly Property LocalIpAddress() As String
        Get
            If (Not Link.LocalDeviceReflector Is Nothing) AndAlso (Not Link.LocalDeviceReflector.IPParamsObj Is Nothing) AndAlso _
               Not Link.LocalDeviceReflector.IPParamsObj.IPAddress Is Nothing AndAlso _
                Not Link.LocalDeviceReflector.IPParamsObj.IPAddress.Equals(String.Empty) Then
                Return Link.LocalDeviceReflector.IPParamsObj.IPAddress
            Else
                Return Nothing
            End If

        End Get
    End Property

    Public ReadOnly Property RemoteIpAddress() As String
        Get
            ' Same null and empty rules as LocalIpAddress, applied to the remote reflector.
            If Not Link.RemoteDeviceReflector Is Nothing AndAlso (Not Link.RemoteDeviceReflector.IPParamsObj Is Nothing) AndAlso _
             Not Link.RemoteDeviceReflector.IPParamsObj.IPAddress Is Nothing AndAlso _
              Not Link.RemoteDeviceReflector.IPParamsObj.IPAddress.Equals(String.Empty) Then
                Return Link.RemoteDeviceReflector.IPParamsObj.IPAddress
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property IsBroadcast() As Boolean
        Get
            Return Link.BLCLAdapter.IpAddress.Equals(IPAddress.Broadcast.ToString)
        End Get
    End Property

    Public ReadOnly Property IsLimitedFunctionality() As Boolean
        Get
            ' A missing LimitedStatesManager counts as not limited. Only the eLimited state
            ' returns True.
            If (Not Link.LimitedStatesManager Is Nothing) AndAlso Link.LimitedStatesManager.CheckLimitedState() = CLimitedStatesManager.eApplicationStates.eLimited Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsSwuActive() As Boolean
        Get
            ' Software upgrade counts as active whenever m_swuManager is set.
            ' SoftwareUpgradeMain_FormClosed clears the field, which turns this back to False.
            If m_swuManager IsNot Nothing Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Both event handlers, including this one, are unhooked before Dispose. The field is then set
    ''' to Nothing so IsSwuActive reports False from then on.
    ''' </summary>
    Private Sub SoftwareUpgradeMain_FormClosed()
        Try
            If m_swuManager IsNot Nothing Then
                RemoveHandler m_swuManager.SendTrapToLogger, AddressOf SoftwareUpgradeMain_SendTrap
                RemoveHandler m_swuManager.SoftwareUpgradeMainClosed, AddressOf SoftwareUpgradeMain_FormClosed
                m_swuManager.Dispose()
                m_swuManager = Nothing
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub SoftwareUpgradeMain_SendTrap(ByVal p_trapMessage As String, ByVal p_ipAddress As String, ByVal p_severity As WmuxCommonCS.GlobalConsts.eTrapType)
        Try
            ' Empty messages are dropped. A Nothing message makes Equals throw, and that exception
            ' is caught and logged.
            If p_trapMessage.Equals("") Then
                Return
            End If
            m_ctlTrapsViewer.AddLine(p_trapMessage, p_ipAddress, p_severity)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

#Region "Change Band"

    Private Sub mnuComboConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuComboConfiguration.Click
        ' bandFeature is passed to CommonSupportedFeatures, and its ComboProducts member is read
        ' only if that call returns True.
        Dim bandFeature As CProductID.Features
        Try

            If IsLimitedFunctionality() Then
                MessageBox.Show(GlobalConsts.UNSUPPORTED_DUE_LIMITED, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' Without a LinkManager every branch is skipped, and the user sees the "not supported"
            ' message.
            If Not Link.LinkManager Is Nothing Then
                If (Link.LinkManager.LinkAvailable = True) Then     'Link Configured
                    ' AndAlso short-circuits, so ComboProducts is checked only when both agents
                    ' share a feature set. Otherwise the old-form checks below apply.
                    If (Link.LocalProductId.CommonSupportedFeatures(Link.LocalProductId.AgentVersion, Link.RemoteProductId.AgentVersion, bandFeature)) AndAlso (bandFeature.ComboProducts = True) Then
                        ' Both sub-band numbers must be positive. For example, local 2 and remote
                        ' 0 falls out of this If with no Else and reaches the not-supported
                        ' message.
                        If (Link.LocalSiteReflector.SubBandNumber > 0) AndAlso (Link.RemoteSiteReflector.SubBandNumber > 0) Then
                            OpenChangeBandFormNew(p_isLocalOnly:=False)       'Both sides - Configured link
                            Exit Sub
                        End If
                    Else
                        ' Both the prjMilRT2000 case and the antenna-gain case open the older
                        ' frmComboConfig1800 tool.
                        If Link.LinkType = GlobalConsts.eProjectType.prjMilRT2000 Then   'Local & Remote - Pre-configured link old 100/300
                            OpenChangeBandFormOld()
                            Exit Sub
                        ElseIf (Link.LocalProductId.AntennaGainSupported) Then 'Local & Remote - Pre-configured link new 1000
                            OpenChangeBandFormOld()
                            Exit Sub
                        End If
                    End If
                Else
                    ' When the link is not available, only the local side is checked. The new form
                    ' then opens in local-only mode.
                    If (Link.LocalProductId.ComboProductsSupported) Then    'Local & Remote - Not-Configured link    i.e. Install
                        If Link.LocalSiteReflector.SubBandNumber > 0 Then
                            OpenChangeBandFormNew(p_isLocalOnly:=True)
                            Exit Sub
                        End If
                    Else
                        If Link.LinkType = GlobalConsts.eProjectType.prjMilRT2000 Then   'Local & Remote - Pre-configured link old 100/300
                            OpenChangeBandFormOld()
                            Exit Sub
                        ElseIf (Link.LocalProductId.AntennaGainSupported) Then 'Local & Remote - Pre-configured link new 1000
                            OpenChangeBandFormOld()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' Reached whenever no branch opened a form and exited.
            MessageBox.Show(GlobalResource.frmMDIMsg_ChangeBandNotSupported, GlobalResource.frmComboConfigTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub OpenChangeBandFormNew(ByVal p_isLocalOnly As Boolean)
        Dim frmComboConfigTool As frmComboConfig
        Try

            ' p_isLocalOnly and the read-only mode are passed through to the dialog unchanged.
            frmComboConfigTool = New frmComboConfig(p_isLocalOnly, m_readOnlyMode)
            m_OpenDialogs.Add("frmComboConfig")

            ' ResetExecuted is bound only for the lifetime of the modal dialog, so reset notices
            ' reach the trap log while the dialog is open.
            AddHandler frmComboConfigTool.ResetExecuted, AddressOf ComboToolForm_OnResetExecuted
            frmComboConfigTool.ShowDialog(Me)
            RemoveHandler frmComboConfigTool.ResetExecuted, AddressOf ComboToolForm_OnResetExecuted

            frmComboConfigTool.Dispose()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmComboConfig")
        End Try
    End Sub

    Private Sub OpenChangeBandFormOld()
        Dim frmComb1000_Configure As frmComboConfig1800
        Try
            ' With a proxy configured, the old tool is refused before anything is registered. The
            ' Finally block still removes the name.
            If m_settings.WithProxy Then
                MessageBox.Show(GlobalResource.genMsg_UNSUPPORTED_WITH_PROXY, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            frmComb1000_Configure = New frmComboConfig1800(GlobalConsts.WmuxCompany, GlobalConsts.SeltaVelName)
            m_OpenDialogs.Add("frmComboConfig1800")
            frmComb1000_Configure.ShowDialog((Me))
            frmComb1000_Configure.Dispose()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmComboConfig1800")
        End Try
    End Sub

    Private Sub ComboToolForm_OnResetExecuted(ByVal p_community As WmuxCommonCS.GlobalConsts.eCommunityType)
        Try
            ' Any community other than local is treated as remote. The device name prefixes the
            ' "site will be reset" line, logged as CLEAR_TRAP.
            If p_community = GlobalConsts.eCommunityType.local Then
                m_ctlTrapsViewer.AddLine((Link.LocalDeviceReflector.Name) & " " & WmuxCommonCS.GlobalResource.frmMDIMsg_SiteWillbeReset, GlobalConsts.eTrapType.CLEAR_TRAP)
            Else
                m_ctlTrapsViewer.AddLine((Link.RemoteDeviceReflector.Name) & " " & WmuxCommonCS.GlobalResource.frmMDIMsg_SiteWillbeReset, GlobalConsts.eTrapType.CLEAR_TRAP)
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Spectrum View"

    Private Sub mnuSpectrumView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpectrumView.Click
        ' Both flags start True. The checks below can only clear them: showView hides the view,
        ' and StartEnable disables its start button.
        Dim StartEnable As Boolean = True
        Dim showView As Boolean = True

        If IsLimitedFunctionality() Then
            MessageBox.Show(GlobalConsts.UNSUPPORTED_DUE_LIMITED, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The rest of the decision runs only when a LinkManager exists.
        If Link.LinkManager Is Nothing Then
            ' No link manager yet: nothing below can be read, so this ends at the message.
        ElseIf Link.LinkType = GlobalConsts.eProjectType.prjMilRT2000 Then

            ' Only prjMilRT2000 links reach the spectrum checks. Every other link type falls
            ' straight through to the not-supported message.
            Dim SpectrumFeature As CProductID.Features
            If (Link.LinkManager.LinkAvailable = True) AndAlso (Link.LocalProductId.CommonSupportedFeatures(Link.LocalProductId.AgentVersion, Link.RemoteProductId.AgentVersion, SpectrumFeature)) Then
                If (SpectrumFeature.Spectrum = True) Then
                    ' If both sites are in eStart, the view is not opened. If exactly one is, for
                    ' example local eStart and remote stopped, the view opens with start disabled.
                    If (Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart) AndAlso _
                        (Link.RemoteSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart) Then
                        showView = False
                    ElseIf Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart OrElse _
                        Link.RemoteSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart Then
                        StartEnable = False
                    End If

                    ' A serial connection and read-only mode each disable start, independently of
                    ' the spectrum states.
                    If m_dataAccess.ProjectDetector.ConnectionType = GlobalConsts.eConnectionTypes.serial Then
                        StartEnable = False
                    End If
                    If m_readOnlyMode Then
                        StartEnable = False
                    End If

                    If showView Then 'false if spectrum operation is Started (on one ipAddress at least)
                        OpenSpectrumView(StartEnable)
                        Exit Sub
                    End If

                Else

                    ' Reached when the shared feature set lacks Spectrum. The view opens if either
                    ' product supports it and the two sites are not both started, and start is
                    ' always disabled.
                    If (Link.LocalProductId.SpectrumSupported) OrElse (Link.RemoteProductId.SpectrumSupported) Then   'Not-Configured link
                        If Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart AndAlso _
                           Link.RemoteSiteReflector.SpectrumAnalysis.SpecOperState = CSpectrumAnalysis.eSpectrumOperStates.eStart Then
                            showView = False
                        End If

                        StartEnable = False

                        If showView Then 'false if spectrum operation is Started (on one ipAddress at least)
                            OpenSpectrumView(StartEnable)
                            Exit Sub
                        End If
                    End If
                End If

            ElseIf (Not Link.LinkManager.LinkAvailable) AndAlso (Link.LocalProductId.SpectrumSupported) AndAlso _
            (Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState <> CSpectrumAnalysis.eSpectrumOperStates.eStart) Then
                ' Reached when the link is not available, the local product supports spectrum and
                ' the local site is not started. Only read-only mode disables start on this path;
                ' the serial check is not applied.
                If m_readOnlyMode Then
                    StartEnable = False
                End If
                OpenSpectrumView(StartEnable)
                Exit Sub
            End If
        End If

        ' Every path that did not open the view and exit ends here, including a missing
        ' LinkManager.
        MessageBox.Show(GlobalResource.frmMDIMsg_SpectrumNotSupported, GlobalResource.frmSpectrumViewTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)


    End Sub
    ''' <param name="p_enableStart">Indicates whether the start button is enabled</param>
    Private Sub OpenSpectrumView(ByVal p_enableStart As Boolean)
        Dim frmSpectrumViewTool As frmSpectrumView

        Try
            ' p_enableStart only controls the start button. The company and product names are
            ' passed as constants.
            frmSpectrumViewTool = New frmSpectrumView(p_enableStart, WmuxCommonCS.GlobalConsts.WmuxCompany, WmuxCommonCS.GlobalConsts.SeltaVelName)
            m_OpenDialogs.Add("frmSpectrum")
            frmSpectrumViewTool.ShowDialog(Me)
            frmSpectrumViewTool.Dispose()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_OpenDialogs.Remove("frmSpectrum")
        End Try
    End Sub

#End Region

#Region "Misc"

    ''' <summary>
    ''' The delegate matches DFSOff's signature so the method can queue itself onto the UI thread.
    ''' </summary>
    Private Delegate Sub DFSDelegate()
    Private Sub DFSOff()

        Try
            ' From another thread, BeginInvoke queues the call and returns immediately, so the
            ' panel is cleared later on the UI thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DFSDelegate(AddressOf DFSOff), New Object() {})
            Else
                ' Status panel 6 is emptied completely: icon, tooltip and text.
                sbMain.Panels(6).Icon = Nothing
                sbMain.Panels(6).ToolTipText = ""
                sbMain.Panels(6).Text = ""
            End If


        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

End Class
