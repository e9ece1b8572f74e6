' Runs the DFS channel page of the link wizard: it checks the page's channel, frequency and
' bandwidth input, writes the channel selection to both sites, and shows progress while the link
' resynchronises. validateDFSChannelsPage first runs the ETSI warning, then picks a result code by
' frequency-manager state, then lets the bandwidth checks override it. setDFSChannels sends the
' checked-channel map to the remote and local reflectors. The reselect flow needs a set order:
' startReselectChannel prepares the UI and counters, runReselectTimer starts the timer, the tick
' handler counts link states, and stopReselectChannel or abortReselectChannel restore the page.
' The counters and m_wereServicesUpdated are shared by these methods.
Imports WmuxWizard
Imports System.Threading
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.CComboBox.eEventType
Imports WmuxCommonCS.CCheckBox.eCheckBoxEventType
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxSnmpMng
Imports System.Timers
Imports System.ComponentModel

Namespace Global.WmuxWizard
Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    '#Region "Privates"










    '#End Region

    '#Region "Antenna Page related"
    Private Sub restoreChannelStatus()
        '       Channel info related data extraction
        Try

            ' Does nothing unless the user changed the channel list by hand. Each item's check
            ' state is then reset from the IsChannelChecked value in its CChannelData tag.
            If Me.m_channelsManuallyChanged Then

                For Each lvItem As ListViewItem In Me.lstAvailableChannels.Items
                    ' Items without a tag keep whatever check state they have now.
                    If Not (lvItem.Tag Is Nothing) Then
                        lvItem.Checked = CType(lvItem.Tag, CChannelData).IsChannelChecked
                    End If
                Next

                ' Clearing the flag means a second call does nothing until the list is edited by
                ' hand again.
                Me.m_channelsManuallyChanged = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Loads the configured frequency into both frequency controls and into m_initChannel, which
    ''' marks the starting point for later change checks.
    ''' </summary>
    Private Sub updateOperatingChannel()

        Try
            Me.cbxDFSChannels.set_VarValue(Link.BasicDataObj.Details.Freq)
            Me.udDFSSpecific.set_VarValue(Link.BasicDataObj.Details.Freq)
            Me.m_initChannel = Link.BasicDataObj.Details.Freq
            ' The dirty flags are cleared after the values are written, so validation treats the
            ' loaded frequency as unchanged (eValidNoChange) and not as a user edit.
            Me.udDFSSpecific.IsDirty = False
            Me.cbxDFSChannels.IsDirty = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns one validity code for the page. The ETSI warning runs first, then a code is chosen
    ''' by frequency-manager state, then the bandwidth checks may replace it. Any exception is
    ''' logged and gives eGeneralError.
    ''' </summary>
    Private Function validateDFSChannelsPage() As eValidityErrors
        Try
            ' The default holds when the frequency manager is Nothing or the state matches no
            ' Case, so a missing manager fails validation.
            Dim pageError As eValidityErrors = eValidityErrors.eGeneralError
            Dim manIntValue As String = String.Empty
            Dim manIntChanged As Boolean = False
            Dim checkAvail As Boolean
            ' If the user answers No to the ETSI channel warning, validation stops here with
            ' eETSIWarning before any other check.
            If (Me.HandleWarningForDFSChannelsETSI() = Windows.Forms.DialogResult.No) Then
                Return eValidityErrors.eETSIWarning
            End If

            If Not Link.FrequencyManager Is Nothing Then
                Dim currentState As CFrequencyManager.eStates = Me.getCurrentStatus()
                Select Case currentState
                    Case CFrequencyManager.eStates.eManual

                        ' A numeric combo text is the manual channel; otherwise the spin box value
                        ' is used. Either is formatted to three decimals (for example "5.8"
                        ' becomes "5.800") so it matches the list's channel strings. The dirty
                        ' flag is taken from whichever control supplied the value.
                        If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                            manIntValue = String.Format("{0:0.000}", Me.udDFSSpecific.Value)
                            manIntChanged = Me.udDFSSpecific.IsDirty
                        Else
                            manIntValue = String.Format("{0:0.000}", Convert.ToDouble(Me.cbxDFSChannels.Text))
                            manIntChanged = Me.cbxDFSChannels.IsDirty
                        End If

                        ' The channel-count and availability rules apply only while the channel
                        ' list is shown. With the list hidden, only the dirty flag decides between
                        ' eValid and eValidNoChange.
                        If Me.lstAvailableChannels.Visible Then
                            checkAvail = Me.checkChannelAvailablity(manIntValue)

                            ' FCC DFS products need at least one checked channel; the branch below
                            ' needs at least two. A count below the minimum is reported before
                            ' anything else.
                            If IsFccDfsProduct Then
                                If Me.lstAvailableChannels.CheckedItems.Count < 1 Then
                                    pageError = eValidityErrors.eUnValidNumberOfChannels

                                ElseIf Me.m_Operation = eOperation.eInstallation Then
                                    ' During installation the operating channel must be one of the
                                    ' checked channels. A changed value whose combo text is not
                                    ' numeric (it came from the spin box) gives eManualValidity
                                    ' and not eValid.
                                    If Not checkAvail Then
                                        pageError = eValidityErrors.eInstallationChannelUnChecked
                                    ElseIf manIntChanged Then
                                        If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                                            pageError = eValidityErrors.eManualValidity
                                        Else
                                            pageError = eValidityErrors.eValid
                                        End If
                                    Else
                                        pageError = eValidityErrors.eValidNoChange
                                    End If
                                Else 'eConfiguration
                                    ' In FCC configuration, only a factory user can get
                                    ' eOperatingChannelUnChecked.
                                    If Link.LocalProductId.UserType = eUserType.eFactory AndAlso Not checkAvail AndAlso Not cmbCBWValues.IsDirty Then 'for configuration
                                        pageError = eValidityErrors.eOperatingChannelUnChecked
                                    ElseIf manIntChanged Then
                                        pageError = eValidityErrors.eValid
                                    Else
                                        pageError = eValidityErrors.eValidNoChange
                                    End If
                                End If

                            Else    'Not IsFccDfsProduct
                                If Me.lstAvailableChannels.CheckedItems.Count < 2 Then
                                    pageError = eValidityErrors.eUnValidNumberOfChannels
                                ElseIf Me.m_Operation = eOperation.eInstallation Then
                                    If Not checkAvail Then
                                        pageError = eValidityErrors.eInstallationChannelUnChecked
                                    ElseIf manIntChanged Then
                                        If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                                            pageError = eValidityErrors.eManualValidity
                                        Else
                                            pageError = eValidityErrors.eValid
                                        End If
                                    Else
                                        pageError = eValidityErrors.eValidNoChange
                                    End If
                                Else    'eConfiguration
                                    ' Outside FCC, an unchecked operating channel is an error for
                                    ' any user during configuration, unless the bandwidth combo
                                    ' has been changed.
                                    If Not checkAvail AndAlso Not cmbCBWValues.IsDirty Then 'for configuration
                                        pageError = eValidityErrors.eOperatingChannelUnChecked
                                    ElseIf manIntChanged Then
                                        pageError = eValidityErrors.eValid
                                    Else
                                        pageError = eValidityErrors.eValidNoChange
                                    End If
                                End If
                            End If
                        Else
                            If manIntChanged Then
                                pageError = eValidityErrors.eValid

                            Else
                                pageError = eValidityErrors.eValidNoChange
                            End If
                        End If

                    ' In this state the list rules run only if automatic channel selection is on
                    ' and the list is shown; otherwise the result is eManualValidity.
                    Case CFrequencyManager.eStates.eAuto_Apply_ETSI_Restrictions
                        If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                            manIntValue = String.Format("{0:0.000}", Me.udDFSSpecific.Value)
                            manIntChanged = Me.udDFSSpecific.IsDirty
                        Else
                            manIntValue = String.Format("{0:0.000}", Convert.ToDouble(Me.cbxDFSChannels.Text))
                            manIntChanged = Me.cbxDFSChannels.IsDirty
                        End If

                        If Me.lstAvailableChannels.Visible AndAlso Me.chkAutoChannelSelection.Checked Then
                            checkAvail = Me.checkChannelAvailablity(manIntValue)
                            ' Unlike the manual case, at least two checked channels are needed
                            ' here whatever the product.
                            If Me.lstAvailableChannels.CheckedItems.Count < 2 Then
                                pageError = eValidityErrors.eUnValidNumberOfChannels
                            ElseIf Me.m_Operation = eOperation.eInstallation Then
                                If Not checkAvail Then
                                    pageError = eValidityErrors.eInstallationChannelUnChecked
                                ElseIf manIntChanged Then
                                    If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                                        pageError = eValidityErrors.eManualValidity
                                    Else
                                        pageError = eValidityErrors.eValid
                                    End If
                                Else
                                    pageError = eValidityErrors.eValidNoChange
                                End If
                            Else 'eConfiguration
                                If Not checkAvail Then 'for configuration
                                    pageError = eValidityErrors.eOperatingChannelUnChecked
                                ElseIf manIntChanged Then
                                    pageError = eValidityErrors.eValid
                                Else
                                    pageError = eValidityErrors.eValidNoChange
                                End If
                            End If
                        Else
                            pageError = eValidityErrors.eManualValidity
                        End If

                    ' A restarting frequency manager always gives eManualValidity.
                    Case CFrequencyManager.eStates.eRestart
                        pageError = eValidityErrors.eManualValidity

                    ' Only the dirty flag matters here; no channel value is formatted or looked
                    ' up.
                    Case CFrequencyManager.eStates.eAuto_Continue_ETSI_Restrictions
                        If Not IsNumeric(Me.cbxDFSChannels.Text) Then
                            manIntChanged = Me.udDFSSpecific.IsDirty
                        Else
                            manIntChanged = Me.cbxDFSChannels.IsDirty
                        End If

                        If manIntChanged Then
                            pageError = eValidityErrors.eValid

                        Else
                            pageError = eValidityErrors.eValidNoChange
                        End If

                    ' The startup state never passes validation.
                    Case CFrequencyManager.eStates.eStartup_Preparer
                        pageError = eValidityErrors.eGeneralError

                End Select
            End If


            ' Bandwidth checks run only while the bandwidth combo is visible. The codes in the
            ' first Case are kept as they are. Any other code, including eManualValidity, may be
            ' replaced by eCBWDirty and then by eIncompatibleInstallCBW.
            If Me.cmbCBWValues.Visible Then
                Select Case pageError
                    Case eValidityErrors.eChannelOutOfRange, eValidityErrors.eGeneralError, eValidityErrors.eInstallationChannelUnChecked, eValidityErrors.eOperatingChannelUnChecked, eValidityErrors.eUnValidNumberOfChannels

                    Case Else
                        If Me.cmbCBWValues.IsDirty Then
                            pageError = eValidityErrors.eCBWDirty

                        End If

                        ' The frequency checked against the bandwidth comes from the visible
                        ' frequency control during installation. During configuration it is taken
                        ' only when the bandwidth changed, from the install-frequency box if shown
                        ' or else from the master site's current air frequency. In all other cases
                        ' it stays empty and no check runs.
                        If Me.CentralFrequencySupported Then

                            manIntValue = String.Empty

                            If Me.m_Operation = eOperation.eInstallation Then
                                If Me.udDFSSpecific.Visible Then
                                    ' Unlike the lookup above, this value is the spin box's plain
                                    ' ToString and not the three-decimal format.
                                    manIntValue = Me.udDFSSpecific.Value.ToString()

                                Else
                                    manIntValue = Me.cbxDFSChannels.Text

                                End If
                            Else

                                If Me.cmbCBWValues.IsDirty Then
                                    If Me.pnlInstallFreq.Visible Then
                                        manIntValue = Me.nudInstallFreq.Value.ToString()
                                    Else
                                        manIntValue = Link.MasterSiteReflector.CurrentAirFrequency.ToString()
                                    End If

                                End If

                            End If

                            If Not manIntValue.Equals(String.Empty) Then
                                ' Exit Select leaves the enclosing Select Case, so FCC products
                                ' skip the compatibility check outside installation and keep the
                                ' code set so far.
                                If IsFccDfsProduct AndAlso Me.m_Operation <> eOperation.eInstallation Then Exit Select 'Check compatibility only when installing 

                                If Not Me.IsInstallFreqAndCBWCompatible(Me.cmbCBWValues.Text, manIntValue) Then
                                    pageError = eValidityErrors.eIncompatibleInstallCBW
                                    ' The incompatible pair is passed on to
                                    ' SetIncompatibleInstallFreqAndCBW as well as flagged in the
                                    ' result.
                                    Me.SetIncompatibleInstallFreqAndCBW(Me.cmbCBWValues.Text, manIntValue)
                                End If

                            End If

                        End If

                End Select

            End If

            Return pageError


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            Return eValidityErrors.eGeneralError
        End Try

    End Function


    ''' <summary>
    ''' Reports whether the channel list has unsaved edits. A failure is logged and treated as no
    ''' change.
    ''' </summary>
    Private Function isChannelListChanged() As Boolean
        Try
            Return Me.lstAvailableChannels.IsDirty

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Builds a map from each list item's ChannelIndex to enabled or disabled, by its check state,
    ''' and sends it to both sites. An empty or missing list sends nothing.
    ''' </summary>
    Private Sub setDFSChannels()
        Try
            Dim chan_oper_state_sortlist As SortedList(Of Integer, Integer) = New SortedList(Of Integer, Integer)
            Dim itemChecked As Integer
            Dim isChanged As Boolean = False

            If Not lstAvailableChannels Is Nothing AndAlso Not lstAvailableChannels.Items Is Nothing AndAlso lstAvailableChannels.Items.Count > 0 Then
                For Each lvItem As ListViewItem In lstAvailableChannels.Items
                    If lvItem.Checked Then
                        itemChecked = eChannelOperState.eEnabled
                    Else
                        itemChecked = eChannelOperState.eDisabled
                    End If
                    ' SortedList.Add throws on a duplicate ChannelIndex or on an item without a
                    ' tag. The catch then logs it and neither site receives the map.
                    chan_oper_state_sortlist.Add(CType(lvItem.Tag, CChannelData).ChannelIndex, itemChecked)
                Next

                'new inbox channels
                Link.RemoteSiteReflector.SetChannelsOperState(chan_oper_state_sortlist)
                ' Both reflectors get the same map, the remote site first.
                Link.LocalSiteReflector.SetChannelsOperState(chan_oper_state_sortlist)

                isChanged = Link.RemoteSiteReflector.setObjData
                ' VB's And does not short-circuit, so the local setObjData runs even when the
                ' remote one returned False. isChanged is True only if both returned True.
                isChanged = isChanged And Link.LocalSiteReflector.setObjData

            End If

            ' The list is refreshed and the channel-selection interrupt is raised only after both
            ' sites accepted the data.
            If isChanged Then
                lstAvailableChannels.RefreshList()
                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eChannelsSelechanged, Nothing, eCommunityType.eNone)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only if the given channel string matches a checked list item. A Nothing or
    ''' empty string returns False without a lookup, and so does any exception.
    ''' </summary>
    Private Function checkChannelAvailablity(ByVal p_channel As String) As Boolean
        Try
            Dim channelcheckedinlist As Boolean = False

            If Not p_channel Is Nothing AndAlso Not p_channel.Equals("") Then
                channelcheckedinlist = Me.lstAvailableChannels.CheckedItem(p_channel)
            End If

            Return channelcheckedinlist
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs every 1500 ms once runReselectTimer starts the timer. It counts ticks while
    ''' installation or configuration is reported available, stops the resync after enough ticks,
    ''' and otherwise shows a status label built from the basic data's link status.
    ''' </summary>
    Private Sub tmrReselectChannel_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrReselectChannel.Tick
        Try
            Dim linkStatus As String = ""
            Dim currentLinkStatus As String = ""
            Dim txtConfFreq As String = ""

            If Not Link.BasicDataObj Is Nothing Then
                If Not lblLinkStatus.Text Is Nothing Then
                    currentLinkStatus = lblLinkStatus.Text
                End If

                ' Is Configuration Frequency available(-1, ''),in case no record yet for confirgration.
                ' bring data from UI 
                If Link.BasicDataObj.Details.Freq Is Nothing OrElse Link.BasicDataObj.Details.Freq.Equals("") Then
                    txtConfFreq = Me.cbxDFSChannels.Text
                Else
                    txtConfFreq = Link.BasicDataObj.Details.Freq
                End If

                If txtConfFreq Is Nothing Then
                    txtConfFreq = ""
                End If


                ' Install Session detection, updating wizard services upon ResyncInstall 
                If m_configCounter > &H7FFFFFFFFFFFFF9BL Then
                    m_configCounter = 0
                Else
                    m_configCounter = m_configCounter + 1
                End If

                ' With the 1500 ms interval, services are interrupted once on the 6th installation
                ' tick (about 9 s) and the resync stops on the 13th (about 19.5 s).
                ' m_wereServicesUpdated keeps InterruptServices from running more than once per
                ' run.
                If Me.InstallationAvailable() Then
                    If m_installCounter > &H7FFFFFFFFFFFFF9BL Then
                        m_installCounter = 0
                    End If
                    m_installCounter = m_installCounter + 1
                    linkStatus = ST_RESYNCH
                    If m_installCounter > 12 Then
                        m_ACSReSynchOn = False
                        Me.stopReselectChannel()
                        ' updateOperatingChannel runs after stopReselectChannel, so the page ends
                        ' with the frequency the link reports and clean dirty flags.
                        Me.updateOperatingChannel()

                    ElseIf m_installCounter > 5 Then
                        If Not Me.m_wereServicesUpdated Then
                            Me.m_wereServicesUpdated = True
                            Me.InterruptServices()
                        End If

                    End If

                ElseIf Me.ConfigurationAvailable() Then
                    If m_activeCounter > &H7FFFFFFFFFFFFF9BL Then
                        m_activeCounter = 0
                    Else
                        m_activeCounter = m_activeCounter + 1
                    End If

                    linkStatus = ST_LINKACTIVE
                    ' The configuration path is quicker: services are interrupted on the 2nd tick
                    ' (about 3 s) and the resync stops on the 4th (about 6 s).
                    If m_activeCounter > 3 Then
                        m_ACSReSynchOn = False
                        linkStatus = ST_LINKACTIVE
                        Me.stopReselectChannel()
                        Me.updateOperatingChannel()

                    ElseIf m_activeCounter > 1 Then
                        If Not Me.m_wereServicesUpdated Then
                            Me.m_wereServicesUpdated = True
                            Me.InterruptServices()
                        End If

                    End If

                Else

                    ' Only status values 1, 5, 6 and 7 have a label here. Any other value leaves
                    ' linkStatus empty, which clears the label below.
                    Select Case Link.BasicDataObj.LinkStatus
                        Case 6
                            linkStatus = ST_PROBING & " " & txtConfFreq & " " & GHz
                        Case 5
                            linkStatus = ST_SCANNING
                        Case 7
                            linkStatus = ST_TRANSMITTING & " " & txtConfFreq & " " & GHz
                        Case 1
                            linkStatus = ST_LINKDOWN
                    End Select

                End If

                ' The label is written only when its text changes, which avoids repainting it on
                ' every tick.
                If Not currentLinkStatus.Equals(linkStatus) Then
                    lblLinkStatus.Text = linkStatus
                End If

                ' The bar fills by m_progressBarUnit per tick and wraps to zero at Maximum, so it
                ' cycles until the resync stops.
                If Me.pbReselectChannel.Value >= Me.pbReselectChannel.Maximum Then
                    pbReselectChannel.Value = 0
                Else
                    pbReselectChannel.Value += m_progressBarUnit
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the page for a resync. It runs only while the timer is off, locks the page, shows
    ''' the progress bar and status label, sets the bar range and resets the counters. The timer is
    ''' left disabled here; runReselectTimer must be called to start ticking.
    ''' </summary>
    Private Sub startReselectChannel()
        Try
            If Not Me.tmrReselectChannel.Enabled Then
                Me.enableWizardButtons(False, False, True)
                Me.wpDFSChannels.Enabled = False
                Me.pbReselectChannel.Enabled = True
                Me.lblLinkStatus.Enabled = True
                Me.pbReselectChannel.Visible = True
                If Me.lstAvailableChannels.Visible Then
                    ' The progress bar was made visible just above, so these buttons are hidden
                    ' while the resync runs.
                    Me.btnSelectAll.Visible = Not Me.pbReselectChannel.Visible
                    Me.btnClearAll.Visible = Not Me.pbReselectChannel.Visible
                    Me.btnPreferedChannels.Visible = Not Me.pbReselectChannel.Visible And m_pProductID.OduSyncLossSupported
                End If
                Me.lblLinkStatus.Visible = True
                Me.lblLinkStatus.Text = ST_RESYNCH

                If m_Operation = eOperation.eConfiguration Then
                    ' The bar range is 200 for configuration and 15 for installation; only Maximum
                    ' differs, and the tick handler's step is the same.
                    Me.pbReselectChannel.Maximum = 200
                Else
                    Me.pbReselectChannel.Maximum = 15
                End If

                Me.pbReselectChannel.Value = 0

                ' The counters restart from zero so the tick thresholds count from this run's
                ' first tick.
                m_installCounter = 0
                m_configCounter = 0
                m_activeCounter = 0

                Me.m_wereServicesUpdated = False

                Me.tmrReselectChannel.Interval = 1500

                Me.tmrReselectChannel.Enabled = False
                Me.pbReselectChannel.Show()

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Starts the reselect timer only if it is not already running, so a second call does not
    ''' restart it.
    ''' </summary>
    Private Sub runReselectTimer()
        Try
            If Not Me.tmrReselectChannel.Enabled Then
                Me.tmrReselectChannel.Start()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a running resync. It restores the page through abortReselectChannel, interrupts
    ''' services, and, if the antenna page was waiting on this resync, loads that page and jumps to
    ''' it. Nothing happens if the timer is not running.
    ''' </summary>
    Private Sub stopReselectChannel()
        Try

            If (Me.tmrReselectChannel.Enabled) Then
                abortReselectChannel()
                InterruptServices()

                If m_ratePageOnWait Then
                    m_ratePageOnWait = False
                    ' The page index and name are taken before the event is raised;
                    ' LoadAntennaPage handlers run before the jump so the page has its data when
                    ' shown.
                    Dim idx As Integer = Me.getWizardPageIndex(wpAntennaGain, False)
                    Dim pageName As String = Me.wpAntennaGain.Name

                    RaiseEvent LoadAntennaPage()

                    Me.WizardControl.JumpToPage(idx)

                    SetBannerBitmapOnWizardPage(pageName)
                    Me.Loaded = True

                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Undoes startReselectChannel: it re-enables the wizard buttons and page, hides the progress
    ''' bar and status label, turns the timer off and resets the counters and the services flag.
    ''' Each control is checked for Nothing first, so it can run during teardown.
    ''' </summary>
    Private Sub abortReselectChannel()
        Try
            If Not Me.WizardControl Is Nothing Then Me.enableWizardButtons(True, True, True)
            If Not Me.wpDFSChannels Is Nothing Then Me.wpDFSChannels.Enabled = True
            If Not pbReselectChannel Is Nothing Then
                Me.pbReselectChannel.Enabled = False
                Me.pbReselectChannel.Visible = False
            End If

            If Not Me.lblLinkStatus Is Nothing Then
                Me.lblLinkStatus.Enabled = False
                Me.lblLinkStatus.Visible = False
                Me.lblLinkStatus.Text = ""
            End If

            If Not Me.tmrReselectChannel Is Nothing Then Me.tmrReselectChannel.Enabled = False
            If Me.lstAvailableChannels.Visible Then
                Me.btnSelectAll.Visible = True
                Me.btnClearAll.Visible = True
                ' The preferred-channels button returns only for products that support ODU sync
                ' loss, as in startReselectChannel.
                Me.btnPreferedChannels.Visible = Me.m_pProductID.OduSyncLossSupported
            End If

            Me.m_installCounter = 0
            Me.m_configCounter = 0
            Me.m_activeCounter = 0

            Me.m_wereServicesUpdated = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Greys the channel list while the page is disabled. On re-enable it goes back to the window
    ''' colour only when automatic channel selection is checked; otherwise it keeps its current
    ''' colour.
    ''' </summary>
    Private Sub wpDFSChannels_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles wpDFSChannels.EnabledChanged
        If Me.wpDFSChannels.Enabled Then
            If Not Me.lstAvailableChannels Is Nothing AndAlso Me.chkAutoChannelSelection.Checked Then
                Me.lstAvailableChannels.BackColor = System.Drawing.SystemColors.Window
            End If
        Else
            If Not Me.lstAvailableChannels Is Nothing Then
                Me.lstAvailableChannels.BackColor = SystemColors.Control
            End If
        End If
    End Sub


    ''' <summary>
    ''' Keeps the spin box disabled in the manual state outside installation. Setting Enabled to
    ''' False here raises the event again, but then Enabled is False and the handler changes
    ''' nothing.
    ''' </summary>
    Private Sub udDFSSpecific_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If Me.udDFSSpecific.Enabled Then
                If Not Link.FrequencyManager Is Nothing Then
                    If Link.FrequencyManager.State = CFrequencyManager.eStates.eManual AndAlso Me.m_Operation <> eOperation.eInstallation Then
                        Me.udDFSSpecific.Enabled = False
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' The DFS picture is shown while radar detection is on and hidden when it goes off.
    ''' </summary>
    Private Sub m_pfrequencyManager_radarDetectionOn()
        Me.picDFS.Visible = True

    End Sub
    Private Sub m_pfrequencyManager_radarDetectionOff()
        Me.picDFS.Visible = False
    End Sub


    ''' <summary>
    ''' Asks the user to confirm when an ETSI link has a checked channel whose band overlaps the
    ''' 5600–5650 range. Yes is returned when nothing needs confirming or when an exception is
    ''' logged.
    ''' </summary>
    Private Function HandleWarningForDFSChannelsETSI() As DialogResult
        Try
            Dim newchannelsele As Integer
            Dim frequencyCheck As Double
            ' No warning is needed unless the channel list or the bandwidth was edited, the list
            ' has items, and the local site's DFS type is ETSI.
            If (Not Me.lstAvailableChannels.IsDirty AndAlso Not Me.cmbCBWValues.IsDirty) OrElse Me.lstAvailableChannels Is Nothing OrElse Me.lstAvailableChannels.Items Is Nothing OrElse Me.lstAvailableChannels.Items.Count <= 0 OrElse Link.LocalSiteReflector.DFSType <> eDFSType.eETSI Then
                Return DialogResult.Yes
            End If

            ' Half the bandwidth is the reach of a channel on each side of its centre. A bandwidth
            ' text that is not numeric throws here, and the catch returns Yes.
            frequencyCheck = Convert.ToDouble(Me.cmbCBWValues.Text) / 2

            If Me.chkAutoChannelSelection.Checked Then
                For Each lvItem As ListViewItem In Me.lstAvailableChannels.Items
                    If lvItem.Checked Then
                        newchannelsele = CType(lvItem.Tag, CChannelData).ChannelValue
                        ' A channel's band overlaps the range when its upper edge is above 5600
                        ' and its lower edge is below 5650. With bandwidth 20 (half 10), channel
                        ' 5595 spans 5585–5605 and triggers the warning; channel 5580 spans
                        ' 5570–5590 and does not.
                        If newchannelsele + frequencyCheck > 5600 AndAlso newchannelsele - frequencyCheck < 5650 Then
                            Dim msgBoxResult As DialogResult = MessageBox.Show(WmuxCommonCS.GlobalConsts.LanmeraETSIWarningChannels2000, Me.m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                            ' The first overlapping checked channel shows the message, and its Yes
                            ' or No answer is returned without checking further channels.
                            Return msgBoxResult
                        End If
                    End If
                Next
            End If

            Return DialogResult.Yes

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

        Return DialogResult.Yes
    End Function

    '#End Region

End Class

End Namespace
