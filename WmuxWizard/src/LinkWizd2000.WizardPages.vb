Imports System.IO
Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxDALCommon
Imports BraveRo.WinForm
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods

Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

#Region "Validate Page Methods"
    ''' <summary>
    ''' Validates "System" page data.
    ''' </summary>
    ''' <param name="p_nextPage">The next page index.</param>
    ''' <returns>True if data is valid and Wizard can go to next page.</returns>
    Friend Overloads Function validateSystemWizardPage(ByRef p_nextPage As Integer) As Boolean
        Try
            Dim isValid As Boolean = True
            isValid = ValidateSystemData() 'validate data can change the next page to be shown
            If Not isValid Then
                'Data is not valid, stay in system page
                Return False
            End If
            ' the next screen is dfs channel-selection
            If (Not Link.LocalProductId.IsHighResolution) Then
                ' Only products without high resolution go to the DFS channel page; others
                ' continue at wpBRS.
                p_nextPage = getWizardPageIndex(wpDFSChannels, False)
            Else
                p_nextPage = getWizardPageIndex(wpBRS, False)
            End If
            ' Devices are written only after validation passed and the next page was chosen. A
            ' failed write returns False with p_nextPage already changed.
            isValid = SetSystemData()
            Return isValid
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates "DFS channels" page data.
    ''' </summary>
    ''' <param name="p_nextPage">The next page index.</param>
    ''' <returns>True if data is valid and Wizard can go to next page.</returns>
    Friend Overloads Function validateDFSChannelsWizardPage(ByRef p_nextPage As Integer, ByRef p_wizardArgs As WizardControl.WizardPageValidateEventArgs) As Boolean
        Dim llocalNextPage As Boolean = False ' set the Default to the next designed page
        Dim lisValid As Boolean = True
        Try
            lisValid = True
            llocalNextPage = False
            ' Routing changes only when the bandwidth combo is shown and changed. Otherwise the
            ' antenna gain page follows.
            If cmbCBWValues.Visible AndAlso cmbCBWValues.IsDirty() Then
                'Jump to new configuration
                If (m_Operation = GlobalConsts.eOperation.Troubleshoot) And (Not IsFccDfsProduct) Then
                    ' In troubleshoot mode on a product that is not FCC DFS, a bandwidth change
                    ' jumps past the last wizard page.
                    llocalNextPage = True
                    p_nextPage = getWizardPageIndex(Nothing, llocalNextPage)
                ElseIf HSSSupported AndAlso m_jumpToSummaryPage Then
                    ' m_jumpToSummaryPage is True here, so this is the same past-last-page
                    ' request.
                    p_nextPage = getWizardPageIndex(Nothing, m_jumpToSummaryPage)
                Else
                    p_nextPage = getWizardPageIndex(wpAntennaGain, llocalNextPage)
                End If

            Else
                p_nextPage = getWizardPageIndex(wpAntennaGain, llocalNextPage)
            End If
            'handle actions to go next page
            m_wizardValidateArgs = p_wizardArgs
            lisValid = True
            onDFSChannelsNext()
            lisValid = m_wizardValidateArgs.Valid
            ' While an ACS resynchronization runs and no summary jump is pending, the page stays:
            ' Continue is cleared and m_ratePageOnWait is set.
            If Not m_jumpToSummaryPage And m_ACSReSynchOn Then
                lisValid = False
                m_wizardValidateArgs.Continue = False
                m_ratePageOnWait = True
            End If
            Return lisValid ' successful validation
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Friend Overloads Sub isSettingParamsNeeded(ByRef p_isValid As Boolean, ByRef p_wizardPage As WizardControl.WizardPage)
        Try
            If (Not p_wizardPage Is Nothing) Then
                If p_wizardPage.Name.Equals(wpDFSChannels.Name) Then
                    ' Settings are sent only when leaving the DFS channels page with a valid page
                    ' in full configure. A failed send turns p_isValid False; other cases leave it
                    ' untouched.
                    If p_isValid And (m_Operation = GlobalConsts.eOperation.FullConfigure) Then
                        If Not SetParams() Then
                            p_isValid = False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Used to display errors on wizard pages
    ''' </summary>
    ''' <param name="p_control">The UI control to attach the error to</param>
    ''' <param name="p_message">The eror message to display</param>
    Private Sub setControlError(ByRef p_control As Control, ByVal p_message As String)
        Try
            ' A null message leaves any existing error in place, while an empty message clears it.
            If Not p_control Is Nothing AndAlso Not p_message Is Nothing AndAlso Not epWizard Is Nothing Then
                epWizard.SetError(p_control, "")
                epWizard.SetError(p_control, p_message)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "System Page"
    ''' <summary>
    ''' Update system page look before it is displayed
    ''' </summary>
    ''' <remarks>Called when screen is in design mode. The screen has no data adapters.</remarks>
    Friend Overloads Sub beforeSystemPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        Try
            'set the textboxes height and the button width
            txtSSID.Height = lblSSID.Height
            txtLinkName.Height = lblSSID.Height
            txtLocalLocation.Height = lblSSID.Height
            txtRemoteLocation.Height = lblSSID.Height

            txtLinkPassword.Height = lblSSID.Height
            btnChangeLinkPassword.Width = Me.WizardControl.NextButton.Width

            txtLinkPassword.PasswordChar = ES_PASSWORD

            chkAutoChannelSelection.Top = CHK_AUTO_TOP_POSITION_WITH_CBW

            ' Loading the values also resets each text box's initial value, so IsDirty stays False
            ' until the user edits.
            InitSystemData()
            setMasterReflectionObjRef()

            cbxDFSChannels.set_VarCommunity(Community)

            'remove obsolete pages
            removeObseletePages()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Method sets the wizard system data.
    ''' </summary>
    ''' <remarks>
    ''' Method is called at wizard start.
    ''' Sets the initial system data in the according reflection objects 
    ''' </remarks>
    Private Sub InitSystemData()
        Try
            txtSSID.Text = Link.BasicDataObj.Details.SSID
            txtLinkName.Text = Link.BasicDataObj.Details.LinkName
            txtLocalLocation.Text = Link.LocalSiteReflector.Name
            txtRemoteLocation.Text = Link.RemoteSiteReflector.Name
            txtSSID.updateInitialValue(txtSSID.Text)
            txtLinkName.updateInitialValue(txtLinkName.Text)
            txtLocalLocation.updateInitialValue(txtLocalLocation.Text)
            txtRemoteLocation.updateInitialValue(txtRemoteLocation.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The Method sets wizard system data into the devices if the data was changed by the user.
    ''' </summary>
    ''' <remarks>
    ''' Method is called when "next" button is pressed.
    ''' Sets the system data from the wizard into the according reflection objects 
    ''' </remarks>
    Private Function SetSystemData() As Boolean
        ' This starts True so that when only one side changed, that side's write result alone
        ' decides the return value.
        Dim valueChanged As Boolean = True
        Dim localChanged As Boolean = False
        Dim remoteChanged As Boolean = False
        Try
            If (IsSystemDataDirty AndAlso Not m_readOnlyMode) Then
                'Set System Name and Set Location Name :
                If txtSSID.IsDirty() Then
                    ' The link id is stored on both ends with a fixed prefix in front of the text
                    ' box value.
                    Link.LocalSiteReflector.LinkId = "SELUCREH" & txtSSID.Text
                    Link.RemoteSiteReflector.LinkId = "SELUCREH" & txtSSID.Text
                    localChanged = True
                    remoteChanged = True
                End If
                If txtLinkName.IsDirty() Then
                    Link.LocalSiteReflector.LinkName = txtLinkName.Text
                    Link.RemoteSiteReflector.LinkName = txtLinkName.Text
                    localChanged = True
                    remoteChanged = True
                End If

                If txtLocalLocation.IsDirty() Then
                    Link.LocalSiteReflector.SetLocationName(txtLocalLocation.Text)
                    localChanged = True
                End If
                If txtRemoteLocation.IsDirty Then
                    Link.RemoteSiteReflector.SetLocationName(txtRemoteLocation.Text)
                    remoteChanged = True
                End If

                ' A Tag of Nothing converts to False. SysName is staged here, but it is sent only
                ' for a side whose changed flag is set.
                If CType(m_ssidIconInfo.Tag, Boolean) AndAlso m_Operation = eOperation.FullConfigure Then
                    Link.LocalSiteReflector.SysName = txtLocalLocation.Text
                    Link.RemoteSiteReflector.SysName = txtRemoteLocation.Text
                End If

                If localChanged Then
                    valueChanged = Link.LocalSiteReflector.setObjData()
                End If

                If remoteChanged Then
                    ' And does not short-circuit, so the remote write is still attempted after a
                    ' local failure. Either failure makes the result False.
                    valueChanged = valueChanged And Link.RemoteSiteReflector.setObjData()
                End If

                ' Initial values are reset only after a successful write. A failed write leaves
                ' the fields dirty, so the next Next press writes them again.
                If valueChanged Then
                    txtSSID.updateInitialValue(txtSSID.Text)
                    txtLinkName.updateInitialValue(txtLinkName.Text)
                    txtLocalLocation.updateInitialValue(txtLocalLocation.Text)
                    txtRemoteLocation.updateInitialValue(txtRemoteLocation.Text)
                End If
            Else
                Return True
            End If
            Return valueChanged
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On an exception False is returned, so the page stays and the fields stay dirty.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the System page data before the next page transition.
    ''' </summary>
    Private Function ValidateSystemData() As Boolean
        Try
            Dim lvalidatedControl As Control = Nothing
            Dim lvalidatedErrMessageContainer As String = String.Empty

            m_ssidIconInfo.Visible = False
            ' Underscores are removed before comparing, so any text that reduces to the bare
            ' prefix is rejected.
            If (txtSSID.Text.Replace("_", "") = "SELUCREH") Then
                setControlError(txtSSID, frmCnfgMilRTMsg_SelectLinkId)
                Return False
            ElseIf (txtSSID.Text.Length < 8) Then
                setControlError(txtSSID, frmCnfgMilRTMsg_LinkIdMinLength)
                txtSSID.Select()
                Return False
            ElseIf (txtSSID.Text.Equals("12345678")) Then
                If MessageBox.Show(SSID_UNIQUE, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                    txtSSID.Select()
                    Return False
                End If
            End If

            ' The name and locations are checked only when edited, so an unchanged value loaded
            ' from the device passes even if it is empty.
            If txtLinkName.IsDirty Then
                If txtLinkName.Text.Length < 1 Then
                    setControlError(txtLinkName, LinkWzdMsg_LinkNameMinLength)
                    txtLinkName.Select()
                    Return False
                End If
            End If
            If txtLocalLocation.IsDirty Then
                ' Locations also reject semicolons through CheckEmptyText, while the link name
                ' only needs one character.
                If Not CheckEmptyText(txtLocalLocation) Then
                    Return False
                End If
            End If

            If txtRemoteLocation.IsDirty Then
                If Not CheckEmptyText(txtRemoteLocation) Then
                    Return False
                End If
            End If

            ' On failure, the offending control and its message come back through the ByRef
            ' arguments.
            If Not m_Regional.ValidateUnicode(wpSystem.Controls, lvalidatedControl, lvalidatedErrMessageContainer, Me) Then
                Me.setControlError(lvalidatedControl, lvalidatedErrMessageContainer)
                lvalidatedControl.Select()
                Return False
            End If

            ' This is checked last, so field errors are shown first. While data is still being
            ' retrieved, the page cannot be left even with valid input.
            If pbRetrievingData.Visible Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns wether one or more system page data is dirty .
    ''' </summary>
    Private ReadOnly Property IsSystemDataDirty() As Boolean
        Get
            If txtSSID.IsDirty() OrElse _
            txtLinkName.IsDirty() OrElse _
            txtLocalLocation.IsDirty() OrElse _
            txtRemoteLocation.IsDirty() Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Checks the control and validate it 
    ''' </summary>
    ''' <param name="p_control">the control to be validated</param>
    ''' <returns>False in case the field is empty</returns>
    Private Function CheckEmptyText(ByVal p_control As Control) As Boolean
        Try
            If p_control Is Nothing Then
                Return False
            End If

            If p_control.Text.Equals(String.Empty) Then
                epWizard.SetError(p_control, WmuxFillField)
                Return False
            End If

            If Not (p_control.Text.IndexOf(";") = -1) Then
                epWizard.SetError(p_control, WmuxBadChar & """;""")
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Exit Function returns the default, False, so an exception fails validation.
            Exit Function
        End Try
    End Function

#End Region

#Region "DFS channels Page"
    ''' <summary>
    ''' Update channels screen look before it is displayed
    ''' </summary>
    ''' <remarks>Called when screen is in design mode. The screen has no data adapters.</remarks>
    Friend Overloads Sub beforeDFSChannelsPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        Try
            ' Before parameters load, this positions controls and loads bandwidth and frequency
            ' values. After loading, it only rechecks and reapplies state.
            If p_beforeParamsLoading Then
                'reposition the controls based on the font size
                If IsScreenFontSmall() Then
                    ' Small fonts move the column 19 pixels left (168 versus 187). udDFSSpecific
                    ' stays 128 pixels right of cbxDFSChannels in both layouts.
                    cbxDFSChannels.Left = 168
                    udDFSSpecific.Left = 296
                    pbReselectChannel.Left = 168
                    lblLinkStatus.Left = 168
                    cmbCBWValues.Left = 168
                    nudInstallFreq.Left = 168
                Else
                    cbxDFSChannels.Left = 187
                    udDFSSpecific.Left = 315
                    pbReselectChannel.Left = 187
                    lblLinkStatus.Left = 187
                    cmbCBWValues.Left = 187
                    nudInstallFreq.Left = 187
                End If

                m_userSelectedChannel = 0
                loadCBWValues()
                InitFrequencyValues()
                AdjustDefaultChannelsRange()
                prepareCurrentView(getCurrentStatus)
                pnlCBWIcon.Visible = False
                pnlInstallFreq.Visible = False

                AdjustRangeTooltip(udDFSSpecific)
            Else
                If m_Operation = GlobalConsts.eOperation.FullConfigure Then
                    CheckInstallFreqOnBothSites()
                End If
                ' Calling the handler directly reapplies the auto-selection state without a user
                ' click.
                chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)
            End If

            ' These flags are set only when the preparation above finished without an exception.
            m_isChannelsLoaded = True
            m_isCBWLoaded = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Common Functions For Wizard Pages Control"
    ''' <summary>
    ''' Sets the Banner Bitmap on this wizard page.
    ''' </summary>
    Friend Sub SetBannerBitmapOnWizardPage(ByVal p_pageName As String)
        Try

            Dim lbmpImgBanner As Bitmap = Nothing
            Dim lstrmImgBanner As Stream = Nothing
            Dim lstrImageBannerResource As String = Nothing

            Select Case p_pageName
                Case Me.wpHSS.Name
                    lstrImageBannerResource = "WmuxWizard.Wizard_HSSBanner.bmp"

                Case Else
                    lstrImageBannerResource = "WmuxWizard.Wizard_Banner.bmp"
            End Select

            ' A resource name that is not embedded yields Nothing, and the current banner is kept.
            lstrmImgBanner = Me.GetType().Assembly.GetManifestResourceStream(lstrImageBannerResource)

            If (Not lstrmImgBanner Is Nothing) Then
                Using limgBanner As Image = Image.FromStream(lstrmImgBanner)
                    lbmpImgBanner = New Bitmap(limgBanner)
                End Using

                If (Not lbmpImgBanner Is Nothing) Then
                    Me.WizardControl.BannerBitmap = lbmpImgBanner
                End If

                lbmpImgBanner = Nothing
                lstrmImgBanner.Close()
                lstrmImgBanner = Nothing
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The method returns the controls indexes in the WizardControl collection(Index +1) 
    ''' </summary>
    ''' <param name="p_wizardPageToQuery"></param>
    ''' <param name="p_bringLastPage"></param>
    Private Overloads Function getWizardPageIndex(ByRef p_wizardPageToQuery As WizardControl.WizardPage, ByVal p_bringLastPage As Boolean) As Integer
        ' This stays -1 when the control, its Controls or the queried page is missing.
        Dim l_Index As Integer = -1
        Dim lindex As Integer
        Try
            If (Not Me.WizardControl Is Nothing AndAlso Not Me.WizardControl.Controls Is Nothing) Then
                If p_bringLastPage Then
                    For lindex = Me.WizardControl.Controls.Count - 1 To 0 Step -1
                        If TypeOf Me.WizardControl.Controls.Item(lindex) Is WizardControl.WizardPage Then
                            ' This is one past the last page's index+1 value. A last page at
                            ' Controls index 5 gives 7, while that page itself maps to 6.
                            l_Index = lindex + 2
                            Exit For
                        End If
                    Next
                ElseIf (Not p_wizardPageToQuery Is Nothing AndAlso Not p_wizardPageToQuery.Name Is Nothing) Then
                    ' A page at Controls index 3 gives 4. A page not in Controls gives -1 + 1 = 0.
                    l_Index = Me.WizardControl.Controls.IndexOf(p_wizardPageToQuery) + 1
                End If
            End If
            Return l_Index
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Method shows link down message "not more than once" per Link Wizard session.
    ''' Message is just the information to the user and doesn't stop Wizard user work on the current page
    ''' </summary>
    Friend Overloads Function Message4LinkDown() As System.Windows.Forms.DialogResult
        Try
            Dim lDialog As DialogResult = DialogResult.OK
            ' m_messageUp is set before the dialog and is not cleared in this method, so later
            ' calls return OK without showing anything.
            If Not m_messageUp Then
                m_messageUp = True
                disableCurrentWizardPage(True)
                lDialog = MessageBox.Show(Me, _
                                          genMsgLinkDisconnectionDetected & Environment.NewLine & LinkWzdMsg_LinkDisconnection _
                                          , m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return lDialog
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On an exception, Exit Function returns the default DialogResult, None.
            Exit Function
        End Try
    End Function


    ''' <summary>
    ''' Wizard has finished it's job.
    ''' Closes the Wizard and sends "0" - close form without "Finish"
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub WizardControl_Cancelled(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardControl.Cancelled
        Me.CloseMe(0)
    End Sub

    ''' <summary>
    ''' Wizard has finished it's job.
    ''' Closes the form and sends "1" - "Finish" to the closed form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub WizardControl_Done(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardControl.Done
        Me.CloseMe(1)
    End Sub

    ''' <summary>
    ''' If the neede to switch Troubleshoot Mode on/Off
    ''' </summary>
    ''' <param name="p_moveToNormalMode">Indicates wether to switch on/off Troubleshoot Mode</param>
    ''' <returns>Indicates wether Troubleshoot Mode is on</returns>
    Friend Overloads Function MoveToMode(Optional ByVal p_moveToNormalMode As Boolean = True) As Boolean

        Dim lsucceeded As Boolean = False
        Dim lsuccessed As Boolean = False
        Dim lerrMsg As String = ""

        Try
            ' operation mode 1= troubleshoot, 2 = operational
            If Not m_readOnlyMode Then
                If p_moveToNormalMode Then
                    lsuccessed = setTargetMode(p_moveToNormalMode)
                Else
                    'set the requested mode
                    lsuccessed = setTargetMode(p_moveToNormalMode)
                    ' Only the move into troubleshoot mode resynchronizes the local side, and only
                    ' after the set succeeded.
                    If lsuccessed Then
                        'make sure the local is synchronized in it
                        Link.LocalSiteReflector.Resynchronize()
                    End If
                End If
            End If
            Return lsuccessed

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Set the link to the targeted mode.
    ''' </summary>
    ''' <param name="p_moveToNormalMode"></param>
    ''' <returns>True if Master/Slave SNMP sets succeded</returns>
    Friend Function setTargetMode(p_moveToNormalMode As Boolean) As Boolean

        Dim lSNMPSlaveSetSuccess As Boolean
        Dim lSNMPMasterSetSuccess As Boolean
        Dim lSuccess As Boolean = False
        Try
            If p_moveToNormalMode Then
                ' Both sides are assigned before either write. The slave is always written before
                ' the master.
                Link.SlaveSiteReflector.OperationMode = eOperationMode.Functionality
                Link.MasterSiteReflector.OperationMode = eOperationMode.Functionality
            Else
                Link.SlaveSiteReflector.OperationMode = eOperationMode.TroubleShoot
                Link.MasterSiteReflector.OperationMode = eOperationMode.TroubleShoot
            End If

            lSNMPSlaveSetSuccess = Link.SlaveSiteReflector.setObjData()
            lSNMPMasterSetSuccess = Link.MasterSiteReflector.setObjData()

            If p_moveToNormalMode Then
                ' Returning to normal mode needs both writes to succeed. Entering troubleshoot
                ' mode accepts either one, so one failed write still counts as success.
                If lSNMPSlaveSetSuccess AndAlso lSNMPMasterSetSuccess Then
                    lSuccess = True
                End If
            Else
                'log error only in case both slave and master didn't succeded to set values
                If lSNMPSlaveSetSuccess OrElse lSNMPMasterSetSuccess Then
                    lSuccess = True
                End If
            End If

            If Not lSuccess Then
                ErrorLogger.addToLog("Failed move to mode", "", LogLevel.Error)
            End If

            Return lSuccess

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Gets the modified values from the controls and sends them to the Slave and then afterwards to the Master
    ''' </summary>
    ''' <remarks>
    ''' Slave is first (by design) as the master relies on the Slave parameters(e.g GPS Sync)
    ''' </remarks>
    Private Function SetParams() As Boolean
        Try
            Dim l_value As String
            Dim l_SlaveDataList As List(Of String)
            Dim l_MasterDataList As List(Of String)
            Dim l_takenControls As New List(Of ISNMPControl)
            ' In read-only mode nothing is sent and False is returned.
            If m_readOnlyMode Then
                Return False
            End If
            'extract all paramters based on the existed selected channels

            l_MasterDataList = New List(Of String)
            l_SlaveDataList = New List(Of String)

            ' Only direct children of pnlChannels are scanned; controls nested in inner containers
            ' are not.
            For Each lControl As Control In Me.pnlChannels.Controls
                If TypeOf lControl Is ISNMPControl Then
                    Dim lSNMPController As ISNMPControl = CType(lControl, ISNMPControl)
                    With lSNMPController
                        If .IsDirty Then
                            ' The dirty flag is cleared before the value is queued. If the unit
                            ' rejects the send below, the flag is set again so the value is resent.
                            .IsDirty = False
                            l_takenControls.Add(lSNMPController)

                            ' A control with an empty VarName is skipped, but its dirty flag has
                            ' already been cleared above.
                            If Not (lSNMPController.get_VarName() = String.Empty) Then
                                With CType(lSNMPController, Control)
                                    Select Case .Name
                                        Case Is = "cbxDFSChannels" 'The comboBox with the list
                                            ' The combo value is sent only while
                                            ' m_userSelectedChannel is still 0, which
                                            ' beforeDFSChannelsPageDisplayed sets each time the
                                            ' page is prepared.
                                            If m_userSelectedChannel = 0 Then
                                                ' Values below 1000 are multiplied by 1000 before
                                                ' sending, so 5.5 is sent as 5500 while 5500 is sent
                                                ' as is. The combo's own VarValue is overwritten
                                                ' with the scaled value.
                                                If CType(lSNMPController.get_VarValue(), Double) < 1000 Then
                                                    'turn the value to one of the desired value to be set over snmp
                                                    lSNMPController.set_VarValue((CType(lSNMPController.get_VarValue(), Double) * 1000).ToString)
                                                End If
                                                ' Each entry has the form VarName|VarIndex|VarValue.
                                                ' Channel values go to both ends.
                                                l_MasterDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & lSNMPController.get_VarValue())
                                                l_SlaveDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & lSNMPController.get_VarValue())
                                            End If


                                        Case Is = "udDFSSpecific" 'The up and down control in case setting by pressing on the UpDown controls take place.
                                            ' This uses the same scaling as the channel combo, but
                                            ' the result goes into l_value, so the up-down
                                            ' control's VarValue is left unscaled.
                                            If Convert.ToDouble(lSNMPController.get_VarValue()) < 1000 Then
                                                'turn the value to one of the desired value to be set over snmp
                                                l_value = (Convert.ToDouble(lSNMPController.get_VarValue()) * 1000).ToString
                                            Else
                                                l_value = lSNMPController.get_VarValue()
                                            End If
                                            l_MasterDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & l_value)
                                            l_SlaveDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & l_value)
                                        Case Else

                                            ' Other controls go to one side only; any community
                                            ' other than Master is sent to the slave.
                                            If lSNMPController.get_VarCommunity() = eCommunityType.Master Then
                                                l_MasterDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & lSNMPController.get_VarValue())
                                            Else
                                                l_SlaveDataList.Add(lSNMPController.get_VarName() & "|" & lSNMPController.get_VarIndex() & "|" & lSNMPController.get_VarValue())
                                            End If
                                    End Select
                                End With
                            End If
                        End If
                    End With
                End If
            Next

            ' sends the new parameters to the slave and then afterwards to the master
            Try
                ' The slave is sent before the master, as the remarks require. An empty list sends
                ' nothing to that side.
                Dim l_setOK As Boolean = True
                If l_SlaveDataList.Count > 0 Then
                    Dim SNMPComSlave As New SSNMPCommunication

                    SNMPComSlave.BLType = eBusinessLogicTypes.SystemSelection
                    SNMPComSlave.Variables = l_SlaveDataList
                    SNMPComSlave.CommunityType = eCommunityType.Slave
                    l_setOK = m_BLCLAdapter.SetData(SNMPComSlave) = GlobalConsts.ErrorStatusSNMP.NoError
                End If

                If l_MasterDataList.Count > 0 Then
                    Dim SNMPComMaster As New SSNMPCommunication

                    SNMPComMaster.BLType = eBusinessLogicTypes.SystemSelection
                    SNMPComMaster.Variables = l_MasterDataList
                    SNMPComMaster.CommunityType = eCommunityType.Master
                    l_setOK = (m_BLCLAdapter.SetData(SNMPComMaster) = GlobalConsts.ErrorStatusSNMP.NoError) AndAlso l_setOK
                End If
                ' True means every send that was issued returned NoError.
                If Not l_setOK Then
                    For Each l_control As ISNMPControl In l_takenControls
                        l_control.IsDirty = True
                    Next
                End If
                Return l_setOK
            Catch ex As Exception
                ' After an exception the function ends without a Return, so it yields False.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function

#End Region

End Class
