' Holds the wizard's HSS checks and service-page helpers, reading state from the local and remote
' site reflectors of the shared link object. CheckHSSConditions reads the channel bandwidth from
' the BRS page or the CBW combo, classifies the HSS site's operating state and external pulse
' status, and asks IsCBWandRFPComplies whether that bandwidth fits the common RFP table. It then
' shows frmCBWAlert and may write a new desired HSS state or set a jump to the summary page. Other
' members choose the page after the system page, report TDM backup, jitter buffer and antenna gain
' support, and manage the single notification icon in the service icon panel. Each member catches
' its own exceptions, logs them through ErrorLogger and falls back to a neutral value instead of
' rethrowing.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxDALCommon
Imports BraveRo.WinForm
Imports WmuxDALIntefaces
Imports BLLink = WmuxBusinessLogic.Link

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the external pulse type from the chosen site's HSS state. If that site's reflector or
    ''' HSS state is missing, or the community type is neither LOCAL nor REMOTE, the result stays
    ''' eNone. An exception also returns eNone.
    ''' </summary>
    Private Function getHSSExtPulseType(ByVal p_communityType As GlobalConsts.eCommunityType) As GlobalConsts.eHSSExtPulseTypes
        Try
            Dim rc As GlobalConsts.eHSSExtPulseTypes = GlobalConsts.eHSSExtPulseTypes.eNone

            If p_communityType = GlobalConsts.eCommunityType.LOCAL Then
                If Not Link.LocalSiteReflector Is Nothing AndAlso Not Link.LocalSiteReflector.HSSState Is Nothing Then
                    rc = Link.LocalSiteReflector.HSSState.ExternalPulseType
                End If
            ElseIf p_communityType = GlobalConsts.eCommunityType.REMOTE Then
                If Not Link.RemoteSiteReflector Is Nothing AndAlso Not Link.RemoteSiteReflector.HSSState Is Nothing Then
                    rc = Link.RemoteSiteReflector.HSSState.ExternalPulseType
                End If
            End If

            Return rc

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return GlobalConsts.eHSSExtPulseTypes.eNone
        End Try
    End Function

    ''' <summary>
    ''' Shows the HSS services mismatch alert text in a Yes/No warning box; the text comes from a
    ''' CAlertObj built for the device node with error severity. Answering Yes returns False and
    ''' answering No returns True. When the alert text is empty no box appears and False is
    ''' returned, as it is on an exception.
    ''' </summary>
    Private Function promptHSSServicesMismatchMessage() As Boolean
        Try
            Dim lMsg As String = ""
            Dim lContinue As Boolean = False

            Dim hssMismatchAlert As New WmuxBusinessLogic.CAlertObj(WmuxCommonCS.GlobalConsts.eAlertIds.HSSServicesMismatch, _
                                                              WmuxCommonCS.GlobalConsts.eNodeNames.DEVICE, WmuxCommonCS.GlobalConsts.eSeverities.error)
            lMsg = hssMismatchAlert.AlertStr
            If Not lMsg Is Nothing AndAlso Not lMsg.Equals("") Then
                If (MessageBox.Show(lMsg, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes) Then
                    lContinue = False
                Else
                    lContinue = True
                End If
            End If

            Return lContinue
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works like getHSSExtPulseType but reads the detection status. -1 is kept when no status
    ''' could be read, so callers that compare against named statuses match none of them.
    ''' </summary>
    Private Function getHSSExtPulseStatus(ByVal p_communityType As GlobalConsts.eCommunityType) As GlobalConsts.eHSSExtPulsesDetectionStatus
        Try
            Dim rc As GlobalConsts.eHSSExtPulsesDetectionStatus = -1

            If p_communityType = GlobalConsts.eCommunityType.LOCAL Then
                If Not Link.LocalSiteReflector Is Nothing AndAlso Not Link.LocalSiteReflector.HSSState Is Nothing Then
                    rc = Link.LocalSiteReflector.HSSState.ExternalPulsesDetectionStatus
                End If
            ElseIf p_communityType = GlobalConsts.eCommunityType.REMOTE Then
                If Not Link.RemoteSiteReflector Is Nothing AndAlso Not Link.RemoteSiteReflector.HSSState Is Nothing Then
                    rc = Link.RemoteSiteReflector.HSSState.ExternalPulsesDetectionStatus
                End If
            End If

            Return rc

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Decides which site acts as the HSS site: a site counts when its current operating state is
    ''' eHSM, eHSC_AUTO_HSM_STAMDBY or eHSC_MANUAL_HSM. The local site wins when both qualify, so
    ''' local eHSM with remote eHSC_MANUAL_HSM gives LOCAL. If neither qualifies the result is -1.
    ''' </summary>
    Private Function getHSSSite() As GlobalConsts.eCommunityType
        Try
            Dim rc As GlobalConsts.eCommunityType = -1
            Dim localState As GlobalConsts.eHSSOperatingStates = getCurrentHSSOperatingState(GlobalConsts.eCommunityType.LOCAL)
            Dim remoteState As GlobalConsts.eHSSOperatingStates = getCurrentHSSOperatingState(GlobalConsts.eCommunityType.REMOTE)

            Select Case localState
                Case GlobalConsts.eHSSOperatingStates.eHSM, _
                     GlobalConsts.eHSSOperatingStates.eHSC_AUTO_HSM_STAMDBY, _
                     GlobalConsts.eHSSOperatingStates.eHSC_MANUAL_HSM

                    rc = GlobalConsts.eCommunityType.LOCAL

                Case Else
                    Select Case remoteState
                        Case GlobalConsts.eHSSOperatingStates.eHSM, _
                             GlobalConsts.eHSSOperatingStates.eHSC_AUTO_HSM_STAMDBY, _
                             GlobalConsts.eHSSOperatingStates.eHSC_MANUAL_HSM

                            rc = GlobalConsts.eCommunityType.REMOTE
                    End Select
            End Select

            Return rc

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Checks whether the chosen channel bandwidth clashes with HSS on the given site and, if so,
    ''' shows frmCBWAlert. Both outputs are reset first, so an exception leaves p_needToAlert False
    ''' and p_alertResult Cancel.
    ''' </summary>
    Private Sub CheckHSSConditions(ByVal p_HSSCommunityType As GlobalConsts.eCommunityType, ByRef p_needToAlert As Boolean, ByRef p_alertResult As DialogResult)
        Try
            Dim cbwValue As Integer
            Dim extPulsesDetectionStatus As GlobalConsts.eHSSExtPulsesDetectionStatus
            Dim l_alertStr As String = String.Empty
            Dim l_cbwChangeRequired As Boolean = False

            p_needToAlert = False
            p_alertResult = DialogResult.Cancel

            Dim HSSState As GlobalConsts.eHSSOperatingStates = getCurrentHSSOperatingState(p_HSSCommunityType)

            ' High resolution products take the bandwidth from the first CPagePanelBRS on the BRS
            ' page, divided by 1000. The Double quotient is rounded when assigned to Integer, so
            ' 20000 gives 20 and 2500 gives 2; if no such panel exists the value stays 0. Other
            ' products parse the combo text, and non-numeric text raises an exception that ends in
            ' the catch.
            If BLLink.LocalProductId.IsHighResolution Then
                For Each lCtrl As Control In wpBRS.Controls
                    If TypeOf lCtrl Is CPagePanelBRS Then
                        cbwValue = CType(lCtrl, CPagePanelBRS).CBWValue / 1000
                        Exit For
                    End If
                Next
            Else
                cbwValue = Convert.ToInt32(cmbCBWValues.Text)
            End If

            ' An HSM site always gets the HSM alert. An HSC site gets the not-detected alert when
            ' external pulses are missing. When pulses are detected, degraded or fully
            ' functioning, it gets the wizard alert only if the bandwidth fails the RFP check,
            ' which also marks that a bandwidth change is required. Any other state or status
            ' leaves the alert text empty.
            If HSSState = GlobalConsts.eHSSOperatingStates.eHSM Then
                l_alertStr = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSM
            Else
                Select Case HSSState
                    Case GlobalConsts.eHSSOperatingStates.eHSC_AUTO_HSM_STAMDBY, GlobalConsts.eHSSOperatingStates.eHSC_MANUAL_HSM
                        extPulsesDetectionStatus = getHSSExtPulseStatus(p_HSSCommunityType)

                        'Alert #1
                        If extPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.eNotDetected Then
                            l_alertStr = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_NOT_DETECTED
                        ElseIf extPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.eDegradedState OrElse extPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.eFullyFunctioned OrElse extPulsesDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.eDetected Then
                            'Alerts #2, #3
                            If Not IsCBWandRFPComplies(p_HSSCommunityType, cbwValue) Then
                                l_alertStr = GlobalConsts.HSS_CBW_MODIFICATION_FOR_HSC_DETECTED_WIZARD
                                l_cbwChangeRequired = True
                            End If
                        End If
                End Select
            End If

            ' With no alert text there is nothing to show, so p_needToAlert is set True and
            ' p_alertResult stays Cancel.
            If l_alertStr = String.Empty Then
                p_needToAlert = True
                Return
            End If

            Dim strNote As String

            ' The note under the alert depends on product and operation. FCC DFS products get the
            ' one-channel note when exactly one channel is checked and the FCC note otherwise.
            ' Other products get the config note in eConfig operation and the install note
            ' otherwise.
            If IsFccDfsProduct Then
                If lstAvailableChannels.CheckedItems.Count = 1 Then
                    strNote = GlobalConsts.HSS_CBW_MODIFICATION_FCC_ONE_CHANNEL_NOTE
                Else
                    strNote = GlobalConsts.HSS_CBW_MODIFICATION_FCC_NOTE
                End If
            ElseIf m_Operation = GlobalConsts.eOperation.eConfig Then
                strNote = GlobalConsts.HSS_CBW_MODIFICATION_CONFIG_NOTE
            Else
                strNote = GlobalConsts.HSS_CBW_MODIFICATION_INSTALL_NOTE
            End If

            Dim l_frmCBWAlert As New frmCBWAlert(l_alertStr, strNote, Me.Text, l_cbwChangeRequired)
            l_frmCBWAlert.ShowDialog()
            ' The result and the chosen option are both read before Dispose, because the dialog
            ' object is released right after.
            p_alertResult = l_frmCBWAlert.AlertResult

            Dim optionNumber As frmCBWAlert.eOptionNumber = l_frmCBWAlert.OptionNumber
            l_frmCBWAlert.Dispose()
            l_frmCBWAlert = Nothing

            ' The choice is acted on only when the user confirms and a bandwidth change was
            ' flagged. The first option writes eUnconfigured as the site's desired HSS state and
            ' sends it to the device; the second sets m_jumpToSummaryPage.
            If p_alertResult = DialogResult.OK AndAlso l_cbwChangeRequired Then
                If optionNumber = frmCBWAlert.eOptionNumber.eONFirst Then
                    setHSSOperatingState(p_HSSCommunityType, GlobalConsts.eHSSOperatingStates.eUnconfigured)
                ElseIf optionNumber = frmCBWAlert.eOptionNumber.eONSecond Then
                    m_jumpToSummaryPage = True
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the RFP table common to both sites, then looks up the entry for this site's external
    ''' pulse type and the given bandwidth through the local site's HSS state. The bandwidth
    ''' complies unless that entry's EDO state is OFF. Both sites' HSS state is read here without
    ''' null checks, so a missing reflector or HSS state ends in the catch and returns False, which
    ''' CheckHSSConditions treats as non-compliance.
    ''' </summary>
    Private Function IsCBWandRFPComplies(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_CBWValue As Integer) As Boolean
        Try
            Dim isOK As Boolean = True
            Dim extPulseType As GlobalConsts.eHSSExtPulseTypes
            Dim commonRfpTable As SortedList(Of String, RFPTableValue) = Nothing

            commonRfpTable = CHSSState.BuildCommonRfpTable( _
                Link.LocalSiteReflector.HSSState.RFPTableList, Link.RemoteSiteReflector.HSSState.RFPTableList)
            extPulseType = getHSSExtPulseType(p_communityType)

            Dim rfpValue As RFPTableValue = Link.LocalSiteReflector.HSSState.GetRFPTableValue(extPulseType, p_CBWValue, commonRfpTable)

            'if at least one state of EDO1 or EDO2 is OFF, alert about wrong framing
            If rfpValue.EDOState = GlobalConsts.eRFPState.OFF Then
                isOK = False
            End If

            Return isOK
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stores the desired HSS operating state on the chosen site's reflector and returns the result
    ''' of setObjData, which sends it. Returns False when the reflector is missing, when the
    ''' community type is neither site, or on an exception.
    ''' </summary>
    Private Function setHSSOperatingState(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_HSSOperatingStateValue As GlobalConsts.eHSSOperatingStates) As Boolean
        Try
            Dim ret As Boolean = False

            If p_communityType = GlobalConsts.eCommunityType.LOCAL Then
                If Not Link.LocalSiteReflector Is Nothing Then
                    Link.LocalSiteReflector.HSSDesiredOperatingState = p_HSSOperatingStateValue
                    ret = Link.LocalSiteReflector.setObjData()
                End If
            ElseIf p_communityType = GlobalConsts.eCommunityType.REMOTE Then
                If Not Link.RemoteSiteReflector Is Nothing Then
                    Link.RemoteSiteReflector.HSSDesiredOperatingState = p_HSSOperatingStateValue
                    ret = Link.RemoteSiteReflector.setObjData()
                End If
            End If

            Return ret

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Shows an information icon with a tooltip in the service icon panel when a service the master
    ''' site could offer is unavailable because HSC is unconfigured or throughput is restricted. The
    ''' first matching service alone decides the reason.
    ''' </summary>
    Private Sub checkForBannedServices()
        Try
            Dim lNeedInformationIcon As Boolean = False
            Dim lTdmUnavailableReason As CARAServiceWrapper.eTDMUnavailableReasons = -1
            Dim lWarnMsg As String = String.Empty
            Dim lNotifyIcon As WmuxCommonCS.GlobalConsts.eNotifyIcon = Nothing

            If Not Link.MasterSiteReflector.ARAPossibleServicesValues Is Nothing Then
                For Each lReflectedService As CARAServiceWrapper In Link.MasterSiteReflector.ARAPossibleServicesValues.Values
                    If Not lReflectedService.IsAvailable AndAlso (lReflectedService.TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.eHSCUnconfigured OrElse lReflectedService.TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.eThroughputRestrictions) Then
                        lNeedInformationIcon = True
                        lTdmUnavailableReason = lReflectedService.TDMUReason
                        Exit For
                    End If
                Next
            End If

            If lNeedInformationIcon Then

                ' For the HSC reason the message depends on the master site's current HSS state.
                ' In any other state no message is chosen, and the method leaves without touching
                ' the panel.
                If lTdmUnavailableReason = CARAServiceWrapper.eTDMUnavailableReasons.eHSCUnconfigured Then
                    If Not Link.MasterSiteReflector.HSSState Is Nothing Then
                        If Link.MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.eHSM Then
                            lWarnMsg = GlobalResource.genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSM
                        ElseIf Link.MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.eHSC_AUTO_HSM_STAMDBY OrElse _
                               Link.MasterSiteReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.eHSC_MANUAL_HSM Then
                            lWarnMsg = GlobalResource.genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSC
                        End If
                    End If

                ElseIf lTdmUnavailableReason = CARAServiceWrapper.eTDMUnavailableReasons.eThroughputRestrictions Then
                    lWarnMsg = GlobalResource.genMsg_TDM_UNAVAILABLE_DUE_THROUGHPUT
                End If
                If lWarnMsg <> String.Empty Then
                    lNotifyIcon = WmuxCommonCS.GlobalConsts.eNotifyIcon.NOTIFICATION_ICON_INFO
                Else
                    Exit Sub
                End If

                'added to avoid config to non FX due to TDM issue.
                If ConfigurationAvailable() = True Then
                    If Link.MasterSiteReflector.DesiredTrunks > 0 AndAlso (Link.MasterSiteReflector.DesiredTrunks > Link.BasicDataObj.CurrentTrunks) Then
                        lNotifyIcon = GlobalConsts.eNotifyIcon.BANDWIDTH_WARNING_ICON
                    End If

                End If
            Else
                Exit Sub
            End If

            ' The enum is tested as a number, so any icon other than the zero value passes. The
            ' panel is emptied first so that it holds one icon at a time.
            If lNotifyIcon Then
                Dim l_LabelNotify1 As New CLabelNotify(True)
                pnlServiceIcon.Controls.Clear()
                l_LabelNotify1.NotificatinIcon = lNotifyIcon
                l_LabelNotify1.TooltipText = lWarnMsg
                l_LabelNotify1.Dock = DockStyle.Fill
                pnlServiceIcon.Controls.Add(l_LabelNotify1)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Disposes the icon placed by checkForBannedServices before clearing the panel, because
    ''' Controls.Clear only removes controls and does not dispose them. The first control is assumed
    ''' to be a CLabelNotify; if the cast fails, the catch still clears the panel.
    ''' </summary>
    Private Sub removeServicesInformationIcon()
        Try
            If pnlServiceIcon.Controls.Count > 0 Then
                Dim lCtrl As CLabelNotify = CType(Me.pnlServiceIcon.Controls(0), CLabelNotify)
                lCtrl.Dispose()
                pnlServiceIcon.Controls.Clear()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            pnlServiceIcon.Controls.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' TDM backup is reported only when the common feature set of both agent versions includes
    ''' TDMBackup, the local monitor has a TDM backup state at index 1, and both sites' IDU type is
    ''' MRMC2. A failed feature lookup, a missing object or an exception gives False.
    ''' </summary>
    Friend ReadOnly Property TDMBackupSupported() As Boolean
        Get
            Dim l_Features As CProductID.Features
            Try
                If BLLink.LocalProductId.CommonSupportedFeatures(BLLink.LocalProductId.AgentVersion, BLLink.RemoteProductId.AgentVersion, l_Features) Then
                    If l_Features.TDMBackup Then
                        If Not BLLink.LocalMonitor Is Nothing AndAlso _
                            Not BLLink.LocalMonitor.TDMBackupState(1) Is Nothing AndAlso _
                            Not BLLink.LocalSiteReflector.IDUObj Is Nothing AndAlso _
                            BLLink.LocalSiteReflector.IDUObj.Type = BLConsts.eIDUType.MRMC2 AndAlso _
                            Not BLLink.RemoteSiteReflector.IDUObj Is Nothing AndAlso _
                            BLLink.RemoteSiteReflector.IDUObj.Type = BLConsts.eIDUType.MRMC2 Then

                            Return True
                        End If
                    End If
                End If

                Return False
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Picks the page index that follows the system page. If either site has supported, external
    ''' and active antenna gain, the antenna gain page is used, unless its index is 0. In that case,
    ''' and when neither site qualifies, the next page is DFS channels for non high resolution
    ''' products and BRS otherwise. An exception returns the DFS channels page index.
    ''' </summary>
    Private Function nextPageAfterSystemPage() As Integer
        Try
            If (BLLink.LocalProductId.AntennaGainSupported AndAlso BLLink.LocalProductId.AntennaGainExternal AndAlso _
                BLLink.LocalProductId.AntennaGainActive) OrElse _
                (BLLink.RemoteProductId.AntennaGainSupported AndAlso BLLink.RemoteProductId.AntennaGainExternal AndAlso _
                BLLink.RemoteProductId.AntennaGainActive) Then
                Dim l_AntennaPageIndex As Integer = getWizardPageIndex(wpAntennaGain, False)
                If l_AntennaPageIndex = 0 Then
                    If Not BLLink.LocalProductId.IsHighResolution Then
                        Return getWizardPageIndex(wpDFSChannels, False)
                    Else
                        Return getWizardPageIndex(wpBRS, False)
                    End If
                Else
                    Return l_AntennaPageIndex
                End If
            Else
                If Not BLLink.LocalProductId.IsHighResolution Then
                    Return getWizardPageIndex(wpDFSChannels, False)
                Else
                    Return getWizardPageIndex(wpBRS, False)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return getWizardPageIndex(wpDFSChannels, False)
        End Try
    End Function


    ''' <summary>
    ''' A site qualifies when its antenna gain is supported, external and active and its reflector
    ''' has not yet accepted the antenna gain; the result is True if either site qualifies. Unlike
    ''' nextPageAfterSystemPage, acceptance is taken into account here.
    ''' </summary>
    Friend ReadOnly Property AntennaGainSupported() As Boolean
        'The page doesn't need to invoked anymore if either Antenna gain of both sites is in the same dB value or config run was ACCEPTED
        Get
            Try
                Dim l_LocalSupported As Boolean = False
                Dim l_RemoteSupported As Boolean = False

                l_LocalSupported = BLLink.LocalProductId.AntennaGainSupported
                l_LocalSupported = l_LocalSupported AndAlso BLLink.LocalProductId.AntennaGainExternal
                l_LocalSupported = l_LocalSupported AndAlso BLLink.LocalProductId.AntennaGainActive
                l_LocalSupported = l_LocalSupported AndAlso Not BLLink.LocalSiteReflector.IsAntennaGainAccepted

                l_RemoteSupported = BLLink.RemoteProductId.AntennaGainSupported
                l_RemoteSupported = l_RemoteSupported AndAlso BLLink.RemoteProductId.AntennaGainExternal
                l_RemoteSupported = l_RemoteSupported AndAlso BLLink.RemoteProductId.AntennaGainActive
                l_RemoteSupported = l_RemoteSupported AndAlso Not BLLink.RemoteSiteReflector.IsAntennaGainAccepted
                Return l_LocalSupported OrElse l_RemoteSupported
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' True only when the agents' common feature set can be read and it includes the TDM jitter
    ''' buffer feature.
    ''' </summary>
    Friend ReadOnly Property TDMJBSupported() As Boolean
        Get
            Dim l_Features As CProductID.Features
            Try
                If BLLink.LocalProductId.CommonSupportedFeatures(BLLink.LocalProductId.AgentVersion, BLLink.RemoteProductId.AgentVersion, l_Features) Then
                    If l_Features.TDMJB Then
                        Return True
                    End If
                End If
                Return False
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Hosts the service wizard panel in the service tab, removes the ARA group from its page, sets
    ''' the jitter buffer warning icon and text, and shows the tab control.
    ''' </summary>
    Private Sub initServicePageControls()
        Try
            tpService.Controls.Add(pnlServiceWiz)
            pnlServiceWiz.Dock = DockStyle.Fill

            'Silence ARA support in this sw release
            Me.wpARAServices.Controls.Remove(Me.grpARA)

            lblJBWarning.NotificatinIcon = GlobalConsts.eNotifyIcon.JB_WARNING_ICON
            lblJBWarning.Text = GlobalConsts.TdmJitterBufferWarning

            tabCtrlService.Visible = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

End Class
