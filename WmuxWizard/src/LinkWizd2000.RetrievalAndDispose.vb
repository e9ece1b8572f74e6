' The form's partial class tears down the wizard and runs a timed progress display while link data
' is read. It also confirms channel-bandwidth changes, filters and skips disabled frequencies, and
' drops wizard pages that do not apply to the product. StartRetrieveData starts a 500 ms timer
' that advances pbRetrievingData. StopRetrieveData ends the display when the bar fills, or earlier
' when ODUReflector_DataUpdated reports that enough data has arrived. It then re-enables Next and
' detaches the timer and MasterSiteReflector handlers. Failed reads outside background and monitor
' stages show a single message and close the form, and most methods log exceptions through
' ErrorLogger instead of rethrowing.
#Region "Imports"
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalResource
Imports WmuxBusinessLogic.Link
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports WizardControl
Imports BraveRo
Imports System.ComponentModel
#End Region

Partial Public Class LinkWizd2000 : Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Events and ARA handlers are detached and RadioView monitoring is stopped before fields
        ' are cleared and resources freed. All of this sits in one outer Try, so an exception in
        ' any step is logged and the steps after it are skipped.
        Try
            RemoveEvents()
            removeARAHandlers()
            m_BLCLAdapter = Nothing
            RadioView.StopMonitor(False)
            RadioView.Close()
            RadioView.Dispose()
            If Not m_pProductID Is Nothing Then m_pProductID = Nothing
            If Not m_Regional Is Nothing Then m_Regional = Nothing
            m_Info = Nothing
            freeResources()
            RemoveActiveControl()
            ' The inner Try keeps a failure in components or base disposal from skipping the
            ' clearing of m_wizardValidateArgs below.
            Try
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If
                MyBase.Dispose(disposing)
            Catch exp As Exception
                ErrorLogger.addToLog(exp.StackTrace, exp.Message)
            End Try
            m_wizardValidateArgs = Nothing
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    'Required by the Windows Form Designer

#End Region

    ''' <summary>
    ''' Returns True only when dlgResult ends up Yes or OK. Otherwise it returns False, which
    ''' includes the case where an exception is logged and the function falls through with its
    ''' default value. For an HSS site whose product supports HSSP2, CheckHSSConditions receives
    ''' showMessage and dlgResult, and the standard prompt appears only if showMessage is still True
    ''' afterwards.
    ''' </summary>
    Friend Function promptCBWModificationMessage() As Boolean
        Dim dlgResult As DialogResult
        Dim message As String
        Dim showMessage As Boolean
        Dim retVal As Boolean
        Dim hssSite As GlobalConsts.eCommunityType
        Try
            retVal = False
            message = ""
            showMessage = True
            If HSSSupported Then
                hssSite = getHSSSite()
                Select Case hssSite
                    Case GlobalConsts.eCommunityType.Local
                        If LocalProductId.HSSP2Supported Then CheckHSSConditions(hssSite, showMessage, dlgResult)
                    Case GlobalConsts.eCommunityType.Remote
                        If RemoteProductId.HSSP2Supported Then CheckHSSConditions(hssSite, showMessage, dlgResult)
                End Select
            End If
            If showMessage Then
                ' FCC DFS products get a note that depends on the channel count, so a single
                ' checked channel selects the one-channel text. Other products get the text for
                ' Normal or install operation. Every variant ends with the continue question.
                If IsFccDfsProduct Then
                    If lstAvailableChannels.CheckedItems.Count = 1 Then
                        message = GlobalConsts.HSS_CBW_MODIFICATION_FCC_ONE_CHANNEL_NOTE & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    Else
                        message = GlobalConsts.HSS_CBW_MODIFICATION_FCC_NOTE & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    End If
                Else
                    If m_Operation = GlobalConsts.eOperation.Normal Then
                        message = GlobalConsts.WmuxChannelBWModificationAlertNormalMode & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    Else
                        message = GlobalConsts.WmuxChannelBWModificationAlertInstallMode & Environment.NewLine & Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE
                    End If
                End If
                dlgResult = MessageBox.Show(message, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            End If
            ' If no prompt was shown and nothing assigned dlgResult, it keeps its default None
            ' value, so the result stays False.
            If dlgResult = DialogResult.Yes OrElse dlgResult = DialogResult.OK Then
                retVal = True
            End If
            Return retVal
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Despite the name, passing True enables the page and the Back and Next buttons. Cancel is
    ''' always requested as enabled, though enableWizardButtons changes nothing in read-only mode.
    ''' </summary>
    Private Sub disableDFSWizardPage(ByVal p_enable As Boolean)
        Try
            enableWizardButtons(p_enable, p_enable, True)
            wpDFSChannels.Enabled = p_enable
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the focused control from its parent, raises OnControlRemoved for it and disposes
    ''' it. Nothing is returned explicitly, so the result is always False.
    ''' </summary>
    Private Function RemoveActiveControl() As Boolean
        Dim activeCtrl As Control
        Dim parentCtrl As Control
        Try
            activeCtrl = Me.ActiveControl
            If Not activeCtrl Is Nothing Then
                parentCtrl = activeCtrl.Parent
                If Not parentCtrl Is Nothing Then
                    parentCtrl.Controls.Remove(activeCtrl)
                    Me.OnControlRemoved(New ControlEventArgs(activeCtrl))
                End If
                activeCtrl.Dispose()
                activeCtrl = Nothing
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Function

    ''' <summary>
    ''' Null checks let this run again after the fields have already been cleared. The channel list
    ''' is cleared only when both it and its Items exist.
    ''' </summary>
    Private Sub freeResources()
        Try
            m_frmLinkPassword = Nothing
            If Not m_wizardValidateArgs Is Nothing Then m_wizardValidateArgs = Nothing
            If Not m_progressBar Is Nothing Then
                m_progressBar.Dispose()
                m_progressBar = Nothing
            End If
            If Not m_mainProgressBar Is Nothing Then
                m_mainProgressBar.Dispose()
                m_mainProgressBar = Nothing
            End If
            If Not lstAvailableChannels Is Nothing AndAlso Not lstAvailableChannels.Items Is Nothing Then
                lstAvailableChannels.Clear()
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' p_index is offset by 127, so 127 selects AvailableRates(0) and 130 selects
    ''' AvailableRates(3). The same wrapper becomes the desired rate for both sites.
    ''' </summary>
    Private Function SetRateIndex(ByVal p_index As Int32) As Boolean
        Try
            Dim rateWrapper As WmuxBusinessLogic.CCBWRateWrapper
            Dim result As Boolean = False
            rateWrapper = CType(MasterSiteReflector.AvailableRates(p_index - 127), WmuxBusinessLogic.CCBWRateWrapper)
            LocalSiteReflector.DesiredRate = rateWrapper
            RemoteSiteReflector.DesiredRate = rateWrapper
            result = SlaveSiteReflector.setObjData()
            ' And is not short-circuiting, so the master is written even when the slave write
            ' returned False. The result is True only if both writes succeed.
            result = result And MasterSiteReflector.setObjData()
            Return result
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' At the ReadIDU stage, data counts as ready early when there is no IDU or either site's IDU
    ''' type is -1. At Completed it is always ready.
    ''' </summary>
    Private Sub ODUReflector_DataUpdated(ByVal p_queryStage As GlobalConsts.eQueryStages)
        Dim dataReady As Boolean
        Try
            dataReady = False
            Select Case p_queryStage
                Case GlobalConsts.eQueryStages.ReadIDU
                    If Not IduExist OrElse LocalSiteReflector.IDUObj.Type = -1 OrElse RemoteSiteReflector.IDUObj.Type = -1 Then
                        dataReady = True
                    End If
                Case GlobalConsts.eQueryStages.Completed
                    dataReady = True
            End Select
            If dataReady Then
                ' The bar is pushed to one below its maximum and held for 500 ms so the user sees
                ' it nearly full before the display is stopped. Sleep blocks the calling thread
                ' for that time.
                If pbRetrievingData.Visible Then
                    pbRetrievingData.Value = pbRetrievingData.Maximum - 1
                    Sleep(500)
                    StopRetrieveData()
                End If
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_queryStage As GlobalConsts.eQueryStages)
        ' Failures during background or monitor queries are ignored here.
        If Not (p_queryStage = GlobalConsts.eQueryStages.Background OrElse p_queryStage = GlobalConsts.eQueryStages.Monitor) Then
            ErrorLogger.addToLog("Retrieve data failed", p_queryStage.ToString(), LogLevel.Error)
            ' m_messageUp ensures only the first failure shows the message and calls CloseMe(1).
            ' This method never resets it.
            If Not m_messageUp Then
                m_messageUp = True
                MessageBox.Show(Me, GlobalResource.LinkWzdMsg_FailedToRetrieve, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CloseMe(1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A new timer is created on each call. With a 500 ms interval the bar needs
    ''' MAX_NUM_OF_ITERATIONS + 1 ticks to stop on its own, so a maximum of 60 would give about 30.5
    ''' seconds. Next stays disabled until StopRetrieveData runs.
    ''' </summary>
    Private Sub StartRetrieveData()
        m_retrieveDataTimer = New System.Windows.Forms.Timer()
        m_retrieveDataTimer.Interval = 500
        AddHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
        Me.WizardControl.NextButton.Enabled = False
        lblpbRetrievingData.Text = GlobalResource.frmCnfgMilRTMsg_RetrievingData
        pbRetrievingData.Value = 0
        pbRetrievingData.Maximum = MAX_NUM_OF_ITERATIONS
        pbRetrievingData.Visible = True
        lblpbRetrievingData.Visible = True
        m_retrieveDataTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Does nothing if the timer was never created. Next gets focus and becomes AcceptButton, so
    ''' Enter advances the wizard. The MasterSiteReflector handlers are detached so later reads no
    ''' longer drive this display, and repeat calls are harmless because RemoveHandler ignores
    ''' handlers that are not attached.
    ''' </summary>
    Private Sub StopRetrieveData()
        If Not m_retrieveDataTimer Is Nothing Then
            pbRetrievingData.Visible = False
            lblpbRetrievingData.Visible = False
            m_retrieveDataTimer.Enabled = False
            Me.WizardControl.NextButton.Enabled = True
            Me.WizardControl.NextButton.Focus()
            AcceptButton = Me.WizardControl.NextButton
            RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
            If Not MasterSiteReflector Is Nothing Then
                RemoveHandler MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        End If
    End Sub

    Private Sub m_retrieveDataTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Once Value reaches Maximum, the next tick stops the display instead of incrementing
            ' past the limit.
            If Not (pbRetrievingData.Value < pbRetrievingData.Maximum) Then
                StopRetrieveData()
            Else
                pbRetrievingData.Value += 1
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the input unchanged when there is no FrequencyManager, it reports no enabled
    ''' channels, or the array is Nothing or empty. Otherwise numeric entries survive only if
    ''' enabled, while Nothing, empty or non-numeric entries are kept. Order is preserved.
    ''' </summary>
    Private Function removeDisabledFrequencies(ByVal p_frequencies As String()) As String()
        Dim enabledIndex As Int32
        Dim removedCount As Int32
        Dim freqIndex As Int32
        Dim frequency As String
        Dim result As String()
        Try
            enabledIndex = 0
            result = p_frequencies
            If Not FrequencyManager Is Nothing AndAlso FrequencyManager.get_NumOfEnabledChannels(Community) > 0 Then
                If Not p_frequencies Is Nothing Then
                    If p_frequencies.Length > 0 Then
                        result = New String(p_frequencies.GetUpperBound(0)) {}
                        For freqIndex = 0 To p_frequencies.GetUpperBound(0)
                            frequency = CStr(p_frequencies.GetValue(freqIndex))
                            If Not frequency Is Nothing AndAlso Not frequency.Equals("") AndAlso GlobalMethods.IsNumeric(frequency) Then
                                If FrequencyManager.isChannelEnabled(frequency, Community) Then
                                    result.SetValue(frequency, enabledIndex)
                                    enabledIndex += 1
                                End If
                            Else
                                result.SetValue(frequency, enabledIndex)
                                enabledIndex += 1
                            End If
                        Next
                        ' The survivors were packed at the front, and the tail is cut off. For
                        ' {"5180","5200","x"} with 5200 disabled, enabledIndex is 2 and
                        ' removedCount is 1, giving {"5180","x"}. If every entry is removed, the
                        ' upper bound becomes -1 and the result is an empty array.
                        removedCount = p_frequencies.Length - enabledIndex
                        If removedCount > 0 Then
                            ReDim Preserve result(result.GetUpperBound(0) - removedCount)
                        End If
                    End If
                End If
            End If
            Return result
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
            Return p_frequencies
        End Try
    End Function

    ''' <summary>
    ''' Each call makes at most one step of udDFSSpecific, away from a disabled channel and in the
    ''' direction the user moved. m_frequencySearchCounter allows 100 consecutive stepping calls and
    ''' is reset to 0 when the value is unchanged or lands on an enabled channel. When the product
    ''' has central frequency support, enablement also depends on the selected CBW index.
    ''' </summary>
    Private Sub handleSpecificFreqReselection()
        Dim compareResult As Int32
        Dim channelEnabled As Boolean
        Dim searchUp As Boolean
        Dim maxValue As String
        Dim minValue As String
        Dim currentValue As String
        Dim enabledChannels As Int32
        Try
            enabledChannels = 0
            channelEnabled = False
            If Not FrequencyManager Is Nothing AndAlso Not LocalProductId Is Nothing AndAlso LocalProductId.DisabledFrequenciesSupported Then
                If m_frequencySearchCounter < 100 Then
                    m_frequencySearchCounter += 1
                    If CentralFrequencySupported Then
                        enabledChannels = FrequencyManager.Get_NumOfEnabledChannels(Community, GetCBWIndex(cmbCBWValues.Text))
                    Else
                        enabledChannels = FrequencyManager.get_NumOfEnabledChannels(Community)
                    End If
                    If enabledChannels > 0 Then
                        minValue = udDFSSpecific.Minimum.ToString()
                        maxValue = udDFSSpecific.Maximum.ToString()
                        ' The Static is initialised once per form instance on the first run. That
                        ' first pass therefore compares equal values, resets the counter and
                        ' exits.
                        Static previousValue As String = udDFSSpecific.Value.ToString()
                        currentValue = udDFSSpecific.Value.ToString()
                        ' Direction comes from String.Compare on the value texts. Moving from
                        ' "5180" to "5200" gives a negative result, so the search goes up.
                        compareResult = String.Compare(previousValue, currentValue)
                        previousValue = currentValue
                        If compareResult > 0 Then
                            searchUp = False
                        ElseIf compareResult = 0 Then
                            m_frequencySearchCounter = 0
                            Exit Sub
                        Else
                            searchUp = True
                        End If
                        If CentralFrequencySupported Then
                            channelEnabled = FrequencyManager.IsChannelEnabled(currentValue, GetCBWIndex(cmbCBWValues.Text), Community)
                        Else
                            channelEnabled = FrequencyManager.isChannelEnabled(currentValue, Community)
                        End If
                        If Not channelEnabled Then
                            ' At either end of the range the step goes back inward whatever the
                            ' direction.
                            If currentValue.Equals(minValue) Then
                                udDFSSpecific.UpButton()
                            ElseIf currentValue.Equals(maxValue) Then
                                udDFSSpecific.DownButton()
                            ElseIf searchUp Then
                                udDFSSpecific.UpButton()
                            ElseIf Not searchUp Then
                                udDFSSpecific.DownButton()
                            End If
                        Else
                            m_frequencySearchCounter = 0
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Requires m_pProductID, and the TDM backup page is removed unconditionally. High-resolution
    ''' products lose the DFS channel page and others lose the BRS page. HSS and antenna gain pages
    ''' are removed when those features are unsupported.
    ''' </summary>
    Private Sub removeObseletePages()
        Try
            If Not Me.WizardControl Is Nothing AndAlso Not Me.WizardControl.Controls Is Nothing AndAlso Me.WizardControl.Controls.Count > 0 Then
                If Not m_pProductID Is Nothing Then
                    If Not HSSSupported Then RemoveObsoletePage(wpHSS)
                    RemoveObsoletePage(wpTDMBackup)
                    If Not LocalProductId.IsHighResolution Then
                        RemoveObsoletePage(wpBRS)
                    Else
                        RemoveObsoletePage(wpDFSChannels)
                    End If
                    If Not AntennaGainSupported Then RemoveObsoletePage(wpAntennaGain)
                End If
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    Private Sub RemoveObsoletePage(ByVal p_page As WizardControl.WizardPage)
        Try
            ' The Contains check makes removing a page that is already gone a no-op.
            If Me.WizardControl.Controls.Contains(p_page) Then Me.WizardControl.Controls.Remove(p_page)
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SelectedValue may be a service wrapper or a plain Integer, depending on what the combo
    ''' holds. Anything else, or no selection, yields 0.
    ''' </summary>
    Friend Function getARAServicesSelectedValue() As Int32
        Dim serviceIndex As Int32
        Try
            serviceIndex = 0
            If Not cbxARAServices.SelectedValue Is Nothing Then
                If TypeOf cbxARAServices.SelectedValue Is WmuxBusinessLogic.CARAServiceWrapper Then
                    serviceIndex = CType(cbxARAServices.SelectedValue, WmuxBusinessLogic.CARAServiceWrapper).ServiceIndex
                ElseIf TypeOf cbxARAServices.SelectedValue Is Integer Then
                    serviceIndex = CInt(cbxARAServices.SelectedValue)
                End If
            End If
            Return serviceIndex
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Defaults to "20" when the product lacks CBW support, and also on error. The reflector value
    ''' is divided by 1000, so 40000 becomes "40" and 2500 becomes "2.5" because / yields a Double.
    ''' </summary>
    Friend Function getDesiredCBWValue() As String
        Dim cbwValue As String
        Try
            cbwValue = "20"
            If Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported Then
                ' After a successful CBW set, a numeric combo text wins over the reflector value.
                ' Otherwise the reflector value is used when a reflector exists.
                If m_CBWSetSuccessfully Then
                    If Not cmbCBWValues Is Nothing AndAlso GlobalMethods.IsNumeric(cmbCBWValues.Text) Then
                        cbwValue = cmbCBWValues.Text
                    ElseIf Not MasterSiteReflector Is Nothing Then
                        cbwValue = CStr(MasterSiteReflector.CurrentChannelBandwidthValue / 1000)
                    Else
                        cbwValue = "20"
                    End If
                Else
                    If Not MasterSiteReflector Is Nothing Then cbwValue = CStr(MasterSiteReflector.CurrentChannelBandwidthValue / 1000)
                End If
            End If
            Return cbwValue
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
            Return "20"
        End Try
    End Function

    Friend Sub InterruptServices()
        Try
            If Not LinkManager Is Nothing Then
                ' Raises a StopServices interrupt with no payload and no specific community.
                CType(LinkManager, WmuxBusinessLogic.IDeviceReflectionManager).RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.StopServices, Nothing, GlobalConsts.eCommunityType.None)
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a warning icon filling pnlCBWIcon whose tooltip says a reinstall is required.
    ''' </summary>
    Private Sub initChannelPageControls()
        Try
            Dim reinstallLabel As New CLabelNotify(True)
            reinstallLabel.NotificatinIcon = GlobalConsts.eNotifyIcon.Warning
            reinstallLabel.TooltipText = GlobalResource.LinkWzdMsg_ReinstallRequired
            reinstallLabel.Dock = DockStyle.Fill
            pnlCBWIcon.Controls.Add(reinstallLabel)
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any previous icon is removed first, so the panel holds only one. The link distance is
    ''' divided by 1000 and rounded to one decimal, so 12345 shows as 12.3, and a distance of zero
    ''' or less shows 0. There is no Try, so exceptions reach the caller.
    ''' </summary>
    Private Sub AddCbwRestrictionIcon()
        RemoveCbwRestrictionIcon()
        Dim restrictionLabel As CLabelNotify
        Dim distanceKm As Decimal = 0
        Dim linkDistance As Int32 = 0
        restrictionLabel = New CLabelNotify(True)
        restrictionLabel.NotificatinIcon = GlobalConsts.eNotifyIcon.Info
        linkDistance = MasterSiteReflector.LinkDistance
        If linkDistance > 0 Then distanceKm = Decimal.Round(CDec(linkDistance / 1000), 1)
        restrictionLabel.TooltipText = String.Format(GlobalResource.cbwRangeRestriction, distanceKm)
        restrictionLabel.Dock = DockStyle.Fill
        pnlCbwRestIcon.Controls.Add(restrictionLabel)
    End Sub

    Private Sub RemoveCbwRestrictionIcon()
        ' The loop runs backwards because disposing a control also removes it from its parent's
        ' collection. Clear then catches anything that remains.
        For ctrlIndex As Int32 = pnlCbwRestIcon.Controls.Count - 1 To 0 Step -1
            pnlCbwRestIcon.Controls(ctrlIndex).Dispose()
        Next
        If pnlCbwRestIcon.Controls.Count > 0 Then pnlCbwRestIcon.Controls.Clear()
    End Sub

    ''' <summary>
    ''' In read-only mode the buttons keep their current state. Each button is set only if it
    ''' exists.
    ''' </summary>
    Private Sub enableWizardButtons(ByVal p_backEnabledState As Boolean, ByVal p_nextEnabledState As Boolean, ByVal p_cancelEnabledState As Boolean)
        Try
            If Not Me.WizardControl Is Nothing AndAlso Not m_readOnlyMode Then
                If Not Me.WizardControl.BackButton Is Nothing Then Me.WizardControl.BackButton.Enabled = p_backEnabledState
                If Not Me.WizardControl.NextButton Is Nothing Then Me.WizardControl.NextButton.Enabled = p_nextEnabledState
                If Not Me.WizardControl.CancelButton Is Nothing Then Me.WizardControl.CancelButton.Enabled = p_cancelEnabledState
            End If
        Catch exp As Exception
            ErrorLogger.addToLog(exp.StackTrace, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Install operation binds the control to the install channel attribute, and every other mode
    ''' binds it to the operating channel attribute.
    ''' </summary>
    Private Sub SetUdDFSpecificVarName()
        If m_Operation = GlobalConsts.eOperation.Install Then
            udDFSSpecific.set_VarName(ATTR_INSTALL_CHANNEL)
        Else
            udDFSSpecific.set_VarName(ATTR_OPERATING_CHANNEL)
        End If
    End Sub

End Class
