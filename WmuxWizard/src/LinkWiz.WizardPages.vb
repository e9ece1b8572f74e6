' Validates and applies the pages of a link configuration wizard: system identity, channel and
' bandwidth, ARA services and TDM parameters. Each validate method takes a ByRef next-page index,
' gets it from getWizardPageIndex, and returns False to keep the wizard on the current page. Dirty
' control values are pushed to the local and remote site reflectors of Link, or to setter helpers.
' The before...Displayed methods prepare controls before their page is shown. Shared form state
' such as m_Operation, m_pProductID, m_jumpToSummaryPage and m_wizardValidateArgs steers these
' branches, and exceptions are logged and turned into False.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports WmuxWizard.CWmuxLinkWizDataContainer
Imports System.Resources
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports System.IO
Imports BraveRo

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region "Methods"

#Region "WmuxMW Wizard Methods"

    ''' <summary>
    ''' the function validates the SystemData page data
    ''' </summary>
    ''' <param name="p_nextPage"></param>
    ''' <returns></returns>
    ''' <remarks>in case the data is valid and changes were made the data is being set in the BL</remarks>

    Friend Function validateSystemWizardPage(ByRef p_nextPage As Integer) As Boolean
        ' Validation runs before anything is written. p_nextPage is assigned before SetSystemData,
        ' so the caller already has the next index even when the write fails and False is
        ' returned.
        Try
            Dim l_successful As Boolean
            l_successful = True

            Dim l_success As Boolean
            l_success = False
            l_successful = ValidateSystemData()
            If Not l_successful Then
                Return False
            End If
            p_nextPage = nextPageAfterSystemPage()

            l_successful = SetSystemData()
            If Not l_successful Then
                Return False
            End If
            '-------------------------------------------
            Dim l_rateIndex As Integer
            Dim l_rateName As String
            Dim l_resultRate As String
            l_resultRate = String.Empty
            l_rateName = String.Empty
            Dim l_valueUpdated As Boolean = False
            Dim l_desiredRateUpdateSuccess As Boolean = False
            ' A replacement rate is chosen in one of two ways. With CBW support, a master-site
            ' RateIndex of 1 is replaced by index 2, and its display name is looked up for the
            ' current channel bandwidth. Otherwise, when installation is available and the current
            ' rate is "6", RATE_VALUE_12Mbps is used as both value and name. The third argument to
            ' setDesiredRateIntoTarget is True only in the CBW branch.
            If (Not m_pProductID Is Nothing) AndAlso (m_pProductID.CBWSupported) Then
                If Not Link.MasterSiteReflector Is Nothing AndAlso Not Link.MasterSiteReflector.CurrentRate Is Nothing Then
                    l_rateIndex = Link.MasterSiteReflector.CurrentRate.RateIndex
                    If l_rateIndex = 1 Then
                        'Update CURR_RATE_IDX to half duplex and CURR_CHNL_BW to HALF_DUPL_BW according to CURR_CHNL_BW 
                        l_resultRate = (2).ToString() 'Half Duplex 12Mbps
                        l_rateName = CCBWRateWrapper.GetRateValueByIndex(Link.MasterSiteReflector.CurrentChannelBandwidthValue, 2).ToString
                        l_desiredRateUpdateSuccess = True
                        l_valueUpdated = True
                    End If
                End If
            Else
                'In case of not CBW - when changing channel from 7 to 6G PL transceivers always switch from 2 RT to 1 RT
                If (InstallationAvailable()) Then
                    If (Link.BasicDataObj.Details.CurrentRate = "6") Then
                        l_resultRate = RATE_VALUE_12Mbps 'Half Duplex 12Mbps
                        l_rateName = l_resultRate ' RATE_VALUE_12Mbps
                        l_desiredRateUpdateSuccess = False
                        l_valueUpdated = True
                    End If

                End If

            End If
            ' The form stays disabled from the rate write until the modal progress dialog closes,
            ' so the user cannot act on the wizard while the rate is evaluated.
            If l_valueUpdated Then
                Me.Enabled = False
                Dim l_setRateSuccess As Boolean = False

                l_setRateSuccess = setDesiredRateIntoTarget(0, l_resultRate, l_desiredRateUpdateSuccess)

                ' The dialog caption is the prefix, the rate name and the postfix joined. The
                ' field holds the dialog only while it is shown and is cleared after Dispose.
                m_mainProgressBar = New ProgressFrm(RATE_EVALUATION_PREFIX_STR & l_rateName & RATE_EVALUATION_POSTFIX_STR, 10)
                m_mainProgressBar.ShowDialog(Me)
                m_mainProgressBar.Dispose()
                m_mainProgressBar = Nothing
                Me.Enabled = True

            End If
            '----------------------------------------------------

            Return l_successful 'set successful flag
        Catch ex As Exception
            ' Any exception is logged and reported as invalid, so the wizard does not advance.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' the function validates the page related to the ARA services to be displayed
    ''' </summary>
    ''' <param name="p_nextPage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function validateARAServicesWizardPage(ByRef p_nextPage As Integer) As Boolean
        ' The value is declared outside the Try and copied to p_nextPage only when the ARA rate
        ' step succeeds. On a failed write the caller's index is left untouched.
        Dim l_nextPage As Integer

        Try
            Dim l_isValid, l_skipLastPage, l_isTdmParamsNeedToBeSet As Boolean
            Dim l_operation As Integer
            Dim l_isARAValueChanged As Boolean
            Dim l_isHSServicesMismatch As Boolean
            Dim l_isPromptHSSerivesMessageSelected As Boolean


            l_isValid = True
            l_operation = 0
            l_skipLastPage = False
            ' This starts as True, so when the ARA rate combo is not dirty the flow continues as
            ' though the rate write had succeeded.
            l_isARAValueChanged = True
            l_isHSServicesMismatch = False
            l_isPromptHSSerivesMessageSelected = False

            stopTDMEvaluation()

            ' If the HSS services mismatch prompt returns True, the page stays invalid. The return
            ' skips the button disabling below, but the Finally block still runs.
            l_isHSServicesMismatch = IsHSSServicesMismatch()
            If (l_isHSServicesMismatch = True) Then
                l_isPromptHSSerivesMessageSelected = promptHSSServicesMismatchMessage()
                If (l_isPromptHSSerivesMessageSelected = True) Then
                    l_isValid = False
                    Return l_isValid
                End If
            End If

            l_isTdmParamsNeedToBeSet = isTDMParametersRelevant()

            ' All wizard buttons are disabled during the writes. The Finally block re-enables all
            ' three on every exit path, including the early return and exceptions.
            enableWizardButtons(False, False, False)

            If cbxARARates.IsDirty Then
                l_isARAValueChanged = setARADesiredRate()
            End If

            If (l_isARAValueChanged) Then
                If (l_isTdmParamsNeedToBeSet = True) Then
                    ' When TDM parameters are relevant, the new services pages are removed first.
                    ' With TDM backup support, the next page is the backup page only if the wizard
                    ' control still contains it; otherwise the page is refused. Without backup
                    ' support, the backup page is removed and the TDM parameters page follows.
                    RemoveNewServicesPages()
                    If (TDMBackupSupported = True) Then
                        'The Control of wpTDMBakup removed from Visible TAB for AGS-CORE product.
                        If Me.WizardControl.Controls.Contains(wpTDMBackup) = True Then
                            l_nextPage = getWizardPageIndex(wpTDMBackup, l_skipLastPage)
                        Else
                            'user skip
                            l_isValid = False
                        End If

                    Else
                        RemoveObsoletePage(Me.wpTDMBackup)
                        l_nextPage = getWizardPageIndex(wpTDMParameters, l_skipLastPage)
                    End If

                Else
                    ' With no TDM pages, skipLastPage plus a Nothing page asks getWizardPageIndex
                    ' for the closing index. Service parameters are written only in a modify
                    ' operation or when the services combo is dirty, and that result becomes the
                    ' return value.
                    l_skipLastPage = True
                    l_nextPage = getWizardPageIndex(Nothing, l_skipLastPage)
                    If (m_Operation = GlobalConsts.eOperation.MODIFY_Operation Or Me.cbxARAServices.IsDirty = True) Then
                        l_isValid = setServiceParams()
                    End If
                End If
                p_nextPage = l_nextPage
            Else
                ' The ARA rate write failed, so a generic failure message is shown and the wizard
                ' stays on the page.
                OperationFailedNotification()
                l_isValid = False
            End If
            Return l_isValid

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            enableWizardButtons(True, True, True)

        End Try
    End Function

    ''' <summary>
    ''' the function validates the page related to the TDM parameters
    ''' </summary>
    ''' <param name="p_nextPage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function validateTDMParametersWizardPage(ByRef p_nextPage As Integer, ByRef p_isDirty As Boolean) As Boolean
        ' p_isDirty tells the caller whether any TDM parameters needed to be set on this pass.
        Dim l_isValid, l_success, l_skipLastPage, l_isTdmParamsNeedToBeSet As Boolean

        Try
            l_success = True
            l_isValid = True
            l_skipLastPage = False

            l_isTdmParamsNeedToBeSet = isTDMParamsNeedToBeSet()
            p_isDirty = l_isTdmParamsNeedToBeSet

            ' Each setter runs only when its control is dirty. l_isValid accumulates with And, but
            ' l_success holds only the latest setter's result and gates the TMCC and line-code
            ' steps. Example: if the jitter buffer write fails and lstTTC is not dirty, l_success
            ' stays False and both later steps are skipped. If lstTTC is dirty and succeeds, TMCC
            ' runs even though l_isValid is already False.
            If (l_isTdmParamsNeedToBeSet = True) Then
                'Set the Relevant wizard screens data
                'Configuring JitterBuffer if needed
                If (Me.TDMJBSupported = True) AndAlso _
                    (Me.nudJBSizeLocal.IsDirty OrElse Me.nudJBSizeRemote.IsDirty) Then

                    l_success = setTDMJitterBuffer()
                End If
                l_isValid = l_isValid And l_success

                If (Me.lstTTC.IsDirty = True) Then
                    'set the Tx Clock parameters.
                    l_success = setTxClock()
                    l_isValid = l_isValid And l_success
                End If

                If l_success Then
                    If (Not m_pProductID Is Nothing) AndAlso (m_pProductID.TMCCSupported = True) Then
                        If Me.cbxTMCCDesiredState.IsDirty Then
                            'set the TMCC desired state parameters.
                            l_success = setTMCCDesiredState()
                            l_isValid = l_isValid And l_success
                        End If
                    End If
                End If

                If l_success Then
                    Dim l_conditionToSetLineCode As Boolean = False
                    'Set line code
                    If Not Me.cbxARAServices.Text.IndexOf("T1") = -1 Then
                        l_conditionToSetLineCode = True
                    End If

                    If l_conditionToSetLineCode Then
                        Me.rbtLineCode3.IsDirty = True
                        l_success = setParamsLineCode(True)
                        l_isValid = l_isValid And l_success
                    End If
                End If


            Else
                'Installation Flow
                'Added for M&C T1# option in TDM tab chosen in wizard not working
                'Only T1# commands will be activated on CORE-ODU while MC only connected (No installation).

                l_success = True
                ' With nothing to set and installation available, the form switches mode, pauses
                ' 500 via Sleep, and treats ConfigurationAvailable still being true as a failed
                ' services update.
                If (Me.InstallationAvailable() = True) Then
                    Me.MoveToMode(True)

                    Me.Sleep(500)

                    If Me.ConfigurationAvailable Then
                        MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateServices, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        l_success = False
                        Me.Enabled = True
                    End If
                End If

                l_isValid = l_isValid And l_success

            End If

            ' A valid page moves to the closing index. An invalid one points back at the TDM
            ' parameters page and shows the TDM failure message, so a failure in the installation
            ' branch also shows that message after the services message.
            If (l_isValid = True) Then
                l_skipLastPage = True
                p_nextPage = getWizardPageIndex(Nothing, l_skipLastPage)
            Else
                l_skipLastPage = False
                p_nextPage = getWizardPageIndex(wpTDMParameters, l_skipLastPage)
                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateTdmParams, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Return l_isValid

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' the function validates the page related to frequency configuration
    ''' and decides on the the page to be displayed next
    ''' </summary>
    ''' <param name="p_nextPage"></param>
    ''' <param name="p_wizardArgs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function validateDFSChannelsWizardPage(ByRef p_nextPage As Integer, ByRef p_wizardArgs As WizardControl.WizardPageValidateEventArgs) As Boolean
        ' The next page comes from two nearly identical trees, chosen by whether the visible CBW
        ' combo is dirty. Only the dirty branch jumps to the end for an installation on a non-FCC
        ' DFS product, and only it honours m_jumpToSummaryPage for the HSS page. In both trees,
        ' HSS goes first. Without an IDU the wizard goes to the end. VsAccess or TDM-with-MC
        ' products go to MC services, and the MC case first removes old services pages. All others
        ' go to ARA services.
        Try
            Dim l_isValid, l_skipLastPage As Boolean


            l_isValid = True
            l_skipLastPage = False

            'go to AutoCBW intro page if ACB selected
            If (cmbCBWValues.Visible) AndAlso (cmbCBWValues.IsDirty) Then
                If m_Operation = GlobalConsts.eOperation.INSTALLATION_Operation And Not IsFccDfsProduct Then
                    l_skipLastPage = True
                    p_nextPage = getWizardPageIndex(Nothing, l_skipLastPage)
                Else
                    If (Me.HSSSupported = True) Then
                        If (m_jumpToSummaryPage = True) Then
                            l_skipLastPage = True
                        End If
                        p_nextPage = getWizardPageIndex(Me.wpHSS, l_skipLastPage)
                    Else
                        'if not installation and not auto channel selection we skip on Rate Page
                        If (Not IduExist) Then
                            l_skipLastPage = True
                            p_nextPage = getWizardPageIndex(Nothing, l_skipLastPage)
                        Else
                            If (Me.VsAccessProduct = True) Then
                                p_nextPage = getWizardPageIndex(Me.wpMCServices, l_skipLastPage)
                            ElseIf (Me.TdmTypeSupportedWithMC = True) Then
                                RemoveOldServicesPages()
                                p_nextPage = getWizardPageIndex(Me.wpMCServices, l_skipLastPage)
                            Else
                                p_nextPage = getWizardPageIndex(Me.wpARAServices, l_skipLastPage)
                            End If
                        End If
                    End If
                End If


            Else

                ' in case of revert user Page
                If (Me.HSSSupported = True) Then
                    p_nextPage = getWizardPageIndex(Me.wpHSS, l_skipLastPage)
                Else
                    'if not installation and not auto channel selection we skip on Rate Page
                    If (Not IduExist) Then
                        l_skipLastPage = True
                        p_nextPage = getWizardPageIndex(Nothing, l_skipLastPage)
                    Else
                        If (Me.VsAccessProduct) Then
                            p_nextPage = getWizardPageIndex(Me.wpMCServices, l_skipLastPage)
                        ElseIf (Me.TdmTypeSupportedWithMC = True) Then
                            RemoveOldServicesPages()
                            p_nextPage = getWizardPageIndex(Me.wpMCServices, l_skipLastPage)
                        Else
                            p_nextPage = getWizardPageIndex(Me.wpARAServices, l_skipLastPage)
                        End If
                    End If
                End If
            End If


            ' The validate args must be stored before onDFSChannelsNext is called, because the
            ' result is read back from m_wizardValidateArgs.Valid afterwards.
            m_wizardValidateArgs = p_wizardArgs
            l_isValid = True

            onDFSChannelsNext()

            l_isValid = m_wizardValidateArgs.Valid
            ' Unless jumping to the summary, an active ACS resynch blocks the page: Continue is
            ' cleared and m_ratePageOnWait is raised, even though p_nextPage was already computed.
            If Not m_jumpToSummaryPage Then
                If (m_ACSReSynchOn = True) Then
                    l_isValid = False
                    m_wizardValidateArgs.Continue = False
                    m_ratePageOnWait = True
                End If

            End If
            Return l_isValid

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' the function verifies if setting the linkparameters
    ''' should be done - if CBW wizard page is valid
    ''' </summary>
    ''' <param name="p_isValid"></param>
    ''' <param name="p_wizardPage"></param>
    ''' <remarks></remarks>
    Friend Sub isSettingParamsNeeded(ByRef p_isValid As Boolean, ByRef p_wizardPage As WizardControl.WizardPage)
        ' Link parameters are applied only for the DFS channels page, matched by Name. This
        ' happens only in a modify operation and only while the page is still valid. A failed
        ' SetParams flips p_isValid to False, and a Nothing page does nothing.
        Try
            If Not p_wizardPage Is Nothing Then
                If p_wizardPage.Name.Equals(wpDFSChannels.Name) Then
                    If (p_isValid) AndAlso (m_Operation = GlobalConsts.eOperation.MODIFY_Operation) Then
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
    ''' the function sets the control error icon and text in error provider service
    ''' </summary>
    ''' <param name="p_control"></param>
    ''' <param name="p_message"></param>
    ''' <remarks></remarks>
    Private Sub setControlError(ByRef p_control As Control, ByVal p_message As String)
        ' Nothing happens when the control, the message or the error provider is Nothing.
        ' Otherwise the error is cleared with an empty string and then set to the new message.
        Try
            If ((Not p_control Is Nothing) AndAlso (Not p_message Is Nothing)) Then
                If Not epWizard Is Nothing Then

                    epWizard.SetError(p_control, "")
                    epWizard.SetError(p_control, p_message)

                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub OperationFailedNotification()
        ' The form's own title is used as the caption of the message box.
        MessageBox.Show(GlobalResource.genMsg_SET_FAILED, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' the function handles operations to do before displaying the system page
    ''' </summary>
    ''' <param name="p_beforeParamsLoading"></param>
    ''' <remarks></remarks>
    Friend Sub beforeSystemPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        ' The text boxes take the SSID label's height, and the password button takes the Next
        ' button's width, before the data is loaded. Channel combo community, password masking,
        ' ODU reflection data and obsolete-page removal follow in that order.
        Try
            Me.txtSSID.Height = lblSSID.Height
            Me.txtLinkName.Height = lblSSID.Height
            Me.txtLocalLocation.Height = lblSSID.Height
            Me.txtRemoteLocation.Height = lblSSID.Height
            Me.txtLinkPassword.Height = lblSSID.Height
            Me.btnChangeLinkPassword.Width = Me.WizardControl.NextButton.Width
            InitSystemData()
            setMasterReflectionObjRef()
            Me.cbxDFSChannels.set_VarCommunity(Community)
            Me.txtLinkPassword.PasswordChar = ES_PASSWORD
            Me.loadODUReflectionData()
            removeObseletePages()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' the functions initialize the system page with the SW values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitSystemData()
        Try
            ' The fields are filled from the link's basic details and both site reflectors. They
            ' are then recorded as initial values, the same baseline SetSystemData refreshes after
            ' a successful write.
            Me.txtSSID.Text = Link.BasicDataObj.Details.SSID
            Me.txtLinkName.Text = Link.BasicDataObj.Details.LinkName
            Me.txtLocalLocation.Text = Link.LocalSiteReflector.Name
            Me.txtRemoteLocation.Text = Link.RemoteSiteReflector.Name
            ' save these values
            Me.txtSSID.updateInitialValue(Me.txtSSID.Text)
            Me.txtLinkName.updateInitialValue(Me.txtLinkName.Text)
            Me.txtLocalLocation.updateInitialValue(Me.txtLocalLocation.Text)
            Me.txtRemoteLocation.updateInitialValue(Me.txtRemoteLocation.Text)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' the function responsible to set the data on radios
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetSystemData() As Boolean

        Dim l_successful As Boolean = True
        Dim l_systemDataChanged As Boolean = False
        Dim l_remoteSystemChanged As Boolean = False

        Try
            ' Nothing is written unless a system field is dirty and the wizard is not read-only.
            ' The SSID and link name go to both sites; each location goes only to its own site.
            ' The two flags decide which reflector's setObjData runs. Example: only
            ' txtRemoteLocation dirty leaves l_systemDataChanged False, so only the remote site is
            ' written. The LinkId is always the fixed prefix followed by the SSID text.
            If IsSystemDataDirty AndAlso Not m_readOnlyMode Then
                'update link ID: version info link ID will be the same as the SSID mib
                If Me.txtSSID.IsDirty Then
                    Link.LocalSiteReflector.LinkId = "SELUCREH" & Me.txtSSID.Text
                    Link.RemoteSiteReflector.LinkId = "SELUCREH" & Me.txtSSID.Text
                    l_systemDataChanged = True
                    l_remoteSystemChanged = True
                End If

                If txtLinkName.IsDirty Then
                    Link.LocalSiteReflector.LinkName = Me.txtLinkName.Text
                    Link.RemoteSiteReflector.LinkName = Me.txtLinkName.Text
                    l_systemDataChanged = True
                    l_remoteSystemChanged = True
                End If

                If Me.txtLocalLocation.IsDirty Then
                    Link.LocalSiteReflector.SetLocationName(Me.txtLocalLocation.Text)
                    l_systemDataChanged = True
                End If

                If Me.txtRemoteLocation.IsDirty Then
                    Link.RemoteSiteReflector.SetLocationName(Me.txtRemoteLocation.Text)
                    l_remoteSystemChanged = True
                End If

                'If not excluding SSID from modify mode 
                If (CBool(m_ssidIconInfo.Tag)) AndAlso m_Operation = GlobalConsts.eOperation.MODIFY_Operation Then
                    Link.LocalSiteReflector.SysName = Me.txtLocalLocation.Text
                    Link.RemoteSiteReflector.SysName = Me.txtRemoteLocation.Text

                End If

                If l_systemDataChanged Then
                    l_successful = Link.LocalSiteReflector.setObjData()
                End If

                ' And does not short-circuit, so the remote write is still attempted when the
                ' local write failed, and either failure makes the result False.
                If l_remoteSystemChanged Then
                    l_successful = l_successful And Link.RemoteSiteReflector.setObjData()
                End If

                ' Baselines are refreshed only after success, so after a failed write the fields
                ' stay dirty and the next Next retries them.
                If l_successful Then
                    Me.txtSSID.updateInitialValue(Me.txtSSID.Text)
                    Me.txtLinkName.updateInitialValue(Me.txtLinkName.Text)
                    Me.txtLocalLocation.updateInitialValue(Me.txtLocalLocation.Text)
                    Me.txtRemoteLocation.updateInitialValue(Me.txtRemoteLocation.Text)
                End If

            Else
                ' With no dirty field, or in read-only mode, there is nothing to write, which
                ' counts as success.
                l_successful = True

            End If

            Return l_successful

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' the function validates the system data from the various system GUI controls
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateSystemData() As Boolean

        ' The checks run in order and the first one that fails returns False. That leaves an error
        ' icon or prompt and, mostly, focus on the offending box.
        Try
            Dim l_ErrorCtrl As Control = Nothing
            Dim l_currErrMsg As String = String.Empty

            'Link ID: version info link ID will be the same as the SSID mib
            m_ssidIconInfo.Visible = False

            ' An SSID that equals the bare prefix once underscores are removed is rejected as not
            ' chosen; for example, the prefix followed by "__" matches. Any other SSID shorter
            ' than 8 characters fails the length check.
            If txtSSID.Text.Replace("_", "") = "SELUCREH" Then
                setControlError(txtSSID, GlobalResource.frmCnfgMilRTMsg_SelectLinkId)
                Return False

            ElseIf txtSSID.Text.Length < 8 Then
                setControlError(txtSSID, GlobalResource.frmCnfgMilRTMsg_LinkIdMinLength)
                txtSSID.Select()
                Return False
            End If

            ' This exact literal is allowed only after the user answers Yes; any other answer
            ' refuses the page.
            If (txtSSID.Text.Equals("12345678")) Then
                Dim l_response As DialogResult = MessageBox.Show(GlobalConsts.SSID_UNIQUE, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If l_response <> DialogResult.Yes Then
                    txtSSID.Select()
                    Return False
                End If
            End If

            ' The name and location checks apply only to fields the user changed, so unchanged
            ' values loaded from the radios are not re-checked.
            If txtLinkName.IsDirty Then
                If txtLinkName.Text.Length < 1 Then
                    setControlError(txtLinkName, GlobalResource.LinkWzdMsg_LinkNameMinLength)
                    txtLinkName.Select()
                    Return False
                End If
            End If

            If txtLocalLocation.IsDirty Then
                If Not CheckEmptyText(txtLocalLocation) Then
                    Return False
                End If
            End If

            If txtRemoteLocation.IsDirty Then
                If Not CheckEmptyText(txtRemoteLocation) Then
                    Return False
                End If
            End If

            ' The regional helper scans every control on the system page and returns the first
            ' offending control and its message, which are then flagged and focused.
            If Not m_Regional.ValidateUnicode(wpSystem.Controls, l_ErrorCtrl, l_currErrMsg, Me) Then
                Me.setControlError(l_ErrorCtrl, l_currErrMsg)
                l_ErrorCtrl.Select()

                Return False
            End If

            'In case a check other then mib loading is on
            'don't accept empty fields
            'usually solve infinite loop on change community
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
    ''' the function supplies the information if there is some change in system page data
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property IsSystemDataDirty() As Boolean
        Get
            ' True when any of the four system text boxes differs from its recorded initial value.
            ' SetSystemData uses this to decide whether to write at all.
            If txtSSID.IsDirty OrElse txtLinkName.IsDirty OrElse txtLocalLocation.IsDirty OrElse txtRemoteLocation.IsDirty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' the function checks if the text box has value
    ''' </summary>
    ''' <param name="p_control"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckEmptyText(ByVal p_control As Control) As Boolean
        ' A Nothing control fails. Empty text gets the fill-field error. Text containing a
        ' semicolon gets the bad-character error naming ";". An exception falls through the empty
        ' Catch and the function returns the default False.
        Try
            If p_control Is Nothing Then
                Return False
            End If

            If p_control.Text.Equals(String.Empty) Then
                epWizard.SetError(p_control, GlobalConsts.WmuxFillField)
                Return False
            ElseIf Not p_control.Text.IndexOf(";") = -1 Then
                epWizard.SetError(p_control, GlobalConsts.WmuxBadChar & """;""")
                Return False
            End If

            Return True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' the function handles operations to do before displaying the DFS Channel page
    ''' </summary>
    ''' <param name="p_beforeParamsLoading"></param>
    ''' <remarks></remarks>
    Friend Sub beforeDFSChannelsPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        Try
            ' The first pass, with p_beforeParamsLoading True, does layout and loading. A later
            ' pass only re-checks the install frequency in a modify operation and re-runs the
            ' auto-channel handler.
            If p_beforeParamsLoading Then
                ' fixing the UI labels what on the wrong position in case of big fonts
                If GlobalMethods.IsScreenFontSmall() Then
                    Me.cbxDFSChannels.Left = 168
                    Me.udDFSSpecific.Left = 296
                    Me.pbReselectChannel.Left = 168
                    Me.lblLinkStatus.Left = 168
                    Me.cmbCBWValues.Left = 168
                    Me.nudInstallFreq.Left = 168

                Else
                    Me.cbxDFSChannels.Left = 187
                    Me.udDFSSpecific.Left = 315
                    Me.pbReselectChannel.Left = 187
                    Me.lblLinkStatus.Left = 187
                    Me.cmbCBWValues.Left = 187
                    Me.nudInstallFreq.Left = 187

                End If
                ' The user's channel choice is reset before the bandwidth values, frequencies and
                ' default channel range are reloaded, so no earlier selection carries into the new
                ' lists.
                m_userSelectedChannel = 0
                loadCBWValues()
                InitFrequencyValues()
                AdjustDefaultChannelsRange()

                ' The frequency manager's current state sets up the view, and then the CBW icon
                ' and install-frequency panels are hidden regardless of that state.
                Dim l_currentStatus As CFrequencyManager.eStates = getCurrentStatus()
                prepareCurrentView(l_currentStatus)
                pnlCBWIcon.Visible = False
                pnlInstallFreq.Visible = False
                AdjustRangeTooltip(udDFSSpecific)

            Else
                If m_Operation = GlobalConsts.eOperation.MODIFY_Operation Then
                    CheckInstallFreqOnBothSites()
                End If

                ' The check-changed handler is called directly with Nothing sender and args, to
                ' reapply its effects without a real click.
                chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)
            End If

            ' Both loaded flags are set on either pass, unless an exception skipped this point.
            m_isChannelsLoaded = True
            m_isCBWLoaded = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' the function handles operations to do before displaying the TDM parameters page
    ''' </summary>
    ''' <param name="p_beforeParamsLoading"></param>
    ''' <remarks></remarks>
    Friend Function beforeTDMParametersPageDisplayed(ByVal p_beforeParamsLoading As Boolean) As Boolean

        Try

            ' Polls Tx clock availability at most 10 times, 100 ms apart, which is about one
            ' second. Application.DoEvents keeps the UI responsive and the middle button stays
            ' disabled. The list is built afterwards even if the state is still not initialized.
            Dim l_tryCounter As Integer = 0

            While getTTCAvailableStates() = CTxTCManager.eTxTClockAvailability.NOT_INITIALIZED
                enableWizardButtons(True, False, True)

                Thread.Sleep(100)
                l_tryCounter += 1
                Application.DoEvents()
                If l_tryCounter >= 10 Then
                    Exit While
                End If
            End While

            Dim l_success As Boolean = buildTTCList()

            ' The TMCC panel is shown and built only for products that report TMCC support, and
            ' its result is combined into l_success.
            If (Not m_pProductID Is Nothing) AndAlso (m_pProductID.TMCCSupported = True) Then
                pnlTMCC.Visible = True
                l_success = l_success And buildTMCCView()
            Else
                pnlTMCC.Visible = False
            End If

            ' On success, the line-code dirty flag is reset before the page UI is set up. The line
            ' code is read only when the local IDU's trunk type is "T1".
            If (l_success = True) Then
                Me.rbtLineCode3.IsDirty = False
                handleTDMWizardPageUI()


                If Link.LocalSiteReflector.IDUObj.TrunksTypeDesc = "T1" Then
                    GetLineCode()
                End If
            Else
                ' A load failure is reported, but l_success is reset to True, so the caller still
                ' gets True after the message.
                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedLoadTxClock, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                l_success = True
            End If

            Return l_success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            enableWizardButtons(True, True, True)
        End Try

    End Function

    ''' <summary>
    ''' the function handles operations to do before displaying the services page
    ''' </summary>
    ''' <param name="p_beforeParamsLoading"></param>
    ''' <remarks></remarks>
    Friend Sub beforeARAServicesPageDisplayed(ByVal p_beforeParamsLoading As Boolean)
        Try


            ' After the services page loads, a RING_DETECTED interrupt is raised with no data and
            ' no community, and only then is the ring control initialized.
            loadARAServicesPage()
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.RING_DETECTED, Nothing, GlobalConsts.eCommunityType.eNone)


            'Ring Indicator processing
            InitRingControl()


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Sub SetBannerBitmapOnWizardPage(ByVal p_pageName As String)
        Try
            Dim l_bitmap As Bitmap = Nothing
            Dim l_resStream As Stream = Nothing
            Dim l_resBitmapName As String = Nothing

            Dim l_PageName As String = p_pageName
            ' The HSS page gets its own embedded banner and every other page gets the default one.
            ' The names are the manifest resource names of this assembly.
            Select Case l_PageName
                Case wpHSS.Name
                    l_resBitmapName = "WmuxWizard.Wizard_HSSBanner.bmp"
                Case Else
                    l_resBitmapName = "WmuxWizard.Wizard_Banner.bmp"
            End Select

            l_resStream = Me.GetType.Assembly.GetManifestResourceStream(l_resBitmapName)

            ' When the resource is missing, the stream is Nothing and the current banner is kept.
            If Not l_resStream Is Nothing Then

                ' The image is copied into a new Bitmap so the image read from the stream can be
                ' disposed and the stream closed. A GDI+ image loaded with Image.FromStream needs
                ' its stream to stay open for its lifetime.
                Using l_image As Image = Image.FromStream(l_resStream)
                    l_bitmap = New Bitmap(l_image)
                End Using

                If Not l_bitmap Is Nothing Then
                    Me.WizardControl.BannerBitmap = l_bitmap
                End If

                l_bitmap = Nothing
                l_resStream.Close()
                l_resStream = Nothing
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#End Region

End Class
