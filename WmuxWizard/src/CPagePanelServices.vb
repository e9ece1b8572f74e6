' Shows and edits a radio link's TDM services, rate, jitter buffers, hot standby, ATDD ratio, ring
' and QoS settings as one page of a wizard. InitPageData reads the link's site reflectors into the
' controls and resets the desired services bitmap, TDM type and dirty flags. The services dialog,
' the rate list and the jitter buffer controls then change that shared desired state. The Evaluate
' button writes evaluation values through setObjData and keeps re-sending the services bitmap from
' a one-second timer until the evaluation is stopped. ValidatePageData, SetTxRatio,
' SetHotStandbyMode and the Friend properties let the wizard check, apply and read the result, so
' InitPageData must run first, because it also sets the current Tx ratio those checks compare
' against.
Option Explicit On
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxBusinessLogic

''' <summary>
''' The desired values and dirty flags below are reset only in InitPageData, and change in three
''' places: the services dialog, the mandatory TDM adjustment in ValidatePageData, and SetTxRatio or
''' SetHotStandbyMode when their writes succeed.
''' </summary>
Public Class CPagePanelServices
    Inherits BraveRo.CPagePanel

#Region "Members"
    ' ======================================================================================= Members
    Private m_isSupported As Boolean = False
    ' ARA TDM Evaluation
    Friend Const TDM_EVALUATION_TIMER_INTERVAL As Integer = 1000 ' (1 second)

    ''' <summary>
    ''' Counts timer ticks between evaluation writes. startTDMEvaluation seeds it with 26 so that
    ''' the first runTDMEvaluation call writes at once, and abortTDMEvaluation sets it back to 0.
    ''' </summary>
    Private m_ARATDMEvaluationCounter As Integer
    ''' <summary>
    ''' The Tick handler is attached by AddHandlers and not by a Handles clause, so it runs once per
    ''' AddHandler call. Its interval is set only when the evaluation starts, and it is stopped by
    ''' stopTDMEvaluation or abortTDMEvaluation.
    ''' </summary>
    Private WithEvents m_tmrTDMEvaluation As Windows.Forms.Timer ' This timer is meant to last for the total time of ARA TDM evaluation

    ' Services Dialog
    Private m_frmServicesConfig As frmServicesConfiguration
    ''' <summary>
    ''' Raised only while ShowDialog is running, so that closeServiceConfigurationDialog disposes
    ''' the dialog only while it is on screen.
    ''' </summary>
    Private m_frmServicesConfigIsOpened As Boolean = False ' Indicates whether frmServicesConfig is being displayed now or not
    ''' <summary>
    ''' The services dialog is built once and reused through UpdateFormData on later clicks.
    ''' InitPageData disposes it and clears this flag, so the next click builds it again from fresh
    ''' link data.
    ''' </summary>
    Private m_frmServiceConfigCreated As Boolean = False
    ''' <summary>
    ''' Copied from the dialog's IsTDMTypeChanged when the user confirms with OK, and cleared in
    ''' InitPageData.
    ''' </summary>
    Private m_isTDMTypeDirty As Boolean = False

    ''' <summary>
    ''' Set from the dialog's IsTDMPortsDirty, or forced to True by the TDM adjustment in
    ''' ValidatePageData. ValidatePageData also reads it to decide whether the ATDD ratio must
    ''' change and whether to propose adjustments.
    ''' </summary>
    Private m_isServicesDirty As Boolean = False
    ''' <summary>
    ''' Starts from the master IDU's trunks type and is replaced by the dialog's choice.
    ''' setTDMTypeEval writes it to both sites.
    ''' </summary>
    Private m_desiredTDMType As eTrunksType = eTrunksType.NONE
    ''' <summary>
    ''' A services bitmap taken from the active service or from the dialog's DesiredTDMPorts. Zero
    ''' means no TDM ports, which is what lets the ATDD panel show and makes IsTDMParametersRelevant
    ''' return False. ValidatePageData may overwrite it with the master's ActiveTrunks value.
    ''' </summary>
    Private m_desiredServices As Integer
    ''' <summary>
    ''' Set only by SetHotStandbyMode after both sites accept the new mode, and read through
    ''' ServiceActivationRequired.
    ''' </summary>
    Private m_serviceActivationRequired As Boolean = False

    ' Ethernet Ring
    Private m_currentTxRatio As Integer

    ''' <summary>
    ''' True only while btnRingConfig_Click is showing the ring dialog modally.
    ''' </summary>
    Private m_frmRingConfigIsOpened As Boolean = False
    ''' <summary>
    ''' Created for each click of the ring button and disposed afterwards, or earlier by
    ''' CloseRingConfigurationDialog.
    ''' </summary>
    Private m_frmRingConfiguration As BraveRo.frmRingConfiguration

#End Region

#Region "C'tor & D'tor"
    ' ======================================================================================= C'tor and D'tor
    Public Sub New(ByRef hook As Object)
        InitializeComponent()

        ' Translate form into currently shown language
        BraveRo.UIMethods.ApplyCultureToForm(Me)

        ' The hook is kept for its Operation, ReadOnlyMode, BarConditions and MasterODUReflector
        ' members, all of which the page uses later.
        m_pSubWizardMgr = hook

        ' The timer must exist before AddHandlers runs, because AddHandlers attaches its Tick
        ' event and would throw on a null timer.
        m_tmrTDMEvaluation = New Windows.Forms.Timer()
        m_disposed = False

        ' Attaches the handlers that have no Handles clause. RemoveHandlers must detach exactly
        ' the same set, or the handlers will fire twice after a re-attach.
        AddHandlers()
    End Sub

#End Region

#Region "Exposed Interface"
    ' ======================================================================================= Exposed Interface

    ''' <summary>
    ''' Write page data into the UI
    ''' </summary>
    ''' <returns>True if succeded else False</returns>
    ''' <remarks></remarks>
    Public Overrides Function InitPageData() As Boolean
        ' Every failure path returns False: a missing active service, or any exception, which is
        ' logged.
        Try
            ' init bars conditions
            MyBase.InitPageData()

            ' Init variables
            Dim isCurrentTxRatio As Boolean = False
            Dim l_serviceWarpper As WmuxBusinessLogic.CARAServiceWrapper
            ' Without an active service the page cannot load. The warning's title joins the link
            ' prefix with the maintenance or the installation text, and the method returns before
            ' any control is changed.
            If Not Link.MasterSiteReflector.ActiveService Is Nothing Then
                l_serviceWarpper = Link.MasterSiteReflector.ActiveService
            Else
                Dim l_msg As String
                If m_pSubWizardMgr.Operation = eOperation.enMaintenance Then
                    l_msg = ctlBRSConfigTxt_grpBRSSettings
                Else
                    l_msg = CPagePanelServicesMsg_Installation
                End If
                MessageBox.Show(CPagePanelServicesMsg_FailedLoadSevicePage, frmMDIMsg_Link & " " & l_msg, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            ' Each load starts on the services tab, whichever tab was open before.
            tabCtrlService.SelectedTab = tpService

            ' Init data
            m_isServicesDirty = False
            ' Re-entering the page throws away any unapplied choices: both dirty flags are cleared
            ' and the desired type and bitmap are re-read from the device.
            m_isTDMTypeDirty = False
            m_desiredTDMType = Link.MasterSiteReflector.IDUObj.TrunksType
            m_desiredServices = l_serviceWarpper.ServicesValue

            ' A dialog cached from an earlier visit would hold stale trunk data, so it is disposed
            ' here and rebuilt on the next click.
            If m_frmServiceConfigCreated AndAlso Not m_frmServicesConfig Is Nothing Then
                m_frmServicesConfig.Dispose()
                m_frmServicesConfig = Nothing
                m_frmServiceConfigCreated = False
            End If

            ' The services label and icon are refreshed only when the master reports at least one
            ' available service value. Otherwise the label keeps its previous text.
            If Not Link.MasterSiteReflector.ARAAvailableServicesValues Is Nothing AndAlso Link.MasterSiteReflector.ARAAvailableServicesValues.Count > 0 Then
                ' The old icon is removed first, because CheckForBannedServices only adds an icon
                ' and never removes one.
                RemoveServicesInformationIcon()
                CheckForBannedServices()

                ' Services
                lblServicesValue.Text = getServicesDisplayValue(l_serviceWarpper.ServicesNumber _
                                                            , l_serviceWarpper.ServicesType)
            End If

            ' If there are no services or no TDM - the user is not allowed to use the services sub-wizard
            If Link.MasterSiteReflector.AvailableTrunks < 1 AndAlso Link.MasterSiteReflector.AvailableTrunksT1 < 1 Then 'R4.0 T1
                ' With no E1 and no T1 trunks available, the dialog cannot be opened, and the
                ' jitter buffer and hot standby tabs are taken out of the tab control.
                btnServiceConfig.Enabled = False
                tabCtrlService.Controls.Remove(tpTDMJitterBuffer)
                tabCtrlService.Controls.Remove(tpHotStandby)
            Else
                ' Tabs removed on an earlier load are put back here. This button state can still
                ' be overridden below: InitHotStanby disables it on a mode mismatch, and read-only
                ' mode sets it again.
                btnServiceConfig.Enabled = True
                If Not tabCtrlService.Controls.Contains(tpTDMJitterBuffer) Then
                    tabCtrlService.Controls.Add(tpTDMJitterBuffer)
                End If
                If Not tabCtrlService.Controls.Contains(tpHotStandby) Then
                    tabCtrlService.Controls.Add(tpHotStandby)
                End If
            End If

            ' TDM Jitter Buffer
            lblJBWarning.NotificatinIcon = eNotifyIcon.Exclamation
            ' Runs before UpdateRatesList, which decides whether the loaded jitter buffer controls
            ' stay enabled.
            loadTDMJitterBufferValues()

            ' Hot Standby
            InitHotStanby()

            ' Besides rebuilding the rate list, this sets the jitter buffer lock, the Evaluate
            ' button and the wizard buttons from the active services bitmap.
            UpdateRatesList(l_serviceWarpper.ServicesValue, l_serviceWarpper.ServicesType)

            ' On access products the rate is shown but cannot be changed.
            If IsAccessProduct Then
                cbxRate.Enabled = False
            End If

            loadLinkDistance()

            ' Fills the inventory panel, which ShowAtddPanel hides when the ATDD control is shown.
            InitInventoryList()

            ' Also records m_currentTxRatio, which ValidatePageData compares against 500 and
            ' against the master's desired ratio.
            InitAtddControl()

            ' In read-only mode the service tab's controls are disabled. The services button stays
            ' enabled when at least one service exists, so the dialog can still be opened in its
            ' read-only form.
            If m_pSubWizardMgr.ReadOnlyMode() Then
                enableConfiguration(False, tpService.Controls)
                If l_serviceWarpper.ServicesNumber <= 0 Then
                    btnServiceConfig.Enabled = False
                Else
                    btnServiceConfig.Enabled = True
                End If
            End If

            InitRingControl()

            ' Only BRS links lose the QoS tab. If the tab was already removed on an earlier load,
            ' Contains is False and the Else branch still initialises the QoS controls.
            If Link.LinkType = eProjectType.BRS AndAlso tabCtrlService.Controls.Contains(tpQoS) Then
                tabCtrlService.Controls.Remove(tpQoS)
            Else
                InitQoSData(IsQoSSupported())
            End If
            Return True

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False when no services are configured (the label shows WmuxNone), when the user
    ''' declines the ATDD prompt, or on an exception. The maintenance prompts change the desired
    ''' services and ForceSet, but never the result.
    ''' </summary>
    Public Overrides Function ValidatePageData() As Boolean
        Try
            Dim isValid As Boolean = True
            Dim isAtddMsgShown As Boolean = False
            Dim ARASwitchValidationMsg As String = String.Empty

            ' Validate the ARA Switch re-configuration
            If lblServicesValue.Text = WmuxNone Then
                ' Clearing isValid here also skips the maintenance adjustment block below.
                isValid = False ' To exit Add TDM Jitter Buffer warning msg
            End If

            Dim isTxRatioDirty As Boolean
            ' The ATDD prompt applies only when ATDD is supported on the link and either site that
            ' supports HSS is in the HSSStateEnabledAtdd operating state.
            If IsAtddSupported AndAlso ((Link.LocalProductId.HSSSupported AndAlso CType(Link.LocalSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd) OrElse (Link.RemoteProductId.HSSSupported AndAlso CType(Link.RemoteSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd)) Then
                isTxRatioDirty = m_isServicesDirty AndAlso Link.MasterSiteReflector.ActiveTrunks = 0 AndAlso m_currentTxRatio <> 500 ' Check for TDM related changes + it must be a number
                ' Example: the user picked new services, the master has 0 active trunks and the
                ' current ratio is 600. isTxRatioDirty is then True, and the default
                ' ATDD_CHANGED_TO_STDD text is shown.
                If ctlATDD.IsDirty OrElse isTxRatioDirty Then
                    Dim msgTxTitle As String = genMsg_ATDD_CHANGED_TO_STDD
                    Dim outOfLimits As String = String.Empty

                    ' When only the ATDD control changed, the text depends on the current ratio:
                    ' at 500 the NOT_STDD text is used. In both branches the text is replaced by
                    ' the out-of-limits text when IsOutsideSubLimits fills outOfLimits.
                    If Not isTxRatioDirty Then ' Update message for ATDD change
                        If m_currentTxRatio = 500 Then ' Changing from the currently fixed STDD ratio
                            msgTxTitle = genMsg_ATDD_CHANGED_TO_NOT_STDD
                            If ctlATDD.IsOutsideSubLimits(outOfLimits) Then
                                ' then user is asked if he wants to change the ratio according to the values or not.
                                msgTxTitle = String.Format(genMsg_AtddChange_StddToFatddOutOfLimits, outOfLimits)
                            End If
                        Else ' ATDD to (F)ATDD change
                            If ctlATDD.IsOutsideSubLimits(outOfLimits) Then
                                ' then user is asked if he wants to change the ratio according to the values or not.
                                msgTxTitle = String.Format(genMsg_AtddChange_StddToFatddOutOfLimits, outOfLimits)
                            End If
                        End If
                    End If
                    ' Services/ATDD change cancelled
                    If MessageBox.Show(msgTxTitle & Environment.NewLine & Environment.NewLine & genMsg_IF_CONTINUE _
                                       , CPagePanelServicesTxt_lblServices _
                                       , MessageBoxButtons.YesNo _
                                       , MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                        ' Answering No blocks leaving the page.
                        isValid = False
                    End If
                    ' Marks that one prompt has already been shown, so the maintenance prompt
                    ' below is skipped even when the user answered Yes.
                    isAtddMsgShown = True
                End If
            End If

            ' Check Services / ATDD and TDM "proposed" changes - for maintenance only
            If Not isAtddMsgShown AndAlso isValid AndAlso m_pSubWizardMgr.Operation = eOperation.enMaintenance Then
                ' valid means an ATDD ratio adjustment is being proposed. configureTDMValues means
                ' desired trunks exceed active trunks and the services should be reset to the
                ' active count.
                Dim valid As Boolean = False
                Dim configureTDMValues As Boolean = False

                If IsAtddSupported Then
                    ' When ATDD is supported on the link and the master HSS is in one of its three
                    ' ATDD-related states, a ratio adjustment is proposed only if nothing was
                    ' edited and the master's desired ratio differs from the current one.
                    If CType(Link.MasterSiteReflector, CDeviceReflection).HSSState IsNot Nothing AndAlso (CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateDisabledAtsd _
                                                                       OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtbd _
                                                                       OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd _
                                                                       ) Then
                        If Not m_isServicesDirty AndAlso Not ctlATDD.IsDirty AndAlso CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj.Desired <> m_currentTxRatio Then
                            ARASwitchValidationMsg = genMsg_ATDD_DESIRED_ADJUSTMENT
                            valid = True
                        End If
                    End If
                Else ' ATDD manual adjustment
                    ' When ATDD is not supported on the link but the master product supports it,
                    ' any desired ratio other than 500 is proposed for adjustment.
                    If Link.MasterProductId.AtddSupported Then
                        If CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj IsNot Nothing AndAlso CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj.Desired <> 500 Then
                            ARASwitchValidationMsg = genMsg_ATDD_DESIRED_ADJUSTMENT
                            valid = True
                        End If
                    End If
                End If
                ' Here for ALL products
                If Not m_isServicesDirty AndAlso Link.MasterSiteReflector.DesiredTrunks > Link.MasterSiteReflector.ActiveTrunks Then
                    ' Example: desired trunks 4, active trunks 2, and no ATDD proposal. The
                    ' message becomes the TDM adjustment text alone; if an ATDD proposal exists,
                    ' the TDM text is appended on a new line.
                    If valid Then
                        ARASwitchValidationMsg += Environment.NewLine & genMsg_TDM_DESIRED_ADJUSTMENT
                    Else
                        ' An edited ATDD control with no active trunks empties the message, so no
                        ' prompt appears, yet configureTDMValues stays True and the adjustment
                        ' below still happens silently.
                        If IsAtddSupported AndAlso ctlATDD.IsDirty AndAlso Link.MasterSiteReflector.ActiveTrunks = 0 Then
                            ARASwitchValidationMsg = String.Empty
                        Else
                            ARASwitchValidationMsg = genMsg_TDM_DESIRED_ADJUSTMENT
                        End If
                    End If
                    configureTDMValues = True
                End If

                ' An empty message means there is nothing to ask. Answering No cancels both the
                ' ratio and the trunk adjustments.
                If Not ARASwitchValidationMsg.Equals(String.Empty) Then
                    If MessageBox.Show(ARASwitchValidationMsg & Environment.NewLine & Environment.NewLine & genMsg_IF_ADJUST_VALUES, CPagePanelServicesTxt_lblServices, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                        ' Exit TDM mandatory adjustment
                        configureTDMValues = False
                        valid = False
                    End If
                    ' ForceSet is read later by SetTxRatio, which then writes 500 as the master's
                    ' desired ratio when ATDD is not supported on the link.
                    If valid Then
                        ' Force current ATDD value by the ratio of active TDMs
                        ctlATDD.ForceSet = True
                    End If
                End If
                If configureTDMValues Then
                    ' Set this TDM mandatory adjustment
                    m_isServicesDirty = True
                    ' Continuing the earlier example, m_desiredServices becomes 2: the
                    ' ActiveTrunks value is stored in place of a bitmap.
                    m_desiredServices = Link.MasterSiteReflector.ActiveTrunks
                End If
            End If

            Return isValid
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
            Return False
        End Try
    End Function

#Region "Event Handlers"
    ''' <summary>
    ''' The local and remote jitter buffer controls share one handler, and so do the two default
    ''' buttons. The sender tells them apart.
    ''' </summary>
    Protected Overrides Sub AddHandlers()
        MyBase.AddHandlers()
        AddHandler m_tmrTDMEvaluation.Tick, AddressOf m_tmrTDMEvaluation_Tick
        AddHandler btnARATDMEvaluate.Click, AddressOf btnARATDMEvaluate_Click
        AddHandler btnServiceConfig.Click, AddressOf btnServiceConfig_Click

        AddHandler nudJBSizeLocal.ValueChanged, AddressOf nudJBSize_ValueChanged
        AddHandler nudJBSizeRemote.ValueChanged, AddressOf nudJBSize_ValueChanged
        AddHandler btnJBDefaultLocal.Click, AddressOf btnJBDefault_Click
        AddHandler btnJBDefaultRemote.Click, AddressOf btnJBDefault_Click

    End Sub

    ''' <summary>
    ''' Must mirror AddHandlers exactly. The base class's handlers are detached first, matching the
    ''' order in which they were attached.
    ''' </summary>
    Protected Overrides Sub RemoveHandlers()
        MyBase.RemoveHandlers()
        RemoveHandler m_tmrTDMEvaluation.Tick, AddressOf m_tmrTDMEvaluation_Tick
        RemoveHandler btnARATDMEvaluate.Click, AddressOf btnARATDMEvaluate_Click
        RemoveHandler btnServiceConfig.Click, AddressOf btnServiceConfig_Click

        RemoveHandler nudJBSizeLocal.ValueChanged, AddressOf nudJBSize_ValueChanged
        RemoveHandler nudJBSizeRemote.ValueChanged, AddressOf nudJBSize_ValueChanged
        RemoveHandler btnJBDefaultLocal.Click, AddressOf btnJBDefault_Click
        RemoveHandler btnJBDefaultRemote.Click, AddressOf btnJBDefault_Click


    End Sub

#End Region

#End Region

#Region "Internal methods"
    ' =======================================================================================
    ' ARA evaluation
    ' ======================================================================================= ARA evaluation

    Private Sub runTDMEvaluation()
        Try

            ' Writes the services bitmap when the counter exceeds 25. Seeded with 26, the first
            ' call writes and leaves the counter at 1; ticks then raise it 1, 2, … 26; and the
            ' 26th tick writes again. At a 1000 ms interval that is one write about every 26
            ' seconds.
            If m_ARATDMEvaluationCounter > 25 Then
                m_ARATDMEvaluationCounter = 0
                evaluateTDMService(m_desiredServices)
            End If

            m_ARATDMEvaluationCounter += 1
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' True shows the waiting image and makes the icon visible. False swaps in the good image
    ''' without touching visibility, so the icon must already be shown.
    ''' </summary>
    Friend Sub startTDMEvaluationAnimation(ByVal p_isOnStart As Boolean)
        Try
            If p_isOnStart Then
                icoTDMEvaluation.Image = BraveRo.Properties.Resources.waiting
                icoTDMEvaluation.Visible = True
            Else
                icoTDMEvaluation.Image = BraveRo.Properties.Resources.good
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Locks the page, writes the TDM type and jitter buffer evaluation values, then starts the
    ''' timer that repeats the services write. If either write fails, it reports the failure and
    ''' restores the page.
    ''' </summary>
    Private Sub startTDMEvaluation()
        Try
            Dim l_status As Boolean = True
            Dim l_operationString As String

            m_pSubWizardMgr.BarConditions(True, False)

            ' Both tabs stay locked for the whole evaluation. Only abortTDMEvaluation unlocks
            ' them.
            enableConfiguration(False, tpService.Controls)
            enableConfiguration(False, tpTDMJitterBuffer.Controls)

            btnARATDMEvaluate.Enabled = False
            lblARATDMEvaluation.Enabled = True
            lblARATDMEvaluation.Visible = True

            'excute ARA flow
            l_status = setTDMTypeEval()

            ' And, not AndAlso, so the jitter buffer values are written even when the TDM type
            ' write failed. The status reflects both writes.
            l_status = l_status And setTDMJitterBufferEval()


            ' The warning's title uses the same maintenance or installation wording as
            ' InitPageData's load failure.
            If Not l_status Then
                If SubWizardMgr.Operation = eOperation.enMaintenance Then
                    l_operationString = ctlBRSConfigTxt_grpBRSSettings
                Else
                    l_operationString = CPagePanelServicesMsg_Installation
                End If

                MessageBox.Show(LinkWzdMsg_FailedEvaluate, frmMDIMsg_Link & " " & l_operationString, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                abortTDMEvaluation()
                Return
            End If

            lblARATDMEvaluation.Text = ARA_TDM_EVALUATING_START_TXT

            icoTDMEvaluation.Visible = True

            ' Seeding the counter above 25 makes the direct runTDMEvaluation call below write at
            ' once, instead of after 26 ticks.
            m_ARATDMEvaluationCounter = 26

            ' Differs from abortTDMEvaluation's call only in the first two arguments, which abort
            ' sets back to True.
            SubWizardMgr.UpdateWizardButtons(Me, False, False, True)

            ' A timer that is already running is left alone, so a second start neither restarts it
            ' nor changes its interval.
            If Not m_tmrTDMEvaluation.Enabled Then
                m_tmrTDMEvaluation.Interval = TDM_EVALUATION_TIMER_INTERVAL
                m_tmrTDMEvaluation.Start()
            End If

            runTDMEvaluation()

            ' l_status is always True here, because the failure path returned earlier, so this
            ' always shows the waiting image.
            startTDMEvaluationAnimation(l_status)
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Undoes startTDMEvaluation's locking and hides the progress label and icon. Setting Enabled
    ''' to False stops the timer, and the counter reset makes the next start's seed the only thing
    ''' that triggers a write.
    ''' </summary>
    Private Sub abortTDMEvaluation()
        Try
            SubWizardMgr.UpdateWizardButtons(Me, True, True, True)

            enableConfiguration(True, tpService.Controls)
            enableConfiguration(True, tpTDMJitterBuffer.Controls)

            icoTDMEvaluation.Visible = False

            If Not lblARATDMEvaluation Is Nothing Then
                lblARATDMEvaluation.Enabled = False
                lblARATDMEvaluation.Visible = False
                lblARATDMEvaluation.Text = ""
            End If

            If Not m_tmrTDMEvaluation Is Nothing Then
                m_tmrTDMEvaluation.Enabled = False
            End If

            m_ARATDMEvaluationCounter = 0

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the timer runs. It writes 0 as the evaluation bitmap before restoring the
    ''' page, so a stop on an idle page sends nothing.
    ''' </summary>
    Friend Sub stopTDMEvaluation()
        Try
            If m_tmrTDMEvaluation.Enabled Then
                m_tmrTDMEvaluation.Stop()
                evaluateTDMService(0)
                abortTDMEvaluation()
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Changes only the label text. The timer keeps running until stopTDMEvaluation or
    ''' abortTDMEvaluation.
    ''' </summary>
    Friend Sub SetEvaluationLabel()
        Try
            lblARATDMEvaluation.Text = ARA_TDM_EVALUATING_FINISHED_TXT
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Device values are kept in tenths and shown divided by 10. Each control's bounds are set
    ''' before its Value, because NumericUpDown throws when Value falls outside Minimum and Maximum.
    ''' </summary>
    Private Sub loadTDMJitterBufferValues()
        Try
            Dim l_valueval As Integer
            Dim l_TDMJBValLocal As CTDMJBObj = Nothing
            Dim l_TDMJBValRemote As CTDMJBObj = Nothing
            Dim l_errorMessage As String = String.Empty

            If Link.MasterSiteReflector.AvailableTrunks < 1 AndAlso Link.MasterSiteReflector.AvailableTrunksT1 < 1 Then 'R4.0 T1
                ' With no trunks available, the current values become the initial values, which
                ' clears any dirty state, and nothing is read from the device.
                nudJBSizeLocal.UpdateInitialValue(nudJBSizeLocal.Value)
                nudJBSizeRemote.UpdateInitialValue(nudJBSizeRemote.Value)
                Return
            End If

            ' If either site lacks jitter buffer data, both controls keep their current bounds and
            ' values.
            If Link.LocalSiteReflector.TDMJBObj Is Nothing OrElse Link.RemoteSiteReflector.TDMJBObj Is Nothing Then
                Return
            End If

            l_TDMJBValLocal = CType(Link.LocalSiteReflector.TDMJBObj, CTDMJBObj)
            l_TDMJBValRemote = CType(Link.RemoteSiteReflector.TDMJBObj, CTDMJBObj)


            If (CType(Link.LocalSiteReflector, CDeviceReflection).Name IsNot Nothing) Then SetText(grpJBLocalSite, (CType(Link.LocalSiteReflector, CDeviceReflection)).Name)
            If (CType(Link.RemoteSiteReflector, CDeviceReflection).Name IsNot Nothing) Then SetText(grpJBRemoteSite, (CType(Link.RemoteSiteReflector, CDeviceReflection)).Name)

            ' Example: a minimum of 10 and a maximum of 2000 in device units give a range of 1.0
            ' to 200.0 in the control.
            nudJBSizeLocal.Minimum = Convert.ToDecimal(l_TDMJBValLocal.TdmJitterBufferMinSize / 10)
            nudJBSizeLocal.Maximum = Convert.ToDecimal(l_TDMJBValLocal.TdmJitterBufferMaxSize / 10)
            nudJBSizeRemote.Minimum = Convert.ToDecimal(l_TDMJBValRemote.TdmJitterBufferMinSize / 10)
            nudJBSizeRemote.Maximum = Convert.ToDecimal(l_TDMJBValRemote.TdmJitterBufferMaxSize / 10)

            l_valueval = l_TDMJBValLocal.TdmJitterBufferSize
            ' The range check uses the raw device units. Example: a size of 250 with bounds 10 to
            ' 2000 passes and shows 25.0; otherwise the error provider shows the message, the text
            ' is written directly without going through Value, and 0 is recorded as the initial
            ' value.
            If GlobalMethods.IsInRange(l_valueval.ToString(), l_errorMessage, l_TDMJBValLocal.TdmJitterBufferMinSize, l_TDMJBValLocal.TdmJitterBufferMaxSize) Then
                nudJBSizeLocal.Value = Convert.ToDecimal(l_TDMJBValLocal.TdmJitterBufferSize / 10)
                nudJBSizeLocal.UpdateInitialValue(nudJBSizeLocal.Value)
            Else
                Me.m_epServices.SetError(nudJBSizeLocal, l_errorMessage)
                nudJBSizeLocal.Text = CType((l_TDMJBValLocal.TdmJitterBufferSize / 10), Decimal).ToString()
                nudJBSizeLocal.UpdateInitialValue(0)
            End If

            ' Same steps for the remote site, using its own bounds.
            l_valueval = l_TDMJBValRemote.TdmJitterBufferSize
            If GlobalMethods.IsInRange(l_valueval.ToString(), l_errorMessage, l_TDMJBValRemote.TdmJitterBufferMinSize, l_TDMJBValRemote.TdmJitterBufferMaxSize) Then
                nudJBSizeRemote.Value = Convert.ToDecimal(l_TDMJBValRemote.TdmJitterBufferSize / 10)
                nudJBSizeRemote.UpdateInitialValue(nudJBSizeRemote.Value)
            Else
                Me.m_epServices.SetError(nudJBSizeRemote, l_errorMessage)
                nudJBSizeRemote.Text = CType((l_TDMJBValRemote.TdmJitterBufferSize / 10), Decimal).ToString()
                nudJBSizeRemote.UpdateInitialValue(0)
            End If

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Needed when the desired bitmap yields more ports than the master's active ServicesNumber, or
    ''' when either jitter buffer was edited. Example: bitmaskToTrueCount gives 3 against a current
    ''' 2, so the result is True. Without a master reflector the result is False.
    ''' </summary>
    Private Function checkTDMEvaluationNeed() As Boolean
        Try
            Dim l_isNeeded As Boolean = False
            Dim l_currentServices As Integer = 0
            Dim l_desiredService As Integer

            ' Check current value - on the ODU
            If Not Link.MasterSiteReflector Is Nothing Then
                If Not Link.MasterSiteReflector.ActiveService Is Nothing Then
                    l_currentServices = Link.MasterSiteReflector.ActiveService.ServicesNumber
                End If

                l_desiredService = GlobalMethods.bitmaskToTrueCount(m_desiredServices)
                ' Check desired value - on the CPanel
                If l_desiredService > l_currentServices _
                OrElse (nudJBSizeLocal.IsDirty OrElse nudJBSizeRemote.IsDirty) Then

                    l_isNeeded = True
                End If
            End If

            Return l_isNeeded
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Example: a LinkDistance of 12345 gives 12.345, which rounds to 12.3 km; 0.625 × 12.3 =
    ''' 7.6875, which rounds to 7.7 miles. Without a master reflector both values are 0.
    ''' </summary>
    Private Sub loadLinkDistance()
        Try
            Dim length As Integer = 0
            Dim kmLength As Decimal = Nothing, milesLength As Decimal = Nothing, fullLengthStr As String = Nothing

            ' Get the length of the link
            If Not Link.MasterSiteReflector Is Nothing Then
                length = Link.MasterSiteReflector.LinkDistance
                kmLength = Decimal.Round(CDec(length / 1000), 1) ' length expressed in KM
            End If

            milesLength = Decimal.Round(0.625D * kmLength, 1)

            fullLengthStr = kmLength & LINK_DISTANCE_UNITS_KM & " / " & milesLength & LINK_DISTANCE_UNITS_MILES

            lblDistanceValue.Text = fullLengthStr
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Multiplies the displayed values by 10 back into device units (12.5 becomes 125) and writes
    ''' both sites, starting with the side getOppositeCommunityType returns. Both writes always run
    ''' because of And. A community other than Local or Remote, or an exception, leaves the result
    ''' False.
    ''' </summary>
    Private Function setTDMJitterBufferEval() As Boolean
        Try
            Dim l_operationStatus As Boolean = False
            Dim l_currentMasterCommunity As eCommunityType = eCommunityType.Remote

            l_currentMasterCommunity = CType(Link.LocalSiteReflector, CReflectionObj).getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)
            If l_currentMasterCommunity = eCommunityType.Local Then
                Link.LocalSiteReflector.TdmJitterBufferSizeEval = Convert.ToInt32(nudJBSizeLocal.Value * 10)
                Link.RemoteSiteReflector.TdmJitterBufferSizeEval = Convert.ToInt32(nudJBSizeRemote.Value * 10)

                l_operationStatus = CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
                l_operationStatus = l_operationStatus And CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()

            ElseIf l_currentMasterCommunity = eCommunityType.Remote Then
                Link.RemoteSiteReflector.TdmJitterBufferSizeEval = Convert.ToInt32(nudJBSizeRemote.Value * 10)
                Link.LocalSiteReflector.TdmJitterBufferSizeEval = Convert.ToInt32(nudJBSizeLocal.Value * 10)

                l_operationStatus = CType(Link.RemoteSiteReflector, CReflectionObj).setObjData()
                l_operationStatus = l_operationStatus And CType(Link.LocalSiteReflector, CReflectionObj).setObjData()
            End If

            Return l_operationStatus
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Disposes the dialog only while it is on screen, and drops the reference.
    ''' m_frmServiceConfigCreated is left as it is.
    ''' </summary>
    Friend Sub closeServiceConfigurationDialog()
        Try
            If m_frmServicesConfigIsOpened Then
                If Not m_frmServicesConfig Is Nothing Then
                    m_frmServicesConfigIsOpened = False
                    m_frmServicesConfig.Dispose()
                    m_frmServicesConfig = Nothing
                End If
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After this runs, btnRingConfig_Click finds the reference already Nothing and skips its own
    ''' dispose.
    ''' </summary>
    Friend Sub CloseRingConfigurationDialog()
        Try
            If m_frmRingConfigIsOpened Then
                If Not m_frmRingConfiguration Is Nothing Then
                    m_frmServicesConfigIsOpened = False
                    m_frmRingConfiguration.Close()
                    m_frmRingConfiguration.Dispose()
                    m_frmRingConfiguration = Nothing
                End If
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any positive desired bitmap makes TDM parameters relevant. Zero and negative values do not.
    ''' </summary>
    Friend Function IsTDMParametersRelevant() As Boolean
        Try
            Dim l_isTDMParametersRelevant As Boolean = False

            If m_desiredServices > 0 Then
                l_isTDMParametersRelevant = True
            End If

            Return l_isTDMParametersRelevant
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message())
            Return False
        End Try
    End Function

    Friend Sub UpdateRateInitialValue(ByVal l_value As String)
        Try
            cbxRate.updateInitialValue(l_value)
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the rate list for the services count and TDM type. The shown rate is kept when the
    ''' new list contains it; otherwise the first rate is chosen and the initial value is reset to
    ''' "0". Example: the current text is missing from the new list, IndexOf returns −1, so index 0
    ''' and the list's first rate are chosen.
    ''' </summary>
    Private Sub UpdateRatesList(ByVal p_servicesBitmap As Integer, ByVal p_TDMType As eTrunksType)
        Try
            Dim l_chosenRateValue As String = String.Empty
            Dim l_firstRateValue As String = String.Empty
            Dim l_chosenRateIndex As Integer = -1
            Dim l_serviceIndex As Integer = CARAServiceWrapper.getServicesIndex(bitmaskToTrueCount(p_servicesBitmap), p_TDMType)
            Dim l_serviceRates() As String = Link.MasterSiteReflector.getServiceRatesList(l_serviceIndex)
            Dim l_selectedServiceRate As String

            If Not cbxRate.Text Is Nothing Then
                ' Save original value till list update
                l_selectedServiceRate = cbxRate.Text
            Else ' If null value is selected - Adaptive value for non-TDM
                ' With no text, installation shows the adaptive rate for any non-negative bitmap.
                ' Maintenance shows the device's current rate, except that access products are
                ' moved to the adaptive rate.
                If SubWizardMgr.Operation = eOperation.enInstallation AndAlso p_servicesBitmap >= 0 Then
                    l_selectedServiceRate = ARA_ADAPTIVE_RATE_STR
                    cbxRate.updateInitialValue(0.ToString)
                Else
                    l_selectedServiceRate = getCurrentRateValue()
                    If IsAccessProduct AndAlso SubWizardMgr.Operation = eOperation.enMaintenance AndAlso p_servicesBitmap >= 0 AndAlso l_selectedServiceRate <> ARA_ADAPTIVE_RATE_STR Then
                        l_selectedServiceRate = ARA_ADAPTIVE_RATE_STR
                        cbxRate.updateInitialValue(0.ToString)
                    End If
                End If
            End If

            ' Clearing the list inorder to load new values, if possible
            cbxRate.Items.Clear()

            ' A missing or empty rates list leaves the combo empty, and the previous selection
            ' stands in as the first value.
            If Not l_serviceRates Is Nothing AndAlso l_serviceRates.Length > 0 Then
                cbxRate.Items.AddRange(l_serviceRates)

                ' save first Rate value
                l_firstRateValue = l_serviceRates(0)
            Else
                ' Restore value in case update has failed
                l_firstRateValue = l_selectedServiceRate
            End If

            ' An empty selection leaves the chosen value empty and the index at 0.
            If Not l_selectedServiceRate Is Nothing AndAlso Not l_selectedServiceRate.Equals(String.Empty) Then
                l_chosenRateIndex = cbxRate.Items.IndexOf(l_selectedServiceRate)

                If l_chosenRateIndex >= 0 Then
                    l_chosenRateValue = l_selectedServiceRate
                Else
                    l_chosenRateValue = l_firstRateValue

                    cbxRate.updateInitialValue(0.ToString)
                End If
            End If

            ' Show the first item at the beginning, in case we didn't found the previous width index 
            If l_chosenRateIndex < 0 Then
                l_chosenRateIndex = 0
            End If

            ' Must run for every bitmap, because it also locks or reloads the jitter buffer tab.
            UpdateJBConfiguration(p_servicesBitmap)

            If cbxRate.Items.Count > 0 Then
                cbxRate.SelectedIndex = l_chosenRateIndex
                cbxRate.Text = l_chosenRateValue
            Else ' Probably added non-TDM - Update rate value of the Wizard to the original - Save

                ' The list was empty, so the chosen value becomes the only item and its initial
                ' value, which keeps it from counting as a user change.
                cbxRate.Items.Add(l_chosenRateValue)
                cbxRate.SelectedIndex = 0

                ' Don't set "Adaptive rate value" as a dirty value
                cbxRate.updateInitialValue(l_chosenRateValue)
            End If

            ' Update the "Evaluate Button"
            btnARATDMEvaluate.Enabled = checkTDMEvaluationNeed()

            ' While an evaluation is needed, the first two wizard button arguments are False. They
            ' become True once the Evaluate button is disabled.
            SubWizardMgr.UpdateWizardButtons(Me, Not btnARATDMEvaluate.Enabled, Not btnARATDMEvaluate.Enabled, True)
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

    ''' <summary>
    ''' Writes the desired TDM type to the slave and then to the master. The master write runs even
    ''' if the slave write fails, and an exception returns False.
    ''' </summary>
    Private Function setTDMTypeEval() As Boolean
        Try
            Dim l_operationStatus As Boolean = False

            Link.SlaveSiteReflector.TDMTypeEval = m_desiredTDMType
            Link.MasterSiteReflector.TDMTypeEval = m_desiredTDMType
            ' set change to cache

            l_operationStatus = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
            l_operationStatus = l_operationStatus And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()

            Return l_operationStatus
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message())
        End Try
    End Function

    ''' <summary>
    ''' Assumes the panel's first child is a CLabelNotify and disposes it before clearing. If
    ''' anything fails, the panel is still cleared, so no stale icon remains.
    ''' </summary>
    Private Sub RemoveServicesInformationIcon()
        Try
            If pnlServiceIcon.Controls.Count > 0 Then
                Dim l_icon As WmuxCommonCS.CLabelNotify = pnlServiceIcon.Controls(0)
                l_icon.Dispose()
                pnlServiceIcon.Controls.Clear()
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            pnlServiceIcon.Controls.Clear()
        End Try
    End Sub

    Private Sub CheckForBannedServices()
        Try
            Dim l_displayIcon As Boolean = False
            ' −1 marks "no reason yet". It is replaced only when the icon is going to be shown.
            Dim l_TDMUnavailableReason As CARAServiceWrapper.eTDMUnavailableReasons = -1
            Dim l_tooltipText As String = String.Empty
            Dim l_iconType As eNotifyIcon = eNotifyIcon.None

            ' An icon is considered only when neither E1 nor T1 trunks are available and the E1
            ' unavailability reason is one of the three with a message.
            If Link.MasterSiteReflector.AvailableTrunks <= 0 AndAlso Link.MasterSiteReflector.AvailableTrunksT1 <= 0 Then 'R4.0 T1
                If Not Link.MasterSiteReflector.UnavailableE1Service Is Nothing AndAlso (Link.MasterSiteReflector.UnavailableE1Service.TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.RFUnprefferedStateInSideALpc _
                                                                                            OrElse Link.MasterSiteReflector.UnavailableE1Service.TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.Throughput _
                                                                                            OrElse Link.MasterSiteReflector.UnavailableE1Service.TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.AtddMismatch) Then
                    l_displayIcon = True
                    l_TDMUnavailableReason = Link.MasterSiteReflector.UnavailableE1Service.TDMUReason
                End If
            End If

            If l_displayIcon Then
                ' The RF reason gets text only when the master's HSS state is known. Enabled-ATDD
                ' and the two other ATDD states each pick their own message, and any other state
                ' leaves the text empty.
                If l_TDMUnavailableReason = CARAServiceWrapper.eTDMUnavailableReasons.RFUnprefferedStateInSideALpc Then
                    If Not CType(Link.MasterSiteReflector, CDeviceReflection).HSSState Is Nothing Then
                        If CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd Then
                            l_tooltipText = genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSM
                        ElseIf CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateDisabledAtsd OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtbd Then
                            l_tooltipText = genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSC
                        End If

                    End If
                ElseIf l_TDMUnavailableReason = CARAServiceWrapper.eTDMUnavailableReasons.Throughput Then
                    l_tooltipText = genMsg_TDM_UNAVAILABLE_DUE_THROUGHPUT
                ElseIf l_TDMUnavailableReason = CARAServiceWrapper.eTDMUnavailableReasons.AtddMismatch Then
                    l_tooltipText = genMsg_TDM_UNAVAILABLE_DUE_ATDD
                End If

                ' A reason without text returns without adding an icon.
                If l_tooltipText <> String.Empty Then
                    l_iconType = eNotifyIcon.Info
                Else
                    Return ' Currently unsupported
                End If

                If SubWizardMgr.Operation = eOperation.enMaintenance Then
                    ' In maintenance, desired trunks above active trunks raise the icon from Info
                    ' to Exclamation. Example: desired 2 and active 0 give Exclamation; desired 0
                    ' keeps Info.
                    If Link.MasterSiteReflector.DesiredTrunks > 0 AndAlso Link.MasterSiteReflector.DesiredTrunks > Link.MasterSiteReflector.ActiveTrunks Then
                        l_iconType = eNotifyIcon.Exclamation
                    End If
                End If
            Else
                Return
            End If

            If l_iconType <> eNotifyIcon.None Then
                Dim l_icon As New CLabelNotify(True)
                ' Clear only detaches the old icon; RemoveServicesInformationIcon is the path that
                ' disposes it.
                pnlServiceIcon.Controls.Clear()
                l_icon.NotificatinIcon = l_iconType
                l_icon.TooltipText = l_tooltipText
                l_icon.Dock = DockStyle.Fill
                pnlServiceIcon.Controls.Add(l_icon)
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A negative bitmap is ignored, and 0 is what stopTDMEvaluation sends. The write's status is
    ''' not returned to callers.
    ''' </summary>
    Private Sub evaluateTDMService(ByVal p_serviceBitmapToEvaluate As Integer)
        Try
            Dim l_operationStatus As Boolean = False

            If p_serviceBitmapToEvaluate >= 0 AndAlso Not m_pSubWizardMgr.MasterODUReflector Is Nothing Then
                m_pSubWizardMgr.MasterODUReflector.ARATDMSrvEval = p_serviceBitmapToEvaluate
                l_operationStatus = CType(m_pSubWizardMgr.MasterODUReflector, CReflectionObj).setObjData()
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A positive rate value is returned as its number. −1 returns AlternativeRateValue. Zero, any
    ''' other negative value, or a missing current rate returns an empty string, as does an
    ''' exception such as a null MasterODUReflector.
    ''' </summary>
    Private Function getCurrentRateValue() As String
        Try
            Dim l_rateValue As String = ""

            If Not m_pSubWizardMgr.MasterODUReflector.CurrentRate Is Nothing Then
                If m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue > 0 Then
                    l_rateValue = m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue.ToString()
                Else
                    If m_pSubWizardMgr.MasterODUReflector.CurrentRate.RateValue = -1 Then
                        l_rateValue = m_pSubWizardMgr.MasterODUReflector.CurrentRate.AlternativeRateValue
                    End If
                End If
            End If

            Return l_rateValue
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return ""
        End Try
    End Function

    ' This method enables/disables the Controls in the Services panel, aside from labels
    Private Sub enableConfiguration(ByVal p_enable As Boolean, ByRef p_controlCol As Control.ControlCollection)
        ' Walks one level only: children of a container are switched while the container itself
        ' and any deeper controls are not. Example: a group box holding a NumericUpDown leaves the
        ' group enabled and switches the NumericUpDown. Labels are never switched.
        Try
            If p_controlCol.Count > 0 Then
                For Each l_ctrl As Control In p_controlCol
                    If l_ctrl.Controls.Count > 0 Then
                        For Each l_subCtrl As Control In l_ctrl.Controls
                            If Not TypeOf (l_subCtrl) Is Label Then l_subCtrl.Enabled = p_enable
                        Next
                    Else
                        If Not TypeOf (l_ctrl) Is Label Then l_ctrl.Enabled = p_enable
                    End If
                Next
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Inventory control"

    ''' <summary>
    ''' A new inventory control is built on every load. If InitWizardInventoryList fails, the panel
    ''' keeps its old content.
    ''' </summary>
    Private Sub InitInventoryList()
        Try
            Dim listInventory As BraveRo.ctlInventory = New BraveRo.ctlInventory(SubWizardMgr.Info, Nothing, Nothing)

            If listInventory.InitWizardInventoryList Then
                pnlInventory.Controls.Clear()

                ' Centres the list vertically. Example: a panel 100 high and a list 61 high give
                ' 19.5, which CType rounds to 20 top and bottom padding.
                Dim l_padding As Integer = CType(((pnlInventory.Height - listInventory.Height) / 2), Integer)

                pnlInventory.Padding = New System.Windows.Forms.Padding(0, l_padding, 0, l_padding)
                listInventory.AutoScaleMode = AutoScaleMode.Font
                listInventory.Dock = DockStyle.Fill
                pnlInventory.Controls.Add(listInventory)
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Justify Jitter Buffer according to TDMs"

    Private Sub UpdateJBConfiguration(ByVal p_servicesBitmap As Integer)
        Try

            lblJBWarning.Visible = False
            ' A positive bitmap with fewer ports than the active trunks locks the jitter buffer
            ' settings and shows the prevent-configuration text. Any other positive bitmap unlocks
            ' them and shows the general warning.
            If p_servicesBitmap > 0 AndAlso bitmaskToTrueCount(p_servicesBitmap) < bitmaskToTrueCount(Link.MasterSiteReflector.ActiveTrunks) Then
                enableConfiguration(False, tpTDMJitterBuffer.Controls)
                lblJBWarning.Text = TdmJBPreventConfig

                lblJBWarning.Visible = True
            ElseIf p_servicesBitmap > 0 Then
                enableConfiguration(True, tpTDMJitterBuffer.Controls)
                lblJBWarning.Text = TdmJitterBufferWarning

                lblJBWarning.Visible = True
            ElseIf p_servicesBitmap = 0 Then
                ' A zero bitmap reloads the device's jitter buffer values, which discards any
                ' unapplied edits, and then locks the tab. A negative bitmap only locks it.
                loadTDMJitterBufferValues()
                enableConfiguration(False, tpTDMJitterBuffer.Controls)
            Else ' Non TDM
                enableConfiguration(False, tpTDMJitterBuffer.Controls)
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub
    ''' <summary>
    ''' Passed to the services dialog on every open, so the dialog knows jitter buffer edits are
    ''' pending.
    ''' </summary>
    Private Function IsTdmJbChanged() As Boolean
        Try
            If nudJBSizeLocal.IsDirty OrElse nudJBSizeRemote.IsDirty Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region


#Region "Hot Standby Config Functions"
    '---------------------------------------------------------------------------------------
    ' Hot Standby Functionalities
    '---------------------------------------------------------------------------------------
    Private Sub InitHotStanby()
        ' Removes the hot standby tab when either site lacks support. The Changed handler is
        ' detached during InitData so initialisation cannot fire it, and it is re-attached only on
        ' a mode mismatch, where the services button is disabled until the user picks a mode.
        Try
            If tabCtrlService.Controls.Contains(tpHotStandby) Then
                If IsHotStandbySupported = False Then
                    ' remove the Hot Standby tab page
                    tabCtrlService.Controls.Remove(tpHotStandby)
                    Exit Sub
                End If

                ' remove handler not to activate mode changed during init
                RemoveHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_ModeChanged

                ctlHotStanby.InitData(eSites.enMaster)

                ' Both sites' HotStandbyObj are dereferenced here, which IsHotStandbySupported has
                ' already checked for Nothing.
                If Link.LocalSiteReflector.HotStandbyObj.Mode <> Link.RemoteSiteReflector.HotStandbyObj.Mode Then
                    btnServiceConfig.Enabled = False
                    AddHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_ModeChanged
                    ' Display mismatch information Icon
                    AddHotStandbyMismatchIcon()
                    ctlHotStanby.DisplayMismatchNotification()
                End If

            End If
        Catch ex As System.Exception
            ' log error
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when hot standby is supported and edited, and the mode is known. With
    ''' p_adjustToEthernet and mismatched modes, desired trunks are set to 0 on both sites before
    ''' the mode is written to slave and master. Only the mode writes decide whether the initial
    ''' value is updated and activation is flagged.
    ''' </summary>
    Friend Sub SetHotStandbyMode(ByVal p_adjustToEthernet As Boolean)
        Try
            If (IsHotStandbySupported AndAlso ctlHotStanby.IsDirty) Then
                Dim operationStatus As Boolean = False

                If Not ctlHotStanby.HotStanbyMode = eHotStandByMode.enUnknownMode Then
                    If p_adjustToEthernet AndAlso Link.LocalSiteReflector.HotStandbyObj.Mode <> Link.RemoteSiteReflector.HotStandbyObj.Mode Then
                        Link.LocalSiteReflector.DesiredTrunks = 0
                        Link.RemoteSiteReflector.DesiredTrunks = 0

                        operationStatus = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
                        operationStatus = operationStatus And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
                    End If

                    Link.SlaveSiteReflector.HotStandbyMode = ctlHotStanby.HotStanbyMode
                    Link.MasterSiteReflector.HotStandbyMode = ctlHotStanby.HotStanbyMode

                    operationStatus = CType(Link.SlaveSiteReflector, CReflectionObj).setObjData()
                    operationStatus = operationStatus And CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
                End If

                If operationStatus Then
                    ctlHotStanby.UpdateInitialValue()
                    m_serviceActivationRequired = True
                End If
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Because InitHotStanby runs after CheckForBannedServices, this replaces any unavailability
    ''' icon with the mismatch warning.
    ''' </summary>
    Private Sub AddHotStandbyMismatchIcon()
        Try
            ' Remove information and add the mismatch icon
            Dim l_icon As New CLabelNotify(True)
            pnlServiceIcon.Controls.Clear()
            l_icon.NotificatinIcon = GlobalConsts.eNotifyIcon.Exclamation
            l_icon.TooltipText = ctlHotStanbyConfigMsg_SelectMode
            l_icon.Dock = DockStyle.Fill
            pnlServiceIcon.Controls.Add(l_icon)
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace(), ex.Message())
        End Try
    End Sub

#End Region

#Region "ATDD related functions"
    ' =======================================================================================
    ' ATDD related functions
    ' ======================================================================================= ATDD related functions
    Private Sub InitAtddControl()
        ' The ATDD panel is hidden first and shown only when ATDD is supported, InitData succeeds
        ' and no services are desired. Without ATDD support, m_currentTxRatio keeps its previous
        ' value.
        Try
            Dim isATDDCommandActive As Boolean = False
            Dim isATDDActionRequired As Boolean = False

            ShowAtddPanel(False)

            If IsAtddSupported = False Then
                Return
            End If

            ' If ATDD operation is in progress on the HSS - disable the editing of trunks.
            If Not CType(Link.MasterSiteReflector, CDeviceReflection).HSSState Is Nothing AndAlso (CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateDisabledAtsd _
                                                               OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtbd _
                                                               OrElse CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd _
                                                               ) Then
                ' Any of the three ATDD-related HSS states counts as an ATDD command in progress,
                ' and this is passed on to the control.
                isATDDCommandActive = True
            End If

            If m_pSubWizardMgr.Operation = eOperation.enInstallation Then
                ' In installation the ATDD control always asks for a value, which also lets
                ' SetTxRatio write it without an edit.
                isATDDActionRequired = True
            End If


            ctlATDD.ResetData()
            If ctlATDD.InitData(isATDDActionRequired, _
                                    CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj, _
                                    CType(Link.LocalSiteReflector, CDeviceReflection).Name, _
                                    CType(Link.RemoteSiteReflector, CDeviceReflection).Name, _
                                    Link.LocalSiteReflector.MasterCommunityType = eCommunityType.Local, _
                                    CType(Link.MasterSiteReflector, CDeviceReflection).HSSState.CurrentOperatingState = eHSSOperatingStates.HSSStateEnabledAtdd, _
                                    isATDDCommandActive, _
                                    False) _
            AndAlso m_desiredServices = 0 Then
                ShowAtddPanel(True)
            End If

            ' Records the master's current ratio, which ValidatePageData compares with 500 and
            ' with the master's desired ratio.
            m_currentTxRatio = CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj.Current
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The ATDD control and the inventory and evaluate panels share the space, so exactly one side
    ''' is visible.
    ''' </summary>
    Private Sub ShowAtddPanel(ByVal p_show As Boolean)
        pnlInventory.Visible = Not p_show
        pnlEvaluate.Visible = Not p_show
        pnlAtddControl.Visible = p_show
    End Sub


    ''' <summary>
    ''' With p_default, writes 500 when the master's desired ratio differs from it or there are no
    ''' active trunks. Otherwise writes the control's value if it was edited or this is an
    ''' installation, unless that value is −1. A successful write updates the control's initial
    ''' value and m_currentTxRatio.
    ''' </summary>
    Friend Sub SetTxRatio(ByVal p_default As Boolean)
        Try
            Dim isChanged As Boolean = False
            Dim l_ratio As Integer = 0

            If IsAtddSupported Then

                If p_default Then
                    If CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj.Desired <> 500 OrElse Link.MasterSiteReflector.ActiveTrunks = 0 Then
                        CType(Link.MasterSiteReflector, CDeviceReflection).AtddDesiredMaster = 500
                        l_ratio = 500
                        isChanged = CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
                    End If
                ElseIf ctlATDD.IsDirty OrElse m_pSubWizardMgr.Operation = eOperation.enInstallation Then
                    If ctlATDD.DesiredValue <> -1 Then
                        CType(Link.MasterSiteReflector, CDeviceReflection).AtddDesiredMaster = ctlATDD.DesiredValue
                        l_ratio = ctlATDD.DesiredValue
                        isChanged = CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
                    End If
                End If

                If isChanged Then
                    ctlATDD.UpdateInitialValue()
                    m_currentTxRatio = l_ratio
                End If

            Else
                ' Without ATDD support on the link, 500 is written only when ValidatePageData set
                ' ForceSet, and m_currentTxRatio is not updated.
                If Link.MasterProductId.AtddSupported AndAlso ctlATDD.ForceSet Then
                    CType(Link.MasterSiteReflector, CDeviceReflection).AtddDesiredMaster = 500
                    isChanged = CType(Link.MasterSiteReflector, CReflectionObj).setObjData()
                End If
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

#Region "Ring Protection"

    ''' <summary>
    ''' The button and the not-supported label are always in opposite states.
    ''' </summary>
    Private Sub InitRingControl()
        btnRingConfig.Enabled = IsRingSupported
        lblRingNotSupported.Visible = Not IsRingSupported
    End Sub

    Friend ReadOnly Property IsRingSupported() As Boolean
        Get
            ' Both sites must report ring support. Each site's RingObj is dereferenced without a
            ' check for Nothing.
            If Link.LocalSiteReflector.RingObj.Supported AndAlso Link.RemoteSiteReflector.RingObj.Supported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The ring dialog is modal, so the flag is True only while it is on screen.
    ''' CloseRingConfigurationDialog may dispose it first, which is why the reference is checked
    ''' before disposing.
    ''' </summary>
    Private Sub btnRingConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRingConfig.Click
        ' Open Ring Configuration
        m_frmRingConfiguration = New BraveRo.frmRingConfiguration(m_pSubWizardMgr.ReadOnlyMode())
        m_frmRingConfigIsOpened = True

        m_frmRingConfiguration.ShowDialog()

        If Not m_frmRingConfiguration Is Nothing Then
            m_frmRingConfiguration.Dispose()
            m_frmRingConfiguration = Nothing
        End If

        m_frmRingConfigIsOpened = False
    End Sub

#End Region

#Region "QoS related functions"

    ''' <summary>
    ''' When QoS is supported but IsLanAffect finds a matching port, the buttons stay enabled and
    ''' the label shows the LAN text in place of the not-supported text.
    ''' </summary>
    Private Sub InitQoSData(ByVal p_isSupported As Boolean)
        Try
            If (CType(Link.LocalSiteReflector, CDeviceReflection).Name IsNot Nothing) Then SetText(grpLocalQos, (CType(Link.LocalSiteReflector, CDeviceReflection)).Name)
            If (CType(Link.RemoteSiteReflector, CDeviceReflection).Name IsNot Nothing) Then SetText(grpRemoteQos, (CType(Link.RemoteSiteReflector, CDeviceReflection)).Name)

            lblQosNotSupported.Text = genTxt_FeatureNotSupported

            btnLocalQosConfig.Enabled = p_isSupported
            btnRemoteQosConfig.Enabled = p_isSupported

            lblQosNotSupported.Visible = Not p_isSupported

            If p_isSupported AndAlso IsLanAffect() Then ' LAN ports are disable
                lblQosNotSupported.Text = qosLanAffect
                lblQosNotSupported.Visible = True
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One modal dialog per click, for the given site, disposed as soon as it closes.
    ''' </summary>
    Private Sub OpenConfigurationDialog(ByVal p_community As eCommunityType)
        Dim frmConfig As New BraveRo.frmQosConfig(p_community, m_pSubWizardMgr.ReadOnlyMode)
        frmConfig.ShowDialog()

        frmConfig.Dispose()
    End Sub

    ''' <summary>
    ''' True as soon as any Ethernet port on the local site, then on the remote site, has admin
    ''' state GE or FE. A site without SiteConfig is skipped.
    ''' </summary>
    Private Function IsLanAffect() As Boolean
        Try
            Dim portDisabled As Boolean

            If Not CType(Link.LocalSiteReflector, CDeviceReflection).SiteConfig Is Nothing Then
                For Each portState As SEthPortStates In CType(Link.LocalSiteReflector, CDeviceReflection).SiteConfig.EthPortStates.Values
                    If portState.AdminState = eEthPortAdminState.GE OrElse portState.AdminState = eEthPortAdminState.FE Then
                        portDisabled = True
                        Exit For
                    End If
                Next
            End If

            If Not portDisabled AndAlso Not CType(Link.RemoteSiteReflector, CDeviceReflection).SiteConfig Is Nothing Then
                For Each portState As SEthPortStates In CType(Link.RemoteSiteReflector, CDeviceReflection).SiteConfig.EthPortStates.Values
                    If portState.AdminState = eEthPortAdminState.GE OrElse portState.AdminState = eEthPortAdminState.FE Then
                        portDisabled = True
                        Exit For
                    End If
                Next
            End If

            Return portDisabled
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#Region "control handlers"

    Private Sub btnLocalQosConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLocalQosConfig.Click
        OpenConfigurationDialog(eCommunityType.Local)
    End Sub

    Private Sub btnRemoteQosConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoteQosConfig.Click
        OpenConfigurationDialog(eCommunityType.Remote)
    End Sub

    Private ReadOnly Property IsQoSSupported() As Boolean
        Get
            ' Both products must support QoS, and neither site's QoS data model may be in MIXED
            ' mode.
            If Link.LocalProductId.QoSSupported AndAlso Link.RemoteProductId.QoSSupported _
                AndAlso Link.LocalSiteReflector.QoSDataModel.Mode <> eQoSMode.MIXED AndAlso Link.RemoteSiteReflector.QoSDataModel.Mode <> eQoSMode.MIXED Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#End Region

#Region "Event Handlers"
    Private Sub btnARATDMEvaluate_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The hot standby mode, and any trunk reset it needs, is written before the evaluation
            ' values.
            SetHotStandbyMode(True)
            startTDMEvaluation()
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub m_tmrTDMEvaluation_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Each tick only advances the counter, so writes happen every 26 ticks and not every
            ' tick.
            runTDMEvaluation()
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnJBDefault_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim l_button As Button = CType(sender, Button)

            ' Setting Value raises ValueChanged, which re-checks the Evaluate button. A default
            ' outside the control's bounds throws and is only logged.
            If l_button Is btnJBDefaultLocal AndAlso Not Link.LocalSiteReflector.TDMJBObj Is Nothing Then
                nudJBSizeLocal.Value = Convert.ToDecimal(Link.LocalSiteReflector.TDMJBObj.TdmJitterBufferDefaultSize / 10) ' Convert to msec
            ElseIf l_button Is btnJBDefaultRemote AndAlso Not Link.RemoteSiteReflector.TDMJBObj Is Nothing Then
                nudJBSizeRemote.Value = Convert.ToDecimal(Link.RemoteSiteReflector.TDMJBObj.TdmJitterBufferDefaultSize / 10) ' Convert to msec
            End If
            'Else - Do nothing - This button is disabled in non TDM services

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub nudJBSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim l_nud As CNumericUpDown = CType(sender, CNumericUpDown)

            ' Update the "Evaluate Button"
            btnARATDMEvaluate.Enabled = checkTDMEvaluationNeed()

            SubWizardMgr.UpdateWizardButtons(Me, Not btnARATDMEvaluate.Enabled, Not btnARATDMEvaluate.Enabled, True)
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the services dialog, building it on first use. Only an OK result copies the dialog's
    ''' desired type, bitmap and dirty flags back, then relabels the services, rebuilds the rates
    ''' and shows the ATDD panel for a zero bitmap on ATDD links. Any other result changes nothing.
    ''' </summary>
    Private Sub btnServiceConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim l_dialogResult As System.Windows.Forms.DialogResult
            If Not (Link.MasterSiteReflector.ActiveService Is Nothing) Then ' Active Services
                If Not m_frmServiceConfigCreated Then

                    m_frmServicesConfig = New frmServicesConfiguration(m_pSubWizardMgr.Operation)
                    m_frmServicesConfig.InitFormData(Link.MasterSiteReflector.ActiveTrunks, _
                                                    Link.LocalSiteReflector.IDUObj.TrunksType, _
                                                    Link.RemoteSiteReflector.IDUObj.TrunksType, _
                                                    Link.MasterSiteReflector.AvailableTrunks, _
                                                    Link.MasterSiteReflector.AvailableTrunksT1, _
                                                    True, _
                                                    m_pSubWizardMgr.ReadOnlyMode, _
                                                    IsTdmJbChanged())
                    m_frmServiceConfigCreated = True
                Else
                    ' Later opens refresh only the active trunks, read-only state and jitter
                    ' buffer flag, passing False where the first build passed True.
                    m_frmServicesConfig.UpdateFormData(Link.MasterSiteReflector.ActiveTrunks, False, m_pSubWizardMgr.ReadOnlyMode, IsTdmJbChanged())
                End If

                m_frmServicesConfigIsOpened = True
                l_dialogResult = m_frmServicesConfig.ShowDialog()
                m_frmServicesConfigIsOpened = False

                If l_dialogResult = Windows.Forms.DialogResult.OK Then ' Configuration succeeded
                    m_isTDMTypeDirty = m_frmServicesConfig.IsTDMTypeChanged
                    m_isServicesDirty = m_frmServicesConfig.IsTDMPortsDirty
                    m_desiredTDMType = m_frmServicesConfig.DesiredTDMType
                    m_desiredServices = m_frmServicesConfig.DesiredTDMPorts

                    lblServicesValue.Text = getServicesDisplayValue(bitmaskToTrueCount(m_desiredServices), m_desiredTDMType)

                    UpdateRatesList(m_desiredServices, m_desiredTDMType)
                    If m_desiredServices = 0 AndAlso IsAtddSupported Then
                        ShowAtddPanel(True)
                    Else
                        ShowAtddPanel(False)
                    End If
                End If
            Else
                ErrorLogger.addToLog("Error in loading Service Configuration form", "btnServiceConfig_Click, null reference", LogLevel.Error)
            End If

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Clears the flag after a failure inside ShowDialog, so a later close request does not
            ' dispose a stale dialog.
            m_frmServicesConfigIsOpened = False
        End Try
    End Sub


    ''' <summary>
    ''' Fires at most once per mismatch: it re-enables the services button, detaches itself and
    ''' removes the mismatch icon.
    ''' </summary>
    Private Sub ctlHotStanby_ModeChanged()
        Try
            btnServiceConfig.Enabled = True ' enable configuration
            RemoveHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_ModeChanged
            ' Remove Mismatch information Icon
            RemoveServicesInformationIcon()
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
       Handles lblServices.MouseClick, lblServicesValue.MouseClick, lblRate.MouseClick, lblDistance.MouseClick, lblDistanceValue.MouseClick _
       , lblRingConfiguration.MouseClick, lblRingNotSupported.MouseClick _
       , lblJBWarning.MouseClick, lblJBSizeLocal.MouseClick, lblJBSizeRemote.MouseClick _
       , lblQosNotSupported.MouseClick, lblDescriptionQos.MouseClick

        ' The listed labels share this handler, which gives focus to whichever control was
        ' clicked.
        CType(sender, Control).Focus()

    End Sub

#End Region

#End Region

#Region "External Properties Set"
    ' =======================================================================================
    ' External Properties Set
    ' ======================================================================================= External Properties Set
    Friend Property Supported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal value As Boolean)
            m_isSupported = value
        End Set
    End Property

    Friend ReadOnly Property IsTDMTypeDirty() As Boolean
        Get
            Return m_isTDMTypeDirty
        End Get
    End Property

    Friend ReadOnly Property IsServicesDirty() As Boolean
        Get
            Return m_isServicesDirty
        End Get
    End Property

    ''' <summary>
    ''' Read from the rate combo's own dirty tracking, which UpdateRatesList resets whenever the
    ''' chosen rate falls back.
    ''' </summary>
    Friend ReadOnly Property IsRatesDirty() As Boolean
        Get
            Return cbxRate.IsDirty
        End Get
    End Property

    Friend ReadOnly Property IsLocalJBDirty() As Boolean
        Get
            Return Me.nudJBSizeLocal.IsDirty
        End Get
    End Property

    Friend ReadOnly Property IsRemoteJBDirty() As Boolean
        Get
            Return Me.nudJBSizeRemote.IsDirty
        End Get
    End Property


    ''' <summary>
    ''' May hold a bitmap from the dialog or the active-trunks value set by ValidatePageData.
    ''' </summary>
    Friend ReadOnly Property DesiredServices() As Integer
        Get
            Return m_desiredServices
        End Get
    End Property


    Friend ReadOnly Property DesiredTDMType() As eTrunksType
        Get
            Return m_desiredTDMType
        End Get
    End Property


    ''' <summary>
    ''' Returns the combo's text, not its selected item.
    ''' </summary>
    Friend ReadOnly Property DesiredRate() As String
        Get
            Return cbxRate.Text
        End Get
    End Property


    ''' <summary>
    ''' In the displayed unit. setTDMJitterBufferEval multiplies by 10 to get device units, and
    ''' callers need the same conversion.
    ''' </summary>
    Friend ReadOnly Property DesiredLocalJBValue() As Decimal
        Get
            Return nudJBSizeLocal.Value
        End Get
    End Property

    Friend ReadOnly Property DesiredRemoteJBValue() As Decimal
        Get
            Return nudJBSizeRemote.Value
        End Get
    End Property

    Private ReadOnly Property IsAccessProduct() As Boolean
        Get
            Try
                Dim l_isAccessProduct As Boolean = False

                ' True when either site is an access product. A missing product ID on one side is
                ' skipped.
                If Not Link.LocalProductId Is Nothing AndAlso Link.LocalProductId.IsAccessProduct Then
                    l_isAccessProduct = True
                ElseIf Not Link.RemoteProductId Is Nothing AndAlso Link.RemoteProductId.IsAccessProduct Then
                    l_isAccessProduct = True
                End If

                Return l_isAccessProduct
            Catch ex As System.Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The tab control stays enabled so the QoS and ring pages remain usable in read-only mode.
    ''' Every other page and the ATDD control follow the value.
    ''' </summary>
    Friend WriteOnly Property ReadOnlyMode() As Boolean
        Set(ByVal value As Boolean)
            btnServiceConfig.Enabled = Not value

            ' for QoS we need to be able to click on Configure even on a read only mode.
            tabCtrlService.Enabled = True
            For Each tp As TabPage In tabCtrlService.TabPages()
                If tp.Name <> tpQoS.Name AndAlso tp.Name <> tbRingProtection.Name Then
                    tp.Enabled = Not value
                End If
            Next tp
            ctlATDD.IsReadOnly = value
        End Set
    End Property

    Friend ReadOnly Property ServiceActivationRequired() As Boolean
        Get
            Return m_serviceActivationRequired
        End Get
    End Property

    Friend ReadOnly Property IsHotStandbyDirty() As Boolean
        Get
            ' Edits count only while both sites support hot standby.
            If IsHotStandbySupported AndAlso ctlHotStanby.IsDirty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property IsHotStandbySupported() As Boolean
        Get
            ' Both sites need a HotStandbyObj and must report support; a missing object makes the
            ' result False without throwing.
            If Not Link.LocalSiteReflector.HotStandbyObj Is Nothing AndAlso Link.LocalSiteReflector.HotStandbyObj.Supported AndAlso Not Link.RemoteSiteReflector.HotStandbyObj Is Nothing AndAlso Link.RemoteSiteReflector.HotStandbyObj.Supported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ' ATDD related ----------------------------------------------------------------------------------------
    Private ReadOnly Property IsAtddSupported() As Boolean
        Get
            ' Needs both products' ATDD support plus the master's AtddMasterObj support.
            ' AtddMasterObj is dereferenced without a check for Nothing.
            If Link.LocalProductId.AtddSupported AndAlso Link.RemoteProductId.AtddSupported AndAlso CType(Link.MasterSiteReflector, CDeviceReflection).AtddMasterObj.Supported Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

End Class
