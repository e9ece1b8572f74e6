' Drives the channel and layout side of the link wizard form: it validates and closes wizard
' pages, sizes the form around the collapsible bottom panel, fills the available channel list from
' the link's frequency manager and sets up the channel page controls for each frequency manager
' state. Load sets fonts and the initial height, runs the optional ARA and channel-bandwidth
' setup, and calls StartRetrieveData last. The methods share form fields such as m_Operation
' (installation or configuration), m_readOnlyMode, m_progressBarUnit and the resynchronization
' flags. CloseMe is the common exit path, and it is only confirmed with the user when called with
' 0.
Option Strict Off
Option Explicit On

Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxDALCommon

Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    'TTC

    Public WithEvents RadioView As RadioViewCtrl

#Region "Methods"

    ''' <summary>
    ''' Returns True only when configuration or installation is available and the master site
    ''' reflector then reports exactly p_desiredTrunks active trunks. For example, desired 2 with
    ''' ActiveTrunks 2 gives True, while ActiveTrunks 1 shows a warning and gives False. Any
    ''' exception is logged and gives False.
    ''' </summary>
    Friend Function moveToNormalMode(ByVal p_desiredTrunks As Integer) As Boolean

        Try
            Dim retVal As Boolean
            retVal = False

            ' The mode switch happens before the progress dialog, and only when installation is
            ' available.
            If InstallationAvailable() Then
                MoveToMode(True)
            End If

            ' A negative trunk count skips the progress dialog. The dialog is modal, so execution
            ' waits here until it closes, and the field is then disposed and cleared.
            If p_desiredTrunks >= 0 Then
                m_mainProgressBar = New ProgressFrm(GlobalResource.LinkWzdMsg_ActivatingService, 8)
                m_mainProgressBar.ShowDialog(Me)
                m_mainProgressBar.Dispose()
                m_mainProgressBar = Nothing
            End If

            ' This availability check is done again after the dialog, so a link that dropped out
            ' while it was shown takes the failure branch.
            If ConfigurationAvailable() OrElse InstallationAvailable() Then
                If Link.MasterSiteReflector.ActiveTrunks = p_desiredTrunks Then
                    retVal = True
                Else
                    MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateServices, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedChangeParameters, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                retVal = False
                ' Argument 1 makes CloseMe close the form without asking the user.
                CloseMe(1)
            End If

            moveToNormalMode = retVal

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            moveToNormalMode = False
        End Try
    End Function

    ''' <summary>
    ''' Clears old error marks, then checks each visible ISNMPControl placed directly on the page in
    ''' collection order. It stops at the first failure and returns it through InvalidControl and
    ''' Msg. Controls nested inside containers on the page are not visited.
    ''' </summary>
    Friend Function ValidatePage(ByRef myPage As WizardControl.WizardPage, ByRef InvalidControl As System.Windows.Forms.Control, ByRef Msg As String) As Boolean

        Try

            Dim oControl As Control

            'clean errors
            'not clean asynchr errors so when return to this step (automatically update)
            'if there is an error it will be shown only when this page is validated
            CleanErrors(myPage)

            For Each oControl In myPage.Controls

                If TypeOf oControl Is ISNMPControl Then

                    Dim oWmuxControl As ISNMPControl
                    oWmuxControl = CType(oControl, ISNMPControl)

                    ' Hidden SNMP controls are never checked, so fields the current mode hides
                    ' cannot block the page.
                    If oControl.Visible Then

                        ' A control fails when either its SNMP value or its displayed text is
                        ' empty.
                        If oWmuxControl.get_VarValue() = "" OrElse oControl.Text = "" Then    'For PaginatedListView ":PaginatedListView:"
                            InvalidControl = CType(oWmuxControl, Control)
                            Msg = GlobalConsts.WmuxFillField
                            Return False

                        End If

                        'PLL P2MP and SS Bit Rate Synth Error doesn't seem P-t-MP Comp'
                        If oWmuxControl.get_VarValue().IndexOf(";") <> -1 Then

                            ' The message names the rejected character in double quotes, built
                            ' with Chr(34).
                            InvalidControl = CType(oWmuxControl, Control)
                            Msg = GlobalConsts.WmuxBadChar & Chr(34) & ";" & Chr(34)
                            Return False

                        End If

                    End If

                End If

            Next

            'all controls fill ok
            Return True

        Catch ex As Exception
            ' After an exception the function falls through without an explicit return, so the
            ' caller receives False and the ByRef outputs may be left unset.
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Argument 0 asks the user to confirm, using texts that depend on m_Operation. Arguments 1 and
    ''' 2 close without asking, and any other value leaves the form open. If an exception occurs,
    ''' the form still closes through the Finally block.
    ''' </summary>
    Friend Sub CloseMe(ByVal i As Integer)

        Dim retvalue As Boolean = False

        Try
            Dim cancelmsg1 As String = String.Empty
            Dim cancelmsg2 As String = String.Empty

            Select Case i
                Case 0
                    ' If m_Operation is neither installation nor configuration, both texts stay
                    ' empty and the Yes/No question is still shown.
                    Select Case m_Operation
                        Case GlobalConsts.eOperation.OP_INSTALLATION
                            cancelmsg1 = GlobalConsts.WmuxWzdCancelInstallation
                            cancelmsg2 = GlobalConsts.WmuxWzdLinkInstall
                        Case GlobalConsts.eOperation.OP_CONFIGURATION
                            cancelmsg1 = GlobalConsts.WmuxWzdCancelConfigurationLink
                            cancelmsg2 = GlobalConsts.WmuxWzdLinkConfigure
                    End Select
                    retvalue = (MessageBox.Show(cancelmsg1, cancelmsg2, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes)

                    If retvalue Then
                        retvalue = True
                    End If

                Case 1 To 2
                    retvalue = True
            End Select

        Catch ex As Exception
            retvalue = True
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If retvalue Then
                Me.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Clears the error mark on every direct child of the page by setting an empty error text.
    ''' Errors on nested controls are left as they are.
    ''' </summary>
    Private Sub CleanErrors(ByRef myPage As WizardControl.WizardPage)

        Try
            Dim oControl As Control
            For Each oControl In myPage.Controls.Cast(Of Control)().ToList()  ' a copy: under Mono SetError adds icon controls to the page
                setControlError(oControl, "")
            Next

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any text change clears all error marks on the current page, so a mark set by ValidatePage
    ''' stays only until the user edits a field.
    ''' </summary>
    Private Sub myTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Call CleanErrors(WizardControl.CurrentPage)
    End Sub

    ''' <summary>
    ''' Rebuilds the panel height from its caption plus each visible child view. For example,
    ''' caption 20, RadioView 100 and TDMViewAMA 60 give 180, or 80 when RadioView is hidden.
    ''' </summary>
    Private Sub XPander1_XPanderExpanded(ByVal x As XPanderControl.XPander)

        Try

            XPander1.Height = XPander1.CaptionHeight

            If RadioView.Visible Then
                XPander1.Height = XPander1.Height + RadioView.Height
            End If

            If TDMViewAMA.Visible Then
                XPander1.Height = XPander1.Height + TDMViewAMA.Height
                ' TDMViewAMA is placed below RadioView inside the panel's top padding, or at the padding top when RadioView is hidden.
                TDMViewAMA.Top = XPander1.DockPadding.Top + If(RadioView.Visible, RadioView.Height, 0)
            End If

            ' Height minus ClientSize.Height is the border and title bar size, so the client area
            ' ends exactly at the bottom of the panel.
            Me.Height = WizardControl.Top + WizardControl.Height + XPander1.Height + (Height - ClientSize.Height)

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When collapsed, only the caption strip stays below the wizard, and the same non-client term
    ''' is added.
    ''' </summary>
    Private Sub XPander1_XPanderCollapsed(ByVal x As XPanderControl.XPander)

        Try
            Me.Height = WizardControl.Top + WizardControl.Height + XPander1.CaptionHeight + (Height - ClientSize.Height)

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Loaded on every page display, then moves focus to the first useful control of the
    ''' system page or the DFS page.
    ''' </summary>
    Friend Sub WizardControl_AfterPageDisplayed(ByVal sender As Object, ByVal e As WizardControl.WizardPageEventArgs)

        Try
            Loaded = True

            Dim CurrentPage As String = e.Page.Name

            If CurrentPage = wpSystem.Name Then
                txtSSID.Focus()
            ElseIf CurrentPage = wpDFSChannels.Name Then

                ' Focus moves to the bandwidth combo when the DFS channel combo is disabled,
                ' because a disabled control cannot take focus.
                If cbxDFSChannels.Enabled Then
                    cbxDFSChannels.Focus()
                Else
                    cmbCBWValues.Focus()
                End If

                ' A read-only session or an FCC-restricted local product locks the DFS section
                ' each time that page is shown.
                If m_readOnlyMode OrElse Link.LocalProductId.IsFCCRestrictedUser Then
                    'disabled controls from dfs section based on m_readOnlyMode
                    DfsChannelsReadOnlyMode()
                End If

            End If

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub LinkWiz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Both controls are required. If either is missing, the form closes at once instead of
            ' loading.
            If RadioView IsNot Nothing AndAlso WizardControl IsNot Nothing Then
                'set fonts
                If GlobalMethods.IsScreenFontSmall() Then
                    ' A small system screen font gets the larger 6.75 pt label font, and a normal
                    ' one gets 5.25 pt.
                    RadioView.LittleFont = New System.Drawing.Font(TTC_FONT_NAME, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Else
                    RadioView.LittleFont = New System.Drawing.Font(TTC_FONT_NAME, 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                End If

                'to see the entire bottom bar
                If XPander1 IsNot Nothing Then

                    ' The first height counts only the caption and RadioView. TDMViewAMA is added
                    ' later by the expand handler when it is visible.
                    XPander1.Height = XPander1.CaptionHeight + RadioView.Height
                    Me.Height = WizardControl.Top + WizardControl.Height + XPander1.Height + (Height - ClientSize.Height)

                End If
                BarConditions(False, False)

                If ARASupported Then
                    Call TDMQualityUpdated(GlobalConsts.eCommunityType.ARA_SUPPLIER_POLICE)
                    Call TDMQualityUpdated(GlobalConsts.eCommunityType.ARA_PIPELINE)
                End If

                ' Bandwidth channel controls are set up only when both link ends support it and
                ' the wizard is configuring an existing link.
                If Link.LocalProductId.CBWSupported AndAlso Link.RemoteProductId.CBWSupported AndAlso m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                    initChannelPageControls()
                End If

                'Frequency and status are retrieved. Let's go!
                Call StartRetrieveData()
            Else
                Close()
            End If

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Any load failure closes the form after logging, so a half-built wizard is never
            ' shown.
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the panel directly under the wizard control whenever the form size changes.
    ''' </summary>
    Private Sub LinkWiz_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            XPander1.Top = WizardControl.Top + WizardControl.Height
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the non-empty entries that GlobalMethods.IsNumeric accepts to the front of a new
    ''' array, keeping their order, then trims the unused tail. A null or empty input, or any
    ''' exception, returns Nothing.
    ''' </summary>
    Private Function removeNonNumericValues(ByVal p_frequencies As String()) As String()
        Try

            ' Despite its name, this counter counts the entries that are kept, and it is also the
            ' next write position.
            Dim numNonNumeric As Integer = 0
            Dim currentValue As String
            Dim currIndex As Integer
            Dim returnValue As String() = Nothing

            If p_frequencies IsNot Nothing Then
                If p_frequencies.Length > 0 Then
                    ReDim returnValue(p_frequencies.GetUpperBound(0))

                    For currIndex = 0 To p_frequencies.GetUpperBound(0)
                        currentValue = p_frequencies.GetValue(currIndex)

                        If currentValue IsNot Nothing AndAlso Not currentValue.Equals("") Then
                            If GlobalMethods.IsNumeric(currentValue) Then
                                returnValue.SetValue(currentValue, numNonNumeric)
                                numNonNumeric = numNonNumeric + 1
                            End If
                        End If
                    Next

                    ' Example: {"5180", "x", "", "5200"} keeps 2 entries, so diff is 2 and the
                    ' upper bound shrinks from 3 to 1. If no entry is numeric, the upper bound
                    ' becomes -1, which gives an empty array.
                    Dim diff As Integer = p_frequencies.Length - numNonNumeric

                    If diff > 0 Then
                        ReDim Preserve returnValue(returnValue.GetUpperBound(0) - diff)
                    End If
                End If
            End If

            removeNonNumericValues = returnValue
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            removeNonNumericValues = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts from Error, takes the frequency manager's state when a manager exists, and always
    ''' passes the result through combineCurrentStatus. This includes the Error case when there is
    ''' no manager.
    ''' </summary>
    Private Function getCurrentStatus() As CFrequencyManager.eStates

        Try
            getCurrentStatus = CFrequencyManager.eStates.Error

            If Link.FrequencyManager IsNot Nothing Then
                getCurrentStatus = Link.FrequencyManager.State
            End If

            getCurrentStatus = combineCurrentStatus(getCurrentStatus)

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            getCurrentStatus = CFrequencyManager.eStates.Error
        End Try
    End Function

    ''' <summary>
    ''' Sets visibility, enabled state, parents and texts of the channel page controls for the given
    ''' frequency manager state, and picks m_progressBarUnit: 10 in configuration and 1 in
    ''' installation for the aligned states, and 1 for NoDFS. States without a Case, such as Error,
    ''' leave the page unchanged.
    ''' </summary>
    Private Sub prepareCurrentView(ByVal p_state As CFrequencyManager.eStates)

        Try
            Dim avChannelsNumber As Integer = 0

            Select Case p_state
                Case CFrequencyManager.eStates.Aligned
                    ' When the user has changed the bandwidth during configuration, only the
                    ' auto-selection controls are hidden, and the channel list is not rebuilt
                    ' here.
                    If Link.LocalProductId.CBWSupported AndAlso cmbCBWValues.IsDirty AndAlso m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                        chkAutoChannelSelection.Visible = False
                        grpAutoMode.Visible = False
                    Else

                        avChannelsNumber = buildAvailableChannelsList()
                        cbxDFSChannels.Visible = True
                        udDFSSpecific.Visible = False

                        If Not Me.m_readOnlyMode Then
                            chkAutoChannelSelection.Enabled = True
                        End If

                        chkAutoChannelSelection.Visible = True
                        grpAutoMode.Visible = True

                        btnPreferedChannels.Visible = m_pProductID.OduSyncLossSupported

                        'not in UI proj
                        pbReselectChannel.Parent = grpAutoMode
                        ' The progress picture and the status label are moved into grpAutoMode, so
                        ' they are shown and hidden together with that group. The AlreadyAligned
                        ' case moves them back to pnlChannels because it hides the group.
                        lblLinkStatus.Parent = grpAutoMode

                        ' Auto selection needs at least two checked channels. For example, 1
                        ' leaves it off and 3 turns it on. In installation, every channel counts
                        ' because buildAvailableChannelsList checks them all.
                        If avChannelsNumber < 2 Then
                            chkAutoChannelSelection.Checked = False
                        Else
                            chkAutoChannelSelection.Checked = True
                        End If

                        ' The handler is called directly with Nothing arguments, so the controls
                        ' that depend on the checkbox follow the value just set.
                        Call chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                        lstAvailableChannels.Visible = True

                        If m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                            lblOperatingChannel.Text = OPERATING_TEXT
                            btnReselectChannel.Visible = True
                            m_progressBarUnit = 10
                        Else
                            lblOperatingChannel.Text = INSTALLATION_TEXT
                            btnReselectChannel.Visible = False
                            m_progressBarUnit = 1
                        End If
                    End If
                ' An already aligned link turns auto selection off and hides it, hides the channel
                ' list, and never offers a reselect.
                Case CFrequencyManager.eStates.AlreadyAligned

                    avChannelsNumber = buildAvailableChannelsList()
                    cbxDFSChannels.Visible = True
                    udDFSSpecific.Visible = False
                    chkAutoChannelSelection.Enabled = False
                    chkAutoChannelSelection.Checked = False
                    chkAutoChannelSelection.Visible = False
                    grpAutoMode.Visible = False
                    pbReselectChannel.Parent = pnlChannels
                    lblLinkStatus.Parent = pnlChannels
                    Call chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                    lstAvailableChannels.Visible = False

                    If m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                        btnReselectChannel.Visible = False
                        lblOperatingChannel.Text = OPERATING_TEXT
                        m_progressBarUnit = 10
                    Else
                        lblOperatingChannel.Text = INSTALLATION_TEXT
                        btnReselectChannel.Visible = False
                        m_progressBarUnit = 1
                    End If

                ' For NoDFS, auto selection is shown checked but locked. The DFS channel combo can
                ' be edited only during installation.
                Case CFrequencyManager.eStates.NoDFS
                    If IsFccDfsProduct Then

                        Call buildAvailableChannelsList()
                        cbxDFSChannels.Visible = True
                        udDFSSpecific.Visible = False
                        chkAutoChannelSelection.Enabled = False
                        chkAutoChannelSelection.Checked = True
                        chkAutoChannelSelection.Visible = True
                        grpAutoMode.Visible = True

                        btnPreferedChannels.Visible = m_pProductID.OduSyncLossSupported  'not visible when auto

                        'not in UI proj
                        pbReselectChannel.Parent = grpAutoMode
                        lblLinkStatus.Parent = grpAutoMode
                        Call chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)
                        lstAvailableChannels.Visible = True

                        If m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                            lblOperatingChannel.Text = OPERATING_TEXT
                            btnReselectChannel.Visible = True
                            cbxDFSChannels.Enabled = False
                        Else
                            lblOperatingChannel.Text = INSTALLATION_TEXT
                            btnReselectChannel.Visible = False
                            cbxDFSChannels.Enabled = True
                        End If

                        m_progressBarUnit = 1
                    Else
                        ' This mirrors the Aligned bandwidth check, but without testing
                        ' CBWSupported on the local product.
                        If cmbCBWValues.IsDirty AndAlso m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                            chkAutoChannelSelection.Visible = False
                            grpAutoMode.Visible = False
                            cbxDFSChannels.Enabled = False
                            udDFSSpecific.Enabled = False
                        Else
                            avChannelsNumber = buildAvailableChannelsList()

                            If avChannelsNumber < 2 Then
                                'avoid to have error window appearing all the times if not enabled or operate!!!!
                            End If

                            cbxDFSChannels.Visible = True
                            udDFSSpecific.Visible = False
                            chkAutoChannelSelection.Enabled = False
                            chkAutoChannelSelection.Checked = True
                            chkAutoChannelSelection.Visible = True
                            grpAutoMode.Visible = True

                            btnPreferedChannels.Visible = m_pProductID.OduSyncLossSupported  'not visible when auto
                            'not in UI proj
                            pbReselectChannel.Parent = grpAutoMode
                            lblLinkStatus.Parent = grpAutoMode
                            Call chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)
                            lstAvailableChannels.Visible = True

                            If m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                                lblOperatingChannel.Text = OPERATING_TEXT
                                btnReselectChannel.Visible = True
                                cbxDFSChannels.Enabled = False
                            Else
                                lblOperatingChannel.Text = INSTALLATION_TEXT
                                btnReselectChannel.Visible = False
                                cbxDFSChannels.Enabled = True
                            End If

                            m_progressBarUnit = 1
                        End If
                    End If
                ' On a modem mode mismatch, the user gets a message for the current operation, and
                ' then CloseMe(2) closes the wizard without confirmation.
                Case CFrequencyManager.eStates.ModemModeMismatch
                    If m_Operation = GlobalConsts.eOperation.OP_CONFIGURATION Then
                        lblOperatingChannel.Text = OPERATING_TEXT
                        MessageBox.Show(GlobalConsts.WmuxConfigMismatch, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        lblOperatingChannel.Text = INSTALLATION_TEXT
                        MessageBox.Show(GlobalConsts.WmuxInstallMismatch, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    CloseMe(2)

            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list view from the frequency manager and returns how many items are checked.
    ''' Returns 0 when there is no manager or on an exception, and in the no-manager case the old
    ''' list is left in place.
    ''' </summary>
    Private Function buildAvailableChannelsList() As Integer

        Try
            Dim registeredChannels As Integer = 0
            Dim channels As System.Collections.ArrayList
            Dim item As System.Windows.Forms.ListViewItem         'used to add items in list
            Dim numChannels, i As Integer

            If Link.FrequencyManager IsNot Nothing Then
                'Get available channel list
                If CentralFrequencySupported Then
                    channels = Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text))
                Else
                    channels = Link.FrequencyManager.getChannelsList()
                End If

                ' The list is cleared, and made editable again, only when it already holds items.
                If lstAvailableChannels.Items IsNot Nothing AndAlso lstAvailableChannels.Items.Count > 0 Then
                    lstAvailableChannels.Items.Clear()
                    lstAvailableChannels.IsReadOnly = False
                End If

                If Not channels Is Nothing Then
                    If channels.Count > 0 Then
                        numChannels = channels.Count

                        For i = 0 To numChannels - 1
                            ' Each entry must be a ListViewItem. Any other type throws here, which
                            ' ends the load with 0.
                            item = CType(channels.Item(i), System.Windows.Forms.ListViewItem)

                            If Not item Is Nothing Then
                                ' During installation, every channel is forced to checked before
                                ' counting, so the return value equals the number of channels
                                ' added.
                                If m_Operation = GlobalConsts.eOperation.OP_INSTALLATION Then
                                    item.Checked = True
                                End If
                                If item.Checked Then
                                    registeredChannels = registeredChannels + 1
                                End If
                                item = lstAvailableChannels.Items.Add(item)
                            End If
                        Next

                        lstAvailableChannels.RefreshList()
                    End If
                End If
            End If

            buildAvailableChannelsList = registeredChannels

        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Does nothing in read-only mode. Otherwise it either starts a reselection and resynchronizes
    ''' the local site, or, when the user declines, clears m_reSynchOccurred and restores the
    ''' previous channel status.
    ''' </summary>
    Private Sub reSynchChannel(ByVal p_showWarning As Boolean, ByVal p_updateChannelList As Boolean)

        Try
            Dim diagResult As System.Windows.Forms.DialogResult

            If Me.m_readOnlyMode Then
                'Nothing to do in readOnlyMode!
            Else

                If p_showWarning Then
                    If m_Operation = GlobalConsts.eOperation.OP_INSTALLATION Then
                        diagResult = MessageBox.Show(GlobalConsts.WmuxInstallResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else
                        diagResult = MessageBox.Show(GlobalConsts.WmuxConfigResynchWarning, m_msgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    End If
                Else
                    ' Without a warning, the call acts as if the user had answered Yes.
                    diagResult = System.Windows.Forms.DialogResult.Yes
                End If

                If diagResult = System.Windows.Forms.DialogResult.Yes Then
                    startReselectChannel()

                    ' Installation always pushes the DFS channel set, and configuration does so
                    ' only when p_updateChannelList is True.
                    If p_updateChannelList OrElse m_Operation = GlobalConsts.eOperation.OP_INSTALLATION Then
                        setDFSChannels()
                    End If

                    If m_Operation = GlobalConsts.eOperation.OP_INSTALLATION Then
                        Call SetParams()
                    End If

                    ' Both flags are set before Resynchronize is called and the reselect timer
                    ' starts.
                    m_ACSReSynchOn = True
                    m_reSynchOccurred = True
                    Link.LocalSiteReflector.Resynchronize()
                    runReselectTimer()
                Else
                    m_reSynchOccurred = False   'do not update freq into db
                    restoreChannelStatus()
                End If
            End If

        Catch ex As Exception
            ' On an exception, the cursor is set back to the default before the error is logged.
            Windows.Forms.Cursor.Current = Cursors.Default
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Forwards every selection change to cbxDFSChannelsIndexChanged with True and logs any
    ''' exception it throws.
    ''' </summary>
    Private Sub cbxDFSChannels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            cbxDFSChannelsIndexChanged(True)
        Catch ex As Exception
            Call ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

End Class
