Option Compare Text

Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS.Validations
Imports BraveRo.Forms.HSS
Imports WmuxBusinessLogic.HSS
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxWizard

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' enables link lock control by the operator and other changes related for link lock
    ''' </summary>
    ''' <remarks>This method disables the link lock checkbox in case of read only mode.
    ''' </remarks>
    Private Sub EnableLinkLock()
        Try
            'Const variables to prevent hard coded "true" and "false" values in code,
            'else a programmer might pass the wrong value "accidentally"
            Const linkLockEnable As Boolean = True
            Const linkLockDisable As Boolean = False

            ' Without link lock support or a reflection object, the checkbox is left in whatever
            ' state it already had. The same holds when the lock value is neither Locked nor
            ' Unlocked.
            If Not m_productID.LinkLockSupported OrElse (m_ODUReflectionObjRef Is Nothing) Then
                Return
            End If

            'a situation when read only for administrative need
            If Link.BLCLAdapter.ReadOnlyMode Then
                Me.chkLinkLock.Enabled = linkLockDisable
                Return
            End If

            'LL need be enabled
            If m_ODUReflectionObjRef.LinkLock = GlobalConsts.eLinkLock.Locked Then
                ' A locked link keeps the checkbox enabled only in these statuses, so it can be
                ' unlocked. Every other status disables it.
                If Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.Potential_IBI_CONFLICT_ACTIVE _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.IBI_CONFLICT_DETECTED _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.Potential_HSS_CONFLICT _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.ACTIVE _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.NOT_ACTIVE _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.LINK_LOCKED_MISMATCH _
                    OrElse Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.LINK_PASSWORD_MISMATCH Then
                    Me.chkLinkLock.Enabled = linkLockEnable
                Else
                    'Cases when LL should be disabled for any case
                    Me.chkLinkLock.Enabled = linkLockDisable
                End If
            ElseIf m_ODUReflectionObjRef.LinkLock = GlobalConsts.eLinkLock.Unlocked Then
                ' An unlocked link allows locking only in these two statuses.
                If Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.READY_FOR_SYNTHESIZER_SYNCH OrElse
                    Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.NOT_LOCKED_ON Then
                    'Cases when LL should be enabled for any case
                    Me.chkLinkLock.Enabled = linkLockEnable
                Else
                    'Cases when LL should be disabled for any case
                    Me.chkLinkLock.Enabled = linkLockDisable
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the checkbox keeps its previous enabled
            ' state.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitInventoryList()
        Try
            Dim inventory As New ctlInventory(GlobalConsts.m_Info, CType(m_ODUReflectionObjRef, CDeviceReflection), m_productID)
            ' The panel is replaced only when the list initializes. Otherwise the previous
            ' inventory stays shown.
            If inventory.InitSiteInventoryList(Community) Then
                Dim oldCtrls(pnlInventory.Controls.Count - 1) As Control
                pnlInventory.Controls.CopyTo(oldCtrls, 0)
                pnlInventory.Controls.Clear()
                For Each oldCtrl As Control In oldCtrls
                    oldCtrl.Dispose()
                Next
                ' The panel height follows the inventory control so no blank area or clipping
                ' remains.
                pnlInventory.Size = New Size(pnlInventory.Width, inventory.Height)
                inventory.AutoScaleMode = Windows.Forms.AutoScaleMode.Font
                inventory.Dock = DockStyle.Top
                pnlInventory.Controls.Add(inventory)
                Dim tmp As String = m_ODUReflectionObjRef.ODUObj.ODUMacAddress
                setEncryptedMACAddress(tmp)
            Else
                inventory.Dispose()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub RefreshInventoryList()
        Try
            Dim inventory As ctlInventory = Nothing
            ' Only InitInventoryList adds to this panel, and it always clears it first, so item 0
            ' is the inventory control. Anything else fails the DirectCast, and the exception is
            ' logged.
            If pnlInventory.Controls.Count > 0 Then
                inventory = DirectCast(pnlInventory.Controls.Item(0), ctlInventory)
                inventory.Refresh(Community)
                pnlInventory.Height = inventory.Height
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetHRValues() As Boolean
        Try
            Dim retVal As Boolean = True
            ' When either object is Nothing, or nothing changed, the result is True: nothing to
            ' save counts as success.
            If (Not m_ctlBRSConfig Is Nothing) AndAlso (Not m_ODUReflectionObjRef Is Nothing) Then
                If Not m_ctlBRSConfig.IsDirty Then
                    Return (retVal)
                End If

                ' Only dirty fields are copied, so an unchanged bandwidth or frequency is not
                ' resent.
                If (m_ctlBRSConfig.IsCBWDirty) Then
                    m_ODUReflectionObjRef.CurrentChannelBandwidthValue = m_ctlBRSConfig.CBWValue
                End If

                If (m_ctlBRSConfig.IsFrequencyDirty) Then
                    m_ODUReflectionObjRef.CurrentAirFrequency = m_ctlBRSConfig.AirFrequency
                End If

                retVal = m_ODUReflectionObjRef.setObjData()

                ' Initial values are recorded only after the write succeeds, so a failed write
                ' keeps both fields dirty and they are sent again next time.
                If retVal Then
                    m_ctlBRSConfig.UpdateCBWInitialValue()
                    m_ctlBRSConfig.UpdateAirFrequencyInitialValue()
                End If
            End If

            Return (retVal)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return (False)
        End Try
    End Function

    Private Function IsHRValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            ' If this throws, e.g. when m_ctlBRSConfig is Nothing, the exception is logged and the
            ' function falls through to its default result, False.
            Return m_ctlBRSConfig.IsValid()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Gets whether the product supports central frequency.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Private ReadOnly Property CentralFrequencySupported() As Boolean
        Get
            Try
                ' A missing product ID counts as no central frequency support.
                If (m_productID Is Nothing) = False AndAlso m_productID.CentralFrequencySupported Then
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
    ''' Convert the channel bandwidth value currently selected by the user to an index
    ''' </summary>
    ''' <param name="p_CBWvalue">The channels bandwidth value from the combo box</param>
    ''' <returns></returns>
    Private Function GetCBWIndex(ByVal p_CBWvalue As String) As Integer
        ' The returned "index" is the numeric bandwidth value itself, e.g. "20" gives 20. Text
        ' that is not numeric gives 0.
        Dim retVal As Integer = 0
        Try
            If WmuxCommonCS.GlobalMethods.IsNumeric(p_CBWvalue) Then
                retVal = Convert.ToInt32(p_CBWvalue)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>check if CBW value match the center freq value.</summary>
    ''' <param name="p_CBWvalue">CBW value.</param>	
    ''' <param name="p_channelsValue">channels value</param>
    ''' <returns>return true if the CBW value matches the center freq value, else return false.</returns>
    ''' <remarks></remarks>
    Private Function IsInstallFreqAndCBWCompatible(ByVal p_CBWvalue As String, ByVal p_channelsValue As String) As Boolean
        Dim retVal As Boolean = False
        Try
            ' Empty input counts as incompatible. Nothing input throws, the exception is logged
            ' and False is returned.
            If p_CBWvalue.Equals(String.Empty) = False AndAlso p_channelsValue.Equals(String.Empty) = False Then
                retVal = Link.FrequencyManager.IsChannelEnabled(p_channelsValue, GetCBWIndex(p_CBWvalue), m_community)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return (retVal)
    End Function

    ''' <summary>
    ''' The method return if the CBW value match the freq value.
    ''' </summary>
    ''' <returns>True if value match else false.</returns>
    ''' <remarks> Center frequency is a specified frequency that defines the location in the band 
    ''' in which the OD operates, while channel bandwidth defines the BW of the carriers deployed by the OD.
    ''' Additionally, a CBW choice implicitly defines the nominal BW required by the OD. However, not all frequencies in the band
    ''' are available for all CBW options. (Effectively a user has to change the center frequency when changing CBW),
    ''' Since the HR area is shared by multiple units and knowledge of these features is not known to the user
    ''' it is possible for a user input to be applied that results in an error condition. 
    ''' The validation will result in the user being provided with messages and prevented from activating the RT. 
    ''' When installing an RTP a user shall define a channel or an installation frequency according 
    ''' to the defined installation frequency. In addition, the system shall verify that frequency and CBW are
    ''' compatible and shall present to the user relevant error messages when a conflict exists.
    ''' 14/08/11: replaced channel number validation with communicating with OD that there is available bandwidth
    '''+ Handle RT2000 and FCC DFS RT inputs
    ''' </remarks>
    Private Function IsCBWValid() As Boolean
        Dim retVal As Boolean = True
        Dim channelNumber As Integer
        Try
            ' FCC DFS products only require at least one enabled channel for the selected
            ' bandwidth, and the frequency is not checked. Other products check frequency against
            ' bandwidth only when the channel box holds no number, meaning a specific frequency
            ' was typed into udSpecific.
            If m_productID.IsFCCDFSProduct Then
                If ValidateAvailableChannelsNumber(channelNumber) = False Then
                    MessageBox.Show(String.Format(GlobalConsts.NoAvailableChannels, Me.cmbCBWValues.Text), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    retVal = False
                End If
            ElseIf Not WmuxCommonCS.GlobalMethods.IsNumeric(cbxChannel.Text) Then
                If IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, udSpecific.Value.ToString) = False Then
                    ' The message is built before it is shown. If building fails, the dialog shows
                    ' whatever text the field held before.
                    SetIncompatibleInstallFreqAndCBW(cmbCBWValues.Text, udSpecific.Value.ToString)
                    MessageBox.Show(m_incompatibleIstallCBWmessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    retVal = False
                End If
            End If
            Return (retVal)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub SetIncompatibleInstallFreqAndCBW(ByVal p_CBWValue As String, ByVal p_freqValue As String)
        Dim message As String = String.Empty
        Try
            Dim freqValue As String
            ' Values above 1000 are divided by 1000 and shown with three decimals, e.g. 5800
            ' becomes "5.800"; 1000 itself is shown unchanged. If either value fails to parse, the
            ' exception is logged and the field keeps its previous text, so the caller may show an
            ' older message.
            If Double.Parse(p_freqValue) > 1000 Then
                freqValue = String.Format("{0:0.000}", Double.Parse(p_freqValue) / 1000.0)
            Else
                freqValue = p_freqValue
            End If

            Dim CBWvalue As String
            ' The bandwidth is divided the same way without fixed decimals, e.g. 20000 becomes
            ' "20" and 1500 becomes "1.5".
            If Double.Parse(p_CBWValue) > 1000 Then
                CBWvalue = (Convert.ToInt32(p_CBWValue) / 1000.0).ToString()
            Else
                CBWvalue = p_CBWValue
            End If


            message = String.Format(GlobalResource.frmCnfgMilRTMsg_FreqNotAvailable, freqValue, CBWvalue)
            m_incompatibleIstallCBWmessage = message
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>a method for adjust the range tool tip.</summary>	
    Private Sub AdjustRangeTooltip(ByRef l_control As NumericUpDown)
        Try
            If CentralFrequencySupported Then
                Dim firstChannelValue, lastChannelValue As Integer
                ' VB's "/" operator yields a Double, so 5725 / 1000 gives 5.725, not 5. The last
                ' value is read at the enabled channel count minus 1. If no channel is enabled,
                ' the lookup throws, the exception is logged and no tooltip is set.
                firstChannelValue = CType(CType(Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community).Item(0), ListViewItem).Tag, CChannelData).ChannelValue
                lastChannelValue = CType(CType(Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text), m_community).Item((Link.FrequencyManager.Get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text)) - 1)), ListViewItem).Tag, CChannelData).ChannelValue
                Me.Information.SetToolTip(l_control, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(firstChannelValue / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(lastChannelValue / 1000)) & " " & GlobalResource.genTxtGHzUnits)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Gets yield TRUE only at the end of a connection
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks>even if the connection is successful, we don't want the SWAPGRAM to be checked (in Get_Data)</remarks>
    Private Property Resync() As Boolean
        Get
            Return m_Resync
        End Get
        Set(ByVal Value As Boolean)
            ' On FCC DFS products a new value is ignored unless the unit is UNIT_NOT_INITIALIZED.
            ' Other products always take it.
            If Not m_productID.IsFCCDFSProduct OrElse _
            (m_unitOperatingState = GlobalConsts.eUnitOperationStates.UNIT_NOT_INITIALIZED) Then
                m_Resync = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets Operation Mode combo dirty indication.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private ReadOnly Property OpModeIsDirty() As Boolean
        Get
            ' Dirty when either button differs from its recorded initial value.
            Return (Me.rbtnMaster.IsDirty OrElse Me.rbtnSlave.IsDirty)
        End Get
    End Property

    ''' <summary>
    ''' Initialize the FCC role related controls.
    ''' </summary>
    Private Sub InitFCCControls()
        Try
            If m_productID.IsFCCAdminUser Then
                AddOpModeHelper()

                ' During link initialization both buttons are cleared to force an explicit choice,
                ' and the confirmation helper is shown.
                If m_unitOperatingState = GlobalConsts.eUnitOperationStates.LINK_INITIALIZATION Then
                    rbtnMaster.Checked = False
                    rbtnSlave.Checked = False
                    pnlOpModeHelper.Visible = True
                    lblActivateNotification.NotificatinIcon = GlobalConsts.eNotifyIcon.Active ' green icon
                    lblActivateNotification.Text = GlobalResource.frmCnfgMilRTMsg_SiteActivation
                    lblActivateNotification.Visible = True
                ElseIf m_unitOperatingState = GlobalConsts.eUnitOperationStates.MASTER Then
                    rbtnMaster.Checked = True
                    rbtnSlave.Checked = False
                ElseIf m_unitOperatingState = GlobalConsts.eUnitOperationStates.SLAVE Then
                    rbtnMaster.Checked = False
                    rbtnSlave.Checked = True
                ElseIf m_unitOperatingState = GlobalConsts.eUnitOperationStates.UNIT_NOT_INITIALIZED Then
                    rbtnMaster.Enabled = False
                    rbtnSlave.Enabled = False
                    pnlOpModeHelper.Visible = False
                End If

                ' Initial values are taken after Checked is set, so the state set from the unit is
                ' not reported as dirty.
                rbtnMaster.UpdateInitialValue(rbtnMaster.Checked)
                rbtnSlave.UpdateInitialValue(rbtnSlave.Checked)
                pnlOpMode.Visible = True
                m_isFccProductInitialized = True 'To obtain the change of the values. the indication of the first time like the global isFirstTime.

            ElseIf m_productID.IsFCCDFSProduct Then
                pnlOpMode.Visible = False
                If m_unitOperatingState = GlobalConsts.eUnitOperationStates.LINK_INITIALIZATION Then
                    lblActivateNotification.NotificatinIcon = GlobalConsts.eNotifyIcon.Active ' green icon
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

    Private Sub AddOpModeHelper()
        Try

            ' The warning label is docked to fill the helper panel, which is shown only during
            ' link initialization.
            Dim OpModeHelper As New CLabelNotify(True)
            OpModeHelper.NotificatinIcon = GlobalConsts.eNotifyIcon.Warning
            OpModeHelper.TooltipText = GlobalResource.frmCnfgMilRTMsg_ConfirmSetting
            OpModeHelper.Dock = DockStyle.Fill
            pnlOpModeHelper.Controls.Add(OpModeHelper)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <remarks>
    ''' Disable all fcc dfs modifications in case intializing process is not over.
    ''' </remarks>
    Private Function EnableFccDfs() As Boolean
        Try
            If m_productID.IsFCCAdminUser Then
                ' Read-only mode disables the operating mode controls and skips the link status
                ' checks.
                If Link.BLCLAdapter.ReadOnlyMode Then
                    EnableInnerControls(Me.pnlOpMode, False)
                    Exit Function
                End If

                Dim linkStatus As GlobalConsts.eLinkStatus = Link.BasicDataObj.LinkStatus

                Select Case linkStatus

                    ' With no link the mode cannot be changed. When the link is not active it can
                    ' be, and the activation notice is shown.
                    Case GlobalConsts.eLinkStatus.NO_LINK

                        EnableInnerControls(Me.pnlOpMode, False)

                    Case GlobalConsts.eLinkStatus.NOT_ACTIVE

                        EnableInnerControls(Me.pnlOpMode, True)
                        Me.lblActivateNotification.Visible = True

                    Case Else

                        ' For any other status the mode is locked while the link is available.
                        If Link.LinkManager.LinkAvailable Then
                            EnableInnerControls(Me.pnlOpMode, False)
                        Else
                            EnableInnerControls(Me.pnlOpMode, True)
                        End If

                        Me.lblActivateNotification.Visible = False

                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Disable Or enable the inner controls of controls.
    ''' </summary>
    ''' <param name="p_control">The control which contains the controls want to disable.</param>
    ''' <param name="p_enable">Whether to disable or enable.</param>
    Private Sub EnableInnerControls(ByRef p_control As Control, ByVal p_enable As Boolean)
        Dim ctrl As Control
        Try
            If Not p_control.Controls.Count > 0 Then
                Exit Sub
            End If
            For Each ctrl In p_control.Controls
                ' Labels are left as they are, and only direct children of the control are
                ' changed.
                If TypeOf (ctrl) Is System.Windows.Forms.Label Then
                Else
                    ctrl.Enabled = p_enable
                End If

            Next
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub ApplyUserTypeRoles()
        Try
            ' Restricted users cannot change installation mode, channel or specific frequency.
            If m_productID.IsFCCRestrictedUser Then
                tbbtnInstallationMode.Enabled = False
                mnuActionsInstallationMode.Enabled = False
                cbxChannel.Enabled = False
                udSpecific.Enabled = False
            ElseIf m_productID.IsFCCAdminUser AndAlso m_unitOperatingState = GlobalConsts.eUnitOperationStates.UNIT_NOT_INITIALIZED Then
                'In unit not initialized, we don't the ability to set Master/slave. (Can change only when commands in progress).
                rbtnMaster.UpdateInitialValue(False)
                rbtnSlave.UpdateInitialValue(False)
                rbtnMaster.Checked = False
                rbtnSlave.Checked = False
                rbtnMaster.Enabled = False
                rbtnSlave.Enabled = False
                pnlOpModeHelper.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Function ValidateAvailableChannelsNumber(ByRef p_channelsNumber As Integer) As Boolean
        Dim retVal As Boolean = True
        ' The count is 0 unless the channel query succeeds.
        p_channelsNumber = 0
        Try

            p_channelsNumber = Link.FrequencyManager.Get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text))
            ' Zero enabled channels for the selected bandwidth fails validation.
            If p_channelsNumber < 1 Then
                retVal = False
            End If
            Return (retVal)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return retVal
        End Try
    End Function

    ''' <summary>
    ''' Sets the Operating mode in the unit according to the Master\Slave selection
    ''' </summary>
    ''' <returns>True if succeec else False.
    ''' Resets the Desired trunks and the rate.
    ''' </returns>
    Private Function SetOperationMode() As Boolean
        Dim retVal As Boolean = True
        Dim hssChanged As Boolean
        Try

            If OpModeIsDirty Then
                If Me.rbtnMaster.Checked Then
                    m_ODUReflectionObjRef.OperationMode = GlobalConsts.eUnitOperationStates.MASTER
                ElseIf Me.rbtnSlave.Checked Then
                    m_ODUReflectionObjRef.OperationMode = GlobalConsts.eUnitOperationStates.SLAVE
                End If

                ' Changing mode outside link initialization also resets the desired trunks and
                ' rate index to 0 in the same write.
                If m_unitOperatingState <> GlobalConsts.eUnitOperationStates.LINK_INITIALIZATION Then
                    m_ODUReflectionObjRef.DesiredTrunks = 0
                    m_ODUReflectionObjRef.DesiredRateIndex = 0
                End If

                retVal = m_ODUReflectionObjRef.setObjData()

                ' Initial values are updated only after a successful write, so a failed write
                ' leaves the selection dirty for the next attempt.
                If retVal Then
                    Me.rbtnMaster.UpdateInitialValue(Me.rbtnMaster.Checked)
                    Me.rbtnSlave.UpdateInitialValue(Me.rbtnSlave.Checked)
                End If
            ElseIf hssSiteTabItemControl.IsHssSupported AndAlso hssSiteTabItemControl.HSSDirty Then
                hssChanged = False

                ' A slave unit asked for LOCKED_ON, LOSS_OF_LOCK or INITIAL_SWEEP is switched to
                ' master, since ValidateOpModeAndHSSConfiguration rejects slave mode with those
                ' states.
                If m_unitOperatingState = GlobalConsts.eUnitOperationStates.SLAVE Then
                    Select Case hssSiteTabItemControl.GetHSSDesiredValue()
                        Case GlobalConsts.eHSSOperatingStates.LOCKED_ON, GlobalConsts.eHSSOperatingStates.LOSS_OF_LOCK, GlobalConsts.eHSSOperatingStates.INITIAL_SWEEP
                            hssChanged = True
                            m_ODUReflectionObjRef.OperationMode = GlobalConsts.eUnitOperationStates.MASTER
                        Case Else

                    End Select
                End If

                ' The unit is written only when the mode was switched here. Otherwise the result
                ' stays True.
                If hssChanged Then
                    m_ODUReflectionObjRef.DesiredTrunks = 0
                    m_ODUReflectionObjRef.DesiredRateIndex = 0
                    retVal = m_ODUReflectionObjRef.setObjData()
                End If
            End If

            Return (retVal)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Function ValidateOpModeAndHSSConfiguration() As Boolean
        Try
            Dim retVal As Boolean = True
            ' Only slave mode restricts the HSS states. Master accepts any of them.
            If rbtnSlave.Checked Then
                Select Case hssSiteTabItemControl.GetHSSDesiredValue()
                    Case GlobalConsts.eHSSOperatingStates.LOSS_OF_LOCK, GlobalConsts.eHSSOperatingStates.INITIAL_SWEEP, GlobalConsts.eHSSOperatingStates.LOCKED_ON
                        MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_INVALID_OP_MODE_FOR_HSS, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        retVal = False
                    Case Else

                End Select
            End If

            Return (retVal)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub RefreshOpMode()
        Try
            If m_productID.IsFCCAdminUser Then
                ' The flag is False while the buttons are set from the unit state and becomes True
                ' again afterward.
                m_isFccProductInitialized = False
                Select Case m_unitOperatingState
                    Case GlobalConsts.eUnitOperationStates.LINK_INITIALIZATION
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = False
                        pnlOpModeHelper.Visible = True
                    Case GlobalConsts.eUnitOperationStates.UNIT_NOT_INITIALIZED
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = False
                        rbtnMaster.Enabled = False
                        rbtnSlave.Enabled = False
                        pnlOpModeHelper.Visible = False
                    Case GlobalConsts.eUnitOperationStates.MASTER
                        rbtnMaster.Checked = True
                        rbtnSlave.Checked = False
                    Case GlobalConsts.eUnitOperationStates.SLAVE
                        rbtnMaster.Checked = False
                        rbtnSlave.Checked = True
                End Select

                rbtnMaster.UpdateInitialValue(rbtnMaster.Checked)
                rbtnSlave.UpdateInitialValue(rbtnSlave.Checked)
                m_isFccProductInitialized = True 'To obtain the change of the values. the indication of the first time like the global isFirstTime.

            Else
                ' Non-admin users never see the operating mode panel.
                pnlOpMode.Visible = False 'For NON Admin users.
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub BuzzerClicked(ByVal p_state As GlobalConsts.BuzzerMode)
        Try
            ' Wrapped so a failure to set the buzzer is logged instead of escaping the menu
            ' handler.
            SetBuzzerState(p_state)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uncheck all items in the given collection.
    ''' </summary>
    ''' <param name="p_items">The collection to uncheck.</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub UncheckAllItems(ByVal p_items As Menu.MenuItemCollection)
        Dim item As MenuItem
        Try
            ' An empty collection returns early, and nothing is changed.
            If Not p_items.Count > 0 Then
                Exit Sub
            End If

            For Each item In p_items
                item.Checked = False
            Next

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Get the selected item in the given collection.
    ''' </summary>
    ''' <returns>The buzzer state.</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function GetBuzzerCurrentState() As GlobalConsts.BuzzerMode
        Dim item As MenuItem
        Try
            If Not ctxBuzzer Is Nothing Then
                ' The Select Case matches tags ignoring case because the file uses Option Compare
                ' Text, so "auto" and "AUTO" map to Auto as well. The first checked item with a
                ' known tag wins. A checked item whose Tag is Nothing throws on ToString, which is
                ' logged, and -1 is returned.
                For Each item In ctxBuzzer.MenuItems
                    If item.Checked Then
                        Select Case item.Tag.ToString
                            Case "Auto"
                                Return (GlobalConsts.BuzzerMode.Auto)
                            Case "On"
                                Return (GlobalConsts.BuzzerMode.On)
                            Case "Off"
                                Return (GlobalConsts.BuzzerMode.Off)
                        End Select
                    End If
                Next
            End If
            ' -1 is the result when no menu exists or no checked item carries a known tag, so
            ' callers must handle a value outside Auto, On and Off.
            Return CType(-1, GlobalConsts.BuzzerMode)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return CType(-1, GlobalConsts.BuzzerMode)
        End Try
    End Function

End Class
