' Copies the dialog's edited settings onto the device reflection object and refreshes the dialog
' when the reflector reports query stages. saveODUReflectorData works through the pages in a fixed
' order. For each group of settings it writes the dirty control values to m_ODUReflectionObjRef
' and commits them with SetObjData. Only after a successful commit does it move each sent
' control's initial value to its current value, and every group's result is ANDed into one overall
' result. The reflector callbacks first re-post themselves to the UI thread and then act on the
' query stage, which can mean refreshing every page, enabling buttons or reporting failure.
' m_needToRefreshData gates both the full refresh and the failure handling, and
' m_refreshFailedWasNotified limits the failure message to one showing.
Imports BraveRo
Imports WmuxBusinessLogic
Imports System.Windows.Forms
Imports System.Drawing
Imports Caliburn.Micro
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalEnums
Imports WmuxCommonCS
Imports WmuxCommonCS.LogLevel
Imports WmuxCommonCS.eBuzzerAttributeBW
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.eProductID
Imports WmuxCommonCS.GlobalMethods

Partial Public Class frmCnfgMilRT2000
    Inherits Form

#Region "Refresh"

    ''' <summary>
    ''' Returns True only when every commit it attempted succeeded. Each group is committed on its
    ''' own, so a failed group does not stop the groups after it. Controls in a failed group keep
    ''' their old initial value, so they still count as edited on the next Apply. An exception
    ''' anywhere skips all remaining sections and returns False.
    ''' </summary>
    Private Function saveODUReflectorData() As Boolean
        Dim ret As Boolean
        Try
            ' Holds the bandwidth from cmbCBWValues multiplied by SERVICES_1000MSEC_DELAY, the
            ' scaled form the reflection object receives.
            Dim customBW As Integer = 0
            ' Set only after a bandwidth or bandwidth-plus-frequency commit on the Air page
            ' succeeds. The FCC DFS section later reads it to decide whether trunks and rate must
            ' be reset.
            Dim packAlarmStatusSet As Boolean = False
            ' Running AND of every commit result. Folding the same valid value in twice does not
            ' change it, so sections that skip their write leave the result as it was.
            Dim prevNotCheckRes As Boolean = True
            Dim valid As Boolean = True
            Dim interuptApp As Boolean = False
            ' Shared by all groups. It is reset to False after each commit so that the next group
            ' starts with no pending writes.
            Dim isDirty As Boolean = False

            '------------------------------------------------------------ODU System page-------------------------------------------------
            If (txtSysName.IsDirty) Then
                m_ODUReflectionObjRef.SysName = txtSysName.Text
                isDirty = True
            End If
            If (txtSysContact.IsDirty) Then
                m_ODUReflectionObjRef.SysContact = txtSysContact.Text
                isDirty = True
            End If
            If (txtSysLocation.IsDirty) Then
                m_ODUReflectionObjRef.SetLocationName(txtSysLocation.Text)
                isDirty = True
            End If
            ' Commits name, contact and location in one SetObjData call, and only when at least
            ' one of them was edited.
            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    ' Each control is checked on its own so that only the controls actually sent
                    ' get their baseline moved to the current text.
                    If (txtSysName.IsDirty) Then
                        txtSysName.UpdateInitialValue(txtSysName.Text)
                    End If
                    If (txtSysContact.IsDirty) Then
                        txtSysContact.UpdateInitialValue(txtSysContact.Text)
                    End If
                    If (txtSysLocation.IsDirty) Then
                        txtSysLocation.UpdateInitialValue(txtSysLocation.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            ' Captured before txtSSId's baseline is updated below. The FCC DFS section needs it
            ' later to know whether the link ID was edited.
            Dim linkIdChanged As Boolean = txtSSId.IsDirty
            If (txtSSId.IsDirty) Then
                ' The link ID is sent as the fixed literal prefix followed by the user's text, so
                ' a text of 12 is sent as SELUCREH12.
                m_ODUReflectionObjRef.LinkId = "SELUCREH" & txtSSId.Text
                isDirty = True
            End If
            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (txtSSId.IsDirty) Then
                        txtSSId.UpdateInitialValue(txtSSId.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '------------------------------------------------------------ODU system page end-------------------------------------------------

            '------------------------------------------------------------ODU Date \ TIme-------------------------------------------------
            If (udDTOffset.IsDirty) Then
                ' The offset comes from the up-down control's numeric Value, not from its text.
                m_ODUReflectionObjRef.NtpServerOffset = udDTOffset.Value
                isDirty = True
            End If
            If (txtDTNTP.IsDirty) Then
                m_ODUReflectionObjRef.NtpServerIp = txtDTNTP.Text
                isDirty = True
            End If

            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (udDTOffset.IsDirty) Then
                        udDTOffset.UpdateInitialValue(udDTOffset.Value)
                    End If
                    If (txtDTNTP.IsDirty) Then
                        txtDTNTP.UpdateInitialValue(txtDTNTP.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '------------------------------------------------------------ODU Date \ TIme End-------------------------------------------------

            '--------------------------------------------------------------------MIR-------------------------------------------------------
            If (m_productID.MIRSupported) Then
                ' getMIRDesiredValue uses -1 as a "no value" result. Only values of zero or more
                ' are written.
                Dim newMIRValue As Integer = getMIRDesiredValue()
                If IsMIRDirty AndAlso newMIRValue > -1 Then

                    ' MIR is committed on its own rather than through the shared isDirty group.
                    m_ODUReflectionObjRef.MaxEthInfoRate = newMIRValue
                    valid = m_ODUReflectionObjRef.SetObjData()

                    If (valid) Then
                        cbxMIR.UpdateInitialValue(cbxMIR.Text)
                        updateMIRSpecificValue(newMIRValue)
                        ' The GeneralUpdated interrupt is deferred to the end of the method, so
                        ' several changes still raise it only once.
                        interuptApp = True

                    Else
                        ' On failure cbxMIR keeps its old baseline and stays dirty, and an error
                        ' icon is shown instead.
                        setMIRErrorIcon(GlobalConsts.MIR_ERR_MESSAGE_GENERAL)
                    End If
                End If
            End If
            '--------------------------------------------------------------------MIR end-------------------------------------------------------

            '----------------------------------------------------------ODU management page-------------------------------------------------
            prevNotCheckRes = prevNotCheckRes And valid

            ' Hub and Bridge are a radio pair, so an edit to either one counts. The mode written
            ' follows the Hub button alone.
            If optODUModeHub.IsDirty Or optODUModeBridge.IsDirty Then
                If optODUModeHub.Checked Then
                    m_ODUReflectionObjRef.HubBridgeMode = GlobalConsts.eOduBridgeMode.Hub
                Else
                    m_ODUReflectionObjRef.HubBridgeMode = GlobalConsts.eOduBridgeMode.Bridge
                End If
                isDirty = True
            End If
            If txtAging.IsDirty Then
                ' Convert.ToInt32 throws on non-numeric text. The outer handler then returns False
                ' and no later section runs.
                m_ODUReflectionObjRef.AgingTime = Convert.ToInt32(txtAging.Text)
                isDirty = True
            End If
            If cbxDesiredPort3.IsDirty Then
                ' Admin-state indices are mapped as follows: cbxDesiredPort3 writes index 1, Port1
                ' writes 2, Port2 writes 3 and the SFP box writes 4.
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort3.Text)), 1)
                isDirty = True
            End If
            If cbxDesiredPort1.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort1.Text)), 2)
                isDirty = True
            End If
            If cbxDesiredPort2.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort2.Text)), 3)
                isDirty = True
            End If

            If cbxFMPort3.IsDirty Then
                ' Failure actions use the same control-to-index mapping as admin state: Port3 is
                ' 1, Port1 is 2 and Port2 is 3.
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort3.Text)), 1)
                isDirty = True
            End If
            If cbxFMPort1.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort1.Text)), 2)
                isDirty = True
            End If
            If cbxFMPort2.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort2.Text)), 3)
                isDirty = True
            End If
            If (cbxDesiredPortSFP.IsDirty) Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPortSFP.Text)), 4)
                isDirty = True
            End If
            ' One commit covers bridge mode, aging, admin states and failure actions.
            If isDirty Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (optODUModeHub.IsDirty) Then
                        optODUModeHub.UpdateInitialValue(optODUModeHub.Checked)
                    End If
                    If (optODUModeBridge.IsDirty) Then
                        optODUModeBridge.UpdateInitialValue(optODUModeBridge.Checked)
                    End If
                    If (txtAging.IsDirty) Then
                        txtAging.UpdateInitialValue(txtAging.Text)
                    End If
                    If cbxDesiredPort1.IsDirty Then
                        cbxDesiredPort1.UpdateInitialValue(cbxDesiredPort1.Text)
                    End If
                    If cbxDesiredPort2.IsDirty Then
                        cbxDesiredPort2.UpdateInitialValue(cbxDesiredPort2.Text)
                    End If
                    If cbxDesiredPort3.IsDirty Then
                        cbxDesiredPort3.UpdateInitialValue(cbxDesiredPort3.Text)
                    End If
                    If cbxFMPort1.IsDirty Then
                        cbxFMPort1.UpdateInitialValue(cbxFMPort1.Text)
                    End If
                    If cbxFMPort2.IsDirty Then
                        cbxFMPort2.UpdateInitialValue(cbxFMPort2.Text)
                    End If
                    If cbxFMPort3.IsDirty Then
                        cbxFMPort3.UpdateInitialValue(cbxFMPort3.Text)
                    End If
                    If (cbxDesiredPortSFP.IsDirty) Then
                        cbxDesiredPortSFP.UpdateInitialValue(cbxDesiredPortSFP.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '----------------------------------------------------------ODU management page end-----------------------------------------

            '---------------------------------------------------------Summary page-------------------------------------------------

            If (cmbEAIInput1Mode.IsDirty) Then
                ' The four external alarm inputs are addressed by index 1 to 4, in the same order
                ' as their combo boxes.
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput1Mode.Text), 1)
                isDirty = True
            End If
            If (cmbEAIInput2Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput2Mode.Text), 2)
                isDirty = True
            End If
            If (cmbEAIInput3Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput3Mode.Text), 3)
                isDirty = True
            End If
            If (cmbEAIInput4Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput4Mode.Text), 4)
                isDirty = True
            End If

            ' Those controls are not visible anymore / we save the comments in manager only.
            If (txtEAIInput1Text.IsDirty) Then
                ' Hidden text boxes can still be dirty, and when they are their text is written
                ' here.
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput1Text.Text, 1)
                isDirty = True
            End If
            If (txtEAIInput2Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput2Text.Text, 2)
                isDirty = True
            End If
            If (txtEAIInput3Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput3Text.Text, 3)
                isDirty = True
            End If
            If (txtEAIInput4Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput4Text.Text, 4)
                isDirty = True
            End If

            ' Alarm modes and alarm texts share a single commit.
            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (cmbEAIInput1Mode.IsDirty) Then
                        cmbEAIInput1Mode.UpdateInitialValue(cmbEAIInput1Mode.Text)
                    End If
                    If (cmbEAIInput2Mode.IsDirty) Then
                        cmbEAIInput2Mode.UpdateInitialValue(cmbEAIInput2Mode.Text)
                    End If
                    If (cmbEAIInput3Mode.IsDirty) Then
                        cmbEAIInput3Mode.UpdateInitialValue(cmbEAIInput3Mode.Text)
                    End If
                    If (cmbEAIInput4Mode.IsDirty) Then
                        cmbEAIInput4Mode.UpdateInitialValue(cmbEAIInput4Mode.Text)
                    End If

                    If (txtEAIInput1Text.IsDirty) Then
                        txtEAIInput1Text.UpdateInitialValue(txtEAIInput1Text.Text)
                    End If
                    If (txtEAIInput2Text.IsDirty) Then
                        txtEAIInput2Text.UpdateInitialValue(txtEAIInput2Text.Text)
                    End If
                    If (txtEAIInput3Text.IsDirty) Then
                        txtEAIInput3Text.UpdateInitialValue(txtEAIInput3Text.Text)
                    End If
                    If (txtEAIInput4Text.IsDirty) Then
                        txtEAIInput4Text.UpdateInitialValue(txtEAIInput4Text.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------------------------------------ODU Air page-------------------------------------------------
            If (m_productID.CBWSupported AndAlso m_productID.IsHighResolution = False) Then
                ' For non HR Radios, an General SNMP string is sent since it is faster (less retries needed).

                If (CentralFrequencySupported AndAlso cmbCBWValues.IsDirty) Then
                    ' Central frequency: non-numeric channel text falls back to udSpecific,
                    ' otherwise the channel text is used. Either source is multiplied by 1000, so
                    ' channel text "5760" gives 5760000. The Double result is rounded when stored
                    ' in the Integer.
                    Dim ccf As Integer
                    If (GlobalMethods.IsNumeric(cbxChannel.Text) = False) Then
                        ccf = udSpecific.Value * 1000
                    Else
                        ccf = Convert.ToDouble(cbxChannel.Text) * 1000
                    End If

                    ' Convert.ToInt32 throws on non-numeric bandwidth text in this branch, and the
                    ' outer handler then returns False.
                    customBW = Convert.ToInt32(cmbCBWValues.Text)
                    customBW *= SERVICES_1000MSEC_DELAY
                    ' For FCC DFS products, a frequency that does not fit the new bandwidth is
                    ' replaced with the first default frequency that FrequencyManager returns for
                    ' this community.
                    If (m_productID.IsFCCDFSProduct AndAlso Not IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, ccf.ToString())) Then
                        ccf = Link.FrequencyManager.GetDefaultFrequenciesValues(Community)(0)
                    End If
                    ' Bandwidth and installation frequency are written together in one call and
                    ' committed once.
                    m_ODUReflectionObjRef.SetInstallAndCBWValue(customBW, ccf)

                    valid = m_ODUReflectionObjRef.SetObjData()
                    If (valid = True) Then
                        cmbCBWValues.UpdateInitialValue(cmbCBWValues.Text)
                        ' All three controls take new baselines, because the frequency was sent
                        ' with the bandwidth whichever control it came from.
                        udSpecific.UpdateInitialValue(udSpecific.Value)
                        cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        packAlarmStatusSet = True
                    End If
                Else
                    ' Used when central frequency is not supported or the bandwidth was not
                    ' edited. Bandwidth and frequency are then written and committed separately.
                    If (cmbCBWValues.IsDirty) Then
                        If (GlobalMethods.IsNumeric(cmbCBWValues.Text) = True) Then
                            customBW = Convert.ToInt32(cmbCBWValues.Text)
                            customBW *= SERVICES_1000MSEC_DELAY
                            m_ODUReflectionObjRef.CurrentChannelBandwidthValue = customBW
                            valid = m_ODUReflectionObjRef.SetObjData()
                            If (valid = True) Then
                                cmbCBWValues.UpdateInitialValue(cmbCBWValues.Text)
                                packAlarmStatusSet = True
                            End If
                        Else
                            ' Non-numeric bandwidth text gets an error icon and nothing is
                            ' written. valid keeps its previous value.
                            setCBWErrorIcon(frmCnfgMilRTMsg_InvalidCBW)
                        End If
                    End If
                    prevNotCheckRes = prevNotCheckRes And valid

                    ' udSpecific wins when it is dirty, or when the specific installation channel
                    ' is visible and the channel box is dirty. Otherwise an edited channel box
                    ' supplies the frequency.
                    If (udSpecific.IsDirty OrElse (isSpecificInstallationChannelVisible() AndAlso cbxChannel.IsDirty)) Then
                        m_ODUReflectionObjRef.CurrentAirFrequency = udSpecific.Value * 1000
                        valid = m_ODUReflectionObjRef.SetObjData()
                        If (valid = True) Then
                            udSpecific.UpdateInitialValue(udSpecific.Value)
                            cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        End If
                    ElseIf (cbxChannel.IsDirty) Then
                        m_ODUReflectionObjRef.CurrentAirFrequency = Convert.ToDouble(cbxChannel.Text) * 1000
                        valid = m_ODUReflectionObjRef.SetObjData()
                        If (valid = True) Then
                            cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        End If
                    End If
                End If
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '-------------------------------------------ODU Air page-----------------------------------------------------------

            '--------------------Operational mode-----------------------------------------------------
            If m_productID.IsFCCDFSProduct Then
                ' Only FCC DFS products write the operation mode.
                valid = SetOperationMode()
                prevNotCheckRes = prevNotCheckRes And valid
                'In case Instllation channel or CBW changes we re do registration 
                If (linkIdChanged OrElse packAlarmStatusSet OrElse ctlTxPowerAntenna.IsDirtyAntennaType _
                        OrElse ctlTxPowerAntenna.IsDirtyAntennaConnectionType) Then
                    ' After a link ID, bandwidth/frequency or antenna change, a unit that is not
                    ' in Operating2 gets 1 trunk and rate index 15X. m_showPB is set even when
                    ' that commit fails.
                    If (m_unitOperatingState <> eUnitOperationStates.Operating2) Then
                        m_ODUReflectionObjRef.DesiredTrunks = GlobalMethods.eTrunks.eTrunks_1
                        m_ODUReflectionObjRef.DesiredRateIndex = eTXRFRateIndex.eTXRateIndex_15X
                        valid = m_ODUReflectionObjRef.SetObjData()
                        m_showPB = True
                    End If
                End If
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            '-----Operational Mode--------------------------------------------------------------------------

            '-------Hub site sync moved to device refl interfaces-------------------------------------------------

            If (hssSiteTabItemControl.IsDirty = True) Then
                ' The Hub Site Sync tab writes its own dirty attributes and reports success
                ' itself.
                valid = hssSiteTabItemControl.SetDirtyAttrebutes()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' The false-radar tab also writes its own attributes. When it is clean, the previous
            ' valid is folded in again, which leaves the result unchanged.
            If (falseRadarTabItemControl.IsDirty = True) Then
                valid = falseRadarTabItemControl.SetDirtyAttributes()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' BRS takes precedence over high resolution, so a product that supports both only runs
            ' SetBRSValues.
            If (m_productID.BRSSupported) Then
                valid = SetBRSValues()
            ElseIf (m_productID.IsHighResolution) Then
                valid = SetHRValues()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            If (m_productID.VLANSupported) Then
                valid = SetVLANValues()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' link lock
            If (m_productID.LinkLockSupported) Then
                valid = SetLinkLockValue()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' antenna type and tx power limit
            If ctlTxPowerAntenna.IsDirty Then
                ' updateInitial runs only when setValuesToTarget succeeded, so antenna fields
                ' stay dirty after a failed write. The call then sleeps
                ' SERVICES_1000MSEC_DELAY before continuing.
                valid = ctlTxPowerAntenna.setValuesToTarget()
                If (valid) Then
                    ctlTxPowerAntenna.updateInitial()
                End If
                Sleep(SERVICES_1000MSEC_DELAY)
                ' Set even when the antenna write failed, so GeneralUpdated is still raised at the
                ' end.
                interuptApp = True
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            If m_productID.IDUDetectionModeSupported Then
                valid = SetIDUDetectionMode()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------Hot Standby Mode (OPO) -------------------
            If OPOSupported Then
                valid = SetHotStandbyMode()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------Telnet ----------------------
            If m_productID.TelnetSupported Then
                valid = SetTelnetOn()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------SnmpV2 ----------------------
            If m_productID.GbeSupported Then
                valid = SetWebInterfaceOn()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------Snmp V3 ----------------------
            If DirectCast(m_productID, CProductID2000).SnmpV3Supported Then
                valid = SetSnmpModel()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' Raised once for all MIR and antenna changes, after every write has been attempted.
            If interuptApp Then
                InterruptBLData(eBLInterruptTypes.GeneralUpdated)
            End If

            ret = prevNotCheckRes
        Catch ex As Exception
            ' The exception is logged and the method returns False. Sections after the throwing
            ' one are not attempted.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ret = False
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Puts the message on cmbCBWValues through the error provider. A Nothing message, a missing
    ''' provider or a hidden combo leaves nothing shown.
    ''' </summary>
    Private Sub setCBWErrorIcon(ByVal p_errMessage As String)
        Try
            If (p_errMessage IsNot Nothing AndAlso epCfg IsNot Nothing) Then

                If (cmbCBWValues.Visible) Then
                    epCfg.SetError(cmbCBWValues, p_errMessage)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the interrupt through the link manager, cast to IDeviceReflectionManager, with this
    ''' dialog's community. If there is no link manager, nothing is sent. A failed cast is logged.
    ''' </summary>
    Private Sub InterruptBLData(ByVal p_interruptType As eBLInterruptTypes)
        Try
            If (Link.LinkManager IsNot Nothing) Then
                CType(Link.LinkManager, IDeviceReflectionManager).RaiseBLInterrupt(p_interruptType, Nothing, m_community)
            End If
        Catch ge As Exception
            ErrorLogger.addToLog(ge.StackTrace, ge.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads every page from the reflection object, then runs the product-dependent loaders.
    ''' Apply is enabled only if some control is still dirty afterwards. An exception stops the
    ''' remaining loaders, and the Apply state is then left as it was.
    ''' </summary>
    Private Sub RefreshODUReflectionData()


        Try
            InitSystemPageData()
            updateFormText()
            InitAirPageData()
            InitManagementPageData()
            InitDateTimePageData()
            InitEthernetPageData()
            InitExternalAlarmsPageData()
            loadCBWValues()

            ' The Hub Site Sync tab page is remembered, and its operational state refreshed, only
            ' when HSS is available.
            If (hssSiteTabItemControl.IsHssAvailable) Then
                m_hssTabPage = Me.tpHubSiteSync
                hssSiteTabItemControl.UpdateOperStateValue()
            End If
            If (m_productID.MIRSupported) Then
                UpdateMIRValues()
            End If
            If (m_productID.IsHighResolution = True) Then
                InitHRData()
            End If
            InitVLANParams()
            InitLinkLock()
            RefreshInventoryList()

            ' fill Tx power antenna.
            ctlTxPowerAntenna.RefreshData(m_productID.AntennaGainActive)
            ' The antenna data is loaded first, and the desired Tx power is then refreshed from
            ' it.
            ctlTxPowerAntenna.RefreshDesiredTxPower()

            InitIDUDetectionMode()
            InitHotStandby()

            falseRadarTabItemControl.InitPageFields()
            ' Apply is enabled only if the reload left some control differing from its initial
            ' value.
            cmdApply.Enabled = IsDirty()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Handles the reflector's progress notifications and dispatches on the query stage that
    ''' completed.
    ''' </summary>
    Private Sub ODUReflector_DataUpdated(ByVal p_queryStage As eQueryStages)
        Try
            If Me.InvokeRequired Then
                ' BeginInvoke queues the same call on the UI thread and returns at once. On the
                ' second entry InvokeRequired is False.
                Me.BeginInvoke(New SiteReflectorHandler(AddressOf ODUReflector_DataUpdated), p_queryStage)
                Exit Sub
            End If

            Select Case p_queryStage

                Case eQueryStages.gotVersion
                    ' Once the version is known, the installation-mode controls, the user-role
                    ' restrictions and the buzzer attributes are set up.
                    hssSiteTabItemControl.HandleInstallModeVisibility(tbbtnInstallationMode, mnuActionsInstallationMode)
                    ApplyUserTypeRoles()
                    FillBuzzerAttr()
                Case eQueryStages.gotAPModes2, eQueryStages.MonitorQuery
                    ' 019's link manager reads the whole configuration at login and keeps it; the
                    ' first monitor answer after the dialog opens is its data-retrieved signal.
                    ' object is created only in case the user was logged into manager, otherwise the object is empty

                    If (m_needToRefreshData = True) Then
                        ' A full reload runs only while m_needToRefreshData is True, and
                        ' HandleFailedData sets that flag to False.
                        RefreshODUReflectionData()

                        If (pbRetrievingData.Visible = True) AndAlso pbRetrievingData.Value < pbRetrievingData.Maximum - 3 Then
                            ' Leaves the bar three steps short of Maximum for the stages still
                            ' pending. For example, Maximum 20 gives 17. (Later monitor answers
                            ' do not move it back.)
                            pbRetrievingData.Value = pbRetrievingData.Maximum - 3
                        End If
                    End If

                Case eQueryStages.gotGpsJustSWU  ' eQueryStages.gotGPS also arrived

                    ' The GPS stage refreshes the antenna display, the HSS page, the inventory
                    ' item and, when flagged, hot standby. It then sets the ODU VLAN button from
                    ' the site configuration.
                    ctlTxPowerAntenna.RefreshData(m_productID.AntennaGainActive)
                    ctlTxPowerAntenna.updateTXCurrentTotalAndPerRadioDisplay()

                    UpdateHssPage()
                    If pnlInventory.Controls.Count > 0 Then
                        ' The first child of pnlInventory is assigned to a ctlInventory variable.
                        ' If it is some other control, the conversion throws and the handler logs
                        ' it.
                        Dim myInventoryItemDisplay As ctlInventory = pnlInventory.Controls(0)
                        myInventoryItemDisplay.Refresh(Community)
                    End If
                    If m_needHotStandbyRefresh = True Then
                        InitHotStandby()
                    End If
                    If (m_ODUReflectionObjRef.SiteConfig.OduVlanSupported = True) Then
                        EnableOduVlanButton()
                    Else
                        btnOduVLANConfiguration.Enabled = False
                    End If
                Case eQueryStages.gotLicenseKey
                    CheckLicenseKeyActivation()
                Case eQueryStages.gotIduVlan
                    ' The IDU VLAN button is enabled, and the notification panel hidden, only when
                    ' VLAN tagging is supported.
                    If (m_ODUReflectionObjRef.VLANTaggingObj.Supported = True) Then
                        btnIduVLANConfiguration.Enabled = True
                        pnlVlanNotification.Visible = False
                    End If
                    ' The non-short-circuit And evaluates all three operands, so IDUObj and
                    ' SiteConfig are read even when port connections are unsupported.
                    If m_productID.PortConnectionsSupported And m_ODUReflectionObjRef.IDUObj.IsExist And CType(m_ODUReflectionObjRef, CDeviceReflection).SiteConfig.NumOfLanPorts > 0 Then
                        btnPortConnections.Enabled = True
                    End If
                Case eQueryStages.gotOduCnt
                    UpdateCrcErrorsData()
                Case eQueryStages.gotAPModes
                    ' gotAPModes triggers whichever restore validation or backup action is pending
                    ' in _restoreOn or _backupOn.
                    If (_restoreOn) Then
                        ValidateRestore.Invoke()
                    End If
                    If (_backupOn) Then
                        BackupAction.Invoke()
                    End If
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Reports failures only while a refresh is pending. The listed stages go to HandleFailedData.
    ''' A gotAPModes failure cancels any pending backup or restore, shows an error and clears the
    ''' SWU files. All other stages are ignored.
    ''' </summary>
    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As eCommunityType, ByVal p_queryStage As eQueryStages)

        If Me.InvokeRequired Then
            Me.BeginInvoke(New SiteReflectorFailedHandler(AddressOf ODUReflector_FailedGetData), p_communityType, p_queryStage)
            Exit Sub
        End If


        If (m_needToRefreshData = True) Then
            Select Case p_queryStage
                Case eQueryStages.getMgmtAccess, eQueryStages.gotVersion, eQueryStages.gotSerialID, _
                    eQueryStages.gotGpsJustSWU, eQueryStages.gotODUModeSelection, eQueryStages.gotEthernet_2, _
                    eQueryStages.getMib2, eQueryStages.gotRFDate, eQueryStages.gotNMForeignAddress, eQueryStages.gotOrganizationNum, _
                    eQueryStages.gotAcm, eQueryStages.gotIduVlan, eQueryStages.gotIDUInterfaceModel, eQueryStages.gotAPModes2
                    HandleFailedData(p_queryStage)
                Case eQueryStages.gotAPModes

                    ' Both flags are cleared so that a later gotAPModes success does not run the
                    ' cancelled action.
                    _backupOn = False
                    _restoreOn = False

                    MessageBox.Show("Failed to retrieve validation data." & vbLf & " Backup/Restore failed.", SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ClearSWUFiles()

                Case Else
                    Return
            End Select
        End If

    End Sub


    ''' <summary>
    ''' On a form that has already loaded, this stops further refreshes, notifies once and
    ''' re-enables the form. On a form still loading, it notifies once and closes the dialog with
    ''' DialogResult.Ignore. Every failure is logged.
    ''' </summary>
    Private Sub HandleFailedData(ByVal p_queryStage As eQueryStages)

        If Loaded = True Then
            ' Clearing this flag makes later DataUpdated and FailedGetData calls skip both the
            ' reload and the failure handling.
            m_needToRefreshData = False

            If (m_refreshFailedWasNotified = False) Then
                m_refreshFailedWasNotified = True
                If (pbRetrievingData.Visible = True) Then
                    StopRetrieveDataProgressBar()
                End If
                MessageBox.Show(Me, WmuxRefreshDataFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            EnableForm(True)

        Else
            If (m_refreshFailedWasNotified = False) Then
                m_refreshFailedWasNotified = True
                ' While loading, the progress bar is stopped without first checking that it is
                ' visible.
                StopRetrieveDataProgressBar()
                MessageBox.Show(Me, WmuxUnableToCommunicate, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = DialogResult.Ignore
                Me.Close()
            End If
        End If

        ' The log entry is written for every failure, including those that come after the message
        ' has already been shown.
        ErrorLogger.addToLog(WmuxRefreshDataFailed, p_queryStage.ToString, eError)

    End Sub

    ''' <summary>
    ''' Handles asynchronous SNMP responses. Only the real-time clock stage is acted on, and it
    ''' updates the date/time label.
    ''' </summary>
    Private Sub AsynchResponseUIArrived(ByVal sender As Object, ByVal p_snmpResponse As ResponseEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New AsynchResponseUIArrivedHandler(AddressOf AsynchResponseUIArrived), sender, p_snmpResponse)
                Exit Sub
            End If

            Select Case p_snmpResponse.QueryStage
                Case eQueryStages.gotRealTimeClock
                    ' Reading Results(0) on an empty result list throws, and the handler logs it.
                    ' Only a first result named ATTR_AGN_REAL_DATETIME is used.
                    If (Not p_snmpResponse.Results(0).Name.Equals([String].Empty)) AndAlso (p_snmpResponse.Results(0).Name.Equals(ATTR_AGN_REAL_DATETIME)) Then
                        lblDateTime.Tag = ConvertOctetToDate(p_snmpResponse.Results(0).ValueBytes)
                        ' The label text is reassigned only when the converted value differs from
                        ' what is already shown.
                        If Not (CStr(lblDateTime.Tag).Equals(lblDateTime.Text)) Then
                            lblDateTime.Text = CStr(lblDateTime.Tag)
                        End If
                        ' Cleared so that a polled clock value does not count as a user edit.
                        lblDateTime.IsDirty = False
                    End If
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the back-to-factory page only for products that support it. The navigation label is
    ''' placed 2 pixels below the toolbar, and the two warnings are joined with a blank line.
    ''' </summary>
    Private Sub FillBackTofactoryData()
        Try
            If m_productID.BackToFactorySupported Then
                lblNavigation.Top = tbOperations.Height + 2
                txtFactorySettings.Text = WmuxBTF_WARNING1 + Environment.NewLine + Environment.NewLine + WmuxBTF_WARNING3
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

End Class
