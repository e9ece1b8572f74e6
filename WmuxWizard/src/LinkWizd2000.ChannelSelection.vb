' Drives the DFS channel part of the link wizard: a channel combo whose last entry is not a number
' switches the page to a numeric up-down for typing a specific frequency, and a checkbox turns
' automatic channel selection on or off. The up-down's Tag holds the last accepted value and is
' the rollback point for its validation handlers, while m_userSelectedChannel keeps the last valid
' typed value so that showing the field again restores it. The IsDirty flags on the combo and the
' up-down decide which control supplies the channel, and the code clears one whenever it marks the
' other. reSelectChannel branches on the result of validateDFSChannelsPage and is reached both
' from the Reselect button and from onDFSChannelsNext. On the Next path it can set
' m_wizardValidateArgs.Valid to False to keep the wizard on the page.
Option Explicit On 
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxSnmpMng
Imports WmuxDALIntefaces.IDAL
Imports WmuxDALCommon.DevProcDll
Imports WmuxCommonCS.GlobalMethods
Imports WizardControl

Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    'Global link wizard levels definitions

    'This variable holds the title of the popup messages

#Region "Constants"

#End Region

#Region "new handle functions"

    ''' <summary>
    ''' Show the specific frequency field when a non-numeric entry is selected in the DFS channels combo
    ''' </summary>
    ''' <param name="isDFSComboChanged">True when the combo selection was changed by the user</param>
    Private Sub cbxDFSChannelsIndexChanged(ByVal isDFSComboChanged As Boolean)
        ' isNotIntChannel stays False when the combo text is Nothing or numeric, so in those cases
        ' the specific field is hidden and nothing else below runs.
        Dim isNotIntChannel As Boolean
        Dim v_channel As Double


        Try
            If Not cbxDFSChannels.Text Is Nothing Then

                If Not IsNumeric(cbxDFSChannels.Text) Then
                    isNotIntChannel = True
                Else
                    ' Choosing a numeric channel forgets the value last typed in the specific
                    ' field, so the next time the field appears it starts from the combo's value.
                    m_userSelectedChannel = 0
                End If
            End If

            udDFSSpecific.Visible = isNotIntChannel

            If (isNotIntChannel) Then
                ' The non-numeric entry is not itself a value to send, so the combo loses its
                ' dirty flag; when the user changed the combo, the flag moves to the up-down and
                ' the field gets focus.
                cbxDFSChannels.IsDirty = False
                If isDFSComboChanged Then
                    udDFSSpecific.Focus()
                    udDFSSpecific.IsDirty = True
                End If

                ' Values above 1000 are scaled down by 1000 into the up-down's range, e.g. 5500
                ' becomes 5.5; values of 1000 or less are used as they are.
                v_channel = Convert.ToDouble(cbxDFSChannels.get_VarValue())
                If v_channel > 1000 Then
                    v_channel = (v_channel / 1000)
                End If

                ' An out-of-range value is clamped to the nearest limit and marked dirty even when
                ' isDFSComboChanged is False, because the shown value then differs from the device
                ' value.
                If v_channel > Convert.ToDouble(udDFSSpecific.Maximum) Then
                    udDFSSpecific.Value = udDFSSpecific.Maximum
                    udDFSSpecific.IsDirty = True
                ElseIf v_channel < Convert.ToDouble(udDFSSpecific.Minimum) Then
                    udDFSSpecific.Value = udDFSSpecific.Minimum
                    udDFSSpecific.IsDirty = True
                Else
                    ' Within range, a remembered user value wins over the combo's value, e.g.
                    ' m_userSelectedChannel 5.7 with a combo value of 5.5 shows 5.7.
                    If m_userSelectedChannel <> 0 Then
                        udDFSSpecific.Value = m_userSelectedChannel

                    Else
                        udDFSSpecific.Value = v_channel
                    End If
                End If
                handleSpecificFreqReselection()

            End If

        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When the value is not found in the list, select the last (non-numeric) entry of the ComboBox
    ''' and show the value in the specific frequency field
    ''' </summary>
    ''' <param name="value">The channel value that was not found</param>
    Private Sub cbxDFSChannels_NotFounded(ByVal value As String)
        Dim TempValue As String
        Dim ValuetoChange As Double
        Try
            ' The last item is the candidate for the specific-frequency entry; an empty list gives
            ' "", which IsNumeric rejects, so the specific-field branch still runs with an empty
            ' combo text.
            If cbxDFSChannels.Items.Count > 0 Then
                TempValue = CType(cbxDFSChannels.Items(cbxDFSChannels.Items.Count - 1), String)
            Else
                TempValue = ""
            End If

            ' The field follows the combo's disabled state and is enabled again only when the
            ' combo is enabled and the page is not read-only.
            If cbxDFSChannels.Enabled = False Then
                udDFSSpecific.Enabled = False
            End If
            If Not IsNumeric(TempValue) Then
                cbxDFSChannels.Text = TempValue
                udDFSSpecific.Visible = True
                If cbxDFSChannels.Enabled Then
                    If Not m_readOnlyMode Then
                        udDFSSpecific.Enabled = True
                    End If
                End If

                ' The same 1000 scaling as in cbxDFSChannelsIndexChanged applies, e.g. "5500"
                ' gives 5.5; a non-numeric value throws here and is logged.
                If Convert.ToDouble(value) > 1000 Then
                    ValuetoChange = (Convert.ToDouble(value) / 1000)
                Else
                    ValuetoChange = value
                End If

                ' Out-of-range values are clamped, but unlike the index-change path they are not
                ' marked dirty, because this path loads a value rather than taking a user edit.
                If ValuetoChange > Convert.ToDouble(udDFSSpecific.Maximum) Then
                    udDFSSpecific.Value = udDFSSpecific.Maximum
                ElseIf ValuetoChange < Convert.ToDouble(udDFSSpecific.Minimum) Then
                    udDFSSpecific.Value = udDFSSpecific.Minimum
                Else
                    udDFSSpecific.Value = ValuetoChange
                End If
                ' Tag becomes the accepted value that the Validating and ValueChanged handlers
                ' restore when a later entry fails the range check.
                udDFSSpecific.Tag = udDFSSpecific.Value
            Else
                ' When the last item is numeric there is no specific-frequency entry, so the combo
                ' text is cleared instead.
                cbxDFSChannels.Text = ""
            End If
            ' Both flags are cleared because the shown value came from loading, so it should not
            ' be sent back as a change.
            cbxDFSChannels.IsDirty = False
            udDFSSpecific.IsDirty = False

            handleSpecificFreqReselection()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Validate the DFS numeric up-down values
    ''' </summary>
    Private Sub udDFSSpecific_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim errMessage As String
            errMessage = String.Empty
            ' A value outside Low..High or off the Increment step shows the bad text in the error
            ' provider, restores the last accepted Tag value and clears both dirty flags so
            ' nothing is sent.
            If Not CheckChannelRange(udDFSSpecific.Text, errMessage, Low, High, Increment) Then
                epWizard.SetError(udDFSSpecific, WmuxCommonCS.GlobalResource.LinkWzdMsg_BadValue & " " & udDFSSpecific.Text)
                udDFSSpecific.Text = udDFSSpecific.Tag
                udDFSSpecific.IsDirty = False
                cbxDFSChannels.IsDirty = False
            Else
                ' An accepted value becomes the new rollback point and clears any earlier error.
                udDFSSpecific.Tag = udDFSSpecific.Value
                epWizard.SetError(udDFSSpecific, "")
            End If
            handleSpecificFreqReselection()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validate the DFS numeric up-down values
    ''' </summary>
    Private Sub udDFSSpecific_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'checking this variable to avoid reseting of init values of udDFSSpecific
        'when setting the same value again to the udDFSSpecific;

        Try
            If Not m_isChannelsLoaded Then
                Exit Sub
            End If

            Dim errMessage As String
            errMessage = String.Empty
            ' Unlike Validating, a failed check here clears the error provider and quietly reverts
            ' to Tag instead of showing a message.
            If Not CheckChannelRange(udDFSSpecific.Text, errMessage, Low, High, Increment) Then
                epWizard.SetError(udDFSSpecific, "")
                udDFSSpecific.Text = udDFSSpecific.Tag
            Else
                udDFSSpecific.Tag = udDFSSpecific.Value
                ' Remembered so that cbxDFSChannelsIndexChanged puts this value back when the
                ' specific field is shown again.
                m_userSelectedChannel = Convert.ToDouble(udDFSSpecific.Value)
                epWizard.SetError(udDFSSpecific, "")
            End If
            handleSpecificFreqReselection()

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handle checked changed on SAC
    ''' </summary>
    Private Sub chkAutoChannelSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoChannelSelection.CheckedChanged
        Try

            ' For FCC-restricted users every control inside grpAutoMode is disabled on each
            ' toggle; the Enabled settings made below still apply to the controls they name.
            If WmuxBusinessLogic.Link.LocalProductId.IsFCCRestrictedUser = True Then
                ' Disable the grpAutoMode
                Dim ctrlObj As Control
                For Each ctrlObj In grpAutoMode.Controls
                    ctrlObj.Enabled = False
                Next
            End If

            'Disable or not the available list
            lstAvailableChannels.Enabled = chkAutoChannelSelection.Checked

            'Disable or not the select and clear all command buttons
            btnSelectAll.Enabled = lstAvailableChannels.Enabled
            btnClearAll.Enabled = lstAvailableChannels.Enabled

            'Disable or not the Reselect channel button depending on SAC value and CBW
            If m_pProductID IsNot Nothing AndAlso m_pProductID.CBWSupported Then
                ' With CBW support, a pending bandwidth change (cmbCBWValues dirty) blocks
                ' reselection even when automatic selection is on.
                btnReselectChannel.Enabled = chkAutoChannelSelection.Checked And Not cmbCBWValues.IsDirty
            Else
                btnReselectChannel.Enabled = chkAutoChannelSelection.Checked
            End If

            'Show or not the group auto mode
            grpAutoMode.Visible = chkAutoChannelSelection.Checked

            'Fix position of the progress bar and link label
            'depending on SAC value
            If chkAutoChannelSelection.Checked Then
                ' grpAutoMode is hidden when the box is unchecked, so the progress bar and status
                ' label are moved between the group and pnlChannels to stay visible, each parent
                ' using its own Y constants.
                pbReselectChannel.Parent = grpAutoMode
                pbReselectChannel.Top = PROGRESS_BAR_DOWN_POSITION_Y
                lblLinkStatus.Parent = grpAutoMode
                lblLinkStatus.Top = PROGRESS_BAR_LABEL_DOWN_POSITION_Y

            Else
                pbReselectChannel.Parent = pnlChannels
                pbReselectChannel.Top = PROGRESS_BAR_TOP_POSITION_Y
                lblLinkStatus.Parent = pnlChannels
                lblLinkStatus.Top = PROGRESS_BAR_LABEL_TOP_POSITION_Y
            End If

            'Change the color of the available list.
            If chkAutoChannelSelection.Checked Then
                lstAvailableChannels.BackColor = SystemColors.Window
            Else
                lstAvailableChannels.BackColor = SystemColors.Control
            End If

            'Change GUI according to frequency manager state
            If Not FrequencyManager Is Nothing Then
                ' In single-frequency state only the operation matters, and expansion locks both
                ' channel controls. In re-use and multi-frequency states, automatic selection
                ' locks them on expansion and enables them on installation, and leaves them
                ' unchanged for any other operation. With automatic selection off they are always
                ' enabled. Every branch ends with cbxDFSChannelsIndexChanged(False) to refresh the
                ' specific field without moving focus.
                Select Case FrequencyManager.State
                    'Single frequency operation
                    Case CFrequencyManager.eStates.Single_Frequency_Operation
                        If m_Operation = GlobalConsts.eOperation.eOperaion_Expansion Then
                            udDFSSpecific.Enabled = False
                            cbxDFSChannels.Enabled = False
                        Else
                            udDFSSpecific.Enabled = True
                            cbxDFSChannels.Enabled = True
                        End If
                        cbxDFSChannelsIndexChanged(False)
                        'Frequency re-use operation
                    Case CFrequencyManager.eStates.Frequency_Re_Use_Operation
                        If chkAutoChannelSelection.Checked Then
                            If m_Operation = GlobalConsts.eOperation.eOperaion_Expansion Then
                                udDFSSpecific.Enabled = False
                                cbxDFSChannels.Enabled = False
                            ElseIf m_Operation = GlobalConsts.eOperation.eOperaion_Installation Then
                                udDFSSpecific.Enabled = True
                                cbxDFSChannels.Enabled = True
                            End If
                            cbxDFSChannelsIndexChanged(False)
                        Else
                            cbxDFSChannels.Enabled = True
                            udDFSSpecific.Enabled = True
                            cbxDFSChannelsIndexChanged(False)
                        End If


                        'Multi frequency operation
                    Case CFrequencyManager.eStates.Multi_Requency_Operation
                        If chkAutoChannelSelection.Checked Then
                            If m_Operation = GlobalConsts.eOperation.eOperaion_Expansion Then
                                udDFSSpecific.Enabled = False
                                cbxDFSChannels.Enabled = False
                            ElseIf m_Operation = GlobalConsts.eOperation.eOperaion_Installation Then
                                udDFSSpecific.Enabled = True
                                cbxDFSChannels.Enabled = True
                            End If
                            cbxDFSChannelsIndexChanged(False)
                        Else
                            cbxDFSChannels.Enabled = True
                            udDFSSpecific.Enabled = True
                            cbxDFSChannelsIndexChanged(False)
                        End If
                End Select

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handle Reselect channel button click event
    ''' </summary>
    Private Sub btnReselectChannel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReselectChannel.Click
        Try
            ' False runs the same validation as Next, but branches that only block navigation do
            ' nothing, and resynchronisation happens directly.
            reSelectChannel(False)

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Set the corresponding UpDownSNMP or ComboBoxSNMP to isdirty flag
    ''' </summary>
    Private Sub setChannelDirty()
        ' Marks whichever control now holds the channel, the up-down when the combo shows its
        ' non-numeric entry, so the declined change is still pending on the next attempt.
        Try
            If Not IsNumeric(cbxDFSChannels.Text) Then
                udDFSSpecific.IsDirty = True
            Else
                cbxDFSChannels.IsDirty = True
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One branch runs for each validateDFSChannelsPage result, and any result not listed does
    ''' nothing. With p_onNext True, failing branches set m_wizardValidateArgs.Valid to False when
    ''' the args exist, so the wizard stays on the page. p_Evaluate is passed to reSynchChannel and
    ''' is True unless the user has just confirmed a resync.
    ''' </summary>
    Private Sub reSelectChannel(ByVal p_onNext As Boolean)
        Dim p_iswarningActivated As Boolean
        Dim errMsg As String
        Dim ret As DialogResult
        Dim v_validityErrors As eValidityErrors
        Dim p_Evaluate As Boolean
        Dim p_ischannelSelected As Boolean

        Try
            p_iswarningActivated = False
            v_validityErrors = validateDFSChannelsPage()
            p_Evaluate = True
            Select Case v_validityErrors
                Case eValidityErrors.InstallationcbwNotExistOnBothSides
                    ' Only Next reacts to bandwidth missing on both sides; from the Reselect
                    ' button this case does nothing.
                    If p_onNext Then

                        If Not Me.m_wizardValidateArgs Is Nothing Then
                            Me.m_wizardValidateArgs.Valid = False
                        End If
                        MessageBox.Show(m_incompatibleIstallCBWmessage, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' On expansion the installation frequency panel is shown once, and its
                        ' range tooltip is updated when it appears.
                        If m_Operation = GlobalConsts.eOperation.eOperaion_Expansion Then
                            If Not Me.pnlInstallFreq.Visible Then
                                Me.pnlInstallFreq.Visible = True
                                AdjustRangeTooltip(nudInstallFreq)

                            End If
                        End If
                        Exit Sub
                    End If
                Case eValidityErrors.InvalidCbw
                    ' Same rule as manualValidate: a visible dirty specific field supplies the
                    ' channel, otherwise a dirty combo does and the field's var name is cleared so
                    ' it is not sent.
                    If udDFSSpecific.Visible AndAlso udDFSSpecific.IsDirty Then
                        cbxDFSChannels.IsDirty = False
                        SetUdDFSpecificVarName()
                    ElseIf cbxDFSChannels.IsDirty Then
                        udDFSSpecific.IsDirty = False
                        udDFSSpecific.set_VarName("")

                    End If

                    p_ischannelSelected = setChannelBandwidth()

                    ' Only a failed setChannelBandwidth blocks Next here.
                    If Not m_wizardValidateArgs Is Nothing Then
                        If Not p_ischannelSelected Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If

                    Exit Sub

                Case eValidityErrors.ChannelChanged
                    p_ischannelSelected = isChannelListChanged()
                    'if a channel is selected or the operation is on the install side
                    'the DFS channels are set, then the values are adjusted on both sides
                    If p_onNext Then
                        ' On Next the channel list is written when a channel is selected or on
                        ' installation, and then frequency and bandwidth are aligned on both
                        ' sides; the button resynchronises instead.
                        If p_ischannelSelected OrElse m_Operation = GlobalConsts.eOperation.eOperaion_Installation Then
                            setDFSChannels()
                        End If
                        PerformInstallFreqAdjustment()
                        AdjustCbwValuesOnBothSites()
                    Else
                        reSynchChannel(p_Evaluate, p_ischannelSelected)
                    End If
                    Exit Sub

                Case eValidityErrors.ChannelListChanged
                    p_ischannelSelected = isChannelListChanged()
                    If p_onNext Then


                        If m_Operation = GlobalConsts.eOperation.eOperaion_Installation Then
                            ' The prompt differs for installation and configuration; Yes
                            ' resynchronises without re-evaluating, and No on Next blocks the page
                            ' and marks the channel dirty again so the edit is kept.
                            ret = MessageBox.Show(GlobalConsts.WmuxInstallResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                        Else
                            ret = MessageBox.Show(GlobalConsts.WmuxConfigResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                        End If
                        If ret = Windows.Forms.DialogResult.Yes Then
                            AdjustCbwValuesOnBothSites()
                            p_Evaluate = False
                            reSynchChannel(p_Evaluate, p_ischannelSelected)
                        Else
                            If Me.m_wizardValidateArgs IsNot Nothing Then
                                m_wizardValidateArgs.Valid = False
                                setChannelDirty()

                            End If
                        End If
                    Else
                        reSynchChannel(p_Evaluate, p_ischannelSelected)

                    End If
                    Exit Sub
                Case eValidityErrors.OperatingChannelNotChecked
                    If p_onNext Then
                        If Me.m_wizardValidateArgs IsNot Nothing Then
                            m_wizardValidateArgs.Valid = False

                        End If
                    End If

                    ' This warning is shown on both paths; only Next is also blocked.
                    MessageBox.Show(GlobalConsts.WmuxInstallChannelUnchecked, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case eValidityErrors.OperatingChecked
                    If p_onNext Then

                        MessageBox.Show(GlobalConsts.WmuxOperatingChannelUncheckedNext, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        If Me.m_wizardValidateArgs IsNot Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    Else
                        ' From the button the user may confirm a resync despite the operating
                        ' channel being unchecked; No leaves everything as it is.
                        ret = MessageBox.Show(GlobalConsts.WmuxOperatingChannelUnchecked, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If ret = Windows.Forms.DialogResult.Yes Then
                            p_ischannelSelected = isChannelListChanged()
                            p_Evaluate = False
                            reSynchChannel(p_Evaluate, p_ischannelSelected)
                        End If
                    End If

                Case eValidityErrors.IrlErrors
                    If p_onNext Then
                        If Me.m_wizardValidateArgs IsNot Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If

                    End If
                    MessageBox.Show(GlobalConsts.WmuxGeneralFailure, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case eValidityErrors.ChannelTwoChecked
                    If p_onNext Then
                        If Me.m_wizardValidateArgs IsNot Nothing Then
                            m_wizardValidateArgs.Valid = False

                        End If

                    End If
                    ' The warning text depends on IsFccDfsProduct.
                    If IsFccDfsProduct Then
                        MessageBox.Show(GlobalConsts.WmuxOneChannelWarning, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show(GlobalConsts.WmuxTwoChannelsWarning, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If

                Case eValidityErrors.SpecificFreqChanged
                    AdjustCbwValuesOnBothSites()
                    ' Bandwidths are aligned first, and then manualValidate reports whether the
                    ' dirty channel value is acceptable.
                    p_iswarningActivated = manualValidate()

                    If p_iswarningActivated Then
                        p_Evaluate = True
                        If Not IsNumeric(cbxDFSChannels.Text) Then
                            ' The channel is formatted with three decimals for comparison with
                            ' list item text in checkSpecificChannel, e.g. 5.5 gives "5.500".
                            errMsg = String.Format("{0:0.000}", udDFSSpecific.Value)

                        Else
                            errMsg = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                        End If
                        ' With automatic selection during installation the channel counts as
                        ' selected without checking any list item.
                        If chkAutoChannelSelection.Checked AndAlso m_Operation = GlobalConsts.eOperation.eOperaion_Installation Then
                            p_ischannelSelected = True

                        Else
                            p_ischannelSelected = checkSpecificChannel(errMsg)
                        End If

                        If p_ischannelSelected Then
                            ' On Next the page is marked invalid even when resynchronisation
                            ' follows, so navigation stops here.
                            If p_onNext Then
                                If Not Me.m_wizardValidateArgs Is Nothing Then
                                    m_wizardValidateArgs.Valid = False
                                End If
                            End If

                            reSynchChannel(p_Evaluate, p_ischannelSelected)
                            ' After a resync the sent value becomes the new baseline
                            ' m_initChannel, scaled below 1000 when larger, and both flags are
                            ' cleared so onDFSChannelsNext does not treat it as a change again.
                            If Me.m_reSynchOccurred Then
                                If cbxDFSChannels.IsDirty Then
                                    m_initChannel = cbxDFSChannels.get_VarValue()
                                Else
                                    m_initChannel = udDFSSpecific.get_VarValue()
                                    
                                End If
                                If CType(m_initChannel, Double) > 1000 Then
                                    m_initChannel = (CType(m_initChannel, Double) / 1000).ToString
                                End If
                                cbxDFSChannels.IsDirty = False
                                udDFSSpecific.IsDirty = False
                            End If
                        End If

                    Else
                        ' A value rejected while the combo is dirty blocks Next; a rejected
                        ' specific-field value is left to its error provider.
                        If cbxDFSChannels.IsDirty Then
                            If p_onNext Then
                                If Not Me.m_wizardValidateArgs Is Nothing Then
                                    m_wizardValidateArgs.Valid = False

                                End If
                            End If

                        Else
                            ' With automatic selection off and nothing dirty, Next checks the
                            ' shown channel in the list and writes the channel list only when a
                            ' matching item was checked and the list changed.
                            If chkAutoChannelSelection.Checked = False Then
                                If p_onNext Then
                                    If Not IsNumeric(cbxDFSChannels.Text) Then
                                        errMsg = String.Format("{0:0.000}", udDFSSpecific.Value)
                                    Else
                                        errMsg = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                                    End If
                                    p_ischannelSelected = checkSpecificChannel(errMsg)
                                    If p_ischannelSelected AndAlso isChannelListChanged() Then
                                        setDFSChannels()
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' A failed SNMP query result only blocks Next; the button path ignores it.
                Case eValidityErrors.InvalidSnmpQueriesResult
                    If p_onNext Then
                        If Not Me.m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False

                        End If
                    End If


            End Select

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub onDFSChannelsNext()
        Dim p_onNext As Boolean
        Try
            ' In read-only mode no validation runs and Next is never blocked.
            If Not m_readOnlyMode Then
                p_onNext = True

                ' A dirty control whose value equals the baseline m_initChannel loses its flag, so
                ' an unchanged value is not sent; CDbl throws on non-numeric values and the error
                ' is logged.
                If CDbl(Me.m_initChannel) = CDbl(cbxDFSChannels.get_VarValue()) AndAlso cbxDFSChannels.IsDirty Then 'if user didn't change the value, don't issue a change
                    cbxDFSChannels.IsDirty = False

                End If
                If CDbl(Me.m_initChannel) = CDbl(udDFSSpecific.get_VarValue()) AndAlso udDFSSpecific.IsDirty Then 'if user didn't change the value, don't issue a change
                    udDFSSpecific.IsDirty = False
                End If

                'When user selects a channel he picks a freq in one of the following ways:
                '1. Selects a channel from the channel list view
                '2. Selects a channel from the combo box 
                '3. uses the user frequency field to select a frequency.
                'if user selects a channel in the combobox or freq in the udDFsSpecific (3)
                'we have to activate the checkboxes for the selected channel - if exist.

                reSelectChannel(p_onNext)

            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Returns True when the dirty control's value can be sent, and False when nothing is dirty or
    ''' the typed value fails the range check.
    ''' </summary>
    Private Function manualValidate() As Boolean
        Dim errMessage As String
        Dim warningToActivate As Boolean
        Try
            errMessage = String.Empty
            warningToActivate = False
            If udDFSSpecific.Visible AndAlso udDFSSpecific.IsDirty Then
                cbxDFSChannels.IsDirty = False
                SetUdDFSpecificVarName()
                ' An accepted typed value clears the error; a rejected one is selected for
                ' retyping and shows CheckChannelRange's message.
                If CheckChannelRange(udDFSSpecific.Text, errMessage, Low, High, Increment) Then
                    epWizard.SetError(udDFSSpecific, "")
                    warningToActivate = True
                Else
                    udDFSSpecific.Select(0, udDFSSpecific.Text.Length)
                    epWizard.SetError(udDFSSpecific, errMessage)
                    warningToActivate = False
                End If

            ElseIf cbxDFSChannels.IsDirty Then
                udDFSSpecific.IsDirty = False
                udDFSSpecific.set_VarName("")
                ' Combo values below 1000 are scaled up by 1000 before sending, e.g. 5.5 becomes
                ' "5500"; calling this again leaves 5500 unchanged because it is no longer below
                ' 1000.
                If Convert.ToDouble(cbxDFSChannels.get_VarValue()) < 1000 Then
                    cbxDFSChannels.set_VarValue((Convert.ToDouble(cbxDFSChannels.get_VarValue()) * 1000).ToString)
                End If
                warningToActivate = True
            End If
            ' The result also gates udDFSSpecific_ValueChanged, which stops validating until
            ' m_isChannelsLoaded is True again.
            Me.m_isChannelsLoaded = warningToActivate
            Return warningToActivate
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Set the specific channel in list as checked
    ''' </summary>
    ''' <param name="p_channel">The channel text to check in the list</param>
    ''' <returns>True when the channel was found and checked</returns>
    Private Function checkSpecificChannel(ByVal p_channel As String) As Boolean
        Dim item As ListViewItem
        Dim p_ischannelSelected As Boolean
        Try
            p_ischannelSelected = False
            ' Nothing, an empty string or a list with no items returns False without touching the
            ' list.
            If Not p_channel Is Nothing AndAlso Not p_channel.Equals("") AndAlso Not lstAvailableChannels.Items Is Nothing Then
                ' Values above 1000 are reformatted with three decimals, e.g. "5500" becomes
                ' "5500.000"; smaller values are compared exactly as passed.
                If Convert.ToDouble(p_channel) > 1000 Then
                    p_channel = String.Format("{0:0.000}", Convert.ToDouble(p_channel))
                End If
                For Each item In lstAvailableChannels.Items
                    'check if there is a check discrepancy between what's currently shown in the UI
                    'and the checked status of the channel object
                    If item.Tag IsNot Nothing Then
                        ' The channel object takes the item's current UI state before the item is
                        ' re-checked below, so it keeps the state the user left.
                        CType(item.Tag, CChannelData).IsChannelChecked = item.Checked
                    End If
                    ' Items whose text matches are checked and every other item is unchecked, so
                    ' when nothing matches the whole list ends up unchecked.
                    If (item.Text.Equals(p_channel)) Then
                        item.Checked = True
                        p_ischannelSelected = True
                    Else
                        item.Checked = False
                    End If
                Next
            End If

            If p_ischannelSelected Then
                ' Only a successful match records the list as manually changed.
                Me.m_channelsManuallyChanged = True
            End If
            Return p_ischannelSelected

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region


End Class
