' Builds the wizard page that shows High Speed Switching (HSS) status and lets the user enable HSS
' and open the HSS configuration dialog. InitPageData rebuilds a status list control and sets the
' enable checkbox from the live operating states that the Link site reflectors report. The
' checkbox handler compares the box against a stored baseline to choose the wizard button state.
' The configure button runs the dialog modally and forwards any confirmed, changed desired states
' to the sub-wizard manager. Helper functions answer questions about master switching, TX
' disabling and alerts from the same reflector data.
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports System.ComponentModel
Imports System.Globalization.CultureInfo
Imports System.Resources

Partial Public Class CPagePanelHSSOld
    Inherits CPagePanel

    Implements WmuxCommonCS.IContextHelp

    Private m_isSupported As Boolean = False
    ''' <summary>
    ''' Reference to the configuration dialog while it is shown modally; it is set to Nothing once
    ''' the dialog is disposed so closeHSSConfigurationDialog never touches a disposed form.
    ''' </summary>
    Private m_frmConfigHSSRef As BraveRo.Forms.HSS.frmHSSConfiguration
    ''' <summary>
    ''' True only while btnConfigHSS_Click is inside ShowDialog; closeHSSConfigurationDialog checks
    ''' it before closing the dialog.
    ''' </summary>
    Private m_frmConfigHSSIsOpened As Boolean = False
    ''' <summary>
    ''' Baseline for the enable checkbox: the state read at load, or the state last applied with
    ''' success through ResetFlags. The CheckedChanged handler compares the box against this value.
    ''' </summary>
    Private m_IsHSSEnabled As Boolean = False
    Private m_HSSConfigurationChanged As Boolean = False
    Private m_TxDisabled As Boolean = False
    Private m_HSSResyncTxDisabled As Boolean = False
    ''' <summary>
    ''' The two dirty flags copy the dialog's IsOperStateDirty and IsRFPStateDirty after it closes;
    ''' they are cleared on page init and before each dialog run.
    ''' </summary>
    Private m_isHSSOperationStateDirty As Boolean = False
    Private m_isHSSRfpDirty As Boolean = False
    Private m_HSSInstallCounter As Integer = 0
    Private m_HSSResyncOn As Boolean = False
    Private m_HSSRfpValueChanged As Boolean = False
    Private m_HSSRfpUpdateCounter As Integer = 0
    Private Const HSS_POLL_TIMER_INTERVAL As Integer = 1497
    'SNMP poll time out period, so the RFP wont get updated
    Friend Const HSS_RFP_UPDATE_TIMEOUT As Integer = 14
    'SNMP poll timeout period during RFP change
    Friend Const HSS_RFP_MIN_CHANGE_TIME As Integer = 5
    Friend Const HSS_RFP_MAX_CHANGE_TIME As Integer = 12
    Friend Const HSS_RFP_START_TIME As Integer = 2
    ''' <summary>
    ''' Snapshot of the master site's external pulse type, taken in InitPageData.
    ''' </summary>
    Private m_currentRFPValue As WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes

#Region "Get Properties"

    Public ReadOnly Property ContextHelpID() As String Implements WmuxCommonCS.IContextHelp.ContextHelpID
        Get
            ' The help ID is the control's Name, so renaming the panel changes which context help
            ' entry it maps to.
            Return Me.Name
        End Get
    End Property

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The hook must be a CSubWizardMgr or Nothing; any other type makes CType throw here.
    ''' </summary>
    Public Sub New(ByRef hook As Object)
        Me.InitializeComponent()
        ' Culture is applied only after InitializeComponent, because the controls it localises
        ' must already exist.
        UIMethods.ApplyCultureToForm(Me)

        'Add any initialization after the InitializeComponent() call
        m_pSubWizardMgr = CType(hook, CSubWizardMgr)
        pnlBase.DockPadding.All = 0
        ' Handlers are attached by hand and not with Handles, so RemoveHandlers can detach the
        ' same delegates. Attaching them last keeps designer setup from firing CheckedChanged.
        Me.AddHandlers()
        Me.m_disposed = False
    End Sub

#End Region

#Region "Methods"
    Public Overrides Function InitPageData() As Boolean
        Try

            ' The base initialisation runs first; any exception from here down is logged and the
            ' page reports False.
            MyBase.InitPageData()
            Dim _hssStatusPanel As BraveRo.Forms.HSS.ctlHSSStatusList
            ' The supported site goes to the status list as its second argument, while ALL is
            ' always the first.
            Dim _hssPageActiveSite As WmuxCommonCS.GlobalConsts.eSites = Me.checkIfHSSSupported()
            Dim result As Boolean = False
            'initialize other variabels to default
            Me.HSSConfigurationChanged = False
            Me.TxDisabled = False
            Me.HSSResyncTxDisabled = False
            ' A new status list is built on every init. The group is cleared before it is added,
            ' so only one status panel is ever docked there.
            _hssStatusPanel = New BraveRo.Forms.HSS.ctlHSSStatusList()
            result = _hssStatusPanel.InitHSSStatusList(WmuxCommonCS.GlobalConsts.eSites.ALL, _hssPageActiveSite)
            Me.grpHSSCurrentStatus.Controls.Clear()
            _hssStatusPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.grpHSSCurrentStatus.Controls.Add(_hssStatusPanel)

            'set the enable check box
            Me.m_IsHSSEnabled = False
            Me.chkHSSEnabled.Checked = GetHSSEnabled()
            Me.m_IsHSSEnabled = Me.chkHSSEnabled.Checked

            Me.m_isHSSOperationStateDirty = False
            Me.m_isHSSRfpDirty = False

            ' Read straight from MasterSiteReflector with no Nothing check; if the reflector or
            ' its HSSState is missing, the Catch logs the error and InitPageData returns False.
            Me.CurrentRFPValue = WmuxBusinessLogic.Link.MasterSiteReflector.HSSState.ExternalPulseType
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Public Overrides Function ValidatePageData() As Boolean
        Try
            ' Validation passes exactly when the inherited m_isDirty flag is set; this page adds
            ' no checks of its own.
            Return m_isDirty
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub chkHSSEnabled_CheckedChanged(ByVal sender As Object, _
                                             ByVal e As System.EventArgs)
        Try
            ' The configure button follows the checkbox, so the dialog can only be opened while
            ' HSS is ticked.
            Me.btnConfigHSS.Enabled = Me.chkHSSEnabled.Checked
            ' There are four cases. If the box differs from the baseline and is now unchecked, the
            ' call is (True, True, True); if it differs and is now checked, the call is (True,
            ' False, True). If it matches the baseline and is unchecked, the call is (True, True,
            ' True). If it matches the baseline and is checked, no call is made and the buttons
            ' keep their last state. Example: baseline True, the user unticks (True, True, True),
            ' then reticks, and nothing is called.
            If Not (Me.chkHSSEnabled.Checked.Equals(Me.m_IsHSSEnabled)) Then
                If (Not Me.chkHSSEnabled.Checked) Then
                    SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
                Else
                    SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
                End If
            Else
                If (Not Me.chkHSSEnabled.Checked) Then
                    SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnConfigHSS_Click(ByVal sender As Object, _
                                   ByVal e As System.EventArgs)
        Try
            Dim _result As DialogResult
            ' The dialog is built fresh on each click for the site that checkIfHSSSupported
            ' reports, so it never reuses the state of an earlier run.
            Dim _hssPageActiveSite As WmuxCommonCS.GlobalConsts.eSites = Me.checkIfHSSSupported()
            Me.m_frmConfigHSSRef = New BraveRo.Forms.HSS.frmHSSConfiguration(_hssPageActiveSite, False)
            ' The flag is set before ShowDialog so that closeHSSConfigurationDialog can close the
            ' dialog from elsewhere while it is modal.
            Me.m_frmConfigHSSIsOpened = True
            Me.m_isHSSOperationStateDirty = False
            Me.m_isHSSRfpDirty = False

            ' ShowDialog blocks until the dialog closes, either because the user closes it or
            ' because closeHSSConfigurationDialog calls Close.
            _result = Me.m_frmConfigHSSRef.ShowDialog()

            ' All desired states and dirty flags are read before Dispose, because the form is
            ' released just below.
            Dim desiredLocalHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates = Me.m_frmConfigHSSRef.DesiredOperStateLocal
            Dim desiredRemoteHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates = Me.m_frmConfigHSSRef.DesiredOperStateRemote
            Dim desiredRFPState As WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes = Me.m_frmConfigHSSRef.DesiredRFPState

            Me.m_isHSSOperationStateDirty = Me.m_frmConfigHSSRef.IsOperStateDirty
            Me.m_isHSSRfpDirty = Me.m_frmConfigHSSRef.IsRFPStateDirty

            'dispose the form
            Me.m_frmConfigHSSRef.Dispose()
            Me.m_frmConfigHSSRef = Nothing
            Me.m_frmConfigHSSIsOpened = False
            ' Changes are forwarded only when the result is OK and at least one dirty flag is set.
            ' Example: the user presses OK without touching anything, both flags stay False, and
            ' HSSConfigurationChanged is not called.
            If (_result = Windows.Forms.DialogResult.OK) AndAlso (Me.m_isHSSOperationStateDirty OrElse Me.m_isHSSRfpDirty) Then
                Me.SubWizardMgr.HSSConfigurationChanged(desiredLocalHSSOperState, desiredRemoteHSSOperState, desiredRFPState)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Clearing the flag on failure stops closeHSSConfigurationDialog from trying to close
            ' a dialog that is no longer running.
            Me.m_frmConfigHSSIsOpened = False
        End Try

    End Sub

    Private Sub lblHSSManualConfigTitle_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblHSSManualConfigTitle.MouseClick
        ' Clicking the title label moves focus onto the label itself.
        CType(sender, Control).Focus()
    End Sub

    Protected Overrides Sub AddHandlers()
        Try
            AddHandler chkHSSEnabled.CheckedChanged, AddressOf chkHSSEnabled_CheckedChanged
            AddHandler btnConfigHSS.Click, AddressOf btnConfigHSS_Click
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Protected Overrides Sub RemoveHandlers()
        Try
            ' RemoveHandler must name the same methods that AddHandlers attached, or the delegates
            ' stay attached.
            RemoveHandler chkHSSEnabled.CheckedChanged, AddressOf chkHSSEnabled_CheckedChanged
            RemoveHandler btnConfigHSS.Click, AddressOf btnConfigHSS_Click
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' This method returns the eSites type of the site on which we can enable the HSS
    ''' </summary>
    ''' <returns>eSite type value</returns>
    ''' <remarks></remarks>
    Friend Function checkIfHSSSupported() As WmuxCommonCS.GlobalConsts.eSites
        Dim _site As WmuxCommonCS.GlobalConsts.eSites
        Try
            ' The result is ALL both when both sites support HSS and when neither does, so callers
            ' cannot tell those two cases apart from this value. Local-only support gives LOCAL
            ' and remote-only support gives REMOTE.
            _site = WmuxCommonCS.GlobalConsts.eSites.ALL
            If (Me.HSSSupportedLocal = True AndAlso Me.HSSSupportedRemote = True) Then
                'both sites support HSS
                _site = WmuxCommonCS.GlobalConsts.eSites.ALL
            Else
                If Me.HSSSupportedLocal Then
                    _site = WmuxCommonCS.GlobalConsts.eSites.LOCAL
                Else
                    If Me.HSSSupportedRemote Then
                        _site = WmuxCommonCS.GlobalConsts.eSites.REMOTE
                    Else
                        _site = WmuxCommonCS.GlobalConsts.eSites.ALL
                    End If
                End If
            End If

            Return _site
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Any failure also falls back to ALL.
            Return WmuxCommonCS.GlobalConsts.eSites.ALL
        End Try
    End Function


    Private Function GetHSSEnabled() As Boolean
        Dim _localHSSEnabled As Boolean
        Dim _remoteHSSEnabled As Boolean
        Try
            _localHSSEnabled = False
            _remoteHSSEnabled = False
            ' A site counts as enabled only when its product supports HSS, its reflector and
            ' HSSState exist, and its operating state is STANDBY, SLAVE or MASTER. Any other
            ' state, such as RECEIVING or DISABLED, counts as not enabled.
            If Me.HSSSupportedLocal Then
                If (Not (WmuxBusinessLogic.Link.LocalSiteReflector Is Nothing)) AndAlso (Not (WmuxBusinessLogic.Link.LocalSiteReflector.HSSState Is Nothing)) Then
                    Select Case WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.CurrentOperatingState
                        Case WmuxCommonCS.GlobalConsts.eHSSOperatingStates.STANDBY, _
                             WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE, _
                             WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER
                            _localHSSEnabled = True
                        Case Else
                            _localHSSEnabled = False
                    End Select
                End If
            End If

            If Me.HSSSupportedRemote Then
                If (Not (WmuxBusinessLogic.Link.RemoteSiteReflector Is Nothing)) AndAlso (Not (WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState Is Nothing)) Then
                    Select Case WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.CurrentOperatingState
                        Case WmuxCommonCS.GlobalConsts.eHSSOperatingStates.STANDBY, _
                             WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE, _
                             WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER
                            _remoteHSSEnabled = True
                        Case Else
                            _remoteHSSEnabled = False
                    End Select
                End If
            End If

            ' HSS is reported as enabled if either site qualifies. Example: local is MASTER and
            ' remote is unsupported, so the result is True. Both sides are plain Booleans, so the
            ' non-short-circuit Or makes no difference.
            Return _localHSSEnabled Or _remoteHSSEnabled
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This method checks for the HSS alerts and prompts the user for the acknowlegdment
    ''' </summary>
    ''' <param name="p_owner"></param>
    ''' <returns>true/false: True if Alerts are processed</returns>
    ''' <remarks></remarks>
    Friend Function checkForHSSAlerts(ByRef p_owner As Object) As Boolean
        Try

            Dim _localHSSAlertList As List(Of WmuxBusinessLogic.CAlertObj)
            Dim _remoteHSSAlertList As List(Of WmuxBusinessLogic.CAlertObj)
            Dim allHSSAlerts As List(Of WmuxBusinessLogic.CAlertObj)
            Dim _HSSChangeSuccessful As Boolean
            _localHSSAlertList = Nothing
            _remoteHSSAlertList = Nothing
            _HSSChangeSuccessful = True

            If Not (WmuxBusinessLogic.Link.LocalSiteReflector Is Nothing) Then
                ' Alert messages are requested from each reflector with RECEIVING as the argument;
                ' a site with no reflector contributes no alerts.
                _localHSSAlertList = WmuxBusinessLogic.Link.LocalSiteReflector.getHSSAlertMessages(WmuxCommonCS.GlobalConsts.eHSSOperatingStates.RECEIVING)
            End If

            If Not (WmuxBusinessLogic.Link.RemoteSiteReflector Is Nothing) Then
                _remoteHSSAlertList = WmuxBusinessLogic.Link.RemoteSiteReflector.getHSSAlertMessages(WmuxCommonCS.GlobalConsts.eHSSOperatingStates.RECEIVING)
            End If

            allHSSAlerts = New List(Of CAlertObj)

            If (_localHSSAlertList IsNot Nothing) AndAlso (_localHSSAlertList.Count > 0) Then
                ' Local alerts are added before remote ones, so the combined list keeps that order
                ' when it is prompted.
                allHSSAlerts.AddRange(_localHSSAlertList)
            End If

            If (_remoteHSSAlertList IsNot Nothing) AndAlso (_remoteHSSAlertList.Count > 0) Then
                allHSSAlerts.AddRange(_remoteHSSAlertList)
            End If

            ' With no alerts at all, nothing is prompted and the function returns True. Otherwise
            ' the alerts are registered under the eWizardHSS sender and the user's answer to the
            ' prompt becomes the result. An exception gives False.
            If (allHSSAlerts IsNot Nothing) AndAlso (allHSSAlerts.Count > 0) Then
                AlertsManager.AddAlerts(AlertsManager.eSenders.eWizardHSS, allHSSAlerts)
                _HSSChangeSuccessful = AlertsManager.PromptAlerts(AlertsManager.eSenders.eWizardHSS, p_owner)
            End If
            Return _HSSChangeSuccessful
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This method checks for the initial change in the configuration
    ''' </summary>
    ''' <param name="p_localDesiredHSSOperState">desired local HSS state</param>
    ''' <param name="p_remoteDesiredHSSOperState">desired remote HSS state</param>
    ''' <returns>   true/false: true if HSS change is going to be in transition state 
    '''                         false if change is not going to be in transition state </returns>
    ''' <remarks></remarks>
    Friend Function IsMasterSwitchNeeded(ByVal p_localDesiredHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates, ByVal p_remoteDesiredHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates) As Boolean
        Dim _masterCommunityType As WmuxCommonCS.GlobalConsts.eCommunityType
        Dim _isMasterSwitchNeeded As Boolean
        Try
            _isMasterSwitchNeeded = False
            If (Not (WmuxBusinessLogic.Link.LocalSiteReflector Is Nothing)) Then
                ' The master community type comes from the local reflector. If that reflector is
                ' Nothing, the variable keeps its default value and neither branch below need
                ' match.
                _masterCommunityType = WmuxBusinessLogic.Link.LocalSiteReflector.MasterCommunityType
            End If

            ' Only the site that is not currently master is examined. With the local community as
            ' master, the remote desired state decides: STANDBY, SLAVE or MASTER gives True, and
            ' anything else gives False.
            If _masterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.eLocalSiteCommunityType Then
                ' We are checking Remote App. Desired State=MASTER, then it is a case where need Manual Community switch
                Select Case p_remoteDesiredHSSOperState
                    Case WmuxCommonCS.GlobalConsts.eHSSOperatingStates.STANDBY, _
                         WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE, _
                         WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER
                        _isMasterSwitchNeeded = True
                    Case Else
                        _isMasterSwitchNeeded = False
                End Select

            ElseIf _masterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.eRemoteSiteCommunityType Then
                ' We are checking Local App. Desired State=MASTER, then it is a case where need Manual Community switch
                Select Case p_localDesiredHSSOperState
                    Case WmuxCommonCS.GlobalConsts.eHSSOperatingStates.STANDBY, _
                         WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE, _
                         WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER
                        _isMasterSwitchNeeded = True
                    Case Else
                        _isMasterSwitchNeeded = False
                End Select

            End If
            Return _isMasterSwitchNeeded
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This method checks the tx traffic condition
    ''' </summary>
    ''' <param name="p_localDesiredHSSOperState">desired local HSS state</param>
    ''' <param name="p_remoteDesiredHSSOperState">desired remote HSS state</param>
    ''' <returns> true/false: true if TX traffic needs to be disable
    '''                       false if TX traffic needs to be enable </returns>
    ''' <remarks></remarks>
    Friend Function IsTxDisabled(ByVal p_localDesiredHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates, ByVal p_remoteDesiredHSSOperState As WmuxCommonCS.GlobalConsts.eHSSOperatingStates) As Boolean
        Dim _txDisableNeeded As Boolean
        Dim _extPulseDetectionCondition As WmuxCommonCS.GlobalConsts.eHSSExtPulsesDetectionStatus
        Dim _extPulseDetectionConditionRmt As WmuxCommonCS.GlobalConsts.eHSSExtPulsesDetectionStatus
        Try
            ' Four independent checks follow; any of them can set True and none sets it back, so
            ' the result is the OR of all four. Each check reads the detection status of the same
            ' site whose desired state it tests.
            _txDisableNeeded = False
            'Case for external input pulse detection 
            '1)   Remote Going to Master external pulse is getting detected at Local.
            '2)   Local Going to Master External pulse is getting detected at Remote end.
            If (p_localDesiredHSSOperState = WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER) Then
                If WmuxBusinessLogic.Link.LocalSiteReflector IsNot Nothing _
                    AndAlso WmuxBusinessLogic.Link.LocalSiteReflector.HSSState IsNot Nothing Then
                    _extPulseDetectionCondition = WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.ExternalPulsesDetectionStatus
                Else
                    ' A missing reflector or HSSState maps to ERROR, which no Case list includes,
                    ' so that site never forces TX to be disabled.
                    _extPulseDetectionCondition = GlobalConsts.eHSSExtPulsesDetectionStatus.ERROR
                End If
                Select Case _extPulseDetectionCondition
                    ' A desired MASTER state reacts to any master, slave or conflicting pulse
                    ' detection. Example: local desired MASTER with CONFLICTING_PULSES_DETECTED
                    ' gives True.
                    Case GlobalConsts.eHSSExtPulsesDetectionStatus.MASTER_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.CONFLICTING_PULSES_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT
                        _txDisableNeeded = True
                End Select

            End If

            If (p_remoteDesiredHSSOperState = WmuxCommonCS.GlobalConsts.eHSSOperatingStates.MASTER) Then
                If WmuxBusinessLogic.Link.RemoteSiteReflector IsNot Nothing _
                    AndAlso WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState IsNot Nothing Then
                    _extPulseDetectionConditionRmt = WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.ExternalPulsesDetectionStatus
                Else
                    _extPulseDetectionConditionRmt = GlobalConsts.eHSSExtPulsesDetectionStatus.ERROR
                End If
                Select Case _extPulseDetectionConditionRmt
                    Case GlobalConsts.eHSSExtPulsesDetectionStatus.MASTER_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.CONFLICTING_PULSES_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT
                        _txDisableNeeded = True
                End Select
            End If

            'Case for Slave External pulse detection
            '1)   Local Going to Slave External Pulse detected at Remote End
            '2)   Slave Going to Slave External Pulse Detected at Local
            If (p_localDesiredHSSOperState = WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE) Then
                If WmuxBusinessLogic.Link.LocalSiteReflector IsNot Nothing _
                    AndAlso WmuxBusinessLogic.Link.LocalSiteReflector.HSSState IsNot Nothing Then
                    _extPulseDetectionCondition = WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.ExternalPulsesDetectionStatus
                Else
                    _extPulseDetectionCondition = GlobalConsts.eHSSExtPulsesDetectionStatus.ERROR
                End If
                ' A desired SLAVE state reacts only to the two slave-pulse statuses. The same
                ' CONFLICTING_PULSES_DETECTED status with local desired SLAVE leaves the result
                ' False.
                Select Case _extPulseDetectionCondition
                    Case GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT
                        _txDisableNeeded = True
                End Select

            End If

            If (p_remoteDesiredHSSOperState = WmuxCommonCS.GlobalConsts.eHSSOperatingStates.SLAVE) Then
                If WmuxBusinessLogic.Link.RemoteSiteReflector IsNot Nothing _
                    AndAlso WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState IsNot Nothing Then
                    _extPulseDetectionConditionRmt = WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.ExternalPulsesDetectionStatus
                Else
                    _extPulseDetectionConditionRmt = GlobalConsts.eHSSExtPulsesDetectionStatus.ERROR
                End If
                Select Case _extPulseDetectionConditionRmt
                    Case GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED, _
                        GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT
                        _txDisableNeeded = True
                End Select
            End If

            Return _txDisableNeeded
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' An exception returns False, which the function's own contract reads as TX staying
            ' enabled.
            Return False
        End Try
    End Function

    Friend Sub closeHSSConfigurationDialog()
        Try
            ' Scenario and reason for checking if m_frmConfigHSSIsOpened==True & then close dialog.
            ' 1. If user e.g Click CANCEL button on DCN page and wizard is closed, we want to be sure that
            '    the HSS Configuration dialogue is not left open.

            If (Me.m_frmConfigHSSIsOpened) Then
                ' Both the open flag and the reference must be set, so a call made after the
                ' dialog is disposed, or when it was never shown, does nothing.
                If (Not (Me.m_frmConfigHSSRef Is Nothing)) Then
                    ' The flag is cleared before Close. Close ends the modal ShowDialog in
                    ' btnConfigHSS_Click, which then reads the dialog's values and disposes it,
                    ' and it forwards changes only if the result is OK.
                    Me.m_frmConfigHSSIsOpened = False
                    Me.m_frmConfigHSSRef.Close()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Sub ResetFlags(ByVal p_succeed As Boolean)
        Try
            ' After a successful apply, the baseline moves to the checkbox so that later toggles
            ' are judged against the applied state. After a failure, the old baseline stays and
            ' the box still reads as changed.
            If (p_succeed) Then
                Me.m_IsHSSEnabled = Me.chkHSSEnabled.Checked
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Properties"


    ''' <summary>
    ''' Cleared together with TxDisabled and HSSResyncTxDisabled in InitPageData; otherwise these
    ''' three only store whatever callers assign.
    ''' </summary>
    Friend Property HSSConfigurationChanged() As Boolean
        Get
            Return Me.m_HSSConfigurationChanged
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HSSConfigurationChanged = Value
        End Set
    End Property
    Friend Property TxDisabled() As Boolean
        Get
            Return Me.m_TxDisabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_TxDisabled = Value
        End Set
    End Property
    Friend Property HSSResyncTxDisabled() As Boolean
        Get
            Return Me.m_HSSResyncTxDisabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HSSResyncTxDisabled = Value
        End Set
    End Property

    Friend Property IsHSSEnabled() As Boolean
        Get
            Return Me.m_IsHSSEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsHSSEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' This property is read-only; only btnConfigHSS_Click and InitPageData change the value behind
    ''' it.
    ''' </summary>
    Friend ReadOnly Property IsHSSOperationStateDirty() As Boolean
        Get
            Return Me.m_isHSSOperationStateDirty
        End Get
    End Property

    Friend ReadOnly Property IsHSSRfpDirty() As Boolean
        Get
            Return Me.m_isHSSRfpDirty
        End Get
    End Property

    ''' <summary>
    ''' InitPageData does not reset this counter or ResyncOn, HSSRfpValueChanged and
    ''' RFPUpdateCounter below, so their values carry over when the page is initialised again.
    ''' </summary>
    Friend Property InstallCounter() As Integer
        Get
            Return Me.m_HSSInstallCounter
        End Get
        Set(ByVal Value As Integer)
            Me.m_HSSInstallCounter = Value
        End Set
    End Property

    Friend Property ResyncOn() As Boolean
        Get
            Return Me.m_HSSResyncOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HSSResyncOn = Value
        End Set
    End Property

    Friend Property HSSRfpValueChanged() As Boolean
        Get
            Return Me.m_HSSRfpValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HSSRfpValueChanged = Value
        End Set
    End Property

    Friend Property RFPUpdateCounter() As Integer
        Get
            Return Me.m_HSSRfpUpdateCounter
        End Get
        Set(ByVal Value As Integer)
            Me.m_HSSRfpUpdateCounter = Value
        End Set
    End Property


    ''' <summary>
    ''' This property indicates if the HSS is supported on the local site
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property HSSSupportedLocal() As Boolean
        Get

            ' A missing product ID counts as not supported, not as an error.
            If Not (WmuxBusinessLogic.Link.LocalProductId Is Nothing) AndAlso WmuxBusinessLogic.Link.LocalProductId.HSSSupported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Friend ReadOnly Property HSSSupportedRemote() As Boolean
        Get
            If Not (WmuxBusinessLogic.Link.RemoteProductId Is Nothing) AndAlso WmuxBusinessLogic.Link.RemoteProductId.HSSSupported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' This property indicates whether the HSS is enabled or not
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property LocalHSSActive() As Boolean
        Get
            LocalHSSActive = False
            ' Active means any operating state other than DISABLED. This is wider than
            ' GetHSSEnabled: a site in RECEIVING is active here but not enabled there.
            If WmuxBusinessLogic.Link.LocalSiteReflector IsNot Nothing _
                AndAlso WmuxBusinessLogic.Link.LocalSiteReflector.HSSState IsNot Nothing _
                AndAlso WmuxBusinessLogic.Link.LocalSiteReflector.HSSState.CurrentOperatingState <> WmuxCommonCS.GlobalConsts.eHSSOperatingStates.DISABLED Then
                LocalHSSActive = True
            End If
        End Get
    End Property

    Friend ReadOnly Property RemoteHSSActive() As Boolean
        Get
            RemoteHSSActive = False
            If WmuxBusinessLogic.Link.RemoteSiteReflector IsNot Nothing _
                AndAlso WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState IsNot Nothing _
                AndAlso WmuxBusinessLogic.Link.RemoteSiteReflector.HSSState.CurrentOperatingState <> WmuxCommonCS.GlobalConsts.eHSSOperatingStates.DISABLED Then
                RemoteHSSActive = True
            End If
        End Get
    End Property

    ''' <summary>
    ''' InitPageData sets this value; within this page nothing else refreshes it.
    ''' </summary>
    Friend Property CurrentRFPValue() As WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes
        Get
            Return Me.m_currentRFPValue
        End Get
        Set(ByVal value As WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes)
            Me.m_currentRFPValue = value
        End Set
    End Property

    ''' <summary>
    ''' This method will check is the community type is MASTER then the Master site should support
    ''' the HSS P2. Also, if the community type is SLAVE then the Slave site should support the HSS P2
    ''' </summary>
    ''' <returns>true/false: if HSS P2 supported then true else False</returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property HSSP2SupportedMaster() As Boolean
        Get
            ' The product ID is chosen by which community is master: local master checks the local
            ' product ID's HSSP2Supported, and remote master checks the remote one. A missing
            ' product ID gives False.
            If WmuxBusinessLogic.Link.LocalSiteReflector.MasterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.eLocalSiteCommunityType Then
                If Not (WmuxBusinessLogic.Link.LocalProductId Is Nothing) AndAlso WmuxBusinessLogic.Link.LocalProductId.HSSP2Supported Then
                    Return True
                Else
                    Return False
                End If
            ElseIf WmuxBusinessLogic.Link.LocalSiteReflector.MasterCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.eRemoteSiteCommunityType Then
                If Not (WmuxBusinessLogic.Link.RemoteProductId Is Nothing) AndAlso WmuxBusinessLogic.Link.RemoteProductId.HSSP2Supported Then
                    Return True
                Else
                    Return False
                End If
            Else
            End If
        End Get
    End Property

#End Region

End Class
