' Drives the link wizard dialog for WMUX2000 links. It builds the HSS, BRS, services,
' TDM-parameter and antenna-gain page panels, attaches them to the dialog's pages, and answers the
' wizard control's before-display, after-display, validate and before-summary events. Validating a
' page writes the user's choices to the local and remote site reflectors through setObjData and
' picks the next page index, which may skip straight to the last page. Changes that force the
' radios to resynchronise start one shared timer; its ticks are routed by the current page to HSS,
' BRS or antenna counters, and the matching stop routine restores the page and may jump forward.
' The flags m_jumpToSummaryPage and m_jumpToNextPage carry that decision between validation and
' the timer routines. Init must run once before the modal dialog opens, and Dispose removes the
' handlers and stops the configuration monitor.
Imports WizardControl
Imports WmuxCommonCS.ErrorLogger
Imports WmuxDALIntefaces
Imports WmuxSnmpMng.CPER
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.BLExceptions
Imports WmuxBusinessLogic.CBLStateMachine
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports BraveRo
Imports BraveRo.AlertsManager
Imports WmuxDALCommon
Imports BraveRo.WmuxConstItems
Imports BraveRo.WmuxConstItems.WmuxRFBand
Imports BraveRo.Forms.HSS
Imports XPanderControl


   '**************************************************************************************************************
   '*    Name         : CWizardMgr2000                                                                           *
   '*    Description  : Manage link wizard for WMUX2000 products.                                                *
   '**************************************************************************************************************

Partial Public Class CWizardMgr2000
       Inherits CSubWizardMgr
       Implements IDisposable

#Region " Declaration Section "

	'********************************************************************************************************
	'* Members.
	'********************************************************************************************************
	Private WithEvents m_wizard As LinkWizd2000
       ''' <summary>
       ''' Wizard control hosted by the dialog. It is copied from m_wizard in the constructor and
       ''' stays Nothing if that construction fails, which is why many members test it before use.
       ''' </summary>
       Private WithEvents m_wizardControl As Wizard
	''' <summary>
	''' Set by configuration-mode paths (HSS role swap, channel bandwidth change, antenna resync) so
	''' that the next validation of that page sends the wizard to the last page. It is cleared when
	''' the HSS page is shown, at the start of HSSConfigurationChanged and in SetChannelBandwidth.
	''' </summary>
	Private m_jumpToSummaryPage As Boolean = False
	''' <summary>
	''' Set when a validation starts a timed HSS or antenna process and cancels the page change. The
	''' stop routine for that process then jumps to the following page itself and clears the flag.
	''' </summary>
	Private m_jumpToNextPage As Boolean = False

	'********************************************************************************************************
	'* Constants.
	'********************************************************************************************************
	Private ReadOnly SUMMARY_CBW_TITLE As String = GlobalResource.frmMDITxt_lblCBWDescription
	''' <summary>
	''' Unit suffix with an ellipsis, appended after the formatted frequency in the BRS probing and
	''' transmitting status texts.
	''' </summary>
	Private ReadOnly MHz As String = GlobalResource.genTxtMHzUnits & "..."


#End Region 'Declaration Section

#Region " Public Methods & Properties "

	'*************************************************************************************************
	'*    Name         : CWizardMgr2000.New                                                          *
	'*    Description  : Constructor.                                                                *
	'*************************************************************************************************
	Public Sub New(ByRef p_BLCLAdapter As ICommunicationAdapter, ByRef p_pLocalLQ() As PER, _
	ByRef p_pRemoteLQ() As PER, ByRef p_info As Info, ByVal p_operation As eOperation, _
	ByVal p_managerName As String, ByVal p_companyName As String, ByVal p_readOnlyMode As Boolean, ByVal p_encMACAddress As String)

		' The base class receives the link info, the operation kind and the read-only flag before
		' the dialog is built.
		MyBase.New(p_info, p_operation, p_readOnlyMode)

		Try
			' Any exception while building the dialog is logged and swallowed, so this object can
			' exist with m_wizard and m_wizardControl still Nothing.
			m_wizard = New LinkWizd2000(p_BLCLAdapter, p_operation, p_pLocalLQ, p_pRemoteLQ, _
				p_managerName, p_companyName, p_info, p_readOnlyMode, p_encMACAddress)

			m_wizardControl = m_wizard.WizardControl
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

       ''' <summary>
       ''' Sets the enabled state of Back, Next and Cancel in one call. Each button is checked for
       ''' Nothing on its own, so an absent button is skipped without affecting the others. The
       ''' start routines call it with (False, False, True) while a timed process runs, which leaves
       ''' only Cancel usable.
       ''' </summary>
       Public Overrides Sub UpdateWizardButtons(ByVal sender As Object, _
                                                 ByVal p_backEnabledState As Boolean, _
                                                 ByVal p_nextEnabledState As Boolean, _
                                                 ByVal p_cancelEnabledState As Boolean)
           Try
               If Not m_wizardControl Is Nothing Then
                   If Not m_wizardControl.BackButton Is Nothing Then
                       m_wizardControl.BackButton.Enabled = p_backEnabledState
                   End If
                   If Not m_wizardControl.NextButton Is Nothing Then
                       m_wizardControl.NextButton.Enabled = p_nextEnabledState
                   End If
                   If Not m_wizardControl.CancelButton Is Nothing Then
                       m_wizardControl.CancelButton.Enabled = p_cancelEnabledState
                   End If
               End If
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

	''' <summary>
	''' Passes straight through to the dialog's own BarConditions with the same optional flags.
	''' </summary>
	Public Overrides Sub BarConditions(Optional ByVal bEvaluated As Boolean = False, Optional ByVal bForced As Boolean = False)
		m_wizard.BarConditions(bEvaluated, bForced)
	End Sub

#End Region 'Public Methods & Properties

#Region " Wizard Pages Methods "

	'*************************************************************************************************
	'*    Name         : InitWizardPagesTable                                                           *
	'*    Description  : Init wizard pages table of supported slave.                                    *
	'*************************************************************************************************
	Private Sub InitWizardPagesTable()
		Try
			Dim page As CPagePanel

			' The Ethernet variant of the HSS panel is chosen when either site's product supports
			' HSS over Ethernet and that site reports a sync protocol other than none or legacy.
			' Otherwise the plain HSS panel is used. Either way, exactly one panel is stored under
			' eWPHSS.
			If (Link.LocalProductId.HssOverTheEthernetSupported AndAlso _
				IsHssOverEthHWSupported( _
				  CType(Link.LocalSiteReflector, CDeviceReflection).HSSState.SupportedSyncProto)) OrElse _
			   (Link.RemoteProductId.HssOverTheEthernetSupported AndAlso _
				IsHssOverEthHWSupported( _
				  CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState.SupportedSyncProto)) Then
				page = New CPagePanelHssEthernet(Me)
			Else
				page = New CPagePanelHSS(Me)
			End If
			' Hashtable.Add throws on a duplicate key, so this table can be filled only once. Init
			' is the only caller here.
			m_wizardPages.Add(eWizardPages.eWPHSS, page)

			' The BRS page exists only for high-resolution local products, and the antenna page
			' only when the dialog reports antenna gain support. Pages that are not added make the
			' matching panel accessor Nothing, and those accessors are tested before use.
			If (Link.LocalProductId.IsHighResolution) Then
				page = New CPagePanelBRS(Me)
				CType(page, CPagePanelBRS).BRSSupported = True
				m_wizardPages.Add(eWizardPages.eWPBRS, page)
			End If

			' The services and TDM-parameter pages are always created, so ServicesPanel and
			' TDMParamsPanel are used without Nothing checks throughout.
			page = New CPagePanelServices(Me)
			CType(page, CPagePanelServices).Supported = True
			m_wizardPages.Add(eWizardPages.eWPServices, page)

			page = New CPagePanelTDMParameters(Me)
			CType(page, CPagePanelTDMParameters).Supported = True
			m_wizardPages.Add(eWizardPages.eWPTDMParams, page)

			If (m_wizard.AntennaGainSupported) Then
				page = New CPagePanelAntennaGain2000(Me)
				CType(page, CPagePanelAntennaGain2000).AntennaGainSupported = True
				m_wizardPages.Add(eWizardPages.eWPAntennaGain, page)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : ConnectSupportedPages.                                                         *
	'*    Description  : Connect supported pages to wizard forms.                                       *
	'*************************************************************************************************
	Private Sub ConnectSupportedPages()
		Try
			If (Not m_wizardPages Is Nothing AndAlso m_wizardPages.Count > 0) Then
				Dim page As eWizardPages
				' Each panel in the table is parented into its fixed page of the dialog. Hashtable
				' key order is not insertion order, but that does not matter because every key
				' maps to one specific page.
				For Each page In m_wizardPages.Keys
					Select Case page
						Case eWizardPages.eWPHSS
							If Not HSSPanel Is Nothing Then
								CType(m_wizard.wpHSS, Control).Controls.Add(HSSPanel)
							End If
						Case eWizardPages.eWPBRS
							' The BRS and antenna panels are attached only when their Supported
							' flag is set; InitWizardPagesTable sets that flag to True when it
							' creates them.
							If (Not (BRSPanel Is Nothing)) AndAlso BRSPanel.BRSSupported Then
								CType(m_wizard.wpBRS, Control).Controls.Add(BRSPanel)
							End If
						Case eWizardPages.eWPServices
							CType(m_wizard.wpARAServices, Control).Controls.Add(ServicesPanel)
						Case eWizardPages.eWPTDMParams
							CType(m_wizard.wpTDMParameters, Control).Controls.Add(TDMParamsPanel)
						Case eWizardPages.eWPAntennaGain
							If (Not (AntennaGainPanel Is Nothing)) AndAlso AntennaGainPanel.AntennaGainSupported Then
								CType(m_wizard.wpAntennaGain, Control).Controls.Add(AntennaGainPanel)
							End If
					End Select
				Next page
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

#End Region 'Wizard Pages Methods

#Region " Handlers Add/Remove Methods "

	'*************************************************************************************************
	'*    Name         : AddHandlers.                                                                   *
	'*    Description  : Add handlers to link wizard.                                                   *
	'*************************************************************************************************
	Private Sub AddHandlers()
		' AddBasicDataHandlers removes its own subscriptions first, so the four data handlers
		' never end up doubled.
		AddBasicDataHandlers()

		If (m_wizard Is Nothing OrElse AntennaGainPanel Is Nothing) Then
		Else
			AddHandler m_wizard.LoadAntennaPage, AddressOf OnLoadAntennaSettings
		End If

		If Not AntennaGainPanel Is Nothing Then
			' A configuration change reported by the antenna panel goes to
			' OnAntennaConfigurationChange. That method either starts the antenna timed process or
			' jumps to the last page.
			AddHandler AntennaGainPanel.ChangeConfiguration, AddressOf Me.OnAntennaConfigurationChange
		End If

		' These four page events are the main entry points. Before-display loads page data.
		' After-display sets the banner and focus. Validate writes settings and picks the next
		' page. Before-summary fills the summary texts.
		If (Not (m_wizardControl Is Nothing)) Then
			AddHandler m_wizardControl.BeforePageDisplayedEvent, _
				  AddressOf Wizard_BeforePageDisplayed

			AddHandler m_wizardControl.AfterPageDisplayedEvent, _
			   AddressOf Wizard_AfterPageDisplayed

			AddHandler m_wizardControl.ValidatePageEvent, _
				  AddressOf Wizard_ValidatePage

			AddHandler m_wizardControl.BeforeSummaryPageDisplayedEvent, _
				  AddressOf Wizard_BeforeSummaryPageDisplayed
		End If

	End Sub

	'*************************************************************************************************
	'*    Name         : AddBasicDataHandlers                                                           *
	'*    Description  : Add basic data handlers to the link wizard.                                    *
	'*************************************************************************************************
	Private Sub AddBasicDataHandlers()
		Try
			' In VB, RemoveHandler for a delegate that is not subscribed does nothing. Removing
			' first therefore makes this method repeatable, and RefreshConnection relies on that
			' when it re-adds the handlers after a reconnect.
			RemoveBasicDataHandlers()
			AddHandler CType(Link.LinkManager, IDeviceReflectionManager).DeviceMonitorDataUpdated, _
			   AddressOf Me.DeviceMonitorDataUpdated

			AddHandler CType(Link.LinkManager, IDeviceReflectionManager).BLStateMachine.TransitionCompleted, _
			   AddressOf Me.TransitionCompleted

			' Both sites report that TDM evaluation has finished to the same handler.
			AddHandler Link.LocalSiteReflector.TDMEvaluationFinished, _
			   AddressOf TDMEvaluationFinished

			AddHandler Link.RemoteSiteReflector.TDMEvaluationFinished, _
			  AddressOf TDMEvaluationFinished
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : RemoveHandlers                                                                 *
	'*    Description  : Remove handlers to link wizard.                                                *
	'*************************************************************************************************
	Private Sub RemoveHandlers()
		' Undoes AddHandlers. It also removes the timer tick hooked by InitResyncTimer and the
		' button Click handlers hooked by addWizardControlButtonsHandlers. Finalize calls it
		' during teardown.
		RemoveBasicDataHandlers()

		If Not (m_resyncTimer Is Nothing) Then
			RemoveHandler m_resyncTimer.Tick, AddressOf ResyncTimer_Tick
		End If

		If Not m_wizard Is Nothing Then
			RemoveHandler m_wizard.LoadAntennaPage, AddressOf OnLoadAntennaSettings
		End If

		If (Not (m_wizardControl Is Nothing)) Then
			RemoveHandler m_wizardControl.BeforePageDisplayedEvent, _
				 AddressOf Wizard_BeforePageDisplayed

			RemoveHandler m_wizardControl.AfterPageDisplayedEvent, _
			  AddressOf Wizard_AfterPageDisplayed

			RemoveHandler m_wizardControl.ValidatePageEvent, _
				 AddressOf Wizard_ValidatePage

			RemoveHandler m_wizardControl.BeforeSummaryPageDisplayedEvent, _
				 AddressOf Wizard_BeforeSummaryPageDisplayed

		End If

		removeWizardControlButtonsHandlers()
	End Sub

       '*************************************************************************************************
       '*    Name         : RemoveBasicDataHandlers                                                        *
       '*    Description  : Remove basic data handlers to link wizard.                                     *
       '*************************************************************************************************
       Private Sub RemoveBasicDataHandlers()
           Try
               ' With no link manager, the method returns before touching the site reflector
               ' events as well.
               If Link.LinkManager Is Nothing Then
                   Exit Sub
               End If

               RemoveHandler CType(Link.LinkManager, IDeviceReflectionManager).DeviceMonitorDataUpdated, _
                          AddressOf Me.DeviceMonitorDataUpdated

               RemoveHandler CType(Link.LinkManager, IDeviceReflectionManager).BLStateMachine.TransitionCompleted, _
                          AddressOf Me.TransitionCompleted

               RemoveHandler Link.LocalSiteReflector.TDMEvaluationFinished, _
                 AddressOf TDMEvaluationFinished

               RemoveHandler Link.RemoteSiteReflector.TDMEvaluationFinished, _
                 AddressOf TDMEvaluationFinished
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try

       End Sub

	''' <summary>
	''' Runs each time the system page is about to be shown. The leading remove keeps the three
	''' Click handlers from stacking up on repeated visits.
	''' </summary>
	Private Sub addWizardControlButtonsHandlers()
		Try
			removeWizardControlButtonsHandlers()

			AddHandler m_wizardControl.BackButton.Click, _
				AddressOf WizardControl_BackButtonClicked

			AddHandler m_wizardControl.NextButton.Click, _
				AddressOf WizardControl_NextButtonClicked

			AddHandler m_wizardControl.CancelButton.Click, _
				AddressOf WizardControl_CancelButtonClicked

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub removeWizardControlButtonsHandlers()
		Try
			' Each button is checked for Nothing because this also runs from RemoveHandlers during
			' teardown.
			If (Not (m_wizardControl Is Nothing)) Then
				If Not m_wizardControl.BackButton Is Nothing Then

					RemoveHandler m_wizardControl.BackButton.Click, _
								AddressOf WizardControl_BackButtonClicked
				End If

				If Not m_wizardControl.NextButton Is Nothing Then

					RemoveHandler m_wizardControl.NextButton.Click, _
								AddressOf WizardControl_NextButtonClicked
				End If

				If Not m_wizardControl.CancelButton Is Nothing Then

					RemoveHandler m_wizardControl.CancelButton.Click, _
								AddressOf WizardControl_CancelButtonClicked
				End If
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub


#End Region ' Handlers Add/Remove Methods

#Region " Wizard Control Methods "

	'*************************************************************************************************
	'*    Name         : GetWizardPageIndex.                                                            *
	'*    Description  : return the wizard control index of a given wizard page.                        *
	'*************************************************************************************************
	Private Function GetWizardPageIndex( _
	ByRef p_wizardPageToQuery As WizardPage, _
	ByVal p_bringLastPage As Boolean) As Integer

		Try
			' Returns -1 when the control or its collection is absent, when the query page or its
			' name is Nothing, or on error. With p_bringLastPage, the result is the position of
			' the last WizardPage child plus two; otherwise it is the query page's position plus
			' one. Example: children [header, page A, page B, footer] give 4 for a last-page
			' request and 2 for page A. A page that is not among the children gives IndexOf -1,
			' hence 0. Validators assign the result to the next-page argument, and the stop
			' routines pass it to JumpToPage.
			Dim pageIndex As Integer = -1

			If Not m_wizardControl Is Nothing AndAlso Not m_wizardControl.Controls Is Nothing Then
				If (p_bringLastPage) Then

					For i As Integer = m_wizardControl.Controls.Count - 1 To 0 Step -1
						If TypeOf m_wizardControl.Controls.Item(i) Is WizardControl.WizardPage Then
							pageIndex = i + 2
							Exit For
						End If
					Next i

				Else ' Get query page index.
					If Not p_wizardPageToQuery Is Nothing AndAlso _
						Not p_wizardPageToQuery.Name Is Nothing Then
						pageIndex = _
							m_wizardControl.Controls.IndexOf(p_wizardPageToQuery) + 1
					End If
				End If
			End If

			Return pageIndex

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return -1
		End Try

	End Function

	Private Sub BeforeSystemPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
		Try
			' The dialog prepares the system page, and then the Back/Next/Cancel Click handlers
			' are attached again. The system page is therefore where the button handlers get
			' wired.
			m_wizard.beforeSystemPageDisplayed(p_beforeParamsLoading)
			addWizardControlButtonsHandlers()
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : InitResyncTimer.                                                               *
	'*    Description  : initialize Resync timer to activate HSS resync process.                        *
	'*************************************************************************************************
	Private Sub InitResyncTimer(ByVal p_interval As Integer)
		Try
			' One Windows Forms timer is shared by the HSS, BRS and antenna processes. It is
			' created and hooked only once; later calls just change the interval. The timer is
			' left disabled here, and each start routine enables it only if it is not already
			' running.
			If (m_resyncTimer Is Nothing) Then
				m_resyncTimer = New Timer
				AddHandler m_resyncTimer.Tick, AddressOf ResyncTimer_Tick
			End If

			m_resyncTimer.Interval = p_interval
			m_resyncTimer.Enabled = False
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Friend Function GetCurrentRateValue() As String
		Try
			Dim rateValue As String = ""

			' Reads the master ODU's current rate. A positive value is shown as a number, -1
			' selects the alternative rate text, and zero or any other negative gives an empty
			' string. Example: RateValue 54 gives "54".
			If Not MasterODUReflector.CurrentRate Is Nothing Then
				If MasterODUReflector.CurrentRate.RateValue > 0 Then
					rateValue = MasterODUReflector.CurrentRate.RateValue.ToString
				ElseIf MasterODUReflector.CurrentRate.RateValue = -1 Then
					rateValue = MasterODUReflector.CurrentRate.AlternativeRateValue
				End If
			End If

			Return rateValue

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return ""
		End Try
	End Function

	Private Sub CheckReadOnlyMode()
		Try
			' The read-only flag is pushed only when it is True; panels are never switched back to
			' writable here. The services panel always exists, while the antenna panel is
			' optional.
			If ReadOnlyMode Then
				If Not AntennaGainPanel Is Nothing Then AntennaGainPanel.ReadOnlyMode = ReadOnlyMode
				ServicesPanel.ReadOnlyMode = ReadOnlyMode
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub CallCloseWizardWithCallback()
		Try
			' A delegate's BeginInvoke runs CloseWizard on a thread-pool thread, and CallBack then
			' runs after it finishes, also off the UI thread. TransitionCompleted uses this path
			' for timeouts and operation failures.
			Dim closeDelegate As New DelegateCloseWizard(AddressOf CloseWizard)
			closeDelegate.BeginInvoke(New AsyncCallback(AddressOf CallBack), Nothing)
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub CallBack(ByVal ar As IAsyncResult)
		Try
			' Performs the final close (dialog cleanup and CloseMe), then completes the
			' asynchronous call with EndInvoke. Errors from EndInvoke are ignored. Nothing happens
			' if the dialog has already been released.
			If Not m_wizard Is Nothing Then
				CloseWizardAfterCallBack()
				Try
					Dim closeDelegate As DelegateCloseWizard
					Dim result As System.Runtime.Remoting.Messaging.AsyncResult = _
						CType(ar, System.Runtime.Remoting.Messaging.AsyncResult)
					closeDelegate = CType(result.AsyncDelegate, DelegateCloseWizard)
					closeDelegate.EndInvoke(ar)
				Catch innerEx As Exception
				End Try
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub CloseWizard()
		Try
			' Does nothing while IsResyncOn reports a running resync. If the dialog is visible, it
			' drops the ARA handlers, blanks the TDM scale, stops monitoring and evaluation, and
			' shows the link-down message. Otherwise it closes the dialog directly.
			If IsResyncOn Then
				Return
			End If

			If m_wizard.Visible Then
				m_wizard.removeARAHandlers()
				ClearTDMQualityScale()
				m_wizard.RadioView.StopMonitor(True)
				If Not ServicesPanel Is Nothing Then
					ServicesPanel.stopTDMEvaluation()
				End If
				m_wizard.Message4LinkDown()
			Else
				m_wizard.CloseMe(1)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub CloseWizardAfterCallBack()
		Try
			' Closes any open password, antenna, HSS and ring configuration dialogs, and the HSS
			' alert, before CloseMe(1). This way no child dialog is left open when the wizard
			' goes.
			m_wizard.closeLinkPasswordDialog()

			If Not AntennaGainPanel Is Nothing Then
				AntennaGainPanel.CloseAntennaConfigurationDialog()
			End If

			If Not HSSPanel Is Nothing Then
				AlertsManager.CloseAlert(AlertsManager.eSenders.eWizardHSS)
				HSSPanel.CloseHssConfigurationDialog()
			End If

			If Not ServicesPanel Is Nothing Then
				ServicesPanel.CloseRingConfigurationDialog()
			End If

			m_wizard.CloseMe(1)
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub ClearTDMQualityScale()
		' Blanks the TDM quality display for both communities by sending empty data. Used when the
		' HSS page leaves for the summary with Tx disabled, and when the link goes down.
		m_wizard.TDMViewAMA.TDMUpdatedData(eCommunityType.eMasterCommunity, String.Empty)
		m_wizard.TDMViewAMA.TDMUpdatedData(eCommunityType.eSlaveCommunity, String.Empty)
	End Sub

#End Region 'Wizard Control Methods

#Region " Wizard Control Events Handlers "

	'*************************************************************************************************
	'*    Name         : Wizard_BeforePageDisplayed                                                     *
	'*    Description  : Prepare page for start.                                                        *
	'*************************************************************************************************
	Private Sub Wizard_BeforePageDisplayed(ByVal sender As Object, ByVal e As WizardPageDisplayedEventArgs)
		Try
			' Works in two passes. The first pass, with isBeforeParamsLoading True, routes the
			' page to its Before... loader. The second pass, with the flag False, lets the system
			' page refresh SSID info and lets the DFS page run its preparation again. Bar
			' conditions are then re-evaluated with the forced flag.
			Dim isBeforeParamsLoading As Boolean = True
			Cursor.Current = Cursors.WaitCursor

			Select Case e.Page.Name
				Case Me.m_wizard.wpSystem.Name
					BeforeSystemPageDisplayed(isBeforeParamsLoading)

				Case Me.m_wizard.wpDFSChannels.Name
					m_wizard.beforeDFSChannelsPageDisplayed(isBeforeParamsLoading)

				Case m_wizard.wpTDMParameters.Name
					BeforeTDMParametersPageDisplayed()
				Case m_wizard.wpHSS.Name
					BeforeHSSPageDisplayed(isBeforeParamsLoading)

				Case m_wizard.wpBRS.Name
					BeforeBRSPageDisplayed(isBeforeParamsLoading)

				Case m_wizard.wpARAServices.Name
					BeforeServicesPageDisplayed()
				Case m_wizard.wpAntennaGain.Name
					BeforeAntennaGainPageDisplayed(isBeforeParamsLoading)
			End Select

			isBeforeParamsLoading = False

			Select Case e.Page.Name
				Case m_wizard.wpSystem.Name
					m_wizard.HandleSSIDInfoControl()

				Case m_wizard.wpDFSChannels.Name
					m_wizard.beforeDFSChannelsPageDisplayed(isBeforeParamsLoading)

			End Select

			m_wizard.BarConditions(, True)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : Wizard_AfterPageDisplayed                                                      *
	'*    Description  : Set the page banner bitmap after the page was displayed.                       *
	'*************************************************************************************************
	Private Sub Wizard_AfterPageDisplayed(ByVal sender As Object, _
									 ByVal e As WizardPageEventArgs)
		Try
			m_wizard.SetBannerBitmapOnWizardPage(e.Page.Name)

			' On the antenna gain page, Next stays disabled while either site has an automatic
			' antenna type. OnLoadAntennaSettings and stopAntennaTypeProcess apply the same rule.
			If e.Page.Name = m_wizard.wpAntennaGain.Name AndAlso _
			  (Link.LocalSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna OrElse _
			  Link.RemoteSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna) Then
				UpdateWizardButtons(Me, True, False, True)
			End If


			m_wizard.WizardControl_AfterPageDisplayed(sender, e)
			' Focusing Next and making it the dialog's AcceptButton lets Enter advance the wizard.
			m_wizard.WizardControl.NextButton.Focus()
			m_wizard.AcceptButton = m_wizard.WizardControl.NextButton

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : Wizard_ValidatePage                                                            *
	'*    Description  : Validate that a given wizard page contains valid data for working with the     *
	'*                 : radios and the associated wizard page.                                        *
	'*************************************************************************************************
	Private Sub Wizard_ValidatePage(ByVal sender As Object, _
	ByVal e As WizardPageValidateEventArgs)

		Dim errorControl As Control = Nothing

		Try
			Dim validateMessage As String = ""
			Dim setTDMParametersClicked As Boolean = False

			' In read-only mode nothing is written. Only the services page computes its next page
			' (TDM parameters or the last page), and the handler returns without touching e.Valid.
			' The Finally block still restores the cursor and the dialog's enabled state.
			If (ReadOnlyMode) Then
				If (e.Page.Name.Equals(m_wizard.wpARAServices.Name)) Then
					CheckTdmParametersReadOnly(e.NextPage)
				End If
				Return
			End If

			' IsLoaded is cleared before validation; StopBRSResync sets it to True again when a
			' BRS resync ends.
			m_wizard.IsLoaded = False

			Me.m_wizardControl.Cursor = Cursors.WaitCursor

			' validate the currently displayed page before moving to the next page
			If Not m_wizard.ValidatePage(e.Page, errorControl, validateMessage) Then
				' Generic validation comes first. On failure, the error provider marks the
				' offending control, focus moves there, and the page change is refused before any
				' page-specific logic runs.
				m_wizard.epWizard.SetError(errorControl, validateMessage)
				errorControl.Select()
				e.Valid = False
				Exit Sub
			End If

			' Each page validator decides validity and may also overwrite e.NextPage. Several of
			' them receive e or e.Continue, so that a timed process can hold the wizard on the
			' current page.
			Select Case (e.Page.Name)

				Case (Me.m_wizard.wpSystem.Name)
					e.Valid = m_wizard.validateSystemWizardPage(e.NextPage)

				Case (Me.m_wizard.wpDFSChannels.Name)
					e.Valid = m_wizard.validateDFSChannelsWizardPage(e.NextPage, e)


				Case (Me.m_wizard.wpBRS.Name)
					e.Valid = ValidateBRSPage(e.NextPage, e)

				Case (Me.m_wizard.wpHSS.Name)
					e.Valid = ValidateHSSWizardPage(e.NextPage, e.Continue)

				Case (Me.m_wizard.wpARAServices.Name)
					e.Valid = ValidateServicesPage(e.NextPage)

				Case (Me.m_wizard.wpTDMParameters.Name)
					e.Valid = ValidateTDMParametersPage(e.NextPage, setTDMParametersClicked)

				Case (Me.m_wizard.wpAntennaGain.Name)
					e.Valid = ValidateAntennaGainPage(e.NextPage, e.Continue)

			End Select
			' The dialog is disabled while settings are written. The Finally block re-enables it
			' on every exit path, including the early Exit Sub above.
			m_wizard.Enabled = False
			If e.Valid Then

				' Pages other than TDM parameters hand their result to isSettingParamsNeeded. The
				' TDM page instead applies the services with SetServices(False), but only when
				' ValidateTDMParametersPage reported that TDM parameters needed setting.
				If Not e.Page.Name.Equals(Me.m_wizard.wpTDMParameters.Name) Then
					m_wizard.isSettingParamsNeeded(e.Valid, e.Page)
				ElseIf e.Page.Name.Equals(Me.m_wizard.wpTDMParameters.Name) AndAlso _
					setTDMParametersClicked Then
					e.Valid = SetServices(False)
				End If
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		Finally
			m_wizard.Enabled = True
			Me.m_wizardControl.Cursor = Cursors.Default
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : Wizard_BeforeSummaryPageDisplayed                                              *
	'*    Description  : Called before the wizard control displays the generated summary page.          *
	'*************************************************************************************************
       Private Sub Wizard_BeforeSummaryPageDisplayed(ByVal sender As Object, ByVal e As WizardPageSummaryEventArgs)
           Try
               Dim serviceString As String
               Dim bandString As String
               Dim freqAsString As String
               Dim cbw As String
               Dim rate As String
               Dim nrTrunks As Integer
               Dim trunkType As eTrunksType
               ' Starts as the channel label; high-resolution products get its GHz unit text
               ' replaced by MHz below.
               Dim channelString As String = GlobalResource.LinkWizTxt_lblChannel

			' Set wizard control buttons
			m_wizardControl.NextButton.Focus()
			' On the summary only Next stays usable: Cancel is disabled and Back is hidden.
			m_wizardControl.CancelButton.Enabled = False
			m_wizardControl.BackButton.Visible = False

               ' Set the name-value introduction
               e.NameValueIntroduction = _
                  "Link Details"

               ' Make sure we have all the data we need
               If (Me.m_wizard.MasterODUReflectionObj Is Nothing OrElse _
                   Link.BasicDataObj Is Nothing OrElse Me.m_wizard.MasterProductID Is Nothing) Then
                   ' Without master ODU data, basic data or a master product ID, the label and
                   ' value boxes are not filled.
                   Exit Sub
               End If

			' High-resolution products show the desired CBW from GetDesiredCBWValue and a
			' frequency formatted to at least four integer digits and exactly two decimals, e.g.
			' "5785.5" becomes "5785.50". Other products use the dialog's CBW value and the raw
			' frequency text.
			If m_wizard.MasterProductID.IsHighResolution Then
				rate = ServicesPanel.DesiredRate
				cbw = GetDesiredCBWValue()
				freqAsString = String.Format("{0:0000.00}", Convert.ToDouble(Link.BasicDataObj.Details.Freq))
				channelString = channelString.Replace(GlobalResource.genTxtGHzUnits, GlobalResource.genTxtMHzUnits)
			Else
				rate = ServicesPanel.DesiredRate
				cbw = m_wizard.getDesiredCBWValue()
				freqAsString = Link.BasicDataObj.Details.Freq
			End If

			' txtFinishedLabels and txtFinishedFields are filled as two parallel columns. Every
			' entry is followed by two newlines, so the Nth label lines up with the Nth value, and
			' any label added here needs a value in the same position below. With
			' HideSummaryDetails only CBW and SSID are shown.
			With m_wizard.txtFinishedLabels
				If Not m_wizard.HideSummaryDetails Then
					.Text = _
						GlobalResource.CPagePanelServicesTxt_lblServices & ":" & _
						System.Environment.NewLine & System.Environment.NewLine & _
						channelString & ":" & _
						System.Environment.NewLine & System.Environment.NewLine & _
						SUMMARY_CBW_TITLE & _
						System.Environment.NewLine & System.Environment.NewLine & _
						GlobalResource.CPagePanelServicesTxt_lblRate & ":" & _
						System.Environment.NewLine & System.Environment.NewLine & _
						m_wizard.lblSSID.Text & ":"
				Else
					.Text = SUMMARY_CBW_TITLE & _
						 System.Environment.NewLine & System.Environment.NewLine & _
						 m_wizard.lblSSID.Text & ":"
				End If

				.Visible = True
				.BringToFront()
			End With

			With m_wizard.txtFinishedFields
				If Not m_wizard.HideSummaryDetails Then
					trunkType = eTrunksType.eUnknownTrunksType
					' Trunk type stays unknown unless the local IDU object exists and is loaded.
					If ((Not (Link.LocalSiteReflector.IDUObj Is Nothing)) AndAlso _
						Link.LocalSiteReflector.IDUObj.IsLoaded) Then
						trunkType = Link.LocalSiteReflector.IDUObj.TrunksType
					End If

					nrTrunks = Link.BasicDataObj.CurrentTrunksNbr
					' A trunk count of -1, or IduExist being False, means services could not be
					' read. The user is warned, and the rate value falls back to the master's
					' current rate from GetCurrentRateValue.
					If (nrTrunks = -1 OrElse (Not IduExist)) Then
						System.Windows.Forms.MessageBox.Show(NoServices, _
						  m_wizard.Text, MessageBoxButtons.OK, _
						  MessageBoxIcon.Exclamation)
						rate = GetCurrentRateValue()
					End If

					' getServicesDisplayValue turns the trunk count and trunk type into the
					' services text for the first value line.
					.Text = GlobalMethods.getServicesDisplayValue(nrTrunks, trunkType) & _
						System.Environment.NewLine & System.Environment.NewLine & _
						freqAsString & _
						System.Environment.NewLine & System.Environment.NewLine & _
						cbw & _
						System.Environment.NewLine & System.Environment.NewLine & _
						rate & _
						System.Environment.NewLine & System.Environment.NewLine & _
						Link.BasicDataObj.Details.SSID

				Else
					.Text = cbw & _
						System.Environment.NewLine & System.Environment.NewLine & _
						Link.BasicDataObj.Details.SSID
				End If

				.Visible = True
				.BringToFront()
				m_wizard.BarConditions(, True)
			End With
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

#End Region 'Wizard Control Events Handlers 

#Region " Resynch Methods "


	'*************************************************************************************************
	'*    Name         : RefreshConnection.                                                             *
	'*    Description  : refresh the communication between the radio and the DB.                        *
	'*************************************************************************************************
	Public Sub RefreshConnection(ByVal p_Connected As Boolean)
		Try
			' A reconnection matters only while a resync is running. In that case the data
			' handlers are re-added without doubling, because AddBasicDataHandlers removes first,
			' and both monitors restart. On disconnection the handlers are removed and the radio
			' monitor is stopped with False, unlike the True used when the wizard closes.
			If p_Connected Then
				If Not Me.IsResyncOn Then
					Return
				End If

				AddBasicDataHandlers()
				m_wizard.RadioView.StartMonitor()

				If Not Link.LinkManager Is Nothing Then
					Link.LinkManager.StartConfigMonitor(eCommunityType.eInvalidCommunity)
				End If
			Else
				RemoveBasicDataHandlers()
				m_wizard.RadioView.StopMonitor(False)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub


#End Region 'Resynch Methods

#Region " Configuration Methods "

	'*************************************************************************************************
	'*    Name         : Operation Timeout Handling Methods.                                            *
	'*    Description  : Handling cases of operation timeout.                                           *
	'*************************************************************************************************
	Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

		Try

			' State machine events can arrive off the UI thread. The handler re-posts itself
			' through BeginInvoke and returns, so the code below runs on the dialog's thread.
			If (m_wizard.InvokeRequired) Then
				m_wizard.BeginInvoke(New TransitionCompletedHandler(AddressOf TransitionCompleted), New Object() {sender, e})
				Exit Sub
			End If

			Select Case CType(e.EventID, EventID)
				' A transmit timeout closes the wizard unless a resync is running, and in both
				' cases drops the data handlers. An operation failure closes the wizard under the
				' same condition but keeps the handlers. All other listed events are ignored.
				Case EventID.evTxOut
					' General timeout or the communication was stopped by the Com Error Manager
					If Not IsResyncOn Then
						CallCloseWizardWithCallback()
					End If

					RemoveBasicDataHandlers()
				Case EventID.evOperationFaild
					If Not IsResyncOn Then
						CallCloseWizardWithCallback()
					End If
				Case EventID.evActivateLink

				Case EventID.evSetTxAntennaGain

				Case EventID.evMuteLink

				Case EventID.evUnMuteLink

				Case EventID.evSetTdmParams

				Case EventID.evAsyncDeInit

				Case EventID.evSpawnProbe

				Case EventID.evProbeReply

				Case EventID.evProbeTimeout

				Case EventID.evSetServices

				Case EventID.evInstallationDone

				Case EventID.evStartMonitor

			End Select

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub DeviceMonitorDataUpdated(ByVal sender As Object, ByVal e As DeviceMonitorDataUpdatedEventArgs)
		Try
			' Same UI-thread marshalling as TransitionCompleted.
			If m_wizard.InvokeRequired Then
				m_wizard.BeginInvoke(New DeviceMonitorDataUpdatedHandler(AddressOf DeviceMonitorDataUpdated), New Object() {sender, e})
				Exit Sub
			End If

			'*** Show the correct names in the Radios Status View ***
			If (Not (m_wizard.RadioView Is Nothing)) AndAlso (Not (m_wizard.RadioView.RadioView Is Nothing)) Then
				If (Not (m_wizard.RadioView.RadioView.Columns Is Nothing)) AndAlso (m_wizard.RadioView.RadioView.Columns.Count > 1) Then
					If m_wizard.RadioView.RadioView.Columns.Item(1).Text <> CType(Link.LocalSiteReflector, CDeviceReflection).Name Then
						m_wizard.RadioView.RadioView.Columns.Item(1).Text = CType(Link.LocalSiteReflector, CDeviceReflection).Name
					End If
				End If
				If (Not (m_wizard.RadioView.RadioView.Columns Is Nothing)) AndAlso (m_wizard.RadioView.RadioView.Columns.Count > 2) Then
					If m_wizard.RadioView.RadioView.Columns.Item(2).Text <> CType(Link.RemoteSiteReflector, CDeviceReflection).Name Then
						m_wizard.RadioView.RadioView.Columns.Item(2).Text = CType(Link.RemoteSiteReflector, CDeviceReflection).Name
					End If
				End If
			End If

			' While the antenna page is visible, each monitor update refreshes its Tx power
			' display.
			If Not AntennaGainPanel Is Nothing AndAlso AntennaGainPanel.Visible Then
				AntennaGainPanel.UpdateTxPower()
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'*************************************************************************************************
	'*    Name         : ResyncTimer_Tick.                                                              *
	'*    Description  : handle tick of resync timer, check if we need to stop the resync procedure.    *
	'*************************************************************************************************
	Private Sub ResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' Ticks of the shared timer are routed by the page currently shown. HSS ticks go to
			' the resync or the RFP-update counter depending on HSSPanel.ResyncOn. Antenna ticks
			' go to the type-resync or the Tx-power counter depending on the panel's ResyncOn. BRS
			' ticks go to BRSResyncTimer_Tick. On any other page a tick does nothing.
			Select Case m_wizardControl.CurrentPage.Name
				Case m_wizard.wpHSS.Name
					If HSSPanel.ResyncOn Then
						HSSResyncTimer_Tick(sender, e)
					Else
						HSSRfpUpdatingTimer_Tick(sender, e)
					End If
				Case m_wizard.wpBRS.Name
					BRSResyncTimer_Tick(sender, e)
				Case m_wizard.wpAntennaGain.Name
					If (Me.AntennaGainPanel.ResyncOn) Then
						AntennaTypeResyncTimer_Tick(sender, e)
					Else
						TxPowerUpdatingTimer_Tick(sender, e)
					End If
			End Select

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub


#End Region 'Configuration Methods

#Region " Wizard Control Events Handlers "

	Public Sub Init(ByVal owner As System.Windows.Forms.IWin32Window)
		Try
			' The order matters. Pages must be in the table before ConnectSupportedPages parents
			' them and before AddHandlers tests AntennaGainPanel, and the configuration monitor
			' starts before the dialog opens. ShowDialog is modal, so Init returns only after the
			' wizard closes.
			InitWizardPagesTable()
			' Connect supported pages to wizard pages.
			ConnectSupportedPages()
			' Add handlers.
			AddHandlers()

			' Start configuration monitor.
			If Not Link.LinkManager Is Nothing Then
				Link.LinkManager.StartConfigMonitor(eCommunityType.eInvalidCommunity)
			End If

			' Check read only properties.
			CheckReadOnlyMode()
			m_wizard.ShowDialog(owner)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Friend ReadOnly Property WizardPages() As Hashtable
		Get
			' Returns the same Hashtable the panels are stored in, so callers see and affect the
			' live table.
			Return m_wizardPages
		End Get
	End Property

	Private Sub WizardControl_BackButtonClicked(ByVal sender As Object, _
	ByVal e As System.EventArgs)

		Try
			' Going back stops any running TDM evaluation, re-evaluates bar conditions without
			' forcing, and lets the dialog update its page data.
			ServicesPanel.stopTDMEvaluation()
			m_wizard.BarConditions(, False)
			m_wizard.UpdatePageDataOnBack()
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub WizardControl_NextButtonClicked(ByVal sender As Object, _
	ByVal e As System.EventArgs)
		Try
			' Next and Cancel only stop a running TDM evaluation.
			ServicesPanel.stopTDMEvaluation()
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub WizardControl_CancelButtonClicked(ByVal sender As Object, _
	ByVal e As System.EventArgs)
		Try
               ServicesPanel.stopTDMEvaluation()
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region 'Wizard Control Events Handlers 

#Region " HSS Handling "
	'***************************************************************************************
	'*    Name         : HSSResyncTimer_Tick.
	'*    Description  : handle tick of resync timer, check if we need to stop the resync procedure.
	'***************************************************************************************
	Private Sub HSSResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)

		Dim statusText As String

		Try

			' Only ticks on which installation is available are counted. Above 5, services are
			' interrupted once (guarded by IsServicesUpdated), and the label switches to the
			' updating-HSS text if the RFP changed. The 13th counted tick ends the process as a
			' successful resync. The counter is reset near Int32.MaxValue so the addition cannot
			' overflow; at 1000 ms per tick, about 13 s of availability finishes the resync.
			statusText = m_wizard.ST_RESYNCH

               If (m_wizard.InstallationAvailable()) Then
                   If ((HSSPanel.InstallCounter > (Int32.MaxValue - 100))) Then
                       HSSPanel.InstallCounter = 0
                   End If
                   HSSPanel.InstallCounter = HSSPanel.InstallCounter + 1
                   If (HSSPanel.InstallCounter > 12) Then
                       stopHSSProcess(True, True)
                   Else
                       If (HSSPanel.InstallCounter > 5) Then
						If Not m_wizard.IsServicesUpdated Then
							m_wizard.IsServicesUpdated = True
							m_wizard.InterruptServices()
						End If
						If (HSSPanel.HSSRfpValueChanged) Then
							statusText = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
						End If
                       End If
                   End If
			End If

			HSSPanel.lblHSSLinkStatus.Text = statusText

			' The progress bar cycles: it wraps to 0 after reaching Maximum instead of stopping.
			If HSSPanel.pbHSSLinkStatus.Value >= HSSPanel.pbHSSLinkStatus.Maximum Then
				HSSPanel.pbHSSLinkStatus.Value = 0
			Else
				HSSPanel.pbHSSLinkStatus.Value = HSSPanel.pbHSSLinkStatus.Value + 1
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub OnLoadAntennaSettings() Handles m_wizard.LoadAntennaPage
		Try
			' Fills the antenna page with the site names and its data when the dialog raises
			' LoadAntennaPage. It then applies the auto-antenna rule that keeps Next disabled.
			AntennaGainPanel.SetSiteNames(CType(Link.LocalSiteReflector, CDeviceReflection).Name, _
			CType(Link.RemoteSiteReflector, CDeviceReflection).Name)

			AntennaGainPanel.InitPageData()
			If Link.LocalSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna OrElse _
			   Link.RemoteSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna Then
				UpdateWizardButtons(Me, True, False, True)
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub HSSRfpUpdatingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' Every tick is counted, and ticks 1 and 2 only animate. Once the RFP change has taken
			' effect (desired RFP equals the master's external pulse type), services are
			' interrupted once from tick 6 and success is reported on tick 13. When only the HSS
			' configuration changed, the same thresholds apply without the RFP check. If neither
			' holds, the process ends as a failure on tick 15.
			If ((HSSPanel.RFPUpdateCounter > (Int32.MaxValue - 100))) Then
				HSSPanel.RFPUpdateCounter = 0
			End If
			HSSPanel.RFPUpdateCounter = HSSPanel.RFPUpdateCounter + 1
			If (HSSPanel.RFPUpdateCounter > 2) Then
				If (HSSPanel.RFPUpdateCounter > 14) Then
					stopHSSProcess(False, False)
				Else
					If (HSSPanel.HSSRfpValueChanged AndAlso _
						CType(MasterODUReflector, CDeviceReflection).HSSState.DesiredRFPValue = CType(MasterODUReflector, CDeviceReflection).HSSState.ExternalPulseType) Then
						If (HSSPanel.RFPUpdateCounter > 5) Then
							If Not m_wizard.IsServicesUpdated Then
								m_wizard.IsServicesUpdated = True
								m_wizard.InterruptServices()
							End If
						End If
						If (HSSPanel.RFPUpdateCounter > 12) Then
							' Setting Value to 14 fills the bar, because startHSSProcess sets its
							' Maximum to 14 for this update mode.
							HSSPanel.pbHSSLinkStatus.Value = 14
							stopHSSProcess(False, True)
						End If
					ElseIf (HSSPanel.HSSConfigurationChanged) Then
						If (HSSPanel.RFPUpdateCounter > 12) Then
							HSSPanel.pbHSSLinkStatus.Value = 14
							stopHSSProcess(False, True)
						End If
						If (HSSPanel.RFPUpdateCounter > 5) Then
							If Not m_wizard.IsServicesUpdated Then
								m_wizard.IsServicesUpdated = True
								m_wizard.InterruptServices()
							End If
						End If
					End If
				End If
			End If
			HSSPanel.lblHSSLinkStatus.Text = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
			If HSSPanel.pbHSSLinkStatus.Value >= HSSPanel.pbHSSLinkStatus.Maximum Then
				HSSPanel.pbHSSLinkStatus.Value = 0
			Else
				HSSPanel.pbHSSLinkStatus.Value = HSSPanel.pbHSSLinkStatus.Value + 1
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Public Overrides Sub HSSConfigurationChanged(ByVal p_localDesiredHSSOperatingState As eHSSOperatingStates, ByVal p_remoteDesiredHSSOperatingState As eHSSOperatingStates, ByVal p_desiredRFPValue As eHSSExtPulseTypes)
		Try
			Dim isHSSOperatingStateSet As Boolean = False
			Dim isHSSRfpValueSet As Boolean = False
			Dim isNextButtonClick As Boolean = False
			Dim isInstallationNeeded As Boolean = False
			Dim isFinish As Boolean = False
			Dim continueResync As Boolean = True

			' Applies the HSS choices. The operating-state changes are written first, then the
			' RFP. The method then either closes the wizard, starts a resync or update process,
			' jumps to the summary, or presses Next when Tx becomes disabled. HSSPanel.ResetFlags
			' receives whether the state write succeeded.
			Me.m_jumpToSummaryPage = False

			If (HSSPanel.IsHSSOperationStateDirty) Then
				' IsMasterSwitchNeeded decides from the two desired states whether the sites must
				' swap roles; that case is handled as an installation.
				isInstallationNeeded = UICommon.HssHelper.IsMasterSwitchNeeded( _
							   p_localDesiredHSSOperatingState, p_remoteDesiredHSSOperatingState)

				' On FCC/DFS products the swap is done by writing both sites directly, and the
				' normal state writes below are skipped. Trunks and rate index are zeroed on both
				' sites. Mode 2 goes to the local site when the opposite of its master community
				' type is the master community, otherwise to the remote site, and mode 3 goes to
				' the other site, each followed by an HSS state. The ODUs are reset and the wizard
				' closed further down.
				If m_wizard.IsFccDfsProduct AndAlso isInstallationNeeded Then
					Dim currentCommunity As eCommunityType = _
						CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)

					Link.RemoteSiteReflector.DesiredTrunks = 0
					Link.LocalSiteReflector.DesiredTrunks = 0
					Link.RemoteSiteReflector.DesiredRateIndex = 0
					Link.LocalSiteReflector.DesiredRateIndex = 0

					If currentCommunity = eCommunityType.eMasterCommunity Then
						Link.LocalSiteReflector.OperationMode = 2
						isHSSOperatingStateSet = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()

						' And, unlike AndAlso, evaluates both sides, so every write is still
						' attempted after an earlier one fails. The result only records whether
						' all of them succeeded.
						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And Me.SetHSSOperatingState(currentCommunity, p_localDesiredHSSOperatingState)

						Link.RemoteSiteReflector.OperationMode = 3
						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And Me.SetHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, _
														  p_remoteDesiredHSSOperatingState)
					Else
						Link.RemoteSiteReflector.OperationMode = 2
						isHSSOperatingStateSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And Me.SetHSSOperatingState(currentCommunity, p_remoteDesiredHSSOperatingState)

						Link.LocalSiteReflector.OperationMode = 3

						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()

						isHSSOperatingStateSet = isHSSOperatingStateSet _
							And Me.SetHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, p_localDesiredHSSOperatingState)
					End If

					continueResync = False
				ElseIf isInstallationNeeded Then
					' Outside FCC/DFS products, a role swap asks the dialog to set target mode
					' before the states are written.
					isHSSOperatingStateSet = m_wizard.setTargetMode(False)
				Else
					isHSSOperatingStateSet = True
				End If


				' The slave (remote) state is written before the master (local) one.
				' SetHSSOperatingState skips sites without active HSS and counts them as success.
				If continueResync Then
					isHSSOperatingStateSet = isHSSOperatingStateSet And Me.SetHSSOperatingState(eCommunityType.eSlaveCommunity, p_remoteDesiredHSSOperatingState)
					isHSSOperatingStateSet = isHSSOperatingStateSet And Me.SetHSSOperatingState(eCommunityType.eMasterCommunity, p_localDesiredHSSOperatingState)
				End If

				If isHSSOperatingStateSet Then
					HSSPanel.HSSConfigurationChanged = True
				End If
			End If

			If (HSSPanel.IsHSSRfpDirty AndAlso (Not Link.LocalSiteReflector Is Nothing)) Then
				If (HSSPanel.IsHSSOperationStateDirty AndAlso isInstallationNeeded) Then
					' With a role swap, the RFP is written to the community opposite the local
					' site's master type; otherwise it is written to that master type.
					' SetHSSRfpValue maps master to the local site and slave to the remote one.
					isHSSRfpValueSet = Me.SetHSSRfpValue(CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType), p_desiredRFPValue)
				Else
					isHSSRfpValueSet = Me.SetHSSRfpValue(Link.LocalSiteReflector.MasterCommunityType, p_desiredRFPValue)
				End If
				If (isHSSRfpValueSet) Then
					HSSPanel.HSSRfpValueChanged = True
				End If
			End If


			If m_wizard.IsFccDfsProduct AndAlso isInstallationNeeded Then

				' Wait 2 sec to delay our reset of the ODUs
				System.Threading.Thread.Sleep(2000)

				' The remote ODU is reset before the local one, and the wizard then closes with no
				' further page handling.
				CType(Link.RemoteSiteReflector, CDeviceReflection).ResetOdu()
				CType(Link.LocalSiteReflector, CDeviceReflection).ResetOdu()

				m_wizard.CloseMe(1)
				Return
			ElseIf (isInstallationNeeded) Then
				' Other role swaps mark the HSS resync as running before the local site is asked
				' to resynchronise, so IsResyncOn reports it from this point on.
				HSSPanel.ResyncOn = True
				Link.LocalSiteReflector.Resynchronize()
			End If

			' Buttons are re-enabled before the next step is decided; startHSSProcess disables
			' Back and Next again when it starts the timer.
			UpdateWizardButtons(Me, True, True, True)

			' If the desired states leave Tx disabled, the HSS page is finished by pressing Next.
			' ValidateHSSWizardPage then sees TxDisabled and goes to the last page with details
			' hidden.
			isFinish = UICommon.HssHelper.IsTxDisabled(p_localDesiredHSSOperatingState, p_remoteDesiredHSSOperatingState)

			If (isFinish) Then
				HSSPanel.TxDisabled = True
				HSSPanel.HSSResyncTxDisabled = True
				Me.m_wizardControl.NextButton.PerformClick()

			ElseIf (Operation = eOperation.eInstallation) Then
				If (isInstallationNeeded) Then
					startHSSProcess(isInstallationNeeded)
				ElseIf (HSSPanel.HSSRfpValueChanged OrElse HSSPanel.HSSConfigurationChanged) Then
					startHSSProcess(False)
				End If
			ElseIf (Operation = eOperation.eConfiguration) Then
				If (isInstallationNeeded) Then
					m_jumpToSummaryPage = True
					m_wizardControl.NextButton.PerformClick()
				ElseIf (HSSPanel.HSSRfpValueChanged OrElse HSSPanel.HSSConfigurationChanged) Then
					startHSSProcess(False)
				End If
			End If

			HSSPanel.ResetFlags(isHSSOperatingStateSet)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try

	End Sub

	Protected Function BeforeHSSPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
		Try
			' Re-entering the HSS page cancels any pending summary jump before the panel reloads
			' its data. Returns the panel's load result, or the default False after a logged
			' exception.
			Me.m_jumpToSummaryPage = False

			Return HSSPanel.InitPageData()

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function


	Protected Function ValidateHSSWizardPage(ByRef p_nextPage As Integer, _
									   ByRef p_continue As Boolean) As Boolean

		Try
			Dim isHSSOperationStateSet As Boolean = True
			Dim continueResync As Boolean = True
			Dim isStayInResync As Boolean = True
			Dim isAfterConfiguration As Boolean = False
			Dim isHssEnabled As Boolean

			' The return value becomes e.Valid. Tx disabled or a pending summary jump sends the
			' wizard to the last page with details hidden. Switching HSS off, after the alert
			' check agrees, writes Off to both sites and starts the update process; if the alert
			' check returns False, the page is refused. Switching HSS on in that branch writes
			' nothing. When the checkbox state is unchanged, a master state of Off or On, or a
			' matching pulse type, leads to services; otherwise the update process starts.
			isHssEnabled = HSSPanel.chkHSSEnabled.Checked
			If (HSSPanel.TxDisabled) Then
				isAfterConfiguration = True
				Me.m_wizard.HideSummaryDetails = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfiguration)

				Me.ClearTDMQualityScale()
				Me.m_wizard.RadioView.StopMonitor(True)

			ElseIf m_jumpToSummaryPage Then
				m_jumpToSummaryPage = False
				isAfterConfiguration = True
				Me.m_wizard.HideSummaryDetails = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfiguration)

			ElseIf HSSPanel.IsHSSEnabled.Equals(isHssEnabled) = False Then
				If (isHssEnabled = False) Then
					isStayInResync = HSSPanel.CheckForHssAlerts(CObj(m_wizard))
					If isStayInResync Then
						isHSSOperationStateSet = Me.SetHSSOperatingState(eCommunityType.eSlaveCommunity, eHSSOperatingStates.eHSSOperatingStateOff)
						isHSSOperationStateSet = isHSSOperationStateSet And _
							Me.SetHSSOperatingState(eCommunityType.eMasterCommunity, eHSSOperatingStates.eHSSOperatingStateOff)
						If (isHSSOperationStateSet) Then
							HSSPanel.HSSConfigurationChanged = True
							Me.startHSSProcess(False)
							p_continue = False
							continueResync = False
							m_jumpToNextPage = True
						End If
					Else
						isHSSOperationStateSet = False
					End If
				End If
			Else
				If (CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.eHSSOperatingStateOff _
					OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.eHSSOperatingStateOn _
					OrElse HSSPanel.CurrentRFPValue = CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.ExternalPulseType) Then
					AdjustHssDesiredInstall()
					isAfterConfiguration = False
					p_nextPage = Me.GetWizardPageIndex(m_wizard.wpARAServices, isAfterConfiguration)
				Else
					HSSPanel.HSSConfigurationChanged = True
					AdjustHssDesiredInstall()
					Me.startHSSProcess(False)
					p_continue = False
					continueResync = False
					m_jumpToNextPage = True
				End If
			End If

			' Without an IDU the services pages are skipped, and the last page becomes next,
			' overriding the choice above.
			If Not IduExist Then
				isAfterConfiguration = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfiguration)
			End If

			' After a successful or skipped write, the panel's enabled flag follows the checkbox.
			' HSSConfigurationChanged is kept while a jump is pending, because the RFP-update tick
			' routine still reads it.
			If (isHSSOperationStateSet) Then
				HSSPanel.IsHSSEnabled = isHssEnabled
				If (Not m_jumpToNextPage) Then
					HSSPanel.HSSConfigurationChanged = False
				End If
				HSSPanel.TxDisabled = False
			End If

			m_wizard.setMasterReflectionObjRef()

			continueResync = continueResync And isStayInResync

			Return continueResync

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Function SetHSSOperatingState(ByVal p_communityType As eCommunityType, ByVal p_HSSOperatingStateValue As eHSSOperatingStates) As Boolean
		Try
			Dim valueSet As Boolean = False

			' Master community maps to the local site and slave to the remote one. A site without
			' HSS support, or with HSS not active, counts as success with nothing written. An
			' absent reflector or any other community type returns False; otherwise the result is
			' that site's setObjData.
			If p_communityType = eCommunityType.eMasterCommunity Then
				If Me.HSSPanel.HSSSupportedLocal AndAlso Me.HSSPanel.LocalHSSActive Then
					If Not Link.LocalSiteReflector Is Nothing Then
						CType(Link.LocalSiteReflector, CDeviceReflection).HSSDesiredOperatingState = p_HSSOperatingStateValue
						valueSet = CType(Link.LocalSiteReflector, CReflectionObj).setObjData
					End If
				Else
					' Nothing to set
					valueSet = True
				End If

			ElseIf p_communityType = eCommunityType.eSlaveCommunity Then

				If Me.HSSPanel.HSSSupportedRemote AndAlso Me.HSSPanel.RemoteHSSActive Then
					If Not Link.RemoteSiteReflector Is Nothing Then
						CType(Link.RemoteSiteReflector, CDeviceReflection).HSSDesiredOperatingState = p_HSSOperatingStateValue
						valueSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData
					End If
				Else
					' Nothing to set
					valueSet = True
				End If
			End If

			Return valueSet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Sub startHSSProcess(ByVal p_withResync As Boolean)
		Try

			' Uses 1000 ms ticks. The HSS page is disabled and its status label and bar are shown.
			' A resync uses the HSS_RESYNC_PROGRESS_BAR_MAX maximum and an update uses 14.
			' IsServicesUpdated is cleared so the tick routines interrupt services once more.
			Me.InitResyncTimer(1000)
			CType(m_wizard.wpHSS, Control).Enabled = False
			HSSPanel.pbHSSLinkStatus.Visible = True
			HSSPanel.lblHSSLinkStatus.Visible = True

			HSSPanel.pbHSSLinkStatus.Enabled = True
			HSSPanel.lblHSSLinkStatus.Enabled = True
			m_wizard.IsServicesUpdated = False
			If (p_withResync) Then
				HSSPanel.lblHSSLinkStatus.Text = m_wizard.ST_RESYNCH
				HSSPanel.pbHSSLinkStatus.Maximum = HSS_RESYNC_PROGRESS_BAR_MAX
			Else
				HSSPanel.lblHSSLinkStatus.Text = GlobalResource.CPagePanelHSSMsg_UpdatingHSS
				HSSPanel.pbHSSLinkStatus.Maximum = 14
			End If


			HSSPanel.pbHSSLinkStatus.Value = 0
			HSSPanel.pbHSSLinkStatus.Show()

			' The timer is enabled and Back/Next disabled only if the timer was not already
			' running; a second start while it runs just resets the display.
			If ((Not (Me.m_resyncTimer Is Nothing)) AndAlso _
				Not (Me.m_resyncTimer.Enabled)) Then

				Me.m_resyncTimer.Enabled = True
				UpdateWizardButtons(Me, False, False, True)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub stopHSSProcess(ByVal p_afterResync As Boolean, ByVal p_isOperationSucceed As Boolean)
		Try
			' Restores the HSS page and the buttons and hides the status display. The timer is
			' stopped and HSSPanel.ResyncOn cleared only if the timer was running. The end of a
			' resync resets the install counter and the Tx-disabled flag; the end of an update
			' resets the RFP counter and the RFP-changed flag.
			If (Not (Me.m_wizardControl Is Nothing)) Then
				UpdateWizardButtons(Me, True, True, True)
			End If

			If (Not (m_wizard.wpHSS Is Nothing)) Then
				CType(m_wizard.wpHSS, Control).Enabled = True
			End If

			If Not (HSSPanel.pbHSSLinkStatus Is Nothing) Then
				HSSPanel.pbHSSLinkStatus.Enabled = False
				HSSPanel.pbHSSLinkStatus.Visible = False
			End If

			If Not (HSSPanel.lblHSSLinkStatus Is Nothing) Then
				HSSPanel.lblHSSLinkStatus.Enabled = False
				HSSPanel.lblHSSLinkStatus.Visible = False
				HSSPanel.lblHSSLinkStatus.Text = ""
			End If
			If ((Not (Me.m_resyncTimer Is Nothing)) AndAlso _
				Me.m_resyncTimer.Enabled) Then

				Me.m_resyncTimer.Enabled = False

				HSSPanel.ResyncOn = False
			End If
			If (p_afterResync) Then
				HSSPanel.InstallCounter = 0
				HSSPanel.TxDisabled = False
			Else
				HSSPanel.RFPUpdateCounter = 0
				HSSPanel.HSSRfpValueChanged = False
			End If
			HSSPanel.HSSConfigurationChanged = False
			' The panel's current RFP is refreshed from the master site; ValidateHSSWizardPage
			' compares against it on the next attempt.
			HSSPanel.CurrentRFPValue = CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.ExternalPulseType

			If (p_isOperationSucceed) Then
				' On success with a pending jump, the wizard moves to the services page, or to the
				' last page with no banner name when there is no IDU. The services panel is
				' reloaded before the jump.
				If (m_jumpToNextPage) Then

					Dim index As Integer
					Dim pageName As String
					m_jumpToNextPage = False

					If Not IduExist Then
						index = Me.GetWizardPageIndex(Nothing, True)
						pageName = String.Empty
					Else
						index = Me.GetWizardPageIndex(m_wizard.wpARAServices, False)
						pageName = Me.m_wizard.wpARAServices.Name
					End If
					Me.ServicesPanel.InitPageData()

					Me.m_wizardControl.JumpToPage(index)
					Me.m_wizard.SetBannerBitmapOnWizardPage(pageName)
				End If
			Else
				' A failed update (tick 15 of the RFP counter) only informs the user; the page
				' stays where it is.
				System.Windows.Forms.MessageBox.Show(GlobalResource.CPagePanelHSSMsg_FailedUpdateRFP, _
						Me.m_wizard.Text, MessageBoxButtons.OK, _
						MessageBoxIcon.Exclamation)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Function SetHSSRfpValue(ByVal p_communityType As eCommunityType, ByVal p_HSSRfpValue As eHSSExtPulseTypes) As Boolean
		Try
			Dim RfpSet As Boolean = False
			' Unlike SetHSSOperatingState, there is no HSS support check here. Master writes the
			' local site and slave the remote site; any other community, or an absent reflector,
			' returns False.
			If p_communityType = eCommunityType.eMasterCommunity Then
				If Not Link.LocalSiteReflector Is Nothing Then
					CType(Link.LocalSiteReflector, CDeviceReflection).HSSDesiredRFPValue = p_HSSRfpValue
					RfpSet = CType(Link.LocalSiteReflector, CReflectionObj).setObjData
				End If
			ElseIf p_communityType = eCommunityType.eSlaveCommunity Then
				If Not Link.RemoteSiteReflector Is Nothing Then
					CType(Link.RemoteSiteReflector, CDeviceReflection).HSSDesiredRFPValue = p_HSSRfpValue
					RfpSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData
				End If
			End If

			Return RfpSet
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Sub AdjustHssDesiredInstall()
		Try
			' During installation only, when the master's desired HSS state differs from its
			' current one, the current state is written back as the desired state on the local
			' site's master community, discarding the pending change.
			If (CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.DesiredOperatingState <> CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState) _
			 AndAlso (Operation = eOperation.eInstallation) Then
				Me.SetHSSOperatingState(Link.LocalSiteReflector.MasterCommunityType, CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Function IsHssOverEthHWSupported(ByVal supportedProtocols As HssSyncProtocols) As Boolean
		' none and legacy mean no HSS-over-Ethernet hardware; every other value counts as
		' supported.
		Select Case supportedProtocols
			Case HssSyncProtocols.none, _
				HssSyncProtocols.legacy
				Return False
			Case Else
				Return True
		End Select
	End Function

#End Region 'HSS Handling

#Region " BRS Methods "

	Private Sub BRSResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try

			Dim radioFrequencyInKHz As Double
			Dim statusText As String = ""

			If Not Link.BasicDataObj Is Nothing Then

				' The frequency shown in the status comes from the link details, or from the BRS
				' panel's air frequency when the details hold none.
				If ((Link.BasicDataObj.Details.Freq Is Nothing) OrElse (Link.BasicDataObj.Details.Freq.Equals(""))) Then
					radioFrequencyInKHz = Convert.ToDouble(BRSPanel.AirFrequency)
				Else
					radioFrequencyInKHz = Convert.ToDouble(Link.BasicDataObj.Details.Freq)
				End If

				' Each tick takes one of three branches. Installation available: services are
				' interrupted once from tick 6, and the resync stops on tick 13. Configuration
				' available: services are interrupted once from tick 2, and it stops on tick 4.
				' Otherwise the text shows the probing, scanning, transmitting or link-down state.
				' These counters are Int64 and are reset near Int64.MaxValue.
				If (m_wizard.InstallationAvailable()) Then
					If ((BRSPanel.InstallCounter > (Int64.MaxValue - 100))) Then
						BRSPanel.InstallCounter = 0
					End If

					BRSPanel.InstallCounter = BRSPanel.InstallCounter + 1

					statusText = m_wizard.ST_RESYNCH

					If (BRSPanel.InstallCounter > 12) Then
						StopBRSResync()
					Else
						If (BRSPanel.InstallCounter > 5) Then
							If ((Not m_wizard.IsServicesUpdated)) Then
								m_wizard.IsServicesUpdated = True
								m_wizard.InterruptServices()
							End If
						End If
					End If
				ElseIf (m_wizard.ConfigurationAvailable()) Then
					If ((BRSPanel.ConfigCounter > (Int64.MaxValue - 100))) Then
						BRSPanel.ConfigCounter = 0
					Else
						BRSPanel.ConfigCounter = BRSPanel.ConfigCounter + 1
					End If
					statusText = (m_wizard.ST_LINKACTIVE)
					If (BRSPanel.ConfigCounter > 3) Then
						StopBRSResync()
					Else
						If (BRSPanel.ConfigCounter > 1) Then
							If ((Not m_wizard.IsServicesUpdated)) Then
								m_wizard.IsServicesUpdated = True
								m_wizard.InterruptServices()
							End If
						End If
					End If

				Else
					' Any link status not listed leaves the status text empty.
					Select Case Link.BasicDataObj.LinkStatus
						Case eLinkStatus.eScanned
							' Example: a frequency of 5800.5 is shown as "5800.50" followed by the
							' unit suffix.
							statusText = (m_wizard.ST_PROBING & " " & String.Format("{0:0000.00}", radioFrequencyInKHz) & " " & MHz)
						Case eLinkStatus.eScanning
							statusText = (m_wizard.ST_SCANNING)

						Case eLinkStatus.eTransmitting
							statusText = _
							   (m_wizard.ST_TRANSMITTING & " " & String.Format("{0:0000.00}", radioFrequencyInKHz) & " " & MHz)

						Case eLinkStatus.eSuspectLinkDown
							statusText = (m_wizard.ST_LINKDOWN)

					End Select

				End If

				' The panel receives the status text on every tick, even when it is empty.
				BRSPanel.ResyncTimerTick(statusText)

			Else
				' Without basic data, the resync ends at once.
				StopBRSResync()
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region 'BRS Methods

#Region " BRS Page methods "

	Protected Function BeforeBRSPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
		Try
			' Without BRS support in the local product, the page keeps its place but takes the DFS
			' channels heading.
			If (Not Link.LocalProductId.BRSSupported) Then
				m_wizard.wpBRS.Heading = GlobalResource.LinkWizTxt_wpDFSChannelsHeading
			End If

			Return BRSPanel.InitPageData()

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function

	Protected Function ValidateBRSPage(ByRef p_nextPage As Integer, _
						  ByRef p_wizardArgs As WizardPageValidateEventArgs) As Boolean

		Try
			Dim isValid As Boolean = True
			Dim isAfterConfiguration As Boolean = False
			Dim isSetData As Boolean = True

			' A panel validation failure returns False before any navigation is set. A CBW change
			' in configuration leads to the last page; otherwise the antenna gain page is next.
			' The event args are stored on the dialog so that SetBSRData can cancel the page
			' change while a resync runs.
			If Not BRSPanel.ValidatePageData Then
				Return False
			End If

			If (BRSPanel.IsCBWDirty) AndAlso (Operation = eOperation.eConfiguration) Then
				isAfterConfiguration = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfiguration)
			Else
				p_nextPage = Me.GetWizardPageIndex(m_wizard.wpAntennaGain, isAfterConfiguration)
			End If
			m_wizard.m_wizardValidateArgs = p_wizardArgs

			' Settings are written only when the panel reports changes; an unchanged page returns
			' True.
			If (BRSPanel.IsDirty) Then
				isSetData = SetBSRData()
			End If

			Return isSetData

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function

	Private Function SetBSRData() As Boolean
		Try
			Dim dataSet As Boolean = True
			Dim showWarning As Boolean = True

			' A CBW change takes precedence. SetChannelBandwidth also handles a changed frequency
			' itself, so SetAirFrequency, with its Yes/No prompt, runs here only when the CBW is
			' unchanged.
			If BRSPanel.IsCBWDirty Then
				dataSet = dataSet And SetChannelBandwidth()
			ElseIf BRSPanel.IsFrequencyDirty Then
				dataSet = dataSet And SetAirFrequency(showWarning)
			End If

			If (dataSet) AndAlso (BRSPanel.IsBandPlanDirty) Then
				dataSet = SetBandPlan()
			End If

			' Unless a summary jump is pending, a running BRS resync keeps the wizard on the page
			' by clearing Continue and returning False. StopBRSResync later jumps to the antenna
			' page.
			If (Not m_jumpToSummaryPage) Then
				' Stay in wizard page for resync period
				If BRSPanel.ResyncOn Then
					Me.m_wizard.m_wizardValidateArgs.Continue = False
					dataSet = False
				End If
			End If

			Return dataSet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Function SetChannelBandwidth() As Boolean
		Try
			Dim isAlternateBand As Boolean = False
			Dim isAirFrequencyChanged As Boolean = False
			Dim displaySucceedMessage As Boolean = True

			m_jumpToSummaryPage = False
			' When the prompt result is False, nothing is written and False is returned.
			isAlternateBand = m_wizard.promptCBWModificationMessage()

			If isAlternateBand Then

				If Link.LocalSiteReflector Is Nothing OrElse Link.RemoteSiteReflector Is Nothing Then
					Return False
				End If

				' set band plan
				If (BRSPanel.IsBandPlanDirty) Then

					isAirFrequencyChanged = SetBandPlan()

				End If

				' Both sites get the same CBW, with the remote site written before the local one.
				' The panel's initial CBW is updated only if both writes succeed.
				Link.LocalSiteReflector.CurrentChannelBandwidthValue = BRSPanel.CBWValue
				Link.RemoteSiteReflector.CurrentChannelBandwidthValue = BRSPanel.CBWValue

				isAirFrequencyChanged = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

				isAirFrequencyChanged = isAirFrequencyChanged And _
					CType(Link.LocalSiteReflector, CReflectionObj).setObjData()

				If (isAirFrequencyChanged) Then
					BRSPanel.UpdateCBWInitialValue()
				End If

				' The resync flag is set before the frequency is written, and the frequency goes
				' without a prompt, so SetAirFrequency neither asks nor starts its own resync.
				BRSPanel.ResyncOn = True

				If BRSPanel.IsFrequencyDirty Then
					displaySucceedMessage = False
					isAirFrequencyChanged = SetAirFrequency(displaySucceedMessage)
				End If

				' Installation starts the BRS timer. Configuration instead hides the summary
				' details, arms the summary jump and disables the page with only Cancel enabled.
				If (Operation = eOperation.eInstallation) Then
					StartBRSResync()
				Else
					m_wizard.HideSummaryDetails = True
					m_jumpToSummaryPage = True
					UpdateWizardButtons(Me, False, False, True)
					CType(m_wizard.wpBRS, Control).Enabled = False
				End If

				m_wizard.MoveToMode(False)
				' Once the change was accepted, the method returns True whatever the individual
				' writes returned.
				isAirFrequencyChanged = True

			Else
				isAirFrequencyChanged = False
			End If

			Return isAirFrequencyChanged

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Function SetBandPlan() As Boolean
		Try
			Dim isBandPlanSet As Boolean = False

			' The band plan is applied to each site object that exists, but both setObjData calls
			' then run unconditionally, remote first.
			If Not Link.LocalSiteReflector Is Nothing Then
				Link.LocalSiteReflector.AirBandPlan = BRSPanel.BandPlan
			End If

			If Not Link.RemoteSiteReflector Is Nothing Then
				Link.RemoteSiteReflector.AirBandPlan = BRSPanel.BandPlan
			End If

			isBandPlanSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

			isBandPlanSet = isBandPlanSet And _
				CType(Link.LocalSiteReflector, CReflectionObj).setObjData()

			If (isBandPlanSet) Then
				BRSPanel.UpdateBandPlanInitialValue()
			End If

			Return isBandPlanSet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Function SetAirFrequency(ByVal p_showWarning As Boolean) As Boolean
		Try
			Dim dialogResult As System.Windows.Forms.DialogResult
			Dim frequencyResolution As Integer
			Dim isAirFrequencySet As Boolean = False

			' With p_showWarning, the user confirms the resync. Without it, the write proceeds as
			' if Yes were chosen, and no resync is started here.
			If p_showWarning Then
				dialogResult = System.Windows.Forms.MessageBox.Show(WmuxResynchChannel, _
									Me.m_wizard.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			Else
				dialogResult = System.Windows.Forms.DialogResult.Yes
			End If

			If dialogResult = System.Windows.Forms.DialogResult.Yes Then

				UpdateWizardButtons(Me, False, False, True)
				Me.BRSPanel.Enabled = False

				If (BRSPanel.IsBandPlanDirty) Then
					isAirFrequencySet = SetBandPlan()
				End If

				If Not Link.RemoteSiteReflector Is Nothing Then
					' A site whose frequency resolution is 100 or less is not written, and the
					' result becomes False. Example: remote resolution 250 and local 50 write only
					' the remote frequency and return False.
					frequencyResolution = Link.RemoteSiteReflector.AirFrequencyResolution
					If frequencyResolution <= 100 Then
						isAirFrequencySet = False
					Else
						Link.RemoteSiteReflector.CurrentAirFrequency = BRSPanel.AirFrequency
						isAirFrequencySet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
					End If
				End If

				If Not Link.LocalSiteReflector Is Nothing Then
					frequencyResolution = Link.LocalSiteReflector.AirFrequencyResolution
					If frequencyResolution <= 100 Then
						isAirFrequencySet = False
					Else
						Link.LocalSiteReflector.CurrentAirFrequency = BRSPanel.AirFrequency
						' The local result is combined with the remote one, so both must succeed
						' before the initial frequency is updated.
						isAirFrequencySet = isAirFrequencySet And _
							CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
					End If
				End If

				If (isAirFrequencySet) Then
					BRSPanel.UpdateAirFrequencyInitialValue()
				End If

				' Only the prompted path sets the BRS resync flag, asks the local site to
				' resynchronise and starts the timer.
				If (p_showWarning) Then
					BRSPanel.ResyncOn = True
					Link.LocalSiteReflector.Resynchronize()
					StartBRSResync()
				End If
			End If

			Return isAirFrequencySet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Sub StartBRSResync()
		Try
			' Uses the BRS interval constant instead of the 1000 ms used by the HSS and antenna
			' processes. The panel prepares its resync display, and IsServicesUpdated is cleared
			' for the tick routine.
			Me.InitResyncTimer(BRS_RESYNC_TIMER_INTERVAL)

			Me.BRSPanel.PrepareToResync()
			m_wizard.IsServicesUpdated = False

			If (Not m_resyncTimer Is Nothing AndAlso (Not m_resyncTimer.Enabled)) Then

				m_resyncTimer.Enabled = True
				UpdateWizardButtons(Me, False, False, True)
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub StopBRSResync()
		Try
			Dim index As Integer
			Dim pageName As String = String.Empty

			' Acts only while the timer is running, and AbortReselectChannel stops it, so any
			' later call does nothing. It then interrupts services when an IDU exists, loads the
			' antenna page and jumps to it. Finally it reapplies the auto-antenna Next rule and
			' marks the dialog loaded.
			If m_resyncTimer.Enabled Then
				AbortReselectChannel()
				If (IduExist) Then
					m_wizard.InterruptServices()
				End If
				index = GetWizardPageIndex(m_wizard.wpAntennaGain, False)
				pageName = Me.m_wizard.wpAntennaGain.Name
				AntennaGainPanel.SetSiteNames(CType(Link.LocalSiteReflector, CDeviceReflection).Name, _
									 CType(Link.RemoteSiteReflector, CDeviceReflection).Name)
				AntennaGainPanel.InitPageData()

				Me.m_wizardControl.JumpToPage(index)
				Me.m_wizard.SetBannerBitmapOnWizardPage(pageName)
				Me.BRSPanel.FinishResync()

				UpdateWizardButtons(Me, True, True, True)
				If Link.LocalSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna OrElse _
				   Link.RemoteSiteReflector.AntennaParamsObj.AntennaType = eAntennaType.eAutoAntenna Then
					UpdateWizardButtons(Me, True, False, True)
				End If
				Me.m_wizard.IsLoaded = True
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub AbortReselectChannel()
		Try
			' Re-enables all buttons, ends the panel's resync display, stops the timer and clears
			' IsServicesUpdated; it does not change the page.
			If (Not Me.m_wizardControl Is Nothing) Then
				UpdateWizardButtons(Me, True, True, True)
			End If

			Me.BRSPanel.FinishResync()

			If ((Not (Me.m_resyncTimer Is Nothing)) AndAlso Me.m_resyncTimer.Enabled) Then
				Me.m_resyncTimer.Enabled = False
			End If


			m_wizard.IsServicesUpdated = False

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub



	Private Function GetDesiredCBWValue() As String
		Try
			' Prefers the CBW text shown on the BRS panel. Otherwise it divides the master's
			' current channel bandwidth by 1000 and converts the result to text, e.g. 20000 gives
			' "20". Errors fall back to "20".
			Dim cbw As String = "20"

			If BRSPanel.CBWDisplayValue <> String.Empty Then
				cbw = BRSPanel.CBWDisplayValue
			Else
				cbw = m_wizard.MasterODUReflectionObj.CurrentChannelBandwidthValue / 1000
			End If

			Return cbw

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return "20"
		End Try
	End Function

#End Region 'BRS Page methods 

#Region " Services Page Methods "

	Protected Function BeforeServicesPageDisplayed() As Boolean
		Try
			' Returns the panel's load result, or False after a logged exception.
			Return ServicesPanel.InitPageData()
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function


	Protected Function ValidateServicesPage(ByRef p_nextPage As Integer) As Boolean

		Dim ethOnlyConfig As Boolean = False
		Try
			Dim isValid As Boolean = True
			Dim isRatesConfig As Boolean = True
			Dim nextPage As Integer = 0
			Dim isInstallation As Boolean = False
			Dim isAfterConfigureClick As Boolean = False
			Dim isServicesSetupDone As Boolean = False

			' Any running TDM evaluation is stopped before the page is validated and written.
			ServicesPanel.stopTDMEvaluation()

			isValid = ServicesPanel.ValidatePageData()
			If Not isValid Then
				Return isValid
			End If


			' When IsTDMParametersRelevant is True, the TDM parameters page follows and only the
			' Tx ratio is set. Otherwise hot standby is turned off and the wizard goes to the last
			' page. In that case services are written during installation or when they changed,
			' and only the Tx ratio is set otherwise.
			ethOnlyConfig = ServicesPanel.IsTDMParametersRelevant()
			' All buttons are disabled while settings are written. The Finally block re-enables
			' them on every exit, including the early return on invalid data.
			UpdateWizardButtons(Me, False, False, False)


			' A rate change is written first. If it fails, the generic set-failed message is shown
			' and the page is refused.
			If (ServicesPanel.IsRatesDirty) Then
				isRatesConfig = SetRate()
			End If

			If Not ethOnlyConfig Then
				ServicesPanel.SetHotStandbyMode(False)
			End If

			If (isRatesConfig) Then
				If ethOnlyConfig Then
					nextPage = Me.GetWizardPageIndex(m_wizard.wpTDMParameters, isAfterConfigureClick)
					ServicesPanel.SetTxRatio(True)
				Else
					isAfterConfigureClick = True
					nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfigureClick)
					' Or evaluates both operands; the services are set when either condition
					' holds.
					If (Operation = eOperation.eInstallation) Or ServicesPanel.IsServicesDirty Then
						isValid = SetServices(True)
					Else
						ServicesPanel.SetTxRatio(False)
					End If
				End If
				p_nextPage = nextPage
			Else
				OperationFailedNotification()
				isValid = False
			End If

			Return (isValid)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		Finally
			UpdateWizardButtons(Me, True, True, True)
		End Try
	End Function

	Private Sub TDMEvaluationFinished()
		Try
			Dim FinishFirstTime As Boolean = False

			' Raised by either site. Refreshes the evaluation label and animation, re-enables all
			' buttons, and re-evaluates bar conditions as evaluated but not forced.
			ServicesPanel.SetEvaluationLabel()
			ServicesPanel.startTDMEvaluationAnimation(FinishFirstTime)
			UpdateWizardButtons(Me, True, True, True)
			m_wizard.BarConditions(True, False)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

#End Region 'Services Page Methods

#Region " TDMParameters Page Methods "


	Protected Function BeforeTDMParametersPageDisplayed() As Boolean
		Try
			' The TDM panel is loaded from the services panel's pending choices: its dirty flag,
			' the desired services and the desired TDM type.
			Return TDMParamsPanel.InitPageData(ServicesPanel.IsServicesDirty, _
									 ServicesPanel.DesiredServices, ServicesPanel.DesiredTDMType)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function

	Protected Function ValidateTDMParametersPage(ByRef p_nextPage As Integer, _
												 ByRef p_isDirty As Boolean) As Boolean
		Try

			Dim isValid As Boolean = True
			Dim isDataSet As Boolean = True
			Dim isTDMEnabled As Boolean
			Dim isAfterConfigureClick As Boolean = False
			Dim msgStr As String

			' p_isDirty reports whether TDM parameters needed setting; Wizard_ValidatePage uses it
			' to decide whether to apply services afterwards.
			isTDMEnabled = IsTDMParamsNeedToBeSet()
			p_isDirty = isTDMEnabled

			If (isTDMEnabled) Then
				' Each dirty item (jitter buffer, Tx clock, line coding, line interface) is
				' written separately and folded into isDataSet, so one failure does not stop the
				' remaining writes.
				If ((ServicesPanel.IsLocalJBDirty) OrElse (ServicesPanel.IsRemoteJBDirty)) Then
					isValid = SetTDMJitterBuffer()
					isDataSet = isDataSet And (isValid)
				End If
				If TDMParamsPanel.IsTxClockDirty Then
					isValid = SetTxClock()
                       isDataSet = isDataSet And (isValid)
                   End If

                   If (TDMParamsPanel.IsLineCodeDirty) Then
                       isValid = SetLineCoding()
                       isDataSet = isDataSet And (isValid)
                   End If

				If (TDMParamsPanel.IsLineInterfaceDirty) Then
					isValid = SetLineInterface()
					isDataSet = isDataSet And (isValid)
				End If

                   ServicesPanel.SetHotStandbyMode(False)

               End If

			' Success leads to the last page. Any failed write keeps the TDM parameters page as
			' next and shows a failure message whose caption depends on the operation.
			If (isDataSet) Then
				isAfterConfigureClick = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isAfterConfigureClick)
			Else
				isAfterConfigureClick = False


				If (Operation = eOperation.eConfiguration) Then
					msgStr = GlobalResource.ctlBRSConfigTxt_grpBRSSettings
				Else
					msgStr = GlobalResource.CPagePanelServicesMsg_Installation
				End If

				p_nextPage = Me.GetWizardPageIndex(m_wizard.wpTDMParameters, _
									isAfterConfigureClick)

				System.Windows.Forms.MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateTdmParams, _
							 GlobalResource.frmMDIMsg_Link & " " & msgStr, _
							MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return isDataSet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try

	End Function

#End Region 'TDMParameters Page

#Region " Resources Set Methods "

	Private Function SetServices(ByVal p_ethernetOnly As Boolean) As Boolean
		Try
			Dim isTrunksUpdate As Boolean = False

			' Both sites get the same trunk count, and the slave site is written before the
			' master. On success, p_ethernetOnly also sets the Tx ratio, and the result becomes
			' that of moveToNormalMode. On failure the user gets the set-failed message.
			Link.LocalSiteReflector.DesiredTrunks = ServicesPanel.DesiredServices
			Link.RemoteSiteReflector.DesiredTrunks = ServicesPanel.DesiredServices

			isTrunksUpdate = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
			isTrunksUpdate = isTrunksUpdate And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()

			If (isTrunksUpdate) Then
				If (p_ethernetOnly) Then
					ServicesPanel.SetTxRatio(False)
				End If
				isTrunksUpdate = m_wizard.moveToNormalMode(ServicesPanel.DesiredServices)
			Else
				OperationFailedNotification()
			End If
			Return isTrunksUpdate

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	Private Function SetRate() As Boolean
		Dim objAvailableRate As CCBWRateWrapper = Nothing
		Dim isRateSet As Boolean = False

		Try

			' The adaptive-rate choice takes the first available rate. A numeric choice looks up
			' the rate index for that value and subtracts 127 to get the position in
			' AvailableRates; for example, an index of 130 selects element 3.
			If ServicesPanel.DesiredRate.Equals(ARA_ADAPTIVE_RATE_STR) Then
				objAvailableRate = CType(MasterODUReflector.AvailableRates(0), CCBWRateWrapper)
			Else
				objAvailableRate = CType(MasterODUReflector.AvailableRates(MasterODUReflector.GetRateIndexByValue(Convert.ToDouble(ServicesPanel.DesiredRate)) - 127), CCBWRateWrapper)
			End If

			Link.LocalSiteReflector.DesiredRate = objAvailableRate
			Link.RemoteSiteReflector.DesiredRate = objAvailableRate
			' The same rate object goes to both sites, with the slave written before the master.
			' The panel's initial rate is updated only if both writes succeed.
			isRateSet = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
			isRateSet = isRateSet And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
			If (isRateSet) Then
				ServicesPanel.UpdateRateInitialValue(ServicesPanel.DesiredRate)
			End If

			Return isRateSet

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function

	' This method just saves doing a lot of repeat-code that would have to be in ValidateServicesPage
	Private Sub CheckTdmParametersReadOnly(ByRef p_nextPage As Integer)
		Try
			'In ReadOnly mode the GUI should display Tdm Parameters page as well.
			Dim isTDMEnabled As Boolean = False
			' isTDMEnabled is passed as the last-page flag. It is False when TDM parameters apply,
			' so the TDM page is next, and True otherwise, so the last page is next.
			If ServicesPanel.IsTDMParametersRelevant() Then
				p_nextPage = Me.GetWizardPageIndex(m_wizard.wpTDMParameters, isTDMEnabled)
			Else
				isTDMEnabled = True
				p_nextPage = Me.GetWizardPageIndex(Nothing, isTDMEnabled)
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub OperationFailedNotification()
		' Shows the generic set-failed message with the dialog's title. Used after failed rate,
		' services or antenna Tx mode writes.
		System.Windows.Forms.MessageBox.Show(GlobalResource.genMsg_SET_FAILED, Me.m_wizard.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
	End Sub

	Protected Function SetLineInterface() As Boolean
		Try
			Dim isTDMLineInterfaceSet As Boolean = True

			' For each site whose line interface is dirty, an Ethernet TDM type writes
			' LineInterface and any other type writes LineImpedance. A site that is not dirty is
			' skipped, and the result stays True when neither site is dirty.
			If (TDMParamsPanel.IsLineInterfaceLocalDirty) Then
				If (ServicesPanel.DesiredTDMType = eTrunksType.eEthernet) Then
					CType(Link.LocalSiteReflector, CODUSiteReflection2000).LineInterface = TDMParamsPanel.DesiredTDMLineInterfaceLocal
				Else
					CType(Link.LocalSiteReflector, CODUSiteReflection2000).LineImpedance = TDMParamsPanel.DesiredTDMLineImpedanceLocal
				End If
				isTDMLineInterfaceSet = CType(Link.LocalSiteReflector, CReflectionObj).setObjData
			End If

			If (TDMParamsPanel.IsLineInterfaceRemoteDirty) Then
				If (ServicesPanel.DesiredTDMType = eTrunksType.eEthernet) Then
					CType(Link.RemoteSiteReflector, CODUSiteReflection2000).LineInterface = TDMParamsPanel.DesiredTDMLineInterfaceRemote
				Else
					CType(Link.RemoteSiteReflector, CODUSiteReflection2000).LineImpedance = TDMParamsPanel.DesiredTDMLineImpedanceRemote
				End If
				isTDMLineInterfaceSet = isTDMLineInterfaceSet And _
					CType(Link.RemoteSiteReflector, CReflectionObj).setObjData
			End If

			Return isTDMLineInterfaceSet
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function
#End Region ' Resources Set Methods

#Region " Antenna Gain page methods "
	Private Sub OnAntennaConfigurationChange(ByVal p_resync As Boolean)
		Try

			' Stores the resync flag on the panel. Without resync, the update process starts. With
			' resync, FCC/DFS products zero trunks and rate, resynchronise and start the process.
			' Configuration mode instead hides the summary details, arms the summary jump and
			' presses Next. Installation mode moves the dialog's mode and then starts the resync
			' process.
			If (p_resync) Then
				AntennaGainPanel.ResyncOn = True
			Else
				AntennaGainPanel.ResyncOn = False
			End If
			If Not p_resync Then
				startAntennaTypeProcess(p_resync)
			Else
				If (Me.m_wizard.IsFccDfsProduct) Then
					AntennaChangeWithoutInstallation()
					startAntennaTypeProcess(p_resync)
				ElseIf (Me.Operation = eOperation.eConfiguration) Then
					Me.m_wizard.HideSummaryDetails = True
					Me.m_jumpToSummaryPage = True
					UpdateWizardButtons(Me, True, True, True)

					Me.m_wizard.MoveToMode(False)
					' Pressing Next re-enters Wizard_ValidatePage. Unless a jump to the next page
					' is pending, the antenna validator there passes m_jumpToSummaryPage as the
					' last-page flag, which selects the last page.
					Me.m_wizardControl.NextButton.PerformClick()
				Else
					Me.m_wizard.MoveToMode(False)
					startAntennaTypeProcess(p_resync)
				End If
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Function BeforeAntennaGainPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean
		Try

			' Site names are set before the page data loads. The result is the panel's load
			' result, or False after a logged exception.
			AntennaGainPanel.SetSiteNames(CType(Link.LocalSiteReflector, CDeviceReflection).Name, _
					CType(Link.RemoteSiteReflector, CDeviceReflection).Name)

			Return AntennaGainPanel.InitPageData()

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function

	Private Function ValidateAntennaGainPage(ByRef p_nextPage As Integer, _
											  ByRef p_continue As Boolean) As Boolean
		Try

			Dim isValidate As Boolean = True
			Dim isFinish As Boolean = False
			Dim isSetTxModeOk As Boolean = True
			Dim errorCaption As String = String.Empty
			Dim bAntennaConfigChange As Boolean = False
			Dim diversityAlert As String


			' A panel validation failure refuses the page; read-only mode accepts it without
			' writing anything.
			If (Not AntennaGainPanel.ValidatePageData()) Then
				Return False
			End If

			If (ReadOnlyMode) Then
				Return True
			End If

			'Diversity
			If (AntennaGainPanel.DiversitySupported AndAlso AntennaGainPanel.IsDirty) Then
				If AntennaGainPanel.AntennaTxModeDirty Then
					diversityAlert = GenerateDiversityAlert()

					' On masters that support 40 MHz CBW, a non-empty ATDD conflict message
					' switches from the plain Yes/No box to the CBW alert form. The form's first
					' option also turns the master's HSS off.
					If Link.MasterProductId.Cbw40Supported Then
						errorCaption = GetAtddConflictMessage(AntennaGainPanel.AntennaTxModeDesired)
						If (Not errorCaption.Equals(String.Empty)) Then
							bAntennaConfigChange = True
						End If
					End If

					If Not diversityAlert.Equals(String.Empty) Then
						If (bAntennaConfigChange) Then
							Dim dlgResult As System.Windows.Forms.DialogResult
							Dim errorAlertDialog As New frmCBWAlert(errorCaption, diversityAlert, Me.m_wizard.Text, True)
							errorAlertDialog.ShowDialog()

							dlgResult = errorAlertDialog.AlertResult
							Dim enuUserSelectedOption As frmCBWAlert.eOptionNumber = errorAlertDialog.OptionNumber

							errorAlertDialog.Dispose()
							errorAlertDialog = Nothing


							If dlgResult = System.Windows.Forms.DialogResult.OK Then

								If (enuUserSelectedOption = frmCBWAlert.eOptionNumber.eONFirst) Then
									' First option is to disable HSS
									CType(Link.MasterSiteReflector, CDeviceReflection).HSSDesiredOperatingState = eHSSOperatingStates.eHSSOperatingStateOff
									CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
								End If
							Else
								Return False
							End If
						Else
							diversityAlert = diversityAlert & System.Environment.NewLine & System.Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
							If System.Windows.Forms.MessageBox.Show(diversityAlert, Me.m_wizard.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.No Then
								Return False
							End If
						End If

						' After a successful write, the antenna process is started through
						' OnAntennaConfigurationChange(True) and the page change is cancelled;
						' m_jumpToNextPage lets stopAntennaTypeProcess move on afterwards. In
						' configuration, the next page is first set to the last page.
						isSetTxModeOk = SetAntennaTxMode(AntennaGainPanel.AntennaTxModeDesired)

						If (isSetTxModeOk) Then
							AntennaGainPanel.AntennaTxModeMismatchDetected = False

							If Me.Operation = eOperation.eConfiguration Then
								p_nextPage = Me.GetWizardPageIndex(Nothing, True)
							End If

							Me.OnAntennaConfigurationChange(True)

							p_continue = False
							isValidate = False
							Me.m_jumpToNextPage = True
						Else
							OperationFailedNotification()
						End If
					End If
				ElseIf AntennaGainPanel.AntennaTxModeMismatchDetected Then
					isSetTxModeOk = SetAntennaTxMode(AntennaGainPanel.AntennaTxModeDesired)

					If (isSetTxModeOk) Then
						AntennaGainPanel.AntennaTxModeMismatchDetected = False
					Else
						OperationFailedNotification()
					End If
				End If
			End If


			' Unless a jump is pending, the next page is HSS when supported, the last page when
			' there is no IDU, or services otherwise. Passing m_jumpToSummaryPage as the last-page
			' flag turns the HSS or services choice into the last page.
			If (Not m_jumpToNextPage) Then
				If (m_wizard.HSSSupported) Then
					p_nextPage = Me.GetWizardPageIndex(m_wizard.wpHSS, Me.m_jumpToSummaryPage)
				ElseIf Not IduExist Then
					isFinish = True
					p_nextPage = Me.GetWizardPageIndex(Nothing, isFinish)
				Else
					p_nextPage = Me.GetWizardPageIndex(m_wizard.wpARAServices, Me.m_jumpToSummaryPage)
				End If
			End If

			' False when a process was started or the write failed. After a logged exception, the
			' default False is returned.
			Return isValidate And isSetTxModeOk

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Function
	
	Private ReadOnly Property AntennaGainPanel() As CPagePanelAntennaGain2000
		Get
			' Returns Nothing when the antenna page was not created; callers check for that before
			' use.
			If Me.m_wizardPages.ContainsKey(eWizardPages.eWPAntennaGain) Then
				Return CType(Me.m_wizardPages.Item(eWizardPages.eWPAntennaGain), CPagePanelAntennaGain2000)
			End If

			Return Nothing
		End Get
	End Property

	Private Sub startAntennaTypeProcess(ByVal p_resync As Boolean)
		Try
			' Uses 1000 ms ticks. The configure buttons and the Tx mode group are disabled and the
			' counters reset. The bar maximum is 5 for a resync and 4 for an update.
			Me.InitResyncTimer(1000)

			AntennaGainPanel.btnConfigLocal.Enabled = False
			AntennaGainPanel.btnConfigRemote.Enabled = False
			AntennaGainPanel.grpAntTxMode.Enabled = False

			m_wizard.IsServicesUpdated = False

			AntennaGainPanel.InstallCounter = 0
			AntennaGainPanel.ConfigCounter = 0
			AntennaGainPanel.pbAntennaTypeStatus.Visible = True
			AntennaGainPanel.lblAntennaTypeStatus.Visible = True

			AntennaGainPanel.pbAntennaTypeStatus.Enabled = True
			AntennaGainPanel.lblAntennaTypeStatus.Enabled = True

			If (p_resync) Then
				AntennaGainPanel.lblAntennaTypeStatus.Text = m_wizard.ST_RESYNCH
				AntennaGainPanel.pbAntennaTypeStatus.Maximum = 5
			Else
				AntennaGainPanel.lblAntennaTypeStatus.Text = GlobalResource.CPagePanelAntennaGain2000Msg_UpdatingConfig
				AntennaGainPanel.pbAntennaTypeStatus.Maximum = 4
			End If

			AntennaGainPanel.pbAntennaTypeStatus.Value = 0
			AntennaGainPanel.pbAntennaTypeStatus.Show()

			If ((Not (Me.m_resyncTimer Is Nothing)) AndAlso _
				Not (Me.m_resyncTimer.Enabled)) Then

				Me.m_resyncTimer.Enabled = True
				UpdateWizardButtons(Me, False, False, True)
			End If
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub AntennaTypeResyncTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try
               ' Counts ticks on which installation, or failing that configuration, is available;
               ' ticks with neither only animate. On the first counted tick, services are
               ' interrupted once, through both the link manager's BL interrupt and the dialog.
               ' The fourth counted tick ends the process as a successful resync.
               If (m_wizard.InstallationAvailable()) Then
                   If ((AntennaGainPanel.InstallCounter > (Int32.MaxValue - 100))) Then
                       AntennaGainPanel.InstallCounter = 0
                   End If

                   AntennaGainPanel.InstallCounter = AntennaGainPanel.InstallCounter + 1
                   If (AntennaGainPanel.InstallCounter >= 4) Then
                       stopAntennaTypeProcess(True, True)
                   Else
                       If (AntennaGainPanel.InstallCounter >= 1) Then
                           If ((Not m_wizard.IsServicesUpdated)) Then
                               m_wizard.IsServicesUpdated = True
							CType(Link.LinkManager, IDeviceReflectionManager).RaiseBLInterrupt(eBLInterruptTypes.eInterruptServices, Nothing, eCommunityType.eInvalidCommunity)
							m_wizard.InterruptServices()
                           End If
                       End If
                   End If
               Else
                   If (m_wizard.ConfigurationAvailable()) Then
                       If ((AntennaGainPanel.ConfigCounter > (Int32.MaxValue - 100))) Then
                           AntennaGainPanel.ConfigCounter = 0
                       Else
                           AntennaGainPanel.ConfigCounter = AntennaGainPanel.ConfigCounter + 1
                       End If
                       If (AntennaGainPanel.ConfigCounter >= 4) Then
                           stopAntennaTypeProcess(True, True)
                       Else
                           If (AntennaGainPanel.ConfigCounter >= 1) Then
                               If ((Not m_wizard.IsServicesUpdated)) Then
                                   m_wizard.IsServicesUpdated = True
								CType(Link.LinkManager, IDeviceReflectionManager).RaiseBLInterrupt(eBLInterruptTypes.eInterruptServices, Nothing, eCommunityType.eInvalidCommunity)
                                   m_wizard.InterruptServices()
                               End If
                           End If
                       End If
                   End If
               End If
               AntennaGainPanel.ResyncTimerTick(m_wizard.ST_RESYNCH)
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

	Private Sub TxPowerUpdatingTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
		Try
               ' Every tick is counted. Services are interrupted once from tick 2, and the update
               ' ends successfully on tick 4, about 4 s at the 1000 ms interval.
               If ((AntennaGainPanel.TxPowerCounter > (Int32.MaxValue - 100))) Then
                   AntennaGainPanel.TxPowerCounter = 0
               End If

               AntennaGainPanel.TxPowerCounter = AntennaGainPanel.TxPowerCounter + 1
               If (AntennaGainPanel.TxPowerCounter >= 4) Then
                   stopAntennaTypeProcess(False, True)
               Else
                   If (AntennaGainPanel.TxPowerCounter >= 2) Then
					If (Not m_wizard.IsServicesUpdated) Then
                           m_wizard.IsServicesUpdated = True
                           m_wizard.InterruptServices()
                       End If
                   End If
               End If
               AntennaGainPanel.ResyncTimerTick(GlobalResource.CPagePanelAntennaGain2000Msg_UpdatingConfig)
           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

       Private Sub stopAntennaTypeProcess(ByVal p_afterResync As Boolean, ByVal p_isOperationSucceed As Boolean)
           Try
               If (Not (Me.m_wizardControl Is Nothing)) Then
                   ' Next is re-enabled, and the Tx mode and configuration status refreshed, only
                   ' when neither site has an automatic antenna; otherwise only Back and Cancel
                   ' are enabled.
                   If (Link.LocalSiteReflector.AntennaParamsObj.AntennaType <> eAntennaType.eAutoAntenna) AndAlso _
                       (Link.RemoteSiteReflector.AntennaParamsObj.AntennaType <> eAntennaType.eAutoAntenna) Then
                       UpdateWizardButtons(Me, True, True, True)
                       AntennaGainPanel.UpdateAntennaTxModeStatus()
                       AntennaGainPanel.UpdateAntennaConfigStatusIcon(False)
                   Else
                       UpdateWizardButtons(Me, True, False, True)
                   End If
               End If
               AntennaGainPanel.btnConfigLocal.Enabled = True
               AntennaGainPanel.btnConfigRemote.Enabled = True
               AntennaGainPanel.grpAntTxMode.Enabled = True

               If Not (AntennaGainPanel.pbAntennaTypeStatus Is Nothing) Then
                   AntennaGainPanel.pbAntennaTypeStatus.Enabled = False
                   AntennaGainPanel.pbAntennaTypeStatus.Visible = False
               End If

               If Not (AntennaGainPanel.lblAntennaTypeStatus Is Nothing) Then
                   AntennaGainPanel.lblAntennaTypeStatus.Enabled = False
                   AntennaGainPanel.lblAntennaTypeStatus.Visible = False
                   AntennaGainPanel.lblAntennaTypeStatus.Text = ""
               End If
               If ((Not (Me.m_resyncTimer Is Nothing)) AndAlso _
                   Me.m_resyncTimer.Enabled) Then

                   Me.m_resyncTimer.Enabled = False
                   AntennaGainPanel.ResyncOn = False
               End If
               ' All three counters are reset regardless of which process ended.
               AntennaGainPanel.InstallCounter = 0
               AntennaGainPanel.ConfigCounter = 0
               AntennaGainPanel.TxPowerCounter = 0

               ' A pending jump goes to the HSS page when HSS is supported, otherwise to services,
               ' or to the last page with no banner name when there is no IDU. The target panel is
               ' reloaded before JumpToPage.
               If (Me.m_jumpToNextPage) Then
                   Me.m_jumpToNextPage = False
                   Dim index As Integer
                   Dim pageName As String
                   If Me.m_wizard.HSSSupported Then
                       index = Me.GetWizardPageIndex(m_wizard.wpHSS, False)
                       pageName = Me.m_wizard.wpHSS.Name
                       Me.HSSPanel.InitPageData()
                   Else
                       If Not IduExist Then
                           index = Me.GetWizardPageIndex(Nothing, True)
                           pageName = String.Empty
                       Else
                           index = Me.GetWizardPageIndex(m_wizard.wpARAServices, False)
                           pageName = Me.m_wizard.wpARAServices.Name
                           Me.ServicesPanel.InitPageData()
                       End If
                   End If

                   Me.m_wizardControl.JumpToPage(index)
                   Me.m_wizard.SetBannerBitmapOnWizardPage(pageName)

               End If

           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
           End Try
       End Sub

	Private Sub AntennaChangeWithoutInstallation()
		Try
			Dim isUpdateSet As Boolean = False

			' Zeroes trunks and rate index on both sites, remote written first. The local site is
			' asked to resynchronise only if both writes succeed.
			Link.RemoteSiteReflector.DesiredTrunks = 0
			Link.LocalSiteReflector.DesiredTrunks = 0

			Link.RemoteSiteReflector.DesiredRateIndex = 0
			Link.LocalSiteReflector.DesiredRateIndex = 0
			isUpdateSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
			isUpdateSet = isUpdateSet And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
			If (isUpdateSet) Then
				Link.LocalSiteReflector.Resynchronize()
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Function SetAntennaTxMode(ByVal p_mode As eAntennaTxMode) As Boolean
		Dim isUpdateSet As Boolean = False
		Try
			' The same mode goes to both sites, remote written first. The panel's initial value is
			' updated only when both writes succeed. After an exception, the value reached so far
			' is returned.
			Link.RemoteSiteReflector.AntennaTxMode = p_mode
			Link.LocalSiteReflector.AntennaTxMode = p_mode

			isUpdateSet = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
			isUpdateSet = isUpdateSet And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()

			If (isUpdateSet) Then
				AntennaGainPanel.UpdateAntennaTxModeInitialValue()
			End If

			Return isUpdateSet
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return isUpdateSet
		End Try
	End Function

       Private Function GenerateDiversityAlert() As String
           Dim diversityAlert As String = String.Empty
           Try
               ' Only the diversity and closed-loop modes produce an alert; any other mode returns
               ' an empty string. FCC/DFS products get the installation text appended, even in
               ' configuration. Other products get the configuration text in configuration and the
               ' installation text otherwise.
               If AntennaGainPanel.AntennaTxModeDesired = eAntennaTxMode.eAntennaDiversityTx Then
                   diversityAlert = GlobalResource.genMsg_DIVERSITY_TO_DIVERSITY
               ElseIf AntennaGainPanel.AntennaTxModeDesired = eAntennaTxMode.eAntennaClosedLoopTx Then
                   diversityAlert = GlobalResource.genMsg_DIVERSITY_TO_MIMO
               End If

               If Not diversityAlert.Equals(String.Empty) Then
                   If (m_wizard.IsFccDfsProduct) Then
                       diversityAlert = diversityAlert & System.Environment.NewLine & GlobalResource.genMsg_DIVERSITY_INSTALLATION
                   ElseIf (Operation = eOperation.eConfiguration) Then
                       diversityAlert = diversityAlert & System.Environment.NewLine & GlobalResource.genMsg_DIVERSITY_CONFIGURATION
                   Else
                       diversityAlert = diversityAlert & System.Environment.NewLine & GlobalResource.genMsg_DIVERSITY_INSTALLATION
                   End If
               End If
               Return diversityAlert

           Catch ex As Exception
               WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
               Return diversityAlert
           End Try

       End Function

	Private Function GetAtddConflictMessage(ByVal p_antennaTxMode As eAntennaTxMode) As String
		Try
			Dim retVal As String = String.Empty
			' The master's channel bandwidth is divided by 1000 and rounded by Convert.ToInt32,
			' which rounds ties to even; for example, 40000 gives 40. The desired Tx mode is
			' passed for both sites, and an empty result means no conflict.
			Dim currentCBW As Integer = Convert.ToInt32(Link.MasterSiteReflector.CurrentChannelBandwidthValue / 1000)
			Dim masterAntennaType As eAntennaType = Link.LocalSiteReflector.AntennaParamsObj.AntennaType
			Dim slaveAntennaType As eAntennaType = Link.RemoteSiteReflector.AntennaParamsObj.AntennaType

			retVal = CType(Link.MasterSiteReflector, CODUSiteReflection2000).GetAntennaAtddConflictMessage( _
			currentCBW, masterAntennaType, slaveAntennaType, _
				  p_antennaTxMode, p_antennaTxMode, Operation = eOperation.eConfiguration, False)

			Return retVal
		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
			Return String.Empty
		End Try
	End Function
#End Region 'Antenna Gain page methods
	

#Region " Properties "

	'****************************************************************************************************
	'* Name: IsResyncOn                                                                                 *
	'* Description   : Returns whether we are currently in resync.                                      *
	'****************************************************************************************************
	Private ReadOnly Property IsResyncOn() As Boolean
		Get
			' True if any resync is in progress: either of the dialog's two resync flags, the HSS
			' resync or HSS Tx-disabled flag, the BRS resync, or the antenna resync. Panels that
			' do not exist are skipped. CloseWizard, TransitionCompleted and RefreshConnection
			' consult this property.
			Dim isResyncStarted As Boolean = _
						 m_wizard.OldReSynchOn OrElse m_wizard.ACSReSynchOn
			If (Not (Me.HSSPanel Is Nothing)) Then
				isResyncStarted = (isResyncStarted OrElse HSSPanel.ResyncOn _
								 OrElse HSSPanel.HSSResyncTxDisabled)
			End If

			If Not BRSPanel Is Nothing Then
				isResyncStarted = (isResyncStarted OrElse BRSPanel.ResyncOn)
			End If
			If Not (Me.AntennaGainPanel Is Nothing) Then
				isResyncStarted = (isResyncStarted OrElse _
								   AntennaGainPanel.ResyncOn)
			End If

			Return isResyncStarted
		End Get
	End Property

#End Region 'Properties

	Public Sub Dispose() Implements IDisposable.Dispose
		Try
			' Calls Finalize directly to do the cleanup, then suppresses the finalizer so the
			' garbage collector does not run it a second time.
			Me.Finalize()
			GC.SuppressFinalize(Me)

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	'This method overrides the underlying Finalize
	Protected Overrides Sub Finalize()
		Try
			' Teardown runs in this order: the HSS and BRS panels are disposed, and the page table
			' is cleared and released. Then all handlers are removed and the configuration monitor
			' is stopped. Last, the dialog's error provider and the dialog itself are disposed.
			' MyBase.Finalize runs in the Finally block whatever fails.
			If Not HSSPanel Is Nothing Then
				HSSPanel.Dispose()
			End If

			If Not BRSPanel Is Nothing Then
				BRSPanel.Dispose()
			End If

			If Not m_wizardPages Is Nothing Then
				m_wizardPages.Clear()
				m_wizardPages = Nothing
			End If

			' Handlers are removed after the page table has been released; RemoveHandlers does not
			' use the table.
			RemoveHandlers()

			If Not Link.LinkManager Is Nothing Then
				Link.LinkManager.StopConfigMonitor(eCommunityType.eInvalidCommunity)
			End If

			If Not m_wizard Is Nothing Then
				m_wizard.epWizard.Dispose()
				m_wizard.Dispose()
				m_wizard = Nothing
			End If

		Catch ex As Exception
			WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
		Finally
			MyBase.Finalize()
		End Try
	End Sub
End Class
