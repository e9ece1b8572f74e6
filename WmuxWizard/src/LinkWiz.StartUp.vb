' Sets up the link wizard's frequency and channel controls and keeps them in step with the link's
' sites. It also handles the DFS channel page's buttons and read-only state, the Alt+F4 close
' guard, the SSID reminder icon and the ring configuration dialog. InitFrequencyValues fills the
' channel combo box and the numeric frequency boxes from the master site's reflector, from
' whichever site supports central frequency, or from the product's range. It clears their dirty
' flags so that loading is not taken as a user edit. PerformInstallFreqAdjustment and
' CheckInstallFreqOnBothSites later read those flags and values to push or restore the frequency
' on both sites. The shared state lives on the form: Link, m_Operation, m_pProductID, Community
' and m_isChannelsLoaded.
Option Explicit On

Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region "Enums"
    Private Enum eTTCAvailableStates
        eTTCNotAvailable = 0
        ''' <summary>
        ''' Flag values: &amp;H3E is &amp;H2 Or &amp;H4 Or &amp;H8 Or &amp;H10 Or &amp;H20, so full
        ''' support covers the transparent bit and all four LT/internal bits of eTTCActualStates,
        ''' while transparent-only is just &amp;H2.
        ''' </summary>
        eTTCTransparentOnly = &H2
        eTTCFullSupport = &H3E
    End Enum ' eTTCAvailableStates

    Private Enum eTTCActualStates
        eTTCActualStateNotAvailable = &H1
        eTTCActualStateTransparent = &H2
        eTTCActualStateLocalLT = &H4
        eTTCActualStateRemoteLT = &H8
        eTTCActualStateLocalInternal = &H10
        eTTCActualStateRemoteInternal = &H20
    End Enum ' eTTCActualStates

    Private Enum eTMCCAvailableStates
        eTMCCNotAvailable = &H1
        eTMCCAutomaticOnly = &H2
        ''' <summary>
        ''' Each trunk level adds the next bit on top of automatic (&amp;H2): &amp;H6 = &amp;H2 Or
        ''' &amp;H4, &amp;HE adds &amp;H8, and &amp;H3E sets every bit from &amp;H2 to &amp;H20,
        ''' matching the desired-state values below.
        ''' </summary>
        eTMCCAutoTrunkOne = &H6
        eTMCCAutoTrunkTwo = &HE
        eTMCCAutoTrunkFour = &H3E
    End Enum 'eTMCCAvailableStates

    Private Enum eTMCCDesiredStates
        eTMCCDesiredStateAutomaticOnly = &H2
        eTMCCDesiredStateTrunkOne = &H4
        eTMCCDesiredStateTrunkTwo = &H8
        eTMCCDesiredStateTrunkThree = &H10
        eTMCCDesiredStateTrunkFour = &H20
        eTMCCDesiredStateMultiClock = &H40
    End Enum 'eTMCCDesiredStates

    Private Enum eTMCCActualStates
        eTMCCActualStateNotAvailable = &H1
        eTMCCActualStateTrunkOne = &H4
        eTMCCActualStateTrunkTwo = &H8
        eTMCCActualStateTrunkThree = &H10
        eTMCCActualStateTrunkFour = &H20
        eTMCCActualStateMultiClock = &H40
    End Enum 'eTMCCActualStates

#End Region

#Region "Class Attributes"
    Public Delegate Sub LoadHSSSettingsEventHandler()

    Public Delegate Sub LoadServicesEventHandler()

    ' Used to identify the master site
    Private Enum eMaster
        emSlave = 0
        emMaster = 1
    End Enum
#End Region

#Region "Methods"
#Region "Wizard Start Up"

    Private Sub PerformInstallFreqAdjustment()
        Try
            ' Runs only during installation on a CBW-capable local product, and only while the
            ' user has not edited either channel control; any dirty control means the user's
            ' choice wins and nothing is pushed.
            If Not m_Operation = eOperation.OP_INSTALL OrElse Not Link.LocalProductId.CBWSupported OrElse cbxDFSChannels.IsDirty OrElse udDFSSpecific.IsDirty Then
                Exit Sub
            End If

            Dim installFreq As Integer


            ' The numeric box is read when visible, otherwise the combo text is parsed; both are
            ' scaled by 1000, so "5.480" becomes 5480. Non-numeric combo text throws and is logged
            ' by the catch below, leaving both sites untouched.
            If udDFSSpecific.Visible Then
                installFreq = Convert.ToInt32(udDFSSpecific.Value * 1000)
            Else
                installFreq = Convert.ToInt32((Convert.ToDouble(cbxDFSChannels.Text) * 1000))
            End If

            ' Both sites receive the same value before either setObjData call, so the two
            ' reflectors never hold different install frequencies between the writes.
            Link.RemoteSiteReflector.CurrentAirFrequency = installFreq
            Link.LocalSiteReflector.CurrentAirFrequency = installFreq
            Link.RemoteSiteReflector.setObjData()
            Link.LocalSiteReflector.setObjData()

        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub CheckInstallFreqOnBothSites()
        Try
            If Link.LocalProductId.CBWSupported Then
                ' When the two sites report different air frequencies, the combo falls back to the
                ' link's stored basic frequency rather than showing either site's value.
                If Not Link.LocalSiteReflector.CurrentAirFrequency.Equals(Link.RemoteSiteReflector.CurrentAirFrequency) Then
                    cbxDFSChannels.set_VarValue(Link.BasicDataObj.Details.Freq)
                End If
            End If
        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub AdjustRangeTooltip(ByRef l_control As NumericUpDown)
        Try
            If CentralFrequencySupported Then
                Dim minFreq, maxFreq As Integer
                ' The minimum is the tag of the first channel in the list for the selected
                ' bandwidth. The maximum is the entry at index (enabled channel count - 1), so the
                ' range covers the leading enabled channels.
                minFreq = CType(CType(Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text))(0), ListViewItem).Tag, WmuxBusinessLogic.CChannelData).ChannelValue
                maxFreq = CType(CType(Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text))(Link.FrequencyManager.Get_NumOfEnabledChannels(Community, GetCBWIndex(cmbCBWValues.Text)) - 1), ListViewItem).Tag, WmuxBusinessLogic.CChannelData).ChannelValue
                ' Values are divided by 1000 and shown with three decimals, e.g. 5480 and 5920
                ' give "5.480 - 5.920" followed by the units text.
                ToolTip1.SetToolTip(l_control, frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(minFreq / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(maxFreq / 1000)) & " " & genTxtGHzUnits)
            End If
        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ' this method removes the manual option from the initial load for DfCh page
    ' so at least one channel will be available to select on the first "Select all" press
    Private Sub AdjustDefaultChannelsRange()
        Try
            If m_Operation = eOperation.OP_EVALUATE AndAlso CentralFrequencySupported Then
                ' The manual entry is removed only when the combo holds exactly one item more than
                ' the channel list, i.e. the channels plus that single extra entry; other counts
                ' leave the combo unchanged.
                If Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text)).Count = cbxDFSChannels.Items.Count - 1 Then
                    cbxDFSChannels.Items.Remove(MANUAL_STR)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitFrequencyValues()
        Try
            Dim strFreqValues As String()
            strFreqValues = Nothing

            Dim strAttrName As String = ""

            ' The combo is bound to the install-channel attribute during installation and to the
            ' operating-channel attribute for every other operation.
            If m_Operation = eOperation.OP_INSTALL Then
                strAttrName = ATTR_INSTALL_CHANNEL
            Else
                strAttrName = ATTR_OPERATING_CHANNEL
            End If

            If CentralFrequencySupported Then
                ' Cleared so nudInstallFreq_ValueChanged ignores the value changes this method
                ' makes while filling the controls.
                m_isChannelsLoaded = False

                strFreqValues = Link.FrequencyManager.GetDefaultFrequencies(Community)

                High = Link.MasterSiteReflector.AirMaxfreq
                Low = Link.MasterSiteReflector.AirMinfreq
                Increment = Link.MasterSiteReflector.AirFrequencyResolution

                ' A Decimal with scale 3 divides the integer by 1000, e.g. 5480 becomes 5.480,
                ' matching the /1000 shown in the tooltip. The range is set before Value because
                ' NumericUpDown rejects a Value outside Minimum..Maximum.
                udDFSSpecific.Maximum = New Decimal(High, 0, 0, False, 3)
                udDFSSpecific.Minimum = New Decimal(Low, 0, 0, False, 3)

                ToolTip1.SetToolTip(udDFSSpecific, frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & genTxtGHzUnits)
                udDFSSpecific.Value = New Decimal(Low, 0, 0, False, 3)
                udDFSSpecific.Increment = New Decimal(Link.MasterSiteReflector.AirFrequencyResolution, 0, 0, False, 3)
                udDFSSpecific.IsDirty = False

                nudInstallFreq.Maximum = New Decimal(High, 0, 0, False, 3)
                nudInstallFreq.Minimum = New Decimal(Low, 0, 0, False, 3)
                ToolTip1.SetToolTip(nudInstallFreq, frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & genTxtGHzUnits)
                ' The current frequency is scaled the same way; if it falls outside the range just
                ' set, the assignment throws and the catch ends the whole method before the combo
                ' is bound.
                nudInstallFreq.Value = Convert.ToDecimal((Link.MasterSiteReflector.CurrentAirFrequency) / 1000)
                nudInstallFreq.Increment = New Decimal(Link.MasterSiteReflector.AirFrequencyResolution, 0, 0, False, 3)
                'calling UpdateInitialValue for SNMP objects in order to avoid check dirty for first change from manual to automatic or vice versa
                nudInstallFreq.UpdateInitialValue(Convert.ToDecimal((Link.MasterSiteReflector.CurrentAirFrequency) / 1000))

            Else
                ' Without central frequency on the master, the local site is preferred, then the
                ' remote site; the product's own range and increment are used only when neither
                ' site supports central frequency.
                If Link.LocalProductId.CentralFrequencySupported Then
                    strFreqValues = Link.FrequencyManager.GetDefaultFrequencies(eCommunityType.et_LocalSite)
                    High = Link.LocalSiteReflector.AirMaxfreq
                    Low = Link.LocalSiteReflector.AirMinfreq
                    Increment = Link.LocalSiteReflector.AirFrequencyResolution
                ElseIf Link.RemoteProductId.CentralFrequencySupported Then
                    strFreqValues = Link.FrequencyManager.GetDefaultFrequencies(eCommunityType.et_RemoteSite)
                    High = Link.RemoteSiteReflector.AirMaxfreq
                    Low = Link.RemoteSiteReflector.AirMinfreq
                    Increment = Link.RemoteSiteReflector.AirFrequencyResolution
                Else
                    strFreqValues = m_pProductID.Range()
                    Low = m_pProductID.MinRange
                    High = m_pProductID.MaxRange
                    Increment = m_pProductID.Increment
                End If


                ' Adjust frequencies values
                If Not Link.FrequencyManager Is Nothing Then

                    ' Non-numeric entries are stripped only during installation while the
                    ' frequency manager is still in its start-up state; disabled frequencies are
                    ' removed whenever the local product supports them.
                    If m_Operation = eOperation.OP_INSTALL AndAlso Link.FrequencyManager.State = CFrequencyManager.eStates.fsStartUp Then
                        strFreqValues = removeNonNumericValues(strFreqValues)
                    End If

                    If Not Link.LocalProductId Is Nothing AndAlso Link.LocalProductId.DisabledFrequenciesSupported Then
                        strFreqValues = removeDisabledFrequencies(strFreqValues)
                    End If
                End If

                ' Validate value against the new Minfreq & Maxfreq (frmOLMValues)
                udDFSSpecific.Maximum = New Decimal(High, 0, 0, False, 3)
                udDFSSpecific.Minimum = New Decimal(Low, 0, 0, False, 3)

                ToolTip1.SetToolTip(udDFSSpecific, frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & genTxtGHzUnits)
                udDFSSpecific.Value = New Decimal(Low, 0, 0, False, 3)
                udDFSSpecific.Increment = New Decimal(Increment, 0, 0, False, 3)
                udDFSSpecific.IsDirty = False
            End If

            cbxDFSChannels.set_VarName(strAttrName)
            udDFSSpecific.set_VarName("")

            ' The list is filled only when empty, so repeated calls keep the items already
            ' present, including any later removal of the manual entry.
            If cbxDFSChannels.Items.Count = 0 Then
                cbxDFSChannels.Items.AddRange(strFreqValues)
            End If

            ' The stored initial channel comes from the link's basic data and is applied to both
            ' controls. Both dirty flags are then cleared, so a later IsDirty check in
            ' PerformInstallFreqAdjustment reflects only user edits.
            m_initChannel = Link.BasicDataObj.Details.Freq

            cbxDFSChannels.set_VarValue(m_initChannel)
            udDFSSpecific.set_VarValue(m_initChannel)
            udDFSSpecific.IsDirty = False
            cbxDFSChannels.IsDirty = False

        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

    Private Sub nudInstallFreq_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Value changes made while channels are still loading are ignored; reselection runs
            ' only after m_isChannelsLoaded is true again.
            If Not m_isChannelsLoaded Then
                Return
            End If
            HandleSpecificInstallFreqReselection()
        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region "Wizard Navigation Implementation"

    ''' <summary>
    ''' FCC DFS product will be unriched in France in 5.70 and won't be released in 5.70
    ''' </summary>
    ''' 
    Friend ReadOnly Property IsFccDfsProduct() As Boolean
        Get
            ' True only when both the local and the remote product report the property.
            Return Link.LocalProductId.IsFCCDFSProduct AndAlso _
                   Link.RemoteProductId.IsFCCDFSProduct
        End Get
    End Property

    Friend Sub UpdatePageDataOnBack()
        Try
            Dim strPageName As String = ""

            If Not (WizardControl.CurrentPage Is Nothing) Then
                strPageName = WizardControl.CurrentPage.Name()
            Else
                strPageName = String.Empty
            End If

            ' Only the DFS channel page needs work on Back; every other page name, including the
            ' empty name used when there is no current page, does nothing.
            Select Case strPageName
                Case "wpDFSChannels"

                    'Only if manual option is selected for Master site then "Select All" and "Clear All" buttons should be disabled as well.
                    If Not (m_pProductID Is Nothing) AndAlso m_pProductID.CBWSupported Then
                        ' With CBW support, reselection needs automatic selection checked and an
                        ' unchanged bandwidth combo; a changed bandwidth disables it until the
                        ' change is reverted.
                        btnReselectChannel.Enabled = chkAutoChannelSelection.Checked And Not cmbCBWValues.IsDirty
                    Else
                        btnReselectChannel.Enabled = chkAutoChannelSelection.Checked
                    End If

                Case Else

            End Select

        Catch ex As System.Exception
            ' Do nothing
            ' LinkWiz form will not be sensitive to this chnage
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region "DFS Channels"

    Private Sub DfsChannelsReadOnlyMode()
        Try
            ' The channel list stays enabled but is marked read-only, and Select All and Clear All
            ' always become read-only. The click handlers below check the list's IsReadOnly, so
            ' after this call they leave the checks untouched.
            lstAvailableChannels.Enabled = True
            lstAvailableChannels.IsReadOnly = True
            btnSelectAll.IsReadOnly = True
            btnClearAll.IsReadOnly = True

            ' The remaining controls are locked only when the wizard itself runs in read-only
            ' mode.
            If m_readOnlyMode Then
                chkAutoChannelSelection.IsReadOnly = True
                btnReselectChannel.IsReadOnly = True
                cmbCBWValues.IsReadOnly = True
                cbxDFSChannels.Enabled = False
                udDFSSpecific.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PriSec before 5.70
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnCheckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            ' Each guard short-circuits, so an empty, missing or read-only list leaves every item
            ' as it was.
            If (Not (lstAvailableChannels Is Nothing)) AndAlso (Not (lstAvailableChannels.Items Is Nothing)) AndAlso (lstAvailableChannels.Items.Count > 0) AndAlso Not lstAvailableChannels.IsReadOnly Then

                For Each l_item As ListViewItem In lstAvailableChannels.Items
                    l_item.Checked = True
                Next
            End If
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' PriSec before 5.70
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnUncheckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Try
            ' Same guards as Select All; here every item is unchecked.
            If (Not (lstAvailableChannels Is Nothing)) AndAlso (Not (lstAvailableChannels.Items Is Nothing)) AndAlso (lstAvailableChannels.Items.Count > 0) AndAlso Not lstAvailableChannels.IsReadOnly Then

                For Each l_item As ListViewItem In lstAvailableChannels.Items
                    l_item.Checked = False
                Next
            End If

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region   ' DFS Channels

#End Region   ' Wizard Navigation Implementation

#End Region   ' Methods

    ''' <summary>
    ''' Read-only accessors for other classes in the assembly: the master site's reflector, the
    ''' master monitor object, the product ID and the community chosen for the master.
    ''' </summary>
    Friend ReadOnly Property MasterODUReflectionObj() As CODUReflectionObj
        Get
            Return Link.MasterSiteReflector
        End Get
    End Property

    Friend ReadOnly Property MasterODUMonitorReflectionObj() As CMonitorReflectionObj
        Get
            Return m_pMasterEthTDM
        End Get
    End Property

    Friend ReadOnly Property MasterProductID() As CProductID
        Get
            Return m_pProductID
        End Get
    End Property

    Friend ReadOnly Property MasterCommunity() As eCommunityType
        Get
            Return Community
        End Get
    End Property

    Friend Property IsLoaded() As Boolean
        Get
            Return Loaded
        End Get

        Set(ByVal Value As Boolean)
            Loaded = Value
        End Set

    End Property

    Friend Property IsServicesUpdated() As Boolean
        Get
            Return m_wereServicesUpdated
        End Get
        Set(ByVal Value As Boolean)
            m_wereServicesUpdated = Value
        End Set
    End Property

    Friend ReadOnly Property InstallCounter() As Long
        Get
            Return m_installCounter
        End Get
    End Property

    'Used by the CAframewrk to know if the wizard was launched in summary mode 
    'for a minor Service rollback
    Friend Property HideSummaryDetails() As Boolean
        Get
            Return m_hideSummaryDetails
        End Get
        Set(ByVal Value As Boolean)
            m_hideSummaryDetails = Value
        End Set
    End Property

    Friend ReadOnly Property IsEvaluate() As Boolean
        Get
            Return m_bEvaluate
        End Get
    End Property

    Friend ReadOnly Property OldReSynchOn() As Boolean
        Get
            Return m_oldReSynchOn
        End Get
    End Property

    Friend ReadOnly Property ACSReSynchOn() As Boolean
        Get
            Return m_ACSReSynchOn
        End Get
    End Property


    Friend ReadOnly Property NtmrEvaluateCounter() As Integer
        Get
            Return tmrEvaluateCounter
        End Get
    End Property

    Friend ReadOnly Property AfterDownService() As Boolean
        Get
            Return m_bAfterDownService
        End Get
    End Property

    Friend ReadOnly Property ChangingRate() As Boolean
        Get
            Return m_bChangingRate
        End Get
    End Property

    Private ReadOnly Property IduExist() As Boolean
        Get
            ' Both IDU objects must be present and Ethernet must be available. Each IDU must
            ' exist and be loaded.
            Return Not (Link.LocalSiteReflector.IDUObj Is Nothing OrElse Link.RemoteSiteReflector.IDUObj Is Nothing) AndAlso Link.LinkManager.EthernetAvailable AndAlso Not ((Not Link.LocalSiteReflector.IDUObj.IsExist OrElse Not Link.LocalSiteReflector.IDUObj.IsLoaded) OrElse (Not Link.RemoteSiteReflector.IDUObj.IsExist OrElse Not Link.RemoteSiteReflector.IDUObj.IsLoaded))
        End Get
    End Property
    Private Sub FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Alt+F4 only arms a flag; the Closing handler consumes it.
            If e.Alt AndAlso e.KeyCode = Keys.F4 Then
                cancelClosing = True
            End If

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            ' Cancels just the close that follows an Alt+F4 press. The flag is reset at once, so
            ' the next close, by any means, goes ahead.
            e.Cancel = cancelClosing
            cancelClosing = False

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Sub HandleSSIDInfoControl()
        Try

            ' The notify label is created and added to the panel only on the first call; later
            ' calls just toggle it. It sits 3 pixels to the right of the SSID box, at the same
            ' height.
            If m_ssidIconInfo Is Nothing Then


                m_ssidIconInfo = New CLabelNotify(True)
                pnlSystem.Controls.Add(m_ssidIconInfo)
                m_ssidIconInfo.BackColor = Drawing.Color.Transparent
                m_ssidIconInfo.NotificatinIcon = WmuxCommonCS.GlobalConsts.eNotifyIcon.niPleaseSet
                m_ssidIconInfo.Location = New Point(txtSSID.Location.X + txtSSID.Width + 3, txtSSID.Location.Y)
                m_ssidIconInfo.Name = "ssidIconInfo"
                m_ssidIconInfo.Size = New System.Drawing.Size(17, 21)
                m_ssidIconInfo.TabIndex = 105
                m_ssidIconInfo.TabStop = False
                m_ssidIconInfo.TooltipText = GlobalConsts.SSID_PLEASE_SET

            End If

            ' An empty SSID shows the reminder icon and sets its Tag to True; any text hides it
            ' and sets Tag to False, so Tag mirrors the visibility.
            If txtSSID.Text.Equals(String.Empty) Then

                setControlError(CType(txtSSID, Control), "")
                m_ssidIconInfo.Visible = True
                m_ssidIconInfo.Tag = True
            Else
                m_ssidIconInfo.Visible = False
                m_ssidIconInfo.Tag = False
            End If

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend ReadOnly Property VsAccessProduct() As Boolean
        Get
            ' True only when both sites report the property; one site alone gives False.
            If Link.LocalProductId.IsVSAccessProduct AndAlso Link.RemoteProductId.IsVSAccessProduct Then
                Return True
            End If

            Return False
        End Get
    End Property

    ''' <summary>Initialize Ring configuration control.</summary>
    Private Sub InitRingControl()
        ' The button and the "not supported" label are always in opposite states.
        btnRingConfig.Enabled = IsRingSupported
        lblRingNotSupported.Visible = Not IsRingSupported
    End Sub

    ''' <summary>Determine if the link supports Ring.</summary>
    ''' <value>A <see cref="Boolean"/> value indicating if the link supports Ring.</value>
    ''' <remarks>
    ''' Ring is supported by both sites (local and remote) of the link.
    ''' </remarks>
    Friend ReadOnly Property IsRingSupported() As Boolean
        Get
            Return Link.LocalSiteReflector.RingObj.Supported AndAlso Link.RemoteSiteReflector.RingObj.Supported
        End Get
    End Property

    Private Sub btnRingConfig_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnRingConfig.Click

        ' ShowDialog blocks until the dialog closes. CloseRingConfigurationDialog may close it
        ' meanwhile and set the field to Nothing, which is why the null check follows before
        ' Dispose.
        m_frmRingConfiguration = New BraveRo.frmRingConfiguration(m_readOnlyMode)
        m_frmRingConfiguration.ShowDialog()

        If Not m_frmRingConfiguration Is Nothing Then
            m_frmRingConfiguration.Dispose()
            m_frmRingConfiguration = Nothing
        End If

    End Sub

    Friend Sub CloseRingConfigurationDialog()

        Try
            ' Closing, disposing and clearing the field here makes the check after ShowDialog in
            ' btnRingConfig_Click skip its own Dispose.
            If Not (m_frmRingConfiguration Is Nothing) Then

                m_frmRingConfiguration.Close()
                m_frmRingConfiguration.Dispose()
                m_frmRingConfiguration = Nothing

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles lblCBWName.MouseClick, picDFS.MouseClick, lblOperatingChannel.MouseClick, lblInstallFreq.MouseClick, lblJBWarning.MouseClick, lblJBSizeLocal.MouseClick, lblJBSizeRemote.MouseClick, lblRingNotSupported.MouseClick, pbRing.MouseClick, lblRingConfiguration.MouseClick, lblRemoteLocation.MouseClick, lblLinkName.MouseClick, lblLocalLocation.MouseClick, lblSSID.MouseClick, lblLinkPassword.MouseClick, lblARALinkDistanceValues.MouseClick, lblARADistanceTitle.MouseClick, lblARARateTitle.MouseClick, lblARAServicesTitle.MouseClick
        ' One handler serves all the listed labels and pictures: a click asks the clicked control
        ' for focus.
        CType(sender, Control).Focus()

    End Sub

End Class ' LinkWiz
