' Keeps parts of the radio configuration form in step with the unit. It clamps the transmit-power
' spinner to the unit's maximum and shows a notification about it, builds and refreshes the
' inventory panel, and checks and writes the CBW and air-frequency settings. It also drives the
' operation-mode radio buttons and reads the buzzer menu state. Setters copy only dirty values
' into m_ODUReflectionObjRef and commit them with setObjData. Control baselines are reset with
' UpdateInitialValue or the Update...InitialValue calls only when that commit succeeds. Validators
' warn with a MessageBox and return False. Every method logs exceptions through
' ErrorLogger.addToLog instead of rethrowing them. Option Compare Text makes string comparisons
' with = and Select Case ignore case.
Option Compare Text
Imports System.ComponentModel
Imports Microsoft.VisualBasic.CallType
Imports WmuxCommonCS
Imports WmuxMVCInterfaces
Imports WmuxDALCommon
Imports WmuxCommonCS.GlobalConsts
Imports BraveRo.WinForm
Imports BrireNor.WinForm
Imports BrireNor.WinForm.Utils
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic
Imports WmuxCommonCS.Link

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refresh the Max Tx Power Values according to activation status and link availability
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshMaxTXPower()
        Try
            ' A new notification label is built on each call, and it is shown only if one of the
            ' branches below sets its tooltip.
            Dim nfMaxTXPower As New CLabelNotify(True)
            Dim maxTXPower As Double = 0
            Dim currentTXPower As Double = 0
            ' All three antenna-gain flags must be true, otherwise the spinner and panel are left
            ' exactly as they are.
            If Not m_productID.AntennaGainSupported OrElse Not m_productID.AntennaGainActive OrElse Not m_productID.AntennaGainExternal Then
                Return
            End If
            ' If the reflection object is Nothing, both power values stay 0 and the comparisons
            ' below run on those zeros.
            If m_ODUReflectionObjRef IsNot Nothing Then
                maxTXPower = m_ODUReflectionObjRef.MaxTxPowerValues(LinkManager.MinRateIndex)
                currentTXPower = m_ODUReflectionObjRef.TxPowerValue
            End If
            ' The spinner is lowered when the unit's maximum is below either the current power or
            ' the spinner's maximum. For example, with max 20, current 22, spinner Maximum 25 and
            ' Value 22, the tooltip reports 22, Value becomes 20, then Maximum becomes 20.
            If maxTXPower < currentTXPower OrElse maxTXPower < Convert.ToDouble(udTxPower.Maximum) Then
                nfMaxTXPower.TooltipText = GlobalResource.antennaMsgTxPowerDecreasedTooltip & currentTXPower & " dB."
                ' Value is lowered before Maximum. Setting a NumericUpDown Maximum below its Value
                ' clamps Value, and doing it in this order makes the clamp explicit.
                If maxTXPower < Convert.ToDouble(udTxPower.Value) Then
                    udTxPower.Value = CDec(maxTXPower)
                End If
                udTxPower.Maximum = CDec(maxTXPower)
            ElseIf maxTXPower > Convert.ToDouble(udTxPower.Maximum) Then
                nfMaxTXPower.TooltipText = GlobalResource.antennaMsgTxPowerIncreasedTooltip & udTxPower.Maximum & " dB."
                If maxTXPower > Convert.ToDouble(udTxPower.Value) Then
                    ' Maximum must be raised before Value, because a NumericUpDown throws when
                    ' Value is set above its current Maximum.
                    udTxPower.Maximum = CDec(maxTXPower)
                    udTxPower.Value = CDec(Math.Min(maxTXPower, currentTXPower))
                End If
            End If
            ' The panel holds at most one notification. Controls.Clear does not dispose what it
            ' removes, so the old label is disposed explicitly before being replaced or removed.
            If Not nfMaxTXPower.TooltipText.Equals(String.Empty) Then
                nfMaxTXPower.NotificatinIcon = GlobalConsts.eNotifyIcon.MiniInfo
                pnl_MaxTXPowerInfo.Visible = True
                nfMaxTXPower.Dock = DockStyle.Fill
                If pnl_MaxTXPowerInfo.Controls.Count > 0 Then pnl_MaxTXPowerInfo.Controls(0).Dispose()
                pnl_MaxTXPowerInfo.Controls.Clear()
                pnl_MaxTXPowerInfo.Controls.Add(nfMaxTXPower)
            ElseIf pnl_MaxTXPowerInfo.Controls.Count > 0 Then
                pnl_MaxTXPowerInfo.Controls(0).Dispose()
                pnl_MaxTXPowerInfo.Controls.Clear()
                pnl_MaxTXPowerInfo.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Init Inventory list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitInventoryList()
        Try

            ' The new inventory control is filled first. The panel's old contents are replaced
            ' only if InitSiteInventoryList reports success, otherwise the new control is disposed
            ' and the old view stays.
            Dim ctlInventory As New BraveRo.ctlInventory(WmuxCommonCS.GlobalConsts.m_Info, m_ODUReflectionObjRef, m_productID)
            If ctlInventory.InitSiteInventoryList(Community) Then
                ' The children are copied into an array before disposal, because disposing a
                ' control removes it from its parent's collection and would change the collection
                ' during the loop.
                Dim oldCtrls(pnlInventory.Controls.Count - 1) As Control
                pnlInventory.Controls.CopyTo(oldCtrls, 0)
                pnlInventory.Controls.Clear()
                For Each oldCtrl As Control In oldCtrls
                    oldCtrl.Dispose()
                Next
                ' The panel's height is set to the inventory control's height so the control,
                ' docked to the top, fits without extra space.
                pnlInventory.Size = New System.Drawing.Size(pnlInventory.Width, ctlInventory.Height)
                ctlInventory.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
                ctlInventory.Dock = System.Windows.Forms.DockStyle.Top
                pnlInventory.Controls.Add(ctlInventory)
                ' The MAC address is read from m_ODUReflectionObjRef.ODUObj only after a
                ' successful build, and is passed to setEncryptedMACAddress.
                Dim strMacAddress As String = m_ODUReflectionObjRef.ODUObj.ODUMacAddress
                setEncryptedMACAddress(strMacAddress)
            Else
                ctlInventory.Dispose()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes inventory list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshInventoryList()
        Try
            ' This expects the panel's first child to be the ctlInventory added by
            ' InitInventoryList. Any other child makes CType throw, and the exception is logged.
            Dim m_ctlInventory As BraveRo.ctlInventory = Nothing

            If pnlInventory.Controls.Count > 0 Then
                m_ctlInventory = CType(pnlInventory.Controls.Item(0), BraveRo.ctlInventory)
                ' After Refresh the panel's height is synced again, because the refreshed control
                ' may change its own height.
                m_ctlInventory.Refresh(Community)
                pnlInventory.Height = m_ctlInventory.Height
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '*****************************CICADA Controls Validations/set/setinitialvalue
    ''' <summary>
    ''' Sets values that define HR(installation)
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetHRValues() As Boolean
        ' This returns True without writing when either object is missing or nothing is dirty.
        ' Otherwise only the dirty CBW and frequency values are copied before a single setObjData
        ' commit.
        Try
            Dim p_success As Boolean = True
            If m_ctlBRSConfig IsNot Nothing AndAlso m_ODUReflectionObjRef IsNot Nothing Then
                If Not m_ctlBRSConfig.IsDirty Then Return p_success
                If m_ctlBRSConfig.IsCBWDirty Then m_ODUReflectionObjRef.CurrentChannelBandwidthValue = m_ctlBRSConfig.CBWValue
                If m_ctlBRSConfig.IsFrequencyDirty Then m_ODUReflectionObjRef.CurrentAirFrequency = m_ctlBRSConfig.AirFrequency

                p_success = m_ODUReflectionObjRef.setObjData()
                ' The initial values are updated only after a successful commit, so a failed write
                ' leaves them as they were.
                If p_success Then
                    m_ctlBRSConfig.UpdateCBWInitialValue()
                    m_ctlBRSConfig.UpdateAirFrequencyInitialValue()
                End If
            End If
            Return p_success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the HR(installation) configuration
    ''' </summary>
    ''' <param name="p_selectedControl"></param>
    ''' <param name="p_errMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHRValid(ByRef p_selectedControl As Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        Try

            ' The result comes only from m_ctlBRSConfig.IsValid. The ByRef control and message
            ' parameters are never assigned, and on an exception the function returns its default
            ' False.
            Return m_ctlBRSConfig.IsValid

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private ReadOnly Property CentralFrequencySupported() As Boolean
        Get
            Try
                ' This returns False when m_productID is Nothing, instead of throwing.
                If m_productID IsNot Nothing AndAlso _
                    m_productID.CentralFrequencySupported Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' This returns the parsed CBW number itself, not a position in a list. For example, "20" gives
    ''' 20, while non-numeric text or a failed conversion gives 0.
    ''' </summary>
    Private Function GetCBWIndex(ByVal p_CBWvalue As String) As Integer
        Dim v_CBW As Integer = 0
        Try
            If GlobalMethods.IsNumeric(p_CBWvalue) Then
                v_CBW = Convert.ToInt32(p_CBWvalue)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return v_CBW
    End Function

    Private Function IsInstallFreqAndCBWCompatible(ByVal p_CBWvalue As String, ByVal p_channelsValue As String) As Boolean
        Dim isCompatible As Boolean = False
        Try
            ' An empty CBW or channel string counts as incompatible without querying
            ' FrequencyManager. A Nothing argument throws, is logged, and also yields False.
            If Not (p_CBWvalue.Equals(String.Empty)) AndAlso Not (p_channelsValue.Equals(String.Empty)) Then
                isCompatible = FrequencyManager.IsChannelEnabled(p_channelsValue, GetCBWIndex(p_CBWvalue), m_community)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return isCompatible
    End Function

    Private Function IsCBWValid() As Boolean
        Dim success As Boolean = True
        Dim channels As Integer
        Try
            ' Products where IsFCCDFSProduct is true only check that the selected CBW has at least
            ' one enabled channel. Other products check compatibility only when the channel box
            ' text is not numeric, meaning the specific-frequency spinner is in use.
            If m_productID.IsFCCDFSProduct Then
                If Not ValidateAvailableChannelsNumber(channels) Then
                    MessageBox.Show(String.Format(GlobalConsts.NoAvailableChannels, cmbCBWValues.Text), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    success = False
                End If
            ElseIf Not GlobalMethods.IsNumeric(cbxChannel.Text) Then
                If Not IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, udSpecific.Value.ToString()) Then
                    ' This must run before the MessageBox, because it is what fills
                    ' m_incompatibleIstallCBWmessage with the text being shown.
                    SetIncompatibleInstallFreqAndCBW(cmbCBWValues.Text, udSpecific.Value.ToString())
                    MessageBox.Show(m_incompatibleIstallCBWmessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    success = False
                End If
            End If
            Return success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub SetIncompatibleInstallFreqAndCBW(ByVal p_CBWValue As String, ByVal p_freqValue As String)
        Dim errorMessage As String = String.Empty
        Try
            Dim freq As String
            ' Values above 1000 are divided by 1000 before being formatted. For example, a
            ' frequency of "5800" becomes "5.800", and a CBW of "1500" becomes "1.5", while "20"
            ' stays "20".
            If Double.Parse(p_freqValue) > 1000 Then
                freq = String.Format("{0:0.000}", Double.Parse(p_freqValue) / 1000)
            Else
                freq = p_freqValue
            End If

            Dim cbw As String
            If Double.Parse(p_CBWValue) > 1000 Then
                cbw = (Convert.ToInt32(p_CBWValue) / 1000).ToString()
            Else
                cbw = p_CBWValue
            End If

            errorMessage = String.Format(GlobalResource.frmCnfgMilRTMsg_FreqNotAvailable, freq, cbw)

            ' The message is stored in a field rather than returned, so IsCBWValid reads it
            ' afterwards. If parsing throws, the field keeps its previous text.
            m_incompatibleIstallCBWmessage = errorMessage

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub AdjustRangeTooltip(ByRef l_control As Windows.Forms.NumericUpDown)
        Try
            If CentralFrequencySupported Then
                ' The range runs from the first entry of the channel list to the entry at the
                ' enabled-channel count minus one. If no channels are enabled, that index is -1,
                ' the lookup throws, and the tooltip is left unchanged.
                Dim min As Integer = CType(FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community)(0).Tag, CChannelData).ChannelValue
                Dim max As Integer = CType(FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community)(FrequencyManager.Get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text)) - 1).Tag, CChannelData).ChannelValue
                ' Both ends are divided by 1000 and shown to three decimals with the GHz unit
                ' text. For example, 4900 is shown as "4.900".
                Information.SetToolTip(l_control, GlobalResource.frmCnfgMilRTMsg_FreqRange + " " + (String.Format("{0:0.000}", Convert.ToDouble(min / 1000))) + " - " + (String.Format("{0:0.000}", Convert.ToDouble(max / 1000))) + " " + GlobalResource.genTxtGHzUnits)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
   
#Region "FCC Functionality"
    Private Property Resync() As Boolean
        Get
            Return m_Resync
        End Get
        Set(ByVal value As Boolean)
            ' Writes are silently dropped for products where IsFCCDFSProduct is true unless the
            ' unit is in the client state, so reading back may not return the value just set.
            If Not m_productID.IsFCCDFSProduct OrElse m_unitOperatingState = eUnitOperationStates.uosClientUnit Then
                m_Resync = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return true if any dirty property occurs
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property OpModeIsDirty As Boolean
        Get
            ' Either radio button differing from its saved baseline counts as an operation-mode
            ' change. SetOperationMode writes the mode only when this is true.
            Return rbtnMaster.IsDirty OrElse rbtnSlave.IsDirty
        End Get
    End Property

    ''' <summary>
    '''initializing of FCC controls  
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitFCCControls()
        Try
            ' Admin users get editable mode radios. For products where IsFCCDFSProduct is true and
            ' the user is not an admin, the radio panel is hidden and a notification is shown in
            ' the init state. All other products simply hide the panel.
            If m_productID.IsFCCAdminUser Then
                'Init Operation mode helper panel
                AddOpModeHelper()

                ' In the init state neither radio is checked, so the user must make a choice
                ' before a mode is written.
                If m_unitOperatingState = eUnitOperationStates.uosInitState Then

                    rbtnMaster.Checked = False
                    rbtnSlave.Checked = False
                    pnlOpModeHelper.Visible = True
                    'Site Activation Notification message in case link is establishment
                    lblActivateNotification.NotificatinIcon = (eNotifyIcon.MiniInfo)
                    lblActivateNotification.Text = GlobalResource.frmCnfgMilRTMsg_SiteActivation
                    lblActivateNotification.Visible = True
                ElseIf m_unitOperatingState = eUnitOperationStates.uosMasterUnit Then
                    rbtnMaster.Checked = True
                    rbtnSlave.Checked = False
                ElseIf m_unitOperatingState = eUnitOperationStates.uosSlaveUnit Then
                    rbtnMaster.Checked = False
                    rbtnSlave.Checked = True
                ElseIf m_unitOperatingState = eUnitOperationStates.uosClientUnit Then
                    rbtnMaster.Enabled = False
                    rbtnSlave.Enabled = False
                    pnlOpModeHelper.Visible = False
                End If
                ' The baselines are taken from the checked state just set, so OpModeIsDirty is
                ' False right after initialisation.
                rbtnMaster.UpdateInitialValue(rbtnMaster.Checked)
                rbtnSlave.UpdateInitialValue(rbtnSlave.Checked)
                'Show options after init
                pnlOpMode.Visible = True

                m_isFccProductInitialized = True
            ElseIf m_productID.IsFCCDFSProduct Then
                pnlOpMode.Visible = False

                If m_unitOperatingState = eUnitOperationStates.uosInitState Then
                    'Site Activation Notification message in case link is establishment
                    lblActivateNotification.NotificatinIcon = (eNotifyIcon.MiniInfo)
                    lblActivateNotification.Text = GlobalResource.frmCnfgMilRTMsg_InstallerRequired
                    lblActivateNotification.Visible = True
                End If
            Else
                pnlOpMode.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each call adds one more notification label to pnlOpModeHelper without clearing what is
    ''' already there.
    ''' </summary>
    Private Sub AddOpModeHelper()
        Try
            Dim nfSync As New CLabelNotify(True)
            nfSync.NotificatinIcon = (eNotifyIcon.MiniSettings)
            nfSync.TooltipText = GlobalResource.frmCnfgMilRTMsg_ConfirmSetting
            nfSync.Dock = DockStyle.Fill
            pnlOpModeHelper.Controls.Add(nfSync)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enable FCC controls(radio buttons - master radio, slave radio) only if link is down otherwise disable them
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EnableFccDfs() As Boolean
        Try
            If m_productID.IsFCCAdminUser Then
                ' Read-only mode disables the mode controls whatever the link status is. Labels
                ' are left as they are by EnableInnerControls.
                If BLCLAdapter.ReadOnlyMode Then
                    EnableInnerControls(pnlOpMode, False)
                Else
                    Select Case BasicDataObj.LinkStatus
                        Case eLinkStatus.None
                            EnableInnerControls(pnlOpMode, False)
                        ' During establishment the radios are enabled and the activation
                        ' notification is shown. In the remaining statuses they are enabled only
                        ' while LinkManager.LinkAvailable is false.
                        Case eLinkStatus.ESTALISHMENT
                            EnableInnerControls(pnlOpMode, True)
                            lblActivateNotification.Visible = True
                            Exit Select
                        Case Else
                            If LinkManager.LinkAvailable Then
                                EnableInnerControls(pnlOpMode, False)
                            Else
                                EnableInnerControls(pnlOpMode, True)
                            End If
                            lblActivateNotification.Visible = False
                            Exit Select
                    End Select
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Disable or Enable(according to param p_enable) controls except labels
    ''' </summary>
    ''' <param name="p_control"></param>
    ''' <param name="p_enable"></param>
    ''' <remarks></remarks>
    Private Sub EnableInnerControls(ByRef p_control As Windows.Forms.Control, ByVal p_enable As Boolean)
        Try
            ' Only direct children are changed, not controls nested deeper. Labels keep their
            ' current Enabled state.
            If p_control.Controls.Count > 0 Then
                For Each l_ctrl As Windows.Forms.Control In p_control.Controls
                    If Not TypeOf (l_ctrl) Is Windows.Forms.Label Then l_ctrl.Enabled = p_enable
                Next
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Apply FCC user type roles
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplyUserTypeRoles()
        Try
            ' Restricted users lose the installation-mode toolbar button, the menu item and both
            ' channel inputs. Admin users are affected only when the unit is in the client state.
            If m_productID.IsFCCRestrictedUser Then
                tbbtnInstallationMode.Enabled = False
                mnuActionsInstallationMode.Enabled = False

                'disable channel configuration
                cbxChannel.Enabled = False
                udSpecific.Enabled = False

            ElseIf m_productID.IsFCCAdminUser Then
                If m_unitOperatingState = eUnitOperationStates.uosClientUnit Then
                    ' The baselines are reset to False together with Checked, so clearing the
                    ' radios does not make OpModeIsDirty true.
                    rbtnMaster.UpdateInitialValue(False)
                    rbtnSlave.UpdateInitialValue(False)
                    rbtnMaster.Checked = False
                    rbtnSlave.Checked = False
                    rbtnMaster.Enabled = False
                    rbtnSlave.Enabled = False
                    pnlOpModeHelper.Visible = False
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function ValidateAvailableChannelsNumber(ByRef p_channelsNumber As Integer) As Boolean
        Dim success As Boolean = True
        p_channelsNumber = 0
        Try
            ' The count is returned through the ByRef parameter, and fewer than one enabled
            ' channel for the selected CBW means invalid. If an exception occurs, True is returned
            ' and the count may remain 0.
            p_channelsNumber = FrequencyManager.Get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text))
            If p_channelsNumber < 1 Then
                success = False
            End If
            Return success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return success
        End Try
    End Function

    Private Function SetOperationMode() As Boolean

        Try
            Dim success As Boolean = True
            If OpModeIsDirty Then
                ' The codes written are 2 when master is checked and 3 when slave is checked. If
                ' neither is checked, OperationMode is left unchanged.
                If rbtnMaster.Checked Then
                    m_ODUReflectionObjRef.OperationMode = 2
                ElseIf rbtnSlave.Checked Then
                    m_ODUReflectionObjRef.OperationMode = 3
                End If

                ' Outside the init state, the desired trunks and rate index are set to 0 before
                ' the same setObjData commit that writes the mode.
                If m_unitOperatingState <> eUnitOperationStates.uosInitState Then
                    'reset TrunksAndRate, because the unit will shift to working mode Master or Slave
                    m_ODUReflectionObjRef.DesiredTrunks = 0
                    m_ODUReflectionObjRef.DesiredRateIndex = 0
                End If

                success = m_ODUReflectionObjRef.setObjData
                ' The radio baselines are updated only after a successful commit, so a failure
                ' keeps OpModeIsDirty true.
                If success Then
                    'update the controls
                    rbtnMaster.UpdateInitialValue(rbtnMaster.Checked)
                    rbtnSlave.UpdateInitialValue(rbtnSlave.Checked)
                End If
            ElseIf HSSSupported AndAlso HSSDirty Then

                Dim hasConfigChange As Boolean = False

                If m_unitOperatingState = eUnitOperationStates.uosSlaveUnit Then
                    Select Case GetHSSDesiredValue()
                        Case eHSSOperatingStates.Cold, _
                             eHSSOperatingStates.Armed, _
                             eHSSOperatingStates.Hot

                            hasConfigChange = True
                            m_ODUReflectionObjRef.OperationMode = 2

                        Case Else
                    End Select
                End If

                If hasConfigChange Then
                    'reset TrunksAndRate, if the unit is in slave mode when HSS is changed
                    m_ODUReflectionObjRef.DesiredTrunks = 0
                    m_ODUReflectionObjRef.DesiredRateIndex = 0

                    success = m_ODUReflectionObjRef.setObjData

                End If
            End If

            Return success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the operation mode against the HSS configuration
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateOpModeAndHSSConfiguration() As Boolean

        Try
            Dim success As Boolean = True
            ' This rejects a slave selection together with a desired HSS state of Armed, Hot or
            ' Cold. SetOperationMode does not write that pairing, because its HSS path moves a
            ' slave unit to code 2.
            If rbtnSlave.Checked Then
                Select Case GetHSSDesiredValue()
                    Case eHSSOperatingStates.Armed, eHSSOperatingStates.Hot, eHSSOperatingStates.Cold
                        MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_INVALID_OP_MODE_FOR_HSS, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        success = False
                    Case Else
                End Select
            End If

            Return success

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub RefreshOpMode()
        Try
            If m_productID.IsFCCAdminUser Then
                ' The initialised flag is cleared while the radios are changed and set again after
                ' the baselines are updated. Unlike InitFCCControls, this adds no helper label and
                ' changes no notification text.
                m_isFccProductInitialized = False
                Select Case m_unitOperatingState
                    Case eUnitOperationStates.uosInitState
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = False
                        pnlOpModeHelper.Visible = True
                    Case eUnitOperationStates.uosClientUnit
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = False
                        rbtnMaster.Enabled = False
                        rbtnSlave.Enabled = False
                        pnlOpModeHelper.Visible = False
                    Case eUnitOperationStates.uosMasterUnit
                        rbtnMaster.Checked = True
                        rbtnSlave.Checked = False
                    Case eUnitOperationStates.uosSlaveUnit
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = True
                End Select
                rbtnMaster.UpdateInitialValue(rbtnMaster.Checked)
                rbtnSlave.UpdateInitialValue(rbtnSlave.Checked)
                m_isFccProductInitialized = True
            Else
                ' Every non-admin user hides the mode panel, including users of products where
                ' IsFCCDFSProduct is true.
                pnlOpMode.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Buzzer Methods"

    Private Sub BuzzerClicked(ByVal p_state As BuzzerMode)
        Try
            ' The chosen mode is passed straight to SetBuzzerState, and any exception from it is
            ' logged.
            SetBuzzerState(p_state)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    '''<summary>
    ''' Uncheck all items related to context menu
    ''' </summary>
    ''' <param name="p_items">Collection of menu items</param>
    ''' <remarks></remarks>
    Private Sub UncheckAllItems(ByVal p_items As Menu.MenuItemCollection)
        Try
            If p_items.Count > 0 Then
                ' Every item is unchecked, leaving the caller to check the one that is now
                ' selected.
                For Each l_item As MenuItem In p_items
                    l_item.Checked = False
                Next
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function GetBuzzerCurrentState() As BuzzerMode
        Try
            If ctxBuzzer IsNot Nothing Then
                ' The first checked item whose Tag is Auto, On or Off decides the result. Because
                ' of Option Compare Text, a Tag such as "auto" also matches.
                For Each l_menuItem As MenuItem In ctxBuzzer.MenuItems
                    If l_menuItem.Checked Then
                        Select Case (l_menuItem.Tag.ToString())
                            Case "Auto"
                                Return BuzzerMode.bzMode_Auto
                            Case "On"
                                Return BuzzerMode.bzMode_On
                            Case "Off"
                                Return BuzzerMode.bzMode_Off
                            ' Checked items with other tags are skipped. If none matches, or
                            ' ctxBuzzer is Nothing, Undefined is returned, and a Tag of Nothing
                            ' throws and also yields Undefined.
                            Case Else
                        End Select
                    End If
                Next
            End If
            Return BuzzerMode.Undefined
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return BuzzerMode.Undefined
        End Try
    End Function

#End Region
  

End Class
