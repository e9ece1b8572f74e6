' Handles the channel-selection page of the LinkWiz form: a DFS channel combo box, a numeric
' up-down for a specific channel, an auto channel selection checkbox and its channel list. The
' up-down handlers check typed values against the Low/High/Increment range and roll back to the
' value saved in the up-down's Tag when the check fails. reSelectChannel runs on the reselect
' button and, through onDFSChannelsNext, on Next. It acts on the result of validateDFSChannelsPage
' to block the step, warn, resynchronise or write the DFS channel list. The IsDirty flags on the
' two controls mark which one holds the pending channel, and m_initChannel keeps the baseline
' channel. checkSpecificChannel stores each list item's checked state in its CChannelData before
' changing it, and restoreChannelStatus puts those states back.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxSnmpMng
Imports WizardControl

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region " Private Key "

    ' operation

#End Region

#Region " DFS "

#Region "Event Handlers"
    Private Sub cbxDFSChannels_NotFounded(ByVal value As String)
        Try
            Dim channelNumValue As String
            Dim specificChanelToSet As Double
            If cbxDFSChannels.Items.Count > 0 Then
                ' Only the last combo item is examined, since it decides whether the up-down is in
                ' use. An empty list gives "", which IsNumeric is expected to reject.
                channelNumValue = cbxDFSChannels.Items(cbxDFSChannels.Items.Count - 1)
            Else
                channelNumValue = ""
            End If
            ' Runs before the numeric check, so a disabled combo always disables the up-down, even
            ' on the branch that clears the combo text.
            If Not Me.cbxDFSChannels.Enabled Then
                Me.udDFSSpecific.Enabled = False
            End If
            If Not GlobalMethods.IsNumeric(channelNumValue) Then
                Me.cbxDFSChannels.Text = channelNumValue
                Me.udDFSSpecific.Visible = True
                'If the combobox is disabled then disable the up down spec
                If cbxDFSChannels.Enabled Then
                    If Not m_readOnlyMode Then
                        Me.udDFSSpecific.Enabled = True
                    End If
                End If

                ' Values above 1000 are scaled down by 1000, so "5500" becomes 5.5, while "900"
                ' stays 900. The result is then clamped to the up-down's Minimum and Maximum.
                If Convert.ToDouble(value) > 1000 Then
                    specificChanelToSet = Convert.ToDouble(value) / 1000
                Else
                    specificChanelToSet = value
                End If

                If specificChanelToSet > Convert.ToDouble(Me.udDFSSpecific.Maximum) Then
                    Me.udDFSSpecific.Value = Me.udDFSSpecific.Maximum
                ElseIf specificChanelToSet < Convert.ToDouble(Me.udDFSSpecific.Minimum) Then
                    Me.udDFSSpecific.Value = Me.udDFSSpecific.Minimum
                Else
                    Me.udDFSSpecific.Value = CDec(specificChanelToSet)
                End If
                ' Tag holds the last accepted value. The Validating and ValueChanged handlers
                ' restore this value when a typed entry fails the range check.
                Me.udDFSSpecific.Tag = Me.udDFSSpecific.Value
            Else
                Me.cbxDFSChannels.Text = ""
            End If
            ' Both flags are cleared so the programmatic change above is not treated as a pending
            ' user selection by reSelectChannel.
            Me.cbxDFSChannels.IsDirty = False
            Me.udDFSSpecific.IsDirty = False
            handleSpecificFreqReselection()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the typed text when focus leaves the up-down. On failure it shows an error with the
    ''' rejected text and restores the last accepted value from Tag. It also clears both dirty
    ''' flags, so the rejected entry is not later applied as a channel change.
    ''' </summary>
    Private Sub udDFSSpecific_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim Message As String = String.Empty
            If Not GlobalMethods.CheckChannelRange(udDFSSpecific.Text, Message, Low, High, Increment) Then
                Me.epWizard.SetError(Me.udDFSSpecific, GlobalResource.LinkWzdMsg_BadValue & " " & Me.udDFSSpecific.Text)
                Me.udDFSSpecific.Text = Me.udDFSSpecific.Tag
                Me.udDFSSpecific.IsDirty = False
                Me.cbxDFSChannels.IsDirty = False
            Else
                ' A valid value becomes the new rollback point for later failed entries.
                Me.udDFSSpecific.Tag = Me.udDFSSpecific.Value
                Me.epWizard.SetError(Me.udDFSSpecific, "")
            End If
            handleSpecificFreqReselection()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored until m_isChannelsLoaded is set, so values written while the page loads are not
    ''' range-checked or recorded as the user's choice.
    ''' </summary>
    Private Sub udDFSSpecific_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not m_isChannelsLoaded Then
                Exit Sub
            End If
            'Force checking of the NumericUpDown value.
            Dim Message As String = String.Empty
            ' On an invalid value the error icon is cleared, not shown, and the text reverts to
            ' Tag. Only the Validating handler displays the bad-value message.
            If Not GlobalMethods.CheckChannelRange(udDFSSpecific.Text, Message, Low, High, Increment) Then
                Me.epWizard.SetError(Me.udDFSSpecific, "")
                Me.udDFSSpecific.Text = Me.udDFSSpecific.Tag
            Else
                Me.udDFSSpecific.Tag = Me.udDFSSpecific.Value
                ' Only a value that passes the range check is recorded as the user's selected
                ' channel.
                Me.m_userSelectedChannel = udDFSSpecific.Value
                Me.epWizard.SetError(Me.udDFSSpecific, "")
            End If
            handleSpecificFreqReselection()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the auto-mode controls, the progress bar position and the DFS combo and up-down enable
    ''' states consistent with the checkbox, the operation type and the frequency manager state.
    ''' </summary>
    Private Sub chkAutoChannelSelection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoChannelSelection.CheckedChanged
        Try
            ' FCC-restricted users get every control in the auto-mode group disabled before the
            ' remaining enable logic runs.
            If Link.LocalProductId.IsFCCRestrictedUser Then
                For Each ctrl As Windows.Forms.Control In grpAutoMode.Controls
                    ctrl.Enabled = False
                Next
            End If
            'Enable or disable the listview and the buttons "select all" and "clear All".
            Me.lstAvailableChannels.Enabled = chkAutoChannelSelection.Checked
            Me.btnSelectAll.Enabled = Me.lstAvailableChannels.Enabled
            Me.btnClearAll.Enabled = Me.lstAvailableChannels.Enabled
            If Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported Then
                ' With channel bandwidth support, reselect is also blocked while the bandwidth
                ' combo has an unapplied change.
                Me.btnReselectChannel.Enabled = chkAutoChannelSelection.Checked And Not Me.cmbCBWValues.IsDirty
            Else
                Me.btnReselectChannel.Enabled = chkAutoChannelSelection.Checked
            End If

            Me.grpAutoMode.Visible = chkAutoChannelSelection.Checked

            ' The progress bar and status label are moved into the auto group while it is visible,
            ' so they stay on screen. Otherwise they go back onto the channels panel at the top
            ' position.
            If chkAutoChannelSelection.Checked Then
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

            If chkAutoChannelSelection.Checked Then
                lstAvailableChannels.BackColor = SystemColors.Window
            Else
                lstAvailableChannels.BackColor = SystemColors.Control
            End If
            ' No frequency manager means the combo and up-down enable states are left unchanged.
            If Not Link.FrequencyManager Is Nothing Then
                'Enable the combobox and the numericupdown
                Select Case Link.FrequencyManager.State
                    Case WmuxBusinessLogic.CFrequencyManager.eStates.MANUAL_MODE
                        ' Manual mode sets the enable state from the operation alone: disabled in
                        ' configuration, enabled otherwise, whatever the checkbox says.
                        If m_Operation = GlobalConsts.eOperation.OT_CONFIG Then
                            Me.udDFSSpecific.Enabled = False
                            Me.cbxDFSChannels.Enabled = False
                        Else
                            Me.udDFSSpecific.Enabled = True
                            Me.cbxDFSChannels.Enabled = True
                        End If
                        cbxDFSChannelsIndexChanged(False)
                    Case WmuxBusinessLogic.CFrequencyManager.eStates.TEMP_AUTO_MODE
                        ' Auto and temporary-auto mode behave the same. With the checkbox checked,
                        ' configuration disables the controls and installation enables them. Any
                        ' other operation leaves their state as it was. Unchecked always enables
                        ' them.
                        If chkAutoChannelSelection.Checked Then
                            If m_Operation = GlobalConsts.eOperation.OT_CONFIG Then
                                Me.udDFSSpecific.Enabled = False
                                Me.cbxDFSChannels.Enabled = False
                            ElseIf m_Operation = GlobalConsts.eOperation.OT_INSTALLATION Then
                                Me.udDFSSpecific.Enabled = True
                                Me.cbxDFSChannels.Enabled = True
                            End If
                            cbxDFSChannelsIndexChanged(False)
                        Else
                            Me.udDFSSpecific.Enabled = True
                            Me.cbxDFSChannels.Enabled = True
                            cbxDFSChannelsIndexChanged(False)
                        End If
                    Case WmuxBusinessLogic.CFrequencyManager.eStates.AUTO_MODE
                        If chkAutoChannelSelection.Checked Then
                            If m_Operation = GlobalConsts.eOperation.OT_CONFIG Then
                                Me.udDFSSpecific.Enabled = False
                                Me.cbxDFSChannels.Enabled = False
                            ElseIf m_Operation = GlobalConsts.eOperation.OT_INSTALLATION Then
                                Me.udDFSSpecific.Enabled = True
                                Me.cbxDFSChannels.Enabled = True
                            End If
                            cbxDFSChannelsIndexChanged(False)
                        Else
                            Me.cbxDFSChannels.Enabled = True
                            Me.udDFSSpecific.Enabled = True
                            cbxDFSChannelsIndexChanged(False)
                        End If
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' False tells reSelectChannel the call is not from Next, so it resynchronises or prompts
    ''' instead of blocking the wizard step.
    ''' </summary>
    Private Sub btnReselectChannel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReselectChannel.Click
        Try
            reSelectChannel(False)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the control holding the pending value. Non-numeric combo text means the specific
    ''' up-down is in use, so the up-down is the one flagged.
    ''' </summary>
    Private Sub setChannelDirty()
        Try
            If Not GlobalMethods.IsNumeric(Me.cbxDFSChannels.Text) Then
                Me.udDFSSpecific.IsDirty = True
            Else
                Me.cbxDFSChannels.IsDirty = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' p_onNext is True only from onDFSChannelsNext. In that case a rejected page sets
    ''' m_wizardValidateArgs.Valid to False to keep the wizard on this page, and only when those
    ''' args exist. Each case is chosen by the result of validateDFSChannelsPage.
    ''' </summary>
    Private Sub reSelectChannel(ByVal p_onNext As Boolean)
        Try
            Dim channelBandwithSuccessfullyChanged As Boolean
            Dim okPressed As Boolean = False
            Dim validateError As eValidityErrors = validateDFSChannelsPage()

            Dim baseOnOperation As Boolean = True

            Select Case validateError
                ' An incompatible channel bandwidth only blocks Next. In configuration it also
                ' reveals the install frequency panel so the user can adjust it.
                Case eValidityErrors.DFSCHANNELS_INCOMPATIBLE_CBW
                    If p_onNext Then
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                        MessageBox.Show(m_incompatibleIstallCBWmessage, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If (m_Operation = GlobalConsts.eOperation.OT_CONFIG AndAlso Not pnlInstallFreq.Visible) Then
                            pnlInstallFreq.Visible = True
                            Me.AdjustRangeTooltip(nudInstallFreq)
                        End If
                    End If
                Case eValidityErrors.VALID_DFSCHANNELS
                    ' The dirty up-down takes precedence over the combo. The other control's dirty
                    ' flag is cleared, and its var name too, so only one source is applied.
                    If Me.udDFSSpecific.Visible AndAlso Me.udDFSSpecific.IsDirty Then
                        Me.cbxDFSChannels.IsDirty = False
                        SetUdDFSpecificVarName()
                    ElseIf Me.cbxDFSChannels.IsDirty Then
                        Me.udDFSSpecific.IsDirty = False
                        Me.udDFSSpecific.set_VarName("")
                    End If
                    ' A bandwidth change that fails blocks the Next step.
                    channelBandwithSuccessfullyChanged = setChannelBandwidth()
                    If Not m_wizardValidateArgs Is Nothing Then
                        If Not channelBandwithSuccessfullyChanged Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If
                Case eValidityErrors.VALID_DFSCHANNELS_AUTOMODE
                    ' On Next the channel list is written when it changed, or always during
                    ' installation, and then the install frequency adjustment runs. From the
                    ' button a resynchronisation is done instead.
                    Dim enableAuto As Boolean = isChannelListChanged()
                    ' in auto mode Channels.ChannelLists are valid exclusively when they actually changed
                    If p_onNext Then
                        If enableAuto OrElse m_Operation = GlobalConsts.eOperation.OT_INSTALLATION Then
                            setDFSChannels()
                        End If
                        PerformInstallFreqAdjustment()
                    Else
                        reSynchChannel(baseOnOperation, enableAuto)
                    End If
                Case eValidityErrors.DFSCHANNELS_LIST_NOT_CHANGED
                    Dim enableAuto As Boolean = isChannelListChanged()
                    Dim answer As DialogResult
                    ' On Next the user must confirm the unchanged list. Yes resynchronises with
                    ' baseOnOperation False. No blocks the step and re-marks the channel as dirty
                    ' so the page still counts as changed.
                    If p_onNext Then
                        ' Force warning 
                        If m_Operation = GlobalConsts.eOperation.OT_INSTALLATION Then
                            answer = MessageBox.Show(GlobalConsts.WmuxInstallResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Else
                            answer = MessageBox.Show(GlobalConsts.WmuxConfigResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        End If
                        If answer = DialogResult.Yes Then
                            baseOnOperation = False
                            reSynchChannel(baseOnOperation, enableAuto)
                        Else
                            If Not m_wizardValidateArgs Is Nothing Then
                                m_wizardValidateArgs.Valid = False
                                setChannelDirty()
                            End If
                        End If
                    Else
                        reSynchChannel(baseOnOperation, enableAuto)
                    End If
                ' The warning shows on both paths, but only Next is blocked.
                Case eValidityErrors.OP_CHANNEL_UNCHECKED_INSTALL
                    If p_onNext Then
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If
                    MessageBox.Show(GlobalConsts.WmuxInstallChannelUnchecked, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case eValidityErrors.OP_CHANNEL_UNCHECKED_CONFIG
                    ' On Next the step is blocked with a message. From the button the user may
                    ' accept and force a resynchronisation with baseOnOperation False.
                    If p_onNext Then
                        MessageBox.Show(GlobalConsts.WmuxOperatingChannelUncheckedNext, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        'when next pressed do nothing
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    Else
                        Dim answer As DialogResult = MessageBox.Show(GlobalConsts.WmuxOperatingChannelUnchecked, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If answer = DialogResult.Yes Then
                            Dim enableAuto As Boolean = isChannelListChanged()
                            baseOnOperation = False
                            reSynchChannel(baseOnOperation, enableAuto)
                        End If
                    End If
                Case eValidityErrors.GENERAL_FAILURE
                    If p_onNext Then
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If
                    MessageBox.Show(GlobalConsts.WmuxGeneralFailure, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case eValidityErrors.ONE_CHANNEL_AVAILABLE
                    If p_onNext Then
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If
                    ' The warning names one or two required channels, depending on whether the
                    ' product is an FCC DFS product.
                    If IsFccDfsProduct Then
                        MessageBox.Show(GlobalConsts.WmuxOneChannelWarning, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(GlobalConsts.WmuxTwoChannelsWarning, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case eValidityErrors.VALID_MANUAL_MODE
                    ' manual validate when onNext or onClose
                    okPressed = manualValidate()
                    If okPressed Then
                        ' set baseOnOperation to true if we are in manual mode
                        baseOnOperation = True
                        Dim channel As String
                        ' The channel is formatted with three decimals, e.g. 5.5 becomes "5.500",
                        ' to match the list item text used by checkSpecificChannel.
                        If Not GlobalMethods.IsNumeric(cbxDFSChannels.Text) Then
                            channel = String.Format("{0:0.000}", udDFSSpecific.Value)
                        Else
                            channel = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                        End If
                        Dim enableAuto As Boolean
                        ' Checked auto selection during installation always resynchronises.
                        ' Otherwise resynchronisation needs the channel to match a list item,
                        ' which checkSpecificChannel also checks exclusively.
                        If chkAutoChannelSelection.Checked AndAlso m_Operation = GlobalConsts.eOperation.OT_INSTALLATION Then
                            enableAuto = True
                        Else
                            enableAuto = checkSpecificChannel(channel)
                        End If

                        If enableAuto Then
                            ' A resynchronisation triggered from Next keeps the wizard on this
                            ' page.
                            If p_onNext Then
                                If Not m_wizardValidateArgs Is Nothing Then
                                    m_wizardValidateArgs.Valid = False
                                End If
                            End If
                            reSynchChannel(baseOnOperation, enableAuto)
                            ' reSynchOccurred=TRUE  
                            If m_reSynchOccurred Then
                                If cbxDFSChannels.IsDirty Then
                                    m_initChannel = cbxDFSChannels.get_VarValue()
                                Else
                                    m_initChannel = udDFSSpecific.get_VarValue()
                                End If
                                If CDbl(m_initChannel) > 1000 Then
                                    m_initChannel = (CDbl(m_initChannel) / 1000).ToString()
                                End If
                                cbxDFSChannels.IsDirty = False
                                Me.udDFSSpecific.IsDirty = False
                            End If
                        End If
                    Else
                        ' manualValidate returned False: a dirty combo blocks Next.
                        If cbxDFSChannels.IsDirty Then
                            If p_onNext Then
                                If Not m_wizardValidateArgs Is Nothing Then
                                    m_wizardValidateArgs.Valid = False
                                End If
                            End If
                        Else
                            ' If The AutoChannel is Unchecked then setDFSChannels if changed 
                            If Not chkAutoChannelSelection.Checked Then
                                If p_onNext Then
                                    Dim channel As String
                                    If Not GlobalMethods.IsNumeric(cbxDFSChannels.Text) Then
                                        channel = String.Format("{0:0.000}", udDFSSpecific.Value)
                                    Else
                                        channel = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                                    End If

                                    Dim enableAuto As Boolean = checkSpecificChannel(channel)
                                    If enableAuto AndAlso isChannelListChanged() Then
                                        setDFSChannels()
                                    End If
                                End If
                            End If
                        End If
                    End If
                ' An invalid page blocks Next with no message. From the button nothing happens.
                Case eValidityErrors.NOT_VALID_DFSCHANNELS
                    If p_onNext Then
                        If Not m_wizardValidateArgs Is Nothing Then
                            m_wizardValidateArgs.Valid = False
                        End If
                    End If
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Skipped in read-only mode. The baseOnOperation value True is passed as p_onNext.
    ''' </summary>
    Private Sub onDFSChannelsNext()
        Try
            If Not m_readOnlyMode Then
                Dim baseOnOperation As Boolean = True

                ' A control whose value equals m_initChannel loses its dirty flag. Going back to
                ' the original channel is therefore not applied as a change. A non-numeric value
                ' throws here, and reselection is skipped.
                If CDbl(Me.m_initChannel) = CDbl(Me.cbxDFSChannels.get_VarValue()) AndAlso Me.cbxDFSChannels.IsDirty Then
                    Me.cbxDFSChannels.IsDirty = False
                End If
                If CDbl(Me.m_initChannel) = CDbl(Me.udDFSSpecific.get_VarValue()) AndAlso Me.udDFSSpecific.IsDirty Then
                    Me.udDFSSpecific.IsDirty = False
                End If
                reSelectChannel(baseOnOperation)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a dirty control holds an acceptable value, and False when neither is
    ''' dirty, when the up-down is out of range, or on error. The dirty up-down is checked first,
    ''' and the combo's flag is cleared so only one source remains.
    ''' </summary>
    Private Function manualValidate() As Boolean
        Try
            Dim Message As String = String.Empty
            Dim okPressed As Boolean = False
            If Me.udDFSSpecific.Visible AndAlso Me.udDFSSpecific.IsDirty Then
                Me.cbxDFSChannels.IsDirty = False
                SetUdDFSpecificVarName()
                If GlobalMethods.CheckChannelRange(Me.udDFSSpecific.Text, Message, Low, High, Increment) Then
                    Me.epWizard.SetError(Me.udDFSSpecific, "")
                    okPressed = True
                Else
                    ' The invalid text is selected so the user can retype it. The range message is
                    ' shown as the error.
                    Me.udDFSSpecific.Select(0, Me.udDFSSpecific.Text.Length)
                    Me.epWizard.SetError(Me.udDFSSpecific, Message)
                    okPressed = False
                End If

            ElseIf Me.cbxDFSChannels.IsDirty Then
                Me.udDFSSpecific.IsDirty = False
                Me.udDFSSpecific.set_VarName("")
                ' Combo values below 1000 are scaled up by 1000, e.g. 5.5 becomes "5500". This is
                ' the inverse of the scaling in cbxDFSChannels_NotFounded.
                If Convert.ToDouble(Me.cbxDFSChannels.get_VarValue()) < 1000 Then
                    Me.cbxDFSChannels.set_VarValue((Convert.ToDouble(Me.cbxDFSChannels.get_VarValue()) * 1000).ToString())
                End If
                okPressed = True
            End If
            Return okPressed
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks only the list item whose text equals p_channel and unchecks the rest. It returns True
    ''' when any item matched. Before each item is changed, its current checked state is stored in
    ''' its CChannelData for restoreChannelStatus. A second call before a restore stores the forced
    ''' states instead.
    ''' </summary>
    Private Function checkSpecificChannel(ByVal p_channel As String) As Boolean
        Try
            Dim channelChangedFlag As Boolean = False

            If Not p_channel Is Nothing AndAlso Not p_channel.Equals("") AndAlso _
                Not Me.lstAvailableChannels.Items Is Nothing Then

                ' Values above 1000 are reformatted with three decimals, e.g. "5500" becomes
                ' "5500.000". The match is an exact text comparison, so the item text must use the
                ' same format.
                If Convert.ToDouble(p_channel) > 1000 Then
                    p_channel = String.Format("{0:0.000}", Convert.ToDouble(p_channel))
                End If
                'Compare the passed value with the Channels listed in the list box
                For Each item As ListViewItem In Me.lstAvailableChannels.Items
                    If Not item.Tag Is Nothing Then
                        CType(item.Tag, CChannelData).IsChannelChecked = item.Checked
                    End If
                    If item.Text.Equals(p_channel) Then
                        item.Checked = True
                        channelChangedFlag = True
                    Else
                        item.Checked = False
                    End If
                Next
            End If
            ' The flag tells restoreChannelStatus there are saved states to put back.
            If channelChangedFlag Then
                m_channelsManuallyChanged = True
            End If
            Return channelChangedFlag
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverts list checks changed by checkSpecificChannel using the stored CChannelData states. It
    ''' clears the flag, so a repeated call does nothing until checkSpecificChannel sets it again.
    ''' </summary>
    Private Sub restoreChannelStatus()
        Try
            If m_channelsManuallyChanged Then
                For Each item As ListViewItem In lstAvailableChannels.Items
                    If Not item.Tag Is Nothing Then
                        'restore previous status
                        item.Checked = CType(item.Tag, CChannelData).IsChannelChecked
                    End If
                Next
                m_channelsManuallyChanged = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the link's current frequency into both controls and m_initChannel. It clears the dirty
    ''' flags so the shown value is the baseline, not a pending change.
    ''' </summary>
    Private Sub updateOperatingChannel()
        Try
            Me.cbxDFSChannels.set_VarValue(Link.BasicDataObj.Details.Freq)
            Me.udDFSSpecific.set_VarValue(Link.BasicDataObj.Details.Freq)
            Me.m_initChannel = Link.BasicDataObj.Details.Freq
            Me.udDFSSpecific.IsDirty = False
            Me.cbxDFSChannels.IsDirty = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#End Region

End Class
