' Handles the wizard's checks on channel bandwidth (CBW) and install frequency, reading product
' features from both the local and the remote ends of the link. CheckHSSConditions reads the
' chosen CBW and picks a warning from the current HSS operating state and external pulse
' detection. It shows frmCBWAlert and, on OK, may write a new desired HSS state or set
' m_jumpToSummaryPage. The install-frequency methods move nudInstallFreq one step per call until
' FrequencyManager reports an enabled channel, build the incompatibility message and tooltip, and
' push the chosen air frequency to both site reflectors. Almost every member catches exceptions,
' logs them through ErrorLogger and falls back to a default result.
Imports System.ComponentModel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WizardControl

Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    Private Sub CheckHSSConditions(ByVal p_HSSCommunityType As GlobalConsts.eCommunityType, _
                      ByRef p_needToAlert As Boolean, ByRef p_alertResult As DialogResult)
        Dim l_cbwValue As Integer
        Dim l_extPulseDetectionStatus As GlobalConsts.eHSSExtPulsesDetectionStatus
        Dim l_HSSOperatingState As GlobalConsts.eHSSOperatingStates
        Dim l_message As String = String.Empty
        Dim l_additionalinfo As String
        Dim l_alertOptions As frmCBWAlert.eOptionNumber
        Dim l_frmCBWAlert As frmCBWAlert
        Dim l_HSSAlert As Boolean = False

        Try

            ' The outputs get their defaults first, so a failure caught below still leaves them
            ' False and Cancel.
            p_needToAlert = False
            p_alertResult = DialogResult.Cancel

            l_HSSOperatingState = getCurrentHSSOperatingState(p_HSSCommunityType)
            ' High-resolution products take the CBW from the first CPagePanelBRS on the radio
            ' page; others parse the combo text, and non-numeric text throws into the Catch.
            If LocalProductId.IsHighResolution Then
                For Each l_controlFromPage As Control In wpBRS.Controls
                    'Getting the CBW values from the radio page
                    If TypeOf l_controlFromPage Is CPagePanelBRS Then
                        ' The / gives a Double that CInt rounds to the nearest integer, with
                        ' halves going to the even value: 20000 gives 20, and 2500 gives 2.
                        l_cbwValue = CInt(CType(l_controlFromPage, CPagePanelBRS).CBWValue / 1000)
                        Exit For
                    End If
                Next
            Else
                l_cbwValue = Convert.ToInt32(cmbCBWValues.Text)
            End If

            ' Only these three operating states can produce a message; in any other state the
            ' message stays empty.
            If l_HSSOperatingState = GlobalConsts.eHSSOperatingStates.SetChannelAndCBW Then
                If MasterProductId.TelnetSupported Then
                    l_message = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSM
                End If
            ElseIf l_HSSOperatingState = GlobalConsts.eHSSOperatingStates.SetHSSVersion2Ver3 OrElse _
                     l_HSSOperatingState = GlobalConsts.eHSSOperatingStates.SetRFPModeWhileHSSMasterChangeKKI Then
                l_extPulseDetectionStatus = getHSSExtPulseStatus(p_HSSCommunityType)

                ' The pulse status picks the warning: no pulses detected gives a fixed message,
                ' while detection on one side warns only when the RFP table marks the CBW as
                ' unusable.
                If l_extPulseDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.HSCExtPulsesNotDetected Then
                    l_message = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_NOT_DETECTED
                ElseIf l_extPulseDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.MasterOnlyHSCDetected OrElse _
                    l_extPulseDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.MasterOnlyHscDetectedNotSupportVersion _
                    OrElse l_extPulseDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.RemoteOnlyHSCDetected Then
                    If Not IsCBWandRFPComplies(p_HSSCommunityType, l_cbwValue) Then
                        l_message = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD
                        l_HSSAlert = True
                    End If
                End If

                ' The CBW/ATDD conflict check is a fallback, run only when the HSS checks above
                ' produced no message and the master supports 40 MHz CBW; a non-empty result also
                ' counts as an HSS alert.
                If l_message.Equals(String.Empty) AndAlso MasterProductId.Cbw40Supported Then
                    l_message = CType(MasterSiteReflector, CODUSiteReflection2000).GetCbwAtddConflictMessage(l_cbwValue)
                    If Not l_message.Equals(String.Empty) Then
                        l_HSSAlert = True
                    End If
                End If
            End If

            ' With no message, no dialog is shown: p_needToAlert becomes True and p_alertResult
            ' stays Cancel.
            If l_message = String.Empty Then
                p_needToAlert = True
                Return
            End If

            ' FCC DFS products choose the note by how many channels are checked: exactly one gives
            ' the one-channel note, and any other count, including zero, gives the general FCC
            ' note.
            If IsFccDfsProduct Then
                If lstAvailableChannels.CheckedItems.Count = 1 Then
                    l_additionalinfo = GlobalConsts.HSS_CBW_MODIFICATION_FCC_ONE_CHANNEL_NOTE
                Else
                    l_additionalinfo = GlobalConsts.HSS_CBW_MODIFICATION_FCC_NOTE
                End If
            ElseIf m_Operation = GlobalConsts.eOperation.Modify Then
                l_additionalinfo = GlobalConsts.HSS_CBW_MODIFICATION_CONFIG_NOTE
            Else
                l_additionalinfo = GlobalConsts.HSS_CBW_MODIFICATION_INSTALL_NOTE
            End If

            ' The dialog is modal, and its result and chosen option are read out before it is
            ' disposed.
            l_frmCBWAlert = New frmCBWAlert(l_message, l_additionalinfo, Me.Text, l_HSSAlert)
            l_frmCBWAlert.ShowDialog()
            p_alertResult = l_frmCBWAlert.AlertResult

            l_alertOptions = l_frmCBWAlert.OptionNumber

            l_frmCBWAlert.Dispose()
            l_frmCBWAlert = Nothing

            ' Only an OK on an HSS alert has side effects: the first option writes
            ' SetHSSVersion2Ver2 to the site chosen by the community type, and the second requests
            ' a jump to the summary page.
            If p_alertResult = DialogResult.OK Then
                If l_HSSAlert Then
                    If l_alertOptions = frmCBWAlert.eOptionNumber.eONFirst Then
                        setHSSOperatingState(p_HSSCommunityType, GlobalConsts.eHSSOperatingStates.SetHSSVersion2Ver2)
                    ElseIf l_alertOptions = frmCBWAlert.eOptionNumber.eONSecond Then
                        m_jumpToSummaryPage = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Combines the RFP tables of both sites, looks up the entry for the current external pulse
    ''' type at the given CBW, and reports non-compliance only when its EDO state is
    ''' EDONotAvailable. An exception returns False, which the caller treats as non-compliant and so
    ''' warns.
    ''' </summary>
    Private Function IsCBWandRFPComplies(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_CBWValue As Integer) As Boolean
        Try
            Dim l_result As Boolean = True
            Dim l_RFPDeviceValue As GlobalConsts.eHSSExtPulseTypes
            Dim l_RFPValObj As RFPTableValue
            Dim l_commonRfpTable As SortedList(Of String, RFPTableValue) = Nothing

            l_commonRfpTable = CHSSState.BuildCommonRfpTable(LocalSiteReflector.HSSState.RFPTableList, RemoteSiteReflector.HSSState.RFPTableList)

            l_RFPDeviceValue = getHSSExtPulseType(p_communityType)

            l_RFPValObj = LocalSiteReflector.HSSState.GetRFPTableValue(l_RFPDeviceValue, p_CBWValue, l_commonRfpTable)

            If l_RFPValObj.EDOState = GlobalConsts.eRFPState.EDONotAvailable Then
                l_result = False
            End If

            Return l_result
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' GLOBAL_NEW writes to the local site reflector and GLOBAL_OLD to the remote one; the result
    ''' is whatever setObjData returns.
    ''' </summary>
    Private Function setHSSOperatingState(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_HSSOperatingStateValue As GlobalConsts.eHSSOperatingStates) As Boolean
        Try
            Dim l_result As Boolean = False

            ' Any other community type, or a missing reflector, returns False without writing
            ' anything.
            If p_communityType = GlobalConsts.eCommunityType.COMMUNITY_GLOBAL_NEW Then
                If Not LocalSiteReflector Is Nothing Then
                    LocalSiteReflector.HSSDesiredOperatingState = p_HSSOperatingStateValue
                    l_result = CType(LocalSiteReflector, CReflectionObj).setObjData
                End If
            ElseIf p_communityType = GlobalConsts.eCommunityType.COMMUNITY_GLOBAL_OLD Then
                If Not RemoteSiteReflector Is Nothing Then
                    RemoteSiteReflector.HSSDesiredOperatingState = p_HSSOperatingStateValue
                    l_result = CType(RemoteSiteReflector, CReflectionObj).setObjData
                End If
            End If


            Return l_result
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the site set from CbwRestrictionSites: UnKnown applies no restriction and gives True,
    ''' and any value not listed here also keeps the default True.
    ''' </summary>
    Private Function IsCbwAvilableInCurrentRange(ByVal p_desiredCbw As Integer, ByVal l_currentRfp As GlobalConsts.eHSSExtPulseTypes, _
                                                 ByVal p_site As GlobalConsts.eSites) As Boolean
        Dim l_result As Boolean = True

        Select Case p_site
            Case GlobalConsts.eSites.UnKnown
                l_result = True
            Case GlobalConsts.eSites.LocalSite
                l_result = LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
            Case GlobalConsts.eSites.RemoteSite
                l_result = RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
            Case GlobalConsts.eSites.BothSides
                ' And, not AndAlso, so both sites are always queried even when the local check
                ' fails; exceptions are not caught here and reach the caller.
                l_result = LocalSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp) And _
                    RemoteSiteReflector.HSSState.IsCbwRfpConfigurationAvailable(p_desiredCbw, l_currentRfp)
        End Select

        Return l_result

    End Function

    ''' <summary>
    ''' Maps the Enchance5MHzSupported flags of both products onto a site value: both give
    ''' BothSides, one gives that side, and neither leaves UnKnown.
    ''' </summary>
    Private Function CbwRestrictionSites() As GlobalConsts.eSites
        Try
            CbwRestrictionSites = GlobalConsts.eSites.UnKnown

            If DirectCast(LocalProductId, CProductID2000).Enchance5MHzSupported AndAlso (DirectCast(RemoteProductId, CProductID2000)).Enchance5MHzSupported Then
                CbwRestrictionSites = GlobalConsts.eSites.BothSides
            Else
                If DirectCast(LocalProductId, CProductID2000).Enchance5MHzSupported Then
                    CbwRestrictionSites = GlobalConsts.eSites.LocalSite
                ElseIf DirectCast(RemoteProductId, CProductID2000).Enchance5MHzSupported Then
                    CbwRestrictionSites = GlobalConsts.eSites.RemoteSite
                End If
            End If
        Catch ex As Exception
            ' A product ID that is not a CProductID2000 makes DirectCast throw, which lands here
            ' and also yields UnKnown.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return GlobalConsts.eSites.UnKnown
        End Try
    End Function

    Friend ReadOnly Property AntennaGainSupported() As Boolean
        Get
            Try
                Dim l_LocalAntennaGainSupported As Boolean = False
                Dim l_RemoteAntennaGainSupported As Boolean = False

                l_LocalAntennaGainSupported = LocalProductId.AntennaGainSupported
                l_RemoteAntennaGainSupported = RemoteProductId.AntennaGainSupported

                ' True when at least one end supports antenna gain, not only when both do.
                If Not l_LocalAntennaGainSupported AndAlso Not l_RemoteAntennaGainSupported Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    Friend ReadOnly Property TDMJBSupported() As Boolean
        Get
            Try
                Dim cProductId As CProductID.Features

                ' TDMJB must be in the feature set common to both agent versions; if
                ' CommonSupportedFeatures returns False, the getter falls through and Visual Basic
                ' returns the Boolean default, False.
                If LocalProductId.CommonSupportedFeatures(LocalProductId.AgentVersion, RemoteProductId.AgentVersion, cProductId) Then
                    If cProductId.TDMJB Then
                        Return True
                    Else
                        Return False
                    End If
                End If

            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    Private ReadOnly Property CentralFrequencySupported() As Boolean
        Get
            Try
                ' Unlike antenna gain, central frequency needs support on both ends.
                If LocalProductId.CentralFrequencySupported AndAlso RemoteProductId.CentralFrequencySupported Then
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
    ''' Returns the numeric value of the CBW text itself, so "20" gives 20; text that fails the
    ''' numeric check, or fails conversion, gives 0.
    ''' </summary>
    Private Function GetCBWIndex(ByVal p_CBWvalue As String) As Integer
        Dim l_result As Integer = 0
        Try
            If GlobalMethods.IsNumeric(p_CBWvalue) Then
                l_result = Convert.ToInt32(p_CBWvalue)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return l_result
    End Function

    Private Function IsInstallFreqAndCBWCompatible(ByVal p_CBWvalue As String,  _
                                                    ByVal p_channelsValue As String) As Boolean

        Dim l_result As Boolean = False

        Try
            ' Empty text on either side returns False without querying FrequencyManager; a Nothing
            ' argument throws on Equals and also ends as False.
            If Not p_CBWvalue.Equals(String.Empty) AndAlso _
                Not p_channelsValue.Equals(String.Empty) Then
                l_result = FrequencyManager.IsChannelEnabled(p_channelsValue, GetCBWIndex(p_CBWvalue), Community)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return l_result
    End Function

    Private Sub HandleSpecificInstallFreqReselection()
        'This sub will adjust the install frequency according to offsets
        Dim l_tempchannelValue As String
        Dim l_tempMinDefValue As String
        Dim l_tempMaxDefValue As String
        Dim l_counter As Integer = 0
        Dim l_isEnabledFrequency As Boolean = False
        Dim l_increment As Boolean
        Dim l_comparision As Integer
        Try

            If CentralFrequencySupported Then
                ' m_frequencySearchCounter limits the search to 100 calls in a row without finding
                ' an enabled channel; after that the method returns without stepping until
                ' something resets the counter.
                If m_frequencySearchCounter < 100 Then
                    m_frequencySearchCounter = m_frequencySearchCounter + 1
                    ' When the current CBW has no enabled channels there is nothing to search for,
                    ' so the value is left alone.
                    l_counter = FrequencyManager.Get_NumOfEnabledChannels(Community, _
                                                 GetCBWIndex(cmbCBWValues.Text))
                    If l_counter > 0 Then
                        l_tempMinDefValue = nudInstallFreq.Minimum.ToString
                        l_tempMaxDefValue = nudInstallFreq.Maximum.ToString

                        ' The Static local is set once per form instance from the first value
                        ' seen, so the first call compares equal, resets the counter and searches
                        ' upward.
                        Static l_previousChannelValue As String = nudInstallFreq.Value.ToString

                        l_tempchannelValue = nudInstallFreq.Value.ToString
                        l_comparision = String.Compare(l_previousChannelValue, l_tempchannelValue)
                        l_previousChannelValue = l_tempchannelValue

                        ' The search direction follows the last change: a value that moved down
                        ' keeps stepping down, one that moved up or did not move steps up.
                        If l_comparision > 0 Then
                            l_increment = False
                        ElseIf l_comparision = 0 Then
                            m_frequencySearchCounter = 0
                            l_increment = True
                        Else
                            l_increment = True
                        End If

                        ' Each call moves the control by at most one step, and only when the
                        ' current channel is disabled for the selected CBW in this community.
                        l_isEnabledFrequency = FrequencyManager.IsChannelEnabled(l_tempchannelValue, _
                                                      GetCBWIndex(cmbCBWValues.Text), Community)

                        If Not l_isEnabledFrequency Then
                            ' At either end of the range the direction is forced inward, whatever
                            ' the last change was, so the search cannot get stuck at the limit.
                            If l_tempchannelValue.Equals(l_tempMinDefValue) Then
                                nudInstallFreq.UpButton()
                            ElseIf l_tempchannelValue.Equals(l_tempMaxDefValue) Then
                                nudInstallFreq.DownButton()
                            Else
                                If l_increment Then
                                    nudInstallFreq.UpButton()
                                Else
                                    If Not l_increment Then
                                        nudInstallFreq.DownButton()
                                    End If
                                End If
                            End If
                        Else
                            ' Landing on an enabled channel ends the search and rearms the counter
                            ' for the next one.
                            m_frequencySearchCounter = 0
                        End If
                    Else
                        Return
                    End If
                Else
                    Return
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub SetIncompatibleInstallFreqAndCBW(ByVal p_CBWValue As String, ByVal p_freqValue As String)
        Dim l_message As String = String.Empty
        Dim l_formatedFreqValue As String
        Dim l_formatedCBWValue As String
        Try
            ' Values above 1000 are divided by 1000 and shown with three decimals, so "5800" gives
            ' "5.800"; smaller values are used as given.
            If Double.Parse(p_freqValue) > 1000 Then
                l_formatedFreqValue = String.Format("{0:0.000}", (Double.Parse(p_freqValue) / 1000))
            Else
                l_formatedFreqValue = p_freqValue
            End If

            ' CBW text above 1000 is scaled the same way without fixed decimals, so "20000" gives
            ' "20". Non-integer text makes Convert.ToInt32 throw, and then the stored message
            ' keeps its earlier value.
            If Double.Parse(p_CBWValue) > 1000 Then
                l_formatedCBWValue = (Convert.ToInt32(p_CBWValue) / 1000).ToString
            Else
                l_formatedCBWValue = p_CBWValue
            End If

            l_message = String.Format(GlobalResource.LinkWzdMsg_InstallFreqNotAvailable, l_formatedFreqValue, _
                            l_formatedCBWValue)

            ' The message is only stored here; this method does not display it.
            m_incompatibleIstallCBWmessage = l_message
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub PerformInstallFreqAdjustment()
        Dim l_freq As Integer
        Try
            ' Runs only during installation on CBW-capable products and only while neither DFS
            ' control has been edited by the user, so a manual choice is never overwritten.
            If m_Operation = GlobalConsts.eOperation.Install AndAlso LocalProductId.CBWSupported _
                AndAlso Not cbxDFSChannels.IsDirty AndAlso Not udDFSSpecific.IsDirty Then
                If udDFSSpecific.Visible Then
                    ' The spin box value is used when it is visible, otherwise the combo text;
                    ' either is multiplied by 1000, so 5.8 becomes 5800, and Convert.ToInt32
                    ' rounds any fraction.
                    l_freq = Convert.ToInt32(udDFSSpecific.Value * 1000)
                Else
                    l_freq = Convert.ToInt32(Convert.ToDouble(cbxDFSChannels.Text) * 1000)
                End If

                ' The same frequency goes to the remote reflector first and then the local one,
                ' and each is pushed separately with setObjData.
                RemoteSiteReflector.CurrentAirFrequency = l_freq
                LocalSiteReflector.CurrentAirFrequency = l_freq

                CType(RemoteSiteReflector, CReflectionObj).setObjData()
                CType(LocalSiteReflector, CReflectionObj).setObjData()
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub CheckInstallFreqOnBothSites()
        Try
            If LocalProductId.CBWSupported Then
                ' When the two sites report different air frequencies, the DFS combo is reset to
                ' BasicDataObj.Details.Freq.
                If Not LocalSiteReflector.CurrentAirFrequency.Equals(RemoteSiteReflector.CurrentAirFrequency) Then
                    cbxDFSChannels.set_VarValue(BasicDataObj.Details.Freq)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub AdjustRangeTooltip(ByRef l_control As NumericUpDown)
        Try
            Dim l_RangeMinimumValue As Integer
            Dim l_RangeMaximumValue As Integer
            If CentralFrequencySupported Then
                ' The lower bound is the first entry in the channel list for the current CBW. The
                ' upper bound is the entry at index (enabled channel count - 1), so it assumes the
                ' list has at least that many entries.
                l_RangeMinimumValue = CType(CType(FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text)).Item(0), ListViewItem).Tag, CChannelData).ChannelValue
                l_RangeMaximumValue = CType(CType(FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text)).Item(FrequencyManager.Get_NumOfEnabledChannels(Community, GetCBWIndex(cmbCBWValues.Text)) - 1), ListViewItem).Tag, CChannelData).ChannelValue
                ' Both bounds are divided by 1000 and shown with three decimals, so 5735 appears
                ' as 5.735 before the GHz unit. With no enabled channels the index is -1, the
                ' lookup throws, and the tooltip stays as it was.
                ToolTip1.SetToolTip(l_control, GlobalResource.frmCnfgMilRTMsg_FreqRange + " " + _
                                    String.Format("{0:0.000}", Convert.ToDouble(l_RangeMinimumValue / 1000)) + _
                                    " - " + String.Format("{0:0.000}", Convert.ToDouble(l_RangeMaximumValue / 1000)) + _
                                    " " + GlobalResource.genTxtGHzUnits)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub AdjustDefaultChannelsRange()
        Try
            If m_Operation = GlobalConsts.eOperation.Modify AndAlso CentralFrequencySupported Then
                ' In Modify with central frequency, the combo holding exactly one more item than
                ' the channel list is taken to mean the extra item is the manual entry, and that
                ' entry is removed.
                If FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text)).Count = cbxDFSChannels.Items.Count - 1 Then
                    Me.cbxDFSChannels.Items.Remove(GlobalConsts.MANUAL_STR)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

End Class
