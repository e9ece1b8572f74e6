Imports WmuxBusinessLogic
Imports BraveRo.AlertsManager
Imports UICommonAlerts = BraveRo.AlertsManager
Imports BraveRo
Imports BraveRo.DialogWindows
Imports BraveRo.FormsManager
Imports BraveRo.LogBlockTracer
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports WmuxCommonCS.ErrorLogger
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports BrireNor.WinForm
Imports WmuxWizard
Imports WmuxMVCControllers.ReadinessManager
Imports BraveRo.DfsVersion25.SpectrumInspector

Partial Public Class frmCnfgMilRT2000
    Inherits Form

#Region " Private Functions "

    ''' <summary>
    ''' FillBuzzerAttr
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillBuzzerAttr()
        Try
            If Not m_productID.BuzzerSupport Then
                ' Without buzzer support, the menu entry and toolbar button are removed rather
                ' than disabled.
                Me.mnuActions.MenuItems.Remove(mnuActionsBuzzer)
                Me.tbOperations.Buttons.Remove(Me.tbbtnBuzzer)
            Else
                ' Clearing both menus first leaves at most one mode checked. An unknown mode
                ' leaves none checked and the button text unchanged.
                UncheckAllItems(mnuActionsBuzzer.MenuItems)
                UncheckAllItems(ctxBuzzer.MenuItems)
                Select Case CType(m_ODUReflectionObjRef.BuzzerAdminState, GlobalConsts.BuzzerMode)
                    Case GlobalConsts.BuzzerMode.Auto
                        ' Auto and On share image 3; Off uses image 4.
                        Me.tbbtnBuzzer.ImageIndex = 3
                        Me.tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerAuto
                        Me.mnuActionsBuzzerAuto.Checked = True
                        CType(Me.mnuBtnBuzzerAuto, MenuItem).Checked = True
                    Case GlobalConsts.BuzzerMode.BuzzerOn
                        Me.tbbtnBuzzer.ImageIndex = 3
                        Me.tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOn
                        Me.mnuActionsBuzzerOn.Checked = True
                        CType(Me.mnuBtnBuzzerOn, MenuItem).Checked = True
                    Case GlobalConsts.BuzzerMode.BuzzerOff
                        Me.tbbtnBuzzer.ImageIndex = 4
                        Me.tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOff
                        Me.mnuActionsBuzzerOff.Checked = True
                        mnuBtnBuzzerOff.Checked = True
                End Select
                ' The On option is removed after the checks are set, so products without combo
                ' support only offer Auto and Off.
                If Not m_productID.ComboProductsSupported Then
                    Me.mnuActionsBuzzer.MenuItems.Remove(Me.mnuActionsBuzzerOn)
                    Me.ctxBuzzer.MenuItems.Remove(CType(Me.mnuBtnBuzzerOn, MenuItem))
                End If
            End If
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' update the Form Text Value
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateFormText()
        Try
            ' An empty location still leaves the trailing " - " in the title.
            Me.Text = GlobalResource.frmCnfgMilRTTitle & " - " & Me.txtSysLocation.Text
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enable/Disable the form depending on the Application Mode
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckReadonlyMode()
        Try
            If BLCLAdapter.ReadOnlyMode Then
                'disable all Wizzards buttons
                hssSiteTabItemControl.HandleInstallModeVisibility(tbbtnInstallationMode, mnuActionsInstallationMode)
                Me.cmdApply.Enabled = False
                Me.tbbtnRestore.Enabled = False
                Me.mnuFileRestore.Enabled = False

                Me.tbbtnBuzzer.Enabled = False
                Me.mnuActionsBuzzer.Enabled = False
                Me.mnuActionsInstallationMode.Enabled = False
                'System
                Me.txtSysContact.Enabled = False
                Me.txtSysName.Enabled = False
                Me.txtSysLocation.Enabled = False
                'tab frequency
                Me.cbxChannel.Enabled = False
                Me.udSpecific.Enabled = False
                Me.cmbCBWValues.Enabled = False
                ctlTxPowerAntenna.ReadOnlyMode = True
                'Tab Site tab General
                Me.txtSSId.Enabled = False
                ' The RFP status control may not exist for every product.
                If Not HSSRFPStatus Is Nothing Then HSSRFPStatus.EnableRFPTable = False
                'Tab Security
                Me.btnChangeCommunity.Enabled = False
                Me.btnChangeLinkPassword.Enabled = False
                Me.chkLinkLock.Enabled = False
                'Tab connectivity
                Me.txtFirstIp.Enabled = False
                Me.txtFirstSubnetMask.Enabled = False
                Me.txtFirstGateway.Enabled = False
                Me.grpTrapDestination.Enabled = False
                Me.m_VLANEnabled.Enabled = False
                Me.m_VLANId.Enabled = False
                Me.m_VLANPriority.Enabled = False
                Me.btnDisableVlan.Enabled = False
                Me.chkTelnetProtocol.Enabled = False
                Me.chkWiSupport.Enabled = False
                'pnlProtocolModel
                Me.pnlProtocolModel.Enabled = False
                'Tab DateTime
                Me.btnClearNTP.Enabled = False
                Me.btnChangeDateTimeClock.Enabled = False
                Me.txtDTNTP.Enabled = False
                Me.udDTOffset.Enabled = False
                'Tab Operational
                Me.optODUModeBridge.Enabled = False
                Me.optODUModeHub.Enabled = False
                Me.txtAging.Enabled = False
                'Tab FEC
                Me.cbxDesiredPort1.Enabled = False
                Me.cbxDesiredPort2.Enabled = False
                Me.cbxDesiredPort3.Enabled = False
                Me.cbxDesiredPortSFP.Enabled = False
                Me.cbxFMPort1.Enabled = False
                Me.cbxFMPort2.Enabled = False
                Me.cbxFMPort3.Enabled = False
                Me.cbxFMPortSFP.Enabled = False
                'Multip.InputRates
                Me.cbxMIR.Enabled = False
                Me.udSpecificMIR.Enabled = False
                'EAI
                Me.cmbEAIInput1Mode.Enabled = False
                Me.cmbEAIInput2Mode.Enabled = False
                Me.cmbEAIInput3Mode.Enabled = False
                Me.cmbEAIInput4Mode.Enabled = False
                Me.txtEAIInput1Text.Enabled = False
                Me.txtEAIInput2Text.Enabled = False
                Me.txtEAIInput3Text.Enabled = False
                Me.txtEAIInput4Text.Enabled = False

                'backtofactory
                Me.btnBackToFactory.Enabled = False
                'IDUDETECTION
                Me.chbIDUDetectionEnabled.Enabled = False
                'HOTSTANDBY
                Me.txtLicenseKey.Enabled = False
                Me.btnActivate.Enabled = False
                Me.ctlHotStanby.Enabled = False
            End If
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Return the state of the buttons according to the unit state
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getInstallModeButtonStatus() As Boolean
        Try
            Dim bRet As Boolean = True
            If BLCLAdapter.ReadOnlyMode Then
                bRet = False
            ElseIf m_unitOperatingState = GlobalConsts.eUnitOperationStates.Installation Then
                bRet = False
            Else
                bRet = True
            End If
            Return bRet
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            ' On error, the buttons default to enabled.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Apply the values to the device
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ApplyValues(ByVal sender As System.Object, ByVal e As System.EventArgs) As Boolean
        Dim bRet As Boolean = True
        Try
            ' parameters check
            If m_productID Is Nothing Then
                Return False
            End If

            Me.pnlLeft.BackColor = SystemColors.Control
            Cursor = Cursors.WaitCursor

            Me.tbbtnRefresh.Enabled = False
            Me.mnuFileRefresh.Enabled = False

            If validateForm() Then
                ' Both flags are cleared before userConfirmedAlerts sets them, so reset and resync
                ' decisions reflect only the changes in this apply.
                m_Reset = False
                m_Resync = False
                ' The whole form is disabled while the alert prompts and the save run. The Finally
                ' block re-enables it on every path.
                Me.Enabled = False
                ' handle alert - prompt the alerts and confirm the apply
                If userConfirmedAlerts() Then
                    ' remove monitor handler
                    removeHandlers()
                    ' stop the monitor from running and blocking the configuration of the parameters
                    LinkManager.StopConfigMonitor(m_community)

                    ' save parameters
                    bRet = bRet And saveODUReflectorData()
                    ' This is captured before SetIPParams and handleLogoff run. Only the
                    ' Administrator community ends the session on an IP change; other communities
                    ' keep the form open after a changed address.
                    Dim resetIpNeeded As Boolean = (txtFirstIp.IsDirty) AndAlso
                                                   (m_community = GlobalConsts.eCommunityType.Administrator)
                    ' And, not AndAlso, is used so that SetIPParams still runs even when
                    ' saveODUReflectorData failed. The result only records the failure.
                    bRet = bRet And SetIPParams()
                    ' This is called whether or not the saves succeeded. When it closes the form,
                    ' the rest of this method still runs: handlers are re-added and the monitor is
                    ' restarted.
                    handleLogoff(resetIpNeeded)
                    ' add monitor handler
                    addHandlers()

                    ' Reset, resync and the progress bar are only attempted when every save above
                    ' succeeded.
                    If bRet Then
                        bRet = bRet And SetInstallationAndSpecialConfiguration()
                    End If

                    ' restart the monitor
                    LinkManager.StartConfigMonitor(m_community)

                    ' checking the apply result to set the apply button in the needed state
                    cmdApply.Enabled = Not bRet
                    ' handle error message
                    If Not bRet Then
                        MessageBox.Show(Me, WmuxFail2Save, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        RefreshValues()
                    Else
                        Return True
                    End If
                End If
            Else
                bRet = False
            End If
            Return bRet
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            Me.pnlLeft.BackColor = SystemColors.Window
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            Me.tbbtnRefresh.Enabled = True
            Me.mnuFileRefresh.Enabled = True
        End Try
    End Function

    ''' <summary>
    ''' Final handling for applying device parameters
    ''' </summary>
    ''' <remarks>
    ''' This last function makes the final decision:
    ''' 1. Should we restart the configuration sequence? if so - when?
    ''' 2. Should we do a resync (=this is a Lineofsight for MMDS) and perform restart
    ''' 3. Display progress bar during processes taking a long time (e.g. protection switch)
    ''' and apply during the progress bar time and return the rad to Operational mode?
    ''' 
    ''' After this line everytihng is sent to the unit.
    ''' This layer is above all others.
    ''' </remarks>
    Private Function SetInstallationAndSpecialConfiguration() As Boolean
        Dim bReturn As Boolean = False
        Try
            ' if the unit requires reset
            If m_Reset Then
                ' This sleep runs on the UI thread and blocks the form for m_WaitingTime.
                Sleep(m_WaitingTime)
                ' Reset the unit
                CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).ResetOdu()
                If Resync Then
                    MoveToInstallationMode()
                    Resync = False
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.Ignore
                    Me.Close()
                End If
            ElseIf Resync Then
                MoveToInstallationMode()
                Resync = False
            ElseIf m_showPB Then
                m_ODUReflectionObjRef.Resynchronize()
                RunProgressBar(GlobalResource.frmCnfgMilRTMsg_ChangingConfiguration, 5)
            ElseIf ctlTxPowerAntenna.IsDirtyTxPower Then
                Sleep(m_WaitingTime)
            End If
            ' This is True even when none of the branches ran, meaning nothing special was needed.
            bReturn = True
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
            bReturn = False
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Prompt the user for the alerts that need his confirmation.
    ''' All the alerts and conditions that requires confirmation.
    ''' For example: reset, resync, macro antenna loss,device reboot...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function userConfirmedAlerts() As Boolean
        Try
            ' do not test parameters modifications if out of sync
            If Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.SSNotRegistered Then
                Resync = False
            Else

                If m_productID.CBWSupported AndAlso Not m_productID.IsHighResolution Then
                    ' Check the channel bandwidth parameter
                    If cmbCBWValues.IsDirty Then
                        Dim availableTxChannels As Integer
                        Dim cbwChangeToFiveMhz As Boolean = False
                        ' AndAlso matters here. availableTxChannels is only compared after
                        ' ValidateAvailableChannelsNumber returned True. The five MHz message
                        ' variant is used only for FCC DFS products with exactly one available Tx
                        ' channel.
                        If (m_productID.IsFCCDFSProduct) AndAlso _
                           (ValidateAvailableChannelsNumber(availableTxChannels)) AndAlso _
                           (availableTxChannels = 1) Then
                            cbwChangeToFiveMhz = True
                        End If

                        Dim cBWModificationMessage As GlobalConsts.eAlertIds = GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                        If (m_productID.HSSP2Supported) AndAlso (hssSiteTabItemControl.HSSActive) Then
                            ' If HSS is change we need a different message
                            cBWModificationMessage = hssSiteTabItemControl.ProvideCbwModificationMessageForHSS(cmbCBWValues.Text)
                        End If

                        If cbwChangeToFiveMhz Then
                            ' Only these three HSS-related messages have five MHz variants. Any
                            ' other message from the HSS control is kept unchanged.
                            Select Case cBWModificationMessage
                                Case GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                                    ' The message for moving to the five MHZ            
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzDirtyMsg
                                Case GlobalConsts.eAlertIds.ChannelBandWidthForHssDirtyMsg
                                    ' The message for moving to the five MHZ after HSS enable        
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzForHssDirtyMsg
                                Case GlobalConsts.eAlertIds.ChannelBandWidthForHssMustNeedSecondChannelDirtyMsg
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzAfterChannel2StopedMsgForHssDirtyMsg
                            End Select
                        End If
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, cBWModificationMessage)
                        Resync = True
                    End If
                    ' Check the channel frequency parameter
                    If (isSpecificInstallationChannelVisible() AndAlso udSpecific.IsDirty) OrElse _
                    cbxChannel.IsDirty Then
                        Resync = True
                    End If
                ElseIf m_productID.IsHighResolution AndAlso (Not m_ctlBRSConfig Is Nothing) Then
                    ' Check the channel bandwidth parameter
                    If m_ctlBRSConfig.IsCBWDirty Then
                        Dim cBWModificationMessage As GlobalConsts.eAlertIds = GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                        If (m_productID.HSSP2Supported) AndAlso (hssSiteTabItemControl.HSSActive) Then
                            ' If HSS is change we need a different message
                            cBWModificationMessage = hssSiteTabItemControl.ProvideCbwModificationMessageForHSS(cmbCBWValues.Text)
                        End If
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, cBWModificationMessage)
                        Resync = True
                    End If
                    ' Check the channel frequency parameter
                    If m_ctlBRSConfig.IsFrequencyDirty Then
                        Resync = True
                    End If
                End If
            End If
            ' Check for antenna type and feederloss
            If ctlTxPowerAntenna.IsDirtyAntennaType OrElse ctlTxPowerAntenna.IsDirtyAntennaConnectionType Then
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ModificatedAntennaTypeHasBeenSelectedDirtyMsg)
                Resync = True
            End If
            ' Check for antenna gain or feederloss change 
            If ctlTxPowerAntenna.IsDirtyAntennaGain OrElse _
               ctlTxPowerAntenna.IsDirtyFeederLoss Then
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ModificatedAntennaGainHasBeenSelectedDirtyMsg)
            End If
            If m_productID.IsFCCDFSProduct Then
                ' Check the unit reset
                If UserType = eUserType.Admin AndAlso OpModeIsDirty AndAlso m_unitOperatingState <> eUnitOperationStates.OperationalMode Then
                    m_Reset = True
                End If
                If (hssSiteTabItemControl.IsHssSupported) AndAlso (hssSiteTabItemControl.HSSDirty) Then
                    Dim changeWillInitRadarStatus As Boolean = False
                    ' An HSS change forces a reset only if the unit is carrying traffic and the
                    ' desired HSS state is Discovery, Probation or Protection.
                    If Me.m_unitOperatingState = GlobalConsts.eUnitOperationStates.Traffic Then
                        Select Case hssSiteTabItemControl.GetHSSDesiredValue
                            Case GlobalConsts.eHSSOperatingStates.Discovery, GlobalConsts.eHSSOperatingStates.Probation, GlobalConsts.eHSSOperatingStates.Protection
                                changeWillInitRadarStatus = True
                        End Select
                    End If
                    If (changeWillInitRadarStatus) Then
                        m_Reset = True
                    End If
                End If
            End If
            ' Check Network Setting change
            If (m_productID.IPConfigureSupported) AndAlso _
               (txtFirstIp.IsDirty OrElse txtFirstGateway.IsDirty OrElse txtFirstSubnetMask.IsDirty) Then
                ' The same network change gives a different alert depending on the community
                ' logged in. This matches the logoff decision in ApplyValues.
                If m_community = GlobalConsts.eCommunityType.Administrator Then
                    AddAlert(eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.AdministratorParametersModifiedDirtyMsg)
                Else
                    AddAlert(eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.NetworkSettingsModifiedDirtyMsg)
                End If
            End If
            ' Only one message
            If hssSiteTabItemControl.IsHssSupported Then
                hssSiteTabItemControl.CheckForHSSAlerts()
            End If
            ' Check if the VLAN parameter need a reset
            If m_productID.VLANSupported Then
                If m_VLANEnabled.IsDirty Then
                    If CType(m_VLANEnabled, CheckBox).Checked Then
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANEnableDirtyMsg)
                    Else
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANDisableDirtyMsg)
                    End If
                ElseIf m_VLANId.IsDirty AndAlso DirectCast(m_VLANEnabled, CheckBox).Checked AndAlso Not DirectCast(m_VLANId, TextBox).Text.Equals(String.Empty) Then
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANIDDirtyMsg)
                End If
            End If
            ' Check that the Link Lock parameter doesn't need a reset
            If m_productID.LinkLockSupported Then
                If chkLinkLock.IsDirty Then
                    If CType(chkLinkLock, CheckBox).Checked Then
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.LinkLockDirtyMsg)
                    Else
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.LinkUnLockDirtyMsg)
                    End If
                End If
            End If
            ' Any IDU detection change always forces a reset, whichever way it is switched.
            If m_productID.IDUDetectionModeSupported AndAlso chbIDUDetectionEnabled.IsDirty Then
                m_Reset = True
                If CType(chbIDUDetectionEnabled, CheckBox).Checked Then
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.EnableIDUDetectionDirtyMsg)
                Else
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.DisableIDUDetectionDirtyMsg)
                End If
            End If
            ' Check the Mode a reset is needed
            If optODUModeHub.IsDirty OrElse _
               optODUModeBridge.IsDirty Then
                m_Reset = True
            End If
            ' Check that paired parameter doesn't need a reset
            If txtSSId.IsDirty Then
                Resync = True
            End If
            ' Only one summary alert is added, in priority order: reset, then resync, then Tx
            ' power alone.
            If m_Reset Then
                'Update Text and tooltip 
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ResetDirtyMsg)
            ElseIf Resync Then
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ResyncDirtyMsg)
            ElseIf ctlTxPowerAntenna.IsDirtyTxPower Then
                'In case of only tx power change there is no reset , but also no resync
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.TxPowerDirtyMsg)
            End If
            If cbxDesiredPort1.IsDirty OrElse _
               cbxDesiredPort2.IsDirty OrElse _
               cbxDesiredPort3.IsDirty OrElse _
               cbxFMPort1.IsDirty OrElse _
               cbxFMPort2.IsDirty OrElse _
               cbxFMPort3.IsDirty Then
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.FecPortOperatingModeDirtyMsg)
            End If
            ' end of alarms
            If PromptAlerts(UICommonAlerts.eSenders.eConfigSiteApply, Me) = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ' An exception here counts as not confirmed, so nothing is applied.
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' End the session if we are in a state that requires the end of the user session.
    ''' We are getting out of manager if the IP address of the unit has been modified
    ''' and all the configuration that has to occur before that logoff.
    ''' </summary>
    ''' <param name="p_Required"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleLogoff(ByVal p_Required As Boolean) As Boolean
        Try
            ' This wait happens whenever the flag is set, even when no logoff follows.
            If m_IP_Params_Changed_Version_No_Reset Then Sleep(m_WaitingTime)
            If p_Required Then
                ' END OF SESSION
                CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).IPParamsObj.DesiredIPAddress = txtFirstIp.Text
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Enabled = False
                Me.Close()
            End If
            Return True
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' cmdApply_Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Moving focus to the button makes the control being edited raise its Leave and validation
        ' events before the values are read.
        CType(sender, Button).Focus()
        ApplyValues(sender, e)
    End Sub

    ''' <summary>
    ''' Adjust the size of items depending on Users screen resolution
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResolutionTreatment()
        Try
            Me.txtEAIInput2Text.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAIInput2.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAI2CurrentStatus.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAIInput1.Height = Me.cmbEAIInput1Mode.Height
            Me.lblEAI1CurrentStatus.Height = Me.cmbEAIInput1Mode.Height
            Me.txtEAIInput1Text.Height = Me.cmbEAIInput1Mode.Height
            Me.lblEAIInput3.Height = Me.cmbEAIInput3Mode.Height
            Me.lblEAI3CurrentStatus.Height = Me.cmbEAIInput3Mode.Height
            Me.txtEAIInput3Text.Height = Me.cmbEAIInput3Mode.Height
            Me.lblEAIInput4.Height = Me.cmbEAIInput4Mode.Height
            Me.lblEAI4CurrentStatus.Height = Me.cmbEAIInput4Mode.Height
            Me.txtEAIInput4Text.Height = Me.cmbEAIInput4Mode.Height

            ' With large screen fonts, these controls are shifted right by 20 percent. For
            ' example, a Left of 100 becomes 120.
            If Not IsScreenFontSmall() Then
                Me.cbxChannel.Left = CInt(Me.cbxChannel.Left * 1.2)
                Me.udSpecific.Left = Me.cbxChannel.Left
                Me.cmbCBWValues.Left = Me.cbxChannel.Left
                Me.lblCBWValue.Left = Me.cbxChannel.Left
                Me.txtSSId.Left = CInt(Me.txtSSId.Left * 1.2)
                Me.pnlConnections.Font = New Font("Microsoft Sans Serif", 6.6F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
            End If

            ' The list height is only set when there is at least one row to measure. An empty list
            ' keeps its designer height.
            If Me.lvwListeners.Items.Count > 0 Then
                Dim rec As New System.Drawing.Rectangle
                rec = Me.lvwListeners.Items(0).Bounds
                ' The height fits about 11.7 rows. For example, a row 17 pixels high gives
                ' CInt(198.9) = 199.
                Me.lvwListeners.Height = CInt(rec.Height * 11.7)
            End If
        Catch excp As Exception
            addToLog(excp.StackTrace, excp.Message)
        End Try
    End Sub

    Private Sub cbxDesiredPortResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxDesiredPort3.Resize, cbxDesiredPort1.Resize, cbxDesiredPort2.Resize
        Try
            ' The port labels follow the height of their combo boxes so the rows stay aligned when
            ' a combo resizes.
            Me.lblPort1.Height = Me.cbxDesiredPort1.Height
            Me.lblOperatingPort1.Height = Me.cbxDesiredPort1.Height
            Me.lblPort2.Height = Me.cbxDesiredPort2.Height
            Me.lblOperatingPort2.Height = Me.cbxDesiredPort2.Height
            Me.lblPort3.Height = Me.cbxDesiredPort3.Height
            Me.lblOperatingPort3.Height = Me.cbxDesiredPort3.Height
        Catch excp As Exception
            addToLog(excp.StackTrace, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' frmCnfgMilRT_Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub frmCnfgMilRT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    ''' <summary>
    ''' Init the form objects
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Init()
        Try
            FillBuzzerAttr()
            ' Fill the values in the ComboBox of Frequency tab.
            FillFreqAttr()
            FillAgingAttr()
            FillDateTimeAttr()
            'Fill controls text/tooltip with server defaults
            FillBackTofactoryData()

            loadCBWValues()

            ' Configure Site Tab component
            hssSiteTabItemControl.OduReflection = m_ODUReflectionObjRef
            hssSiteTabItemControl.ProductId = m_productID
            hssSiteTabItemControl.CommunityType = m_community
            hssSiteTabItemControl.LoadHssSettings()
            UpdateHssPage()
            ' False Radar Mitigation tab
            falseRadarTabItemControl.OduReflection = Me.m_ODUReflectionObjRef
            falseRadarTabItemControl.ProductId = Me.m_productID
            SetFalseRadarMitigationTabVisibility()
            ' Config MIR parameters
            loadMIRSettings()
            ' Display High resolution settings in SU
            loadHRSettings()
            'VLAN existing
            Me.InitVLANParams()
            'Linklock
            Me.InitLinkLock()
            'FEC Settings 
            InitFCCControls()
            'To decide which Inventory to display per product
            InitInventoryList()
            ' Initialize ODU mode of operation
            InitIDUDetectionMode()
            ' Initialize Hotstandby Status Operation (Deativated,Activated,Activating,PairingInProgress)
            InitHotStandby()
            ' Load Tx Power Antenna Type and Gain parameters
            InitAntennaParams()
            ' Set the form as read only or with modification rights
            CheckApplicationState()
            CheckVisibility()

            'Check and apply menu tooltips help
            InitHelpMenu()

            ' This flag is set before handlers are attached and data retrieval starts, so the
            ' first retrieved values are loaded into the form.
            m_needToRefreshData = True
            ' add the call event handler
            addHandlers()

            'Start retrieving data
            StartRetrieveDataProgressBar()

            LoadDTClockParameters()

            Me.tabsSite.SelectedIndex = 0

            ' The config monitor is only started when a link manager exists.
            If LinkManager IsNot Nothing Then
                LinkManager.StartConfigMonitor(m_community)
            End If

            InterruptBLData(GlobalConsts.eBLInterruptTypes.NoActivity)
            ' The IDU VLAN tagging, read at start-up, is read again for the opened dialog (gotIduVlan enables its button).
            InterruptBLData(GlobalConsts.eBLInterruptTypes.GET_VLANTAGGING_CONFIGURATION)

        Catch excep As Exception
            ' An exception stops the remaining initialisation steps. It is only logged.
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' cmdClose_Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' call cancel button management in the RefreshValues function
            m_isCanceled = True
            Me.Close()
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' cbxChannel_Change
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbxChannel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxChannel.SelectedIndexChanged
        Try
            ' Changes raised while the form is still loading are ignored. Only the back colour is
            ' updated.
            If Loaded Then
                Dim isSpecificFrequency As Boolean
                ' A non-numeric entry is the specific frequency option, which shows the up-down
                ' control.
                isSpecificFrequency = Not GlobalMethods.IsNumeric(cbxChannel.Text)
                udSpecific.Visible = isSpecificFrequency
                ' The text is cleared even when the up-down control is hidden, so no old specific
                ' value remains.
                udSpecific.Text = ""
                If isSpecificFrequency Then
                    udSpecific.Focus()
                    Dim tempaDouble As Double = Convert.ToDouble(m_ODUReflectionObjRef.CurrentAirFrequency)
                    ' Values above 1000 are scaled down by 1000. For example, 5800 becomes 5.8.
                    If tempaDouble > 1000.0 Then tempaDouble /= 1000.0
                    udSpecific.Value = CType(tempaDouble, Decimal)
                    udSpecific.Text = GetValidValue(Convert.ToDouble(udSpecific.Value)).ToString()
                End If
            End If
            setChannelUpDownBackColor()
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

#End Region
End Class
