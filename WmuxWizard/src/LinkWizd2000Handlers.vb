' Sets up a wizard form that installs or configures a radio link between a local and a remote
' site, and handles its password and channel-bandwidth steps. The constructor fills in page texts,
' applies read-only locking, builds the ARA and TDM quality views and starts monitoring with the
' caller's local and remote link-quality arrays. loadCBWValues fills cmbCBWValues from the
' intersection of both sites' bandwidths. Changing that selection recomputes the frequency-manager
' state. setChannelBandwidth writes the chosen bandwidth and install frequency to both site
' reflectors and then moves the DFS flow on. m_linkPasswordDialogIsOpened tracks the password
' dialog, so closeLinkPasswordDialog can close it while changeLinkPassword waits on it.
Imports WmuxWizard
Imports WmuxBusinessLogic
Imports XPanderControl
Imports BraveRo
Imports WmuxMVCInterfaces
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS

Namespace Global.WmuxWizard
Partial Public Class LinkWizd2000
    Inherits Form

#Region "'Constructor"
    ''' <summary>
    ''' Calls the parameterless constructor first, so every page and control exists before texts and
    ''' settings are applied. The two Try blocks are separate: if setting the texts fails, the error
    ''' is logged and setup still goes on with read-only mode, events and the quality views.
    ''' </summary>
    Public Sub New(ByRef p_BLCLAdapter As ICommunicationAdapter, ByVal Operation As eOperation, ByRef pLocalLQ() As CPER.PER, ByRef pRemoteLQ() As CPER.PER, ByVal ManagerName As String, ByVal CompanyNameName As String, ByRef pInfo As Info, ByVal p_ReadOnlyMode As Boolean, ByVal p_encMACAddress As String)
        MyClass.New()

        Try
            m_BLCLAdapter = p_BLCLAdapter
            m_Info = pInfo

            m_ManagerName = ManagerName
            m_Operation = Operation

            Select Case m_Operation
                Case eOperation.eInstallation
                    ' When the selected operation is unavailable, a warning is shown and Exit Sub
                    ' leaves the constructor at once. Read-only mode, events and monitoring are
                    ' then never set up, and the form keeps its initial text.
                    Dim IsInstallationAvailable As Boolean = InstallationAvailable()
                    If IsInstallationAvailable Then
                        Me.Text = TTL_LINK_INSTALLATION
                        WizardControl.Title = frmMDITxt_Install
                        m_msgTitle = TTL_LINK_INSTALLATION
                    Else
                        Dim msg As String = frmMDITxt_Install & " " & LinkWzdMsg_NotAvailable & "."
                        MessageBox.Show(msg, TTL_LINK_INSTALLATION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                Case eOperation.eConfiguration
                    Dim IsConfigurationAvailable As Boolean = ConfigurationAvailable()
                    If IsConfigurationAvailable Then
                        Me.Text = TTL_LINK_CONFIGURATION
                        WizardControl.Title = frmMDITxt_Configure
                        m_msgTitle = TTL_LINK_CONFIGURATION
                    Else
                        Dim msg As String = frmMDITxt_Configure & " " & LinkWzdMsg_NotAvailable & "."

                        MessageBox.Show(msg, TTL_LINK_CONFIGURATION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
            End Select

            WizardControl.WelcomeText() = LinkWzdMsg_Welcome
            wpSystem.Heading = LinkWizTxt_wpSystemHeading
            wpSystem.Description = LinkWizTxt_wpSystemDescription

            ' update xpander content
            wpDFSChannels.Heading = LinkWizTxt_wpDFSChannelsHeading
            wpDFSChannels.Description = LinkWizTxt_wpBRSDescription

            wpBRS.Heading = LinkWizTxt_wpBRSHeading
            wpBRS.Description = LinkWizTxt_wpBRSDescription

            wpAntennaGain.Heading = LinkWizTxt_wpAntennaGainHeading
            wpAntennaGain.Description = LinkWzd2000Txt_wpAntennaGainDescription

            wpHSS.Heading = LinkWizTxt_wpHSSHeading
            wpHSS.Description = LinkWizTxt_wpHSSDescription

            wpARAServices.Heading = CPagePanelServicesTxt_lblServices
            wpARAServices.Description = LinkWizTxt_wpARAServicesDescription

            wpTDMParameters.Heading = LinkWizTxt_wpMCTdmParametersHeading
            wpTDMParameters.Description = LinkWizTxt_wpMCTdmParametersDescription

            wpTDMBackup.Heading = LinkWizTxt_wpTDMBackupHeading
            wpTDMBackup.Description = LinkWizTxt_wpTDMBackupDescription

            XPander1.CaptionText = LinkWizTxt_Xpander1

            TDMViewAMA.CaptionSub = LinkWzd2000Txt_TdmViewAmaTitle
            ' Padding to the caption's own length plus four indents it by exactly four spaces,
            ' e.g. "RSS" padded to 7 becomes "    RSS".
            TDMViewAMA.CaptionSub = TDMViewAMA.CaptionSub.PadLeft(4 + TDMViewAMA.CaptionSub.Length)

            RadioView.CaptionSub = ctlRadioInterfaceTxt_RssTitle
            RadioView.CaptionSub = RadioView.CaptionSub.PadLeft(4 + RadioView.CaptionSub.Length)
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)

        End Try

        Try
            ' Must be stored before checkWorkingMode runs, because that method reads
            ' m_readOnlyMode to decide whether to lock the pages.
            m_readOnlyMode = p_ReadOnlyMode
            m_encMACAddress = p_encMACAddress

            checkWorkingMode()
            m_Regional = New CRegional(ManagerName, CompanyNameName)
            AddEvents()
            addARAHandlers()

            If ARASupported Then
                With RadioView
                    .Visible = True
                    .Type = RadioViewCtrl.eType.Normal
                    .StartBarColor = Color.LightGreen
                    .BarColor = Color.ForestGreen
                    .BarSize = 44
                    .BarSizeW = 95
                    .LimitBorder = False
                    .LimitColor = Color.MediumSeaGreen

                    ' The view height is the measured height of one line of 9.75 pt Arial times
                    ' the item count, plus a margin of 10 with small screen fonts or 11 otherwise.
                    ' For example, a 15.4 line and 3 items give 46.2, rounded to 46, plus 10 makes
                    ' 56. TDMViewAMA then takes the same width.
                    Dim IsScreenFontSmall As Boolean = GlobalMethods.IsScreenFontSmall()
                    Dim dobScaleHeight As Integer
                    If IsScreenFontSmall Then
                        dobScaleHeight = 10
                    Else
                        dobScaleHeight = 11
                    End If

                    Dim ff As New Font("Arial", 9.75, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                    Dim siz As SizeF = Me.CreateGraphics.MeasureString("Hello World123", ff)
                    .Height = CInt(Math.Round(siz.Height * .Items.Count)) + dobScaleHeight
                    TDMViewAMA.Width = RadioView.Width
                End With
            End If

            ' Column 1 shows the local site name and column 2 the remote one, in the same
            ' local-then-remote order as the arrays passed to StartMonitor.
            RadioView.RadioView.Columns(1).Text = Link.LocalSiteReflector.Name
            RadioView.RadioView.Columns(2).Text = Link.RemoteSiteReflector.Name

            RadioView.StartMonitor(pLocalLQ, pRemoteLQ)
            RadioView.Visible = True

            TDMViewAMA.BarSize = 40
            TDMViewAMA.CaptionRelativePosition = False
            TDMViewAMA.Style = LinkQualityCtrl.eStyle.MultipleColor
            TDMViewAMA.BlendColor1 = Color.Red
            TDMViewAMA.BlendColor2 = Color.Yellow
            TDMViewAMA.BlendColor3 = Color.Green
            TDMViewAMA.SizeColor1 = "0.3"
            TDMViewAMA.SizeColor2 = "0.6"
            TDMViewAMA.Visible = True

            ' With large screen fonts, the small font is rebuilt in TTC_FONT_NAME at 1/1.25 of its
            ' current size, e.g. 10 pt becomes 8 pt.
            If Not GlobalMethods.IsScreenFontSmall() Then
                Dim fontName As String = TTC_FONT_NAME

                TDMViewAMA.SmallFont = New Font(fontName, TDMViewAMA.SmallFont.SizeInPoints / 1.25, FontStyle.Regular, GraphicsUnit.Point)
            End If

            ' Only when a link manager exists, raises a ROAttemptFailedAfterConsecutiveExceptions
            ' interrupt with no payload and community type eNone.
            If Not Link.LinkManager Is Nothing Then
                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.ROAttemptFailedAfterConsecutiveExceptions, Nothing, eCommunityType.eNone)
            End If
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' In read-only mode, walks the wizard's child controls and locks each WizardPage according to
    ''' its name. The ARA services page is left as it is and the antenna gain page stays enabled.
    ''' Every other page, except the DFS channels page, is disabled as a whole. Nothing happens when
    ''' the form is not read-only.
    ''' </summary>
    Private Sub checkWorkingMode()
        Try
            If m_readOnlyMode Then
                Dim ctrl As Control

                If Me.WizardControl.Controls IsNot Nothing AndAlso Me.WizardControl.Controls.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To Me.WizardControl.Controls.Count - 1
                        If TypeOf Me.WizardControl.Controls.Item(i) Is WizardControl.WizardPage Then
                            If Me.WizardControl.Controls.Item(i).Name = wpARAServices.Name Then
                                ' No need to disable this page, fields validate themselves.
                            ElseIf Me.WizardControl.Controls.Item(i).Name = wpDFSChannels.Name Then
                                ' On the DFS channels page only the inner controls are disabled:
                                ' each control in pnlChannels, and each child of grpAutoMode. The
                                ' group box itself is kept enabled, and so is the page.
                                For Each ctrl In pnlChannels.Controls
                                    ctrl.Enabled = False
                                Next

                                grpAutoMode.Enabled = True
                                For Each ctrl In grpAutoMode.Controls
                                    ctrl.Enabled = False
                                Next
                            ElseIf Me.WizardControl.Controls.Item(i).Name = wpAntennaGain.Name Then
                            Else
                                Me.WizardControl.Controls.Item(i).Enabled = False
                            End If
                        End If
                    Next

                End If

            End If

        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
        End Try

    End Sub


#Region "'Link Password change"

    ''' <summary>
    ''' Opens the password dialog and clears the error on the button only when the change succeeded.
    ''' A cancelled or failed change leaves any existing error in place.
    ''' </summary>
    Private Sub btnChangeLinkPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeLinkPassword.Click
        Try
            Dim result As Boolean = False

            result = changeLinkPassword()

            If result Then
                setControlError(btnChangeLinkPassword, "")
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmLinkPassword modally in change mode, with an empty current password and
    ''' m_encMACAddress as the proposed new password. Returns the dialog's ChangedSuccessfully flag.
    ''' The open flag is set around ShowDialog so that closeLinkPasswordDialog knows a dialog is
    ''' showing.
    ''' </summary>
    Private Function changeLinkPassword() As Boolean

        Try
            Dim newPassword As String
            Dim modifyPassword As Boolean = True
            Dim IsPasswordChanged As Boolean = False
            Dim currentPassword As String = ""

            newPassword = ""
            currentPassword = ""
            newPassword = m_encMACAddress

            m_frmLinkPassword = New frmLinkPassword(m_BLCLAdapter, Me.Community, currentPassword, modifyPassword, newPassword)

            ' This flag is used for dirty but quick solution: password entered incorrect, but accepted. 
            m_linkPasswordDialogIsOpened = True

            m_frmLinkPassword.ShowDialog()
            ' The result is read before Dispose, and the form is not touched after it is disposed.
            IsPasswordChanged = m_frmLinkPassword.ChangedSuccessfully
            m_frmLinkPassword.Dispose()

            ' This flag is used for dirty but quick solution: password entered incorrect, but accepted. 
            m_linkPasswordDialogIsOpened = False

            Return IsPasswordChanged
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            ' Resets the open flag on failure, so closeLinkPasswordDialog will not try to close a
            ' dialog that is no longer shown, and reports no change.
            If m_linkPasswordDialogIsOpened Then m_linkPasswordDialogIsOpened = False
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Closes the password dialog from outside its modal loop, which ends ShowDialog inside
    ''' changeLinkPassword. The flag is cleared before Close, so a second call does nothing. With no
    ''' open dialog or no form instance, the call has no effect.
    ''' </summary>
    Friend Sub closeLinkPasswordDialog()
        Try

            ' This flag is used for dirty but quick solution: password entered incorrect, but accepted. 
            If m_linkPasswordDialogIsOpened = True Then
                If m_frmLinkPassword IsNot Nothing Then
                    m_linkPasswordDialogIsOpened = False
                    m_frmLinkPassword.Close()
                End If

            End If

        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)

        End Try

    End Sub

#End Region

#Region "'Channel Bandwidth"

    ''' <summary>
    ''' Refills cmbCBWValues with the bandwidths both sites offer and selects the master's current
    ''' one. Returns True only when all three site reflectors exist and the current bandwidth is
    ''' among the listed items; otherwise the combo may be left unselected.
    ''' </summary>
    Private Function loadCBWValues() As Boolean
        Try
            Dim bResult As Boolean = False

            Dim CBWValue As Integer = 0
            Dim bAdd As Boolean = False
            m_isCBWLoaded = False
            If Not Link.MasterSiteReflector Is Nothing AndAlso Not Link.LocalSiteReflector Is Nothing AndAlso Not Link.RemoteSiteReflector Is Nothing Then
                Dim CBWLista As List(Of CCBWItemWrapper) = Link.MasterSiteReflector.intersectCBWArrays(Link.LocalSiteReflector.AvailableChannelBandwidths, Link.RemoteSiteReflector.AvailableChannelBandwidths)

                CBWValue = Link.MasterSiteReflector.CurrentChannelBandwidthValue
                ' The reflector value is divided by 1000 so it can be compared with the listed
                ' items, e.g. 20000 becomes 20. It must equal an added item for the final
                ' selection to happen.
                CBWValue = CBWValue / 1000
                If Not CBWLista Is Nothing AndAlso CBWLista.Count > 0 Then
                    If cmbCBWValues.Items.Count > 0 Then
                        cmbCBWValues.Items.Clear()
                    End If

                    ' The restriction icon is removed before the loop and added back whenever the
                    ' range check rejects a bandwidth, so it reflects only this fill.
                    RemoveCbwRestrictionIcon()
                    Dim OppositeToMasterBand As eSites = CbwRestrictionSites()

                    For i As Integer = 0 To CBWLista.Count - 1
                        Dim value As Integer = CBWLista(i).CBWValue
                        Dim state As eCBWACSStates = CBWLista(i).CBWState

                        If GlobalMethods.IsNumeric(value) Then
                            ' Only Enabled or Restricted bandwidths are candidates. While the
                            ' frequency manager is in auto search, only Restricted ones are added;
                            ' in any other manager state both kinds are added.
                            If (state = eCBWACSStates.eEnabled OrElse state = eCBWACSStates.eRestricted) Then
                                If Not Link.FrequencyManager Is Nothing Then
                                    Dim fManagerState As CFrequencyManager.eStates = Link.FrequencyManager.State
                                    If fManagerState = CFrequencyManager.eStates.eAutoSearch Then
                                        If state = eCBWACSStates.eRestricted Then
                                            bAdd = True
                                        End If
                                    Else
                                        bAdd = True
                                    End If
                                End If

                                ' A candidate is dropped, and the restriction icon is shown, when
                                ' it cannot be used in the current range for the master's HSS
                                ' external pulse type and the sites opposite the master band.
                                Dim bIsCbwAvailableInCurRange As Boolean = IsCbwAvilableInCurrentRange(value, Link.MasterSiteReflector.HSSState.ExternalPulseType, OppositeToMasterBand)
                                If Not bIsCbwAvailableInCurRange Then
                                    bAdd = False
                                    AddCbwRestrictionIcon()
                                End If

                            End If

                        End If
                        If bAdd Then
                            cmbCBWValues.Items.Add(value)
                        End If
                    Next

                End If
                ' Contains compares boxed Integers, so the current value is selected only when an
                ' identical integer was added above.
                If Not cmbCBWValues.Items Is Nothing AndAlso cmbCBWValues.Items.Contains(CBWValue) Then
                    cmbCBWValues.SelectedItem = CBWValue
                    bResult = True
                End If
            End If

            Return bResult
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Ignored until m_isCBWLoaded is set, so filling the combo in loadCBWValues does not trigger a
    ''' state rebuild. Otherwise it recomputes the frequency-manager state and redraws the view for
    ''' that state.
    ''' </summary>
    Private Sub cmbCBWValues_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not m_isCBWLoaded Then
                Exit Sub
            End If

            Dim currentStatus As CFrequencyManager.eStates = getCurrentStatus()
            prepareCurrentView(currentStatus)
            ' For read-only sessions or FCC-restricted users, the channel list is enabled but
            ' read-only, so it can still be viewed but not changed.
            If m_readOnlyMode OrElse Link.LocalProductId.IsFCCRestrictedUser Then
                lstAvailableChannels.Enabled = True
                lstAvailableChannels.IsReadOnly = True
            End If
            ' if the "CBW" combo box content is modified, disable dfs and specific combo.
            If m_Operation = eOperation.eInstallation AndAlso Not IsFccDfsProduct Then
                If cmbCBWValues.IsDirty Then
                    cbxDFSChannels.Enabled = False
                    udDFSSpecific.Enabled = False
                    pnlCBWIcon.Visible = True
                Else
                    pnlCBWIcon.Visible = False
                End If
                pnlInstallFreq.Visible = False
            End If
            AdjustRangeTooltip(udDFSSpecific)

        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adjusts a frequency-manager state to the ACS state of the selected bandwidth. AutoDisabled
    ''' forces eFixedCorrect and Enabled forces eAutoSearchCBW. For Restricted, eAutoSearchCBW and
    ''' eFixedIncorrect become eAutoSearchFreq, and the other listed states pass through. With no
    ''' product ID, no CBW support or no master reflector, the input is returned unchanged, as it is
    ''' after an exception.
    ''' </summary>
    Private Function combineCurrentStatus(ByVal p_state As CFrequencyManager.eStates) As CFrequencyManager.eStates
        Try
            Dim state As CFrequencyManager.eStates = p_state
            Dim CBWValue As Integer
            If (Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported) Then


                If Not Link.MasterSiteReflector Is Nothing Then
                    ' Uses the combo's text when it is numeric; otherwise falls back to the
                    ' master's current bandwidth divided by 1000, e.g. 40000 gives 40.
                    If GlobalMethods.IsNumeric(cmbCBWValues.Text) Then
                        CBWValue = Convert.ToInt32(cmbCBWValues.Text)
                    Else
                        CBWValue = Link.MasterSiteReflector.CurrentChannelBandwidthValue
                        CBWValue = CBWValue / 1000
                    End If
                    Dim CBWState As eCBWACSStates = Link.MasterSiteReflector.getCBWStateByValue(CBWValue)
                    If CBWState = eCBWACSStates.eAutoDisabled Then
                        state = CFrequencyManager.eStates.eFixedCorrect
                    ElseIf CBWState = eCBWACSStates.eEnabled Then
                        state = CFrequencyManager.eStates.eAutoSearchCBW
                    ElseIf CBWState = eCBWACSStates.eRestricted Then
                        Select Case p_state
                            Case CFrequencyManager.eStates.eAutoSearch
                                state = p_state
                            Case CFrequencyManager.eStates.eAutoSearchFreq
                                state = p_state
                            Case CFrequencyManager.eStates.eAutoSearchCBW
                                state = CFrequencyManager.eStates.eAutoSearchFreq
                            Case CFrequencyManager.eStates.eFixedCorrect
                                state = p_state
                            Case CFrequencyManager.eStates.eFixedIncorrect
                                state = CFrequencyManager.eStates.eAutoSearchFreq
                        End Select
                    End If
                End If
            End If
            Return state
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            Return p_state
        End Try
    End Function

    ''' <summary>
    ''' Writes the chosen bandwidth to both site reflectors once the user confirms the change, then
    ''' drives the DFS flow. Returns False when the combo text is not numeric or the change is not
    ''' confirmed. Once confirmed it returns True, and the outcome of the writes is kept in
    ''' m_CBWSetSuccessfully.
    ''' </summary>
    Private Function setChannelBandwidth() As Boolean
        Try
            ' This flag is used for dirty but quick solution: making a channel disappear, results in an inconsistent displayed information.
            Dim bResult As Boolean = False
            Dim IsCBWModified As Boolean = False
            Dim bAutoSearchModified As Boolean = False
            m_CBWSetSuccessfully = False
            m_jumpToSummaryPage = False
            If GlobalMethods.IsNumeric(cmbCBWValues.Text) Then
                IsCBWModified = promptCBWModificationMessage()

                If IsCBWModified Then
                    ' With automatic channel selection off, the chosen channel is validated. It is
                    ' the dropdown value when that is numeric, otherwise the spinner value,
                    ' formatted to three decimals, e.g. 5.18 becomes "5.180".
                    If Not chkAutoChannelSelection.Checked Then
                        Dim newChannelFreq As String
                        If Not GlobalMethods.IsNumeric(cbxDFSChannels.Text) Then
                            newChannelFreq = String.Format("{0:0.000}", udDFSSpecific.Value)
                        Else
                            newChannelFreq = String.Format("{0:0.000}", Convert.ToDouble(cbxDFSChannels.Text))
                        End If

                        'Invoke the validation methods and verify if the value if under /out of range and if it is restricted.
                        checkSpecificChannel(newChannelFreq)

                    End If

                    Dim channelBandwidth As Integer 'It is set with exact frequency:  channelBandwidth * TIME_1000MSEC
                    ' The combo holds the reduced value shown to the user; the reflectors receive
                    ' it scaled by TIME_1000MSEC.
                    channelBandwidth = Convert.ToInt32(cmbCBWValues.Text) * TIME_1000MSEC

                    ' this is needed in order not to check spectrum analysis configuration again.
                    'If the user decides to stay on the same channel, tunnig will be done later anyway.
                    Dim InstFreqInKhz As Integer

                    ' With central-frequency support, the install frequency is chosen by
                    ' operation. During configuration it comes from the spinner or the dropdown.
                    ' During installation it comes from nudInstallFreq when its panel shows,
                    ' otherwise from the master's current air frequency. Displayed values are
                    ' multiplied by 1000, e.g. 5745 becomes 5745000.
                    If CentralFrequencySupported Then
                        If m_Operation = eOperation.eConfiguration Then
                            If udDFSSpecific.Visible Then
                                InstFreqInKhz = Convert.ToInt32(udDFSSpecific.Value * 1000)
                            Else
                                InstFreqInKhz = Convert.ToInt32(Convert.ToDouble(cbxDFSChannels.Text) * 1000)
                            End If

                        Else
                            If pnlInstallFreq.Visible Then
                                ' catch desired value because of the peraonality match screen (this screen does not change the reflector values)
                                InstFreqInKhz = Convert.ToInt32(nudInstallFreq.Value * 1000)
                            Else
                                InstFreqInKhz = Link.MasterSiteReflector.CurrentAirFrequency
                            End If
                        End If

                        ' During FCC DFS installation, a frequency that is incompatible with the
                        ' chosen bandwidth is replaced by the first default frequency for this
                        ' community.
                        If IsFccDfsProduct AndAlso Not m_Operation = eOperation.eConfiguration Then
                            Dim retValue As Boolean = IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, InstFreqInKhz.ToString)
                            If Not retValue Then
                                InstFreqInKhz = Link.FrequencyManager.GetDefaultFrequenciesValues(Community)(0)
                            End If
                        End If

                        ' Both reflectors get the same bandwidth and frequency, the remote one
                        ' before the local one. On FCC DFS products, the desired trunks and rate
                        ' index are reset to 0 on both before the write.
                        Link.RemoteSiteReflector.SetInstallAndCBWValue(channelBandwidth, InstFreqInKhz)
                        Link.LocalSiteReflector.SetInstallAndCBWValue(channelBandwidth, InstFreqInKhz)

                        If IsFccDfsProduct Then
                            Link.RemoteSiteReflector.DesiredTrunks = 0
                            Link.LocalSiteReflector.DesiredTrunks = 0
                            Link.RemoteSiteReflector.DesiredRateIndex = 0
                            Link.LocalSiteReflector.DesiredRateIndex = 0
                        End If


                        ' And does not short-circuit, so the local write runs even when the remote
                        ' one fails; bResult is True only if both writes succeed.
                        bResult = Link.RemoteSiteReflector.setObjData()
                        bResult = bResult And Link.LocalSiteReflector.setObjData()

                        If bResult Then
                            ' After a successful write, the new values become the controls'
                            ' initial values, so they no longer count as dirty. nudInstallFreq is
                            ' reset in its displayed units by dividing by 1000.
                            cmbCBWValues.updateInitialValue(cmbCBWValues.Text)
                            If m_Operation = eOperation.eConfiguration Then
                                udDFSSpecific.IsDirty = False
                                cbxDFSChannels.IsDirty = False
                            Else
                                If nudInstallFreq.IsDirty Then
                                    nudInstallFreq.UpdateInitialValue(InstFreqInKhz / 1000)
                                End If
                            End If
                        End If

                    Else
                        ' Without central-frequency support, only the bandwidth is set, on each
                        ' reflector that exists, before both are written.
                        If Not Link.LocalSiteReflector Is Nothing Then Link.LocalSiteReflector.CurrentChannelBandwidthValue = channelBandwidth
                        If Not Link.RemoteSiteReflector Is Nothing Then Link.RemoteSiteReflector.CurrentChannelBandwidthValue = channelBandwidth

                        bResult = Link.RemoteSiteReflector.setObjData()
                        bResult = bResult And Link.LocalSiteReflector.setObjData()

                        If bResult Then
                            cmbCBWValues.updateInitialValue(cmbCBWValues.Text)
                        End If

                    End If

                    m_CBWSetSuccessfully = bResult

                    'Whenever we set the ACS with non restricted CBW, notify ACS that it SHOULD change to Auto on slave.
                    m_ACSReSynchOn = True
                    ' Both resync flags are raised after any confirmed change, even when a write
                    ' failed.
                    m_reSynchOccurred = True

                    ' On FCC DFS products without a summary jump, configuration writes the channel
                    ' list, install frequency and parameters. Installation writes the list only
                    ' when it changed. Both then start channel reselection and its timer. A
                    ' summary jump instead hides the summary details and disables the DFS page.
                    ' The local reflector resynchronizes in either case.
                    If IsFccDfsProduct Then
                        If Not m_jumpToSummaryPage Then
                            If m_Operation = eOperation.eConfiguration Then
                                setDFSChannels()
                                'Write install freq according to the CBW that was written by the user.
                                '(Normally install freq will be equal to the CBW that appears in pnlInstallFreq.Visible = True)
                                PerformInstallFreqAdjustment()

                                SetParams()
                            Else
                                If isChannelListChanged() Then
                                    setDFSChannels()
                                End If
                            End If

                            startReselectChannel()
                            runReselectTimer()
                        Else
                            m_hideSummaryDetails = True
                            bAutoSearchModified = False
                            disableDFSWizardPage(bAutoSearchModified)

                        End If
                        ' FLAG: this is necessary in order to read the modified CBW. This flag has to be set to false in 
                        ' the ACS received data interface
                        Link.LocalSiteReflector.Resynchronize()

                    Else
                        ' On other products, configuration without a summary jump applies the
                        ' channels and waits. It then adjusts the install frequency, sets
                        ' parameters, restarts reselection and leaves through MoveToMode(False).
                        ' Installation or a summary jump marks the jump, hides the summary
                        ' details, disables the DFS page and also calls MoveToMode(False).
                        If m_Operation = eOperation.eConfiguration AndAlso Not m_jumpToSummaryPage Then
                            setDFSChannels()
                            'Wait 1 second in order that the device lower the power
                            Sleep(TIME_1000MSEC)
                            PerformInstallFreqAdjustment()

                            SetParams()

                            startReselectChannel()
                            runReselectTimer()
                            MoveToMode(False)
                        Else
                            m_hideSummaryDetails = True
                            m_jumpToSummaryPage = True
                            bAutoSearchModified = False
                            disableDFSWizardPage(bAutoSearchModified)
                            MoveToMode(False)
                        End If

                    End If

                    ' Returns True for any confirmed change, whatever the result of the writes.
                    bResult = True

                Else
                    bResult = False
                End If
            Else
                bResult = False
            End If

            Return bResult
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            Return False
        End Try
    End Function
#End Region

End Class
End Namespace
