' Drives a modal wizard that installs or configures a two-site link. It registers the optional
' page panels that the two products support and hosts each one in its wizard page. It then routes
' the wizard control's display, validation, summary and button events to per-page logic, which
' writes desired values to the local and remote site reflectors. Each validation step also returns
' a 1-based next-page position from GetWizardPageIndex, so it decides where the wizard goes. HSS
' and BRS changes that make the link resynchronise start a shared Windows Forms timer; its ticks
' count toward timeouts, interrupt services once, and end in a jump to the services page or the
' summary. Init registers pages, subscribes and shows the dialog modally, while Dispose removes
' the subscriptions, stops configuration monitoring and disposes the form.
#Region "Imports Statements"
#Region ".Net Imports"

Imports System.ComponentModel
Imports System.Runtime.Remoting.Messaging
Imports System.Threading

#End Region

#Region "Wmux Imports"

Imports WmuxCommonCS
Imports WmuxCommonCS.BLConsts
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxMVCInterfaces
Imports WmuxSnmpMng
Imports BraveRo
Imports BraveRo.AlertsManager

Imports WizardControl

#End Region

#End Region

Partial Public Class CWizardMgr
    Inherits CSubWizardMgr
    Implements IDisposable


#Region "Constants"
    ''' <summary>
    ''' Tick period in milliseconds of the shared resync timer while an HSS change runs; HSS
    ''' timeouts are counted in ticks of this length, so a 13-tick limit is roughly 13 seconds.
    ''' </summary>
    Private Const HSS_RESYNC_TIMER_INTERVAL As Integer = 1000
    ''' <summary>
    ''' Progress bar maximum that startHSSProcess uses for a resync; an RFP-only update uses 14
    ''' instead. Each tick steps the bar and wraps it back to 0 after it reaches the maximum.
    ''' </summary>
    Private Const HSS_RESYNC_PROGRESS_BAR_MAX As Integer = 15
    ''' <summary>
    ''' Tick period in milliseconds for a BRS resync; BRSResyncTimer_Tick counts ticks of this
    ''' length against its installation and configuration limits.
    ''' </summary>
    Private Const BRS_RESYNC_TIMER_INTERVAL As Integer = 1000
#End Region


#Region "Members"

    '*******************************************************************************************************
    'Module Name:    WmuxWizard
    'Class Name:     CWizardMgr
    'Attribute:      public
    'Base Class:     CSubWizardMgr
    'Description:    WmuxWizard manager class
    '*******************************************************************************************************
#Region ".Net Members"
#End Region

#Region "WmuxWizard  Members"
    ''' <summary>
    ''' The link wizard form that receives most page-specific work; Finalize disposes it and sets it
    ''' to Nothing. It stays Nothing when its creation in the constructor throws.
    ''' </summary>
    Protected WithEvents m_wizard As LinkWiz
    ''' <summary>
    ''' The wizard control hosted by m_wizard; page events and the Back, Next and Cancel buttons are
    ''' reached through this reference.
    ''' </summary>
    Private WithEvents m_wizardControl As WizardControl.Wizard
    ''' <summary>
    ''' Set by HSSConfigurationChanged on a configuration master switch and by SetChannelBandwidth
    ''' on a configuration CBW change, so that the next validation goes straight to the summary.
    ''' ValidateHSSWizardPage consumes and clears it, and SetBSRData uses it to let the BRS page
    ''' advance while a resync is on.
    ''' </summary>
    Protected Friend m_jumpToSummaryPage As Boolean = False
    ''' <summary>
    ''' Raised when validation starts an HSS process instead of leaving the page; stopHSSProcess
    ''' clears it and jumps to the services page once the process succeeds, and
    ''' ValidateHSSWizardPage keeps HSSConfigurationChanged set while it is raised.
    ''' </summary>
    Protected Friend m_jumpToNextPage As Boolean = False

    ''' <summary>
    ''' Label text for the channel bandwidth row of the summary page, used in both the full and the
    ''' reduced summary.
    ''' </summary>
    Protected SUMMARY_CBW_TITLE As String = WmuxCommonCS.GlobalResource.frmMDITxt_lblCBWDescription
    ''' <summary>
    ''' MHz unit text followed by an ellipsis, appended after the formatted frequency in the probing
    ''' and transmitting BRS status messages.
    ''' </summary>
    Private MHz As String = GlobalResource.genTxtMHzUnits & "..."

#End Region
#End Region

#Region "Constructor"

    '*****************************************************************************************************
    'Procedure Name: New
    'Description:    Creates the link wizard and keeps its wizard control
    '*****************************************************************************************************
    Public Sub New(ByRef p_BLCLAdapter As ICommunicationAdapter, ByRef p_pLocalLQ As CPER.PER(), ByRef p_pRemoteLQ As CPER.PER(), _
                   ByRef p_info As Info, ByVal p_operation As eOperation, ByVal p_managerName As String, _
                   ByVal p_companyName As String, ByVal p_readOnlyMode As Boolean, ByVal p_encMACAddress As String)
        ' The language requires base construction first; info, operation and read-only mode go to
        ' the base, and every argument is then passed on to the LinkWiz form.
        MyBase.New(p_info, p_operation, p_readOnlyMode)
        Try
            ' A failure here is logged and swallowed, leaving both m_wizard and m_wizardControl as
            ' Nothing.
            m_wizard = New LinkWiz(p_BLCLAdapter, p_operation, p_pLocalLQ, p_pRemoteLQ, p_managerName, p_companyName, p_info, p_readOnlyMode, p_encMACAddress)
            ' Cached so that the event wiring and button updates below all reach the same control
            ' instance the form hosts.
            m_wizardControl = m_wizard.WizardControl
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

#End Region

#Region "Properties"

    '*****************************************************************************************************
    'Procedure Name: WizardPages
    'Parameters:     None
    'Returns:        Hashtable :  WizardPages
    'Description:    WizardPages implementation.
    '*****************************************************************************************************
#Region ".Net properties"

#End Region

#Region "WmuxWizard  properties"
    ''' <summary>
    ''' Exposes the page table keyed by eWizardPages; its values are the page panels created in
    ''' InitWizardPagesTable.
    ''' </summary>
    Friend ReadOnly Property WizardPages() As Hashtable
        Get
            Return m_wizardPages
        End Get
    End Property

    '*****************************************************************************************************
    'Procedure Name: IsResyncOn
    'Parameters:      None
    'Returns:       Boolean :  IsResyncOn value
    'Description:    IsResyncOn implementation.
    '*****************************************************************************************************

    Private ReadOnly Property IsResyncOn() As Boolean
        Get
            ' Any single source of resync makes the property True: the wizard's old or ACS flags,
            ' the HSS panel's resync or Tx-disabled flags, or the BRS panel's resync flag. Panels
            ' that were never created are skipped.
            Dim retVal As Boolean
            retVal = (m_wizard.OldReSynchOn OrElse m_wizard.ACSReSynchOn)
            If HSSPanel IsNot Nothing Then
                retVal = (retVal OrElse (HSSPanel.ResyncOn OrElse HSSPanel.HSSResyncTxDisabled))
            End If
            If BRSPanel IsNot Nothing Then
                retVal = (retVal OrElse BRSPanel.ResyncOn)
            End If

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Returns the TDM backup panel through its interface so callers treat the single and multi
    ''' variants alike; Nothing when neither variant was registered because the products lack
    ''' support.
    ''' </summary>
    Protected ReadOnly Property TDMBackupPanel() As BraveRo.Interfaces.ITdmBackupPanel
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPTDMPackup) Then
                Return CType(m_wizardPages(eWizardPages.eWPTDMPackup), BraveRo.Interfaces.ITdmBackupPanel)
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#End Region

#Region "Events"

#Region ".Net Events"

#End Region

#Region "WmuxWizard  Events"

#End Region

#End Region

#Region "Methods"

#Region ".Net Methods"

#End Region

#Region "WmuxWizard  Methods"

#End Region

#End Region

#Region "MustOverride Methods"

#End Region

#Region "Virtual Methods"
#Region ".Net Methods"

    '*****************************************************************************************************
    'Procedure Name: UpdateWizardButtons
    'Parameters:    sender, back/next/cancel enabled states
    'Returns:       None
    'Description:    Update wizard control buttons
    '*****************************************************************************************************
    Public Overrides Sub UpdateWizardButtons(ByVal sender As Object, ByVal p_backEnabledState As Boolean, ByVal p_nextEnabledState As Boolean, ByVal p_cancelEnabledState As Boolean)
        ' Each button is null-checked on its own, so a missing button does not stop the others
        ' from being updated; exceptions are logged and not raised to the caller.
        Try
            If m_wizardControl IsNot Nothing Then
                If Not (m_wizardControl.BackButton Is Nothing) Then
                    m_wizardControl.BackButton.Enabled = p_backEnabledState
                End If

                If Not (m_wizardControl.NextButton Is Nothing) Then
                    m_wizardControl.NextButton.Enabled = p_nextEnabledState
                End If

                If Not (m_wizardControl.CancelButton Is Nothing) Then
                    m_wizardControl.CancelButton.Enabled = p_cancelEnabledState
                End If

            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub
#End Region

#Region "WmuxWizard Methods"
    '*****************************************************************************************************
    'Procedure Name: BarConditions
    'Parameters:    bEvaluated, bForced
    'Returns:      None
    'Description:  Updates the wizard status bar conditions
    '*****************************************************************************************************
    Public Overrides Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False)
        ' Passes both flags unchanged to the form. Callers here use (False, True) after a page is
        ' displayed, (False, False) on Back and on mode-switch transitions, and (True, False) once
        ' TDM evaluation finishes.
        m_wizard.BarConditions(bEvaluated, bForced)
    End Sub

    '*****************************************************************************************************
    'Procedure Name: InitWizardPagesTable
    'Parameters:      None
    'Returns:      None
    'Description:    Initiate wizard pages table
    '*****************************************************************************************************
    Protected Overridable Sub InitWizardPagesTable()
        Try
            ' Registers one panel per feature, keyed by page. The HSS, services and TDM parameter
            ' panels are added unconditionally, and the rest depend on site capabilities.
            ' Hashtable.Add throws for a key already present, so a second call stops at the first
            ' Add and the exception is logged.
            Dim newPage As CPagePanel

            newPage = New Forms.HSS.CPagePanelHSS(Me)
            m_wizardPages.Add(eWizardPages.eWPHSS, newPage)

            ' Cascaded support on both sites takes priority over plain TDM backup, so at most one
            ' TDM backup panel is registered under this key.
            If Link.LocalProductId.CascadedSupported AndAlso Link.RemoteProductId.CascadedSupported Then
                newPage = New CPagePanelTDMBackupMulti(Me)
                CType(newPage, CPagePanelTDMBackupMulti).Supported = True
                m_wizardPages.Add(eWizardPages.eWPTDMPackup, newPage)
            ElseIf Link.LocalProductId.TDMBackupSupported AndAlso Link.RemoteProductId.TDMBackupSupported Then
                newPage = New CPagePanelTDMBackup(Me)
                CType(newPage, CPagePanelTDMBackup).Supported = True
                m_wizardPages.Add(eWizardPages.eWPTDMPackup, newPage)
            End If

            ' The BRS page only needs the local product to be high resolution, unlike the paired
            ' checks above that require both sites.
            If Link.LocalProductId.IsHighResolution Then
                newPage = New CPagePanelBRS(Me)
                CType(newPage, CPagePanelBRS).BRSSupported = True
                m_wizardPages.Add(eWizardPages.eWPBRS, newPage)
            End If


            If m_wizard.AntennaGainSupported Then
                newPage = New CPagePanelAntennaGain(Me)
                CType(newPage, CPagePanelAntennaGain).AntennaGainSupported = True
                m_wizardPages.Add(eWizardPages.eWPAntennaGain, newPage)
            End If

            ' The Supported flags set here are what ConnectSupportedPages checks before it hosts
            ' each panel.
            newPage = New CPagePanelServices(Me)
            CType(newPage, CPagePanelServices).Supported = True
            m_wizardPages.Add(eWizardPages.eWPServices, newPage)

            newPage = New CPagePanelTDMParameters(Me)
            CType(newPage, CPagePanelTDMParameters).Supported = True
            m_wizardPages.Add(eWizardPages.eWPTDMParams, newPage)

            ' VS Access controls
            If Link.LocalProductId.IsVSAccessProduct AndAlso Link.RemoteProductId.IsVSAccessProduct Then
                ' Both sites must be VS Access products; ConnectSupportedPages then replaces the
                ' standard services and TDM parameter panels with this one on the services page.
                newPage = New CPagePanelServicesACC(Me)
                CType(newPage, CPagePanelServicesACC).Supported = True
                m_wizardPages.Add(eWizardPages.eWPAccessServices, newPage)
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Protected Overridable Sub ConnectSupportedPages()
        Try
            ' A missing or empty table hosts nothing; each registered key moves its panel into the
            ' matching wizard page's Controls collection.
            If m_wizardPages IsNot Nothing AndAlso m_wizardPages.Count > 0 Then

                For Each pageIndex As eWizardPages In m_wizardPages.Keys
                    Select Case pageIndex
                        Case eWizardPages.eWPHSS
                            If Not (HSSPanel Is Nothing) Then
                                m_wizard.wpHSS.Controls.Add(HSSPanel)
                            End If

                        Case eWizardPages.eWPTDMPackup
                            If (Not TDMBackupPanel Is Nothing AndAlso TDMBackupPanel.Supported) Then
                                ' The interface hides the concrete type, so IsMulti chooses the
                                ' cast before the panel is added as a control.
                                If TDMBackupPanel.IsMulti Then
                                    m_wizard.wpTDMBackup.Controls.Add(CType(TDMBackupPanel, CPagePanelTDMBackupMulti))
                                Else
                                    m_wizard.wpTDMBackup.Controls.Add(CType(TDMBackupPanel, CPagePanelTDMBackup))
                                End If
                            End If

                        Case eWizardPages.eWPBRS
                            If (Not BRSPanel Is Nothing AndAlso BRSPanel.BRSSupported) Then
                                m_wizard.wpBRS.Controls.Add(BRSPanel)
                            End If


                        Case eWizardPages.eWPAntennaGain
                            If (Not AntennaGainPanel Is Nothing AndAlso AntennaGainPanel.AntennaGainSupported) Then
                                m_wizard.wpAntennaGain.Controls.Add(AntennaGainPanel)
                            End If

                        Case eWizardPages.eWPServices
                            If (Not ServicesPanel Is Nothing AndAlso ServicesPanel.Supported) Then
                                m_wizard.wpMCServices.Controls.Add(ServicesPanel)
                            End If

                        Case eWizardPages.eWPTDMParams
                            If (Not TDMParamsPanel Is Nothing AndAlso TDMParamsPanel.Supported) Then
                                m_wizard.wpMCTdmParameters.Controls.Add(TDMParamsPanel)
                            End If

                        Case eWizardPages.eWPAccessServices
                            If (Not AccServicesPanel Is Nothing AndAlso AccServicesPanel.Supported) Then
                                ' Clearing both pages removes any standard services or TDM
                                ' parameter panel already added, leaving only the access services
                                ' panel on the services page.
                                m_wizard.wpMCServices.Controls.Clear()
                                m_wizard.wpMCTdmParameters.Controls.Clear()
                                m_wizard.wpMCServices.Controls.Add(AccServicesPanel)
                            End If
                    End Select
                Next
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    '*****************************************************************************************************
    'Procedure Name: AddHandlers
    'Parameters: None
    'Returns:      None
    'Description:  Wizard manager add handlers
    '*****************************************************************************************************
    Protected Overridable Sub AddHandlers()
        Try
            ' Basic data handlers are attached first and do not depend on which pages exist.
            AddBasicDataHandlers()

            If Not HSSPanel Is Nothing Then
                ' Load events from the form are wired only for panels that exist, because their
                ' handlers call straight into those panels.
                AddHandler m_wizard.LoadHSSSettings, AddressOf OnLoadHSSSettings
            End If

            If Not ServicesPanel Is Nothing Then
                AddHandler m_wizard.LoadServices, AddressOf OnLoadServicesPage
            End If

            If Not m_wizardControl Is Nothing Then
                ' These four handlers carry the page flow. BeforePageDisplayed loads page data,
                ' ValidatePage writes settings and picks the next page, AfterPageDisplayed sets
                ' banner and focus, and BeforeSummaryPageDisplayed fills the summary text.
                AddHandler m_wizardControl.BeforePageDisplayedEvent, AddressOf Me.Wizard_BeforePageDisplayed
                AddHandler m_wizardControl.AfterPageDisplayedEvent, AddressOf Me.Wizard_AfterPageDisplayed
                AddHandler m_wizardControl.ValidatePageEvent, AddressOf Me.Wizard_ValidatePage
                AddHandler m_wizardControl.BeforeSummaryPageDisplayedEvent, AddressOf Me.Wizard_BeforeSummaryPageDisplayed
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub
    Protected Overridable Sub RemoveHandlers()
        Try
            ' Covers what AddHandlers attached plus the timer and button handlers added at run
            ' time. RemoveHandler for a delegate that was never attached has no effect, so each
            ' removal runs without first checking that the matching add happened.
            RemoveBasicDataHandlers()

            ' The resync timer only exists once an HSS or BRS process has started.
            If (Not m_resyncTimer Is Nothing) Then
                RemoveHandler m_resyncTimer.Tick, AddressOf ResyncTimer_Tick
            End If

            If Not (m_wizard Is Nothing) Then
                RemoveHandler m_wizard.LoadHSSSettings, AddressOf OnLoadHSSSettings
                RemoveHandler m_wizard.LoadServices, AddressOf OnLoadServicesPage
            End If

            If Not m_wizardControl Is Nothing Then
                RemoveHandler m_wizardControl.BeforePageDisplayedEvent, AddressOf Me.Wizard_BeforePageDisplayed
                RemoveHandler m_wizardControl.AfterPageDisplayedEvent, AddressOf Me.Wizard_AfterPageDisplayed
                RemoveHandler m_wizardControl.ValidatePageEvent, AddressOf Me.Wizard_ValidatePage
                RemoveHandler m_wizardControl.BeforeSummaryPageDisplayedEvent, AddressOf Me.Wizard_BeforeSummaryPageDisplayed
            End If

            removeWizardControlButtonsHandlers()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub AddBasicDataHandlers()
        Try
            ' Removing first keeps each handler attached at most once, since RefreshConnection can
            ' call this again after every reconnection.
            RemoveBasicDataHandlers()
            AddHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
            AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted

            ' Both sites report into the same handler, so each site's finished evaluation
            ' refreshes the labels and buttons.
            AddHandler Link.LocalSiteReflector.TDMEvaluationFinished, AddressOf TDMEvaluationFinished
            AddHandler Link.RemoteSiteReflector.TDMEvaluationFinished, AddressOf TDMEvaluationFinished
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub RemoveBasicDataHandlers()
        Try
            ' Without a link manager there is nothing to detach, and the reflector subscriptions
            ' below are skipped too.
            If Link.LinkManager Is Nothing Then
                Return
            End If

            RemoveHandler Link.LinkManager.DeviceMonitorDataUpdated, AddressOf DeviceMonitorDataUpdated
            RemoveHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted

            RemoveHandler Link.LocalSiteReflector.TDMEvaluationFinished, AddressOf TDMEvaluationFinished
            RemoveHandler Link.RemoteSiteReflector.TDMEvaluationFinished, AddressOf TDMEvaluationFinished
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub
    '*****************************************************************************************************
    'Procedure Name: addWizardControlButtonsHandlers()
    'Parameters: None
    'Returns:      None
    'Description:  Add back/next/cancel buttons handlers
    '*****************************************************************************************************
    Private Sub addWizardControlButtonsHandlers()
        Try
            ' Remove-then-add stops click handlers from stacking, because this runs on every visit
            ' to the System page.
            removeWizardControlButtonsHandlers()
            AddHandler m_wizardControl.BackButton.Click, AddressOf WizardControl_BackButtonClicked
            AddHandler m_wizardControl.NextButton.Click, AddressOf WizardControl_NextButtonClicked
            AddHandler m_wizardControl.CancelButton.Click, AddressOf WizardControl_CancelButtonClicked
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub
    '*****************************************************************************************************
    'Procedure Name: removeWizardControlButtonsHandlers()
    'Parameters: None
    'Returns:      None
    'Description:  Remove back/next/cancel buttons handlers
    '*****************************************************************************************************
    Private Sub removeWizardControlButtonsHandlers()
        Try
            If Not (m_wizardControl Is Nothing) Then
                If Not (m_wizardControl.BackButton Is Nothing) Then
                    RemoveHandler m_wizardControl.BackButton.Click, AddressOf WizardControl_BackButtonClicked
                End If

                If Not (m_wizardControl.NextButton Is Nothing) Then
                    RemoveHandler m_wizardControl.NextButton.Click, AddressOf WizardControl_NextButtonClicked
                End If

                If Not (m_wizardControl.CancelButton Is Nothing) Then
                    RemoveHandler m_wizardControl.CancelButton.Click, AddressOf WizardControl_CancelButtonClicked
                End If
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    '*****************************************************************************************************
    'Procedure Name: GetWizardPageIndex
    'Parameters: Wizard Page
    'Returns:      Wizard Page index
    'Description: Get Wizard Page index
    '*****************************************************************************************************
    Protected Function GetWizardPageIndex(ByRef p_wizardPageToQuery As WizardControl.WizardPage, _
                                        ByVal p_bringLastPage As Boolean) As Integer
        ' Returns a 1-based position for e.NextPage or JumpToPage. With p_bringLastPage the query
        ' page is ignored and the children are searched backwards for the last WizardPage,
        ' returning its index plus 2. With five children and the last WizardPage at index 4, the
        ' result is 6, one past that page, which callers use to go to the summary.
        Try
            Dim retInt As Integer = -1
            If Not (m_wizardControl Is Nothing) AndAlso Not (m_wizardControl.Controls Is Nothing) Then
                If (p_bringLastPage) Then
                    For index As Integer = m_wizardControl.Controls.Count - 1 To 0 Step -1
                        If (TypeOf (m_wizardControl.Controls(index)) Is WizardControl.WizardPage) Then
                            retInt = index + 2
                            Exit For
                        End If
                    Next
                Else
                    If Not p_wizardPageToQuery Is Nothing AndAlso Not p_wizardPageToQuery.Name Is Nothing Then
                        ' IndexOf plus 1: a page at child index 2 yields 3, and a page not among
                        ' the children yields 0. A page that is Nothing or has no Name leaves the
                        ' result at -1.
                        retInt = m_wizardControl.Controls.IndexOf(p_wizardPageToQuery) + 1
                    End If
                End If
            End If

            GetWizardPageIndex = retInt
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            ' -1 on any exception, the same result as when the control or its children are
            ' missing.
            GetWizardPageIndex = -1
        End Try
    End Function

    '*****************************************************************************************************
    'Procedure Name: BeforeSystemPageDisplayed
    'Parameters: beforeParamsLoading - indicates if the check is called before loading link params
    'Returns:      None
    'Description: Before System Page displayed
    '*****************************************************************************************************
    Protected Sub BeforeSystemPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        Try
            ' Page data is prepared before the button handlers are attached, so from the System
            ' page on, Back, Next and Cancel stop TDM evaluation.
            m_wizard.beforeSystemPageDisplayed(p_beforeParamsLoading)
            addWizardControlButtonsHandlers()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub InitResyncTimer(ByVal p_interval As Integer)
        Try
            ' The timer and its Tick handler are created once and shared by HSS and BRS; later
            ' calls only change the interval.
            If m_resyncTimer Is Nothing Then
                m_resyncTimer = New System.Windows.Forms.Timer
                AddHandler m_resyncTimer.Tick, AddressOf ResyncTimer_Tick
            End If

            m_resyncTimer.Interval = p_interval
            ' The timer is left disabled here; startHSSProcess and StartBRSResync switch it on and
            ' disable Back and Next at that point.
            m_resyncTimer.Enabled = False
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub CheckReadOnlyMode()

        Try
            ' The mode is pushed to the services panel only when it is True.
            If ReadOnlyMode Then
                ServicesPanel.ReadOnlyMode = ReadOnlyMode
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    '*****************************************************************************************************
    'Procedure Name: Init
    'Parameters: owner
    'Returns:      None
    'Description:  Wizard manager init
    '*****************************************************************************************************
    Public Sub Init(ByVal owner As IWin32Window)
        Try
            ' Order matters: panels must be registered before they are hosted, and hosted before
            ' AddHandlers checks which panels exist.
            InitWizardPagesTable()
            ConnectSupportedPages()
            AddHandlers()


            If Not (Link.LinkManager Is Nothing) Then
                ' Configuration monitoring for both sites starts before the dialog opens; Finalize
                ' stops it.
                Link.LinkManager.StartConfigMonitor(eCommunityType.eBoth)
            End If

            CheckReadOnlyMode()

            ' ShowDialog is modal, so Init does not return until the wizard closes; all later work
            ' happens in the event handlers wired above.
            m_wizard.ShowDialog(owner)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    '*****************************************************************************************************
    'Procedure Name: RefreshConnection
    'Parameters:      p_Connected
    'Returns:      None
    'Description:  Refresh connection
    '*****************************************************************************************************
    Public Sub RefreshConnection(ByVal p_Connected As Boolean)
        Try
            'Monitor
            If (p_Connected) Then
                ' On reconnection, monitoring resumes only while some resync is in progress;
                ' otherwise the method returns without re-attaching anything.
                If (Not IsResyncOn) Then
                    Exit Sub
                End If
                AddBasicDataHandlers()

                m_wizard.RadioView.StartMonitor()

            Else
                ' Monitor
                RemoveBasicDataHandlers()
                ' Disconnection detaches the basic data handlers and stops the radio view monitor
                ' whatever the resync state.
                m_wizard.RadioView.StopMonitor(False)
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub


    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
        Try
            ' The event can arrive on another thread; the call re-posts itself to the form's
            ' thread with the same arguments and returns, so the code below runs on the UI thread.
            If (m_wizard.InvokeRequired) Then
                m_wizard.BeginInvoke(New BraveRo.TransitionCompletedHandler(AddressOf TransitionCompleted), New Object() {sender, e})
                Exit Sub
            End If

            Dim actionToPerform As CBLStateMachine.EventID

            ' EventID is mapped onto the state machine's enum. Only connect, start, switch to
            ' normal mode and switch to Tx constellation test signal mode act here; the other
            ' listed events do nothing.
            actionToPerform = CType(e.EventID, CBLStateMachine.EventID)
            Select Case actionToPerform
                Case CBLStateMachine.EventID.eOpEvent_CONNECT
                    ' A connect or start transition closes the wizard asynchronously unless some
                    ' resync is running, and the TDM quality scale is cleared in both cases.
                    If (Not IsResyncOn) Then
                        CallCloseWizardWithCallback()
                    End If
                    ClearTDMQualityScale()
                Case CBLStateMachine.EventID.eOpEvent_START
                    If (Not IsResyncOn) Then
                        CallCloseWizardWithCallback()
                    End If
                    ClearTDMQualityScale()
                Case CBLStateMachine.EventID.eOpEvent_STOP
                Case CBLStateMachine.EventID.eOpEvent_SWITCH_2_NORMAL_MODE
                    BarConditions(False, False)
                Case CBLStateMachine.EventID.eOpEvent_OM_SEND_LINK_PARAMS
                Case CBLStateMachine.EventID.eOpEvent_INSTALLED
                Case CBLStateMachine.EventID.eOpEvent_SWITCH_2_EXTENDED_MODE
                Case CBLStateMachine.EventID.eOpEvent_SWITCH_2_TX_CONSTEL_TEST_SIGNAL_MODE
                    BarConditions(False, False)
                Case CBLStateMachine.EventID.eOpEvent_SWITCH_TDM_BACKUP_MODE
                Case CBLStateMachine.EventID.eOpEvent_SWITCH_2_LOOPBACK_TEST
                Case CBLStateMachine.EventID.eOpEvent_RETEST
                Case CBLStateMachine.EventID.eOpEvent_RF_DRIVER_CONFIG_CHANGE
            End Select

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub DeviceMonitorDataUpdated(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)

        Try
            ' Same marshalling as TransitionCompleted: the update is re-posted to the form's
            ' thread before any control is touched.
            If (m_wizard.InvokeRequired) Then
                m_wizard.BeginInvoke(New BraveRo.DeviceMonitorDataUpdatedHandler(AddressOf DeviceMonitorDataUpdated), New Object() {sender, e})
                Exit Sub
            End If

            ' Keeps radio view column headers 1 and 2 equal to the local and remote site names.
            ' Each header is rewritten only when its text differs, and a view with too few columns
            ' is left alone.
            If (Not m_wizard.RadioView Is Nothing AndAlso Not m_wizard.RadioView.RadioView Is Nothing) Then
                If (Not m_wizard.RadioView.RadioView.Columns Is Nothing AndAlso m_wizard.RadioView.RadioView.Columns.Count > 1) Then
                    If (m_wizard.RadioView.RadioView.Columns(1).Text <> CType(Link.LocalSiteReflector, CDeviceReflection).Name) Then
                        m_wizard.RadioView.RadioView.Columns(1).Text = CType(Link.LocalSiteReflector, CDeviceReflection).Name
                    End If
                End If
                If (Not m_wizard.RadioView.RadioView.Columns Is Nothing AndAlso m_wizard.RadioView.RadioView.Columns.Count > 2) Then
                    If (m_wizard.RadioView.RadioView.Columns(2).Text <> CType(Link.RemoteSiteReflector, CDeviceReflection).Name) Then
                        m_wizard.RadioView.RadioView.Columns(2).Text = CType(Link.RemoteSiteReflector, CDeviceReflection).Name
                    End If
                End If

            End If

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Protected Overridable Sub Wizard_BeforePageDisplayed(ByVal sender As Object, ByVal e As WizardPageDisplayedEventArgs)
        Try
            Dim beforeParamsLoading As Boolean

            ' The handler makes two passes over the page name. The first, with beforeParamsLoading
            ' True, runs each page's load logic; the second, with False, handles the follow-ups
            ' that only System and DFS channels need, so DFS channels is called once with each
            ' flag.
            beforeParamsLoading = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            Select Case e.Page.Name
                Case m_wizard.wpSystem.Name
                    BeforeSystemPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpDFSChannels.Name
                    m_wizard.beforeDFSChannelsPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpTDMParameters.Name
                    ' For TDM parameters and TDM backup, a False result from loading sets
                    ' e.Cancel, so the wizard does not show that page.
                    e.Cancel = Not m_wizard.beforeTDMParametersPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpARAServices.Name
                    m_wizard.beforeARAServicesPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpHSS.Name
                    BeforeHSSPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpTDMBackup.Name
                    e.Cancel = Not BeforeTDMBackupPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpBRS.Name
                    BeforeBRSPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpAntennaGain.Name
                    BeforeAntennaGainPageDisplayed(beforeParamsLoading)

                Case m_wizard.wpMCServices.Name
                    ' On the services page a VS Access product loads the access services panel and
                    ' disables Next when that load fails; other products load the standard
                    ' services panel without affecting navigation.
                    If m_wizard.VsAccessProduct Then
                        e.DisableNext = Not BeforeVsAccessServicesPageDisplayed()
                    Else
                        BeforeServicesPageDisplayed()
                    End If

                Case m_wizard.wpMCTdmParameters.Name
                    BeforeTDMParametersPageDisplayed()
            End Select

            beforeParamsLoading = False

            Select Case e.Page.Name
                Case m_wizard.wpSystem.Name
                    m_wizard.HandleSSIDInfoControl()

                Case m_wizard.wpDFSChannels.Name
                    m_wizard.beforeDFSChannelsPageDisplayed(beforeParamsLoading)

                Case Else
            End Select

            ' (False, True) refreshes the status bar after every page display, whatever page was
            ' shown.
            m_wizard.BarConditions(False, True)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Protected Overridable Sub Wizard_ValidatePage(ByVal sender As Object, ByVal e As WizardPageValidateEventArgs)
        ' Declared outside the Try so that ValidatePage can return the failing control for the
        ' error provider.
        Dim controlToValidate As Control = Nothing

        Try
            Dim errorDescription As String = ""

            Try
                ' Static, so the dirty state survives between validations: the TDM parameter
                ' validators set it ByRef, and the tail of this method reads it to decide whether
                ' services or service parameters must be written.
                Static isTDMParamsDirty As Boolean = False

                ' Read-only mode writes nothing and only steers navigation. With multi-channel
                ' TDM, the services page jumps to the summary when TDM parameters are not relevant
                ' and to the MC TDM parameters page when they are; on the ARA services page the
                ' form checks TDM parameters against the chosen next page. The Finally block still
                ' runs after this Exit Sub.
                If ReadOnlyMode Then
                    If m_wizard.TdmTypeSupportedWithMC Then
                        m_wizard.RemoveOldServicesPages()
                        If e.Page.Name.Equals(m_wizard.wpMCServices.Name) Then
                            If Not ServicesPanel.IsTDMParametersRelevant() Then
                                e.NextPage = GetWizardPageIndex(Nothing, True)
                            Else
                                e.NextPage = GetWizardPageIndex(m_wizard.wpMCTdmParameters, False)
                            End If
                        End If
                    ElseIf e.Page.Name.Equals(m_wizard.wpARAServices.Name) Then
                        m_wizard.checkTDMParametersInReadOnlyMode(e.NextPage)
                    End If
                    Exit Sub
                End If

                ' IsLoaded is lowered before validating; StopBRSResync raises it again when a BRS
                ' resync ends.
                m_wizard.IsLoaded = False
                CType(m_wizardControl, Control).Cursor = System.Windows.Forms.Cursors.WaitCursor
                ' A generic field check runs first. On failure the error provider marks the
                ' control, focus moves there and the page stays, and none of the page-specific
                ' writes below run.
                If Not (m_wizard.ValidatePage(e.Page, controlToValidate, errorDescription)) Then
                    m_wizard.epWizard.SetError(controlToValidate, errorDescription)
                    controlToValidate.Select()
                    e.Valid = False
                    Exit Sub
                Else
                    ' Each page validator writes its own settings and may overwrite e.NextPage;
                    ' its result becomes e.Valid.
                    Select Case e.Page.Name
                        Case m_wizard.wpSystem.Name
                            e.Valid = m_wizard.validateSystemWizardPage(e.NextPage)
                        Case m_wizard.wpDFSChannels.Name
                            e.Valid = m_wizard.validateDFSChannelsWizardPage(e.NextPage, e)
                        Case m_wizard.wpTDMParameters.Name
                            e.Valid = m_wizard.validateTDMParametersWizardPage(e.NextPage, isTDMParamsDirty)
                        Case m_wizard.wpARAServices.Name
                            e.Valid = m_wizard.validateARAServicesWizardPage(e.NextPage)
                        Case m_wizard.wpHSS.Name
                            e.Valid = ValidateHSSWizardPage(e.NextPage, e.Continue)
                        Case m_wizard.wpTDMBackup.Name
                            e.Valid = ValidateTDMBackupPage(e.NextPage)
                        Case m_wizard.wpBRS.Name
                            e.Valid = ValidateBRSPage(e.NextPage, e)
                        Case m_wizard.wpMCServices.Name
                            If m_wizard.VsAccessProduct Then
                                e.Valid = ValidateVsAccessServicesPage(e.NextPage)
                            Else
                                e.Valid = ValidateServicesPage(e.NextPage)
                            End If
                        Case m_wizard.wpMCTdmParameters.Name
                            e.Valid = ValidateTDMParametersPage(e.NextPage, isTDMParamsDirty)
                        Case m_wizard.wpAntennaGain.Name
                            e.Valid = ValidateAntennaGainPage(e.NextPage)
                    End Select

                End If
                ' The form is disabled while settings are written and re-enabled in Finally on
                ' every path.
                m_wizard.Enabled = False

                If (e.Valid) Then
                    ' After a valid page, pages other than the two TDM parameter pages go through
                    ' isSettingParamsNeeded. The classic TDM parameters page writes service
                    ' parameters when its values or the TDM backup panel are dirty, and the MC TDM
                    ' parameters page writes the desired services when dirty; either result
                    ' replaces e.Valid.
                    If Not (e.Page.Name.Equals(m_wizard.wpTDMParameters.Name) OrElse e.Page.Name.Equals(m_wizard.wpMCTdmParameters.Name)) Then
                        m_wizard.isSettingParamsNeeded(e.Valid, e.Page)
                    ElseIf (e.Page.Name.Equals(m_wizard.wpTDMParameters.Name)) Then
                        If (isTDMParamsDirty OrElse (Not TDMBackupPanel Is Nothing AndAlso TDMBackupPanel.IsDirty)) Then
                            e.Valid = m_wizard.setServiceParams()
                        End If
                    ElseIf (e.Page.Name.Equals(m_wizard.wpMCTdmParameters.Name)) Then
                        If isTDMParamsDirty Then
                            e.Valid = SetServices(ServicesPanel.DesiredServices)
                        End If
                    End If

                End If
            Catch exc As Exception
                ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            End Try
        Finally
            m_wizard.Enabled = True
            ' Runs on every exit, including the read-only Exit Sub and the early exit on a field
            ' error, so the form is re-enabled and the cursor restored.
            CType(m_wizardControl, Control).Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub Wizard_AfterPageDisplayed(ByVal sender As Object, ByVal e As WizardPageEventArgs)
        Try
            ' The banner and the form's own after-display logic run first; Next then gets focus
            ' and becomes the AcceptButton, so Enter advances the wizard.
            m_wizard.SetBannerBitmapOnWizardPage(e.Page.Name)
            m_wizard.WizardControl_AfterPageDisplayed(sender, e)
            m_wizard.WizardControl.NextButton.Focus()
            m_wizard.AcceptButton = m_wizard.WizardControl.NextButton
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub CallCloseWizardWithCallback()
        Try
            ' CloseWizard runs asynchronously through the delegate's BeginInvoke; CallBack runs
            ' when it completes.
            Dim delegateHandler As DelegateCloseWizard = New DelegateCloseWizard(AddressOf CloseWizard)
            delegateHandler.BeginInvoke(New AsyncCallback(AddressOf CallBack), Nothing)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub CallBack(ByVal ar As IAsyncResult)
        Try

            ' CloseWizardAfterCallBack runs whenever the form still exists, whichever branch
            ' CloseWizard took; EndInvoke then completes the asynchronous call, and any exception
            ' it throws is ignored.
            If Not (m_wizard Is Nothing) Then
                CloseWizardAfterCallBack()

                Try
                    Dim delegateHandler As DelegateCloseWizard
                    Dim asyncResult As AsyncResult = CType(ar, AsyncResult)
                    delegateHandler = CType(asyncResult.AsyncDelegate, DelegateCloseWizard)
                    delegateHandler.EndInvoke(ar)
                Catch exc As Exception
                End Try
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub CloseWizard()
        Try
            ' Closing proceeds only when no TDM evaluation count is pending, no after-down-service
            ' or rate change is under way, and no resync is running. A visible wizard then stops
            ' ARA handlers, monitoring and TDM evaluation and keeps showing the link-down message,
            ' while a hidden one is closed with OK.
            If m_wizard.NtmrEvaluateCounter = 0 And Not m_wizard.AfterDownService _
                And Not m_wizard.ChangingRate Then
                ' Check if resync is on
                If (IsResyncOn) Then
                    Exit Sub
                End If
                ' keep displaying LinkDown message
                If (m_wizard.Visible) Then
                    m_wizard.removeARAHandlers()
                    ClearTDMQualityScale()
                    m_wizard.RadioView.StopMonitor(True)

                    ' With multi-channel TDM the evaluation runs in the services panel; otherwise
                    ' the form runs it.
                    If m_wizard.TdmTypeSupportedWithMC Then
                        If Not (ServicesPanel Is Nothing) Then
                            ServicesPanel.stopTDMEvaluation()
                        End If
                    Else
                        m_wizard.stopTDMEvaluation()
                    End If
                    m_wizard.Message4LinkDown()
                Else
                    m_wizard.CloseMe(DialogResult.OK)
                End If
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub CloseWizardAfterCallBack()
        Try
            ' Secondary dialogs are closed before the form: the link password dialog, the HSS
            ' configuration dialog together with its alert, and the ring configuration dialog.
            ' None is left open once the wizard closes with OK.
            m_wizard.closeLinkPasswordDialog()

            If (Not HSSPanel Is Nothing) Then
                AlertsManager.CloseAlert(AlertsManager.eSenders.eWizardHSS)
                HSSPanel.CloseHssConfigurationDialog()
            End If

            If (Not ServicesPanel Is Nothing) Then
                ServicesPanel.CloseRingConfigurationDialog()
            End If

            m_wizard.CloseMe(DialogResult.OK)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub ResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' One timer serves both features, so the current page decides which tick logic runs.
            ' On the HSS page the resync flag chooses between the resync tick and the RFP update
            ' tick; on any other page the tick does nothing.
            Dim page As String = m_wizardControl.CurrentPage.Name

            If (page = m_wizard.wpHSS.Name) Then
                If (HSSPanel.ResyncOn) Then
                    HSSResyncTimer_Tick(sender, e)
                Else
                    HSSRfpUpdatingTimer_Tick(sender, e)
                End If

            ElseIf (page = m_wizard.wpBRS.Name) Then
                BRSResyncTimer_Tick(sender, e)
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub Wizard_BeforeSummaryPageDisplayed(ByVal sender As Object, ByVal e As WizardPageSummaryEventArgs)
        Try
            Dim desiredCBWValue As String
            Dim currentRateValue As String
            Dim channelLabel As String = GlobalResource.LinkWizTxt_lblChannel
            Dim frequency As String
            Dim trunksType As eTrunksType
            Dim trunks As Integer
            Dim txtFinishedLabels As Label
            Dim txtFinishedFields As Label

            ' On the summary Cancel is disabled and Back is hidden, so only the forward button
            ' remains usable.
            m_wizardControl.NextButton.Focus()
            m_wizardControl.CancelButton.Enabled = False
            m_wizardControl.BackButton.Visible = False

            e.NameValueIntroduction = "Link Details"

            ' Without the master reflection object, basic data or the master product id, the
            ' summary text is left unchanged.
            If (m_wizard.MasterODUReflectionObj Is Nothing OrElse Link.BasicDataObj Is Nothing) OrElse m_wizard.MasterProductID Is Nothing Then
                Exit Sub
            Else
                ' Products differ in where the values come from. High resolution uses
                ' GetDesiredCBWValue and a frequency formatted as 0000.00 (5800 shows as 5800.00)
                ' and swaps the GHz unit in the channel label for MHz. CBW-capable products take
                ' rate and CBW from the form, and others read the current rate from basic data.
                If (m_wizard.MasterProductID.IsHighResolution) Then
                    currentRateValue = m_wizard.getCurrentRateValue()
                    desiredCBWValue = GetDesiredCBWValue()
                    frequency = String.Format("{0:0000.00}", Convert.ToDouble(Link.BasicDataObj.Details.Freq))
                    channelLabel = channelLabel.Replace(GlobalResource.genTxtGHzUnits, GlobalResource.genTxtMHzUnits)

                ElseIf (m_wizard.MasterProductID.CBWSupported = True) Then
                    currentRateValue = m_wizard.getCurrentRateValue()
                    desiredCBWValue = m_wizard.getDesiredCBWValue()
                    frequency = Link.BasicDataObj.Details.Freq

                Else
                    currentRateValue = Link.BasicDataObj.Details.CurrentRate
                    desiredCBWValue = m_wizard.getDesiredCBWValue()
                    frequency = Link.BasicDataObj.Details.Freq
                End If
            End If

            ' assigned to both setting to shorter the code 
            txtFinishedLabels = m_wizard.txtFinishedLabels

            ' Labels and values are two parallel text blocks with a blank line between rows, so
            ' this row order must match the value order below: services, channel, CBW, rate and
            ' SSID in full mode, or CBW and SSID when HideSummaryDetails is set.
            If Not m_wizard.HideSummaryDetails Then
                txtFinishedLabels.Text = GlobalResource.CPagePanelServicesTxt_lblServices + ":" + Environment.NewLine + Environment.NewLine + _
                                      channelLabel + ":" + Environment.NewLine + Environment.NewLine + _
                                      SUMMARY_CBW_TITLE + ":" + Environment.NewLine + Environment.NewLine + _
                                      GlobalResource.CPagePanelServicesTxt_lblRate + ":" + Environment.NewLine + Environment.NewLine + _
                                      m_wizard.lblSSID.Text + ":"
            Else
                ' show only CBW and SSID
                txtFinishedLabels.Text = SUMMARY_CBW_TITLE + ":" + Environment.NewLine + Environment.NewLine + _
                                      m_wizard.lblSSID.Text + ":"
            End If
            txtFinishedLabels.Visible = True

            txtFinishedLabels.BringToFront()

            ' End of - assigned to both setting to shorter the code 

            txtFinishedLabels = Nothing

            txtFinishedFields = m_wizard.txtFinishedFields
            If Not m_wizard.HideSummaryDetails Then

                ' The trunk type stays invalid unless the local IDU object exists and is loaded.
                trunksType = eTrunksType.eInvalid
                If Not (Link.LocalSiteReflector.IDUObj Is Nothing OrElse Not Link.LocalSiteReflector.IDUObj.IsLoaded) Then
                    trunksType = Link.LocalSiteReflector.IDUObj.TrunksType
                End If

                trunks = Link.BasicDataObj.CurrentTrunksNbr
                ' A trunk count of -1 or a missing IDU shows a warning box, but the summary is
                ' still filled in afterwards.
                If trunks = -1 OrElse Not IduExist Then ' No services (trunks = -1) or SOF (IduExist = false)
                    System.Windows.Forms.MessageBox.Show(GlobalConsts.NoServices, m_wizard.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                ' The services text comes from trunk count and type, followed by frequency, CBW,
                ' rate and SSID, each separated by a blank line to line up with the labels.
                txtFinishedFields.Text = GlobalMethods.getServicesDisplayValue(trunks, trunksType) _
                   + System.Environment.NewLine + System.Environment.NewLine + frequency + System.Environment.NewLine + System.Environment.NewLine _
                   + desiredCBWValue + System.Environment.NewLine + System.Environment.NewLine + currentRateValue + System.Environment.NewLine _
                   + System.Environment.NewLine + Link.BasicDataObj.Details.SSID

            Else
                ' just show the CBW and SSID
                txtFinishedFields.Text = desiredCBWValue + Environment.NewLine + Environment.NewLine + Link.BasicDataObj.Details.SSID
            End If

            txtFinishedFields.Visible = True
            txtFinishedFields.BringToFront()

            m_wizard.BarConditions(False, True)
            txtFinishedFields = Nothing
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub ClearTDMQualityScale()
        ' Empty strings for both sites reset the TDM quality display; used on connect and start
        ' transitions, when the wizard closes on link loss, and when HSS disables Tx.
        m_wizard.TDMViewARA.TDMUpdatedData(eCommunityType.eLocal, String.Empty)
        m_wizard.TDMViewARA.TDMUpdatedData(eCommunityType.eRemote, String.Empty)
    End Sub

#End Region

#End Region

#Region "Events Handlers Methods"

#Region ".Net Events Handlers Methods"
#End Region

#Region "WmuxWizard  Events Handlers Methods"

    Private Sub WizardControl_BackButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Every navigation button stops a running TDM evaluation first; Back also refreshes
            ' the status bar and asks the form to update the data of the page being left.
            If (m_wizard.TdmTypeSupportedWithMC) Then
                ServicesPanel.stopTDMEvaluation()
            Else
                m_wizard.stopTDMEvaluation()
            End If
            m_wizard.BarConditions(False, False)
            m_wizard.UpdatePageDataOnBack()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub WizardControl_NextButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Next only stops TDM evaluation; the page change itself is handled through
            ' ValidatePage.
            If (m_wizard.TdmTypeSupportedWithMC) Then
                ServicesPanel.stopTDMEvaluation()
            Else
                m_wizard.stopTDMEvaluation()
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub WizardControl_CancelButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Cancel only stops TDM evaluation, in the services panel or the form depending on the
            ' TDM type.
            If (m_wizard.TdmTypeSupportedWithMC) Then
                ServicesPanel.stopTDMEvaluation()
            Else
                m_wizard.stopTDMEvaluation()
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

#Region "HSS"

    Private Sub HSSResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim hssStateMessage As String
            ' The label starts with the resync text and switches to the HSS updating text only
            ' once services were interrupted and the RFP value has changed.
            hssStateMessage = m_wizard.ST_RESYNCH
            If m_wizard.InstallationAvailable() Then
                ' Wrap guard: the counter is reset before it can approach Integer.MaxValue.
                If HSSPanel.InstallCounter > Integer.MaxValue - 100L Then
                    HSSPanel.InstallCounter = 0
                End If
                HSSPanel.InstallCounter += 1
                ' With 1000 ms ticks, ticks 6 to 12 interrupt services once, because
                ' IsServicesUpdated limits it to one call, and tick 13 ends the resync as a
                ' success after resync. When installation is not available the counter does not
                ' move and only the label and bar update.
                If HSSPanel.InstallCounter > 12 Then
                    stopHSSProcess(True, True)
                ElseIf HSSPanel.InstallCounter > 5 Then
                    If Not m_wizard.IsServicesUpdated Then
                        m_wizard.IsServicesUpdated = True
                        m_wizard.InterruptServices()
                    End If

                    If HSSPanel.HSSRfpValueChanged Then
                        hssStateMessage = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
                    End If
                End If
            End If
            HSSPanel.lblHSSLinkStatus.Text = hssStateMessage
            ' The bar cycles: with maximum 15 it counts 0 through 15 and returns to 0 on the next
            ' tick.
            If HSSPanel.pbHSSLinkStatus.Value >= HSSPanel.pbHSSLinkStatus.Maximum Then
                HSSPanel.pbHSSLinkStatus.Value = 0
            Else
                HSSPanel.pbHSSLinkStatus.Value += 1
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub OnLoadHSSSettings() Handles m_wizard.LoadHSSSettings

        Try
            ' Reloads the HSS panel's page data whenever the form asks for HSS settings.
            HSSPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub HSSRfpUpdatingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Same wrap guard as the resync counter.
            If HSSPanel.RFPUpdateCounter > Integer.MaxValue - 100L Then
                HSSPanel.RFPUpdateCounter = 0
            End If
            HSSPanel.RFPUpdateCounter += 1
            ' Ticks 1 and 2 only animate, and from tick 15 the update counts as failed and
            ' stopHSSProcess shows the failure message. In between, success needs either a changed
            ' RFP value that the master now reports as its external pulse type, or a changed HSS
            ' configuration. From tick 6 services are interrupted once, and tick 13 sets the bar
            ' to 14 and ends with success.
            If HSSPanel.RFPUpdateCounter > 2 Then
                If HSSPanel.RFPUpdateCounter > 14 Then
                    stopHSSProcess(False, False)
                ElseIf HSSPanel.HSSRfpValueChanged AndAlso _
                    (CType(MasterODUReflector, CDeviceReflection).HSSState.DesiredRFPValue = CType(MasterODUReflector, CDeviceReflection).HSSState.ExternalPulseType) Then
                    If HSSPanel.RFPUpdateCounter > 5 Then
                        If Not m_wizard.IsServicesUpdated Then
                            m_wizard.IsServicesUpdated = True
                            m_wizard.InterruptServices()
                        End If
                    End If
                    If HSSPanel.RFPUpdateCounter > 12 Then
                        HSSPanel.pbHSSLinkStatus.Value = 14
                        stopHSSProcess(False, True)
                    End If
                ElseIf HSSPanel.HSSConfigurationChanged Then
                    If HSSPanel.RFPUpdateCounter > 12 Then
                        HSSPanel.pbHSSLinkStatus.Value = 14
                        stopHSSProcess(False, True)
                    End If
                    If HSSPanel.RFPUpdateCounter > 5 Then
                        If Not m_wizard.IsServicesUpdated Then
                            m_wizard.IsServicesUpdated = True
                            m_wizard.InterruptServices()
                        End If
                    End If
                End If
            End If
            HSSPanel.lblHSSLinkStatus.Text = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
            If HSSPanel.pbHSSLinkStatus.Value >= HSSPanel.pbHSSLinkStatus.Maximum Then
                HSSPanel.pbHSSLinkStatus.Value = 0
            Else
                HSSPanel.pbHSSLinkStatus.Value += 1
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Public Overrides Sub HSSConfigurationChanged(ByVal p_localDesiredHSSOperatingState As eHSSOperatingStates, _
                                       ByVal p_remoteDesiredHSSOperatingState As eHSSOperatingStates, _
                                       ByVal p_desiredRFPValue As eHSSExtPulseTypes)
        Try
            ' Applies the operating states and RFP value chosen on the HSS panel, then decides how
            ' the wizard continues. Every write result is And-ed into operationStateChanged or
            ' rfpValueChanged, and each True result raises the matching panel flag that the tick
            ' and validation code read later.
            Dim operationStateChanged As Boolean = False
            Dim rfpValueChanged As Boolean = False
            Dim isChangeOnBothSites As Boolean = False
            Dim isMasterSwitchNeeded As Boolean = False
            Dim isTargetChangeNeeded As Boolean = False
            Dim isServiceClearNeeded As Boolean = True


            m_jumpToSummaryPage = False

            If HSSPanel.IsHSSOperationStateDirty Then
                ' A master switch is considered only when the operating state changed; the helper
                ' decides it from the two desired states.
                isMasterSwitchNeeded = HssHelper.IsMasterSwitchNeeded(p_localDesiredHSSOperatingState, p_remoteDesiredHSSOperatingState)
                If m_wizard.IsFccDfsProduct AndAlso isMasterSwitchNeeded Then
                    ' what we need to do here is that by switching master, we'll automatically switch target as well
                    Dim expectedTargetTermination As eCommunityType
                    ' we need to clear services.
                    expectedTargetTermination = CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)

                    ' On FCC/DFS products the master switch is done here. Services and rate are
                    ' cleared on both sites, and the opposite of the current master becomes
                    ' expectedTargetTermination. OperationMode 2 is written to that site and 3 to
                    ' the other, each followed by its desired operating state, and the shared
                    ' state writes below are skipped.
                    Link.RemoteSiteReflector.DesiredTrunks = 0
                    Link.LocalSiteReflector.DesiredTrunks = 0

                    'Clear rate
                    Link.RemoteSiteReflector.DesiredRateIndex = 0
                    Link.LocalSiteReflector.DesiredRateIndex = 0

                    If expectedTargetTermination = eCommunityType.eLocal Then
                        ' make local to be master
                        Link.LocalSiteReflector.OperationMode = 2
                        operationStateChanged = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                        ' outgoing
                        operationStateChanged = operationStateChanged And setHSSOperatingState(expectedTargetTermination, p_localDesiredHSSOperatingState)

                        ' incoming target
                        Link.RemoteSiteReflector.OperationMode = 3
                        operationStateChanged = operationStateChanged And CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                        operationStateChanged = operationStateChanged And setHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, p_remoteDesiredHSSOperatingState)
                    Else
                        ' make remote to be master
                        Link.RemoteSiteReflector.OperationMode = 2
                        operationStateChanged = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

                        'set remote (master) to current value
                        operationStateChanged = operationStateChanged And setHSSOperatingState(expectedTargetTermination, p_remoteDesiredHSSOperatingState)

                        ' incoming target
                        Link.LocalSiteReflector.OperationMode = 3
                        operationStateChanged = operationStateChanged And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                        operationStateChanged = operationStateChanged And setHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, p_localDesiredHSSOperatingState)
                    End If
                    isServiceClearNeeded = False
                ElseIf isMasterSwitchNeeded Then
                    ' Other products only switch target mode here; without a master switch nothing
                    ' extra is needed, so the result starts as True.
                    operationStateChanged = m_wizard.setTargetMode(False)
                Else
                    operationStateChanged = True
                End If

                If isServiceClearNeeded Then
                    ' Remote is written before local, and any False clears the overall result.
                    operationStateChanged = operationStateChanged And setHSSOperatingState(eCommunityType.eRemote, p_remoteDesiredHSSOperatingState)
                    operationStateChanged = operationStateChanged And setHSSOperatingState(eCommunityType.eLocal, p_localDesiredHSSOperatingState)
                End If

                If operationStateChanged Then
                    HSSPanel.HSSConfigurationChanged = True
                End If
            End If
            If HSSPanel.IsHSSRfpDirty AndAlso Not Link.LocalSiteReflector Is Nothing Then
                ' When the master is about to change, the RFP value goes to the site that will
                ' become master, the opposite of the current one; otherwise it goes to the current
                ' master.
                If HSSPanel.IsHSSOperationStateDirty AndAlso isMasterSwitchNeeded Then
                    rfpValueChanged = setHSSRfpValue(CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType), p_desiredRFPValue)
                Else
                    rfpValueChanged = setHSSRfpValue(Link.LocalSiteReflector.MasterCommunityType, p_desiredRFPValue)
                End If
                If rfpValueChanged Then
                    HSSPanel.HSSRfpValueChanged = True
                End If
            End If

            ' An FCC/DFS master switch ends the wizard: after a 2000 ms pause both ODUs are reset,
            ' remote first, and the form closes with OK, skipping everything below. Other products
            ' with a master switch mark the HSS resync as on and start resynchronisation from the
            ' local reflector.
            If m_wizard.IsFccDfsProduct AndAlso isMasterSwitchNeeded Then
                System.Threading.Thread.Sleep(2000)
                CType(Link.RemoteSiteReflector, CDeviceReflection).ResetOdu()
                CType(Link.LocalSiteReflector, CDeviceReflection).ResetOdu()
                m_wizard.CloseMe(DialogResult.OK)
                Return
            Else
                If isMasterSwitchNeeded Then
                    HSSPanel.ResyncOn = True
                    Link.LocalSiteReflector.Resynchronize()
                End If
            End If

            UpdateWizardButtons(Me, True, True, True)

            ' When the desired states disable Tx, the panel flags are raised and Next is clicked
            ' programmatically; that lands in the TxDisabled branch of ValidateHSSWizardPage,
            ' which jumps to the summary.
            isTargetChangeNeeded = HssHelper.IsTxDisabled(p_localDesiredHSSOperatingState, p_remoteDesiredHSSOperatingState)
            If isTargetChangeNeeded Then
                ' set new values
                HSSPanel.TxDisabled = True
                HSSPanel.HSSResyncTxDisabled = True
                m_wizardControl.NextButton.PerformClick()
            Else
                ' Installation starts the shared timer: with resync after a master switch,
                ' otherwise only when the RFP changed or the configuration changed on an HSS P2
                ' master. Configuration with a master switch instead goes to the summary through
                ' m_jumpToSummaryPage and a programmatic Next.
                If Operation = eOperation.eInstallation Then
                    If isMasterSwitchNeeded Then
                        startHSSProcess(True)
                    ElseIf HSSPanel.HSSRfpValueChanged OrElse (HSSPanel.HSSConfigurationChanged AndAlso HSSPanel.HSSP2SupportedMaster) Then
                        startHSSProcess(False)
                    End If
                ElseIf Operation = eOperation.eConfiguration Then
                    If isMasterSwitchNeeded Then
                        m_jumpToSummaryPage = True
                        m_wizardControl.NextButton.PerformClick()
                    ElseIf HSSPanel.HSSRfpValueChanged OrElse (HSSPanel.HSSConfigurationChanged AndAlso HSSPanel.HSSP2SupportedMaster) Then
                        startHSSProcess(False)
                    End If
                End If
            End If

            ' The panel's dirty flags are reset using the outcome of the state writes.
            HSSPanel.ResetFlags(operationStateChanged)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub


    Protected Function BeforeHSSPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
        Try
            ' Showing the HSS page again drops any pending jump to the summary.
            m_jumpToSummaryPage = False
            Return HSSPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Protected Function ValidateHSSWizardPage(ByRef p_nextPage As Integer, ByRef p_continue As Boolean) As Boolean
        Try
            Dim success As Boolean = True
            Dim rv As Boolean = True
            Dim rmsg As Boolean = True
            Dim hideSummary As Boolean = False

            ' The checkbox is compared with the panel's stored enabled state to detect an enable
            ' or disable change.
            Dim hssEnable As Boolean = (HSSPanel.chkHSSEnabled.Checked)

            ' Branch order: Tx disabled and a pending summary jump both go to the summary with
            ' details hidden, and Tx disabled also stops monitoring. An enable or disable change
            ' comes next, then the unchanged case. A missing IDU afterwards overrides any choice
            ' with the summary.
            If HSSPanel.TxDisabled Then
                hideSummary = True
                m_wizard.HideSummaryDetails = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
                ClearTDMQualityScale()
                m_wizard.RadioView.StopMonitor(True)
            ElseIf (m_jumpToSummaryPage) Then
                m_jumpToSummaryPage = False
                hideSummary = True
                m_wizard.HideSummaryDetails = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
            ElseIf Not HSSPanel.IsHSSEnabled.Equals(hssEnable) Then
                ' Disabling HSS first asks the panel about alerts; if they are accepted, both
                ' sites are written inactive, remote first. On an HSS P2 master the update process
                ' then starts and the page reports not valid with p_continue False, so the timer
                ' and stopHSSProcess move on later through m_jumpToNextPage. A declined alert
                ' makes rv False.
                If Not hssEnable Then

                    rmsg = HSSPanel.CheckForHssAlerts(m_wizard)
                    If rmsg Then
                        rv = setHSSOperatingState(eCommunityType.eRemote, eHSSOperatingStates.eInactive)
                        rv = rv And setHSSOperatingState(eCommunityType.eLocal, eHSSOperatingStates.eInactive)
                        If (HSSPanel.HSSP2SupportedMaster AndAlso rv) Then
                            HSSPanel.HSSConfigurationChanged = True
                            startHSSProcess(False)
                            p_continue = False
                            success = False
                            m_jumpToNextPage = True
                        End If
                    Else
                        rv = False
                    End If
                End If

                ' Without HSS P2 on the master the next page is chosen at once: MC services for VS
                ' Access, MC services after removing the old services pages for multi-channel TDM,
                ' and ARA services otherwise.
                If Not HSSPanel.HSSP2SupportedMaster Then
                    ' go to next page
                    hideSummary = False
                    If (m_wizard.VsAccessProduct) Then
                        p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)

                    ElseIf (m_wizard.TdmTypeSupportedWithMC) Then
                        m_wizard.RemoveOldServicesPages()
                        p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)
                    Else
                        p_nextPage = GetWizardPageIndex(m_wizard.wpARAServices, hideSummary)
                    End If
                End If
            Else
                ' In the unchanged case the page moves on directly when the master lacks HSS P2,
                ' is inactive or disabled, or already reports the panel's RFP value as its
                ' external pulse type. Otherwise the configuration is flagged and the update
                ' process runs, just as in the disable case.
                If Not HSSPanel.HSSP2SupportedMaster OrElse _
                   CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.eInactive OrElse _
                   CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.eDisabled OrElse _
                   HSSPanel.CurrentRFPValue = CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.ExternalPulseType Then
                    AdjustHssDesiredInstall()
                    ' go to next page
                    hideSummary = False
                    If (m_wizard.VsAccessProduct) Then
                        p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)
                    ElseIf (m_wizard.TdmTypeSupportedWithMC) Then
                        m_wizard.RemoveOldServicesPages()
                        p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)
                    Else
                        p_nextPage = GetWizardPageIndex(m_wizard.wpARAServices, hideSummary)
                    End If
                Else
                    HSSPanel.HSSConfigurationChanged = True
                    AdjustHssDesiredInstall()
                    startHSSProcess(False)
                    p_continue = False
                    success = False
                    m_jumpToNextPage = True
                End If
            End If
            If Not IduExist Then
                hideSummary = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
            End If

            ' Panel state is committed only when the writes succeeded: the enabled state is
            ' stored, Tx disabled is cleared, and the configuration flag is cleared unless a
            ' process is pending.
            If (rv) Then
                HSSPanel.IsHSSEnabled = hssEnable
                If Not m_jumpToNextPage Then
                    HSSPanel.HSSConfigurationChanged = False
                End If
                HSSPanel.TxDisabled = False
            End If
            m_wizard.setMasterReflectionObjRef()
            ' A declined alert makes the page invalid; success is also False when an HSS process
            ' was started.
            success = success And rmsg ' if empty do not change 
            ValidateHSSWizardPage = success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            ValidateHSSWizardPage = False
        End Try
    End Function

    Private Function setHSSOperatingState(ByVal p_communityType As eCommunityType, ByVal p_HSSOperatingStateValue As eHSSOperatingStates) As Boolean
        Try
            Dim rv As Boolean = False

            ' A site without HSS support or with HSS inactive counts as success with no write. A
            ' supported site whose reflector is missing returns False, as does a community other
            ' than local or remote.
            If (p_communityType = eCommunityType.eLocal) Then
                If (HSSPanel.HSSSupportedLocal AndAlso HSSPanel.LocalHSSActive) Then
                    If (Not Link.LocalSiteReflector Is Nothing) Then
                        CType(Link.LocalSiteReflector, CDeviceReflection).HSSDesiredOperatingState = p_HSSOperatingStateValue
                        rv = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                    End If
                Else
                    rv = True
                End If

            ElseIf (p_communityType = eCommunityType.eRemote) Then
                If (HSSPanel.HSSSupportedRemote AndAlso HSSPanel.RemoteHSSActive) Then
                    If (Not Link.RemoteSiteReflector Is Nothing) Then
                        CType(Link.RemoteSiteReflector, CDeviceReflection).HSSDesiredOperatingState = p_HSSOperatingStateValue
                        rv = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                    End If
                Else
                    rv = True
                End If
            End If

            Return rv

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Sub startHSSProcess(ByVal p_withResync As Boolean)
        Try
            ' The timer is switched to the HSS interval before the display is prepared.
            InitResyncTimer(HSS_RESYNC_TIMER_INTERVAL)

            m_wizard.wpHSS.Enabled = False
            HSSPanel.pbHSSLinkStatus.Visible = True
            HSSPanel.lblHSSLinkStatus.Visible = True
            HSSPanel.pbHSSLinkStatus.Enabled = True
            HSSPanel.lblHSSLinkStatus.Enabled = True

            ' Reset flag in wizard since services restart after HSS resync
            m_wizard.IsServicesUpdated = False

            ' Resync mode shows the resync text with a 15-step bar, and an RFP-only update shows
            ' the HSS updating text with a 14-step bar; in both cases the bar restarts at 0.
            If p_withResync Then
                HSSPanel.lblHSSLinkStatus.Text = m_wizard.ST_RESYNCH
                HSSPanel.pbHSSLinkStatus.Maximum = HSS_RESYNC_PROGRESS_BAR_MAX
            Else
                HSSPanel.lblHSSLinkStatus.Text = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
                HSSPanel.pbHSSLinkStatus.Maximum = 14
            End If

            HSSPanel.pbHSSLinkStatus.Value = 0
            HSSPanel.pbHSSLinkStatus.Show()

            ' If the timer is already running only the display is reset; otherwise the timer
            ' starts and Back and Next are disabled, leaving Cancel usable.
            If (Not m_resyncTimer Is Nothing AndAlso Not m_resyncTimer.Enabled) Then
                m_resyncTimer.Enabled = True
                UpdateWizardButtons(Me, False, False, True)
            End If

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub


    Private Sub stopHSSProcess(ByVal p_afterResync As Boolean, ByVal p_isOperationSucceed As Boolean)
        Try

            Dim targetPageIndex As Integer
            Dim targetPageName As String

            If (Not m_wizardControl Is Nothing) Then
                UpdateWizardButtons(Me, True, True, True)
            End If

            If (Not m_wizard.wpHSS Is Nothing) Then
                m_wizard.wpHSS.Enabled = True
            End If


            If (Not HSSPanel.pbHSSLinkStatus Is Nothing) Then
                HSSPanel.pbHSSLinkStatus.Enabled = False
                HSSPanel.pbHSSLinkStatus.Visible = False
            End If

            If (Not HSSPanel.lblHSSLinkStatus Is Nothing) Then
                HSSPanel.lblHSSLinkStatus.Enabled = False
                HSSPanel.lblHSSLinkStatus.Visible = False
                HSSPanel.lblHSSLinkStatus.Text = ""
            End If

            ' ResyncOn is cleared only when the timer was actually running.
            If (Not m_resyncTimer Is Nothing AndAlso m_resyncTimer.Enabled) Then
                m_resyncTimer.Enabled = False
                HSSPanel.ResyncOn = False
            End If

            ' After a resync, the install counter and Tx-disabled flag are reset and basic data is
            ' reloaded. After an RFP update, its counter and changed flag are reset instead. In
            ' both cases the master's current external pulse type becomes the panel's reference
            ' RFP value.
            If p_afterResync Then
                HSSPanel.InstallCounter = 0
                HSSPanel.TxDisabled = False
                ' Update Basic data and rf params when resync is ended
                m_wizard.updateBasicData()
            Else
                HSSPanel.RFPUpdateCounter = 0
                HSSPanel.HSSRfpValueChanged = False
            End If
            HSSPanel.HSSConfigurationChanged = False
            HSSPanel.CurrentRFPValue = CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.ExternalPulseType

            ' On success with a pending jump, the target follows the usual priority: the summary
            ' without an IDU, then access services, then MC services after removing the old pages,
            ' else ARA services with an ARA bandwidth interrupt for both sites. The target panel
            ' is loaded before the jump. With no pending jump the wizard stays on the HSS page,
            ' and a failure only shows a message.
            If (p_isOperationSucceed) Then
                If m_jumpToNextPage Then

                    m_jumpToNextPage = False
                    If Not IduExist Then
                        targetPageIndex = GetWizardPageIndex(Nothing, True)
                        targetPageName = String.Empty
                    Else
                        If m_wizard.VsAccessProduct Then
                            targetPageIndex = GetWizardPageIndex(m_wizard.wpMCServices, False)
                            targetPageName = m_wizard.wpMCServices.Name
                            AccServicesPanel.InitPageData()
                        Else
                            If (m_wizard.TdmTypeSupportedWithMC) Then
                                m_wizard.RemoveOldServicesPages()
                                targetPageIndex = GetWizardPageIndex(m_wizard.wpMCServices, False)
                                targetPageName = m_wizard.wpMCServices.Name
                                ServicesPanel.InitPageData()
                            Else
                                targetPageIndex = GetWizardPageIndex(m_wizard.wpARAServices, False)
                                targetPageName = m_wizard.wpARAServices.Name
                                m_wizard.loadARAServicesPage()
                                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eBLInterruptTypes_AraBandWidthPercentmodified, Nothing, eCommunityType.eBoth)
                            End If
                        End If
                    End If
                    m_wizardControl.JumpToPage(targetPageIndex)
                    m_wizard.SetBannerBitmapOnWizardPage(targetPageName)
                End If
            Else
                System.Windows.Forms.MessageBox.Show(GlobalResource.CPagePanelHSSMsg_FailedUpdateRFP, m_wizard.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Function setHSSRfpValue(ByVal p_communityType As eCommunityType, ByVal p_HSSRfpValue As eHSSExtPulseTypes) As Boolean
        Try
            ' Unlike setHSSOperatingState, this does no support check; it returns False when the
            ' reflector is missing or the community is neither local nor remote.
            Dim rv As Boolean = False
            If (p_communityType = eCommunityType.eLocal) Then
                If (Not Link.LocalSiteReflector Is Nothing) Then
                    CType(Link.LocalSiteReflector, CDeviceReflection).HSSDesiredRFPValue = p_HSSRfpValue
                    rv = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                End If

            ElseIf (p_communityType = eCommunityType.eRemote) Then
                If (Not Link.RemoteSiteReflector Is Nothing) Then
                    CType(Link.RemoteSiteReflector, CDeviceReflection).HSSDesiredRFPValue = p_HSSRfpValue
                    rv = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                End If
            End If

            Return rv

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Sub AdjustHssDesiredInstall()
        ' when not changing master then the desired should be the current master state
        ' otherwise sm wil not send it again (desired = current)
        ' since this is only for master do not change for target.
        Try
            ' The write goes through the master's community, so setHSSOperatingState can still
            ' skip it when HSS is unsupported or inactive on that site.
            If (CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.DesiredOperatingState <> CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState _
                AndAlso Operation = eOperation.eInstallation) Then
                setHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region "TDM Backup"

    Private Function SetTDMBackupMode() As Boolean
        Try
            ' Starts True so that paths writing nothing report success. For multi-link backup,
            ' loopback is cleared first. An enabled mode is written before the link modes, a
            ' disabled mode after them, and a link-only change writes just the link modes. Each
            ' step writes both monitors through SetSlaveMasterToMonitor and And-s the result,
            ' while single backup writes only the mode.
            SetTDMBackupMode = True
            If TDMBackupPanel.IsMulti Then
                ' the highest order is loopback - so first we clear the loopback
                CheckLoopbackConfiguration()
                If TDMBackupPanel.IsTdmBackupModeDirty AndAlso TDMBackupPanel.TDMBackupMode <> CTDMBackupState.eTDMBackupModes.Disable Then
                    ' Here we need to set mode first. (it will return busy message if link is down)
                    Link.LocalMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                    Link.RemoteMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                    SetTDMBackupMode = SetSlaveMasterToMonitor()
                    If (TDMBackupPanel.IsTdmBackupLinkDirty) Then
                        Link.LocalMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkLocal
                        Link.RemoteMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkRemote
                        SetTDMBackupMode = SetTDMBackupMode And SetSlaveMasterToMonitor()
                    End If
                    Return SetTDMBackupMode
                ElseIf TDMBackupPanel.IsTdmBackupModeDirty AndAlso TDMBackupPanel.TDMBackupMode = CTDMBackupState.eTDMBackupModes.Disable Then
                    If TDMBackupPanel.IsTdmBackupLinkDirty Then
                        Link.LocalMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkLocal
                        Link.RemoteMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkRemote
                        SetTDMBackupMode = SetSlaveMasterToMonitor()
                    End If
                    Link.LocalMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                    Link.RemoteMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                    SetTDMBackupMode = SetTDMBackupMode And SetSlaveMasterToMonitor()
                    Return SetTDMBackupMode
                ElseIf TDMBackupPanel.IsTdmBackupLinkDirty Then
                    Link.LocalMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkLocal
                    Link.RemoteMonitor.SetTDMBackupLinkMode = TDMBackupPanel.TDMBackupLinkRemote
                    SetTDMBackupMode = SetSlaveMasterToMonitor()
                End If
            Else
                Link.LocalMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                Link.RemoteMonitor.set_TDMBackupMode(1, TDMBackupPanel.TDMBackupMode)
                SetTDMBackupMode = SetSlaveMasterToMonitor()
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            SetTDMBackupMode = False
        End Try
    End Function


    Protected Function ValidateTDMBackupPage(ByRef p_nextPage As Integer) As Boolean
        Try
            Dim success As Boolean = True
            Dim rv As Boolean = True
            Dim hideSummary As Boolean = False

            ' Settings are written only when the page validates and is dirty, and the flags are
            ' reset only after a successful write. The next page is TDM parameters whatever the
            ' outcome.
            rv = TDMBackupPanel.ValidatePageData()
            If rv AndAlso TDMBackupPanel.IsDirty Then
                success = SetTDMBackupMode()
                If success Then
                    TDMBackupPanel.ResetFlags()
                End If
            End If
            hideSummary = False
            p_nextPage = GetWizardPageIndex(m_wizard.wpTDMParameters, hideSummary)

            success = success And rv
            ValidateTDMBackupPage = success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            ValidateTDMBackupPage = False
        End Try
    End Function

    Protected Function BeforeTDMBackupPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
        Try
            Return TDMBackupPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Private Function SetSlaveMasterToMonitor() As Boolean
        Try
            Dim success As Boolean = False

            ' The site that is not master is written first, then the master; with local as master,
            ' remote goes first. Both writes run even when the first fails, because And does not
            ' short-circuit.
            If Link.LocalSiteReflector.MasterCommunityType = eCommunityType.eLocal Then
                success = CType(Link.RemoteMonitor, CReflectionObj).setObjData()
                success = success And CType(Link.LocalMonitor, CReflectionObj).setObjData()
            Else
                success = CType(Link.LocalMonitor, CReflectionObj).setObjData()
                success = success And CType(Link.RemoteMonitor, CReflectionObj).setObjData()
            End If

            Return success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function CheckLoopbackConfiguration() As Boolean
        Try
            Dim rv As Boolean = False
            Dim masterSw As Boolean = False
            Dim slaveSw As Boolean = False


            ' Acts only when the backup link settings changed. If the local link becomes active,
            ' every local trunk loopback that is not off is switched off; otherwise, if the remote
            ' link becomes active, the same happens on the remote site. Keys are copied to an
            ' array first, so the loop does not enumerate the table while its values change.
            If TDMBackupPanel.IsTdmBackupLinkDirty Then
                If TDMBackupPanel.TDMBackupLinkLocal = CTDMBackupState.eTDMBackupLinks.Active Then
                    ' here we send it to master
                    If Not Link.LocalSiteReflector.LoopbackTable Is Nothing Then
                        Dim keysArr((Link.LocalSiteReflector.LoopbackTable.Keys.Count) - 1) As eTrunkIndices
                        Link.LocalSiteReflector.LoopbackTable.Keys.CopyTo(keysArr, 0)
                        For Each trunkindex As eTrunkIndices In keysArr
                            If Link.LocalSiteReflector.LoopbackTable(trunkindex) <> eLoopback.eOff Then
                                Link.LocalSiteReflector.setLoopbackValue(trunkindex, eLoopback.eOff)
                                masterSw = True
                            End If
                        Next
                    End If
                Else
                    If TDMBackupPanel.TDMBackupLinkRemote = CTDMBackupState.eTDMBackupLinks.Active Then
                        If Not Link.RemoteSiteReflector.LoopbackTable Is Nothing Then
                            Dim keysArr((Link.RemoteSiteReflector.LoopbackTable.Keys.Count) - 1) As eTrunkIndices
                            Link.RemoteSiteReflector.LoopbackTable.Keys.CopyTo(keysArr, 0)
                            For Each trunkindex As eTrunkIndices In keysArr
                                If Link.RemoteSiteReflector.LoopbackTable(trunkindex) <> eLoopback.eOff Then
                                    Link.RemoteSiteReflector.setLoopbackValue(trunkindex, eLoopback.eOff)
                                    slaveSw = True
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' A message and a write happen only when some loopback was switched off, with the
            ' local site taking priority; returns False when nothing was written.
            If masterSw Then
                MessageBox.Show(GlobalResource.CPagePanelTDMBackupMultiMsg_DisableSwLoopback, m_wizard.Text, _
                                 MessageBoxButtons.OK, MessageBoxIcon.Information)
                rv = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
            ElseIf slaveSw Then
                MessageBox.Show(GlobalResource.CPagePanelTDMBackupMultiMsg_DisableSwLoopback, m_wizard.Text, _
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                rv = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
            End If

            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function


#End Region

#Region "BRS"

#Region "Timers"

    Private Sub BRSResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim brsStateMessage As String = ""
            Dim frequency As Double
            ' Without basic data the resync stops at once. The frequency comes from basic data
            ' when present and non-empty, otherwise from the panel's air frequency.
            If (Not Link.BasicDataObj Is Nothing) Then
                If (Not Link.BasicDataObj.Details.Freq Is Nothing AndAlso Not Link.BasicDataObj.Details.Freq.Equals("")) Then
                    frequency = Convert.ToDouble(Link.BasicDataObj.Details.Freq)
                Else
                    frequency = Convert.ToDouble(BRSPanel.AirFrequency)
                End If
                If m_wizard.InstallationAvailable() Then
                    ' Wrap guard against Long overflow of the install counter.
                    If BRSPanel.InstallCounter > Long.MaxValue - 100 Then
                        BRSPanel.InstallCounter = 0
                    End If
                    BRSPanel.InstallCounter += 1
                    brsStateMessage = m_wizard.ST_RESYNCH
                    ' With 1000 ms ticks during installation, ticks 6 to 12 interrupt services
                    ' once and tick 13 ends the resync through StopBRSResync.
                    If BRSPanel.InstallCounter > 12 Then
                        ' deal with the time-out
                        StopBRSResync()
                    ElseIf BRSPanel.InstallCounter > 5 Then
                        If Not m_wizard.IsServicesUpdated Then
                            m_wizard.IsServicesUpdated = True
                            m_wizard.InterruptServices()
                        End If
                    End If
                ElseIf m_wizard.ConfigurationAvailable() Then
                    If BRSPanel.ConfigCounter > Long.MaxValue - 100 Then
                        BRSPanel.ConfigCounter = 0
                    Else
                        BRSPanel.ConfigCounter += 1
                    End If

                    brsStateMessage = m_wizard.ST_LINKACTIVE
                    If BRSPanel.ConfigCounter > 3 Then
                        ' deal with time-out
                        StopBRSResync()
                    ElseIf BRSPanel.ConfigCounter > 1 Then
                        If Not m_wizard.IsServicesUpdated Then
                            m_wizard.IsServicesUpdated = True
                            m_wizard.InterruptServices()
                        End If
                    End If
                Else
                    ' With neither installation nor configuration available, the label follows the
                    ' link status; probing at 915.5 shows 0915.50 followed by the MHz text.
                    Select Case Link.BasicDataObj.LinkStatus
                        Case eLinkStatus.eLinkStatus_Probing     ' Probing
                            brsStateMessage = m_wizard.ST_PROBING & " " + String.Format("{0:0000.00}", frequency) + " " + MHz

                        Case eLinkStatus.eLinkStatus_Scanning     ' Scanning
                            brsStateMessage = m_wizard.ST_SCANNING

                        Case eLinkStatus.eLinkStatus_Transmitting     ' Transmitting
                            brsStateMessage = m_wizard.ST_TRANSMITTING & " " + String.Format("{0:0000.00}", frequency) + " " + MHz

                        Case eLinkStatus.eLinkStatus_Down     ' Link Down
                            brsStateMessage = m_wizard.ST_LINKDOWN

                    End Select
                End If
                ' The panel gets the message on every tick; it stays empty when the link status
                ' matches none of the listed cases.
                BRSPanel.ResyncTimerTick(brsStateMessage)
            Else
                StopBRSResync()
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

#End Region

#Region "Page Flow"

    Protected Function BeforeBRSPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
        Try
            ' Products without BRS support reuse this page under a different heading.
            If (Not Link.LocalProductId.BRSSupported) Then
                m_wizard.wpBRS.Heading = "Channel Settings"
            End If

            Return BRSPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Protected Function ValidateBRSPage(ByRef p_nextPage As Integer, ByRef p_wizardArgs As WizardPageValidateEventArgs) As Boolean
        Try
            Dim hideSummary As Boolean = False
            Dim rv As Boolean = True

            If Not BRSPanel.ValidatePageData() Then
                Return False
            End If

            ' Check if CBW, Band Plan and QConst were changed
            If (BRSPanel.IsCBWDirty) AndAlso Operation = eOperation.eConfiguration Then
                hideSummary = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
            ElseIf (m_wizard.HSSSupported) Then
                ' go to HSS page
                p_nextPage = GetWizardPageIndex(m_wizard.wpHSS, hideSummary)
            ElseIf Not IduExist Then
                hideSummary = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
            ElseIf m_wizard.VsAccessProduct Then
                p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)
            ElseIf m_wizard.TdmTypeSupportedWithMC Then
                m_wizard.RemoveOldServicesPages()
                p_nextPage = GetWizardPageIndex(m_wizard.wpMCServices, hideSummary)
            Else
                p_nextPage = GetWizardPageIndex(m_wizard.wpARAServices, hideSummary)
            End If

            ' The arguments are stored on the form so that SetBSRData can clear Continue and keep
            ' the wizard on this page while a resync runs.
            m_wizard.m_wizardValidateArgs = p_wizardArgs
            If BRSPanel.IsDirty Then
                rv = SetBSRData()
            End If
            ValidateBRSPage = rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

#End Region

#Region "Internal methods"

    Private Function SetBSRData() As Boolean
        Try
            Dim retVal As Boolean = True
            Dim showWarningMessage As Boolean = True

            ' A CBW change takes the full path in SetChannelBandwidth, which also writes band plan
            ' and frequency; only without it does a frequency change go through SetAirFrequency
            ' with its warning. A dirty band plan is written afterwards only if everything before
            ' it succeeded.
            If BRSPanel.IsCBWDirty Then
                retVal = retVal And SetChannelBandwidth()
            ElseIf BRSPanel.IsFrequencyDirty Then
                retVal = retVal And SetAirFrequency(showWarningMessage)
            End If

            If (retVal AndAlso BRSPanel.IsBandPlanDirty) Then
                retVal = SetBandPlan()
            End If

            ' While a BRS resync runs and no summary jump is pending, validation fails with
            ' Continue False, so the timer and StopBRSResync decide when the wizard moves on.
            If Not m_jumpToSummaryPage Then
                If BRSPanel.ResyncOn Then
                    m_wizard.m_wizardValidateArgs.Continue = False
                    retVal = False
                End If
            End If
            Return retVal
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function SetChannelBandwidth() As Boolean
        Try
            Dim retVal As Boolean = False
            Dim rv As Boolean = False
            Dim showWarningMessage As Boolean = True

            m_jumpToSummaryPage = False

            ' Declining the CBW prompt writes nothing and returns False.
            retVal = m_wizard.promptCBWModificationMessage()
            If (retVal) Then
                If (Link.LocalSiteReflector Is Nothing OrElse Link.RemoteSiteReflector Is Nothing) Then
                    Return False
                End If

                If (BRSPanel.IsBandPlanDirty) Then
                    rv = SetBandPlan()
                End If

                ' Both sites get the same CBW, with remote written first; the panel's initial
                ' value moves only when both writes succeed, while ResyncOn is raised either way.
                Link.LocalSiteReflector.CurrentChannelBandwidthValue = BRSPanel.CBWValue
                Link.RemoteSiteReflector.CurrentChannelBandwidthValue = BRSPanel.CBWValue

                rv = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                rv = rv And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                If (rv) Then
                    BRSPanel.UpdateCBWInitialValue()
                End If

                BRSPanel.ResyncOn = True

                ' A pending frequency change is written with the warning dialog suppressed.
                If (BRSPanel.IsFrequencyDirty) Then
                    showWarningMessage = False
                    rv = SetAirFrequency(showWarningMessage)
                End If

                ' Installation starts the BRS resync timer. Configuration instead hides summary
                ' details, requests the summary jump and disables Back, Next and the BRS page.
                If Operation = eOperation.eInstallation Then
                    StartBRSResync()
                Else
                    m_wizard.HideSummaryDetails = True
                    m_jumpToSummaryPage = True
                    UpdateWizardButtons(Me, False, False, True)
                    m_wizard.wpBRS.Enabled = False
                End If

                m_wizard.MoveToMode(False)

                ' Once the prompt is accepted the result is True, whatever the individual writes
                ' returned.
                rv = True
            Else
                rv = False
            End If

            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function SetBandPlan() As Boolean
        Try
            Dim retVal As Boolean = False

            ' The band plan is set on each reflector that exists; both are then written, remote
            ' first, and the panel's initial value moves only on success.
            If (Not Link.LocalSiteReflector Is Nothing) Then
                Link.LocalSiteReflector.AirBandPlan = BRSPanel.BandPlan
            End If
            If (Not Link.RemoteSiteReflector Is Nothing) Then
                Link.RemoteSiteReflector.AirBandPlan = BRSPanel.BandPlan
            End If

            retVal = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
            retVal = retVal And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
            If (retVal) Then
                BRSPanel.UpdateBandPlanInitialValue()
            End If

            Return retVal
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function SetAirFrequency(ByVal p_showWarning As Boolean) As Boolean
        Try
            Dim retVal As Boolean = False
            Dim res As DialogResult
            Dim freqResolution As Integer

            ' Without a warning the answer is taken as Yes; answering No writes nothing and
            ' returns False.
            If (p_showWarning) Then
                res = MessageBox.Show(GlobalConsts.WmuxResynchChannel, m_wizard.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Else
                res = Windows.Forms.DialogResult.Yes
            End If

            If res = Windows.Forms.DialogResult.Yes Then
                UpdateWizardButtons(Me, False, False, True)
                BRSPanel.Enabled = False

                If (BRSPanel.IsBandPlanDirty) Then
                    retVal = SetBandPlan()
                End If

                If (Not Link.RemoteSiteReflector Is Nothing) Then
                    freqResolution = Link.RemoteSiteReflector.AirFrequencyResolution

                    ' A site reporting a frequency resolution of 100 or less gets no frequency
                    ' write and makes the result False. Otherwise the panel's frequency is
                    ' written, remote before local, and the local result is And-ed with the remote
                    ' one.
                    If (freqResolution <= 100) Then
                        retVal = False
                    Else
                        Link.RemoteSiteReflector.CurrentAirFrequency = BRSPanel.AirFrequency
                        retVal = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                    End If
                End If

                If (Not Link.LocalSiteReflector Is Nothing) Then
                    freqResolution = Link.LocalSiteReflector.AirFrequencyResolution

                    If (freqResolution <= 100) Then
                        retVal = False
                    Else
                        Link.LocalSiteReflector.CurrentAirFrequency = BRSPanel.AirFrequency
                        retVal = retVal And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                    End If
                End If

                If (retVal) Then
                    BRSPanel.UpdateAirFrequencyInitialValue()
                End If

                ' Only the warned path starts the resync here; when SetChannelBandwidth calls with
                ' the warning suppressed, it handles the resync itself.
                If p_showWarning Then
                    BRSPanel.ResyncOn = True
                    Link.LocalSiteReflector.Resynchronize()
                    StartBRSResync()
                End If

            End If

            Return retVal
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Sub StartBRSResync()
        Try
            InitResyncTimer(BRS_RESYNC_TIMER_INTERVAL)
            ' The panel is prepared and the services flag reset, so the tick handler interrupts
            ' services once per resync.
            BRSPanel.PrepareToResync()
            m_wizard.IsServicesUpdated = False

            If (Not m_resyncTimer Is Nothing AndAlso Not m_resyncTimer.Enabled) Then
                m_resyncTimer.Enabled = True
                UpdateWizardButtons(Me, False, False, True)
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub StopBRSResync()
        Try
            Dim targetPageName As String = String.Empty
            Dim targetPageIndex As Integer

            ' Returns at once when the timer is not running, so reaching a timeout again after
            ' stopping has no effect.
            If Not m_resyncTimer.Enabled Then
                Exit Sub
            End If
            ' AbortReselectChannel stops the timer and resets the panel and the services flag
            ' before the page jump.
            AbortReselectChannel()

            If IduExist Then
                m_wizard.InterruptServices()
            End If

            m_wizard.updateBasicData()

            ' Target page priority: HSS when supported, with its panel reloaded; the summary
            ' without an IDU; access services; MC services after removing the old pages; or ARA
            ' services when supported, raising an ARA bandwidth interrupt for both sites.
            If (m_wizard.HSSSupported) Then
                targetPageIndex = GetWizardPageIndex(m_wizard.wpHSS, False)
                targetPageName = m_wizard.wpHSS.Name
                HSSPanel.InitPageData()
            ElseIf Not IduExist Then
                targetPageIndex = GetWizardPageIndex(Nothing, True)
                targetPageName = String.Empty
            ElseIf m_wizard.VsAccessProduct Then
                targetPageIndex = GetWizardPageIndex(m_wizard.wpMCServices, False)
                targetPageName = m_wizard.wpMCServices.Name
                AccServicesPanel.InitPageData()
            Else
                If (m_wizard.TdmTypeSupportedWithMC) Then
                    m_wizard.RemoveOldServicesPages()
                    targetPageIndex = GetWizardPageIndex(m_wizard.wpMCServices, False)
                    targetPageName = m_wizard.wpMCServices.Name
                    ServicesPanel.InitPageData()
                Else
                    If (m_wizard.ARASupported) Then
                        targetPageIndex = GetWizardPageIndex(m_wizard.wpARAServices, False)
                        targetPageName = m_wizard.wpARAServices.Name
                        m_wizard.loadARAServicesPage()
                        Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eBLInterruptTypes_AraBandWidthPercentmodified, Nothing, eCommunityType.eBoth)
                    End If
                End If
            End If
            m_wizardControl.JumpToPage(targetPageIndex)
            m_wizard.SetBannerBitmapOnWizardPage(targetPageName)
            BRSPanel.FinishResync()
            UpdateWizardButtons(Me, True, True, True)
            ' IsLoaded returns to True, undoing the False that Wizard_ValidatePage set when
            ' validation began.
            m_wizard.IsLoaded = True
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub AbortReselectChannel()
        Try
            If (Not m_wizardControl Is Nothing) Then
                UpdateWizardButtons(Me, True, True, True)
            End If

            BRSPanel.FinishResync()
            If (Not m_resyncTimer Is Nothing AndAlso m_resyncTimer.Enabled) Then
                m_resyncTimer.Enabled = False
            End If
            m_wizard.IsServicesUpdated = False

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Function GetDesiredCBWValue() As String
        Try
            ' Falls back to "20" when nothing can be read. A non-empty display value from the
            ' panel wins; otherwise the master's current CBW is divided by 1000, so 20000 gives
            ' "20" and 5000 gives "5".
            Dim desiredCBWValue As String = "20"
            If (BRSPanel.CBWDisplayValue <> String.Empty) Then
                desiredCBWValue = BRSPanel.CBWDisplayValue
            Else
                desiredCBWValue = CStr(m_wizard.MasterODUReflectionObj.CurrentChannelBandwidthValue / 1000.0)
            End If

            Return desiredCBWValue
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return "20"
        End Try
    End Function
#End Region

#End Region

#End Region

#End Region

#Region "IDisposable"

    '*****************************************************************************************************
    'Procedure Name: Dispose
    'Parameters:    None
    'Returns:       None
    'Description:    Implementation of IDisposable
    '*****************************************************************************************************
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Dispose runs the same cleanup as Finalize and then suppresses finalization, so the
            ' garbage collector does not run it again.
            Finalize()
            GC.SuppressFinalize(Me)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Protected Overrides Sub Finalize()
        Try
            ' Cleanup order: the pages are cleared first, then all handlers are detached and
            ' configuration monitoring is stopped for both sites. Last, the form's error provider
            ' and the form are disposed.
            If Not (m_wizardPages Is Nothing) Then
                m_wizardPages.Clear()
                m_wizardPages = Nothing
            End If

            RemoveHandlers()

            If Not (Link.LinkManager Is Nothing) Then
                Link.LinkManager.StopConfigMonitor(eCommunityType.eBoth)
            End If

            If Not (m_wizard Is Nothing) Then
                m_wizard.epWizard.Dispose()
                m_wizard.Dispose()
                m_wizard = Nothing
            End If
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub
#End Region

#Region "AntennaGain"

    Private Function BeforeAntennaGainPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
        Try
            ' Site names are pushed into the panel before its page data is loaded.
            AntennaGainPanel.SetSiteNames(CType(Link.LocalSiteReflector, CDeviceReflection).Name, _
                                          CType(Link.RemoteSiteReflector, CDeviceReflection).Name)
            Return AntennaGainPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Private Function ValidateAntennaGainPage(ByRef p_nextPage As Integer) As Boolean
        Try
            Dim rv As Boolean = True
            If Not AntennaGainPanel.ValidatePageData() Then
                Return False
            End If
            ' The next page depends on resolution: DFS channels for other products, BRS for
            ' high-resolution ones.
            If Not Link.LocalProductId.IsHighResolution Then
                p_nextPage = GetWizardPageIndex(m_wizard.wpDFSChannels, False)
            Else
                p_nextPage = GetWizardPageIndex(m_wizard.wpBRS, False)
            End If

            If AntennaGainPanel.IsDirty Then
                rv = SetAntennaGainData(eCommunityType.eLocal)
                ' The remote call is evaluated before AndAlso looks at rv, so the remote site is
                ' written even when the local write failed.
                rv = SetAntennaGainData(eCommunityType.eRemote) AndAlso rv
            End If

            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function


    Private Function SetAntennaGainData(ByVal p_community As eCommunityType) As Boolean
        Try
            Dim retVal As Boolean = False
            Dim changed As Boolean = False
            Dim deviceReflector As CODUReflectionObj = Nothing
            Select Case p_community
                Case eCommunityType.eLocal
                    deviceReflector = Link.LocalSiteReflector
                Case eCommunityType.eRemote
                    deviceReflector = Link.RemoteSiteReflector
            End Select

            If Not deviceReflector Is Nothing Then
                If (AntennaGainPanel.IsDirtyAntennaGain(p_community)) Then
                    ' Values are stored as tenths, so an entered "17.5" becomes 175; feeder loss
                    ' uses the same scaling.
                    deviceReflector.AntennaGain = Convert.ToInt32(Convert.ToDouble(AntennaGainPanel.AntennaGainValue(p_community)) * 10)
                    changed = True
                End If
                If (AntennaGainPanel.IsDirtyFeederLoss(p_community)) Then
                    deviceReflector.FeederLoss = Convert.ToInt32(Convert.ToDouble(AntennaGainPanel.FeederLossValue(p_community)) * 10)
                    changed = True
                End If
                ' An antenna gain not yet accepted is marked accepted and counts as a change, so
                ' the site is written even without edited values.
                If Not AntennaGainPanel.IsAntennaGainAccepted(p_community) Then
                    deviceReflector.IsAntennaGainAccepted = True
                    changed = True
                End If
                ' retVal stays False when nothing changed for this site. The panel's initial
                ' values and accepted flag are updated only after a successful write.
                If changed Then
                    retVal = CType(deviceReflector, CReflectionObj).setObjData()
                End If
                If retVal Then
                    AntennaGainPanel.UpdateInitial(p_community)
                    AntennaGainPanel.IsAntennaGainAccepted(p_community) = True
                End If
            End If

            Return retVal
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private ReadOnly Property AntennaGainPanel() As CPagePanelAntennaGain
        Get
            If m_wizardPages.ContainsKey(eWizardPages.eWPAntennaGain) Then
                Return CType(m_wizardPages(eWizardPages.eWPAntennaGain), CPagePanelAntennaGain)
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region "Services"
    Protected Function BeforeServicesPageDisplayed() As Boolean
        Try
            ' Loads the standard services panel; the same panel also reloads when the form raises
            ' LoadServices.
            Return ServicesPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Protected Function BeforeTDMParametersPageDisplayed() As Boolean
        Try
            ' The TDM parameters panel is loaded from the services panel's current choices, so it
            ' reflects services edited on the previous page.
            Return TDMParamsPanel.InitPageData(ServicesPanel.IsServicesDirty, ServicesPanel.DesiredServices, ServicesPanel.DesiredTDMType)
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Protected Function ValidateServicesPage(ByRef p_nextPage As Integer) As Boolean
        Try
            Dim rv As Boolean = True
            Dim sv As Boolean = True
            Dim node As Integer = 0
            Dim nextPage As Integer
            Dim ttd As Boolean = False
            Dim tp2LinkDown As Boolean = False
            Dim skipTdmParams As Boolean
            Dim rateSet As Boolean = False

            ' Evaluation is stopped before validating. Back, Next and Cancel are disabled during
            ' the writes and re-enabled in Finally, even on early returns.
            ServicesPanel.stopTDMEvaluation()

            rv = ServicesPanel.ValidatePageData()
            If Not (rv) Then
                Return rv
            End If
            ' skipTdmParams holds IsTDMParametersRelevant(). When it is True the MC TDM parameters
            ' page follows and services are written there. When False the wizard goes to the
            ' summary, hot standby is switched off, and services are written now, in installation
            ' or when dirty in configuration.
            skipTdmParams = ServicesPanel.IsTDMParametersRelevant()
            UpdateWizardButtons(Me, False, False, False)

            ' The rate change is written first; a failure skips navigation and the services write
            ' and reports the failure.
            If ServicesPanel.IsRatesDirty Then
                ' Rate change was detected
                sv = SetRate(ServicesPanel.DesiredRate)
                If (sv) Then
                    ServicesPanel.UpdateRateInitialValue(ServicesPanel.DesiredRate)

                End If
            End If
            If Not skipTdmParams Then
                ServicesPanel.SetHotStandbyMode(False)
            End If
            If sv Then
                If (skipTdmParams) Then
                    nextPage = GetWizardPageIndex(m_wizard.wpMCTdmParameters, ttd)
                Else
                    ttd = True
                    nextPage = GetWizardPageIndex(Nothing, ttd)

                    If Operation = eOperation.eInstallation Or _
                       ServicesPanel.IsServicesDirty Then
                        rv = SetServices(ServicesPanel.DesiredServices)
                    End If
                End If
                p_nextPage = nextPage
            Else
                OperationFailedNotification()
                rv = False
            End If

            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        Finally
            UpdateWizardButtons(Me, True, True, True)
        End Try
    End Function

    Protected Function ValidateTDMParametersPage(ByRef p_nextPage As Integer, ByRef p_isDirty As Boolean) As Boolean
        Try
            Dim success As Boolean = True
            Dim rv As Boolean = True
            Dim hideSummary As Boolean = False
            Dim txtOper As String
            Dim tdmDirty As Boolean

            ' p_isDirty feeds the static flag in Wizard_ValidatePage, which writes the desired
            ' services after this page when it is True.
            tdmDirty = IsTDMParamsNeedToBeSet()

            p_isDirty = tdmDirty
            ' If Link parameters were changed
            If tdmDirty Then

                ' Jitter buffer, Tx clock and line coding are each written only when dirty, and
                ' any failure clears success.
                If (ServicesPanel.IsLocalJBDirty OrElse ServicesPanel.IsRemoteJBDirty) Then
                    rv = SetTDMJitterBuffer()
                    success = success And rv
                End If
                If (TDMParamsPanel.IsTxClockDirty) Then
                    rv = SetTxClock()
                    success = success And rv
                End If
                If (TDMParamsPanel.IsLineCodeDirty) Then
                    rv = SetLineCoding()
                    success = success And rv
                End If
                ServicesPanel.SetHotStandbyMode(False)
            End If

            ' Success goes to the summary. Failure keeps the MC TDM parameters page and shows a
            ' message titled with the link text and the configuration or installation wording.
            If (success) Then
                hideSummary = True
                p_nextPage = GetWizardPageIndex(Nothing, hideSummary)
            Else
                hideSummary = False
                p_nextPage = GetWizardPageIndex(m_wizard.wpMCTdmParameters, hideSummary)

                If Operation = eOperation.eConfiguration Then
                    txtOper = GlobalResource.ctlBRSConfigTxt_grpBRSSettings
                Else
                    txtOper = GlobalResource.CPagePanelServicesMsg_Installation
                End If

                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateTdmParams, GlobalResource.frmMDIMsg_Link + " " + txtOper, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function

    Private Function SetServices(ByVal l_desiredServices As Integer) As Boolean
        Try
            Dim success As Boolean = False
            ' Both sites get the same trunk count; slave and then master are written, and normal
            ' mode is entered with that count only when both succeed.
            Link.LocalSiteReflector.DesiredTrunks = l_desiredServices
            Link.RemoteSiteReflector.DesiredTrunks = l_desiredServices
            success = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
            success = success And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
            If success Then
                success = m_wizard.moveToNormalMode(l_desiredServices)
            Else
                OperationFailedNotification()
            End If
            Return success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function SetRate(ByVal p_desiredRate As String) As Boolean
        Try
            Dim rv As Boolean = False
            Dim evalMsg As String = ""
            Dim progressbar As ProgressFrm
            Dim rateValue As String = ""
            Dim desiredRate As CCBWRateWrapper = Nothing

            ' The adaptive rate string maps to the master's first available rate; any other value
            ' is parsed as a number and looked up by value.
            If p_desiredRate.Equals(GlobalConsts.ARA_ADAPTIVE_RATE_STR) Then
                desiredRate = CType(MasterODUReflector.AvailableRates(0), CCBWRateWrapper)
            Else
                desiredRate = CType(MasterODUReflector.AvailableRates(MasterODUReflector.GetRateIndexByValue(Convert.ToDouble(p_desiredRate))), CCBWRateWrapper)
            End If
            Link.LocalSiteReflector.DesiredRate = desiredRate
            Link.RemoteSiteReflector.DesiredRate = desiredRate

            rateValue = p_desiredRate

            ' Slave first, then master.
            rv = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()

            rv = rv And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()

            ' Numeric rates get the form's usual postfix; non-numeric ones such as the adaptive
            ' string are closed with ")".
            If GlobalMethods.IsNumeric(rateValue) Then
                evalMsg = m_wizard.RATE_EVALUATION_PREFIX_STR & rateValue & m_wizard.RATE_EVALUATION_POSTFIX_STR
            Else
                evalMsg = m_wizard.RATE_EVALUATION_PREFIX_STR & rateValue & ")"
            End If

            ' A modal progress form shows the evaluation message; it does not affect the result,
            ' which reflects only the two writes.
            progressbar = New ProgressFrm(evalMsg, 10)
            progressbar.ShowDialog()
            progressbar.Dispose()
            progressbar = Nothing

            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Sub OperationFailedNotification()
        MessageBox.Show(GlobalResource.genMsg_SET_FAILED, m_wizard.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Private Sub OnLoadServicesPage()
        Try
            ' VS Access products reload the access services panel; others reload the standard one.
            If m_wizard.VsAccessProduct Then
                AccServicesPanel.InitPageData()
            Else
                ServicesPanel.InitPageData()
            End If

        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

    Private Sub TDMEvaluationFinished()
        Try
            Dim p_invokedEvaluation As Boolean = False

            ' On completion the evaluation label and animation are updated, the buttons re-enabled
            ' and the status bar refreshed with evaluated True. The label check guards against the
            ' form's controls being gone while it closes.
            If m_wizard.TdmTypeSupportedWithMC Then
                ServicesPanel.SetEvaluationLabel()
                ServicesPanel.startTDMEvaluationAnimation(p_invokedEvaluation)
            Else
                If Not (m_wizard.lblARATDMEvaluation Is Nothing) Then 'prevent from Errors in  Linkwiz close
                    m_wizard.lblARATDMEvaluation.Text = GlobalConsts.ARA_TDM_EVALUATING_FINISHED_TXT
                End If
                m_wizard.startTDMEvaluationAnimation(p_invokedEvaluation)
            End If

            UpdateWizardButtons(Me, True, True, True)
            m_wizard.BarConditions(True, False)


        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Sub

#End Region
#Region "VsAccess Services"
    Protected Function BeforeVsAccessServicesPageDisplayed() As Boolean
        Try
            ' Loads the access services panel; a False result disables Next in
            ' Wizard_BeforePageDisplayed.
            Return AccServicesPanel.InitPageData()
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
        End Try
    End Function
    ''' <summary>
    ''' Rate and capacity direction are written when dirty, and capacity direction is always
    ''' written in installation. A failed write is reported and keeps the wizard on this page;
    ''' otherwise the summary follows, and in installation services are set to 0 before leaving.
    ''' </summary>
    Protected Function ValidateVsAccessServicesPage(ByRef p_nextPage As Integer) As Boolean
        Try
            Dim rv As Boolean = True
            Dim success As Boolean = True
            Dim hideSummary As Boolean = False
            Dim nextPage As Integer


            rv = AccServicesPanel.ValidatePageData()
            If Not rv Then
                Return rv
            End If
            ' All three buttons stay disabled while rate and capacity direction are written.
            UpdateWizardButtons(Me, False, False, False)

            If AccServicesPanel.IsRatesDirty Then
                success = SetRate(AccServicesPanel.DesiredRate)
            End If

            If Operation = eOperation.eInstallation OrElse AccServicesPanel.IsCapacityDirectionDirty Then
                ' SetCapacityDirection comes first in the expression and And does not
                ' short-circuit, so capacity direction is written even after a failed rate write.
                success = SetCapacityDirection() And success
                CheckMirNotificationNeeded()
            End If
            If Not success Then
                OperationFailedNotification()
                Return False
            End If
            hideSummary = True
            nextPage = GetWizardPageIndex(Nothing, hideSummary)
            If Operation = eOperation.eInstallation Then
                ' In installation the result of setting services to 0 becomes the return value.
                rv = SetServices(0)
            End If
            p_nextPage = nextPage
            Return rv
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        Finally
            UpdateWizardButtons(Me, True, True, True)
        End Try
    End Function


    Private Function SetCapacityDirection() As Boolean
        Try
            Dim success As Boolean = False
            ' Local and remote may get different directions; the slave is written before the
            ' master.
            Link.LocalSiteReflector.CapacityDirection = AccServicesPanel.DesiredCapacityDirectionLocal
            Link.RemoteSiteReflector.CapacityDirection = AccServicesPanel.DesiredCapacityDirectionRemote
            success = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
            success = success And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
            Return success
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

    Private Function CheckMirNotificationNeeded() As Boolean
        Try
            Dim mirNotifNeeded As Boolean = False
            Dim operationSite As String = String.Empty
            ' An asymmetrical direction with a maximum Ethernet information rate above 2048
            ' triggers the notice, and exactly 2048 does not. Local is checked first, so when both
            ' sites qualify only the local site is named.
            If AccServicesPanel.DesiredCapacityDirectionLocal = eCapacityDirection.eASymmetrical AndAlso _
                Link.LocalSiteReflector.MaxEthInfoRate > 2048 Then
                mirNotifNeeded = True
                operationSite = CType(Link.LocalSiteReflector, CDeviceReflection).Name
            ElseIf AccServicesPanel.DesiredCapacityDirectionRemote = eCapacityDirection.eASymmetrical AndAlso _
               Link.RemoteSiteReflector.MaxEthInfoRate > 2048 Then
                mirNotifNeeded = True
                operationSite = CType(Link.RemoteSiteReflector, CDeviceReflection).Name
            End If

            If mirNotifNeeded Then
                MessageBox.Show(String.Format(GlobalResource.CWizardMgrMsg_MirAffected, operationSite), m_wizard.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return mirNotifNeeded
        Catch exc As Exception
            ErrorLogger.addToLog(exc.StackTrace, exc.Message)
            Return False
        End Try
    End Function

#End Region

End Class
