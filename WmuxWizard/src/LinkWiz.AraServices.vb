Imports WmuxMVCInterfaces.NMSTypes
Imports WmuxMVCInterfaces.IConfigMngMVC
Imports WmuxMVCInterfaces.NMSConfigTypes
Imports WmuxMVCInterfaces
Imports WmuxBusinessLogic.CLink

Imports WmuxCommonCS.ErrorLogger
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalUI
Imports WmuxCommonCS.GlobalResource

Imports WmuxBusinessLogic
Imports BraveRo
Imports System.Windows.Forms


Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region "Declarations"


    ' Constants

#End Region 'Declarations

#Region "ARA - Primitives"

    '05/09/10 Merging from release k8.3
    'Function name: loadARAServicesList
    'Description:   Build ARA - services elements and load them to cbxARAServices.
    '               In addition disable cbxARARates for Access products and initiates 
    '               the svc selection.
    '               Squence is important in order to trigger ddServServicesList_SelectedIndexChanged.
    '
    'Input:		    void
    'Output:	    void
    Private Function loadARAServicesList() As Boolean

        Try
            Dim currSiteIDUType As String = "E1"
            Dim localException As Boolean = False
            Dim listStartedInvoking As Boolean = False

            'Build ARA - services elements and load them to cbxARAServices.
            'Squence is important in order to trigger indirect flows in cbxARAServices.Validating.
            If Me.ARASupported Then
                If Not Link.MasterSiteReflector Is Nothing AndAlso
                    Not Link.MasterSiteReflector.ARAAvailableServicesValues Is Nothing AndAlso
                    Not Link.MasterSiteReflector.ARAAvailableServicesValues.Values Is Nothing AndAlso
                    Link.MasterSiteReflector.ARAAvailableServicesValues.Values.Count > 0 Then
                    Try
                        ' VB arrays are declared by upper bound, so Count - 1 gives exactly Count
                        ' elements for CopyTo to fill.
                        m_availableServices = New CARAServiceWrapper(Link.MasterSiteReflector.ARAAvailableServicesValues.Count - 1) {}

                        cbxARAServices.BeginUpdate()
                        ' Tracks whether BeginUpdate ran without its EndUpdate, so the handler
                        ' below closes the update only when one is still open.
                        listStartedInvoking = True
                        Link.MasterSiteReflector.ARAAvailableServicesValues.Values.CopyTo(m_availableServices, 0)

                        cbxARAServices.DisplayMember = ARA_SERVICES_DISPLAY_MEMBER
                        cbxARAServices.ValueMember = ARA_SERVICES_VALUE_MEMBER
                        cbxARAServices.DataSource = m_availableServices
                        cbxARAServices.EndUpdate()
                        listStartedInvoking = False
                        ' AndAlso binds tighter than OrElse, so this reads as (HSS and local
                        ' HSSP2) or (LSS and remote HSSP2).
                        If (Link.MasterSiteReflector.MasterCommunityType = GlobalConsts.eCommunityType.eLocalSiteCommunityType) _
                          AndAlso Link.LocalProductId.HSSP2Supported _
                          OrElse (Link.MasterSiteReflector.MasterCommunityType = GlobalConsts.eCommunityType.eRemoteSiteCommunityType) _
                          AndAlso Link.RemoteProductId.HSSP2Supported Then
                            'remove info icon 
                            removeServicesInformationIcon()
                            ' added call to checkForBannedServices() method
                            checkForBannedServices()
                        End If
                    Catch _ex As System.Exception
                        ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
                        localException = True
                        If listStartedInvoking Then
                            cbxARAServices.EndUpdate()
                        End If
                    End Try
                Else
                    ' A missing or empty services list takes the same fallback path as an
                    ' exception while loading it.
                    localException = True
                End If

                'Handle default state when there is no ARAAvailableServicesValues in the BL
                If localException Then
                    'Handle the special case when the product is not loaded or is ORBIT_UNKNOWN
                    If (Not Link.LocalSiteReflector.IDUObj Is Nothing AndAlso _
                        Link.LocalSiteReflector.IDUObj.IsLoaded) Then
                        currSiteIDUType = Link.LocalSiteReflector.IDUObj.TrunksTypeDesc
                    End If

                    ReDim m_availableServices(0)
                    ' The fallback is a single entry with -1 values, named by the local IDU trunk
                    ' type, or "E1" when the IDU is not loaded.
                    m_availableServices(0) = New CARAServiceWrapper(-1, -1, -1, -1, currSiteIDUType, -1)
                    Try
                        cbxARAServices.DisplayMember = ARA_SERVICES_DISPLAY_MEMBER
                        cbxARAServices.ValueMember = ARA_SERVICES_VALUE_MEMBER
                        cbxARAServices.DataSource = m_availableServices
                    Catch _ex As System.Exception
                        ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
                    End Try

                End If

                Dim currTrunksValue As Integer = Link.BasicDataObj.CurrentTrunks
                'point to currTrunksValue - assumption maximum trunks value is always in the last index
                Dim currSelectedIndex As Integer = 0
                Dim currentItem As CARAServiceWrapper
                ' If no item's ServicesValue equals CurrentTrunks, currSelectedIndex stays 0 and
                ' the first item is selected.
                For i = 0 To cbxARAServices.Items.Count - 1
                    currentItem = cbxARAServices.Items(i)
                    If currentItem.ServicesValue = currTrunksValue Then
                        currSelectedIndex = i
                        Exit For
                    End If
                Next

                If cbxARAServices.Items.Count > 0 Then
                    '  initiates the svc:Total Trunks PIR selection
                    cbxARAServices.SelectedIndex = currSelectedIndex
                    ' Runs after SelectedIndex is set, so the initial value recorded is the text
                    ' of the item just selected.
                    cbxARAServices.updateInitialValue(cbxARAServices.Text)
                End If

                If Me.TDMJBSupported Then
                    ' Make the individual services the first active tab
                    tabCtrlService.SelectedTab = tpService
                    loadTDMJitterBufferValues()
                End If
                If m_isAccessProduct Then
                    cbxARARates.Enabled = False
                End If

                If Me.TDMJBSupported Then
                    lblJBWarning.Visible = False
                    ' Index 0 leaves the jitter buffer controls disabled. Any later index enables
                    ' them and shows the warning.
                    If cbxARAServices.SelectedIndex > 0 Then
                        'first select the default service index (1) and then disable the places that has to be disabled
                        Me.enableConfiguration(True, tpTDMJitterBuffer.Controls)
                        lblJBWarning.Visible = True
                    Else
                        Me.enableConfiguration(False, tpTDMJitterBuffer.Controls)
                    End If
                End If
            End If

        Catch _exception As Exception

            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try
    End Function

    '05/09/10 Merging from release k8.3
    'Function name: loadLinkDistance
    '
    'Input:	   	   void
    'Output:	   void
    Private Sub loadLinkDistance()
        Try

            Dim distInKmStr As String
            Dim DistanceRoundedKM As Integer = 0
            Dim roundDistanceKm As Decimal = Nothing
            Dim roundDistanceMiles As Decimal = Nothing

            If Not Link.MasterSiteReflector Is Nothing Then
                DistanceRoundedKM = Link.MasterSiteReflector.LinkDistance

                ' The "/" operator divides as Double, so metres are not truncated. For example
                ' 12345 becomes 12.3 km. Decimal.Round rounds midpoints to even, so 12.25 becomes
                ' 12.2.
                roundDistanceKm = Decimal.Round((CDec(DistanceRoundedKM / 1000)), 1)
            End If

            ' Miles are derived from the already rounded km, so rounding compounds. For example
            ' 12.3 * 0.625 = 7.6875, shown as 7.7. Without a master site reflector both values are
            ' 0.
            roundDistanceMiles = Decimal.Round((CDec(0.625 * CDbl(roundDistanceKm))), 1)

            distInKmStr = roundDistanceKm & LINK_DISTANCE_UNITS_KM & " / " & _
                                roundDistanceMiles & LINK_DISTANCE_UNITS_MILES

            Me.lblARALinkDistanceValues.Text = distInKmStr
        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
        End Try
    End Sub

    '05/09/10 Merging from release k8.3
    'Function name: loadARAServicesPage
    'Description:   Builds the services value elements and load it into the services combo
    '               Load the inventory list into cbxARARates combo
    '               Load the services list & rates list.
    '               Square brackets indicate bilateral dependencies to the services selection 
    '               (cbxARAServices_SelectedIndexChanged-->ddServServicesList_SelectedIndexChanged)
    '
    'Input:			Nothing
    'Output:		Nothing
    Friend Sub loadARAServicesPage()
        Try
            ' The services list is loaded before the inventory list and link distance.
            loadARAServicesList() 'constructs the services GUI list
            'load cbxARARates with inventory list
            InitInventoryList()
            loadLinkDistance()

        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
        End Try
    End Sub

    '05/09/10 Merging from release k8.3
    'Function name: getARAServicesSelectedValue
    'Description:   returns the selected ID(numeric) of the services combo
    '               Handles Do:  ddServServicesList_SelectedIndexChanged
    '                            UDDF_BeforeSet
    '                            UDDF_AfterSet
    'Input:			void
    'Output:		int
    Friend Function getARAServicesSelectedValue() As Integer
        ' Returns 0 when nothing is selected, when the item is neither a wrapper nor an Integer
        ' value, or on an exception. Callers cannot tell these cases apart from a real 0 service.
        Dim vSelectedService As Integer
        Try
            vSelectedService = 0
            'Replacement condition 02/16/12 - Merging from release k9.3
            If cbxARAServices.SelectedItem IsNot Nothing Then
                ' The wrapper's ServicesValue is preferred; SelectedValue is used only when the
                ' item is not a wrapper.
                If TypeOf cbxARAServices.SelectedItem Is CARAServiceWrapper Then
                    vSelectedService = DirectCast(cbxARAServices.SelectedItem, CARAServiceWrapper).ServicesValue
                ElseIf TypeOf cbxARAServices.SelectedValue Is Integer Then
                    vSelectedService = cbxARAServices.SelectedValue
                End If
            End If
        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
            vSelectedService = 0
        End Try
        Return vSelectedService
    End Function


    'Function name: checkTDMEvaluationNeed
    'Description:	Check if there is a need to call EvaluateTDMService
    '
    'Input:			Nothing
    'Output:		boolean

    'Fix of 25/11/2008
    'When there is a reduction we must evaluate service. In all other cases there is no change
    'Modified 25/3/09
    'Added check for JB success percentage
    Private Function checkTDMEvaluationNeed() As Boolean
        Dim activeService As CARAServiceWrapper
        Dim retCode As Boolean = False
        Dim activeServiceValue As Integer = 0
        Dim guiServiceValue As Integer
        Try
            If Not Link.MasterSiteReflector Is Nothing Then
                activeService = Link.MasterSiteReflector.ActiveService
                If Not activeService Is Nothing Then
                    activeServiceValue = activeService.ServicesValue
                End If

                guiServiceValue = getARAServicesSelectedValue()


                '25/3/09 Added check for JB success percentage
                If guiServiceValue > activeServiceValue OrElse (TDMJBSupported AndAlso _
                                                                (nudJBSizeLocal.IsDirty OrElse _
                                                                nudJBSizeRemote.IsDirty)) Then
                    retCode = True
                End If
            End If
        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
            retCode = False
        End Try

        Return retCode

    End Function

    'Function name: setARADesiredRate
    '
    'Input:			Nothing
    'Output:		boolean
    Private Function setARADesiredRate() As Boolean

        Dim methodResult As Boolean
        Dim bMasterSite As Boolean
        Dim rateIndex As Integer
        Dim strInitialValue As String
        Dim resultSetDesiredRateIntoTarget As Boolean
        Dim strProgressIndecatorText As String
        Dim strValue2Set As String
        Dim strRateDesciptor As String

        Try
            rateIndex = 0
            resultSetDesiredRateIntoTarget = False

            strRateDesciptor = ""
            strProgressIndecatorText = ""
            ' The form stays disabled until the progress dialog below has closed.
            Me.Enabled = False
            ' Set the selected rate to the tarfgeted system by a specific index.
            strInitialValue = cbxARARates.Text()

            ' Fix of 9/12/09
            ' In case of ARA Bandwidth 00000 Send 0 - for all sites
            If strInitialValue.Equals(GlobalConsts.ARA_ADAPTIVE_RATE_STR) Then
                ' Send to the site 0 
                rateIndex = 0
                strValue2Set = rateIndex.ToString()
            Else
                ' Get rate index by the rate value (Apply rates by index and not by value):
                rateIndex = Link.MasterSiteReflector.GetRateIndexByValue(Convert.ToDouble(strInitialValue))
                ' Fix of 9/12/09
                strValue2Set = rateIndex.ToString()
                'End Fix
            End If

            strRateDesciptor = strInitialValue

            bMasterSite = True
            resultSetDesiredRateIntoTarget = setDesiredRateIntoTarget(0, strValue2Set, bMasterSite)
            If resultSetDesiredRateIntoTarget Then
                '05/09/10 Merging from release k8.3
                Me.cbxARARates.updateInitialValue(strInitialValue)
            End If

            ' Numeric descriptors get the postfix text; other descriptors are closed with ")"
            ' only.
            If IsNumeric(strRateDesciptor) Then
                strProgressIndecatorText = RATE_EVALUATION_PREFIX_STR & strRateDesciptor & RATE_EVALUATION_POSTFIX_STR
            Else
                strProgressIndecatorText = RATE_EVALUATION_PREFIX_STR & strRateDesciptor & ")"
            End If
            '05/09/10 Merging from release k8.3
            m_mainProgressBar = New ProgressFrm(strProgressIndecatorText, 10)
            ' ShowDialog blocks here until the progress form closes, so nothing below runs while
            ' it is shown.
            m_mainProgressBar.ShowDialog(Me)
            'Fix to crash in BL when you double click during these seconds 22/02/09
            m_mainProgressBar.Dispose()
            'end Fix
            m_mainProgressBar = Nothing
            m_bChangingRate = False
            Me.Enabled = True
            ' Stays False when an exception occurs before this line.
            methodResult = resultSetDesiredRateIntoTarget

        Catch __exException As Exception
            Me.Enabled = True
            ErrorLogger.addToLog(__exException.StackTrace, __exException.Message)
        End Try
        Return methodResult
    End Function

    '05/09/10 Merging from release k8.3 - C&L
    'k6.1 - Updated function remarks
    'Function name: getCurrentRateValue
    'Description:   this function will return current rate or alternative rate
    '               based on setting in XML file (if current rate is set to -1 then
    '               alternative rate [XML attr=winlink1000MasterCurrAdapBitrate] will
    '               be return). XML config parameter is set internally based on values                
    '
    'Input:		   void
    'Output: 	   current rate or alternative rate (double value) in string
    Friend Function getCurrentRateValue() As String
        Dim currentRateXMLValue As String
        Dim alternativeRateXMLValue As String

        Try
            alternativeRateXMLValue = ""
            currentRateXMLValue = ""

            If Not Link.MasterSiteReflector.CurrentRate Is Nothing Then
                ' Rates above 0 are returned as they are. -1 means the alternative rate is used.
                ' Any other value, a missing CurrentRate, or an exception returns "".
                If (Link.MasterSiteReflector.CurrentRate.RateValue > 0) Then

                    currentRateXMLValue = Link.MasterSiteReflector.CurrentRate.RateValue.ToString()
                    'use advarate value for non-adaptive (only case of alternate rate > current rate)
                ElseIf (Link.MasterSiteReflector.CurrentRate.RateValue = -1) Then
                    alternativeRateXMLValue = Link.MasterSiteReflector.CurrentRate.AlternativeRateValue
                End If
            End If

            If (Not currentRateXMLValue Is Nothing And currentRateXMLValue <> "") Then
                Return (currentRateXMLValue)
            Else
                Return (alternativeRateXMLValue)
            End If

        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
            Return ("")

        End Try
    End Function


#End Region 'ARA - Primitives

#Region "CBW- Dynamic Frequency Selection (DFS)"

    Friend Function getDesiredCBWValue() As String
        Dim CBWvalue As String
        Try
            CBWvalue = "20"

            ' Returns "20" when there is no product ID, CBW is not supported, or an exception
            ' occurs.
            If Not (m_pProductID Is Nothing) AndAlso m_pProductID.CBWSupported Then

                If Me.m_CBWSetSuccessfully Then

                    ' CBW was set successfully
                    If Not (cmbCBWValues Is Nothing) AndAlso IsNumeric(cmbCBWValues.Text) Then

                        CBWvalue = cmbCBWValues.Text

                    ElseIf Not (Link.MasterSiteReflector Is Nothing) Then

                        ' The reflector value is divided by 1000 and converted to text with
                        ' current culture settings, so 40000 gives "40".
                        CBWvalue = Link.MasterSiteReflector.CurrentChannelBandwidthValue / 1000

                    Else
                        CBWvalue = "20"
                    End If
                Else
                    ' CBW was not set successful
                    If Not (Link.MasterSiteReflector Is Nothing) Then
                        CBWvalue = Link.MasterSiteReflector.CurrentChannelBandwidthValue / 1000
                    End If

                End If

            End If

        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
            Return ("20")
        End Try

        Return CBWvalue

    End Function


#End Region

    ' 05/09/10 Merging from release k8.3
    'Function name: InterruptServices
    '
    'Input:			Nothing
    'Output:		Nothing
    Friend Sub InterruptServices()
        ' interrupts all running services (with latency)
        Try
            If Not Link.LinkManager Is Nothing Then
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.TerminteServices, Nothing, GlobalConsts.eCommunityType.Unknown)
            End If
        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
        End Try
    End Sub

    Private Sub initChannelPageControls()

        Try
            Dim notifyObj As New CLabelNotify(True)
            notifyObj.NotificatinIcon = GlobalConsts.eNotifyIcon.iconReinstall
            notifyObj.TooltipText = GlobalResource.LinkWzdMsg_ReinstallRequired
            notifyObj.Dock = DockStyle.Fill
            ' Each call adds another notify control to the panel, so this should run once per
            ' form.
            pnlCBWIcon.Controls.Add(notifyObj)
        Catch _ex As Exception
            ErrorLogger.addToLog(_ex.StackTrace, _ex.Message)
        End Try
    End Sub

    Private Sub enableWizardButtons(ByVal p_backEnabledState As Boolean, ByVal p_nextEnabledState As Boolean, ByVal p_cancelEnabledState As Boolean)
        Try
            ' In read-only mode the buttons are left unchanged.
            If (Not Me.WizardControl Is Nothing) AndAlso Not m_readOnlyMode Then
                If (Not Me.WizardControl.BackButton Is Nothing) Then Me.WizardControl.BackButton.Enabled = p_backEnabledState
                If (Not Me.WizardControl.NextButton Is Nothing) Then Me.WizardControl.NextButton.Enabled = p_nextEnabledState
                If (Not Me.WizardControl.CancelButton Is Nothing) Then Me.WizardControl.CancelButton.Enabled = p_cancelEnabledState
            End If
        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try
    End Sub

    Private Sub startTDMEvaluation()

        Dim isOnStart As Boolean = True
        Dim isJitterBufferOk As Boolean = True

        Try
            BarConditions(True, False)
            If Me.TDMJBSupported Then
                Me.enableConfiguration(False, tpService.Controls)
                Me.enableConfiguration(False, tpTDMJitterBuffer.Controls)
            Else
                Me.grpARA.Enabled = False
            End If

            Me.btnARATDMEvaluate.Enabled = False
            Me.lblARATDMEvaluation.Enabled = True
            Me.lblARATDMEvaluation.Visible = True ' Handling TDM evaluation text display

            ' Added value in TDMJB success, 10/03/09
            If Me.TDMJBSupported Then isJitterBufferOk = setTDMJitterBufferEval()

            ' Added TDMJB success check, 10/03/09
            If Not isJitterBufferOk Then

                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedEvaluate, Me.m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Restores the controls and exits before the timer starts, so no evaluation
                ' command has been sent yet.
                abortTDMEvaluation()
                Exit Sub

            End If

            'Handling TDM evaluation text display. 04/06/09
            Me.lblARATDMEvaluation.Text = ARA_TDM_EVALUATING_START_TXT

            Me.icoTDMEvaluation.Visible = True
            ' Set above 25 so the immediate runTDMEvaluation call below sends the evaluation at
            ' once. It then resets the counter to 0 and leaves it at 1. Later ticks resend only
            ' when the counter passes 25, so at a 1000 ms interval the command is repeated every
            ' 26 ticks, about 26 seconds.
            Me.m_ARATDMEvaluationCounter = 26

            ' Back and Next are locked while the evaluation runs; only Cancel stays enabled.
            enableWizardButtons(False, False, True)

            ' The timer is started only if it is not already running, so a second start does not
            ' restart an evaluation that is in progress.
            If Me.tmrTDMEvaluation.Enabled = False Then

                ' it activates runTDMEvaluation
                Me.tmrTDMEvaluation.Interval = 1000
                Me.tmrTDMEvaluation.Start()
            End If

            ' Runs once before the first tick, so the site gets the evaluation command without
            ' waiting a full timer interval.
            runTDMEvaluation()

            ' initializing animation of the start icon
            startTDMEvaluationAnimation(isOnStart)

        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try
    End Sub


    Private Sub abortTDMEvaluation()
        Try

            ' GUI Handling
            ' Enable back,next,cancel buttons
            If Not Me.WizardControl Is Nothing Then enableWizardButtons(True, True, True)

            If Me.TDMJBSupported Then
                Me.enableConfiguration(True, tpService.Controls)
                Me.enableConfiguration(True, tpTDMJitterBuffer.Controls)
            Else
                If Not Me.grpARA Is Nothing Then Me.grpARA.Enabled = True
            End If

            Me.icoTDMEvaluation.Visible = False

            If Not Me.lblARATDMEvaluation Is Nothing Then
                Me.lblARATDMEvaluation.Enabled = False
                Me.lblARATDMEvaluation.Visible = False 'Handling TDM evaluation text display
                Me.lblARATDMEvaluation.Text = ""
            End If

            If Not Me.tmrTDMEvaluation Is Nothing Then Me.tmrTDMEvaluation.Enabled = False
            ' Resetting to 0 means a later start must set the counter again before the first send.
            Me.m_ARATDMEvaluationCounter = 0

        Catch _exception As Exception

            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try

    End Sub

    ' This subroutine is executed every .5 seconds the TDM evaluaion is runnung
    ' Changed to 1 second in the initialization above.
    Private Sub runTDMEvaluation()
        Dim currentlySelectedService As Integer

        Try
            ' The check comes before the increment, so the counter value 26 is what triggers a
            ' send.
            If Me.m_ARATDMEvaluationCounter > 25 Then

                Me.m_ARATDMEvaluationCounter = 0
                ' Note: currentlySelectedService may contain 0 value.
                currentlySelectedService = getARAServicesSelectedValue()

                ' Call to the evaluation function that sends the evaluation command to the site
                evaluateTDMService(currentlySelectedService)
            End If

            Me.m_ARATDMEvaluationCounter = Me.m_ARATDMEvaluationCounter + 1

        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)

        End Try
    End Sub

    Friend Sub startTDMEvaluationAnimation(ByVal p_isOnStart As Boolean)

        Try
            If p_isOnStart Then
                Me.icoTDMEvaluation.Image = BraveRo.Properties.Resources.waiting
                Me.icoTDMEvaluation.Visible = True
            Else
                Me.icoTDMEvaluation.Image = BraveRo.Properties.Resources.good
            End If

        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try

    End Sub

    ' Set the TDM service to 0: stopping evaluation 
    Friend Sub stopTDMEvaluation()

        Try
            ' Only acts while the timer runs, so calling this when no evaluation is active sends
            ' nothing to the site.
            If Me.tmrTDMEvaluation.Enabled Then
                ' The timer is stopped before 0 is sent, so no later tick can resend the selected
                ' service after the stop value.
                Me.tmrTDMEvaluation.Stop()
                ' Zero is the stop value and passes the >= 0 check in evaluateTDMService;
                ' abortTDMEvaluation alone never sends it.
                evaluateTDMService(0)
                abortTDMEvaluation()
            End If

        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try

    End Sub

    Private Sub tmrTDMEvaluation_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTDMEvaluation.Tick

        Try
            runTDMEvaluation()
        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try

    End Sub

    Private Sub evaluateTDMService(ByVal p_serviceBitmapToEvaluate As Integer)
        Dim res As Boolean = False
        Try
            ' Negative values are ignored and nothing is sent; 0 is sent and is what stops an
            ' evaluation.
            If p_serviceBitmapToEvaluate >= 0 Then

                If Not Link.MasterSiteReflector Is Nothing Then
                    ' The service value is assigned before setObjData is called.
                    Link.MasterSiteReflector.ARATDMSrvEval = p_serviceBitmapToEvaluate
                    res = Link.MasterSiteReflector.setObjData

                End If
            End If
        Catch _exception As Exception
            ErrorLogger.addToLog(_exception.StackTrace, _exception.Message)
        End Try
    End Sub

    Private Sub SetUdDFSpecificVarName()

        ' set the UdDFSpecific according to Operation, 4/2/09
        If m_Operation = GlobalConsts.eOperation.Install Then
            udDFSSpecific.set_VarName(ATTR_INSTALL_CHANNEL)
        Else
            udDFSSpecific.set_VarName(ATTR_OPERATING_CHANNEL)
        End If

    End Sub

End Class
