' Loads, checks and writes back the radio's settings for MIR rate, the BRS/high-resolution
' control, VLAN tagging and link lock, and opens the antenna gain dialog. Values are read from
' m_ODUReflectionObjRef into controls, and each control records what it loaded as its initial
' value, so its IsDirty flag reports only user edits. The validity functions return the offending
' control and a message for the error provider. The BRS, VLAN and link lock setters copy only
' dirty values back and commit them with setObjData. After a successful commit they refresh the
' initial values, so the same edit is not written again. Feature flags on m_productID decide
' whether each area is set up, hidden or removed.
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxCommonCS

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region "Page members"
#End Region

#Region "MIR - Private methods"
    ''' <summary>
    ''' Clamps the incoming rate into the spin box's Minimum..Maximum range before assigning it,
    ''' because assigning a NumericUpDown Value outside that range throws. The clamped value, not
    ''' the raw argument, becomes m_MIROriginalValue, which is the baseline IsMIRDirty compares
    ''' against.
    ''' </summary>
    Private Sub updateMIRSpecificValue(ByVal p_MIRValue As Integer)
        Try

            If p_MIRValue < udSpecificMIR.Minimum Then
                udSpecificMIR.Value = udSpecificMIR.Minimum
            ElseIf p_MIRValue > udSpecificMIR.Maximum Then
                udSpecificMIR.Value = udSpecificMIR.Maximum
            Else
                udSpecificMIR.Value = p_MIRValue
            End If

            m_MIROriginalValue = udSpecificMIR.Value

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True whenever the combo is not in manual mode. In manual mode the spin text must be
    ''' numeric, convert to Int32 and lie inside the spin range. A failed conversion or an
    ''' out-of-range value points p_selectedControl at the spin box and sets a bounds message built
    ''' from Minimum and Maximum. Non-numeric text returns False with an empty message and leaves
    ''' p_selectedControl as it was.
    ''' </summary>
    Private Function isMIRValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            Dim rValue As Boolean = False
            Dim specificValue As Integer
            Dim convertFail As Boolean = False

            p_errMessage = ""

            If (Not cbxMIR.Text Is Nothing AndAlso cbxMIR.Text.Equals(MANUAL_STR)) Then
                If (GlobalMethods.IsNumeric(udSpecificMIR.Text)) Then
                    Try
                        ' Passing IsNumeric does not guarantee an Int32 conversion, so a
                        ' conversion failure is handled the same way as an out-of-range value.
                        specificValue = Convert.ToInt32(udSpecificMIR.Text)
                    Catch ex As Exception
                        convertFail = True
                    End Try

                    If Not convertFail Then
                        If ((specificValue < udSpecificMIR.Minimum) OrElse _
                            (specificValue > udSpecificMIR.Maximum)) Then
                            convertFail = True
                        Else
                            rValue = True
                        End If
                    End If
                Else
                    rValue = False
                End If
            Else
                rValue = True
            End If

            If (convertFail = True) Then
                p_selectedControl = udSpecificMIR
                p_errMessage = String.Format(MIR_ERR_MESSAGE_BOUNDS, udSpecificMIR.Minimum.ToString(), udSpecificMIR.Maximum.ToString())
                rValue = False
            End If

            Return rValue

        Catch ex As Exception
            ' Any unexpected error reports the general message against the spin box instead of the
            ' bounds message.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            p_selectedControl = udSpecificMIR
            p_errMessage = MIR_ERR_MESSAGE_GENERAL
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 when m_productID is Nothing, when MIR is unsupported, or when the combo text is
    ''' empty or unrecognised. Manual mode with a numeric spin value returns that value. The
    ''' not-limited entry returns 0, as does manual mode when the spin value is not numeric. A
    ''' numeric combo entry such as "50" returns 50.
    ''' </summary>
    Private Function getMIRDesiredValue() As Integer
        Try
            Dim rValue As Integer = -1

            If (Not m_productID Is Nothing AndAlso m_productID.MIRSupported) Then
                If (cbxMIR.Text.Equals(MANUAL_STR) AndAlso _
                    GlobalMethods.IsNumeric(udSpecificMIR.Value)) Then
                    rValue = Convert.ToInt32(udSpecificMIR.Value)
                ElseIf (Not cbxMIR Is Nothing AndAlso _
                    Not cbxMIR.Text Is Nothing AndAlso _
                    Not cbxMIR.Text.Equals("")) Then
                    If cbxMIR.Text.Equals(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY) Then
                        ' 0 is the same value that UpdateMIRValues maps back to the not-limited
                        ' entry, so reading and writing the selection round-trip.
                        rValue = 0
                    ElseIf cbxMIR.Text.Equals(MANUAL_STR) Then
                        rValue = 0
                    ElseIf (GlobalMethods.IsNumeric(cbxMIR.Text)) Then
                        rValue = Convert.ToInt32(cbxMIR.Text)
                    Else
                        rValue = -1
                    End If
                Else
                    rValue = -1
                End If

            End If
            Return rValue
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Does nothing when the message is Nothing or there is no error provider. An empty message
    ''' clears the icon on both MIR controls. A non-empty message goes to the spin box in manual
    ''' mode, and otherwise to the combo only if it is visible, so no error is attached to a hidden
    ''' combo.
    ''' </summary>
    Private Sub setMIRErrorIcon(ByVal p_errMessage As String)
        Try
            If (Not p_errMessage Is Nothing AndAlso _
                Not epCfg Is Nothing) Then
                If (p_errMessage.Equals("")) Then
                    If (Not cbxMIR Is Nothing) Then
                        epCfg.SetError(cbxMIR, p_errMessage)
                    End If

                    If (Not udSpecificMIR Is Nothing) Then
                        epCfg.SetError(udSpecificMIR, p_errMessage)
                    End If
                Else
                    If (Not cbxMIR.Text Is Nothing AndAlso cbxMIR.Text.Equals(MANUAL_STR)) Then
                        epCfg.SetError(udSpecificMIR, p_errMessage)
                    ElseIf (Not cbxMIR Is Nothing AndAlso cbxMIR.Visible) Then
                        epCfg.SetError(cbxMIR, p_errMessage)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads MaxEthInfoRate and chooses the combo entry. 0 selects the not-limited entry, a value
    ''' held among the items selects that item, and any other value selects manual mode with the
    ''' spin box showing the clamped value. If m_ODUReflectionObjRef is Nothing the rate stays 0 and
    ''' the not-limited entry is chosen.
    ''' </summary>
    Private Sub UpdateMIRValues()
        Try
            Dim mirValue As Integer

            If Not m_ODUReflectionObjRef Is Nothing Then
                mirValue = m_ODUReflectionObjRef.MaxEthInfoRate
            End If

            Dim mirIndex As Integer
            If (mirValue = 0) Then
                mirIndex = Me.cbxMIR.Items.IndexOf(MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY)
            Else
                ' Items.Contains compares using Equals on the boxed Integer, so only items stored
                ' as Integer with the same value match; a string item with the same digits does
                ' not.
                If (Me.cbxMIR.Items.Contains(mirValue)) Then
                    mirIndex = Me.cbxMIR.Items.IndexOf(mirValue)
                Else
                    mirIndex = Me.cbxMIR.Items.IndexOf(MANUAL_STR)
                End If
            End If

            ' IndexOf returns -1 when the entry is absent; falling back to the first item keeps
            ' SelectedIndex in range.
            If mirIndex < 0 Then
                mirIndex = 0
            End If

            Me.cbxMIR.SelectedIndex = mirIndex
            ' Recording the selected text as the initial value right after selecting it keeps
            ' cbxMIR.IsDirty False until the user changes the choice.
            cbxMIR.updateInitialValue(cbxMIR.Text)
            updateMIRSpecificValue(mirValue)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reports False until m_MIRValuesLoaded is set, so loading values cannot mark the form dirty.
    ''' After that, a changed combo selection or a spin value that differs from m_MIROriginalValue
    ''' counts as a change. When the spin text is not numeric, only the combo is considered.
    ''' </summary>
    Private ReadOnly Property IsMIRDirty() As Boolean
        Get
            Dim mirChanged As Boolean = False

            If (m_MIRValuesLoaded) Then
                mirChanged = cbxMIR.IsDirty

                If (Not udSpecificMIR.Text Is Nothing AndAlso _
                    GlobalMethods.IsNumeric(udSpecificMIR.Text)) Then

                    mirChanged = mirChanged Or (m_MIROriginalValue <> Convert.ToDecimal(udSpecificMIR.Text))
                End If
            End If

            Return mirChanged
        End Get
    End Property

#Region "MIR - Private events"
    ''' <summary>
    ''' The spin box is shown only while the combo reads manual, so choosing a fixed rate or
    ''' not-limited hides it.
    ''' </summary>
    Private Sub cbxMIR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMIR.SelectedIndexChanged
        Try
            Dim setSpecificUdVisible As Boolean = False

            If (Not cbxMIR Is Nothing AndAlso _
                Not cbxMIR.Text Is Nothing AndAlso _
                cbxMIR.Text.Equals(MANUAL_STR)) Then

                setSpecificUdVisible = True
            Else
                setSpecificUdVisible = False
            End If

            udSpecificMIR.Visible = setSpecificUdVisible
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Text above Maximum is rewritten to Maximum, and non-numeric text is rewritten to Minimum.
    ''' Numeric text below Minimum is left in place for isMIRValid to reject. Rewriting Text raises
    ''' this event again, but the new text is then in range, so the handler does not loop.
    ''' </summary>
    Private Sub udSpecificMIR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSpecificMIR.TextChanged
        Try

            If (Not udSpecificMIR Is Nothing AndAlso _
                Not udSpecificMIR.Text Is Nothing AndAlso _
                GlobalMethods.IsNumeric(udSpecificMIR.Text)) Then

                Dim udValue As Decimal = Convert.ToDecimal(udSpecificMIR.Text)
                If udValue > udSpecificMIR.Maximum Then
                    udValue = udSpecificMIR.Maximum

                    udSpecificMIR.Text = udValue.ToString()
                End If

            ElseIf (Not udSpecificMIR Is Nothing AndAlso _
                    Not udSpecificMIR.Text Is Nothing) Then
                udSpecificMIR.Text = udSpecificMIR.Minimum.ToString()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
#End Region

#Region "LinkBudget BRD - private events"
    ''' <summary>
    ''' Ignored until the form is Loaded, so initialising the BRS control neither clears errors nor
    ''' enables Apply. After loading, stale error icons are cleared and Apply is enabled only while
    ''' something on the form is dirty.
    ''' </summary>
    Private Sub m_ctlBRSConfig_Changed()
        Try
            If Loaded Then
                CleanErrors()
                cmdApply.Enabled = IsDirty()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "LinkBudget BRD - Private functions"
    Private Function isBRSValid(ByRef p_selectedControl As Control, _
                                ByRef p_errMessage As String) As Boolean
        Try
            ' Validity comes entirely from the BRS control; p_selectedControl and p_errMessage are
            ' not assigned here.
            Return m_ctlBRSConfig.IsBRSValid
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Function InitHRData() As Boolean
        Try
            ' BRS support is checked first, so a product with both flags gets the full BRS
            ' initialisation. A high-resolution product without BRS hides the BRS controls and
            ' initialises only the remaining data. A product with neither flag leaves the control
            ' untouched. Both calls pass Nothing as the second argument and the local site.
            If Not m_ctlBRSConfig Is Nothing Then
                If m_productID.BRSSupported Then
                    m_ctlBRSConfig.InitBRSData(m_ODUReflectionObjRef, _
                                            Nothing, _
                                            eSites.Local)
                ElseIf m_productID.IsHighResolution Then
                    m_ctlBRSConfig.HideBrsControls()
                    m_ctlBRSConfig.InitData(m_ODUReflectionObjRef, _
                                            Nothing, _
                                            eSites.Local)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True without writing when nothing is dirty or when either object is Nothing. Only
    ''' the dirty fields (bandwidth, band plan, frequency) are copied to m_ODUReflectionObjRef, and
    ''' then a single setObjData call commits them together.
    ''' </summary>
    Private Function SetBRSValues() As Boolean
        Try
            Dim rValue As Boolean = True

            If Not m_ctlBRSConfig Is Nothing AndAlso _
                Not m_ODUReflectionObjRef Is Nothing Then

                If Not m_ctlBRSConfig.IsBRSDirty Then
                    Return rValue
                End If

                If (m_ctlBRSConfig.IsCBWDirty()) Then
                    m_ODUReflectionObjRef.CurrentChannelBandwidthValue = _
                        m_ctlBRSConfig.CBWValue
                End If
                If (m_ctlBRSConfig.IsBandPlanDirty()) Then
                    m_ODUReflectionObjRef.AirBandPlan = _
                        m_ctlBRSConfig.BandPlan
                End If
                If (m_ctlBRSConfig.IsFrequencyDirty()) Then
                    m_ODUReflectionObjRef.CurrentAirFrequency = _
                        m_ctlBRSConfig.AirFrequency
                End If

                rValue = m_ODUReflectionObjRef.setObjData()

                ' Baselines are refreshed only on success. After a failure the fields stay dirty,
                ' so a later Apply retries the same values.
                If rValue Then
                    m_ctlBRSConfig.UpdateCBWInitialValue()
                    m_ctlBRSConfig.UpdateBandPlanInitialValue()
                    m_ctlBRSConfig.UpdateAirFrequencyInitialValue()
                End If
            End If

            Return rValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Read-only mode disables the BRS control. Otherwise an activated link enables it and shows
    ''' the locked notification. For any other link status, the control is disabled while
    ''' LinkManager reports a link available and enabled when none is; the notification is hidden in
    ''' both cases.
    ''' </summary>
    Private Function EnableHR() As Boolean
        Try
            If m_productID.IsHighResolution AndAlso Not m_ctlBRSConfig Is Nothing Then
                If BLCLAdapter.ReadOnlyMode Then
                    m_ctlBRSConfig.Enabled = False
                    m_ctlBRSConfig.NotificationLabelVisible = False
                Else
                    Select Case BasicDataObj.LinkStatus
                        Case eLinkStatus.Activate
                            m_ctlBRSConfig.Enabled = True
                            m_ctlBRSConfig.NotificationLabelVisible = True
                            m_ctlBRSConfig.NotificationLabelText = GlobalResource.ctlBRSConfigMsg_ActivateNotification
                            m_ctlBRSConfig.NotificationIcon = eNotifyIcon.BRSLocked
                        Case Else
                            If LinkManager.LinkAvailable Then
                                m_ctlBRSConfig.Enabled = False
                                m_ctlBRSConfig.NotificationLabelVisible = False
                            Else
                                m_ctlBRSConfig.Enabled = True
                                m_ctlBRSConfig.NotificationLabelVisible = False
                            End If
                    End Select
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Function
#End Region

#Region "VLAN configuration - private functions"

    Private Sub InitVLANParams()
        Try
            ' Products without VLAN support, or a missing m_ODUReflectionObjRef, cause the VLAN
            ' tab to be removed from the tab control. Tooltips with the 1-4094 ID range and the
            ' 0-7 priority range are set only while m_VLANInitiated is still False, which is on
            ' the first call.
            If m_productID.VLANSupported AndAlso Not m_ODUReflectionObjRef Is Nothing Then
                If Not (Me.m_VLANInitiated) Then

                    Me.Information.SetToolTip(m_VLANId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange & " " & 1 & "-" & 4094)
                    Me.Information.SetToolTip(m_VLANPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange & " " & 0 & "-" & 7)
                End If
                ' Clearing the flag before Checked is set makes m_VLANEnabled_CheckedChanged skip
                ' its work while values load; the flag is set True again at the end.
                m_VLANInitiated = False

                ' VLAN counts as enabled when the stored ID is non-zero. Convert.ToBoolean gives
                ' False for 0 and True for any other number, so ID 0 means disabled.
                m_VLANEnabled.Checked = Convert.ToBoolean(m_ODUReflectionObjRef.VLANIdValue)
                m_VLANEnabled.UpdateInitialValue(m_VLANEnabled.Checked)

                ' In read-only mode the Enabled state of the ID and priority fields is left as it
                ' is.
                If Not BLCLAdapter.ReadOnlyMode Then
                    m_VLANId.Enabled = m_VLANEnabled.Checked
                    m_VLANPriority.Enabled = m_VLANEnabled.Checked
                End If

                If m_VLANEnabled.Checked Then

                    m_VLANId.Text = m_ODUReflectionObjRef.VLANIdValue.ToString
                    m_VLANPriority.Text = m_ODUReflectionObjRef.VLANPriorityValue.ToString
                    Me.m_vlanIdCurrent = m_ODUReflectionObjRef.VLANIdValue
                Else
                    m_VLANId.Text = String.Empty
                    m_VLANPriority.Text = String.Empty
                    Me.m_vlanIdCurrent = 0
                End If

                ' Storing the loaded texts as initial values makes both fields clean. The error
                ' icons are cleared so that an earlier validation error does not survive a reload.
                m_VLANId.UpdateInitialValue(m_VLANId.Text)
                m_VLANPriority.UpdateInitialValue(m_VLANPriority.Text)

                Me.epCfg.SetError(m_VLANId, "")
                Me.epCfg.SetError(m_VLANPriority, "")

                Me.m_VLANInitiated = True
            Else
                Me.TabControlManagement.Controls.Remove(Me.tpVLAN)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' validation of VLAN parameters
    ''' </summary>
    Private Function isVLANValid(ByRef p_selectedControl As Control, _
                                ByRef p_errMessage As String) As Boolean
        ' Checks run only while VLAN is enabled. The ID must be 1 to 4094, so "0" and "4095" fail
        ' and "100" passes; the priority must be 0 to 7. Text that Convert.ToInt32 cannot parse
        ' throws, and the catch returns False with an empty message and no selected control.
        Try
            p_errMessage = ""
            If Me.m_VLANEnabled.Checked Then

                If m_VLANId.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANId.Text) < 1 OrElse Convert.ToInt32(m_VLANId.Text) > 4094 Then
                    p_selectedControl = m_VLANId
                    p_errMessage = VlanIdIsInvalid
                    Return False
                End If

                If m_VLANPriority.Text.Equals(String.Empty) OrElse Convert.ToInt32(m_VLANPriority.Text) < 0 OrElse Convert.ToInt32(m_VLANPriority.Text) > 7 Then
                    p_selectedControl = m_VLANPriority
                    p_errMessage = VlanPriorityIsInvalid
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            Return False
        End Try
    End Function

    Private Function SetVLANValues() As Boolean
        Try
            Dim rValue As Boolean = True

            ' Without m_ODUReflectionObjRef nothing can be written, so the method reports failure.
            If (Me.m_ODUReflectionObjRef Is Nothing) Then
                Return False
            End If

            ' When the enable flag changes, ID and priority are written together in one call.
            ' Otherwise ID and priority are each written by their own setObjData call, and rValue
            ' is False if either write failed.
            If m_VLANEnabled.IsDirty Then
                ' Disabling writes 0 for both ID and priority and empties both text boxes. After a
                ' successful commit, the stored baselines are empty strings and m_vlanIdCurrent
                ' becomes 0, which matches the zero-means-disabled reading in InitVLANParams.
                If Me.m_VLANEnabled.Checked Then
                    Me.m_ODUReflectionObjRef.VLANIdValue = Convert.ToInt32(Me.m_VLANId.Text)
                    Me.m_ODUReflectionObjRef.VLANPriorityValue = Convert.ToInt32(Me.m_VLANPriority.Text)
                Else
                    Me.m_ODUReflectionObjRef.VLANIdValue = 0
                    Me.m_ODUReflectionObjRef.VLANPriorityValue = 0
                    Me.m_VLANId.Text = String.Empty
                    Me.m_VLANPriority.Text = String.Empty
                End If
                rValue = Me.m_ODUReflectionObjRef.setObjData()

                'In case of success update the initial value for later comparisons
                If rValue Then
                    Me.m_VLANId.UpdateInitialValue(Me.m_VLANId.Text)
                    Me.m_VLANPriority.UpdateInitialValue(Me.m_VLANPriority.Text)
                    Me.m_VLANEnabled.UpdateInitialValue(Me.m_VLANEnabled.Checked)
                    Me.UpdateVLANIdCurrentMember()
                End If
            Else
                ' ID and priority edits are written only while VLAN is enabled. A failed ID write
                ' does not stop the priority write, but rValue stays False either way.
                If m_VLANId.IsDirty AndAlso Me.m_VLANEnabled.Checked Then
                    Me.m_ODUReflectionObjRef.VLANIdValue = Convert.ToInt32(Me.m_VLANId.Text)
                    rValue = Me.m_ODUReflectionObjRef.setObjData()
                    'In case of success update the initial value for later comparisons
                    If rValue Then
                        Me.m_VLANId.UpdateInitialValue(Me.m_VLANId.Text)
                        Me.UpdateVLANIdCurrentMember()
                    End If
                End If
                If m_VLANPriority.IsDirty AndAlso Me.m_VLANEnabled.Checked Then
                    Me.m_ODUReflectionObjRef.VLANPriorityValue = Convert.ToInt32(Me.m_VLANPriority.Text)
                    'In case of success update the initial value for later comparisons
                    If Me.m_ODUReflectionObjRef.setObjData() Then
                        Me.m_VLANPriority.UpdateInitialValue(Me.m_VLANPriority.Text)
                    Else
                        rValue = False
                    End If
                End If
            End If

            Return rValue
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Acts only after InitVLANParams has finished, so loading values does not toggle the fields. A
    ''' toggle clears both error icons, because errors shown on fields that were just enabled or
    ''' disabled no longer apply.
    ''' </summary>
    Private Sub m_VLANEnabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_VLANEnabled.CheckedChanged
        Try
            If (Me.m_VLANInitiated = True) Then
                Me.m_VLANId.Enabled = Me.m_VLANEnabled.Checked
                Me.m_VLANPriority.Enabled = Me.m_VLANEnabled.Checked

                Me.epCfg.SetError(Me.m_VLANId, "")
                Me.epCfg.SetError(Me.m_VLANPriority, "")
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the ID text into m_vlanIdCurrent, using 0 for empty text, which is the same value
    ''' used when VLAN is disabled.
    ''' </summary>
    Private Sub UpdateVLANIdCurrentMember()
        If (String.IsNullOrEmpty(Me.m_VLANId.Text)) Then
            Me.m_vlanIdCurrent = 0
        Else
            Me.m_vlanIdCurrent = Convert.ToInt32(Me.m_VLANId.Text)
        End If
    End Sub
#End Region

#Region "LinkLock config - private functions"
    ''' <summary>
    ''' LinkLockOn checks the box and any other stored value unchecks it; the resulting state
    ''' becomes the baseline. Products without link lock support, or a missing
    ''' m_ODUReflectionObjRef, hide the link lock panel.
    ''' </summary>
    Private Sub InitLinkLock()
        Try
            If m_productID.LinkLockSupported AndAlso Not m_ODUReflectionObjRef Is Nothing Then

                If m_ODUReflectionObjRef.LinkLock = eLinkLock.LinkLockOn Then
                    Me.chkLinkLock.Checked = True
                Else
                    chkLinkLock.Checked = False
                End If
                chkLinkLock.UpdateInitialValue(chkLinkLock.Checked)

            Else
                Me.pnlLinkLockSite.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes only when the checkbox is dirty and returns True when nothing needed writing. On a
    ''' successful commit the baseline is updated and the checkbox is disabled. On failure an error
    ''' box is shown and False is returned with the baseline unchanged, so the change stays pending.
    ''' </summary>
    Private Function SetLinkLockValue() As Boolean
        Try
            Dim rValue As Boolean = True

            If Not m_ODUReflectionObjRef Is Nothing Then

                If Me.chkLinkLock.IsDirty Then
                    If Me.chkLinkLock.Checked = True Then
                        m_ODUReflectionObjRef.LinkLock = eLinkLock.LinkLockOn
                    Else
                        m_ODUReflectionObjRef.LinkLock = eLinkLock.LinkLockOff
                    End If

                    rValue = m_ODUReflectionObjRef.setObjData

                    'In case of success update the initial value for later comparisons
                    If rValue Then
                        chkLinkLock.UpdateInitialValue(chkLinkLock.Checked)

                        chkLinkLock.Enabled = False
                    Else
                        MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_SetLinkLockFailed, _
                            GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

            End If

            Return rValue
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Private Sub EnableLinkLock()
        Try
            ' Both flags start True and are never changed, so the result depends only on the
            ' stored lock state and the link status.
            Dim LinkLockUnknownOrOn As Boolean = True
            Dim LinkLockOff As Boolean = True

            If Not m_productID.LinkLockSupported OrElse m_ODUReflectionObjRef Is Nothing Then
                Exit Sub
            End If

            If BLCLAdapter.ReadOnlyMode Then
                Me.chkLinkLock.Enabled = False
                Exit Sub
            End If

            ' With the lock on, the checkbox is enabled for the listed statuses and disabled for
            ' all others. With the lock off, it is enabled only for NotInstalled or
            ' VerIsNotMatched. Any other lock value leaves Enabled as it was.
            If m_ODUReflectionObjRef.LinkLock = eLinkLock.LinkLockOn Then
                Select Case BasicDataObj.LinkStatus
                    Case eLinkStatus.AtpcActive, eLinkStatus.AtpcInactive, eLinkStatus.InstalM, _
                        eLinkStatus.Activate, eLinkStatus.Normal, eLinkStatus.Failure
                        Me.chkLinkLock.Enabled = LinkLockOff
                    Case Else
                        Me.chkLinkLock.Enabled = Not LinkLockOff
                End Select
            ElseIf m_ODUReflectionObjRef.LinkLock = eLinkLock.LinkLockOff Then
                Select Case BasicDataObj.LinkStatus
                    Case eLinkStatus.NotInstalled, eLinkStatus.VerIsNotMatched
                        Me.chkLinkLock.Enabled = LinkLockUnknownOrOn
                    Case Else
                        Me.chkLinkLock.Enabled = Not LinkLockUnknownOrOn
                End Select

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Antenna RSSI"

    ''' <summary>
    ''' Hides the max TX power info panel, then opens the antenna gain dialog, read-only whenever
    ''' BLCLAdapter is in read-only mode. Only a Yes result continues. The form is disabled while
    ''' the modal progress form runs, then re-enabled, and the max TX power is refreshed. The
    ''' Finally block disposes the dialog whether or not an error occurred.
    ''' </summary>
    Private Sub btnAntennaGain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAntennaGain.Click
        Dim form As frmAntennaGain = Nothing
        Try
            Dim isReadOnly As Boolean = False
            If (Me.pnl_MaxTXPowerInfo.Visible) Then
                Me.pnl_MaxTXPowerInfo.Visible = False
            End If
            If BLCLAdapter.ReadOnlyMode Then
                isReadOnly = True
            End If
            form = New frmAntennaGain(m_community, isReadOnly, Me.txtSysLocation.Text)
            Dim dr As System.Windows.Forms.DialogResult = form.ShowDialog(Me)
            If dr = System.Windows.Forms.DialogResult.Yes Then
                Me.Enabled = False
                Dim progressForm As BraveRo.ProgressFrm = New BraveRo.ProgressFrm(WmuxCommonCS.GlobalResource.antennaMsgAntennaParamsPrefix, 2)
                progressForm.ShowDialog(Me)
                progressForm.Dispose()
                Me.Enabled = True
                RefreshMaxTXPower()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If form IsNot Nothing Then
                form.Dispose()
                form = Nothing
            End If
        End Try

    End Sub
#End Region

End Class
