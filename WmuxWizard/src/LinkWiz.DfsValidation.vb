' Validates the DFS channel page of the link wizard, pushes the checked channel list to both link
' sites, and runs the timed "reselect channel" phase that follows a channel change.
' validateDFSChannelsPage reads the frequency manager state, the channel combo, the manual spinner
' and the checked list, and returns one eValidityErrors code. startReselectChannel prepares the UI
' and must be followed by runReselectTimer to start the timer. Each tick then advances counters
' until stopReselectChannel restores the page through abortReselectChannel. When a rate page is
' waiting, stopReselectChannel also applies the rate through updateBasicData and jumps to the next
' services page.
#Region " Imports "

Imports WmuxBusinessLogic
Imports WmuxCommonCS.ErrorLogger
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxDALCommon.EnumUtils
Imports WmuxDALIntefaces
Imports BraveRo
Imports XPanderControl
Imports System.ComponentModel

#End Region

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region " Constants "

#End Region

#Region " Private Variables "

#End Region

#Region " Public Properties "

#End Region

    '---------------------------------------------------------------------------------------------
#Region " DFS "


    ''' <summary>
    ''' Returns one eValidityErrors code for the DFS page, and any exception yields eGeneralError.
    ''' If Link.FrequencyManager is Nothing, no state branch runs and the result stays
    ''' eGeneralError, which the bandwidth block below also leaves untouched.
    ''' </summary>
    Private Function validateDFSChannelsPage() As eValidityErrors
        Try
            Dim result As eValidityErrors = eValidityErrors.eGeneralError

            Dim m_dfsChannelStr As String = String.Empty
            Dim m_ChangesOccured As Boolean
            Dim channelIsAvailable As Boolean
            Dim nu As Decimal
            Dim intNu As Integer

            ' Answering No to the ETSI DFS warning ends validation at once, before any channel
            ' checks.
            If HandleWarningForDFSChannelsETSI() = Windows.Forms.DialogResult.No Then Return eValidityErrors.eETSIWarning

            If Not Link.FrequencyManager Is Nothing Then

                ' Checking the validity of the installation/operational DFS channel.
                Select Case getCurrentStatus()

                    ' A non-numeric combo text means the channel comes from the manual spinner, so
                    ' both the value and the dirty flag are taken from udDFSSpecific. The value is
                    ' formatted to three decimals, e.g. 5.5 becomes "5.500", before it is looked
                    ' up in the checked list.
                    Case CFrequencyManager.eStates.NOTAVAILABLE

                        If Not IsNumeric(cbxDFSChannels.Text) Then
                            m_dfsChannelStr = String.Format("{0:0.000}", udDFSSpecific.Value)
                            m_ChangesOccured = udDFSSpecific.IsDirty
                        Else
                            m_dfsChannelStr = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                            m_ChangesOccured = cbxDFSChannels.IsDirty
                        End If

                        ' With the channel list shown, FCC products need at least one checked
                        ' channel and other products at least two. For example, a non-FCC product
                        ' with one checked channel gets eUnValidNumberOfChannels before the
                        ' selected channel is looked at.
                        If lstAvailableChannels.Visible Then
                            channelIsAvailable = checkChannelAvailablity(m_dfsChannelStr)
                            If IsFccDfsProduct Then
                                If lstAvailableChannels.CheckedItems.Count < 1 Then
                                    result = eValidityErrors.eUnValidNumberOfChannels
                                ElseIf m_Operation = eOperation.INSTALLATION Then
                                    If Not channelIsAvailable Then
                                        result = eValidityErrors.eInstallationChannelUnChecked
                                    ElseIf m_ChangesOccured Then

                                        If Not IsNumeric(cbxDFSChannels.Text) Then
                                            result = eValidityErrors.eManualValidity
                                        Else
                                            result = eValidityErrors.eValid
                                        End If

                                    Else
                                        result = eValidityErrors.eValidNoChange
                                    End If
                                Else
                                    ' Outside installation, an FCC product rejects an unchecked
                                    ' operating channel only for SUII users. Any user skips this
                                    ' check when the bandwidth combo was changed.
                                    If Link.LocalProductId.UserType = eUserType.SUII AndAlso Not channelIsAvailable AndAlso Not cmbCBWValues.IsDirty Then
                                        result = eValidityErrors.eOperatingChannelUnChecked
                                    ElseIf m_ChangesOccured Then
                                        result = eValidityErrors.eValid
                                    Else
                                        result = eValidityErrors.eValidNoChange
                                    End If
                                End If
                            Else
                                If lstAvailableChannels.CheckedItems.Count < 2 Then
                                    result = eValidityErrors.eUnValidNumberOfChannels
                                ElseIf m_Operation = eOperation.INSTALLATION Then
                                    If Not channelIsAvailable Then
                                        result = eValidityErrors.eInstallationChannelUnChecked
                                    ElseIf m_ChangesOccured Then

                                        If Not IsNumeric(cbxDFSChannels.Text) Then
                                            result = eValidityErrors.eManualValidity
                                        Else
                                            result = eValidityErrors.eValid
                                        End If

                                    Else
                                        result = eValidityErrors.eValidNoChange
                                    End If
                                Else
                                    ' Outside installation, a changed bandwidth also lets an
                                    ' unchecked operating channel pass here.
                                    If Not channelIsAvailable AndAlso Not cmbCBWValues.IsDirty Then
                                        result = eValidityErrors.eOperatingChannelUnChecked
                                    ElseIf m_ChangesOccured Then
                                        result = eValidityErrors.eValid
                                    Else
                                        result = eValidityErrors.eValidNoChange
                                    End If
                                End If
                            End If

                        Else
                            ' With the channel list hidden, only whether the channel value changed
                            ' decides the result.
                            If m_ChangesOccured Then
                                result = eValidityErrors.eValid
                            Else
                                result = eValidityErrors.eValidNoChange
                            End If
                        End If

                    Case CFrequencyManager.eStates.SINGLEFREQUENCY

                        If Not IsNumeric(cbxDFSChannels.Text) Then
                            m_dfsChannelStr = String.Format("{0:0.000}", udDFSSpecific.Value)
                            m_ChangesOccured = udDFSSpecific.IsDirty
                        Else
                            m_dfsChannelStr = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                            m_ChangesOccured = cbxDFSChannels.IsDirty
                        End If

                        ' In single-frequency state, the channel checks run only when automatic
                        ' channel selection is on and the list is visible. Otherwise the page is
                        ' treated as manual.
                        If lstAvailableChannels.Visible AndAlso chkAutoChannelSelection.Checked Then
                            channelIsAvailable = checkChannelAvailablity(m_dfsChannelStr)

                            ' Unlike NOTAVAILABLE, this branch always requires two checked
                            ' channels and has no FCC or SUII exceptions.
                            If lstAvailableChannels.CheckedItems.Count < 2 Then
                                result = eValidityErrors.eUnValidNumberOfChannels
                            ElseIf m_Operation = eOperation.INSTALLATION Then
                                If Not channelIsAvailable Then
                                    result = eValidityErrors.eInstallationChannelUnChecked
                                ElseIf m_ChangesOccured Then

                                    If Not IsNumeric(cbxDFSChannels.Text) Then
                                        result = eValidityErrors.eManualValidity
                                    Else
                                        result = eValidityErrors.eValid
                                    End If

                                Else
                                    result = eValidityErrors.eValidNoChange
                                End If
                            Else
                                If Not channelIsAvailable Then
                                    result = eValidityErrors.eOperatingChannelUnChecked
                                ElseIf m_ChangesOccured Then
                                    result = eValidityErrors.eValid
                                Else
                                    result = eValidityErrors.eValidNoChange
                                End If
                            End If

                        Else
                            result = eValidityErrors.eManualValidity
                        End If

                    Case CFrequencyManager.eStates.MULTIFREQUENCY

                        result = eValidityErrors.eManualValidity

                    ' In manual-channel state, no list checks are made. The result depends only on
                    ' whether the active input, spinner or combo, was edited.
                    Case CFrequencyManager.eStates.MANUALCHANNEL

                        If Not IsNumeric(cbxDFSChannels.Text) Then
                            m_ChangesOccured = udDFSSpecific.IsDirty
                        Else
                            m_ChangesOccured = cbxDFSChannels.IsDirty
                        End If

                        If m_ChangesOccured Then
                            result = eValidityErrors.eValid
                        Else
                            result = eValidityErrors.eValidNoChange
                        End If

                    Case CFrequencyManager.eStates.UNINITIALIZED

                        result = eValidityErrors.eGeneralError

                End Select

            End If

            ' The bandwidth checks run only when the combo is visible and no channel error was
            ' found. A dirty bandwidth turns eValid, eValidNoChange or eManualValidity into
            ' eCBWDirty.
            If cmbCBWValues.Visible Then
                Select Case result
                    Case eValidityErrors.eInstallationChannelUnChecked, _
                         eValidityErrors.eOperatingChannelUnChecked, _
                         eValidityErrors.eChannelOutOfRange, _
                         eValidityErrors.eGeneralError, _
                         eValidityErrors.eUnValidNumberOfChannels
                        ' nothing
                    Case Else

                        If cmbCBWValues.IsDirty Then
                            result = eValidityErrors.eCBWDirty
                        End If

                        ' Builds the frequency to test against the bandwidth. During installation
                        ' it is the spinner or combo value. Outside installation it is set only
                        ' when the bandwidth changed: the install-frequency spinner if its panel
                        ' is shown, else the master site's current air frequency. Here the
                        ' frequency is the plain ToString of the value, not the three-decimal form
                        ' used above.
                        If CentralFrequencySupported Then
                            m_dfsChannelStr = String.Empty

                            If m_Operation = eOperation.INSTALLATION Then
                                If udDFSSpecific.Visible Then
                                    nu = udDFSSpecific.Value
                                    m_dfsChannelStr = nu.ToString
                                Else
                                    m_dfsChannelStr = cbxDFSChannels.Text
                                End If
                            Else
                                If cmbCBWValues.IsDirty Then
                                    If pnlInstallFreq.Visible Then
                                        nu = nudInstallFreq.Value
                                        m_dfsChannelStr = nu.ToString
                                    Else
                                        intNu = Link.MasterSiteReflector.CurrentAirFrequency
                                        m_dfsChannelStr = intNu.ToString
                                    End If
                                End If
                            End If

                            ' An empty frequency skips the test. FCC products are tested only
                            ' during installation. A failed test replaces the result with
                            ' eIncompatibleInstallCBW and records the pair through
                            ' SetIncompatibleInstallFreqAndCBW.
                            If Not m_dfsChannelStr.Equals(String.Empty) AndAlso _
                                ((Not IsFccDfsProduct) OrElse (IsFccDfsProduct AndAlso m_Operation = eOperation.INSTALLATION)) Then
                                If Not IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, m_dfsChannelStr) Then
                                    result = eValidityErrors.eIncompatibleInstallCBW
                                    SetIncompatibleInstallFreqAndCBW(cmbCBWValues.Text, m_dfsChannelStr)
                                End If
                            End If

                        End If

                End Select
            End If

            Return result

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return eValidityErrors.eGeneralError
        End Try

    End Function

    ''' <summary>
    ''' Reports whether the checked channel list was edited. An exception is logged and treated as
    ''' no change.
    ''' </summary>
    Private Function isChannelListChanged() As Boolean
        Try
            Return lstAvailableChannels.IsDirty
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends the checked state of every listed channel to both sites and saves it. Nothing is sent
    ''' when the list or its items are missing or empty.
    ''' </summary>
    Private Sub setDFSChannels()
        Try
            Dim alChanData As System.Collections.Generic.SortedList(Of Integer, Integer)
            Dim chanNum As Integer
            alChanData = New System.Collections.Generic.SortedList(Of Integer, Integer)
            Dim result As Boolean = False

            If lstAvailableChannels Is Nothing Then Return
            If lstAvailableChannels.Items Is Nothing Then Return
            If Not lstAvailableChannels.Items.Count > 0 Then Return

            ' Maps each channel's ChannelIndex to 1 when checked and 0 when not. SortedList.Add
            ' throws on a repeated index, so a duplicate ends the method in the catch before
            ' anything is sent.
            For Each itm As ListViewItem In lstAvailableChannels.Items
                If itm.Checked Then chanNum = 1 Else chanNum = 0
                alChanData.Add(CType(itm.Tag, Global.WmuxBusinessLogic.CChannelData).ChannelIndex, chanNum)
            Next

            ' The same map goes to the remote site first, then to the local site.
            Link.RemoteSiteReflector.SetChannelsOperState(alChanData)
            Link.LocalSiteReflector.SetChannelsOperState(alChanData)

            ' The VB And operator does not short-circuit, so the local site's setObjData still
            ' runs when the remote one fails. The list refresh and the refresh interrupt happen
            ' only when both saves succeed.
            result = Link.RemoteSiteReflector.setObjData()
            result = result And Link.LocalSiteReflector.setObjData()

            If result Then
                lstAvailableChannels.RefreshList()
                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eBLInt_RefreshDFSChannelsList, Nothing, eCommunityType.eNone)
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the given channel text names a checked item. Nothing or an empty
    ''' string returns False without querying the list.
    ''' </summary>
    Private Function checkChannelAvailablity(ByVal p_channel As String) As Boolean
        Try
            Dim retVal As Boolean = False

            If Not (p_channel Is Nothing) AndAlso Not p_channel.Equals("") Then
                retVal = lstAvailableChannels.CheckedItem(p_channel)
            End If

            Return retVal
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Reselect channel timer "

    ''' <summary>
    ''' Runs on every timer tick, which startReselectChannel sets to 1500 ms, while the reselect
    ''' phase is active. It updates the status label and progress bar and decides when the phase
    ''' ends. Nothing happens on a tick when BasicDataObj is missing.
    ''' </summary>
    Private Sub tmrReselectChannel_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrReselectChannel.Tick
        Try
            Dim statusStringToDisplay As String = ""
            Dim statusText As String = ""
            Dim frequencyStr As String = ""

            If Not Link.BasicDataObj Is Nothing Then

                If Not lblLinkStatus.Text Is Nothing Then
                    statusText = lblLinkStatus.Text
                End If

                ' The displayed frequency comes from the link's basic data, falling back to the
                ' combo text when that is empty.
                If Link.BasicDataObj.Details.Freq Is Nothing OrElse _
                   Link.BasicDataObj.Details.Freq.Equals("") Then
                    frequencyStr = cbxDFSChannels.Text
                Else
                    frequencyStr = Link.BasicDataObj.Details.Freq
                End If

                If frequencyStr Is Nothing Then frequencyStr = ""

                ' m_configCounter goes back to 0 once past the threshold and otherwise counts
                ' every tick. It is not read elsewhere in this method.
                If m_configCounter > &H7FFFFFFFFFFFFF9B Then m_configCounter = 0 Else m_configCounter += 1

                If InstallationAvailable() Then

                    ' The install counter counts only ticks on which installation is available.
                    ' After the reset it is still incremented, so it resumes at 1.
                    If m_installCounter > &H7FFFFFFFFFFFFF9B Then m_installCounter = 0
                    m_installCounter += 1
                    statusStringToDisplay = ST_RESYNCH

                    ' Counting from 0 at start, InterruptServices fires once on the 6th
                    ' installation tick, guarded by m_wereServicesUpdated. The 13th tick, about
                    ' 19.5 s at 1500 ms, clears the resync flag, stops the phase and updates the
                    ' operating channel.
                    If m_installCounter > 12 Then
                        '
                        ' after 12 ticks time out occurred.
                        '
                        m_ACSReSynchOn = False

                        stopReselectChannel()

                        updateOperatingChannel()
                    ElseIf m_installCounter > 5 Then
                        If Not m_wereServicesUpdated Then
                            m_wereServicesUpdated = True
                            InterruptServices()
                        End If
                    End If

                ElseIf ConfigurationAvailable() Then

                    ' On ticks where configuration is available, services are interrupted once on
                    ' the 2nd tick and the phase stops on the 4th.
                    If m_activeCounter > &H7FFFFFFFFFFFFF9B Then m_activeCounter = 0 Else m_activeCounter += 1

                    statusStringToDisplay = ST_LINKACTIVE
                    If m_activeCounter > 3 Then

                        m_ACSReSynchOn = False
                        statusStringToDisplay = ST_LINKACTIVE

                        stopReselectChannel()
                        updateOperatingChannel()

                    ElseIf m_activeCounter > 1 Then
                        If Not m_wereServicesUpdated Then
                            m_wereServicesUpdated = True
                            InterruptServices()
                        End If
                    End If

                Else

                    ' When neither mode is available, the label follows the link status. Probing
                    ' and transmitting show the frequency in GHz, and other statuses leave the
                    ' label empty.
                    Select Case Link.BasicDataObj.LinkStatus
                        Case eLinkStatus.PROBING
                            statusStringToDisplay = ST_PROBING + " " + frequencyStr + " " + GHz
                        Case eLinkStatus.SCANNING
                            statusStringToDisplay = ST_SCANNING
                        Case eLinkStatus.TRANSMITTING
                            statusStringToDisplay = ST_TRANSMITTING + " " + frequencyStr + " " + GHz
                        Case eLinkStatus.LINKDOWN
                            statusStringToDisplay = ST_LINKDOWN
                    End Select
                End If


                ' The label is written only when its text differs from the new status.
                If Not statusText.Equals(statusStringToDisplay) Then
                    lblLinkStatus.Text = statusStringToDisplay
                End If

                ' The bar restarts from 0 once full, so it cycles for as long as the phase runs.
                If pbReselectChannel.Value >= pbReselectChannel.Maximum Then
                    pbReselectChannel.Value = 0
                Else
                    pbReselectChannel.Value += m_progressBarUnit
                End If

            Else
                ' Reselect channel cannot locate BasicData
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the reselect phase: locks the wizard buttons and the page, shows the progress bar
    ''' and status label, and resets all counters. It does nothing while the timer is already
    ''' running.
    ''' </summary>
    Private Sub startReselectChannel()
        Try
            If Not tmrReselectChannel.Enabled Then

                enableWizardButtons(False, False, True)

                wpDFSChannels.Enabled = False

                pbReselectChannel.Enabled = True
                lblLinkStatus.Enabled = True

                pbReselectChannel.Visible = True

                ' Select All and Clear All are hidden while the progress bar is shown.
                If lstAvailableChannels.Visible Then
                    btnSelectAll.Visible = Not pbReselectChannel.Visible
                    btnClearAll.Visible = Not pbReselectChannel.Visible
                End If

                lblLinkStatus.Visible = True
                lblLinkStatus.Text = ST_RESYNCH

                ' Configuration gets a bar maximum of 200 and other operations get 15. The bar
                ' advances by m_progressBarUnit per tick in tmrReselectChannel_Tick.
                If m_Operation = eOperation.CONFIGURATION Then
                    pbReselectChannel.Maximum = 200
                Else
                    pbReselectChannel.Maximum = 15
                End If
                pbReselectChannel.Value = 0

                m_installCounter = 0
                m_configCounter = 0
                m_activeCounter = 0

                m_wereServicesUpdated = False

                ' The interval is set but the timer is left stopped. runReselectTimer must be
                ' called afterwards to start the ticks.
                tmrReselectChannel.Interval = 1500
                tmrReselectChannel.Enabled = False

                pbReselectChannel.Show()
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the reselect timer if it is not already running, so repeated calls do not restart it.
    ''' </summary>
    Private Sub runReselectTimer()
        Try
            If Not tmrReselectChannel.Enabled Then
                tmrReselectChannel.Start()
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the reselect phase only while the timer runs. abortReselectChannel disables the timer
    ''' first, so a second call does nothing.
    ''' </summary>
    Private Sub stopReselectChannel()
        Try
            If tmrReselectChannel.Enabled Then
                Dim wp_num As Integer
                Dim wp_name As String

                abortReselectChannel()

                If IduExist Then InterruptServices()

                ' When a rate page is waiting, the rate is applied, then the next page is chosen
                ' in this order of preference: HSS, no IDU, VsAccess, TDM with MC, else ARA
                ' services. Each choice loads its page before the jump.
                If m_ratePageOnWait Then
                    m_ratePageOnWait = False

                    updateBasicData()

                    If HSSSupported Then
                        wp_num = getWizardPageIndex(wpHSS, False)
                        wp_name = wpHSS.Name

                        RaiseEvent LoadHSSSettings()

                    ElseIf Not IduExist Then
                        wp_num = getWizardPageIndex(Nothing, True)
                        wp_name = String.Empty

                    ElseIf VsAccessProduct Then
                        wp_num = getWizardPageIndex(wpMCServices, False)
                        wp_name = wpMCServices.Name

                        RaiseEvent LoadServices()

                    ElseIf TdmTypeSupportedWithMC Then
                        RemoveOldServicesPages()
                        wp_num = getWizardPageIndex(wpMCServices, False)
                        wp_name = wpMCServices.Name

                        RaiseEvent LoadServices()

                    Else
                        wp_num = getWizardPageIndex(wpARAServices, False)
                        wp_name = wpARAServices.Name

                        loadARAServicesPage()

                        Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eBLInt_UpdateARA, Nothing, eCommunityType.eNone)

                    End If

                    ' Jumps to the chosen page, sets its banner and marks the wizard as loaded.
                    Me.WizardControl.JumpToPage(wp_num)

                    SetBannerBitmapOnWizardPage(wp_name)
                    Loaded = True

                End If
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the page to its state before the reselect phase and stops the timer. Each control
    ''' is checked for Nothing first, and all counters and the services flag are reset.
    ''' </summary>
    Private Sub abortReselectChannel()
        Try
            If Not Me.WizardControl Is Nothing Then
                enableWizardButtons(True, True, True)
            End If

            If Not wpDFSChannels Is Nothing Then
                wpDFSChannels.Enabled = True
            End If

            If Not pbReselectChannel Is Nothing Then
                pbReselectChannel.Enabled = False

                pbReselectChannel.Visible = False
            End If

            If Not lblLinkStatus Is Nothing Then

                lblLinkStatus.Enabled = False

                lblLinkStatus.Visible = False
                lblLinkStatus.Text = ""
            End If

            If Not tmrReselectChannel Is Nothing Then
                tmrReselectChannel.Enabled = False
            End If

            If lstAvailableChannels.Visible Then
                btnSelectAll.Visible = True
                btnClearAll.Visible = True
            End If

            m_installCounter = 0
            m_configCounter = 0
            m_activeCounter = 0

            m_wereServicesUpdated = False

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Enable/disable controls (warning sign)"

    ''' <summary>
    ''' Greys the channel list while the page is disabled. On enable, the window colour returns only
    ''' when automatic channel selection is checked, so a manual-mode list stays grey.
    ''' </summary>
    Private Sub wpDFSChannels_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wpDFSChannels.EnabledChanged
        If wpDFSChannels.Enabled Then
            If Not lstAvailableChannels Is Nothing AndAlso chkAutoChannelSelection.Checked Then
                lstAvailableChannels.BackColor = System.Drawing.SystemColors.Window
            End If
        Else
            If Not lstAvailableChannels Is Nothing Then
                lstAvailableChannels.BackColor = System.Drawing.SystemColors.Control
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the manual spinner disabled outside installation when the frequency manager state is
    ''' NOTAVAILABLE. Setting Enabled to False raises this event again, but it then takes the
    ''' disabled path and stops.
    ''' </summary>
    Private Sub udDFSSpecific_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If udDFSSpecific.Enabled Then
                If Not Link.FrequencyManager Is Nothing Then
                    If Link.FrequencyManager.State = CFrequencyManager.eStates.NOTAVAILABLE AndAlso Not m_Operation = eOperation.INSTALLATION Then
                        udDFSSpecific.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a default rate on the target and shows a modal progress form while it is evaluated, but
    ''' only when installation is available. The form stays disabled for the duration and is
    ''' re-enabled on every path, including an exception.
    ''' </summary>
    Friend Sub updateBasicData()
        Try

            Dim useDefaultRate As Boolean = False
            Dim CBW As String
            Dim rate As String
            Dim wasSet As Boolean

            If InstallationAvailable() Then

                Me.Enabled = False

                m_bChangingRate = True

                ' When the product supports bandwidth selection and a master site exists, the rate
                ' shown is the one matching index 2 for the master's current bandwidth, and the
                ' default rate is requested. Otherwise the 12 Mbps value is used for both.
                If Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported AndAlso Not Link.MasterSiteReflector Is Nothing Then
                    ' CBW is supported in the Storm
                    ' Set desired rate into MSE

                    CBW = "2"
                    rate = CCBWRateWrapper.GetRateValueByIndex(Link.MasterSiteReflector.CurrentChannelBandwidthValue, 2).ToString
                    useDefaultRate = True

                Else

                    CBW = RATE_VALUE_12Mbps
                    rate = CBW
                    useDefaultRate = False

                End If

                wasSet = False
                wasSet = setDesiredRateIntoTarget(0, CBW, useDefaultRate)

                ' ShowDialog blocks until the progress form closes. The form is then disposed and
                ' the m_bChangingRate flag is cleared.
                m_mainProgressBar = New ProgressFrm(RATE_EVALUATION_PREFIX_STR & rate & RATE_EVALUATION_POSTFIX_STR, 10)
                m_mainProgressBar.ShowDialog(Me)
                m_mainProgressBar.Dispose()
                m_mainProgressBar = Nothing
                m_bChangingRate = False

                Me.Enabled = True

            End If

            Me.Enabled = True


        Catch ex As Exception
            Me.Enabled = True
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region

#Region " ARA "

    ''' <summary>
    ''' Shows the DFS indicator while radar detection is on.
    ''' </summary>
    Private Sub m_pfrequencyManager_radarDetectionOn()
        picDFS.Visible = True
    End Sub

    ''' <summary>
    ''' Hides the DFS indicator when radar detection turns off.
    ''' </summary>
    Private Sub m_pfrequencyManager_radarDetectionOff()
        picDFS.Visible = False
    End Sub

#End Region

End Class
