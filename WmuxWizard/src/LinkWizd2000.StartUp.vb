' Partial form code for the link wizard that fills the channel and frequency controls, pushes the
' chosen install frequency and channel bandwidth to both sites, and handles the channel list
' buttons, the SSID hint and form closing. InitFrequencyValues takes the frequency list and limits
' from the master site, the local or remote site, or the product ID, and fills cbxDFSChannels and
' the spinners. AdjustCbwValuesOnBothSites later reads what those controls hold back into integer
' values. The m_isChannelsLoaded flag, cleared during loading, keeps nudInstallFreq_ValueChanged
' from reselecting while values are set in code. Alt+F4 is blocked through the cancelClosing flag,
' which FormKeyDown sets and FormClosing uses and clears.
Imports WmuxWizard
Imports System.Collections.Generic
Imports System.ComponentModel
Imports WmuxBusinessLogic.Constants
Imports WmuxCommonCS


Imports WmuxBusinessLogic
Imports WmuxCommonCS.GlobalConsts
Imports BraveRo
Imports BraveRo.Forms

Namespace Global.WmuxWizard
Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

#Region "Controls"


#End Region


#Region "Members"








#End Region


#Region "Private Const"


#End Region

#Region "Events"

    Public Delegate Sub LoadAntennaPageEventHandler()

#End Region

    ''' <summary>
    ''' Result codes for channel validation, numbered from eValid = 0 up to eETSIWarning = 10.
    ''' </summary>
    Public Enum eValidityErrors
        eValid
        eUnValidNumberOfChannels
        eInstallationChannelUnChecked
        eOperatingChannelUnChecked
        eChannelOutOfRange
        eManualValidity
        eValidNoChange
        eGeneralError
        eCBWDirty
        eIncompatibleInstallCBW
        eETSIWarning
        ' The names reSelectChannel handles the same results by (LinkWizd2000.ChannelSelection.vb).
        InstallationcbwNotExistOnBothSides = eIncompatibleInstallCBW
        InvalidCbw = eCBWDirty
        ChannelChanged = eValidNoChange
        ChannelListChanged = eValid
        OperatingChannelNotChecked = eInstallationChannelUnChecked
        OperatingChecked = eOperatingChannelUnChecked
        IrlErrors = eGeneralError
        ChannelTwoChecked = eUnValidNumberOfChannels
        SpecificFreqChanged = eManualValidity
        InvalidSnmpQueriesResult = eChannelOutOfRange
    End Enum

    Private Enum eMaster
        emSlave = 0
        emMaster
    End Enum

    ''' <summary>
    ''' Loads the frequency choices and spinner limits, then sets the link's current frequency on
    ''' the controls with their dirty flags cleared. Any exception is logged and skips the remaining
    ''' steps, which can leave cbxDFSChannels empty.
    ''' </summary>
    Private Sub InitFrequencyValues()
        Try

            Dim frequencyList As String() = Nothing
            Dim varName As String = ""
            ' Activation works on the install channel attribute and every other operation on the
            ' operating channel; the name chosen here is bound to cbxDFSChannels further down.
            If m_Operation = CNST_OPERATION_ACTIVATE_LINK Then
                varName = ATTR_INSTALL_CHANNEL
            Else
                varName = ATTR_OPERATING_CHANNEL
            End If

            If CentralFrequencySupported Then

                ' Cleared before the spinners are set in code, so nudInstallFreq_ValueChanged
                ' returns early and does not reselect. Only this branch clears it.
                m_isChannelsLoaded = False

                frequencyList = Link.FrequencyManager.GetDefaultFrequencies(Community)

                High = Link.MasterSiteReflector.AirMaxfreq
                Low = Link.MasterSiteReflector.AirMinfreq
                Increment = Link.MasterSiteReflector.AirFrequencyResolution

                ' A Decimal with scale 3 shows the integer divided by 1000; for example Low = 4900
                ' gives 4.900. The tooltip divides by 1000 in the same way, so the displayed range
                ' and the spinner limits agree.
                udDFSSpecific.Maximum = New Decimal(High, 0, 0, False, 3)
                udDFSSpecific.Minimum = New Decimal(Low, 0, 0, False, 3)
                ToolTip1.SetToolTip(udDFSSpecific, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & GlobalResource.genTxtGHzUnits)
                udDFSSpecific.Value = New Decimal(Low, 0, 0, False, 3)

                udDFSSpecific.Increment = New Decimal(Link.MasterSiteReflector.AirFrequencyResolution, 0, 0, False, 3)
                udDFSSpecific.IsDirty = False

                nudInstallFreq.Maximum = New Decimal(High, 0, 0, False, 3)
                nudInstallFreq.Minimum = New Decimal(Low, 0, 0, False, 3)

                ToolTip1.SetToolTip(nudInstallFreq, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & _
                                    String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & _
                                    GlobalResource.genTxtGHzUnits)

                ' Divided by 1000 to match the scale-3 limits. A current frequency outside
                ' Low..High can make this assignment throw, and the catch then skips the rest of
                ' the method.
                nudInstallFreq.Value = Convert.ToDecimal(Link.MasterSiteReflector.CurrentAirFrequency / 1000)

                nudInstallFreq.Increment = New Decimal(Increment, 0, 0, False, 3)

                nudInstallFreq.UpdateInitialValue(Convert.ToDecimal(Link.MasterSiteReflector.CurrentAirFrequency / 1000))

            Else
                ' The local site is tried first, then the remote site. Only when neither side
                ' supports a central frequency does the list come from the product ID's fixed
                ' range and step.
                If Link.LocalProductId.CentralFrequencySupported Then
                    frequencyList = Link.FrequencyManager.GetDefaultFrequencies(GlobalConsts.eCommunityType.Local)
                    High = Link.LocalSiteReflector.AirMaxfreq
                    Low = Link.LocalSiteReflector.AirMinfreq
                    Increment = Link.LocalSiteReflector.AirFrequencyResolution

                ElseIf Link.RemoteProductId.CentralFrequencySupported Then
                    frequencyList = Link.FrequencyManager.GetDefaultFrequencies(GlobalConsts.eCommunityType.Remote)
                    High = Link.RemoteSiteReflector.AirMaxfreq
                    Low = Link.RemoteSiteReflector.AirMinfreq
                    Increment = Link.RemoteSiteReflector.AirFrequencyResolution
                    ' All other products
                Else
                    frequencyList = m_pProductID.Range
                    Low = m_pProductID.MinRange

                    High = m_pProductID.MaxRange
                    Increment = m_pProductID.Increment
                End If

                If Not Link.FrequencyManager Is Nothing Then
                    ' Non-numeric entries are dropped only while activating with the frequency
                    ' manager in the Active state. Lists from the central-frequency branch above
                    ' skip both filters.
                    If (m_Operation = CNST_OPERATION_ACTIVATE_LINK) AndAlso Link.FrequencyManager.State = CFrequencyManager.eStates.Active Then
                        frequencyList = Me.removeNonNumericValues(frequencyList)
                    End If
                    If Not Link.LocalProductId Is Nothing AndAlso Link.LocalProductId.DisabledFrequenciesSupported Then
                        frequencyList = Me.removeDisabledFrequencies(frequencyList)
                    End If
                End If

                ' Same scale-3 limits as the central branch. Here the spinner starts at Low, and
                ' nudInstallFreq is left unchanged.
                udDFSSpecific.Maximum = New Decimal(High, 0, 0, False, 3)
                udDFSSpecific.Minimum = New Decimal(Low, 0, 0, False, 3)
                ToolTip1.SetToolTip(udDFSSpecific, GlobalResource.frmCnfgMilRTMsg_FreqRange & " " & String.Format("{0:0.000}", Convert.ToDouble(Low / 1000)) & " - " & _
                                        String.Format("{0:0.000}", Convert.ToDouble(High / 1000)) & " " & _
                                        GlobalResource.genTxtGHzUnits)

                udDFSSpecific.Value = New Decimal(Low, 0, 0, False, 3)
                udDFSSpecific.Increment = New Decimal(Increment, 0, 0, False, 3)
                udDFSSpecific.IsDirty = False
            End If

            ' Set link param
            cbxDFSChannels.set_VarName(varName)
            ' Only the combo box gets the attribute name; the specific-frequency spinner gets an
            ' empty name.
            udDFSSpecific.set_VarName("")

            ' Items are added only when the combo is empty, so calling this again does not
            ' duplicate entries, but it also does not refresh a list loaded earlier.
            If cbxDFSChannels.Items.Count = 0 Then
                cbxDFSChannels.Items.AddRange(frequencyList)
            End If

            ' Both controls get the same initial channel, and their dirty flags are cleared
            ' afterwards so this programmatic load does not count as a user edit.
            m_initChannel = Link.BasicDataObj.Details.Freq

            cbxDFSChannels.set_VarValue(m_initChannel)
            udDFSSpecific.set_VarValue(m_initChannel)
            udDFSSpecific.IsDirty = False
            cbxDFSChannels.IsDirty = False

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the selected channel bandwidth and install frequency to both sites. It does this only
    ''' during activation, and only when at least one side supports the 40 bandwidth.
    ''' </summary>
    Private Sub AdjustCbwValuesOnBothSites()
        Try
            Dim isChanged As Boolean = False
            If (Link.LocalProductId.Cbw40Supported OrElse Link.RemoteProductId.Cbw40Supported) AndAlso m_Operation = CNST_OPERATION_ACTIVATE_LINK Then
                ' only change the values on the site if needed

                Dim installedCbw As Integer = Convert.ToInt32(cmbCBWValues.Text) * TIME_1000MSEC
                Dim installFreq As Integer

                ' The frequency comes from whichever control is visible. The spinner value is
                ' scaled by 1000, so 4.900 becomes 4900. Otherwise the combo text is parsed and
                ' scaled by the same TIME_1000MSEC factor used for the bandwidth.
                If udDFSSpecific.Visible Then
                    installFreq = Convert.ToInt32(udDFSSpecific.Value * 1000)
                Else
                    installFreq = Convert.ToInt32(Convert.ToDouble(cbxDFSChannels.Text) * TIME_1000MSEC)

                End If
                ' The remote site is set before the local one, and their objects are written in
                ' the same order.
                Link.RemoteSiteReflector.SetInstallAndCBWValue(installedCbw, installFreq)
                Link.LocalSiteReflector.SetInstallAndCBWValue(installedCbw, installFreq)

                isChanged = Link.RemoteSiteReflector.setObjData()
                ' The non-short-circuit And makes sure the local site's setObjData runs even when
                ' the remote write returned False.
                isChanged = isChanged And Link.LocalSiteReflector.setObjData()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause here, so it acts only once it is attached elsewhere. It does nothing
    ''' while m_isChannelsLoaded is False, which covers the loading in InitFrequencyValues.
    ''' </summary>
    Private Sub nudInstallFreq_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not m_isChannelsLoaded Then
                Return
            End If
            HandleSpecificInstallFreqReselection()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Friend ReadOnly Property IsFccDfsProduct() As Boolean
        Get
            ' True only when both the local and the remote product report FCC DFS.
            Return (Link.LocalProductId.IsFCCDFSProduct AndAlso Link.RemoteProductId.IsFCCDFSProduct)
        End Get
    End Property

    ''' <summary>
    ''' Only the wpDFSChannels page is refreshed; any other page, or no current page, leaves the
    ''' controls as they are.
    ''' </summary>
    Friend Sub UpdatePageDataOnBack()
        Try
            Dim sPageName As String = ""
            If Not Me.WizardControl.CurrentPage Is Nothing Then
                sPageName = Me.WizardControl.CurrentPage.Name
            Else : sPageName = String.Empty
            End If
            Select Case sPageName
                Case "wpDFSChannels"
                    'refresh reselect channel button
                    If m_pProductID IsNot Nothing AndAlso m_pProductID.CBWSupported Then
                        ' For products that support channel bandwidth, reselection also needs the
                        ' bandwidth combo to be unchanged, so an unsaved bandwidth edit disables
                        ' the button even with auto selection on.
                        btnReselectChannel.Enabled = chkAutoChannelSelection.Checked And Not cmbCBWValues.IsDirty
                    Else
                        btnReselectChannel.Enabled = chkAutoChannelSelection.Checked
                    End If

            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Always makes the channel list and its selection buttons read-only. The list stays enabled,
    ''' and the select-all and clear-all handlers check IsReadOnly and refuse to change it. The
    ''' remaining channel controls are locked only when m_readOnlyMode is set.
    ''' </summary>
    Private Sub DfsChannelsReadOnlyMode()
        Try
            'Available Channels
            lstAvailableChannels.Enabled = True
            lstAvailableChannels.IsReadOnly = True

            btnSelectAll.IsReadOnly = True
            btnClearAll.IsReadOnly = True
            btnPreferedChannels.IsReadOnly = True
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

    Private Sub btnCheckAll_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Try
            ' Checks every channel only when the list has items and is not read-only;
            ' btnUncheckAll_Click below uses the same guard and clears them.
            If lstAvailableChannels IsNot Nothing AndAlso _
                lstAvailableChannels.Items IsNot Nothing AndAlso _
                lstAvailableChannels.Items.Count > 0 AndAlso Not lstAvailableChannels.IsReadOnly Then
                For Each item As ListViewItem In lstAvailableChannels.Items
                    item.Checked = True
                Next
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnUncheckAll_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles btnClearAll.Click
        Try
            If lstAvailableChannels IsNot Nothing AndAlso _
                lstAvailableChannels.Items IsNot Nothing AndAlso _
                lstAvailableChannels.Items.Count > 0 AndAlso Not lstAvailableChannels.IsReadOnly Then
                For Each item As ListViewItem In lstAvailableChannels.Items
                    item.Checked = False
                Next

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the preferred-channels dialog with clones of every listed channel, checked or not, and
    ''' the index of the current bandwidth. It needs at least one checked channel; with none, it
    ''' shows a warning instead. The clones keep the dialog from changing the items in
    ''' lstAvailableChannels.
    ''' </summary>
    Private Sub btnPreferedChannels_Click(ByVal sender As Object, _
      ByVal e As System.EventArgs) Handles btnPreferedChannels.Click
        Try
            Dim prefChDialog As frmPreferredChannels = Nothing
            Dim numChecked As Integer
            Dim myArray As ArrayList = New ArrayList()
            If lstAvailableChannels IsNot Nothing AndAlso lstAvailableChannels.Items IsNot Nothing AndAlso lstAvailableChannels.Items.Count > 0 Then
                For Each item As ListViewItem In lstAvailableChannels.Items
                    If item.Checked Then
                        numChecked = numChecked + 1
                    End If
                    myArray.Add(item.Clone)
                Next
            End If

            If numChecked > 0 Then
                prefChDialog = New frmPreferredChannels(myArray, GetCBWIndex(cmbCBWValues.Text))
            Else
                MessageBox.Show(GlobalConsts.LanmeraOneChannelWarning, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            If prefChDialog IsNot Nothing Then
                Dim preferToMsg As DialogResult = prefChDialog.ShowDialog(Me)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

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

    Friend ReadOnly Property MasterCommunity() As GlobalConsts.eCommunityType
        Get
            Return Community
        End Get
    End Property

    Friend Property IsLoaded() As Boolean
        Get
            Return Loaded
        End Get
        Set(ByVal value As Boolean)
            Loaded = value
        End Set
    End Property

    Friend Property IsServicesUpdated() As Boolean
        Get
            Return m_wereServicesUpdated
        End Get
        Set(ByVal value As Boolean)
            m_wereServicesUpdated = value
        End Set
    End Property

    Friend ReadOnly Property InstallCounter() As Long
        Get
            Return m_installCounter
        End Get
    End Property

    Friend Property HideSummaryDetails() As Boolean
        Get
            Return m_hideSummaryDetails
        End Get

        Set(ByVal value As Boolean)
            m_hideSummaryDetails = value
        End Set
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

    Private ReadOnly Property IduExist() As Boolean
        Get
            ' The result is False when either IDU object is Nothing, Ethernet is unavailable, or
            ' an IDU reports that it does not exist or is not loaded.
            Return Not (Link.LocalSiteReflector.IDUObj Is Nothing OrElse Link.RemoteSiteReflector.IDUObj Is Nothing OrElse Not Link.LinkManager.EthernetAvailable OrElse _
                        (Not Link.LocalSiteReflector.IDUObj.IsExist OrElse Not Link.LocalSiteReflector.IDUObj.IsLoaded) OrElse _
                        (Not Link.RemoteSiteReflector.IDUObj.IsExist OrElse Not Link.RemoteSiteReflector.IDUObj.IsLoaded))

        End Get
    End Property


    ''' <summary>
    ''' Alt+F4 sets cancelClosing, so the Closing event that follows is cancelled.
    ''' </summary>
    Private Sub FormKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If e.Alt AndAlso e.KeyCode = Keys.F4 Then
                cancelClosing = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub FormClosing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            ' The flag is cleared after one use, so only the close that directly follows Alt+F4 is
            ' cancelled and later closes go through.
            e.Cancel = cancelClosing
            cancelClosing = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#Region "Control tooltip notify label Handlers"

    ''' <summary>
    ''' Creates the SSID info icon on the first call only, placed 3 pixels right of txtSSID at the
    ''' same height. Every call then shows it when the SSID is empty and hides it otherwise.
    ''' </summary>
    Friend Sub HandleSSIDInfoControl()
        Try
            If m_ssidIconInfo Is Nothing Then
                m_ssidIconInfo = New CLabelNotify(True)
                pnlSystem.Controls.Add(m_ssidIconInfo)

                m_ssidIconInfo.BackColor = Color.Transparent
                m_ssidIconInfo.NotificatinIcon = eNotifyIcon.InfoBottomRight
                m_ssidIconInfo.Location = New Point(txtSSID.Location.X + txtSSID.Width + 3, txtSSID.Location.Y)
                m_ssidIconInfo.Name = "ssidIconInfo"
                m_ssidIconInfo.Size = New System.Drawing.Size(17, 21)
                m_ssidIconInfo.TabIndex = 105
                m_ssidIconInfo.TabStop = False
                m_ssidIconInfo.TooltipText = GlobalConsts.SSID_PLEASE_SET

            End If
            If txtSSID.Text.Equals(String.Empty) Then
                ' An empty SSID gets the info icon rather than an error: the control error is
                ' cleared with an empty message, and Tag records True alongside the shown icon.
                Me.setControlError(CType(txtSSID, Control), "")
                m_ssidIconInfo.Visible = True
                m_ssidIconInfo.Tag = True
            Else
                m_ssidIconInfo.Visible = False
                m_ssidIconInfo.Tag = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Clicking any of the listed labels, or picDFS, calls Focus on the clicked control.
    ''' </summary>
    Private Sub Control_MouseClick(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblInstallFreq.MouseClick, lblJBSizeRemote.MouseClick, lblJBSizeLocal.MouseClick, _
        lblJBWarning.MouseClick, lblSSID.MouseClick, lblCBWName.MouseClick, picDFS.MouseClick, lblOperatingChannel.MouseClick, lblRemoteLocation.MouseClick, _
            lblLinkName.MouseClick, lblLocalLocation.MouseClick, lblLinkPassword.MouseClick
        CType(sender, Control).Focus()
    End Sub

End Class 'LinkWizd2000
End Namespace
