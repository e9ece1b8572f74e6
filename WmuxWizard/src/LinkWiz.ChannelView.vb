' Handles the channel and sizing side of the link wizard form: it sizes the collapsible pane and
' the form around it, validates the channel spinner, reacts to wizard page changes, sets up the
' form on load and lays out the DFS channel page by frequency manager state. Load prepares fonts,
' pane height and pages, and then calls StartRetrieveData. getCurrentStatus reads the frequency
' manager state, and prepareCurrentView lays out the page for it. That layout calls
' buildAvailableChannelsList, whose count of checked channels decides whether automatic channel
' selection starts checked. Shared fields tie these handlers together: Loaded gates dirty marking,
' m_Operation selects Configure or Initialize behaviour, and m_userSelectedChannel and
' m_progressBarUnit carry values between calls.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalEnums
Imports WmuxCommonCS.ErrorLogger
Imports WmuxBusinessLogic
Imports System.Collections


Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    ' The following values define central frequency channels allowed settings
    'Due to TTC problem we use Tahoma font in RadioView and HiStream

    Private f As String

    ''' <summary>
    ''' Rebuilds the pane height from its caption plus each visible child view, then grows the form
    ''' so the whole pane fits below the wizard control; for example a caption of 20, RadioView of
    ''' 100 and TDMViewARA of 80 give a pane height of 200.
    ''' </summary>
    Private Sub XPander1_XPanderExpanded(ByVal x As XPanderControl.XPander)
        Try
            ' Starting again from the caption height each time keeps repeated expansions from
            ' piling heights on top of the previous value.
            XPander1.Height = XPander1.CaptionHeight

            If RadioView.Visible Then
                XPander1.Height += RadioView.Height
            End If

            If TDMViewARA.Visible Then
                XPander1.Height += TDMViewARA.Height                                                   ' Show whole pane if section is visible
                ' The link-quality view sits directly below RadioView inside the panel padding, or at the padding top when RadioView is hidden.
                TDMViewARA.Top = XPander1.DockPadding.Top + If(RadioView.Visible, RadioView.Height, 0)
            End If

            ' Form height is the bottom edge of the wizard control plus the pane height plus the
            ' non-client border (Height minus ClientSize.Height); with the wizard at Top 0, Height
            ' 400, a pane of 200 and a border of 30, the form becomes 630.
            Me.Height = WizardControl.Top + WizardControl.Height + XPander1.Height + (Me.Height - Me.ClientSize.Height)
        Catch ex As Exception
            ' Errors are logged and swallowed, so the form simply keeps whatever size it had
            ' reached.
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same height formula as the expand handler, but counts only the caption strip, so
    ''' the collapsed pane shows just its header.
    ''' </summary>
    Private Sub XPander1_XPanderCollapsed(ByVal x As XPanderControl.XPander)
        Try
            Me.Height = WizardControl.Top + WizardControl.Height + XPander1.CaptionHeight + (Me.Height - Me.ClientSize.Height)
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On a failed range check against Low, High and Increment, this shows the bad value in the
    ''' error provider and reverts the text to the last accepted value kept in Tag. It also clears
    ''' the dirty flags on both the spinner and cbxChannel. On success, the current Value becomes
    ''' the new last accepted value.
    ''' </summary>
    Private Sub udSpecific_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            Dim possibleValues As String = String.Empty

            If (Not (CheckChannelRange(udSpecific.Text, possibleValues, Low, High, Increment))) Then
                epWizard.SetError(udSpecific, LinkWzdMsg_BadValue & " " & udSpecific.Text)
                ' Reverting depends on Tag having been filled by an earlier valid pass or by the
                ' ValueChanged handler.
                udSpecific.Text = udSpecific.Tag
                udSpecific.IsDirty = False
                cbxChannel.IsDirty = False
            Else
                udSpecific.Tag = udSpecific.Value
                epWizard.SetError(udSpecific, "")
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks cbxChannel dirty before checking the value, so the flag is raised even when the new
    ''' value is then rejected. Unlike Validating, a rejected value here clears the error text
    ''' rather than showing it.
    ''' </summary>
    Private Sub udSpecific_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            cbxChannel.IsDirty = True
            Dim possibleValues As String = String.Empty

            If (Not (CheckChannelRange(udSpecific.Text, possibleValues, Low, High, Increment))) Then
                epWizard.SetError(udSpecific, "")
                ' When no value has been accepted yet, Tag is seeded with the current Value
                ' instead of reverting, so later reverts always have a target.
                If udSpecific.Tag IsNot Nothing Then
                    udSpecific.Text = udSpecific.Tag
                Else
                    udSpecific.Tag = udSpecific.Value
                End If
            Else
                udSpecific.Tag = udSpecific.Value
                epWizard.SetError(udSpecific, "")
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "WizardControl Events"
    ''' <summary>
    ''' Setting Loaded here is what lets the line-code radio handlers tell user changes apart from
    ''' those made before any page was shown; each page then moves focus to its first useful
    ''' control.
    ''' </summary>
    Friend Sub WizardControl_AfterPageDisplayed(ByVal sender As Object, ByVal e As WizardControl.WizardPageEventArgs)
        Try
            Loaded = True

            Select Case e.Page.Name
                Case wpSystem.Name
                    txtSSID.Focus()
                Case wpDFSChannels.Name
                    If cbxDFSChannels.Enabled Then
                        cbxDFSChannels.Focus()
                    Else
                        cmbCBWValues.Focus()
                    End If

                    ' The mode is 0 only when the form is editable and the local product is not
                    ' FCC-restricted; any other case switches the DFS page into its read-only
                    ' layout.
                    Dim specificLinkQualityMode As Integer = If(Not m_readOnlyMode AndAlso Not Link.LocalProductId.IsFCCRestrictedUser(), 0, 1)
                    If specificLinkQualityMode <> 0 Then
                        DfsChannelsReadOnlyMode()
                    End If
                Case wpTDMParameters.Name
                    lstTTC.Focus()
                Case wpARAServices.Name
                    cbxARAServices.Focus()
            End Select

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Before Loaded is set, the dirty flag is left exactly as it was, so setup-time changes to
    ''' this radio do not count as user edits.
    ''' </summary>
    Private Sub rbtLineCode1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Loaded Then
            rbtLineCode1.IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the first line-code radio, this one actively clears its dirty flag while not Loaded,
    ''' so a programmatic check change during setup leaves it clean.
    ''' </summary>
    Private Sub rbtLineCode3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Loaded Then
            rbtLineCode3.IsDirty = True
        Else
            rbtLineCode3.IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Load method of the form.
    ''' </summary>
    ''' <param name="sender">Form's identifier</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub LinkWiz_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Both RadioView and WizardControl must exist, or the form closes at once. The order is
        ' fonts, pane sizing, bar conditions, ARA quality for both communities, then the service
        ' and channel pages. StartRetrieveData runs last, so every control it may touch is already
        ' prepared.
        Try
            If RadioView IsNot Nothing AndAlso WizardControl IsNot Nothing Then

                'Choose the font size for TTC in NW and RW depending on the screen font size.
                If IsScreenFontSmall() Then
                    RadioView.LittleFont = New System.Drawing.Font(TTC_FONT_NAME, 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Else
                    RadioView.LittleFont = New System.Drawing.Font(TTC_FONT_NAME, 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                End If

                If XPander1 IsNot Nothing Then
                    XPander1.Height = XPander1.CaptionHeight + RadioView.Height 'set height depending on RadioView being visible or not
                    ' Same form-height formula as the expand handler, applied once so the initial
                    ' form matches the starting pane height.
                    Me.Height = WizardControl.Top + WizardControl.Height + XPander1.Height + (Me.Height - Me.ClientSize.Height)
                End If

                BarConditions(False, False)

                If ARASupported Then 'ARA Supported?
                    ' Quality is refreshed separately for the managed and the protection
                    ' community, so both views start from current values.
                    TDMQualityUpdated(eCommunityType.ctManagedCommunity)
                    TDMQualityUpdated(eCommunityType.ctProtectionCommunity)
                End If

                If TDMJBSupported Then
                    initServicePageControls()
                End If

                ' The channel page is set up only when both ends of the link support CBW and the
                ' wizard is configuring; Initialize runs skip it.
                Dim channelSupportCondition As Integer = If(Link.LocalProductId.CBWSupported AndAlso Link.RemoteProductId.CBWSupported _
                    AndAlso m_Operation = eOperation.Configure, 1, 0)
                If channelSupportCondition <> 0 Then
                    initChannelPageControls()
                End If

                StartRetrieveData()
            Else
                Me.Close()
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            ' Any failure during load is logged and then closes the form, rather than leaving a
            ' partly built wizard open.
            Me.Close()
        End Try
    End Sub

    'Reposition control when resized.
    ''' <summary>
    ''' Resize method of the form.
    ''' </summary>
    ''' <param name="sender">Form's identifier</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub LinkWiz_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Keeps the pane anchored directly under the wizard control after every resize.
            XPander1.Top = WizardControl.Top + WizardControl.Height

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moves non-empty numeric entries to the front in their original order, then trims the array
    ''' by the number dropped. For example, {"5","","x","7"} keeps 2 entries, drops 2, and the upper
    ''' bound becomes 3-2=1, giving {"5","7"}. If every entry is dropped, the upper bound becomes
    ''' -1, which yields an empty array. Nothing or a zero-length input returns Nothing.
    ''' </summary>
    Private Function removeNonNumericValues(ByVal p_frequencies() As String) As String()
        Dim i, arraySize, index As Integer
        Dim currentValue As String
        Dim numericValues() As String = Nothing
        Try
            i = 0

            If Not p_frequencies Is Nothing Then
                If p_frequencies.Length > 0 Then
                    ReDim numericValues(p_frequencies.GetUpperBound(0))
                    For index = 0 To p_frequencies.GetUpperBound(0)
                        currentValue = CStr(p_frequencies.GetValue(index))
                        If currentValue IsNot Nothing AndAlso Not currentValue.Equals("") Then
                            If IsNumeric(currentValue) Then
                                numericValues.SetValue(currentValue, i)
                                i = i + 1
                            End If
                        End If
                    Next

                    ' arraySize counts the entries that were skipped, not the size of the result.
                    arraySize = p_frequencies.Length - i

                    If arraySize > 0 Then ReDim Preserve numericValues(numericValues.GetUpperBound(0) - arraySize)
                End If
            End If

            Return numericValues

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            ' On failure the caller gets Nothing, so it must handle a missing array.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Gets the current status of the Link.
    ''' </summary>
    ''' <returns> The WmuxBusinessLogic.CFrequencyManager.eStates value of the Link.FrequencyManager object indicated. </returns>
    Private Function getCurrentStatus() As CFrequencyManager.eStates
        ' With no frequency manager the raw state is Unknown, but it still goes through
        ' combineCurrentStatus. Only an exception forces the result back to Unknown.
        Try
            Dim retState As CFrequencyManager.eStates = CFrequencyManager.eStates.Unknown

            If Link.FrequencyManager IsNot Nothing Then

                retState = Link.FrequencyManager.State
            End If

            retState = combineCurrentStatus(retState)

            Return retState
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return CFrequencyManager.eStates.Unknown
        End Try
    End Function

    ''' <summary>
    ''' Method to prepare UI appropriately depending on the frequency manager state.
    ''' </summary>
    ''' <param name="p_state">Indicates the frequency manager state</param>
    ''' <remarks></remarks>
    Private Sub prepareCurrentView(ByVal p_state As CFrequencyManager.eStates)
        ' Only Down, Assigned, Pending and Failed change the layout; any other state leaves the
        ' page as it was. Exceptions here are swallowed without logging.
        Dim numberOfChannels As Integer = 0
        Try
            Select Case p_state
                Case CFrequencyManager.eStates.Down
                    ' When the bandwidth combo has been edited while configuring a CBW-capable
                    ' local product, auto selection is hidden and the channel controls are
                    ' disabled instead of rebuilding the list.
                    If (Link.LocalProductId.CBWSupported() AndAlso cmbCBWValues.IsDirty AndAlso m_Operation = eOperation.Configure) Then
                        chkAutoChannelSelection.Visible = False
                        grpAutoMode.Visible = False
                        cbxDFSChannels.Enabled = False
                        udDFSSpecific.Enabled = False
                    Else
                        numberOfChannels = buildAvailableChannelsList()

                        cbxDFSChannels.Visible = True
                        udDFSSpecific.Visible = False

                        chkAutoChannelSelection.Enabled = True
                        chkAutoChannelSelection.Visible = True
                        grpAutoMode.Visible = True

                        pbReselectChannel.Parent = Me.grpAutoMode
                        lblLinkStatus.Parent = Me.grpAutoMode

                        ' The count returned is checked channels, not listed ones, so auto
                        ' selection starts checked only when at least two are checked; for
                        ' example, one checked channel leaves it unchecked.
                        If numberOfChannels < 2 Then
                            chkAutoChannelSelection.Checked = False
                        Else
                            chkAutoChannelSelection.Checked = True
                        End If

                        ' Called directly so the layout that depends on the checkbox updates even
                        ' when Checked already held this value, because then no change event
                        ' fires.
                        chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                        lstAvailableChannels.Visible = True

                        ' Configure shows the reselect button and uses a progress unit of 10;
                        ' Initialize hides the button and uses 1.
                        If m_Operation = eOperation.Configure Then '8.4.1 - ACS default radio button selection
                            Me.lblOperatingChannel.Text = OPERATING_TEXT
                            Me.btnReselectChannel.Visible = True
                            m_progressBarUnit = 10
                        Else
                            Me.lblOperatingChannel.Text = INSTALLATION_TEXT
                            Me.btnReselectChannel.Visible = False
                            m_progressBarUnit = 1
                        End If
                    End If
                ' An assigned channel hides auto selection and the channel list, moves the
                ' progress bar and status label onto pnlChannels, and hides reselect in both
                ' operations.
                Case CFrequencyManager.eStates.Assigned
                    numberOfChannels = buildAvailableChannelsList()

                    cbxDFSChannels.Visible = True
                    udDFSSpecific.Visible = False

                    chkAutoChannelSelection.Enabled = False
                    chkAutoChannelSelection.Checked = False
                    chkAutoChannelSelection.Visible = False
                    grpAutoMode.Visible = False

                    pbReselectChannel.Parent = Me.pnlChannels
                    lblLinkStatus.Parent = Me.pnlChannels

                    chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                    lstAvailableChannels.Visible = False

                    If m_Operation = eOperation.Configure Then '8.4.1 - ACS default radio button selection
                        Me.btnReselectChannel.Visible = False
                        Me.lblOperatingChannel.Text = OPERATING_TEXT
                        m_progressBarUnit = 10
                    Else
                        Me.lblOperatingChannel.Text = INSTALLATION_TEXT
                        Me.btnReselectChannel.Visible = False
                        m_progressBarUnit = 1
                    End If

                Case CFrequencyManager.eStates.Pending
                    ' For FCC DFS products the list is always rebuilt, with no check for a changed
                    ' bandwidth. Auto selection is shown checked but locked, and the DFS combo is
                    ' disabled while configuring and enabled during installation.
                    If IsFccDfsProduct Then
                        buildAvailableChannelsList()

                        cbxDFSChannels.Visible = True
                        udDFSSpecific.Visible = False

                        chkAutoChannelSelection.Enabled = False

                        chkAutoChannelSelection.Checked = True

                        chkAutoChannelSelection.Visible = True
                        grpAutoMode.Visible = True

                        pbReselectChannel.Parent = Me.grpAutoMode
                        lblLinkStatus.Parent = Me.grpAutoMode

                        chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                        lstAvailableChannels.Visible = True

                        If m_Operation = eOperation.Configure Then '8.4.1 - ACS default radio button selection
                            Me.lblOperatingChannel.Text = OPERATING_TEXT
                            Me.btnReselectChannel.Visible = True
                            Me.cbxDFSChannels.Enabled = False
                        Else
                            Me.lblOperatingChannel.Text = INSTALLATION_TEXT
                            Me.btnReselectChannel.Visible = False
                            Me.cbxDFSChannels.Enabled = True
                        End If

                        ' Pending always uses a progress unit of 1, whatever the operation.
                        m_progressBarUnit = 1

                    Else
                        ' Non-FCC products repeat the Down state's check for an edited bandwidth
                        ' before laying out the same pending view as the FCC branch.
                        If (Link.LocalProductId.CBWSupported() AndAlso cmbCBWValues.IsDirty AndAlso m_Operation = eOperation.Configure) Then
                            chkAutoChannelSelection.Visible = False
                            grpAutoMode.Visible = False
                            cbxDFSChannels.Enabled = False
                            udDFSSpecific.Enabled = False
                        Else
                            numberOfChannels = buildAvailableChannelsList()

                            cbxDFSChannels.Visible = True
                            udDFSSpecific.Visible = False

                            chkAutoChannelSelection.Enabled = False

                            chkAutoChannelSelection.Checked = True

                            chkAutoChannelSelection.Visible = True
                            grpAutoMode.Visible = True

                            pbReselectChannel.Parent = Me.grpAutoMode
                            lblLinkStatus.Parent = Me.grpAutoMode

                            chkAutoChannelSelection_CheckedChanged(Nothing, Nothing)

                            lstAvailableChannels.Visible = True

                            If m_Operation = eOperation.Configure Then '8.4.1 - ACS default radio button selection
                                Me.lblOperatingChannel.Text = OPERATING_TEXT
                                Me.btnReselectChannel.Visible = True
                                Me.cbxDFSChannels.Enabled = False
                            Else
                                Me.lblOperatingChannel.Text = INSTALLATION_TEXT
                                Me.btnReselectChannel.Visible = False
                                Me.cbxDFSChannels.Enabled = True
                            End If

                            m_progressBarUnit = 1
                        End If
                    End If


                ' A failed state warns with the configuration or installation mismatch text, then
                ' closes the wizard with LinkSyncError.Failed.
                Case CFrequencyManager.eStates.Failed
                    If m_Operation = eOperation.Configure Then
                        Me.lblOperatingChannel.Text = OPERATING_TEXT
                        MessageBox.Show(WmuxConfigMismatch, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        Me.lblOperatingChannel.Text = INSTALLATION_TEXT
                        MessageBox.Show(WmuxInstallMismatch, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    CloseMe(LinkSyncError.Failed)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the list for the selected bandwidth index when central frequency is supported, and
    ''' the full list otherwise, then fills lstAvailableChannels. In Initialize every item is forced
    ''' to checked. Returns the number of checked items, or 0 when there is no frequency manager or
    ''' an error occurs.
    ''' </summary>
    Private Function buildAvailableChannelsList() As Integer
        Dim availChannels As ArrayList
        Dim currentItem As ListViewItem
        Dim count As Integer = 0
        Dim i As Integer = 0

        Try
            If Link.FrequencyManager IsNot Nothing Then
                If CentralFrequencySupported Then
                    availChannels = Link.FrequencyManager.GetChannelsList(GetCBWIndex(cmbCBWValues.Text))
                Else
                    availChannels = Link.FrequencyManager.getChannelsList()
                End If

                ' The list is cleared and made editable only when it already holds items; an empty
                ' list keeps its current read-only setting.
                If Me.lstAvailableChannels.Items IsNot Nothing AndAlso Me.lstAvailableChannels.Items.Count > 0 Then
                    Me.lstAvailableChannels.Items.Clear()
                    lstAvailableChannels.IsReadOnly = False
                End If

                If availChannels IsNot Nothing Then
                    If availChannels.Count > 0 Then

                        For i = 0 To availChannels.Count - 1
                            ' Every entry must be a ListViewItem; any other type makes the cast
                            ' throw, which is logged and gives a count of 0.
                            currentItem = CType(availChannels(i), ListViewItem)
                            If Not currentItem Is Nothing Then
                                If m_Operation = eOperation.Initialize Then '8.4.1 - ACS default radio button selection
                                    currentItem.Checked = True
                                End If

                                If currentItem.Checked Then
                                    count = count + 1
                                End If

                                Me.lstAvailableChannels.Items.Add(currentItem)
                            End If
                        Next

                        ' Refreshed once after all additions rather than per item.
                        lstAvailableChannels.RefreshList()
                    End If
                End If
            End If

            Return count
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Re-synchs the link and restarts reselect channel procedure in async mode.
    ''' </summary>
    ''' <param name="p_showWarning"> Shows a warning before resynch if set. </param>
    ''' <remarks></remarks>
    Private Sub reSynchChannel(ByVal p_showWarning As Boolean, ByVal p_updateChannelList As Boolean)
        ' Does nothing in read-only mode. When a warning is requested, a No answer clears
        ' m_reSynchOccurred and restores the channel status. A Yes answer, or no warning, starts
        ' reselection and may refresh the DFS channels and parameters. It then sets both resync
        ' flags, asks the local site to resynchronize and starts the reselect timer.
        Dim result As DialogResult

        Try
            If m_readOnlyMode Then Return

            If p_showWarning Then
                If m_Operation = eOperation.Initialize Then
                    result = MessageBox.Show(WmuxInstallResynchWarning, m_msgTitle, _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Else
                    result = MessageBox.Show(WmuxConfigResynchWarning, m_msgTitle, _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                End If
            Else
                result = DialogResult.Yes
            End If

            If result = DialogResult.Yes Then
                startReselectChannel()

                ' DFS channels are rebuilt when the caller asks for it and always during
                ' installation.
                If p_updateChannelList OrElse m_Operation = eOperation.Initialize Then
                    setDFSChannels()
                End If

                If m_Operation = eOperation.Initialize Then
                    SetParams()
                End If
                m_ACSReSynchOn = True
                m_reSynchOccurred = True
                Link.LocalSiteReflector.Resynchronize()
                runReselectTimer()
            Else
                m_reSynchOccurred = False
                restoreChannelStatus()
            End If

        Catch ex As Exception
            ' Resets the cursor so a failure partway through does not leave a busy cursor on
            ' screen.
            Windows.Forms.Cursor.Current = Cursors.Default
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Passes True so a switch to a specific entry also focuses the spinner and marks it dirty.
    ''' </summary>
    Private Sub cbxDFSChannels_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            cbxDFSChannelsIndexChanged(True)
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Handles changes in channel's textbox value.
    ''' </summary>
    ''' <param name="isDFSComboChanged">Parameter to check whether the combo box is changed or not</param>
    Private Sub cbxDFSChannelsIndexChanged(isDFSComboChanged As Boolean)
        ' Non-numeric combo text selects the specific-frequency entry and shows the spinner;
        ' numeric text clears m_userSelectedChannel. If Text is Nothing, the spinner stays hidden.
        Try
            Dim showSpecific As Boolean
            Dim currentVarValue As Double

            If cbxDFSChannels.Text IsNot Nothing Then
                If Not IsNumeric(cbxDFSChannels.Text) Then
                    showSpecific = True
                Else
                    Me.m_userSelectedChannel = 0
                End If
            End If

            Me.udDFSSpecific.Visible = showSpecific

            If showSpecific Then
                cbxDFSChannels.IsDirty = False

                If isDFSComboChanged Then
                    udDFSSpecific.Focus()
                    udDFSSpecific.IsDirty = True
                End If

                ' Combo values above 1000 are scaled down by 1000; for example, 5785000 becomes
                ' 5785.
                currentVarValue = Convert.ToDouble(cbxDFSChannels.get_VarValue())

                If currentVarValue > 1000 Then
                    currentVarValue = currentVarValue / 1000
                End If

                ' Out-of-range values are clamped to the spinner's limits and marked dirty. Within
                ' range, a remembered user channel takes precedence over the combo value.
                If currentVarValue > Convert.ToDouble(udDFSSpecific.Maximum) Then
                    udDFSSpecific.Value = udDFSSpecific.Maximum
                    udDFSSpecific.IsDirty = True
                ElseIf currentVarValue < Convert.ToDouble(udDFSSpecific.Minimum) Then
                    udDFSSpecific.Value = udDFSSpecific.Minimum
                    udDFSSpecific.IsDirty = True
                Else
                    If m_userSelectedChannel <> 0 Then
                        udDFSSpecific.Value = CDec(m_userSelectedChannel)
                    Else
                        udDFSSpecific.Value = CDec(currentVarValue)
                    End If
                End If

                ' Runs only after the spinner holds its final value, so reselection works from the
                ' clamped or remembered channel.
                handleSpecificFreqReselection()
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

End Class
