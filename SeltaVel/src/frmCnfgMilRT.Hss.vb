Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports WmuxMVCControllers
Imports WmuxSnmpMng
Imports BraveRo.Forms
Imports BraveRo.Forms.HSS
Imports WmuxWizard
Imports BraveRo

Partial Public Class frmCnfgMilRT
    Inherits Form

    Private Sub loadHSSSettings()
        Try
            If HSSSupported AndAlso HSSActive Then
                Me.m_hssTabPage = tpHubSiteSync
                Dim hssStatus As ctlHSSStatusList = New ctlHSSStatusList
                hssStatus.Size = New System.Drawing.Size(426, 68)
                ' Returning here leaves m_isHSSInit unchanged even though m_hssTabPage was already
                ' set above.
                If m_ODUReflectionObjRef Is Nothing Then
                    Return
                End If

                Select Case Me.Community
                    Case GlobalConsts.eCommunityType.local
                        hssStatus.InitHSSStatusList(GlobalConsts.eSites.Local, GetOperStateSupported)
                    Case GlobalConsts.eCommunityType.remote
                        hssStatus.InitHSSStatusList(GlobalConsts.eSites.Remote, GetOperStateSupported)
                End Select

                ' Clearing first keeps repeated loads from stacking several status lists in the
                ' group.
                grpHSSCurrentStatus.Controls.Clear()
                hssStatus.Dock = DockStyle.Fill
                grpHSSCurrentStatus.Controls.Add(hssStatus)
                lblHSSNotify.Visible = False

                'set desired operation state combo box values
                Dim currStateTemplate As New ArrayList(3)
                'The CHSSState object being used here is just a container for the states values just to make the combo  display name
                currStateTemplate.Add(New CHSSState(GlobalConsts.eHSSOperatingStates.PRI))
                currStateTemplate.Add(New CHSSState(GlobalConsts.eHSSOperatingStates.PRISA_SNDONLY))
                currStateTemplate.Add(New CHSSState(GlobalConsts.eHSSOperatingStates.PRISA_SND_RCV))

                cbxHSSOperStates.DisplayMember = "CurrentOperatingStateDisplayValue"
                cbxHSSOperStates.ValueMember = "CurrentOperatingState"
                cbxHSSOperStates.DataSource = currStateTemplate
                ' Runs after DataSource is assigned, so the check box reflects the device state
                ' before any combo value is chosen.
                UpdateOperStateValue()
                Dim hss2Init As Boolean
                If HSS2Supported Then
                    hss2Init = HSS2Initiate()

                End If

                ' With no HSS state from the device, configurability and combo initialisation are
                ' skipped, but m_isHSSInit is still set.
                If DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState IsNot Nothing Then
                    SetHSSConfigurability()

                    If chkHSSEnabled.Checked Then
                        'When the reflection data is getting loaded for the first time or when the state doesn't change between refreshes need to reinitialize the combobox value regardless if it is the same
                        InitOperStateValue()
                        LoadHSSRFPTable()
                    Else
                        Hide_HSS2(True)
                    End If

                    HSSDataUpdated()
                End If
                m_isHSSInit = True

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Hide_HSS2(ByVal p_hide As Boolean)
        Try
            grpHSSRFPStatus.Visible = Not p_hide
            HSSRFPStatus.VisibleRFPStatus = Not p_hide
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub Hide_RFPStatus(ByVal p_hide As Boolean)
        Try
            ' True shows the RFP table and the channel bandwidth label and hides the status view;
            ' False does the reverse.
            HSSRFPStatus.VisibleRFPTable = p_hide
            HSSRFPStatus.VisibleRFPStatus = Not p_hide
            lblHSSChannelBandwidth.Visible = p_hide
            If p_hide Then
                grpHSSRFPStatus.Text = GlobalResource.frmHSSConfigurationTxt_grpHSSRFPStatus
                HandleRFPCurrentEnabled()
            Else
                grpHSSRFPStatus.Text = GlobalResource.frmCnfgMilRTMsg_RfpStatus
                ' Only the fill-RFP prompt is cleared; any other notification text stays visible.
                If lblHSSNotify.Text.Trim.Equals(GlobalResource.frmCnfgMilRTMsg_FillValidRFP) Then
                    'No need to show the fill the rfp table string anymore , so clear the notification and hide the label
                    ClearHssNotificationLabel()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub HandleRFPCurrentEnabled()
        Try
            If HSS2Supported AndAlso Not Me.HSSRFPStatus.IsRFPCurrentEnabled Then
                lblHSSNotify.NotificatinIcon = GlobalConsts.eNotifyIcon.WARNING
                lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_FillValidRFP
                lblHSSNotify.ForeColor = Color.Red
                lblHSSNotify.Visible = True
                ' Each AddHandler here is undone by a single RemoveHandler in HSSRFPChanged, so
                ' the warning clears on the first selection change after it appears.
                AddHandler HSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub HSSRFPChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The handler detaches itself first, so it runs once per registration.
            RemoveHandler HSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
            ClearHssNotificationLabel()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ClearHssNotificationLabel()
        lblHSSNotify.NotificatinIcon = GlobalConsts.eNotifyIcon.NONE
        lblHSSNotify.Text = String.Empty
        lblHSSNotify.ForeColor = SystemColors.WindowText
        lblHSSNotify.Visible = False
    End Sub
    ''' <returns>true if init goes well</returns>
    Private Function HSS2Initiate() As Boolean
        Try
            Dim site As GlobalConsts.eSites
            ' Any community other than the local one maps to the remote site.
            If Me.Community = GlobalConsts.eCommunityType.local Then
                site = GlobalConsts.eSites.Local
            Else
                site = GlobalConsts.eSites.Remote
            End If
            ' A failed RFP init shows a message and returns False; callers continue loading the
            ' rest of the screen.
            If Not HSSRFPStatus.InitHSSRFP(site, m_productID.BRSSupported) Then
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Function setHSSRFP(ByVal p_HSSRFPValue As GlobalConsts.eHSSExtPulseTypes) As Boolean
        Try
            Dim isOK As Boolean = False
            If Not m_ODUReflectionObjRef Is Nothing Then
                DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSDesiredRFPValue = p_HSSRFPValue
                isOK = m_ODUReflectionObjRef.setObjData()
            End If

            ' A failed write or a missing reflection object leaves the RFP status view unchanged.
            If isOK Then
                'Advance the rfp status to show the new values
                Me.HSSRFPStatus.RFPStatus = Me.HSSRFPStatus.RFPStatus
            End If

            Return isOK
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Function setHSSOperatingState(ByVal p_HSSOperatingStateValue As GlobalConsts.eHSSOperatingStates) As Boolean
        Try
            Dim isOK As Boolean = False

            If HSSSupported Then
                If (Not m_ODUReflectionObjRef Is Nothing) AndAlso (Me.HSSActive) Then
                    DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSDesiredOperatingState = p_HSSOperatingStateValue
                    isOK = m_ODUReflectionObjRef.setObjData()
                Else ' Legacy case where the wizard is run but not all screens are visited ,so the hss screen is not initialized but when writting the reflection ,it should write it with its default value
                    isOK = True
                End If

                ' The combo baseline is moved only after a successful write and only when HSS is
                ' active, so a failed write keeps the old baseline.
                If isOK AndAlso HSSActive Then
                    m_isHSSEnabled = chkHSSEnabled.Checked
                    If chkHSSEnabled.Checked Then
                        cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text)
                    Else
                        ' When disabled, the baseline is the INU display text, not the text of a
                        ' combo entry.
                        cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                    End If
                End If
            End If

            Return isOK
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <returns>True if the hssss currentstate is PRI , PRI&SND, PRI&SND and RCV</returns>
    Private Function IsHSSEnabled() As Boolean
        Try
            Dim isOK As Boolean = False
            If HSSSupported AndAlso HSSActive Then
                ' A missing reflection object or HSS state throws here, and the catch reports HSS
                ' as not enabled.
                Select Case DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.CurrentOperatingState
                    Case GlobalConsts.eHSSOperatingStates.PRI, GlobalConsts.eHSSOperatingStates.PRISA_SNDONLY, GlobalConsts.eHSSOperatingStates.PRISA_SND_RCV
                        isOK = True
                    Case Else
                        isOK = False
                End Select
            End If

            Return isOK
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    Private Function GetOperStateSupported() As GlobalConsts.eSites
        Try
            ' -1 marks no supported site: returned when HSS is inactive or the community is
            ' neither the local nor the remote one.
            Dim opepModeSupportedSite As GlobalConsts.eSites = -1
            If HSSActive Then
                Select Case Me.Community
                    Case GlobalConsts.eCommunityType.local
                        opepModeSupportedSite = GlobalConsts.eSites.Local
                    Case GlobalConsts.eCommunityType.remote
                        opepModeSupportedSite = GlobalConsts.eSites.Remote
                End Select

            End If

            Return opepModeSupportedSite
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    Private Sub InitOperStateValue()
        Try
            ' Full standby is not one of the three combo entries, so it is shown as PRISA_SND_RCV
            ' after automated exclusion and as PRI otherwise. The initial value is set to the INU
            ' display text rather than to the text of the mapped entry.
            If DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.PRIFULLSTANDBY Then
                'hss currently is fullstandby
                If DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.ExternalPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.AUTOMATED_EXCLUSION Then
                    cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.PRISA_SND_RCV
                    cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                Else
                    cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.PRI
                    cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                End If
            Else
                cbxHSSOperStates.SelectedValue = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.CurrentOperatingState
                cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub LoadHSSRFPTable()

        If HSS2Supported Then
            If Not grpHSSRFPStatus.Visible Then
                Hide_HSS2(False)
            End If

            ' For PRI the RFP table is editable only while no link is available.
            If CInt(cbxHSSOperStates.SelectedValue) = GlobalConsts.eHSSOperatingStates.PRI Then
                'hss is disabled -> don't handle the rfp status load

                    If LinkManager.LinkAvailable Then
                        HSSRFPStatus.EnableRFPTable = False
                    Else
                        HSSRFPStatus.EnableRFPTable = True
                    End If


            Else
                ' Other states show the RFP status view instead of the editable table.
                Hide_RFPStatus(False)

            End If

        Else
            Hide_HSS2(True)
        End If
    End Sub

    Private Sub SetHSSConfigurability()
        Try
            ' The label is cleared first so stale text does not stay when the method exits early
            ' below.
            lblHSSNotify.Text = ""
            lblHSSNotify.Visible = False
            If Link.LinkManager Is Nothing Then
                Exit Sub
            End If
            ' While the link is available the panel is always disabled and the wizard prompt
            ' shown; only the CONFIG state also clears the check box.
            If LinkManager.LinkAvailable Then

                Select Case Me.m_unitOperatingState
                    Case GlobalConsts.eUnitOperatingState.CONFIG
                        chkHSSEnabled.Checked = False
                    Case GlobalConsts.eUnitOperatingState.NOT_INITIALIZED
                    Case GlobalConsts.eUnitOperatingState.PRIMARY
                    Case GlobalConsts.eUnitOperatingState.PRISA_SND_ONLY
                    Case GlobalConsts.eUnitOperatingState.PRISA_SND_RCV
                End Select
                pnlHssStates.Enabled = False
                lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_UseWizard
                lblHSSNotify.Visible = True
            Else
                If Not BLCLAdapter.ReadOnlyMode Then

                    Select Case Me.m_unitOperatingState
                        Case GlobalConsts.eUnitOperatingState.NOT_INITIALIZED
                            pnlHssStates.Enabled = False
                        Case GlobalConsts.eUnitOperatingState.CONFIG
                            pnlHssStates.Enabled = False
                            If Not m_productID.IsFCCDFSProduct Then
                                lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_EnableConfiguration
                                lblHSSNotify.Visible = True
                            Else
                                pnlHssStates.Enabled = True
                            End If

                        ' PRIMARY always clears the check box; FCC DFS products still keep the
                        ' panel editable.
                        Case GlobalConsts.eUnitOperatingState.PRIMARY
                            chkHSSEnabled.Checked = False
                            If Not m_productID.IsFCCDFSProduct Then
                                lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_EnableConfiguration
                                lblHSSNotify.Visible = True
                                pnlHssStates.Enabled = False
                            Else
                                pnlHssStates.Enabled = True
                            End If
                        Case GlobalConsts.eUnitOperatingState.PRISA_SND_ONLY
                            pnlHssStates.Enabled = True
                        Case GlobalConsts.eUnitOperatingState.PRISA_SND_RCV
                            pnlHssStates.Enabled = True
                    End Select
                Else
                    ' Read-only mode disables the panel without showing any notification.
                    pnlHssStates.Enabled = False

                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Gets the hss desired state getValue.
    ''' </summary>
    ''' <returns>
    ''' based on the hss enabled option the values should be used for the desired state field .
    ''' </returns>
    ''' <remarks></remarks>
    Private Function GetHSSDesiredValue() As GlobalConsts.eHSSOperatingStates
        Try
            If chkHSSEnabled.Checked Then
                Return cbxHSSOperStates.SelectedValue
            Else
                ' An unchecked box always sends full standby, which is not one of the combo
                ' entries.
                Return GlobalConsts.eHSSOperatingStates.PRIFULLSTANDBY
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub HSSDataUpdated()
        Try
            ' The tab is switched only when the selected tab disagrees with HSSActive; otherwise
            ' the selection is left alone.
            If Not HSSActive AndAlso tabsSite.SelectedTab Is tpHubSiteSync Then
                tabsSite.SelectedTab = tpNotSupported
                Me.m_hssTabPage = tpNotSupported
            ElseIf HSSActive AndAlso tabsSite.SelectedTab Is tpNotSupported Then
                tabsSite.SelectedTab = tpHubSiteSync
                Me.m_hssTabPage = tpHubSiteSync
                ' Returning to the hub-site tab resets the enabled flag and combo baseline from
                ' the current check box.
                m_isHSSEnabled = chkHSSEnabled.Checked
                If chkHSSEnabled.Checked Then
                    cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text)
                Else
                    cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub checkForHSSAlerts(ByVal p_desiredHSSOperState As GlobalConsts.eHSSOperatingStates, ByVal p_desiredHSSRFP As GlobalConsts.eHSSExtPulseTypes)
        Try
            Dim lstAlerts As List(Of CAlertObj) = Nothing
            If Not m_ODUReflectionObjRef Is Nothing Then
                ' NONE selects the overload without a pulse type, so alerts are evaluated from the
                ' operating state alone.
                If p_desiredHSSRFP = GlobalConsts.eHSSExtPulseTypes.NONE Then
                    lstAlerts = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).getHSSAlertMessages(p_desiredHSSOperState)
                Else
                    lstAlerts = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).getHSSAlertMessages(p_desiredHSSOperState, p_desiredHSSRFP)
                End If

            End If

            If Not lstAlerts Is Nothing AndAlso lstAlerts.Count > 0 Then
                ' The ACTION alert is added just ahead of the list, and only when at least one
                ' alert exists.
                AlertsManager.AddAlert(AlertsManager.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ACTION)
                AlertsManager.AddAlerts(AlertsManager.eSenders.eConfigSiteApply, lstAlerts)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When working in APM and a fast reset happened ,in some cases there is a compatibility issue which does not allow the operator to go to install mode.
    ''' The problem is that in the on load of the config screen the assumption that if the link is not available ,the run wizard button wouldn't be disabled.
    ''' While in APM and link is succesfully built the run wizard (installation mode) should be disabled since we are too busy assist.
    ''' but ,in case a fast reset is made  and the install mdoe doesn't supported prerequisites,so
    ''' we disable the install config mode since it is not healpful if the prerequisites are not supported.and the problem will avoid guessing ,if the link/idu is in or afterreset.
    ''' 
    ''' </summary>
    ''' <remarks>Can be called only in on load.</remarks>
    Private Sub handleInstallModeVisibility()
        Try

            Dim enabled As Boolean = False
            'compensate if the btn status has no value init
            enabled = getInstallModeButtonStatus()

            ' Every check after getInstallModeButtonStatus can only turn the button off, never
            ' back on.
            If Not LimitedStatesManager Is Nothing AndAlso LimitedStatesManager.CheckLimitedState() = CLimitedStatesManager.eApplicationStates.eLimited Then
                'Archive mode case
                enabled = False
            End If

            If BLCLAdapter.ReadOnlyMode Then
                enabled = False
            End If

            'if the link is not available in APM then disable the install mode config (anyway
            If enabled Then
                ' The fast-reset mismatch check applies only while the link is active.
                If BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.ACTIVE Then
                    'in APM the idu is in 2ed fast reset and somp option do not supported.
                    If m_productID.ForwardsCompatibility = CProductID.eMismatch.eMSMRestrictedCompatibilityRemoteUpgradeRecomended OrElse
                        m_productID.ForwardsCompatibility = CProductID.eMismatch.eMSMRestrictedCompatibilityLocalUpgradeRecomended Then
                        enabled = False
                    End If
                End If
            End If

            'to be on the safe side (is control is not complete\load) check if is not nothing
            If Not tbbtnInstallationMode Is Nothing Then
                tbbtnInstallationMode.Enabled = enabled
                If Not mnuActionsInstallationMode Is Nothing Then
                    ' Index is -1 when the menu item is not attached to a menu; the item is then
                    ' left untouched.
                    If mnuActionsInstallationMode.Index <> -1 Then
                        mnuActionsInstallationMode.Enabled = enabled
                    End If
                End If
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' There is possible problem the CBW modify message.
    ''' If the RFP in not complaint with the CBW we want to change it there.
    ''' If that happened , the alert on the save or save&copy will indicate that the CBW value is not supported,but we actually might want to support the value only on the HSS RFP screen.
    ''' We will state which change require this 
    ''' </summary>
    ''' <returns>the modify message for CBW change</returns>
    ''' <remarks></remarks>
    Private Function ProvideCBWModificationMessageForHSS() As GlobalConsts.eAlertIds
        Dim retVal As GlobalConsts.eAlertIds = GlobalConsts.eAlertIds.CBW_MODIFICATION
        Try

            Dim hssOperState As GlobalConsts.eHSSOperatingStates = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.CurrentOperatingState
            Dim hssExtPulsesDetectionStatus As GlobalConsts.eHSSExtPulsesDetectionStatus = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.ExternalPulsesDetectionStatus

            If hssOperState = GlobalConsts.eHSSOperatingStates.PRI Then
                'The operation mode is not in receiving state
                retVal = GlobalConsts.eAlertIds.RFP_CHANNEL_WIDTH_NOT_COMPILED
            Else

                ' Detection states other than the three listed leave the default CBW_MODIFICATION
                ' in place.
                If hssOperState = GlobalConsts.eHSSOperatingStates.PRISA_SNDONLY OrElse hssOperState = GlobalConsts.eHSSOperatingStates.PRISA_SND_RCV Then
                    'hss is in a receiving mode check what is the detected pulse rfp value 
                    If hssExtPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.AUTOMATED_EXCLUSION OrElse hssExtPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.EXTERNAL_PULSES_DETECTED_CONFIRMATION OrElse hssExtPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.MULTI_PULSES_DETECTED Then
                        'if the cbw value is a valid value , then we can check if the desired cbw is in the rfp table and it it is supported.if it is not we should not enable the operator to make this change
                        Dim desiredCBWValue As Int32
                        If Int32.TryParse(Me.cmbCBWValues.Text, desiredCBWValue) Then
                            If Not IsCBWandRFPComplies(desiredCBWValue) Then
                                retVal = GlobalConsts.eAlertIds.RFP_CHANNEL_WIDTH_NOT_COMPILED_WITH_HSS
                            End If

                        End If
                    End If

                End If

            End If

            Return retVal


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return retVal
        End Try
    End Function

    ''' <param name="p_CBWValue">The value to check if legal in the rfp table determined.</param>
    ''' <returns> True, if the CBW and RFP are complaint.</returns>
    ''' <remarks>This function is relevantfor the case the interface speed is determined automatically based on the first pulse</remarks>
    Private Function IsCBWandRFPComplies(ByVal p_CBWValue As Integer) As Boolean
        Try
            Dim desiredRFP As GlobalConsts.eHSSExtPulseTypes = DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.ExternalPulseType
            Dim IsCompiled As Boolean = True
            ' Only an NVOL entry for this pulse type and channel width counts as non-compliant.
            ' Any exception returns False, which the caller treats as non-compliant.
            If DirectCast(m_ODUReflectionObjRef, CDeviceReflection).HSSState.GetRFPTableValue(desiredRFP, p_CBWValue, Nothing).EDOState = GlobalConsts.eRFPState.NVOL Then
                IsCompiled = False
            End If

            Return IsCompiled


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub UpdateOperStateValue()
        Try
            m_isHSSEnabled = IsHSSEnabled()
            If m_isHSSEnabled Then

                chkHSSEnabled.Checked = True
            Else
                chkHSSEnabled.Checked = False
            End If
            ' Setting Checked to the value it already has raises no CheckedChanged event in
            ' Windows Forms, so the handler is called directly to keep dependent controls in step
            ' either way.
            chkHSSEnabled_CheckedChanged()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region " MIR "


    Private Sub loadMIRSettings()
        Try
            If Not Me.m_productID Is Nothing AndAlso Me.m_productID.MIRSupported Then
                cbxMIR.Visible = True
                ' The three MIR controls are always shown or hidden together.
                udSpecificMIR.Visible = True 'Indirectly depends on also on CBW!
                pnlMIR.Visible = True
                Dim mirCielingValue As Integer = getMIRCieling()
                loadMIRValues(mirCielingValue)
            Else
                cbxMIR.Visible = False
                udSpecificMIR.Visible = False
                pnlMIR.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

    Private Sub loadHRSettings()
        Try
            If Not m_productID Is Nothing AndAlso m_productID.IsHighResolution Then
                'CBR
                m_ctlBRSConfig = New WmuxWizard.ctlBRSConfig
                m_ctlBRSConfig.ForeColor = SystemColors.WindowText
                m_ctlBRSConfig.Dock = DockStyle.Bottom
                m_ctlBRSConfig.Visible = True
                m_ctlBRSConfig.GroupText = GlobalResource.frmCnfgMilRTMsg_FreqParams
                ' The BRS control is added to the tab before InitHRData runs.
                tpAirInterface.Controls.Add(m_ctlBRSConfig)
                InitHRData()
                ' grpFrequency is disposed here, so later code must not use it on high-resolution
                ' units.
                tpAirInterface.Controls.Remove(grpFrequency)
                grpFrequency.Dispose()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' By the link module if the VS access Get method is supported then use the max\ciel value returened from it.
    ''' If the product is NOT ACCESS then it can support 32768 value.
    ''' If the product is ACCESS then it can support 2048 value.
    ''' </summary>
    ''' <returns>The value of the MIR te be the ciel and the highest value to be supported.</returns>
    ''' <remarks>If by any chance the value is below 256 then it can not work.we need to implement something else.</remarks>
    Private Function getMIRCieling() As Integer
        Try
            Dim mirMaxValue As Integer
            ' With VS access the ceiling comes from the device; otherwise it is fixed at 2048 for
            ' access products and 32768 for the rest.
            If Me.m_productID.VSAccessSupported Then
                mirMaxValue = Me.m_ODUReflectionObjRef.MaxMir
            Else
                If Me.m_productID.IsAccessProduct Then
                    mirMaxValue = 2048
                Else
                    mirMaxValue = 32768
                End If
            End If

            Return mirMaxValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' A missing reflection object or any other failure falls back to the 32768 ceiling.
            Return 32768 'in error case assuming other product then now we want to load the ddefault one. 
        End Try

    End Function

    ''' <summary>
    ''' Loads the MIR value as followes:
    ''' Every time the highest value is x/2
    ''' If the x/2 is 32768 then the MIR will have only 1 value (that is the special value NOT LIMITED) beside the manual value.
    ''' Other then that there can be 8 values (+ the NOT LIMITED special value and the MANUAL value.)
    ''' The numeric update down can choose only from the range of minimum to maximum
    ''' </summary>
    ''' <param name="p_MIRCielingValue">The value of the ciel can be either 2048 (for now for ACCESS ) or 32768 for all othe product.
    ''' If the value is lower then 256 the software can not handle this and will not work.</param>
    ''' <remarks>The value of the combo box will be either the last value if entered manually the device value is not in the combo.
    ''' or the closest combo box value to the summery value.if the device MIR value is:
    ''' 0 then NOT LIMITED will be presented. 
    ''' otherwise choose he closest value if exists or the manual value.
    ''' In case the summary value is a manual value then it will be preserved in UpdatedManualValue property of the combo box always.
    ''' The display value of MANUAL will be assigned to the displayvalue property of the combobox. </remarks>
    Private Sub loadMIRValues(ByVal p_MIRCielingValue As Integer)
        Dim minimumMIRValue As Integer
        Dim currentMIRValue As Integer
        Dim selectedIndex As Integer

        Try
            minimumMIRValue = 256
            Dim lstMIRValues As New ArrayList
            lstMIRValues.Add(GlobalConsts.MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            'Fill the MIR list from the ciel to the min+1
            If p_MIRCielingValue > minimumMIRValue Then
                'The values are selected according to the qic rate 2 sevel.
                Dim MIRValue As Integer = p_MIRCielingValue
                ' Halving stops before reaching the minimum, so 256 itself is never listed. A
                ' ceiling of 2048 yields 2048, 1024, 512; a ceiling of 32768 yields 32768 down to
                ' 512, seven values. A ceiling of 256 or less adds no numeric entries, leaving
                ' only NOT LIMITED and MANUAL.
                While MIRValue > minimumMIRValue
                    lstMIRValues.Add(MIRValue)
                    MIRValue = MIRValue \ 2
                End While

            End If

            lstMIRValues.Add(GlobalConsts.MANUAL_STR)
            ''Fill and configure the combobox and numeric up /down control and spacila buttons
            cbxMIR.Items.Clear()
            cbxMIR.Items.AddRange(lstMIRValues.ToArray)
            cbxMIR.SelectedIndex = 0
            ' Manual entry ranges from 64 up to the ceiling in steps of 1, below the smallest
            ' listed value of 512.
            udSpecificMIR.Minimum = 64
            udSpecificMIR.Maximum = p_MIRCielingValue
            udSpecificMIR.Increment = 1

            'Initiate the mir value in the device and the combobox according to the device and idu status.
            'If the manual value is the summary value the whole manual string will be set in the combo boxcontrol and the value will be set in the belonged property.
            If Not Me.m_ODUReflectionObjRef Is Nothing Then
                ' With no reflection object the value stays 0, so the combo shows NOT LIMITED.
                currentMIRValue = Me.m_ODUReflectionObjRef.MaxEthInfoRate
            End If

            If currentMIRValue = 0 Then
                selectedIndex = cbxMIR.Items.IndexOf(GlobalConsts.MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            Else
                ' Items hold boxed integers next to display strings, so only an exact match of the
                ' device value selects a numeric entry; any other nonzero value selects MANUAL.
                If Not cbxMIR.Items.Contains(currentMIRValue) Then
                    selectedIndex = cbxMIR.Items.IndexOf(GlobalConsts.MANUAL_STR)
                Else
                    selectedIndex = cbxMIR.Items.IndexOf(currentMIRValue)
                End If
            End If

            ' IndexOf returns -1 when the entry is absent; fall back to the first entry, which is
            ' NOT LIMITED.
            If selectedIndex < 0 Then selectedIndex = 0

            cbxMIR.SelectedIndex = selectedIndex
            ' Called after the index is set, so it receives the text of the entry just selected.
            cbxMIR.updateInitialValue(cbxMIR.Text)

            updateMIRSpecificValue(currentMIRValue)
            m_MIRValuesLoaded = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

End Class
