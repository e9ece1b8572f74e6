' Handles the data-retrieval, confirmation and teardown side of the link wizard form.
' StartRetrieveData shows a progress bar driven by a 500 ms timer, and StopRetrieveData ends it
' either when the site reflector's DataUpdated event reaches a stage that needs the ODU data or
' when the bar runs out. StopRetrieveData also unhooks the reflector events. Other handlers filter
' out disabled frequencies, step the specific-frequency control off channels that are not enabled,
' rebuild the ARA rate list when the service choice changes, and drop wizard pages the product
' does not support. Dispose unhooks events and stops the radio view before it frees resources and
' disposes the base form.
Imports System.Threading
Imports WmuxCommonCS
Imports WmuxCommonCS.BLConsts
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalControls
Imports WmuxCommonCS.ErrorLogger
Imports WmuxDALIntefaces
Imports WmuxDALIntefaces.FW
Imports WmuxDALCommon.Snmp
Imports WmuxMVCInterfaces
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WizardControl
Imports WmuxSnmpMng.SnmpMng_Frm
Imports BraveRo
Imports System.Windows.Forms

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region "Private methods"

    ''' <summary>
    ''' Ask the user if he's sure he wants to modify channel BW
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function promptCBWModificationMessage() As Boolean
        ' Returns True only when the final dialog result is Yes or OK; if an exception is thrown
        ' the function result is never assigned, so it returns the Boolean default False.
        Dim ret As Boolean
        Dim result As DialogResult
        Dim messageOK As Boolean = False
        Try
            Dim strMessage As String = String.Empty
            Dim goOn As Boolean = True
            ' For HSS links, the check runs against whichever site getHSSSite reports, and only
            ' when that site's product supports HSS phase 2; it may clear goOn so that the
            ' standard warning below is skipped.
            If HSSSupported Then
                Select Case getHSSSite
                    Case GlobalConsts.eCommunityType.Master
                        If LocalProductId.HSSP2Supported Then
                            CheckHSSConditions(GlobalConsts.eCommunityType.Master, goOn, result)
                        End If
                    Case GlobalConsts.eCommunityType.Slave
                        If RemoteProductId.HSSP2Supported Then
                            CheckHSSConditions(GlobalConsts.eCommunityType.Slave, goOn, result)
                        End If
                End Select
            End If
            If goOn Then ' user didn't press 'No' for HSS queries
                ' The FCC/DFS note takes priority over the mode-specific alert; with exactly one
                ' checked channel the one-channel variant is shown, for example a single ticked
                ' DFS channel gets HSS_CBW_MODIFICATION_FCC_ONE_CHANNEL_NOTE.
                If IsFccDfsProduct Then
                    If lstAvailableChannels.CheckedItems.Count = 1 Then
                        strMessage = HSS_CBW_MODIFICATION_FCC_ONE_CHANNEL_NOTE & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    Else
                        strMessage = HSS_CBW_MODIFICATION_FCC_NOTE & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    End If
                ElseIf m_Operation = eOperation.NormalMode Then
                    strMessage = WmuxChannelBWModificationAlertNormalMode & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                Else
                    strMessage = WmuxChannelBWModificationAlertInstallMode & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                End If

                result = MessageBox.Show(strMessage, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            End If
            ' When the warning box was skipped, result holds whatever value it had after the HSS
            ' branch, so that value alone decides the outcome.
            Select Case result
                Case DialogResult.Yes, DialogResult.OK
                    messageOK = True
                Case Else
                    messageOK = False
            End Select
            If messageOK Then
                ret = True
            Else
                ret = False
            End If

            promptCBWModificationMessage = ret
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub disableDFSWizardPage(ByVal p_enable As Boolean)
        Try
            ' The same flag drives the first two wizard buttons and the page itself, while the
            ' third argument is always True.
            enableWizardButtons(p_enable, p_enable, True)
            wpDFSChannels.Enabled = p_enable
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function RemoveActiveControl() As Boolean
        Try
            ' Takes the form's focused control out of its parent, raises the form's ControlRemoved
            ' notification for it, then disposes it; Dispose calls this after freeResources.
            Dim ctrl As Control = Me.ActiveControl
            If Not ctrl Is Nothing Then
                Dim par As Control = ctrl.Parent
                If Not par Is Nothing Then
                    par.Controls.Remove(ctrl)
                    Me.OnControlRemoved(New ControlEventArgs(ctrl))
                End If
                ctrl.Dispose()
                ctrl = Nothing
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub freeResources()
        Try
            m_frmLinkPassword = Nothing
            ' Most fields are only dereferenced here, while the two progress bars are disposed
            ' first because they are controls that hold window handles.
            If Not POSSIBLE_SERVICES_NEW_INDICES Is Nothing Then
                POSSIBLE_SERVICES_NEW_INDICES = Nothing
            End If
            If Not m_defaultRateValues Is Nothing Then
                m_defaultRateValues = Nothing
            End If
            If Not m_wizardValidateArgs Is Nothing Then
                m_wizardValidateArgs = Nothing
            End If
            If Not m_progressBar Is Nothing Then
                m_progressBar.Dispose()
                m_progressBar = Nothing
            End If
            If Not m_mainProgressBar Is Nothing Then
                m_mainProgressBar.Dispose()
                m_mainProgressBar = Nothing
            End If

            If Not icoTDMEvaluation Is Nothing Then icoTDMEvaluation = Nothing
            Dim listViewOk As Integer
            ' listViewOk is an Integer used as a flag: any nonzero value counts as True in the If
            ' below, so the list is cleared only when both it and its Items collection exist.
            If lstAvailableChannels Is Nothing OrElse lstAvailableChannels.Items Is Nothing Then listViewOk = 0 Else listViewOk = 1
            If listViewOk Then lstAvailableChannels.Clear()
            ' The table is emptied before the reference is dropped, so any other holder of the
            ' same table also sees it empty.
            If Not m_possibleServicesTable Is Nothing Then
                m_possibleServicesTable.Clear()
                m_possibleServicesTable = Nothing
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ODUReflector_DataUpdated(ByVal p_queryStage As eQueryStages)
        Try
            Dim odusNeeded As Boolean = False
            ' Only two stages can end the wait: the slave IDU stage, when no IDU exists or either
            ' site's IDU type is still Unknown, and the master ODU stage in every case. Any other
            ' stage leaves the progress running.
            Select Case p_queryStage
                Case eQueryStages.QueryStage_SlaveIDU_Complete
                    If IduExist AndAlso LocalSiteReflector.IDUObj.Type <> eIDUType.Unknown AndAlso RemoteSiteReflector.IDUObj.Type <> eIDUType.Unknown Then
                        odusNeeded = False
                    Else
                        odusNeeded = True
                    End If
                Case eQueryStages.QueryStage_MasterODU_Complete
                    odusNeeded = True
            End Select

            If odusNeeded Then
                ' The bar is pushed to one short of Maximum and held for half a second so the user
                ' sees it nearly full before it is hidden; with a Maximum of 40, for example, it
                ' shows 39. If the bar is already hidden, the retrieval has already stopped and
                ' nothing is done.
                If pbRetrievingData.Visible Then
                    pbRetrievingData.Value = pbRetrievingData.Maximum - 1
                    Sleep(500)
                    StopRetrieveData()
                End If
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As eCommunityType, ByVal p_queryStage As eQueryStages)
        ' IDU query failures are ignored so that retrieval can continue; any other failed stage is
        ' logged and ends the wizard.
        Select Case p_queryStage
            Case eQueryStages.QueryStage_MasterIDU_failed, eQueryStages.QueryStage_SlaveIDU_failed
                Exit Sub
        End Select
        ' Log 
        addToLog("Retrieve data failed", p_queryStage.ToString, LogLevel.Error)
        ' m_messageUp ensures only the first failure shows the message and calls CloseMe; later
        ' failures are still logged but stay silent, because nothing here resets the flag.
        If Not m_messageUp Then
            m_messageUp = True
            MessageBox.Show(Me, LinkWzdMsg_FailedToRetrieve, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Done message box
            CloseMe(1)
        End If
    End Sub

    Private Sub StartRetrieveData()
        ' Create a timer for asking the MST if the data are ready
        m_retrieveDataTimer = New System.Windows.Forms.Timer
        m_retrieveDataTimer.Interval = 500
        AddHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
        ' Update the Wizard buttons
        Me.WizardControl.NextButton.Enabled = False
        ' Show progress
        lblpbRetrievingData.Text = frmCnfgMilRTMsg_RetrievingData
        pbRetrievingData.Value = 0
        ' The bar doubles as a timeout: each 500 ms tick adds one, so with a Maximum of N the tick
        ' after the Nth stops retrieval, roughly (N + 1) × 0.5 seconds after the start.
        pbRetrievingData.Maximum = MAX_NUM_OF_ITERATIONS
        pbRetrievingData.Visible = True
        lblpbRetrievingData.Visible = True
        m_retrieveDataTimer.Enabled = True
    End Sub
    Private Sub StopRetrieveData()
        ' The timer is disabled but kept, so a repeated call runs the same steps again; removing a
        ' handler that is not attached does nothing in VB.
        If Not m_retrieveDataTimer Is Nothing Then
            pbRetrievingData.Visible = False
            lblpbRetrievingData.Visible = False
            m_retrieveDataTimer.Enabled = False
            Me.WizardControl.NextButton.Enabled = True
            Me.WizardControl.NextButton.Focus()
            ' Next is re-enabled, focused and made the AcceptButton, so Enter moves on once the
            ' data is ready.
            Me.AcceptButton = WizardControl.NextButton
            RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
            ' Remove the handlers to not confuse the objects...
            If Not Link.MasterSiteReflector Is Nothing Then
                ' Both reflector handlers are removed together so that late updates or failures
                ' from the master site no longer reach this form after retrieval has ended.
                RemoveHandler Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        End If
    End Sub

    Private Sub m_retrieveDataTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Counts up one step per tick until Maximum, then makes the timeout call to
            ' StopRetrieveData; the data-updated path normally stops it earlier.
            If pbRetrievingData.Value < pbRetrievingData.Maximum Then
                pbRetrievingData.Value += 1
            Else
                StopRetrieveData()
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Event handlers and ARA handlers are detached and the radio view's monitoring is
            ' stopped before anything is freed, so no callback can reach fields that are being
            ' cleared.
            Try
                RemoveEvents()
                removeARAHandlers()
                m_BLCLAdapter = Nothing
                RadioView.StopMonitor(False)
                RadioView.Close()
                RadioView.Dispose()
                If Not m_pProductID Is Nothing Then
                    m_pProductID = Nothing
                End If
                If Not m_Regional Is Nothing Then
                    m_Regional = Nothing
                End If
                m_Info = Nothing
                freeResources()
                RemoveActiveControl()
                ' The inner Try keeps a failure in components or base disposal from skipping the
                ' reset of m_wizardValidateArgs that follows; the outer Catch logs any remaining
                ' error, so no exception leaves Dispose.
                Try
                    If disposing Then
                        If Not (components Is Nothing) Then
                            components.Dispose()
                        End If
                    End If
                    MyBase.Dispose(disposing)
                Catch e1 As Exception
                    Call addToLog(e1.StackTrace, e1.Message)
                End Try
                Me.m_wizardValidateArgs = Nothing
            Catch ex As Exception
                Call addToLog(ex.StackTrace, ex.Message)
            End Try
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Filtering applies only when the local product supports disabled frequencies and the manager
    ''' reports at least one enabled channel for this community; otherwise the input array itself is
    ''' returned, and the input is also returned if anything throws.
    ''' </summary>
    Private Function removeDisabledFrequencies(ByVal p_frequencies() As String) As String()
        Dim frequencies() As String
        Dim validFrequenciesCount As Integer = 0
        Dim counter, shift As Integer
        Dim frequency As String
        Try
            frequencies = p_frequencies
            If Not LocalProductId Is Nothing AndAlso LocalProductId.DisabledFrequenciesSupported AndAlso FrequencyManager IsNot Nothing AndAlso FrequencyManager.get_NumOfEnabledChannels(Community) > 0 Then
                If Not p_frequencies Is Nothing AndAlso p_frequencies.Length > 0 Then
                    ReDim frequencies(p_frequencies.GetUpperBound(0))
                    For counter = 0 To p_frequencies.GetUpperBound(0)
                        frequency = p_frequencies.GetValue(counter)
                        ' Entries that are Nothing, empty or not numeric are kept as they are;
                        ' only numeric entries are checked against the enabled-channel list, and
                        ' survivors are compacted to the front in their original order.
                        If Not frequency Is Nothing AndAlso Not frequency.Equals("") AndAlso IsNumeric(frequency) Then
                            If FrequencyManager.isChannelEnabled(frequency, Community) Then
                                frequencies.SetValue(frequency, validFrequenciesCount)
                                validFrequenciesCount = validFrequenciesCount + 1
                            End If
                        Else
                            frequencies.SetValue(frequency, validFrequenciesCount)
                            validFrequenciesCount = validFrequenciesCount + 1
                        End If
                    Next
                    ' shift is the number of dropped entries, and the array is shrunk by exactly
                    ' that many. For example, {"5735","5755","x"} with 5755 disabled becomes
                    ' {"5735","x"}: one entry is dropped and the upper bound goes from 2 to 1. If
                    ' every entry is dropped, the upper bound becomes -1, which gives an empty
                    ' array.
                    shift = p_frequencies.Length - validFrequenciesCount
                    If shift > 0 Then
                        ReDim Preserve frequencies(frequencies.GetUpperBound(0) - shift)
                    End If
                End If
            End If
            removeDisabledFrequencies = frequencies
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
            removeDisabledFrequencies = p_frequencies
        End Try
    End Function

    Private Sub handleSpecificFreqReselection()
        Dim result As Integer
        Dim isDisabled As Boolean = False
        Dim isChanged As Boolean
        Dim valuleMin, currentVal, maxVal As String
        Dim freqCount As Integer = 0
        Try
            ' m_frequencySearchCounter limits the search: once it goes above 99 without being
            ' reset, no more steps are made. It is reset when an enabled channel is reached or
            ' when the value has not changed.
            If Not FrequencyManager Is Nothing AndAlso Not LocalProductId Is Nothing AndAlso LocalProductId.DisabledFrequenciesSupported AndAlso Not m_frequencySearchCounter > 99 Then
                m_frequencySearchCounter = m_frequencySearchCounter + 1
                If CentralFrequencySupported Then
                    ' When central frequency is supported, the enabled-channel count and lookup
                    ' also depend on the channel bandwidth index from cmbCBWValues.
                    freqCount = FrequencyManager.Get_NumOfEnabledChannels(Community, GetCBWIndex(cmbCBWValues.Text))
                Else
                    freqCount = FrequencyManager.get_NumOfEnabledChannels(Community)
                End If
                If freqCount > 0 Then
                    valuleMin = udDFSSpecific.Minimum.ToString
                    maxVal = udDFSSpecific.Maximum.ToString
                    ' lastValue is a Static local, so it keeps the previous control value across
                    ' calls and is set only once, from the value at the first call; comparing it
                    ' with the current text gives the direction of travel.
                    Static lastValue As String = udDFSSpecific.Value.ToString
                    currentVal = udDFSSpecific.Value.ToString
                    result = String.Compare(lastValue, currentVal)
                    lastValue = currentVal
                    ' A positive comparison (previous text sorts after the current text) is taken
                    ' as moving down, a negative one as moving up, and equal text ends the search
                    ' at once.
                    If result > 0 Then
                        isChanged = False
                    ElseIf result = 0 Then
                        m_frequencySearchCounter = 0
                        Exit Sub
                    Else
                        isChanged = True
                    End If
                    If CentralFrequencySupported Then
                        isDisabled = FrequencyManager.IsChannelEnabled(currentVal, GetCBWIndex(cmbCBWValues.Text), Community)
                    Else
                        isDisabled = FrequencyManager.isChannelEnabled(currentVal, Community)
                    End If
                    ' isDisabled holds the result of the enabled check, so the stepping below runs
                    ' when the manager does not report the current value as enabled. At the
                    ' minimum it steps up, at the maximum it steps down, and otherwise it keeps
                    ' going in the direction of the last move.
                    If Not isDisabled Then
                        If currentVal.Equals(valuleMin) Then
                            udDFSSpecific.UpButton()
                        ElseIf currentVal.Equals(maxVal) Then
                            udDFSSpecific.DownButton()
                        ElseIf isChanged Then
                            udDFSSpecific.UpButton()
                        ElseIf Not isChanged Then
                            udDFSSpecific.DownButton()
                        End If
                    Else
                        m_frequencySearchCounter = 0
                    End If
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub cbxARAServices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oldRateValue As String = String.Empty
        Dim oldIndex As Integer = -1
        Dim currentRateValue As String
        Dim servicesSelectedValue As Integer = 0
        Dim selected As Boolean = False
        Dim rateValues() As String
        Dim rateValue As String = ""
        Dim aRAModeServices As Integer = 0

        Try
            ' Nothing happens until the master site reflector exists, because the rate list and
            ' the active service both come from it.
            If Not MasterSiteReflector Is Nothing Then
                servicesSelectedValue = getARAServicesSelectedValue()
                If TdmTypeSupported Then
                    ' The trunks type is taken from the local IDU unless it is a RAD_IDUPac, then
                    ' from the remote IDU; if both are RAD_IDUPac it stays at the cast value -1
                    ' when passed to the wrapper.
                    Dim tdmType As eTrunksType = CType(-1, eTrunksType)
                    If (LocalSiteReflector.IDUObj.Type <> eIDUType.RAD_IDUPac) Then
                        tdmType = LocalSiteReflector.IDUObj.TrunksType
                    ElseIf (RemoteSiteReflector.IDUObj.Type <> eIDUType.RAD_IDUPac) Then
                        tdmType = RemoteSiteReflector.IDUObj.TrunksType
                    End If

                    aRAModeServices = CARAServiceWrapper.getServicesIndex(bitmaskToTrueCount(servicesSelectedValue), tdmType)
                Else
                    aRAModeServices = servicesSelectedValue
                End If

                rateValues = MasterSiteReflector.getServiceRatesList(aRAModeServices)
                ' The rate to keep is, in order: the current combo text; adaptive during
                ' installation; or the device's current rate, which an access product in normal
                ' mode replaces with adaptive.
                If Not cbxARARates.Text Is Nothing Then
                    currentRateValue = cbxARARates.Text
                ElseIf m_Operation = eOperation.Installation AndAlso servicesSelectedValue >= 0 Then
                    currentRateValue = ARA_ADAPTIVE_RATE_STR
                    cbxARARates.updateInitialValue(0.ToString())
                Else
                    currentRateValue = getCurrentRateValue()
                    If m_isAccessProduct AndAlso m_Operation = eOperation.NormalMode AndAlso servicesSelectedValue >= 0 AndAlso (currentRateValue <> ARA_ADAPTIVE_RATE_STR) Then
                        currentRateValue = ARA_ADAPTIVE_RATE_STR
                        cbxARARates.updateInitialValue(0.ToString())
                    End If
                End If
                cbxARARates.Items.Clear()
                ' With no rates from the reflector the list stays empty and the current rate is
                ' kept; otherwise the first listed rate is the fallback.
                If rateValues Is Nothing OrElse rateValues.Length <= 0 Then
                    rateValue = currentRateValue
                Else
                    cbxARARates.Items.AddRange(rateValues)
                    rateValue = rateValues(0)
                End If
                If Not currentRateValue Is Nothing AndAlso Not currentRateValue.Equals("") Then
                    oldIndex = cbxARARates.Items.IndexOf(currentRateValue)
                    If oldIndex >= 0 Then
                        oldRateValue = currentRateValue
                    Else
                        oldRateValue = rateValue ' Take the first from the list
                        cbxARARates.updateInitialValue(0.ToString())
                    End If
                Else
                    If Not MasterSiteReflector.CurrentRate Is Nothing Then
                        oldRateValue = getCurrentRateValue()
                        If Not oldRateValue Is Nothing Then
                            oldIndex = cbxARARates.Items.IndexOf(oldRateValue)
                        Else
                            oldIndex = -1
                        End If
                    End If
                End If
                ' Any rate that is not found falls back to index 0, which is the first rate in the
                ' rebuilt list.
                If oldIndex < 0 Then
                    oldIndex = 0
                End If
                If TDMJBSupported Then
                    lblJBWarning.Visible = False
                    ' A service value below the active one locks the jitter buffer page with the
                    ' prevent warning, and an equal or higher value unlocks it with the general
                    ' warning. Zero, meaning Ethernet only, loads the default jitter buffer values
                    ' and releases the service change, then locks the page; negative values just
                    ' lock it.
                    If (servicesSelectedValue > 0) Then
                        If servicesSelectedValue < MasterSiteReflector.ActiveService.ServicesValue Then
                            enableConfiguration(False, tpTDMJitterBuffer.Controls)
                            lblJBWarning.Text = TdmJBPreventConfig
                        Else
                            enableConfiguration(True, tpTDMJitterBuffer.Controls)
                            lblJBWarning.Text = TdmJitterBufferWarning
                        End If
                        lblJBWarning.Visible = True
                    ElseIf (servicesSelectedValue = 0) Then
                        'in all cases, if we have only ethernet services we give the permission to enter the jitter buffer page 
                        ' and give its default value
                        loadTDMJitterBufferValues()
                        ReleaseServiceModification()
                        enableConfiguration(False, tpTDMJitterBuffer.Controls)
                    Else
                        enableConfiguration(False, tpTDMJitterBuffer.Controls)
                    End If
                End If

                ' Selection and text are set only when the list has entries. While a TDM
                ' evaluation is still needed, the Evaluate button is enabled and the first two
                ' wizard buttons are disabled, so the user must evaluate before moving on.
                If cbxARARates.Items.Count > 0 Then
                    cbxARARates.SelectedIndex = oldIndex
                    cbxARARates.Text = oldRateValue
                    btnARATDMEvaluate.Enabled = checkTDMEvaluationNeed()
                    enableWizardButtons(Not btnARATDMEvaluate.Enabled, Not btnARATDMEvaluate.Enabled, True)
                End If
                If Not m_pProductID Is Nothing Then
                    ' The line-code choice appears only when the service text contains "T1";
                    ' products with TTC support get the group box, and all others get the panel.
                    selected = (cbxARAServices.Text.IndexOf("T1") <> -1)
                    pnlLineCode.Visible = selected AndAlso Not m_pProductID.TTCSupported()
                    grpLineCode.Visible = selected AndAlso m_pProductID.TTCSupported()

                End If
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnARATDMEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The TDM type is set before the evaluation starts so that the evaluation runs against
            ' the current trunks type.
            SetTDMType()
            startTDMEvaluation()
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub InitInventoryList()
        Dim selectAllControl As ctlInventory
        Dim spacing As Integer
        Try
            selectAllControl = New ctlInventory(m_Info, Nothing, Nothing)
            ' The panel is rebuilt only when the inventory control initialises successfully, so a
            ' failed init leaves the previous contents in place.
            If selectAllControl.InitWizardInventoryList Then
                Me.pnlInventory.Controls.Clear()
                ' Equal top and bottom padding centres the docked control vertically. With a
                ' 301-pixel panel and a 100-pixel control, 201 / 2 = 100.5, and CInt rounds half
                ' to even, giving 100 on each side.
                spacing = CInt((Me.pnlInventory.Height - selectAllControl.Height) / 2)
                Me.pnlInventory.Padding = New Padding(0, spacing, 0, spacing)
                selectAllControl.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
                selectAllControl.Dock = Windows.Forms.DockStyle.Fill
                Me.pnlInventory.Controls.Add(selectAllControl)
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub removeObseletePages()
        Try
            ' Nothing is removed until the wizard has pages and the product ID is known. The ARA
            ' page is removed when ARA is not supported; with ARA on a VS access product, the old
            ' services pages and the MC TDM page are removed instead.
            If Not Me.WizardControl Is Nothing AndAlso Not Me.WizardControl.Controls Is Nothing AndAlso Me.WizardControl.Controls.Count > 0 Then
                If Not m_pProductID Is Nothing Then
                    If ARASupported Then
                        If VsAccessProduct Then
                            RemoveOldServicesPages()
                            RemoveObsoletePage(wpMCTdmParameters)
                        End If
                    Else
                        RemoveObsoletePage(wpARAServices)
                    End If
                    If Not HSSSupported Then
                        RemoveObsoletePage(wpHSS)
                    End If
                    ' The TDM backup page stays if either site supports TDM backup.
                    If Not (LocalProductId.TDMBackupSupported OrElse RemoteProductId.TDMBackupSupported) Then
                        RemoveObsoletePage(wpTDMBackup)
                    End If
                    ' The BRS page and the DFS channels page are mutually exclusive:
                    ' high-resolution products lose the DFS page, and all others lose BRS.
                    If Not LocalProductId.IsHighResolution Then
                        RemoveObsoletePage(wpBRS)
                    Else
                        RemoveObsoletePage(wpDFSChannels)
                    End If
                    If Not AntennaGainSupported Then
                        RemoveObsoletePage(wpAntennaGain)
                    End If

                End If
            End If

        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub RemoveObsoletePage(ByVal p_page As WizardPage)
        Try
            ' The Contains check makes repeat calls for a page that is already gone do nothing.
            If Me.WizardControl.Controls.Contains(p_page) Then
                Me.WizardControl.Controls.Remove(p_page)
            End If
        Catch ex As Exception
            Call addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
End Class
