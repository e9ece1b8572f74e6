' Runs the TDM clock and channel-bandwidth parts of the link wizard form. The TDM helpers convert
' master-clock states between enum values, integer codes and the display strings in the
' desired-state combo. They also size the TDM clock list to its font and pick the next wizard page
' in read-only mode. The bandwidth code fills the bandwidth combo with the bandwidths both sites
' share and folds the chosen bandwidth into the frequency-manager state. On commit it writes
' bandwidth and frequency to the remote and local site reflectors, then starts channel reselection
' or moves toward the summary; m_isCBWLoaded gates the combo's change handler, and the flags set
' during a commit are left for the rest of the wizard.
Imports WmuxWizard
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WizardControl
Imports XPanderControl
Imports WmuxSnmpMng
Imports WmuxDALIntefaces
Imports WmuxDALCommon
Imports WmuxMVCInterfaces

Imports BraveRo.WinForm


Namespace Global.WmuxWizard
    Partial Public Class LinkWiz
        Inherits System.Windows.Forms.Form

#Region "TDM"

        ''' <summary>
        ''' Selects the combo entry for a desired master-clock state and marks the combo dirty when
        ''' no exact match is found. A zero state, an empty list entry or a state with no display
        ''' string leaves the first item selected, so the user sees a fallback that counts as a
        ''' pending change.
        ''' </summary>
        Private Sub selectTMCCDesiredState(ByVal p_desiredState As Integer)
            Try
                Dim l_desiredState As String = ""
                Dim l_found As Boolean = False

                If p_desiredState <> 0 Then
                    If Not cbxTMCCDesiredState.Items Is Nothing AndAlso cbxTMCCDesiredState.Items.Count > 0 Then
                        ' The first item is selected before the lookup so that an unmatched state
                        ' still leaves a defined selection.
                        cbxTMCCDesiredState.SelectedIndex = 0
                        ' The integer is passed where an eTMCCDesiredStates is expected. A value
                        ' outside the five mapped states yields "", which skips the search below.
                        l_desiredState = getTMCCDesiredStateStr(p_desiredState)
                        If Not l_desiredState Is Nothing AndAlso Not l_desiredState.Equals("") Then

                            If cbxTMCCDesiredState.Items.Contains(l_desiredState) Then
                                Dim l_ind As Integer = cbxTMCCDesiredState.Items.IndexOf(l_desiredState)
                                If l_ind >= 0 AndAlso l_ind < cbxTMCCDesiredState.Items.Count Then
                                    cbxTMCCDesiredState.SelectedIndex = l_ind
                                    l_found = True
                                End If
                            End If
                        End If
                    End If
                Else
                    If Not cbxTMCCDesiredState.Items Is Nothing AndAlso cbxTMCCDesiredState.Items.Count > 0 Then
                        cbxTMCCDesiredState.SelectedIndex = 0
                    End If
                End If
                ' IsDirty follows the match result. An exact match leaves the combo clean, while
                ' the zero branch and every unmatched case leave it dirty, so the value reads as a
                ' change to be sent.
                cbxTMCCDesiredState.IsDirty = Not l_found
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Maps single-bit integer codes to desired states: 2 gives automatic, and 4, 8, 16 and 32
        ''' give trunks one to four. For example, 8 gives eTMCCDesiredStateTrunkTwo. Zero,
        ''' negatives, combined bits such as 12 and any other value fall back to automatic.
        ''' </summary>
        Private Function convertTMCCStrToDesiredState(ByVal p_state As Integer) As eTMCCDesiredStates
            Dim l_state As eTMCCDesiredStates = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
            Try
                Select Case p_state
                    Case 2
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
                    Case 4
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkOne
                    Case 8
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkTwo
                    Case 16
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkThree
                    Case 32
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkFour
                    Case Else
                        l_state = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
                End Select

                Return l_state
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
            End Try
        End Function

        ''' <summary>
        ''' Reverse of getTMCCDesiredStateStr: turns the text shown in the combo back into a desired
        ''' state. Nothing, the empty string and any text that matches none of the five constants
        ''' all give automatic.
        ''' </summary>
        Private Function convertTMCCDisplayStrToDesiredState(ByVal p_state As String) As eTMCCDesiredStates
            Dim l_state As eTMCCDesiredStates = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
            Try
                If Not p_state Is Nothing AndAlso Not p_state.Equals("") Then
                    Select Case p_state
                        Case TMCC_STATE_AUTOMATIC
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
                        Case TMCC_STATE_TRUNK_ONE
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkOne
                        Case TMCC_STATE_TRUNK_TWO
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkTwo
                        Case TMCC_STATE_TRUNK_THREE
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkThree
                        Case TMCC_STATE_TRUNK_FOUR
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateTrunkFour
                        Case Else
                            l_state = eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
                    End Select
                End If
                Return l_state
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
            End Try
        End Function

        ''' <summary>
        ''' Gives the display text for a desired state. An enum value outside the five listed
        ''' returns "", which callers treat as not found.
        ''' </summary>
        Private Function getTMCCDesiredStateStr(ByVal p_state As eTMCCDesiredStates) As String
            Dim l_StateStr As String = ""
            Try
                Select Case p_state
                    Case eTMCCDesiredStates.eTMCCDesiredStateAutomaticOnly
                        l_StateStr = TMCC_STATE_AUTOMATIC
                    Case eTMCCDesiredStates.eTMCCDesiredStateTrunkOne
                        l_StateStr = TMCC_STATE_TRUNK_ONE
                    Case eTMCCDesiredStates.eTMCCDesiredStateTrunkTwo
                        l_StateStr = TMCC_STATE_TRUNK_TWO
                    Case eTMCCDesiredStates.eTMCCDesiredStateTrunkThree
                        l_StateStr = TMCC_STATE_TRUNK_THREE
                    Case eTMCCDesiredStates.eTMCCDesiredStateTrunkFour
                        l_StateStr = TMCC_STATE_TRUNK_FOUR
                End Select

                Return l_StateStr
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Gives display text for an actual clock state, which adds not-available and multi-clock
        ''' to the four trunk values. An unlisted value returns "", but an exception returns the
        ''' not-available text.
        ''' </summary>
        Private Function getTMCCActualStateStr(ByVal p_state As eTMCCActualStates) As String
            Dim l_StateStr As String = ""
            Try
                Select Case p_state
                    Case eTMCCActualStates.eTMCCActualStateNotAvailable
                        l_StateStr = TMCC_STATE_NOT_AVAILABLE
                    Case eTMCCActualStates.eTMCCActualStateTrunkOne
                        l_StateStr = TMCC_STATE_TRUNK_ONE
                    Case eTMCCActualStates.eTMCCActualStateTrunkTwo
                        l_StateStr = TMCC_STATE_TRUNK_TWO
                    Case eTMCCActualStates.eTMCCActualStateTrunkThree
                        l_StateStr = TMCC_STATE_TRUNK_THREE
                    Case eTMCCActualStates.eTMCCActualStateTrunkFour
                        l_StateStr = TMCC_STATE_TRUNK_FOUR
                    Case eTMCCActualStates.eTMCCActualStateMultiClock
                        l_StateStr = TMCC_STATE_MULTI_CLOCK
                End Select

                Return l_StateStr
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return TMCC_STATE_NOT_AVAILABLE
            End Try
        End Function

        ''' <summary>
        ''' Reads the trunk count from the leading digit of the ARA services combo text; "3..."
        ''' gives 3. It returns -1 when ARA is unsupported, when the text is empty, Ethernet-only or
        ''' none, or when the first character is not numeric.
        ''' </summary>
        Private Function getNumberOfSelectedTrunks() As Integer
            Dim l_numOfTrunks As Integer = -1
            Try
                Dim l_trunksString As String = ""
                If ARASupported Then
                    l_trunksString = cbxARAServices.Text
                End If

                If l_trunksString Is Nothing OrElse l_trunksString.Equals("") Then
                    Return l_numOfTrunks
                End If

                If l_trunksString.Equals(GlobalResource.genMsg_WmuxEthernetOnly) OrElse l_trunksString.Equals(GlobalConsts.LanmeraNone) Then
                    Return l_numOfTrunks
                End If

                ' Only the first character is examined, so a count of ten or more would read as
                ' its first digit.
                If GlobalMethods.IsNumeric(l_trunksString.Substring(0, 1)) Then
                    l_numOfTrunks = Convert.ToInt32(l_trunksString.Substring(0, 1))
                End If

                Return l_numOfTrunks
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Font owned by this form for lstTTC. It is kept so it can be disposed when a new size
        ''' replaces it.
        ''' </summary>
        Private m_lstTTCFont As Font = Nothing

        ''' <summary>
        ''' Assigns the new font to the list before disposing the old one, so the list never holds a
        ''' disposed font.
        ''' </summary>
        Private Sub setTTCFont(ByVal p_size As Single)
            Dim l_oldFont As Font = m_lstTTCFont
            m_lstTTCFont = New Font(TTC_FONT_NAME, p_size)
            lstTTC.Font = m_lstTTCFont
            If Not l_oldFont Is Nothing Then
                l_oldFont.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Sizes the TDM clock list and its enclosing group and panel from the measured height of
        ''' one text line. On small screen fonts it uses the normal font size with three spare
        ''' lines; otherwise it uses a 7-point font with two spare lines.
        ''' </summary>
        Private Sub handleTDMWizardPageUI()
            Try
                Using p_graphObj As Graphics = CreateGraphics()
                If GlobalMethods.IsScreenFontSmall() Then

                    setTTCFont(TTC_FONT_NORMAL_SIZE)

                    ' The form's font name is only used as sample text to measure one line's
                    ' height in the list's new font.
                    Dim l_fontDimensions As SizeF = p_graphObj.MeasureString(Me.Font.Name, lstTTC.Font)
                    ' Height is line height times item count plus spare lines. For example, a
                    ' 12-pixel line with 5 items gives 96, so the group is 116 and the panel 118.
                    lstTTC.Height = l_fontDimensions.Height * (lstTTC.Items.Count + 3)
                    grpTDMClock.Height = lstTTC.Height + 20
                    pnlTDMClock.Height = grpTDMClock.Height + 2
                Else
                    Const TTC_FONT_SMALL_SIZE As Single = 7.0
                    setTTCFont(TTC_FONT_SMALL_SIZE)

                    Dim l_fontDimensions As SizeF = p_graphObj.MeasureString(Me.Font.Name, lstTTC.Font)
                    lstTTC.Height = l_fontDimensions.Height * (lstTTC.Items.Count + 2)

                    grpTDMClock.Height = lstTTC.Height + 20
                    pnlTDMClock.Height = grpTDMClock.Height + 2
                    ' The master-clock group grows by 3 pixels on each call in this branch, and
                    ' its panel is kept 2 pixels taller than the group.
                    grpMasterClock.Height = grpMasterClock.Height + 3
                    pnlTMCC.Height = grpMasterClock.Height + 2
                End If
                End Using


                ' Matches the actual-state label height to the desired-state combo so the two line
                ' up side by side.
                lblTMCCActualState.Height = cbxTMCCDesiredState.Height

                If Not m_BLCLAdapter Is Nothing Then
                    ' In read-only mode the TDM clock list is disabled; with no adapter its
                    ' enabled state is left as it was.
                    lstTTC.Enabled = Not m_BLCLAdapter.ReadOnlyMode
                End If
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Chooses the next wizard page index when TDM parameters are viewed in read-only mode,
        ''' returning it through p_nextPage. If an exception occurs, p_nextPage keeps the value the
        ''' caller passed in.
        ''' </summary>
        Friend Sub checkTDMParametersInReadOnlyMode(ByRef p_nextPage As Integer)
            Try
                Dim l_enableTMCC As Boolean = False
                Dim l_relevant As Boolean = isTDMParametersRelevant()

                If l_relevant Then
                    ' When TDM parameters apply, the new-services pages are dropped before the
                    ' next page index is computed.
                    RemoveNewServicesPages()

                    If TDMBackupSupported Then
                        p_nextPage = getWizardPageIndex(wpTDMBackup, l_enableTMCC)
                    Else
                        ' Without TDM backup support, the backup page is removed and the TDM
                        ' parameters page is used instead.
                        RemoveObsoletePage(wpTDMBackup)
                        p_nextPage = getWizardPageIndex(wpTDMParameters, l_enableTMCC)
                    End If

                Else
                    ' When TDM parameters do not apply but their page is still present, Nothing is
                    ' passed with the flag set to True. Otherwise the parameters page is passed
                    ' with the flag False.
                    If Me.WizardControl.Controls.Contains(wpTDMParameters) Then
                        l_enableTMCC = True
                        p_nextPage = getWizardPageIndex(Nothing, l_enableTMCC)
                    Else
                        p_nextPage = getWizardPageIndex(wpTDMParameters, l_enableTMCC)
                    End If

                End If

            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Shows the bandwidth label and combo only for products that support channel bandwidth. It
        ''' moves the auto channel-selection checkbox to the matching vertical position, and a
        ''' missing product ID counts as unsupported.
        ''' </summary>
        Private Sub loadODUReflectionData()
            Try

                Dim l_hasCBW As Boolean = False
                Dim l_isCBLOrPhoeton As Boolean = False
                Dim l_topPosition As Integer = 0

                If Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported Then
                    l_isCBLOrPhoeton = True
                    l_topPosition = CHK_AUTO_TOP_POSITION_WITH_CBW
                Else
                    l_isCBLOrPhoeton = False
                    l_topPosition = CHK_AUTO_TOP_POSITION_NO_CBW
                End If

                lblCBWName.Visible = l_isCBLOrPhoeton
                cmbCBWValues.Visible = l_isCBLOrPhoeton
                chkAutoChannelSelection.Top = l_topPosition

            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the bandwidth combo with the bandwidths both sites can use and selects the master
        ''' site's current value. It returns True only when that value is found in the list. All
        ''' three reflectors must exist, or the combo is left untouched and False is returned.
        ''' </summary>
        Private Function loadCBWValues() As Boolean
            Try
                Dim l_cbwValue As Integer
                Dim l_masterCBWValue As Integer
                Dim l_cbwState As GlobalConsts.eCBWACSStates
                Dim l_CBWItems As List(Of CCBWItemWrapper)
                Dim l_CBWisSet As Boolean = False
                Dim l_i As Integer
                ' The load flag is cleared and not set again here, so selection changes made while
                ' filling the combo are ignored by cmbCBWValues_SelectedIndexChanged.
                m_isCBWLoaded = False
                l_masterCBWValue = 0

                If (Not Link.MasterSiteReflector Is Nothing AndAlso _
                   Not Link.LocalSiteReflector Is Nothing AndAlso _
                   Not Link.RemoteSiteReflector Is Nothing) Then

                    l_CBWItems = Link.MasterSiteReflector.intersectCBWArrays(Link.LocalSiteReflector.AvailableChannelBandwidths, _
                                                                             Link.RemoteSiteReflector.AvailableChannelBandwidths)

                    ' The reflector holds bandwidth in units 1000 times those shown in the combo.
                    ' For example, 20000 becomes 20 after the division below, with the result
                    ' rounded into an Integer.
                    l_masterCBWValue = Link.MasterSiteReflector.CurrentChannelBandwidthValue

                    ' 2.6 start
                    l_masterCBWValue = l_masterCBWValue / 1000
                    ' 2.6 end

                    If (Not l_CBWItems Is Nothing AndAlso l_CBWItems.Count > 0) Then

                        ' The combo is cleared only when the intersection has items, so an empty
                        ' intersection keeps whatever entries were there before.
                        If (Me.cmbCBWValues.Items.Count > 0) Then
                            cmbCBWValues.Items.Clear()
                        End If

                        For l_i = 0 To l_CBWItems.Count - 1

                            l_cbwValue = l_CBWItems(l_i).CBWValue
                            l_cbwState = l_CBWItems(l_i).CBWState

                            If (GlobalMethods.IsNumeric(l_cbwValue)) Then
                                ' Only bandwidths that are already assigned or should be added are
                                ' offered, and none are added when there is no frequency manager.
                                If (l_cbwState = GlobalConsts.eCBWACSStates.eCBWACSStateShouldBeAdded OrElse _
                                    l_cbwState = GlobalConsts.eCBWACSStates.eCBWACSStateAlreadyAssigned) Then

                                    If (Not Link.FrequencyManager Is Nothing) Then
                                        Select Case Link.FrequencyManager.State
                                            Case CFrequencyManager.eStates.eStateInstallFreqMode
                                                ' In install-frequency mode only bandwidths already
                                                ' assigned are listed; in every other state both
                                                ' kinds are.
                                                If (l_cbwState = GlobalConsts.eCBWACSStates.eCBWACSStateAlreadyAssigned) Then
                                                    cmbCBWValues.Items.Add(l_cbwValue)
                                                End If
                                            Case Else
                                                cmbCBWValues.Items.Add(l_cbwValue)
                                        End Select
                                    End If


                                End If
                            End If
                        Next
                    End If

                    ' Items are boxed Integers, so Contains and SelectedItem match the master
                    ' value by numeric equality.
                    If Not cmbCBWValues.Items Is Nothing AndAlso cmbCBWValues.Items.Contains(l_masterCBWValue) Then
                        cmbCBWValues.SelectedItem = l_masterCBWValue
                        l_CBWisSet = True
                    End If

                End If

                Return l_CBWisSet

            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Reacts to a bandwidth choice by recomputing the frequency-manager state and rebuilding
        ''' the view. It does nothing until m_isCBWLoaded has been set elsewhere.
        ''' </summary>
        Private Sub cmbCBWValues_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If m_isCBWLoaded = False Then
                    Exit Sub
                End If

                Dim p_currentStatus As CFrequencyManager.eStates


                p_currentStatus = getCurrentStatus()
                prepareCurrentView(p_currentStatus)
                If (m_readOnlyMode OrElse Link.LocalProductId.IsFCCRestrictedUser) Then

                    ' Read-only and FCC-restricted users keep the channel list enabled for viewing
                    ' but cannot change it.
                    lstAvailableChannels.Enabled = True
                    lstAvailableChannels.IsReadOnly = True
                End If

                If (m_Operation = GlobalConsts.eOperation.eInstallFrequency AndAlso Not IsFccDfsProduct) Then
                    ' During install-frequency setup on a non-FCC-DFS product, a changed bandwidth
                    ' locks the DFS channel controls and shows the bandwidth icon until the change
                    ' is applied. The install-frequency panel is hidden either way.
                    If (cmbCBWValues.IsDirty) Then
                        cbxDFSChannels.Enabled = False
                        udDFSSpecific.Enabled = False
                        pnlCBWIcon.Visible = True
                    Else
                        pnlCBWIcon.Visible = False
                    End If

                    pnlInstallFreq.Visible = False
                End If
                AdjustRangeTooltip(udDFSSpecific)

            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adjusts a frequency-manager state for the bandwidth in the combo, for bandwidth-capable
        ''' products with a master reflector; otherwise p_state is returned unchanged. For example,
        ''' combo text "20" with that bandwidth already assigned turns WaitForCBWChange into
        ''' CentralFrequency.
        ''' </summary>
        Private Function combineCurrentStatus(ByVal p_state As CFrequencyManager.eStates) As CFrequencyManager.eStates
            Try
                Dim l_newState As CFrequencyManager.eStates
                Dim l_masterCBWValue As Integer
                Dim l_masterCBWState As GlobalConsts.eCBWACSStates

                l_newState = p_state

                If (Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported) Then

                    If (Not Link.MasterSiteReflector Is Nothing) Then

                        ' A non-numeric combo falls back to the master's current bandwidth, scaled
                        ' down by 1000 to combo units.
                        If GlobalMethods.IsNumeric(cmbCBWValues.Text) Then
                            l_masterCBWValue = Convert.ToInt32(cmbCBWValues.Text)
                        Else
                            l_masterCBWValue = Link.MasterSiteReflector.CurrentChannelBandwidthValue
                            l_masterCBWValue = l_masterCBWValue / 1000
                        End If


                        l_masterCBWState = Link.MasterSiteReflector.getCBWStateByValue(l_masterCBWValue)


                        ' An unconfigured bandwidth and one still to be added override any
                        ' incoming state.
                        If (l_masterCBWState = GlobalConsts.eCBWACSStates.eCBWACSStateNone) Then
                            l_newState = CFrequencyManager.eStates.eStateNoCBWIsConfigured
                        ElseIf (l_masterCBWState = GlobalConsts.eCBWACSStates.eCBWACSStateShouldBeAdded) Then
                            l_newState = CFrequencyManager.eStates.eStateWaitForCBWChange
                        ElseIf (l_masterCBWState = GlobalConsts.eCBWACSStates.eCBWACSStateAlreadyAssigned) Then

                            ' With the bandwidth assigned, waiting and dirty central-frequency
                            ' states settle to CentralFrequency. The other listed states, and any
                            ' unlisted one, pass through unchanged.
                            Select Case p_state
                                Case CFrequencyManager.eStates.eStateNoCBWIsConfigured
                                    l_newState = p_state
                                Case CFrequencyManager.eStates.eStateCentralFrequency
                                    l_newState = p_state
                                Case CFrequencyManager.eStates.eStateWaitForCBWChange
                                    l_newState = CFrequencyManager.eStates.eStateCentralFrequency
                                Case CFrequencyManager.eStates.eStateInstallFreqMode
                                    l_newState = p_state
                                Case CFrequencyManager.eStates.eStateDirtyCentralFrequency
                                    l_newState = CFrequencyManager.eStates.eStateCentralFrequency
                            End Select
                        End If
                    End If
                End If

                Return l_newState

            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return p_state
            End Try
        End Function

        ''' <summary>
        ''' Commits the chosen bandwidth, plus install or planning frequency where central frequency
        ''' is supported, to both site reflectors, then starts channel reselection or heads for the
        ''' summary. It returns False when the combo is not numeric or the user declines the prompt,
        ''' and True once the prompt is accepted. Whether the write succeeded is recorded in
        ''' m_CBWSetSuccessfully.
        ''' </summary>
        Private Function setChannelBandwidth() As Boolean
            Try
                Dim l_cbwValue As String
                Dim l_cbwToSet As Integer
                Dim l_ret As Boolean = False
                Dim l_promptCBWModification As Boolean = False
                Dim l_dfsToSet As Integer
                Dim l_setDFSNeeded As Boolean = False

                m_CBWSetSuccessfully = False
                ' Both flags are reset, so only calls made during this commit, or the non-DFS
                ' branch below, can set them.
                m_jumpToSummaryPage = False

                If (GlobalMethods.IsNumeric(cmbCBWValues.Text)) Then

                    l_promptCBWModification = promptCBWModificationMessage()

                    If (l_promptCBWModification) Then


                        If (Not chkAutoChannelSelection.Checked) Then

                            If Not GlobalMethods.IsNumeric(cbxDFSChannels.Text) Then
                                ' With manual channel selection, the channel is formatted to three
                                ' decimals, so 5.18 becomes "5.180". The DFS dropdown is used when
                                ' numeric, otherwise the specific up-down value.
                                l_cbwValue = String.Format("{0:0.000}", udDFSSpecific.Value)
                            Else
                                l_cbwValue = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                            End If

                            checkSpecificChannel(l_cbwValue)

                        End If


                        ' Converts combo units back to reflector units, so "20" becomes 20000, the
                        ' inverse of the division in loadCBWValues.
                        l_cbwToSet = Convert.ToInt32(cmbCBWValues.Text) * 1000


                        'RMC-SW-FCC-DFS-005-c
                        If CentralFrequencySupported Then


                            ' In frequency planning the frequency comes from the specific up-down
                            ' when visible, else the dropdown, times 1000 (5.18 gives 5180).
                            ' Otherwise it comes from the install-frequency box when shown, or the
                            ' master's current air frequency unchanged.
                            If (m_Operation = GlobalConsts.eOperation.eFrequencyPlanning) Then
                                If udDFSSpecific.Visible Then
                                    l_dfsToSet = Convert.ToInt32(udDFSSpecific.Value * 1000)
                                Else
                                    l_dfsToSet = Convert.ToInt32(Convert.ToDouble(cbxDFSChannels.Text) * 1000)
                                End If

                            Else
                                If pnlInstallFreq.Visible Then
                                    l_dfsToSet = Convert.ToInt32(nudInstallFreq.Value * 1000)
                                Else
                                    l_dfsToSet = Link.MasterSiteReflector.CurrentAirFrequency
                                End If
                            End If

                            If (IsFccDfsProduct AndAlso m_Operation <> GlobalConsts.eOperation.eFrequencyPlanning) Then

                                If Not IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, l_dfsToSet.ToString) Then

                                    ' For FCC-DFS products outside planning, a frequency that does
                                    ' not fit the chosen bandwidth is replaced by the first
                                    ' default frequency for the current community.
                                    l_dfsToSet = Link.FrequencyManager.GetDefaultFrequenciesValues(Community)(0)
                                End If

                            End If

                            ' Both sites receive the same bandwidth and frequency, remote before
                            ' local.
                            Link.RemoteSiteReflector.SetInstallAndCBWValue(l_cbwToSet, l_dfsToSet)
                            Link.LocalSiteReflector.SetInstallAndCBWValue(l_cbwToSet, l_dfsToSet)

                            If IsFccDfsProduct Then

                                ' FCC-DFS products reset desired trunks and rate index to zero on
                                ' both sites along with the bandwidth change.
                                Link.RemoteSiteReflector.DesiredTrunks = 0
                                Link.LocalSiteReflector.DesiredTrunks = 0
                                Link.RemoteSiteReflector.DesiredRateIndex = 0
                                Link.LocalSiteReflector.DesiredRateIndex = 0

                            End If

                            l_ret = Link.RemoteSiteReflector.setObjData()

                            ' And, not AndAlso, so the local site is written even when the remote
                            ' write fails; l_ret is True only if both succeed.
                            l_ret = l_ret And Link.LocalSiteReflector.setObjData()

                            If l_ret Then 'to set initial length value

                                ' After a successful write, the current values become the
                                ' controls' initial values, so they no longer read as dirty.
                                cmbCBWValues.updateInitialValue(cmbCBWValues.Text)

                                If m_Operation = GlobalConsts.eOperation.eFrequencyPlanning Then
                                    udDFSSpecific.IsDirty = False
                                    cbxDFSChannels.IsDirty = False
                                Else

                                    If (nudInstallFreq.IsDirty) Then

                                        ' The install frequency is stored back in display units,
                                        ' so 5180 becomes 5.18.
                                        nudInstallFreq.UpdateInitialValue(l_dfsToSet / 1000)


                                    End If
                                End If

                            End If
                            'RMC-SW-FCC-DFS-005-e
                        Else
                            If (Not Link.LocalSiteReflector Is Nothing) Then
                                ' Without central-frequency support, only the bandwidth value is
                                ' written to each reflector.
                                Link.LocalSiteReflector.CurrentChannelBandwidthValue = l_cbwToSet
                            End If
                            If (Not Link.RemoteSiteReflector Is Nothing) Then
                                Link.RemoteSiteReflector.CurrentChannelBandwidthValue = l_cbwToSet
                            End If
                            l_ret = Link.RemoteSiteReflector.setObjData()

                            l_ret = l_ret And Link.LocalSiteReflector.setObjData()

                            If l_ret Then 'to set initial length value
                                cmbCBWValues.updateInitialValue(cmbCBWValues.Text)
                            End If
                        End If

                        m_CBWSetSuccessfully = l_ret
                        ' Resynchronization flags are raised whether or not the writes succeeded.
                        m_ACSReSynchOn = True


                        m_reSynchOccurred = True

                        If IsFccDfsProduct Then
                            'not to show summary page again, and only single trunk product
                            If (Not m_jumpToSummaryPage) Then

                                ' In planning, DFS channels are set before the install-frequency
                                ' adjustment and parameter update. Outside planning, channels are
                                ' reset only when the channel list changed; reselection and its
                                ' timer run in both cases.
                                If (m_Operation = GlobalConsts.eOperation.eFrequencyPlanning) Then

                                    setDFSChannels()
                                    PerformInstallFreqAdjustment()
                                    SetParams()

                                ElseIf isChannelListChanged() Then
                                    setDFSChannels()
                                End If

                                startReselectChannel()
                                runReselectTimer()

                            Else
                                ' When a summary jump was requested, summary details are hidden
                                ' and the DFS page is disabled instead of reselecting.
                                m_hideSummaryDetails = True
                                disableDFSWizardPage(False)
                            End If

                            ' FCC-DFS products resynchronize the local reflector on both paths.
                            Link.LocalSiteReflector.Resynchronize()

                        Else
                            If m_Operation = GlobalConsts.eOperation.eFrequencyPlanning AndAlso Not m_jumpToSummaryPage Then
                                setDFSChannels()
                                ' A one-second pause separates setting the DFS channels from the
                                ' install-frequency adjustment.
                                Sleep(1000)
                                PerformInstallFreqAdjustment()
                                SetParams()
                                startReselectChannel()
                                runReselectTimer()

                                MoveToMode(False)
                            Else
                                ' Outside planning, or when a summary jump was already requested,
                                ' non-DFS products skip reselection and go to the summary with DFS
                                ' disabled.
                                m_hideSummaryDetails = True
                                m_jumpToSummaryPage = True
                                disableDFSWizardPage(False)
                                MoveToMode(False)

                            End If

                        End If


                        ' True here means the commit ran, not that both writes succeeded; that
                        ' outcome is in m_CBWSetSuccessfully.
                        l_ret = True
                    Else
                        l_ret = False
                    End If

                Else
                    l_ret = False
                End If

                Return l_ret
            Catch l_ex As Exception
                ErrorLogger.addToLog(l_ex.StackTrace, l_ex.Message)
                Return False
            End Try
        End Function

    End Class
End Namespace
