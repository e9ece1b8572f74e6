' Written for the build: frmCnfgMilRT's event layer and the members its files call, which no file
' of the form held.
' Each member is modelled on the same-named member of frmCnfgMilRT2000 (the fullest of the three
' near-copies), adapted to this form's controls; the handlers join the events that no handler
' joined, and Init calls addHandlers() so the link's events reach the form.
Option Compare Text

Imports System.ComponentModel
Imports Caliburn.Micro
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.ErrorLogger
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxDALIntefaces
Imports BraveRo
Imports BraveRo.UIMethods
Imports BraveRo.AlertsManager
Imports WmuxSnmpMng
Imports WmuxMVCInterfaces
Imports UICommonAlerts = BraveRo.AlertsManager

Partial Public Class frmCnfgMilRT

    ''' <summary>The tree node the mouse was last over (tvwNavigation_MouseMove's tooltip).</summary>
    Private m_lastHoveredNode As TreeNode

    ''' <summary>
    ''' frmCnfgMilRT_Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Friend Sub frmCnfgMilRT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Init runs from the Load event, so every data request, handler registration and monitor
        ' start it performs happens once the form is being shown. Init itself catches and logs its
        ' own failures, so a failed step does not stop the form from opening.
        Init()
    End Sub

    ''' <summary>
    ''' The close asks about unapplied changes unless DialogResult is Ignore. HandleFailedData and
    ''' SetInstallationAndSpecialConfiguration set Ignore before they call Close, so those closes
    ''' pass without the question.
    ''' </summary>
    Private Sub frmCnfgMilRT_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            'In case the form is closed by an ALT-F4 event
            If Me.DialogResult <> Windows.Forms.DialogResult.Ignore AndAlso _
               Me.IsDirty Then
                ' Answering No cancels the close and keeps the edits on screen. Answering Yes lets
                ' the close go on, and the edits are dropped without being written.
                If MessageBox.Show(frmCnfgMilRTMsg_ChangesNotApplied, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                    e.Cancel = True
                Else
                    'We hide the current form based on the user choice.
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
            ' A failure while asking is only logged. The close then goes ahead unless e.Cancel was
            ' already set.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the community dialog for this form's community, with the location text as the site
    ''' name. The dialog is modal and is disposed as soon as it returns.
    ''' </summary>
    Private Sub btnChangeCommunity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeCommunity.Click
        Try
            Dim site As String = ""
            site = txtSysLocation.Text
            ' An empty location and Nothing both end up as an empty string, so frmCommunity is
            ' never handed Nothing.
            If site Is Nothing OrElse site.Equals("") Then
                site = ""
            End If

            ' The two False flags and the empty last argument are passed as they stand. The dialog
            ' gets only the site name from this form.
            Dim frm As New frmCommunity(m_community, False, False, site, "")
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' While the clock dialog is open it is held in m_ClockFrm, so lblDateTime_TextChanged and
    ''' m_ClockFrmUpdateTime can feed it the unit's live time. Date.Parse reads the label with the
    ''' current culture. Text that is not a date throws, and the catch below logs it and cleans up.
    ''' </summary>
    Private Sub btnTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeDateTimeClock.Click
        Try
            m_ClockFrm = New frmClock(txtSysLocation.Text, Date.Parse(lblDateTime.Text))
            ' The UpdateTime handler is attached only while the dialog is open. It lets the dialog
            ' pull the latest unit time through m_ClockFrmUpdateTime.
            AddHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
            Dim eRes As DialogResult = m_ClockFrm.ShowDialog(Me)
            ' The handler is detached before the result is handled. No time update can then reach
            ' a dialog that has already closed.
            RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
            If eRes = Windows.Forms.DialogResult.OK Then
                ' On OK the chosen time is written straight to the device, outside the Apply path.
                ' One variable is built from the label's variable name, a pipe and its index. The
                ' date goes in HexBytes as octets, sent under this form's community with no query
                ' stage.
                Dim oSNMPComm As SSNMPCommunication = New SSNMPCommunication
                oSNMPComm.Variables = New List(Of String)
                oSNMPComm.Variables.Add(Me.lblDateTime.get_VarName() & "|" & CInt(lblDateTime.get_VarIndex()))
                oSNMPComm.HexBytes = Global.WmuxCommonCS.GlobalMethods.ConvertDateToOctet(Convert.ToDateTime(m_ClockFrm.DT))
                oSNMPComm.CommunityType = m_community
                oSNMPComm.QueryStage = GlobalConsts.eQueryStages.None
                ' SetData's result is not checked. The label's next real-time-clock answer shows
                ' whether the unit took the new time.
                Link.BLCLAdapter.SetData(oSNMPComm)
            End If
            ' Disposing the dialog and clearing the field stops lblDateTime_TextChanged from
            ' writing into a disposed dialog.
            m_ClockFrm.Dispose()
            m_ClockFrm = Nothing

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' The catch repeats the detach and disposal. A parse or send failure then leaves
            ' neither the handler attached nor the field pointing at a dead dialog.
            If m_ClockFrm IsNot Nothing Then
                RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
                m_ClockFrm.Dispose()
                m_ClockFrm = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The Boolean result of changeLinkPassword is not used here. The click only opens the dialog.
    ''' </summary>
    Private Sub btnChangeLinkPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeLinkPassword.Click
        Try
            changeLinkPassword()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the link password dialog and returns whether it changed the password; any exception
    ''' gives False. While it is open the dialog lives in m_frmLinkPassword. That is how
    ''' applyLinkDisconnection, applyLinkReconnection and applyDeviceUnreachable find it when the
    ''' link state changes under it.
    ''' </summary>
    Private Function changeLinkPassword() As Boolean

        Dim success As Boolean

        Try

            ' adminCapable is left False on this form, so the dialog is opened without admin
            ' capability.
            Dim adminCapable As Boolean = False
            Dim site As String = ""
            Dim encryptedMacAddress As String = ""

            site = txtSysLocation.Text
            If (site Is Nothing) Then
                site = ""
            End If
            ' When m_encryptedMACAddress has not been set, an empty string is passed.
            ' setEncryptedMACAddress is the only code here that fills the field.
            If (m_encryptedMACAddress IsNot Nothing) Then
                encryptedMacAddress = m_encryptedMACAddress
            Else
                encryptedMacAddress = ""
            End If

            ' The dialog talks to the unit itself through Link.BLCLAdapter under this form's
            ' community. This form only reads the outcome.
            Me.m_frmLinkPassword = New WmuxWizard.frmLinkPassword(Link.BLCLAdapter, m_community, site, adminCapable, encryptedMacAddress)

            m_frmLinkPassword.ShowDialog()

            ' ChangedSuccessfully is read before Dispose, and the field is then cleared. The link
            ' state handlers find no dialog once this one is gone.
            success = m_frmLinkPassword.ChangedSuccessfully()

            m_frmLinkPassword.Dispose()
            m_frmLinkPassword = Nothing

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            success = False
        End Try

        Return success

    End Function

    Private Sub btnClearNTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearNTP.Click
        txtDTNTP.Text = "0.0.0.0"
    End Sub

    ''' <summary>
    ''' Edit and Remove share this handler and branch on the button's Name, so the Select depends on
    ''' the designer names staying as they are. Both branches need a selected row and warn when
    ''' there is none.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click, btnRemove.Click
        Try
            Dim lviCurrent As ListViewItemSNMP
            Select Case CType(sender, Button).Name
                Case "btnEdit"
                    ' SelectedItems.Count is an Integer used as a condition: any nonzero count is
                    ' True, zero is False.
                    If lvwListeners.SelectedItems.Count Then
                        ' frmHostIP works on the reflection object's trap host list at the
                        ' selected row's index, under this form's community. m_productID is cast
                        ' to CProductID2000 to tell the dialog whether SNMPv3 fields apply.
                        frmHostIpInstance = New frmHostIP(m_ODUReflectionObjRef.IPParamsObj.TrapHosts, lvwListeners.SelectedItems(0).Index, m_community, CType(m_productID, WmuxBusinessLogic.CProductID2000).SnmpV3Supported)
                        With frmHostIpInstance
                            ' The dialog opens 20 pixels in from the form's left edge and level
                            ' with the top of the listener list. It covers the list rather than
                            ' the centre of the screen.
                            .Left = Me.Left + 20
                            .Top = Me.Top + Me.lvwListeners.Top
                            ' While it is modal, the dialog raises UpdateData, and
                            ' frmHostIpInstance_UpdateData copies the new destination and port
                            ' into the selected row.
                            .ShowDialog(Me)
                            .Dispose()
                        End With
                        'it is necessary to set the value (initial value of the component in this case) after the dialog is closed.
                        lvwListeners_SelectedIndexChanged(lvwListeners, Nothing)
                    Else
                        System.Windows.Forms.MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ItemNotSelected, GlobalResource.genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "btnRemove"
                    If Me.lvwListeners.SelectedItems.Count Then
                        lviCurrent = lvwListeners.SelectedItems(0)
                        ' Clearing needs confirmation. On No nothing changes, but the Remove
                        ' button state is still re-evaluated below.
                        If MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ClearEntry, GlobalResource.genTrapDestination, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                            'clear data
                            lviCurrent.SubItems(0).Text = "0.0.0.0"
                            lviCurrent.SubItems(1).Text = "162"
                            ' The row text is reset first and the stored trap host entry at the
                            ' same index is then cleared. The list and the host list stay in step
                            ' by index.
                            frmHostIP.ClearHostsParams(m_ODUReflectionObjRef.IPParamsObj.TrapHosts, CType(m_productID, WmuxBusinessLogic.CProductID2000).SnmpV3Supported, lvwListeners.SelectedItems(0).Index, m_community)
                        End If
                        ' Remove's enabled state is recomputed whether or not the user confirmed,
                        ' because the row may now be the empty pair.
                        lvwListeners_SelectedIndexChanged(lvwListeners, Nothing)
                    Else
                        System.Windows.Forms.MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ItemNotSelected, GlobalResource.genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Raised when the unit's channel value is not among the combo's items. Only the combo's last
    ''' item is examined. When it is numeric, the combo text is cleared and the up-down stays
    ''' hidden. Otherwise that last item is selected and the unit's value goes into udSpecific.
    ''' </summary>
    Private Sub cbxChannel_NotFounded(ByVal value As String) Handles cbxChannel.NotFounded
        Try
            'In case the item does not exist, we assume a specific channel
            Dim txtValue As String = String.Empty
            Dim m_SelIdx As Integer = -1
            With cbxChannel
                If .Items.Count > 0 Then
                    txtValue = CStr(.Items(cbxChannel.Items.Count - 1))
                    If GlobalMethods.IsNumeric(txtValue) Then
                        .Text = String.Empty
                    Else
                        .Text = txtValue
                        m_SelIdx = cbxChannel.FindStringExact(txtValue)
                        .SelectedIndex = m_SelIdx
                    End If
                Else
                    .Text = String.Empty
                End If
            End With

            ' Re-basing the combo's initial value makes the fallback text count as unchanged. The
            ' unit's own setting then does not enable Apply.
            cbxChannel.updateInitialValue(cbxChannel.Text)

            With udSpecific
                ' Visibility follows the final combo text, so the up-down is shown only when its
                ' value is set below.
                .Visible = (cbxChannel.Text <> String.Empty)
                If cbxChannel.Text <> String.Empty Then
                    Dim dblValue As Double = Convert.ToDouble(value)
                    If dblValue > 1000D Then
                        dblValue = dblValue / 1000D
                    End If
                    If (dblValue > CDbl(.Maximum)) Then
                        .Value = .Maximum
                    ElseIf dblValue < CDbl(.Minimum) Then
                        .Value = .Minimum
                    Else
                        .Value = CDec(dblValue)
                    End If
                    ' Tag and the initial value both take the clamped value, so loading the unit's
                    ' frequency does not mark the up-down dirty.
                    .Tag = .Value
                    udSpecific.UpdateInitialValue(udSpecific.Value)
                End If
                ' handleSpecificFreqReselection runs whether or not the up-down was shown, so it
                ' sees the final combo text and the final visibility.
                handleSpecificFreqReselection()
            End With

            ' The back color is set last, after the visibility and value above have settled.
            setChannelUpDownBackColor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' cbxChannel_Change
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbxChannel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxChannel.SelectedIndexChanged
        ' Before Loaded only the back color is updated. The combo being filled during load does
        ' not move or show udSpecific.
        Try
            If Loaded Then
                Dim isSpecificFrequency As Boolean
                ' A non-numeric entry is the specific-frequency choice; numeric entries are
                ' channel frequencies themselves. The up-down is shown and focused only for the
                ' specific-frequency entry.
                isSpecificFrequency = Not GlobalMethods.IsNumeric(cbxChannel.Text)
                udSpecific.Visible = isSpecificFrequency
                udSpecific.Text = ""
                If isSpecificFrequency Then
                    udSpecific.Focus()
                    ' The up-down is seeded from the unit's current air frequency, scaled as in
                    ' cbxChannel_NotFounded. Assigning a Value outside its Minimum and Maximum
                    ' throws, and the catch logs it. The text is then snapped to the channel grid
                    ' through GetValidValue.
                    Dim tempaDouble As Double = Convert.ToDouble(m_ODUReflectionObjRef.CurrentAirFrequency)
                    If tempaDouble > 1000.0 Then tempaDouble /= 1000.0
                    udSpecific.Value = CType(tempaDouble, Decimal)
                    udSpecific.Text = GetValidValue(Convert.ToDouble(udSpecific.Value)).ToString()
                End If
            End If
            ' The back color is refreshed even before Loaded, so the up-down's color matches the
            ' combo's state from the start.
            setChannelUpDownBackColor()
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' All three port combos share this handler. Each row's labels take their combo's height, so
    ''' the rows stay aligned when the combo heights change.
    ''' </summary>
    Private Sub cbxDesiredPortResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxDesiredPort3.Resize, cbxDesiredPort1.Resize, cbxDesiredPort2.Resize
        Try
            Me.lblPort1.Height = Me.cbxDesiredPort1.Height
            Me.lblOperatingPort1.Height = Me.cbxDesiredPort1.Height
            Me.lblPort2.Height = Me.cbxDesiredPort2.Height
            Me.lblOperatingPort2.Height = Me.cbxDesiredPort2.Height
            Me.lblPort3.Height = Me.cbxDesiredPort3.Height
            Me.lblOperatingPort3.Height = Me.cbxDesiredPort3.Height
        Catch excp As Exception
            addToLog(excp.StackTrace, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each external alarm row matches its label, status and text box to its mode combo's height.
    ''' ResolutionTreatment sets the same heights at load.
    ''' </summary>
    Private Sub cmbEAIInput1Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput1Mode.Resize
        Try
            lblEAIInput1.Height = cmbEAIInput1Mode.Height
            lblEAI1CurrentStatus.Height = cmbEAIInput1Mode.Height
            txtEAIInput1Text.Height = cmbEAIInput1Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same alignment for the second alarm row.
    ''' </summary>
    Private Sub cmbEAIInput2Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput2Mode.Resize
        Try
            txtEAIInput2Text.Height = cmbEAIInput2Mode.Height
            lblEAIInput2.Height = cmbEAIInput2Mode.Height
            lblEAI2CurrentStatus.Height = cmbEAIInput2Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same alignment for the third alarm row.
    ''' </summary>
    Private Sub cmbEAIInput3Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput3Mode.Resize
        Try
            lblEAIInput3.Height = cmbEAIInput3Mode.Height
            lblEAI3CurrentStatus.Height = cmbEAIInput3Mode.Height
            txtEAIInput3Text.Height = cmbEAIInput3Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same alignment for the fourth alarm row.
    ''' </summary>
    Private Sub cmbEAIInput4Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput4Mode.Resize
        Try
            lblEAIInput4.Height = cmbEAIInput4Mode.Height
            lblEAI4CurrentStatus.Height = cmbEAIInput4Mode.Height
            txtEAIInput4Text.Height = cmbEAIInput4Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' cmdApply_Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Focus moves to the button first, so the control being edited loses focus before
        ' ApplyValues reads the values. An up-down box, for instance, commits its typed text at
        ' that point.
        CType(sender, Button).Focus()
        ' The Boolean result is not used here. ApplyValues itself sets cmdApply.Enabled and shows
        ' the failure message.
        ApplyValues(sender, e)
    End Sub

    ''' <summary>
    ''' cmdClose_Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            ' call cancel button management in the RefreshValues function
            m_isCanceled = True
            ' Close raises Closing, which still asks about unapplied changes, so Close can be
            ' cancelled from there.
            Me.Close()
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Same focus step as Apply, so typed text is committed before it is read.
        CType(sender, Button).Focus()
        ' Apply runs only when cmdApply is enabled. When it fails, DialogResult None keeps the
        ' dialog open with the edits. When there was nothing to apply, or the apply succeeded, the
        ' form closes.
        If cmdApply.Enabled = True AndAlso Not ApplyValues(Nothing, Nothing) Then
            Me.DialogResult = DialogResult.None
        Else
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Raised by the host dialog when it applies an entry. SelectedItems(0) is read without a count
    ''' check; btnEdit_Click opens the dialog only while a row is selected. The row text is
    ''' rewritten only when the destination or the port differs; Or evaluates both comparisons.
    ''' </summary>
    Private Sub frmHostIpInstance_UpdateData() Handles frmHostIpInstance.UpdateData
        Dim lviCurrent As ListViewItemSNMP = Me.lvwListeners.SelectedItems(0)
        'if there really is difference in current and previous parameters update them, otherwise don't....
        If lviCurrent.SubItems(0).Text <> frmHostIpInstance.TrapDestination Or lviCurrent.SubItems(1).Text <> frmHostIpInstance.Port Then
            lviCurrent.SubItems(0).Text = frmHostIpInstance.TrapDestination
            lviCurrent.SubItems(1).Text = frmHostIpInstance.Port
        End If

    End Sub

    Private Sub lblDateTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.TextChanged
        ' While the clock dialog is open, each new unit time shown in lblDateTime is pushed into
        ' it. Convert.ToDateTime parses with the current culture.
        If m_ClockFrm IsNot Nothing Then
            m_ClockFrm.DT = Convert.ToDateTime(Me.lblDateTime.Text)
        End If
    End Sub

    Private Sub lvwListeners_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwListeners.DoubleClick
        ' Passing btnEdit as the sender sends double-clicks down the Edit branch of the shared
        ' handler, including its no-selection warning.
        btnEdit_Click(btnEdit, Nothing)
    End Sub

    Private Sub lvwListeners_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwListeners.SelectedIndexChanged
        Try
            Dim lvsiCol As ListView.SelectedListViewItemCollection = lvwListeners.SelectedItems
            If lvsiCol.Count = 0 Then
                btnRemove.Enabled = False
            Else
                btnRemove.Enabled = lvsiCol(0).SubItems(0).Text <> "0.0.0.0" OrElse lvsiCol(0).SubItems(1).Text <> "162" 'return false if listener is empty
            End If
        Catch ex As Exception
            ' On any error Remove is switched off, so it cannot act on a row whose state could not
            ' be read.
            btnRemove.Enabled = False
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Backup, Refresh and Installation Mode are mapped to their toolbar buttons and sent through
    ''' Navigate as a synthetic click, so menu and toolbar share one path and its pushed-state
    ''' handling. The three buzzer items call BuzzerClicked directly and return.
    ''' </summary>
    Private Sub menuSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileBackup.Click, mnuFileRefresh.Click, mnuActionsInstallationMode.Click, mnuActionsBuzzerAuto.Click, mnuActionsBuzzerOn.Click, mnuActionsBuzzerOff.Click
        Dim m_sender As MenuItem = CType(sender, MenuItem)
        Dim m_button As ToolBarButton
        Try
            If m_sender Is mnuFileBackup Then
                m_button = Me.tbbtnBackup
            ElseIf m_sender Is mnuFileRefresh Then
                m_button = Me.tbbtnRefresh
            ElseIf m_sender Is mnuActionsBuzzerAuto Then
                BuzzerClicked(GlobalConsts.BuzzerMode.Auto)
                Exit Sub
            ElseIf m_sender Is mnuActionsBuzzerOn Then
                BuzzerClicked(GlobalConsts.BuzzerMode.On)
                Exit Sub
            ElseIf m_sender Is mnuActionsBuzzerOff Then
                BuzzerClicked(GlobalConsts.BuzzerMode.Off)
                Exit Sub
            ElseIf m_sender Is mnuActionsInstallationMode Then
                m_button = tbbtnInstallationMode
            Else
                ' A menu item not listed here leaves without acting. Finally still runs.
                Exit Sub
            End If
            ' Navigate uses only e.Button, so the sender can be Nothing.
            Navigate(Nothing, New ToolBarButtonClickEventArgs(m_button))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_sender = Nothing
            m_button = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Help opens relative to the owner window. A failure is not logged; instead the user sees the
    ''' help file path in an error message.
    ''' </summary>
    Private Sub mnuAppHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
        Try
            HelpUtility.ShowContextHelp(Me.Owner, False)
        Catch ex As Exception
            MessageBox.Show(Me, frmMDIMsg_CannotOpenFile & Environment.NewLine & HelpUtility.HelpPath, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The tab control and the toolbar pass keyboard focus on to the navigation tree, so focus
    ''' rests in the tree rather than on the page headers or toolbar.
    ''' </summary>
    Private Sub tabsSite_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tabsSite.GotFocus, tbOperations.GotFocus
        Try
            tvwNavigation.Focus()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The date and time clock timer runs only while tpDTClock is selected. Arriving on the page
    ''' ticks once at once and then starts the timer; leaving it stops the timer. Clock queries are
    ''' therefore sent only while that page is showing.
    ''' </summary>
    Private Sub tabsSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabsSite.SelectedIndexChanged
        If Not tmrDTClock.Enabled Then
            If tabsSite.SelectedTab Is tpDTClock Then
                tmrDTClock_Tick(Nothing, Nothing)
                tmrDTClock.Enabled = True
            End If
        Else
            If Not tabsSite.SelectedTab Is tpDTClock Then
                tmrDTClock.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toolbar dispatcher, also reached from menuSelected. Push-style buttons are held pushed while
    ''' their action runs and released in Finally. The Buzzer and Restore buttons drop their context
    ''' menus down from the button's bottom-left corner.
    ''' </summary>
    Private Sub Navigate(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbOperations.ButtonClick
        Try
            If e.Button Is Nothing Then Exit Sub

            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = True

            If e.Button Is tbbtnRefresh Then
                RefreshValues()
            ElseIf e.Button Is tbbtnBuzzer Then
                Me.ctxBuzzer.Show(tbOperations, New Point(tbbtnBuzzer.Rectangle.Left, tbbtnBuzzer.Rectangle.Bottom))
            ElseIf e.Button Is tbbtnInstallationMode Then
                ' InstallationRequired does the prompting and the switch to installation mode.
                ' When it returns False, the Installation Mode button's pushed state is flipped.
                If Not InstallationRequired() Then tbbtnInstallationMode.Pushed = Not tbbtnInstallationMode.Pushed
            ElseIf e.Button Is tbbtnBackup Then
                BackupData()
            ElseIf e.Button Is tbbtnRestore Then
                Me.ctxRestore.Show(tbOperations, New Point(tbbtnRestore.Rectangle.Left, tbbtnRestore.Rectangle.Bottom))
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = False
        End Try
    End Sub

    Private Sub tmrDTClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDTClock.Tick
        ' Each tick sends a new asynchronous clock query. The timer's interval sets how often the
        ' page's clock values are re-read.
        LoadDTClockParameters()
    End Sub

    ''' <summary>
    ''' The selected node's Tag must hold the name of a UIConsts.eNodesNames member. Enum.Parse
    ''' throws on any other text, which is logged and leaves the tab unchanged. Finally returns
    ''' focus to the tree in every case.
    ''' </summary>
    Private Sub tvwNavigation_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwNavigation.AfterSelect

        Try
            ' Every "&" is doubled so the label shows it literally rather than as a mnemonic
            ' underline. The leading space sets the text apart from the node's icon.
            lblNavigation.Text = " " & e.Node.Text.Replace("&", "&&")
            lblNavigation.ImageIndex = e.Node.ImageIndex

            Select Case CType(System.Enum.Parse(GetType(UIConsts.eNodesNames), e.Node.Tag.ToString), UIConsts.eNodesNames)
                Case UIConsts.eNodesNames.eOperations
                    tabsSite.SelectedTab = tpAdvOperations

                Case UIConsts.eNodesNames.eEthernet
                    tabsSite.SelectedTab = tpAdvEthernet

                Case UIConsts.eNodesNames.eExtAlarms
                    tabsSite.SelectedTab = tpAdvExtAlarms

                Case UIConsts.eNodesNames.eAdvanced
                    tabsSite.SelectedTab = tpAdvanced
                Case UIConsts.eNodesNames.eSystem
                    tabsSite.SelectedTab = tpSystem

                Case UIConsts.eNodesNames.eManagement
                    tabsSite.SelectedTab = tpManagement

                Case UIConsts.eNodesNames.eAirInterface
                    tabsSite.SelectedTab = tpAirInterface

                Case UIConsts.eNodesNames.eDateTime
                    tabsSite.SelectedTab = tpDTClock

                Case UIConsts.eNodesNames.eInventory
                    tabsSite.SelectedTab = tpInventory

                Case UIConsts.eNodesNames.eSecurity
                    tabsSite.SelectedTab = tpSecurity

                Case UIConsts.eNodesNames.eHss
                    ' While Apply is blocked after a link loss or an unreachable unit, the HSS
                    ' node shows the page last chosen rather than re-reading HSSSupported.
                    ' m_hssTabPage keeps that choice, and RefreshODUReflectionData sets it back to
                    ' tpHubSiteSync when HSS is supported.
                    If m_blockApply Then
                        tabsSite.SelectedTab = m_hssTabPage
                    Else
                        If HSSSupported Then
                            tabsSite.SelectedTab = tpHubSiteSync
                            m_hssTabPage = tpHubSiteSync
                        Else
                            tabsSite.SelectedTab = tpNotSupported
                            m_hssTabPage = tpNotSupported
                        End If
                    End If

                Case UIConsts.eNodesNames.eServices
                    tabsSite.SelectedTab = tpAdvServices

            End Select

            ' When the last top-level node's text equals frmOptionsTxt_TP2, the tree scrolls so
            ' that node's last child is visible.
            If (tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = frmOptionsTxt_TP2) Then
                tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            tvwNavigation.Focus()
        End Try
    End Sub

    Private Sub tvwNavigation_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwNavigation.BeforeCollapse
        ' Cancelling every collapse keeps the whole tree expanded, so each page stays one click
        ' away.
        e.Cancel = True
    End Sub

    Private Sub tvwNavigation_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwNavigation.MouseMove

        Dim node As TreeNode = tvwNavigation.GetNodeAt(e.X, e.Y)

        ' m_lastHoveredNode holds the node last hovered. The tooltip is changed only when the mouse moves to a
        ' different node, not on every move.
        If (node IsNot m_lastHoveredNode) Then

            m_lastHoveredNode = node

            If (m_lastHoveredNode Is Nothing) Then
                ' Off any node the tooltip is set to an empty string, which removes it.
                Information.SetToolTip(tvwNavigation, "")
            Else
                Information.SetToolTip(tvwNavigation, node.Text)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Does nothing until Loaded. While the box is in IntegerNonNegative mode, entering it selects
    ''' its first two characters, lets pending messages run through Application.DoEvents, and then
    ''' switches to Other mode. txtAging_LostFocus switches back when "--" is left in the box.
    ''' </summary>
    Private Sub txtAging_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAging.GotFocus

        Try
            If Not Loaded Then
                Exit Sub
            End If

            'To Focus the Value inside
            If txtAging.NumberType = NumericalTextBox.NumericalTypes.IntegerNonNegative Then
                txtAging.SelectionStart = 0
                txtAging.SelectionLength = 2
                Application.DoEvents()
                txtAging.NumberType = NumericalTextBox.NumericalTypes.Other
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub txtAging_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAging.LostFocus

        Try
            If Not Loaded Then
                Exit Sub
            End If

            ' Only the "--" text restores IntegerNonNegative mode. Any other text keeps the Other
            ' mode that entering the box set.
            If txtAging.Text = "--" Then
                txtAging.NumberType = NumericalTextBox.NumericalTypes.IntegerNonNegative
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Each external alarm text box shows its full text as a tooltip on hover. Non-TextBox senders
    ''' and Nothing are ignored.
    ''' </summary>
    Private Sub TextBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEAIInput1Text.MouseHover, txtEAIInput2Text.MouseHover, _
                                                                                                txtEAIInput3Text.MouseHover, txtEAIInput4Text.MouseHover
        Try
            Dim strtooltip As String = ""
            If Not sender Is Nothing AndAlso TypeOf sender Is System.Windows.Forms.TextBox Then
                strtooltip = CType(sender, System.Windows.Forms.TextBox).Text
                If Not strtooltip Is Nothing Then
                    Information.SetToolTip(CType(sender, System.Windows.Forms.TextBox), strtooltip)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' After loading, editing the IP, gateway or mask clears that box's error icon. The same events
    ''' also reach SNMPTextChanged, which re-evaluates Apply.
    ''' </summary>
    Private Sub Ip_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFirstIp.TextChanged, txtFirstGateway.TextChanged, txtFirstSubnetMask.TextChanged
        Try
            If Loaded Then epCfg.SetError(sender, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared change handler for most editable controls. After loading it clears error icons,
    ''' recomputes Apply from IsDirty, and applies the per-control steps below. The VLAN and NTP
    ''' blocks run even before Loaded, so values loaded into those boxes are clamped and cleared
    ''' too.
    ''' </summary>
    Private Sub SNMPTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        udSpecific.TextChanged, txtAging.TextChanged, optODUModeHub.CheckedChanged, optODUModeBridge.CheckedChanged, _
        cmbEAIInput1Mode.SelectedIndexChanged, cmbEAIInput2Mode.SelectedIndexChanged, txtEAIInput2Text.TextChanged, txtEAIInput1Text.TextChanged, _
        cbxFMPort3.SelectedIndexChanged, cbxDesiredPort3.SelectedIndexChanged, cbxFMPort1.SelectedIndexChanged, cbxFMPort2.SelectedIndexChanged, _
        cbxDesiredPort1.SelectedIndexChanged, cbxDesiredPort2.SelectedIndexChanged, cbxChannel.SelectedIndexChanged, cmbCBWValues.SelectedIndexChanged, _
        txtSSId.TextChanged, cmbEAIInput3Mode.SelectedIndexChanged, cmbEAIInput4Mode.SelectedIndexChanged, txtEAIInput4Text.TextChanged, txtEAIInput3Text.TextChanged, _
        cbxMIR.SelectedIndexChanged, udSpecificMIR.ValueChanged, udSpecificMIR.TextChanged, chkLinkLock.CheckedChanged, rbtnSlave.CheckedChanged, rbtnMaster.CheckedChanged, _
        chbIDUDetectionEnabled.CheckedChanged, txtSysName.TextChanged, txtSysContact.TextChanged, txtSysLocation.TextChanged, _
        txtFirstIp.TextChanged, txtFirstGateway.TextChanged, txtFirstSubnetMask.TextChanged, m_VLANEnabled.CheckedChanged, m_VLANPriority.TextChanged, m_VLANId.TextChanged, _
        udDTOffset.ValueChanged, udDTOffset.TextChanged, txtDTNTP.TextChanged, chkTelnetProtocol.CheckedChanged, _
        cbxDesiredPortSFP.SelectedIndexChanged, cbxFMPortSFP.SelectedIndexChanged

        Try
            If Loaded Then

                ' A change of the channel combo or the specific-frequency up-down re-runs
                ' handleSpecificFreqReselection.
                If ((sender Is cbxChannel) OrElse (sender Is udSpecific)) Then
                    handleSpecificFreqReselection()
                End If

                If sender Is optODUModeHub OrElse sender Is optODUModeBridge Then
                    ' m_WaitingTime is the pause SetInstallationAndSpecialConfiguration takes
                    ' before resetting the unit. A hub or bridge change sets it to 100. When the
                    ' IP fields are also dirty, SetIPParams runs later in ApplyValues and
                    ' overwrites it with 5000 or 2000.
                    m_WaitingTime = 100
                End If

                If sender Is cmbCBWValues Then
                    ' A bandwidth change updates the range tooltip of the specific-frequency
                    ' up-down.
                    AdjustRangeTooltip(udSpecific)
                End If

                ' Errors are cleared before IsDirty, so the icons left by a failed validation go
                ' away once the user edits again.
                CleanErrors()
                cmdApply.Enabled = IsDirty()

            End If

            ' VLAN config
            If (sender Is m_VLANId) OrElse (sender Is m_VLANPriority) Then

                epCfg.SetError(sender, "")
                ' VLAN id is held to 1..4094 and priority to at most 7, so 5000 becomes "4094", 0
                ' becomes "1" and priority 9 becomes "7". Setting Text raises TextChanged again,
                ' which re-enters this handler with the clamped value. Non-numeric text makes
                ' Convert.ToInt32 throw; the catch logs it and the text stays.
                If Not m_VLANId.Text.Equals(String.Empty) AndAlso System.Convert.ToInt32(m_VLANId.Text) > 4094 Then
                    m_VLANId.Text = 4094.ToString
                End If
                If Not m_VLANId.Text.Equals(String.Empty) AndAlso System.Convert.ToInt32(m_VLANId.Text) < 1 Then
                    m_VLANId.Text = 1.ToString
                End If
                If Not m_VLANPriority.Text.Equals(String.Empty) AndAlso System.Convert.ToInt32(m_VLANPriority.Text) > 7 Then
                    m_VLANPriority.Text = 7.ToString
                End If

            End If

            ' NTP
            If (sender Is txtDTNTP) Then
                ' An NTP edit clears the NTP box's error icon, even before Loaded.
                epCfg.SetError(sender, "")
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reading Value makes the up-down take in its typed text. Writing it back, bounded by Minimum
    ''' and Maximum, keeps the text in step with an in-range value; udDTOffset_ValueChanged then
    ''' redraws the hours:minutes label.
    ''' </summary>
    Private Sub udDTOffset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDTOffset.TextChanged
        Try

            Dim curr_value As Decimal = Me.udDTOffset.Value

            If curr_value > Me.udDTOffset.Maximum Then
                Me.udDTOffset.Value = Me.udDTOffset.Maximum
            Else
                If curr_value < Me.udDTOffset.Minimum Then
                    Me.udDTOffset.Value = Me.udDTOffset.Minimum
                Else
                    Me.udDTOffset.Value = curr_value
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub udDTOffset_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDTOffset.ValueChanged
        Try
            ' Each new offset value redraws the hours:minutes label next to the up-down.
            updateDTCOffsetDisplayedValue()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub udSpecific_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udSpecific.EnabledChanged

        Try
            ' The up-down's back color follows its enabled state through the same helper the
            ' channel handlers use.
            setChannelUpDownBackColor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles up-down edits after loading. Errors are cleared and Apply re-evaluated. When
    ''' CheckChannelRange rejects the text against Low, High and Increment, the text is replaced by
    ''' the grid value GetValidValue gives for the current Value.
    ''' </summary>
    Private Sub udSpecific_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSpecific.ValueChanged
        Try
            If Not Loaded Then
                Return
            End If

            CleanErrors()
            cmdApply.Enabled = IsDirty()
            Dim errorString As String = String.Empty

            If Not CheckChannelRange(udSpecific.Text, errorString, Low, High, Increment) Then
                ' Both branches clear the error icon. The snapped text above is the correction, so
                ' no error is shown for it.
                epCfg.SetError(udSpecific, "")
                udSpecific.Text = (GetValidValue(udSpecific.Value)).ToString
            Else
                epCfg.SetError(udSpecific, "")
            End If

            ' handleSpecificFreqReselection runs after any snapping, so it sees the corrected
            ' value.
            handleSpecificFreqReselection()
            Return
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Asynchronous SNMP answers arrive off the UI thread. This handler re-posts itself with
    ''' BeginInvoke and returns, so the body below always runs on the UI thread. Only the real-time
    ''' clock answer is used, and only when its first result carries ATTR_AGN_REAL_DATETIME.
    ''' </summary>
    Private Sub AsynchResponseUIArrived(ByVal sender As Object, ByVal p_snmpResponse As ResponseEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New AsynchResponseUIArrivedHandler(AddressOf AsynchResponseUIArrived), sender, p_snmpResponse)
                Exit Sub
            End If

            Select Case p_snmpResponse.QueryStage
                Case eQueryStages.gotRealTimeClock
                    If (Not p_snmpResponse.Results(0).Name.Equals([String].Empty)) AndAlso (p_snmpResponse.Results(0).Name.Equals(ATTR_AGN_REAL_DATETIME)) Then
                        ' The octets are turned into date text and kept in Tag. Text is written
                        ' only when it differs, so lblDateTime_TextChanged forwards a time to an
                        ' open clock dialog only on a real change. IsDirty False marks the
                        ' refreshed time as the unit's value, not a user edit.
                        lblDateTime.Tag = ConvertOctetToDate(p_snmpResponse.Results(0).ValueBytes)
                        If Not (CStr(lblDateTime.Tag).Equals(lblDateTime.Text)) Then
                            lblDateTime.Text = CStr(lblDateTime.Tag)
                        End If
                        lblDateTime.IsDirty = False
                    End If
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error icons on every tab page, recursing into containers. It then clears the
    ''' bandwidth and MIR icons through their helpers and the bridge mode radio. The change handlers
    ''' call it before each IsDirty check, and RefreshValues calls it before a reload.
    ''' </summary>
    Private Sub CleanErrors()
        Try
            ' The walk runs over copies and skips ErrorProvider's icons: under Mono, SetError adds an
            ' icon control beside the control it is given.
            For Each tab As TabPage In tabsSite.TabPages
                ' Each level walks a copy of its Controls made with ToArray, so icons added during
                ' the walk do not disturb the loop.
                For Each ctrl As Control In tab.Controls.Cast(Of Control)().ToArray()
                    If ctrl.Controls.Count > 0 Then
                        CleanInnerControlsErrors(ctrl)
                    ElseIf ctrl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                        epCfg.SetError(ctrl, "")
                    End If

                Next
            Next
            ' The helpers clear these icons only under their own conditions; setCBWErrorIcon acts
            ' only when the combo is visible.
            setCBWErrorIcon("")
            setMIRErrorIcon("")
            epCfg.SetError(optODUModeBridge, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Recursive, depth-first helper of CleanErrors. Only controls without children get SetError; a
    ''' container with children is walked but never cleared itself.
    ''' </summary>
    Private Sub CleanInnerControlsErrors(ByRef p_control As Control)
        For Each ctrl As Control In p_control.Controls.Cast(Of Control)().ToArray()
            If ctrl.Controls.Count > 0 Then
                CleanInnerControlsErrors(ctrl)
            ElseIf ctrl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                epCfg.SetError(ctrl, "")
            End If

        Next
    End Sub

    ''' <summary>
    ''' Toggles the form for long work. Disabling shows the wait cursor, greys the left panel and
    ''' turns Refresh off. Enabling restores them and also turns Apply off, so Apply comes back only
    ''' with the next edit.
    ''' </summary>
    Private Sub EnableForm(ByVal p_enable As Boolean)
        If p_enable Then
            Me.Cursor = Cursors.Default
            Me.pnlLeft.BackColor = SystemColors.Window
            cmdApply.Enabled = False
        Else
            Me.Cursor = Cursors.WaitCursor
            Me.pnlLeft.BackColor = SystemColors.Control
        End If
        Me.Enabled = p_enable
        tbbtnRefresh.Enabled = p_enable
        mnuFileRefresh.Enabled = p_enable

    End Sub

    ''' <summary>
    ''' Depth-first search that returns the first node in pre-order whose text matches. Option
    ''' Compare Text makes "=" compare without case. Nothing is returned when no node matches or an
    ''' error occurs.
    ''' </summary>
    Private Function FindNode(ByVal Text As String, ByRef nodes As TreeNodeCollection) As TreeNode
        Try

            For Each node As TreeNode In nodes
                If node.Text = Text Then
                    Return node
                ElseIf node.Nodes.Count > 0 Then
                    Dim n As TreeNode = FindNode(Text, node.Nodes)
                    If n IsNot Nothing Then
                        Return n
                    End If
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Raises a business-logic interrupt of the given type for this form's community, with no extra
    ''' data. Without a link manager the call does nothing.
    ''' </summary>
    Private Sub InterruptBLData(ByVal p_interruptType As eBLInterruptTypes)
        Try
            If (Link.LinkManager IsNot Nothing) Then
                CType(Link.LinkManager, IDeviceReflectionManager).RaiseBLInterrupt(p_interruptType, Nothing, m_community)
            End If
        Catch ge As Exception
            ErrorLogger.addToLog(ge.StackTrace, ge.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the link status to whether link-level fields (SSID, channel, bandwidth, antenna, hot
    ''' standby) and the link password button may be edited, then refreshes the dependent sections.
    ''' The inner Try lets install-mode visibility, HSS configurability and user roles be applied
    ''' even when the mapping fails.
    ''' </summary>
    Private Sub LinkStatusUpdated()

        Try
            Try


                Dim m_SSIDEnabled As Boolean = False
                Dim m_passwordBtnEnabled As Boolean = False

                Select Case Link.BasicDataObj.LinkStatus
                    ' While connected, the link-level fields and the password button are locked.
                    ' The date/time button is enabled unless the adapter is read-only.
                    Case GlobalConsts.eLinkStatus.Connected ' Connected
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = False
                        If Not Link.BLCLAdapter.ReadOnlyMode Then ' Avoid ActiveX security exception from WinForms.ListBox.Enabled property setter
                            btnChangeDateTimeClock.Enabled = True
                        End If

                    ' m_moveToInstallModeCausedResynch is cleared here, so the next link loss is
                    ' reported again by applyLinkDisconnection.
                    Case GlobalConsts.eLinkStatus.InstallationMode_Disconnected, GlobalConsts.eLinkStatus.WaitingForLink
                        m_moveToInstallModeCausedResynch = False
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = False
                        If Not Link.BLCLAdapter.ReadOnlyMode Then ' Avoid ActiveX security exception from WinForms.ListBox.Enabled property setter
                            btnChangeDateTimeClock.Enabled = True
                        End If

                    ' While connecting or disconnecting, the SSID stays locked but the link
                    ' password button may be used.
                    Case GlobalConsts.eLinkStatus.Connecting ' Connecting
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = True

                    Case GlobalConsts.eLinkStatus.DisconnectingToAllowInstallation ' Disconnecting
                        m_moveToInstallModeCausedResynch = False
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = True

                    Case GlobalConsts.eLinkStatus.UnknownState ' Default
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = False
                        ' An unknown state also closes the clock dialog and disables its button
                        ' through closeDTCDialog.
                        closeDTCDialog()

                    ' In these states the unit is not linked, so SSID and password become
                    ' editable. For the rwCMD community they count as a link loss:
                    ' applyLinkDisconnection blocks Apply, and the clock dialog is closed.
                    Case GlobalConsts.eLinkStatus.Idle, GlobalConsts.eLinkStatus.Atpc, GlobalConsts.eLinkStatus.WaitRemoteConnecting, GlobalConsts.eLinkStatus.ScanForMinimalFreq, GlobalConsts.eLinkStatus.ScanForPreInstallFreq, GlobalConsts.eLinkStatus.InstallationMode_Connected, GlobalConsts.eLinkStatus.Configuration_Changing, GlobalConsts.eLinkStatus.FailedToSwitchToWaitingForLink
                        m_SSIDEnabled = True
                        m_passwordBtnEnabled = True
                        If Community = GlobalConsts.eCommunityType.rwCMD Then
                            applyLinkDisconnection()
                            closeDTCDialog()
                        End If


                End Select

                ' Both flags are applied after the Select, so a status that no case lists leaves
                ' them False and locks the fields.
                enableLinkStatusUIChanges(m_SSIDEnabled)
                enableLinkPasswordUIChanges(m_passwordBtnEnabled)

                ' The HR, link lock and FCC DFS sections are refreshed after every status change,
                ' as TransitionCompleted does when bUpdateGui is True.
                EnableHR()
                EnableLinkLock()
                EnableFccDfs()

            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

            handleInstallModeVisibility()

            SetHSSConfigurability()

            ApplyUserTypeRoles()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loaded gates the change handlers. While it is False, values filled in by code neither enable
    ''' Apply nor clear error icons.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return m_Loaded
        End Get
        Set(ByVal value As Boolean)
            m_Loaded = value
        End Set
    End Property

    ''' <summary>
    ''' Business-logic data notifications, re-posted onto the UI thread in the same way as
    ''' AsynchResponseUIArrived.
    ''' </summary>
    Private Sub ODUReflector_DataUpdated(ByVal p_queryStage As eQueryStages)
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New SiteReflectorHandler(AddressOf ODUReflector_DataUpdated), p_queryStage)
                Exit Sub
            End If

            Select Case p_queryStage

                Case eQueryStages.gotVersion
                    ' Once the version is known, install-mode visibility, user roles and the
                    ' buzzer attributes are refreshed.
                    handleInstallModeVisibility()
                    ApplyUserTypeRoles()
                    FillBuzzerAttr()
                Case eQueryStages.gotAPModes2, eQueryStages.MonitorQuery
                    ' 019's link manager reads the whole configuration at login and keeps it; the
                    ' first monitor answer after the dialog opens is its data-retrieved signal.
                    ' object is created only in case the user was logged into manager, otherwise the object is empty

                    If (m_needToRefreshData = True) Then
                        ' While m_needToRefreshData is set, every page is re-read from the
                        ' reflection object. Init and RefreshValues set the flag, and
                        ' HandleFailedData clears it.
                        RefreshODUReflectionData()

                        If (pbRetrievingData.Visible = True) AndAlso pbRetrievingData.Value < pbRetrievingData.Maximum - 3 Then
                            ' Leaves the bar three steps short of Maximum for the stages still
                            ' pending. For example, Maximum 20 gives 17. (Later monitor answers
                            ' do not move it back.)
                            pbRetrievingData.Value = pbRetrievingData.Maximum - 3
                        End If
                    End If

                Case eQueryStages.gotGpsJustSWU  ' eQueryStages.gotGPS also arrived

                    ' This stage refreshes the maximum Tx power, the operating state, the
                    ' inventory display and, when m_needHotStandbyRefresh is set, the hot standby
                    ' section.
                    RefreshMaxTXPower()
                    UpdateOperStateValue()
                    If pnlInventory.Controls.Count > 0 Then
                        ' The first control in pnlInventory is taken as the inventory display and
                        ' asked to refresh for this community.
                        Dim myInventoryItemDisplay As ctlInventory = pnlInventory.Controls(0)
                        myInventoryItemDisplay.Refresh(Community)
                    End If
                    If m_needHotStandbyRefresh = True Then
                        InitHotStandby()
                    End If
                Case eQueryStages.gotLicenseKey
                    ' A license key answer triggers the activation check.
                    CheckLicenseKeyActivation()
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Failures count only while a refresh is pending and only for the stages listed. Other stages,
    ''' and failures after the flag is cleared, are ignored. The call is re-posted onto the UI
    ''' thread first.
    ''' </summary>
    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As eCommunityType, ByVal p_queryStage As eQueryStages)

        If Me.InvokeRequired Then
            Me.BeginInvoke(New SiteReflectorFailedHandler(AddressOf ODUReflector_FailedGetData), p_communityType, p_queryStage)
            Exit Sub
        End If


        If (m_needToRefreshData = True) Then
            Select Case p_queryStage
                Case eQueryStages.getMgmtAccess, eQueryStages.gotVersion, eQueryStages.gotSerialID, _
                    eQueryStages.gotGpsJustSWU, eQueryStages.gotODUModeSelection, eQueryStages.gotEthernet_2, _
                    eQueryStages.getMib2, eQueryStages.gotRFDate, eQueryStages.gotNMForeignAddress, eQueryStages.gotOrganizationNum, _
                    eQueryStages.gotAcm, eQueryStages.gotIduVlan, eQueryStages.gotIDUInterfaceModel, eQueryStages.gotAPModes2
                    ' HandleFailedData decides between reporting and closing depending on whether
                    ' the form has finished loading.
                    HandleFailedData(p_queryStage)
                Case Else
                    Return
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Adjust the size of items depending on Users screen resolution
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResolutionTreatment()
        ' Matches the external alarm rows to their combos, as the Resize handlers do, then adjusts
        ' for large screen fonts and sizes the listener list.
        Try
            Me.txtEAIInput2Text.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAIInput2.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAI2CurrentStatus.Height = Me.cmbEAIInput2Mode.Height
            Me.lblEAIInput1.Height = Me.cmbEAIInput1Mode.Height
            Me.lblEAI1CurrentStatus.Height = Me.cmbEAIInput1Mode.Height
            Me.txtEAIInput1Text.Height = Me.cmbEAIInput1Mode.Height
            Me.lblEAIInput3.Height = Me.cmbEAIInput3Mode.Height
            Me.lblEAI3CurrentStatus.Height = Me.cmbEAIInput3Mode.Height
            Me.txtEAIInput3Text.Height = Me.cmbEAIInput3Mode.Height
            Me.lblEAIInput4.Height = Me.cmbEAIInput4Mode.Height
            Me.lblEAI4CurrentStatus.Height = Me.cmbEAIInput4Mode.Height
            Me.txtEAIInput4Text.Height = Me.cmbEAIInput4Mode.Height

            ' When the screen font is not small, the channel combo and SSID box move right by a
            ' fifth, so Left 150 becomes 180. The up-down and bandwidth controls line up with the
            ' channel combo, and the connections panel gets a 6.6 point font.
            If Not IsScreenFontSmall() Then
                Me.cbxChannel.Left = CInt(Me.cbxChannel.Left * 1.2)
                Me.udSpecific.Left = Me.cbxChannel.Left
                Me.cmbCBWValues.Left = Me.cbxChannel.Left
                Me.lblCBWValue.Left = Me.cbxChannel.Left
                Me.txtSSId.Left = CInt(Me.txtSSId.Left * 1.2)
                Me.pnlConnections.Font = New Font("Microsoft Sans Serif", 6.6F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
            End If

            If Me.lvwListeners.Items.Count > 0 Then
                Dim rec As New System.Drawing.Rectangle
                rec = Me.lvwListeners.Items(0).Bounds
                ' The listener list is made 11.7 rows tall using the first row's height: 17 gives
                ' 198.9, and CInt makes it 199. With no rows the height is left alone.
                Me.lvwListeners.Height = CInt(rec.Height * 11.7)
            End If
        Catch excp As Exception
            addToLog(excp.StackTrace, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' State machine transitions, re-posted onto the UI thread with their arguments packed in an
    ''' object array. bUpdateGui is False for a read-only community's link off, for an unreachable
    ''' unit and for unlisted events. Every other handled event refreshes the HR, link lock, FCC DFS
    ''' and HSS sections afterwards.
    ''' </summary>
    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

        Try

            If Me.InvokeRequired Then
                Me.BeginInvoke(New TransitionCompletedHandler(AddressOf TransitionCompleted), New Object() {sender, e})
                Exit Sub
            End If

            Dim bUpdateGui As Boolean = True

            Select Case CType(e.EventID, CBLStateMachine.EventID)

                Case CBLStateMachine.EventID.EIDLinkOff

                    ' For the read-only community, link off ends editing. For other communities
                    ' the date/time button is enabled, and the link fields become editable because
                    ' the unit is not linked.
                    If Me.Community = eCommunityType.ReadOnlyCommunity Then
                        applyLinkDisconnection()
                        closeDTCDialog()
                        bUpdateGui = False
                    Else
                        If Not BLCLAdapter.ReadOnlyMode Then
                            btnChangeDateTimeClock.Enabled = True
                        End If
                    End If
                    enableLinkStatusUIChanges(True)
                    enableLinkPasswordUIChanges(True)

                Case CBLStateMachine.EventID.EIDLinkOn, CBLStateMachine.EventID.EIDLinkOn

                    ' A link that comes up in InstallMode clears the flag, so later link losses
                    ' are reported again.
                    If (Link.BasicDataObj.LinkStatus = eLinkStatus.InstallMode) Then
                        m_moveToInstallModeCausedResynch = False
                    End If

                    ' applyLinkReconnection handles an open link password dialog. The link-level
                    ' fields are locked again below.
                    applyLinkReconnection()

                    If Not BLCLAdapter.ReadOnlyMode Then
                        btnChangeDateTimeClock.Enabled = True
                    End If

                    enableLinkStatusUIChanges(False)
                    enableLinkPasswordUIChanges(False)

                Case CBLStateMachine.EventID.EIDConnectionOff
                    ' An unreachable unit blocks Apply and closes the clock dialog.
                    applyDeviceUnreachable()
                    closeDTCDialog()
                    bUpdateGui = False

                Case CBLStateMachine.EventID.EIDTDMOn
                    ' The TDM, Ethernet and no-services events all go through ServiceUpdated to
                    ' re-read the product data and inventory.
                    ServiceUpdated()

                Case CBLStateMachine.EventID.EIDEthernetOn
                    'The current service was succesfully updated. 
                    ServiceUpdated()

                Case CBLStateMachine.EventID.EIDOperationModeChanged

                    ' Operation mode changes from another community's session are ignored. For
                    ' this community the mode is recomputed and visibility and roles re-applied.
                    If (Community = e.Community) Then
                        m_unitOperatingState = determineUnitOperationMode()
                        handleInstallModeVisibility()
                        ApplyUserTypeRoles()
                    End If

                Case CBLStateMachine.EventID.EIDNoServices
                    'The current service was succesfully read. 
                    ServiceUpdated()
                Case Else
                    bUpdateGui = False

            End Select

            If bUpdateGui Then
                EnableHR()
                EnableLinkLock()
                'FCC - Change MS #12
                EnableFccDfs()
                'Handle sync mode
                SetHSSConfigurability()

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the listener list from the reflection object's trap hosts. It always makes ten
    ''' rows, for entries 0 to 9, tagged 1 to 10. The rows are built in an array and swapped in with
    ''' Clear and one AddRange, so an exception while reading an entry leaves the old rows. With no
    ''' IP parameters, or an empty host list, the list is untouched.
    ''' </summary>
    Private Sub UpdateHostIPView()
        Try
            Dim arrListenerDetails(9) As ListViewItemSNMP
            Dim newitem As ListViewItemSNMP
            Dim nCount As Integer

            If Not m_ODUReflectionObjRef.IPParamsObj Is Nothing Then
                If m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Count > 0 Then
                    For nCount = 1 To 10
                        ' Each row starts with two empty sub-items, which are filled with the
                        ' entry's IP and port just below.
                        newitem = New ListViewItemSNMP(New String() {"", ""}, -1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, Nothing, New String() {"", ""}, New Integer() {-1, -1})
                        newitem.Tag = nCount
                        arrListenerDetails(nCount - 1) = newitem
                        newitem.SubItems(0).Text = m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Item(nCount - 1).IP
                        newitem.SubItems(1).Text = m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Item(nCount - 1).Port
                    Next

                    Me.lvwListeners.Items.Clear()
                    Me.lvwListeners.Items.AddRange(CType(arrListenerDetails, ListViewItem()))
                End If
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Connected maps to green and disconnected to red. Not available, any other status and errors
    ''' all map to gray.
    ''' </summary>
    Private Function getEAIStatusColorByEnum(ByVal p_status As GlobalConsts.eEAIStatus) As System.Drawing.Color
        Try
            Select Case p_status
                Case GlobalConsts.eEAIStatus.CONNECTED
                    Return System.Drawing.Color.Green
                Case GlobalConsts.eEAIStatus.DISCONNECTED
                    Return System.Drawing.Color.Red
                Case GlobalConsts.eEAIStatus.NOT_AVAILABLE
                    Return System.Drawing.Color.Gray
                Case Else
                    Return System.Drawing.Color.Gray
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return System.Drawing.Color.Gray
        End Try

    End Function

    ''' <summary>
    ''' Return the state of the buttons according to the unit state
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getInstallModeButtonStatus() As Boolean
        ' The Installation Mode button is usable unless the adapter is read-only or the unit is
        ' already in the Installation state. On an error the button stays usable.
        Try
            Dim bRet As Boolean = True
            If BLCLAdapter.ReadOnlyMode Then
                bRet = False
            ElseIf m_unitOperatingState = GlobalConsts.eUnitOperationStates.Installation Then
                bRet = False
            Else
                bRet = True
            End If
            Return bRet
        Catch exp As Exception
            addToLog(exp.StackTrace, exp.Message)
            Return True
        End Try
    End Function

    Private Function isDTCValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            p_errMessage = ""
            If Me.txtDTNTP.Text = "" Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                p_selectedControl = txtDTNTP
                Return False
            ElseIf Me.txtDTNTP.Text <> "0.0.0.0" AndAlso Not CValidateIPs.ValidateOnlyIp(Me.txtDTNTP.Text, p_errMessage, False) Then
                p_selectedControl = txtDTNTP
                Return False
            End If
            'Offset
            If udDTOffset.Text = "" Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                p_selectedControl = udDTOffset
                Return False
            Else
                If GlobalMethods.IsNumeric(udDTOffset.Text) Then
                    Dim offSet As Decimal = Convert.ToDecimal(udDTOffset.Text)
                    If offSet > udDTOffset.Maximum Or offSet < udDTOffset.Minimum Then
                        p_errMessage = GlobalResource.frmCnfgMilRTMsg_InvalidOffset
                        p_selectedControl = udDTOffset
                        Return False
                    End If
                Else
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_InvalidOffset
                    p_selectedControl = udDTOffset
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the encrypted form of the MAC address is kept, for changeLinkPassword to pass to the
    ''' password dialog. Nothing, an empty argument or a Nothing result from EncryptString all leave
    ''' the previous value in place.
    ''' </summary>
    Public Sub setEncryptedMACAddress(ByRef p_MACAddress As String)

        Try
            Dim encMACAddress As String = ""
            ' encrypt  it 

            If (p_MACAddress IsNot Nothing) AndAlso (Not p_MACAddress.Equals("")) Then

                encMACAddress = CAESCrypto.EncryptString(p_MACAddress)

                If (encMACAddress IsNot Nothing) Then
                    ' update the field
                    m_encryptedMACAddress = encMACAddress
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The offset is shown as hours:minutes, with hours = |Value \ 60| and minutes = |Value| - 60 ×
    ''' hours. 135 gives "02:15", -90 gives "- 01:30", and -30 gives "- 00:30", because -30 \ 60 is
    ''' 0. Math.Sign of zero is 0, so zero shows "00:00".
    ''' </summary>
    Private Sub updateDTCOffsetDisplayedValue()
        Try

            Dim hours_offset As Integer = Math.Abs(CInt(Me.udDTOffset.Value) \ 60)
            Dim minutes_offset As Integer = CInt(Math.Abs(Me.udDTOffset.Value) - (Math.Abs(hours_offset) * 60))

            If Math.Sign(Me.udDTOffset.Value) >= 0 Then
                Me.lblOffsetHM.Text = String.Format("{0:00}", hours_offset) & ":" & String.Format("{0:00}", minutes_offset)
            Else
                Me.lblOffsetHM.Text = "- " & String.Format("{0:00}", hours_offset) & ":" & String.Format("{0:00}", minutes_offset)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public ReadOnly Property Community() As eCommunityType
        Get
            ' Every SNMP request this form builds uses this community, and TransitionCompleted
            ' compares it with the event's community.
            Return m_community
        End Get
    End Property

    ''' <summary>
    ''' Init the form objects
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Init()
        ' The steps up to CheckVisibility fill the controls and decide read-only state. Only after
        ' that is m_needToRefreshData set and the handlers attached. The first data notification
        ' then re-reads every page. The progress bar, the first clock query, the config monitor
        ' and a NoActivity interrupt come last.
        Try
            FillBuzzerAttr()
            ' Fill the values in the ComboBox of Frequency tab.
            FillFreqAttr()
            FillAgingAttr()
            FillDateTimeAttr()
            'Fill controls text/tooltip with server defaults
            FillBackTofactoryData()

            loadCBWValues()

            ' Configure Site Tab component
            ' The HSS page loads on its own: its state class (019 CHSSState) holds a WPF converter,
            ' which a runtime without WPF cannot load, and the rest of the form still loads then.
            Try
                ' A failure inside loadHSSSettings is logged here, and the remaining Init steps
                ' still run.
                loadHSSSettings()
            Catch hssEx As Exception
                addToLog(hssEx.StackTrace, hssEx.Message)
            End Try
            ' False Radar Mitigation tab
            ' Config MIR parameters
            loadMIRSettings()
            ' Display High resolution settings in SU
            loadHRSettings()
            'VLAN existing
            Me.InitVLANParams()
            'Linklock
            Me.InitLinkLock()
            'FEC Settings 
            InitFCCControls()
            'To decide which Inventory to display per product
            InitInventoryList()
            ' Initialize ODU mode of operation
            InitIDUDetectionMode()
            ' Initialize Hotstandby Status Operation (Deativated,Activated,Activating,PairingInProgress)
            InitHotStandby()
            ' Load Tx Power Antenna Type and Gain parameters
            FillTxPowerAttr()
            ' Set the form as read only or with modification rights
            CheckApplicationState()
            ' Visibility is decided after CheckApplicationState, which decides whether the form is
            ' read-only.
            CheckVisibility()

            'Check and apply menu tooltips help
            InitHelpMenu()

            ' The flag is set before addHandlers, so no notification can arrive between the two
            ' and be missed as a refresh.
            m_needToRefreshData = True
            ' add the call event handler
            addHandlers()

            'Start retrieving data
            StartRetrieveDataProgressBar()

            ' The first clock query is sent now rather than waiting for the page's timer, which
            ' runs only while the date/time page is selected.
            LoadDTClockParameters()

            ' Opening on the first tab keeps the clock timer off until the user selects the
            ' date/time page.
            Me.tabsSite.SelectedIndex = 0

            If LinkManager IsNot Nothing Then
                ' The config monitor is started only when a link manager exists. ApplyValues stops
                ' and restarts it around its writes.
                LinkManager.StartConfigMonitor(m_community)
            End If

            ' A NoActivity interrupt is raised for this form's community once setup is done.
            InterruptBLData(GlobalConsts.eBLInterruptTypes.NoActivity)

        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Apply the values to the device
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ApplyValues(ByVal sender As System.Object, ByVal e As System.EventArgs) As Boolean
        ' Apply sequence: checks, validation, alert confirmation, then the writes with the monitor
        ' handlers removed and the config monitor stopped. After the writes come any logoff,
        ' re-attachment, the reset, resync or progress step, and the monitor restart. Finally
        ' re-enables the form and the refresh controls on every path, early returns included.
        Dim bRet As Boolean = True
        Try
            ' parameters check
            If m_productID Is Nothing Then
                ' Without a product id nothing is validated or sent; Finally still restores the
                ' form.
                Return False
            End If

            Me.pnlLeft.BackColor = SystemColors.Control
            Cursor = Cursors.WaitCursor

            Me.tbbtnRefresh.Enabled = False
            Me.mnuFileRefresh.Enabled = False

            If validateForm() Then
                ' m_Reset and m_Resync are cleared before the alerts because userConfirmedAlerts
                ' decides them afresh from the dirty controls.
                m_Reset = False
                m_Resync = False
                ' The form stays disabled while the alerts show and the writes run; Finally
                ' enables it again.
                Me.Enabled = False
                ' handle alert - prompt the alerts and confirm the apply
                If userConfirmedAlerts() Then
                    ' remove monitor handler
                    removeHandlers()
                    ' stop the monitor from running and blocking the configuration of the parameters
                    LinkManager.StopConfigMonitor(m_community)

                    ' save parameters
                    bRet = bRet And saveODUReflectorData()
                    ' resetIpNeeded is taken before SetIPParams, because on success SetIPParams
                    ' re-bases the IP boxes and IsDirty would no longer show the change. Only the
                    ' Administrator community is logged off for an IP change.
                    Dim resetIpNeeded As Boolean = (txtFirstIp.IsDirty) AndAlso
                                                   (m_community = GlobalConsts.eCommunityType.Administrator)
                    ' And on Booleans evaluates both sides, so SetIPParams runs even after a
                    ' failed save. bRet ends False if either step failed.
                    bRet = bRet And SetIPParams()
                    ' handleLogoff may close the form with DialogResult Abort. The steps below
                    ' still run before control returns.
                    handleLogoff(resetIpNeeded)
                    ' add monitor handler
                    addHandlers()

                    If bRet Then
                        ' The reset, resync or progress step runs only after all writes succeeded.
                        bRet = bRet And SetInstallationAndSpecialConfiguration()
                    End If

                    ' restart the monitor
                    LinkManager.StartConfigMonitor(m_community)

                    ' checking the apply result to set the apply button in the needed state
                    cmdApply.Enabled = Not bRet
                    ' handle error message
                    If Not bRet Then
                        ' A failure shows the save warning and reloads from the device, so the
                        ' controls show what the unit holds. Apply stays enabled because
                        ' cmdApply.Enabled was set to Not bRet.
                        MessageBox.Show(Me, WmuxFail2Save, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        RefreshValues()
                    Else
                        ' Returning from inside Try still runs Finally, so the form is re-enabled
                        ' on success too.
                        Return True
                    End If
                End If
            Else
                ' Validation failures return False without any write.
                bRet = False
            End If
            Return bRet
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            Me.pnlLeft.BackColor = SystemColors.Window
            Me.Enabled = True
            Me.Cursor = Cursors.Default

            Me.tbbtnRefresh.Enabled = True
            Me.mnuFileRefresh.Enabled = True
        End Try
    End Function

    ''' <summary>
    ''' Writes dirty controls to the reflection object in groups. Each group sets its properties and
    ''' then calls SetObjData once. On success the group's dirty controls are re-based so they no
    ''' longer count as changed. prevNotCheckRes ANDs the group results and is returned. valid
    ''' carries over between groups, so a skipped group repeats the previous result, which the AND
    ''' leaves unchanged.
    ''' </summary>
    Private Function saveODUReflectorData() As Boolean
        Dim ret As Boolean
        Try
            Dim customBW As Integer = 0
            Dim packAlarmStatusSet As Boolean = False
            Dim prevNotCheckRes As Boolean = True
            Dim valid As Boolean = True
            Dim interuptApp As Boolean = False
            Dim isDirty As Boolean = False

            '------------------------------------------------------------ODU System page-------------------------------------------------
            If (txtSysName.IsDirty) Then
                m_ODUReflectionObjRef.SysName = txtSysName.Text
                isDirty = True
            End If
            If (txtSysContact.IsDirty) Then
                m_ODUReflectionObjRef.SysContact = txtSysContact.Text
                isDirty = True
            End If
            If (txtSysLocation.IsDirty) Then
                m_ODUReflectionObjRef.SetLocationName(txtSysLocation.Text)
                isDirty = True
            End If
            If (isDirty = True) Then
                ' Name, contact and location go to the unit in one SetObjData. A failure leaves
                ' all three dirty, so the next Apply sends them again.
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (txtSysName.IsDirty) Then
                        txtSysName.UpdateInitialValue(txtSysName.Text)
                    End If
                    If (txtSysContact.IsDirty) Then
                        txtSysContact.UpdateInitialValue(txtSysContact.Text)
                    End If
                    If (txtSysLocation.IsDirty) Then
                        txtSysLocation.UpdateInitialValue(txtSysLocation.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            Dim linkIdChanged As Boolean = txtSSId.IsDirty
            If (txtSSId.IsDirty) Then
                ' The fixed prefix is added in front of the SSID box's text before it becomes
                ' LinkId. linkIdChanged is kept for the FCC DFS step further down.
                m_ODUReflectionObjRef.LinkId = "SELUCREH" & txtSSId.Text
                isDirty = True
            End If
            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (txtSSId.IsDirty) Then
                        txtSSId.UpdateInitialValue(txtSSId.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '------------------------------------------------------------ODU system page end-------------------------------------------------

            '------------------------------------------------------------ODU Date \ TIme-------------------------------------------------
            If (udDTOffset.IsDirty) Then
                ' NTP offset and server go in one SetObjData, both re-based only when it succeeds.
                m_ODUReflectionObjRef.NtpServerOffset = udDTOffset.Value
                isDirty = True
            End If
            If (txtDTNTP.IsDirty) Then
                m_ODUReflectionObjRef.NtpServerIp = txtDTNTP.Text
                isDirty = True
            End If

            If (isDirty = True) Then
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (udDTOffset.IsDirty) Then
                        udDTOffset.UpdateInitialValue(udDTOffset.Value)
                    End If
                    If (txtDTNTP.IsDirty) Then
                        txtDTNTP.UpdateInitialValue(txtDTNTP.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '------------------------------------------------------------ODU Date \ TIme End-------------------------------------------------

            '--------------------------------------------------------------------MIR-------------------------------------------------------
            If (m_productID.MIRSupported) Then
                ' MIR is written only when it is dirty and getMIRDesiredValue gives a value of 0
                ' or more. Success sets interuptApp, so a GeneralUpdated interrupt follows at the
                ' end. Failure shows the general MIR error icon.
                Dim newMIRValue As Integer = getMIRDesiredValue()
                If IsMIRDirty AndAlso newMIRValue > -1 Then

                    m_ODUReflectionObjRef.MaxEthInfoRate = newMIRValue
                    valid = m_ODUReflectionObjRef.SetObjData()

                    If (valid) Then
                        cbxMIR.UpdateInitialValue(cbxMIR.Text)
                        updateMIRSpecificValue(newMIRValue)
                        interuptApp = True

                    Else
                        setMIRErrorIcon(GlobalConsts.MIR_ERR_MESSAGE_GENERAL)
                    End If
                End If
            End If
            '--------------------------------------------------------------------MIR end-------------------------------------------------------

            '----------------------------------------------------------ODU management page-------------------------------------------------
            prevNotCheckRes = prevNotCheckRes And valid

            ' Hub or bridge is taken from the hub radio: checked means Hub, unchecked means
            ' Bridge.
            If optODUModeHub.IsDirty Or optODUModeBridge.IsDirty Then
                If optODUModeHub.Checked Then
                    m_ODUReflectionObjRef.HubBridgeMode = GlobalConsts.eOduBridgeMode.Hub
                Else
                    m_ODUReflectionObjRef.HubBridgeMode = GlobalConsts.eOduBridgeMode.Bridge
                End If
                isDirty = True
            End If
            If txtAging.IsDirty Then
                ' The aging text must be an integer. Convert.ToInt32 throwing sends the whole save
                ' to the catch, which returns False.
                m_ODUReflectionObjRef.AgingTime = Convert.ToInt32(txtAging.Text)
                isDirty = True
            End If
            If cbxDesiredPort3.IsDirty Then
                ' Port indices do not follow the control names. cbxDesiredPort3 is 1,
                ' cbxDesiredPort1 is 2, cbxDesiredPort2 is 3 and the SFP combo is 4. The failure
                ' action combos use the same 1, 2, 3 order, and any renaming must keep this
                ' mapping.
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort3.Text)), 1)
                isDirty = True
            End If
            If cbxDesiredPort1.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort1.Text)), 2)
                isDirty = True
            End If
            If cbxDesiredPort2.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPort2.Text)), 3)
                isDirty = True
            End If

            If cbxFMPort3.IsDirty Then
                ' Failure actions go through CEMFAStatusEnumByName. Text it does not know gives
                ' the enum's zero value.
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort3.Text)), 1)
                isDirty = True
            End If
            If cbxFMPort1.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort1.Text)), 2)
                isDirty = True
            End If
            If cbxFMPort2.IsDirty Then
                m_ODUReflectionObjRef.SetEthernetPortFailureAction(Convert.ToInt32(CEMFAStatusEnumByName(cbxFMPort2.Text)), 3)
                isDirty = True
            End If
            If (cbxDesiredPortSFP.IsDirty) Then
                m_ODUReflectionObjRef.SetEthernetPortAdminState(Convert.ToInt32(CEMDesStatusEnumByName(cbxDesiredPortSFP.Text)), 4)
                isDirty = True
            End If
            If isDirty Then
                ' Mode, aging and every port setting share one SetObjData, and on success each
                ' dirty control in the group is re-based.
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (optODUModeHub.IsDirty) Then
                        optODUModeHub.UpdateInitialValue(optODUModeHub.Checked)
                    End If
                    If (optODUModeBridge.IsDirty) Then
                        optODUModeBridge.UpdateInitialValue(optODUModeBridge.Checked)
                    End If
                    If (txtAging.IsDirty) Then
                        txtAging.UpdateInitialValue(txtAging.Text)
                    End If
                    If cbxDesiredPort1.IsDirty Then
                        cbxDesiredPort1.UpdateInitialValue(cbxDesiredPort1.Text)
                    End If
                    If cbxDesiredPort2.IsDirty Then
                        cbxDesiredPort2.UpdateInitialValue(cbxDesiredPort2.Text)
                    End If
                    If cbxDesiredPort3.IsDirty Then
                        cbxDesiredPort3.UpdateInitialValue(cbxDesiredPort3.Text)
                    End If
                    If cbxFMPort1.IsDirty Then
                        cbxFMPort1.UpdateInitialValue(cbxFMPort1.Text)
                    End If
                    If cbxFMPort2.IsDirty Then
                        cbxFMPort2.UpdateInitialValue(cbxFMPort2.Text)
                    End If
                    If cbxFMPort3.IsDirty Then
                        cbxFMPort3.UpdateInitialValue(cbxFMPort3.Text)
                    End If
                    If (cbxDesiredPortSFP.IsDirty) Then
                        cbxDesiredPortSFP.UpdateInitialValue(cbxDesiredPortSFP.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '----------------------------------------------------------ODU management page end-----------------------------------------

            '---------------------------------------------------------Summary page-------------------------------------------------

            If (cmbEAIInput1Mode.IsDirty) Then
                ' Alarm inputs 1 to 4 map to indices 1 to 4. The mode text is turned into an admin
                ' state by getEAIEnumByAdminState.
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput1Mode.Text), 1)
                isDirty = True
            End If
            If (cmbEAIInput2Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput2Mode.Text), 2)
                isDirty = True
            End If
            If (cmbEAIInput3Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput3Mode.Text), 3)
                isDirty = True
            End If
            If (cmbEAIInput4Mode.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmAdminState(getEAIEnumByAdminState(cmbEAIInput4Mode.Text), 4)
                isDirty = True
            End If

            ' Those controls are not visible anymore / we save the comments in manager only.
            If (txtEAIInput1Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput1Text.Text, 1)
                isDirty = True
            End If
            If (txtEAIInput2Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput2Text.Text, 2)
                isDirty = True
            End If
            If (txtEAIInput3Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput3Text.Text, 3)
                isDirty = True
            End If
            If (txtEAIInput4Text.IsDirty) Then
                m_ODUReflectionObjRef.SetExternalAlarmInputText(txtEAIInput4Text.Text, 4)
                isDirty = True
            End If

            If (isDirty = True) Then
                ' Alarm modes and texts share one SetObjData, and on success each dirty one is
                ' re-based.
                valid = m_ODUReflectionObjRef.SetObjData()
                If (valid) Then
                    If (cmbEAIInput1Mode.IsDirty) Then
                        cmbEAIInput1Mode.UpdateInitialValue(cmbEAIInput1Mode.Text)
                    End If
                    If (cmbEAIInput2Mode.IsDirty) Then
                        cmbEAIInput2Mode.UpdateInitialValue(cmbEAIInput2Mode.Text)
                    End If
                    If (cmbEAIInput3Mode.IsDirty) Then
                        cmbEAIInput3Mode.UpdateInitialValue(cmbEAIInput3Mode.Text)
                    End If
                    If (cmbEAIInput4Mode.IsDirty) Then
                        cmbEAIInput4Mode.UpdateInitialValue(cmbEAIInput4Mode.Text)
                    End If

                    If (txtEAIInput1Text.IsDirty) Then
                        txtEAIInput1Text.UpdateInitialValue(txtEAIInput1Text.Text)
                    End If
                    If (txtEAIInput2Text.IsDirty) Then
                        txtEAIInput2Text.UpdateInitialValue(txtEAIInput2Text.Text)
                    End If
                    If (txtEAIInput3Text.IsDirty) Then
                        txtEAIInput3Text.UpdateInitialValue(txtEAIInput3Text.Text)
                    End If
                    If (txtEAIInput4Text.IsDirty) Then
                        txtEAIInput4Text.UpdateInitialValue(txtEAIInput4Text.Text)
                    End If
                End If
                isDirty = False
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------------------------------------ODU Air page-------------------------------------------------
            If (m_productID.CBWSupported AndAlso m_productID.IsHighResolution = False) Then
                ' For non HR Radios, an General SNMP string is sent since it is faster (less retries needed).

                If (CentralFrequencySupported AndAlso cmbCBWValues.IsDirty) Then
                    ' With CentralFrequencySupported, bandwidth and frequency go together through
                    ' SetInstallAndCBWValue. ccf is the up-down value times 1000 for a specific
                    ' frequency, otherwise the channel text times 1000. So 5805.5 becomes 5805500,
                    ' rounded to Integer on assignment.
                    Dim ccf As Integer
                    If (GlobalMethods.IsNumeric(cbxChannel.Text) = False) Then
                        ccf = udSpecific.Value * 1000
                    Else
                        ccf = Convert.ToDouble(cbxChannel.Text) * 1000
                    End If

                    ' Convert.ToInt32 needs numeric bandwidth text in this branch. The value is
                    ' multiplied by SERVICES_1000MSEC_DELAY before it is sent.
                    customBW = Convert.ToInt32(cmbCBWValues.Text)
                    customBW *= SERVICES_1000MSEC_DELAY
                    ' On FCC DFS products, a frequency that does not fit the bandwidth is replaced
                    ' with the first default frequency for this community.
                    If (m_productID.IsFCCDFSProduct AndAlso Not IsInstallFreqAndCBWCompatible(cmbCBWValues.Text, ccf.ToString())) Then
                        ccf = Link.FrequencyManager.GetDefaultFrequenciesValues(Community)(0)
                    End If
                    m_ODUReflectionObjRef.SetInstallAndCBWValue(customBW, ccf)

                    valid = m_ODUReflectionObjRef.SetObjData()
                    ' Success re-bases all three controls and sets packAlarmStatusSet, which
                    ' triggers the FCC DFS re-registration further down.
                    If (valid = True) Then
                        cmbCBWValues.UpdateInitialValue(cmbCBWValues.Text)
                        udSpecific.UpdateInitialValue(udSpecific.Value)
                        cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        packAlarmStatusSet = True
                    End If
                Else
                    ' Otherwise bandwidth and frequency are written separately. Non-numeric
                    ' bandwidth shows the invalid-bandwidth icon and skips the bandwidth write.
                    If (cmbCBWValues.IsDirty) Then
                        If (GlobalMethods.IsNumeric(cmbCBWValues.Text) = True) Then
                            customBW = Convert.ToInt32(cmbCBWValues.Text)
                            customBW *= SERVICES_1000MSEC_DELAY
                            m_ODUReflectionObjRef.CurrentChannelBandwidthValue = customBW
                            valid = m_ODUReflectionObjRef.SetObjData()
                            If (valid = True) Then
                                cmbCBWValues.UpdateInitialValue(cmbCBWValues.Text)
                                packAlarmStatusSet = True
                            End If
                        Else
                            setCBWErrorIcon(frmCnfgMilRTMsg_InvalidCBW)
                        End If
                    End If
                    prevNotCheckRes = prevNotCheckRes And valid

                    ' The up-down value wins when it is dirty, or when the specific channel is
                    ' visible and the combo is dirty. Otherwise a dirty numeric combo text is
                    ' sent, times 1000.
                    If (udSpecific.IsDirty OrElse (isSpecificInstallationChannelVisible() AndAlso cbxChannel.IsDirty)) Then
                        m_ODUReflectionObjRef.CurrentAirFrequency = udSpecific.Value * 1000
                        valid = m_ODUReflectionObjRef.SetObjData()
                        If (valid = True) Then
                            udSpecific.UpdateInitialValue(udSpecific.Value)
                            cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        End If
                    ElseIf (cbxChannel.IsDirty) Then
                        m_ODUReflectionObjRef.CurrentAirFrequency = Convert.ToDouble(cbxChannel.Text) * 1000
                        valid = m_ODUReflectionObjRef.SetObjData()
                        If (valid = True) Then
                            cbxChannel.UpdateInitialValue(cbxChannel.Text)
                        End If
                    End If
                End If
            End If
            prevNotCheckRes = prevNotCheckRes And valid
            '-------------------------------------------ODU Air page-----------------------------------------------------------

            '--------------------Operational mode-----------------------------------------------------
            If m_productID.IsFCCDFSProduct Then
                ' On FCC DFS products the operation mode is written. If the link id or the
                ' bandwidth changed and the unit is not in Operating2, trunks go back to eTrunks_1
                ' and the rate index to eTXRateIndex_15X. m_showPB is then set so
                ' SetInstallationAndSpecialConfiguration resynchronizes behind a progress bar.
                valid = SetOperationMode()
                prevNotCheckRes = prevNotCheckRes And valid
                'In case Instllation channel or CBW changes we re do registration 
                If (linkIdChanged OrElse packAlarmStatusSet) Then
                    If (m_unitOperatingState <> eUnitOperationStates.Operating2) Then
                        m_ODUReflectionObjRef.DesiredTrunks = GlobalMethods.eTrunks.eTrunks_1
                        m_ODUReflectionObjRef.DesiredRateIndex = eTXRFRateIndex.eTXRateIndex_15X
                        valid = m_ODUReflectionObjRef.SetObjData()
                        m_showPB = True
                    End If
                End If
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            '-----Operational Mode--------------------------------------------------------------------------

            '-------Hub site sync moved to device refl interfaces-------------------------------------------------

            If HSSSupported AndAlso HSSDirty Then
                ' HSS state and RFP are written separately, and the RFP result is ANDed with the
                ' state result. When only the RFP is dirty, valid starts from the previous group's
                ' result.
                valid = setHSSOperatingState(GetHSSDesiredValue())
            End If
            If HSSSupported AndAlso HSSRFPDirty Then
                valid = valid And setHSSRFP(HSSRFPStatus.RFPStatus)
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            If (m_productID.BRSSupported) Then
                ' BRS takes precedence over HR, so a product supporting both writes only the BRS
                ' values.
                valid = SetBRSValues()
            ElseIf (m_productID.IsHighResolution) Then
                valid = SetHRValues()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            If (m_productID.VLANSupported) Then
                ' VLAN, link lock, IDU detection, hot standby and Telnet each write through their
                ' own helper, and each result is added to prevNotCheckRes.
                valid = SetVLANValues()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' link lock
            If (m_productID.LinkLockSupported) Then
                valid = SetLinkLockValue()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            ' Tx power (this form's own up-down; the 2000 form has an antenna control)
            If udTxPower.IsDirty AndAlso m_AntennaManualChange Then
                ' Tx power is written only when dirty and m_AntennaManualChange is set.
                ' interuptApp is set even when the write fails.
                m_ODUReflectionObjRef.TxPowerValue = CInt(udTxPower.Value)
                valid = m_ODUReflectionObjRef.SetObjData()
                If valid Then udTxPower.UpdateInitialValue(udTxPower.Value)
                interuptApp = True
            End If
            prevNotCheckRes = prevNotCheckRes And valid

            If m_productID.IDUDetectionModeSupported Then
                valid = SetIDUDetectionMode()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------Hot Standby Mode (OPO) -------------------
            If OPOSupported Then
                valid = SetHotStandbyMode()
            End If

            prevNotCheckRes = prevNotCheckRes And valid

            '----------------------Telnet ----------------------
            If m_productID.TelnetSupported Then
                valid = SetTelnetOn()
            End If

            prevNotCheckRes = prevNotCheckRes And valid


            If interuptApp Then
                ' One GeneralUpdated interrupt is raised after all writes, when MIR or Tx power
                ' changed.
                InterruptBLData(eBLInterruptTypes.GeneralUpdated)
            End If

            ' Exceptions skip to the catch and return False, even if some groups were already
            ' written.
            ret = prevNotCheckRes
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ret = False
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Writes IP, mask and gateway in one SNMP set when any of them is dirty, and returns True when
    ''' there is nothing to do. With IPConfigureSupported one combined variable carries index 0, IP,
    ''' mask and gateway joined by pipes, no reset is needed and handleLogoff waits m_WaitingTime
    ''' (5000). Otherwise only the dirty parts go as separate variables and m_Reset is set, with a
    ''' 2000 wait before the reset.
    ''' </summary>
    Private Function SetIPParams() As Boolean
        Dim blRes As Boolean
        Dim nPrevInterval As Int32
        Try
            If (txtFirstIp.IsDirty OrElse txtFirstSubnetMask.IsDirty OrElse txtFirstGateway.IsDirty) Then
                m_variables = New List(Of String)

                If (m_productID.IPConfigureSupported) Then
                    m_IP_Params_Changed_Version_No_Reset = True
                    m_WaitingTime = 5000
                    m_variables.Add("tortatra1000OduAdmIpParamsCnfg|" & 0 & "|" & txtFirstIp.Text & "|" & txtFirstSubnetMask.Text & "|" & txtFirstGateway.Text & "|")

                Else
                    m_Reset = True
                    m_WaitingTime = 2000

                    If txtFirstIp.IsDirty Then
                        m_variables.Add("tortatra1000OduAdmAddres|0|" & txtFirstIp.Text)
                    End If
                    If txtFirstSubnetMask.IsDirty Then
                        m_variables.Add("tortatra1000OduAdmMask|0|" & txtFirstSubnetMask.Text)
                    End If
                    If txtFirstGateway.IsDirty Then
                        m_variables.Add("tortatra1000OduAdmGateway|0|" & txtFirstGateway.Text)
                    End If

                End If

                ' The adapter's ShortInterval is raised to 20000 for this set and restored on both
                ' outcomes. The catch restores it when a previous value was saved.
                nPrevInterval = Link.BLCLAdapter.ShortInterval
                Link.BLCLAdapter.ShortInterval = 20000
                Dim snmp As New SSNMPCommunication
                snmp.BLType = GlobalConsts.eBusinessLogicTypes.none
                snmp.Variables = m_variables
                snmp.CommunityType = m_community
                Dim eResult As GlobalConsts.ErrorStatusSNMP = Link.BLCLAdapter.SetData(snmp)
                If (eResult = GlobalConsts.ErrorStatusSNMP.Succeed) Then
                    Link.BLCLAdapter.ShortInterval = nPrevInterval
                    ' On success all three boxes are re-based, so a later IsDirty no longer shows
                    ' the change.
                    txtFirstIp.updateInitialValue(txtFirstIp.Text)
                    txtFirstSubnetMask.updateInitialValue(txtFirstSubnetMask.Text)
                    txtFirstGateway.updateInitialValue(txtFirstGateway.Text)
                    Return True
                Else
                    Link.BLCLAdapter.ShortInterval = nPrevInterval
                    Return False
                End If
            Else
                Return True
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            If nPrevInterval <> 0 Then Link.BLCLAdapter.ShortInterval = nPrevInterval
            ' An exception returns False; blRes is only set in the catch.
            blRes = False
        End Try
        Return blRes
    End Function

    ''' <summary>
    ''' End the session if we are in a state that requires the end of the user session.
    ''' We are getting out of manager if the IP address of the unit has been modified
    ''' and all the configuration that has to occur before that logoff.
    ''' </summary>
    ''' <param name="p_Required"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function handleLogoff(ByVal p_Required As Boolean) As Boolean
        ' Waits m_WaitingTime when the combined IP set was sent. When a logoff is required, the
        ' new IP is stored as the desired address and the form closes with DialogResult Abort. The
        ' result is True unless an exception occurs.
        Try
            If m_IP_Params_Changed_Version_No_Reset Then Sleep(m_WaitingTime)
            If p_Required Then
                ' END OF SESSION
                CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).IPParamsObj.DesiredIPAddress = txtFirstIp.Text
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Enabled = False
                Me.Close()
            End If
            Return True
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears errors and the reset and resync flags, then stops when Apply is blocked. Otherwise
    ''' the progress bar and a clock query start, and for ARA products full basic data is requested
    ''' and the refresh armed. m_refreshFailedWasNotified is cleared so the next failure is reported
    ''' again.
    ''' </summary>
    Private Sub RefreshValues()
        Try
            CleanErrors()
            m_Reset = False
            m_Resync = False
            If m_blockApply Then Return
            StartRetrieveDataProgressBar()
            LoadDTClockParameters()
            If m_productID.ARASupported Then
                InterruptBLData(GlobalConsts.eBLInterruptTypes.trGetFullBasicData)
                m_needToRefreshData = True
            End If
            m_refreshFailedWasNotified = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-reads every page from the reflection object and recomputes Apply from IsDirty.
    ''' ODUReflector_DataUpdated calls it while a refresh is pending.
    ''' </summary>
    Private Sub RefreshODUReflectionData()


        Try
            InitSystemPageData()
            updateFormText()
            InitAirPageData()
            InitManagementPageData()
            InitDateTimePageData()
            InitEthernetPageData()
            InitExternalAlarmsPageData()
            loadCBWValues()

            ' With HSS supported, the HSS node's page goes back to tpHubSiteSync and the operating
            ' state is refreshed.
            If HSSSupported Then
                m_hssTabPage = Me.tpHubSiteSync
                UpdateOperStateValue()
            End If
            If (m_productID.MIRSupported) Then
                UpdateMIRValues()
            End If
            If (m_productID.IsHighResolution = True) Then
                InitHRData()
            End If
            InitVLANParams()
            InitLinkLock()
            RefreshInventoryList()

            ' fill Tx power.
            FillTxPowerAttr()

            InitIDUDetectionMode()
            InitHotStandby()

            cmdApply.Enabled = IsDirty()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Prompt the user for the alerts that need his confirmation.
    ''' All the alerts and conditions that requires confirmation.
    ''' For example: reset, resync, macro antenna loss,device reboot...
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function userConfirmedAlerts() As Boolean
        ' Collects alerts under eConfigSiteApply, sets m_Reset and Resync from the dirty controls,
        ' and shows them through PromptAlerts. It returns True only when the user accepts.
        Try
            ' do not test parameters modifications if out of sync
            If Link.BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.SSNotRegistered Then
                Resync = False
            Else

                If m_productID.CBWSupported AndAlso Not m_productID.IsHighResolution Then
                    ' Check the channel bandwidth parameter
                    If cmbCBWValues.IsDirty Then
                        Dim availableTxChannels As Integer
                        Dim cbwChangeToFiveMhz As Boolean = False
                        ' On FCC DFS products with exactly one available Tx channel, a bandwidth
                        ' change uses the five-MHz message variants.
                        If (m_productID.IsFCCDFSProduct) AndAlso _
                           (ValidateAvailableChannelsNumber(availableTxChannels)) AndAlso _
                           (availableTxChannels = 1) Then
                            cbwChangeToFiveMhz = True
                        End If

                        Dim cBWModificationMessage As GlobalConsts.eAlertIds = GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                        ' When HSS is active on an HSSP2 product,
                        ' ProvideCBWModificationMessageForHSS picks the message. The five-MHz
                        ' mapping then turns ChannelBandWidthForHssDirtyMsg into
                        ' ChannelBandWidthForFiveMhzForHssDirtyMsg; a message the mapping does not
                        ' list is kept.
                        If (m_productID.HSSP2Supported) AndAlso HSSActive Then
                            ' If HSS is change we need a different message
                            cBWModificationMessage = ProvideCBWModificationMessageForHSS()
                        End If

                        If cbwChangeToFiveMhz Then
                            Select Case cBWModificationMessage
                                Case GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                                    ' The message for moving to the five MHZ            
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzDirtyMsg
                                Case GlobalConsts.eAlertIds.ChannelBandWidthForHssDirtyMsg
                                    ' The message for moving to the five MHZ after HSS enable        
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzForHssDirtyMsg
                                Case GlobalConsts.eAlertIds.ChannelBandWidthForHssMustNeedSecondChannelDirtyMsg
                                    cBWModificationMessage = GlobalConsts.eAlertIds.ChannelBandWidthForFiveMhzAfterChannel2StopedMsgForHssDirtyMsg
                            End Select
                        End If
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, cBWModificationMessage)
                        Resync = True
                    End If
                    ' Check the channel frequency parameter
                    If (isSpecificInstallationChannelVisible() AndAlso udSpecific.IsDirty) OrElse _
                    cbxChannel.IsDirty Then
                        Resync = True
                    End If
                ElseIf m_productID.IsHighResolution AndAlso (Not m_ctlBRSConfig Is Nothing) Then
                    ' Check the channel bandwidth parameter
                    If m_ctlBRSConfig.IsCBWDirty Then
                        ' On high-resolution products the bandwidth and frequency checks read the
                        ' BRS control. There is no five-MHz mapping on this path.
                        Dim cBWModificationMessage As GlobalConsts.eAlertIds = GlobalConsts.eAlertIds.ChannelBandWidthDirtyMsg
                        If (m_productID.HSSP2Supported) AndAlso HSSActive Then
                            ' If HSS is change we need a different message
                            cBWModificationMessage = ProvideCBWModificationMessageForHSS()
                        End If
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, cBWModificationMessage)
                        Resync = True
                    End If
                    ' Check the channel frequency parameter
                    If m_ctlBRSConfig.IsFrequencyDirty Then
                        Resync = True
                    End If
                End If
            End If
            If m_productID.IsFCCDFSProduct Then
                ' Check the unit reset
                If UserType = eUserType.Admin AndAlso OpModeIsDirty AndAlso m_unitOperatingState <> eUnitOperationStates.OperationalMode Then
                    m_Reset = True
                End If
                If HSSSupported AndAlso HSSDirty Then
                    Dim changeWillInitRadarStatus As Boolean = False
                    If Me.m_unitOperatingState = GlobalConsts.eUnitOperationStates.Traffic Then
                        Select Case GetHSSDesiredValue()
                            Case GlobalConsts.eHSSOperatingStates.Discovery, GlobalConsts.eHSSOperatingStates.Probation, GlobalConsts.eHSSOperatingStates.Protection
                                changeWillInitRadarStatus = True
                        End Select
                    End If
                    If (changeWillInitRadarStatus) Then
                        m_Reset = True
                    End If
                End If
            End If
            ' Check Network Setting change
            If (m_productID.IPConfigureSupported) AndAlso _
               (txtFirstIp.IsDirty OrElse txtFirstGateway.IsDirty OrElse txtFirstSubnetMask.IsDirty) Then
                ' An IP change shows the administrator alert for the Administrator community and
                ' the network settings alert for others.
                If m_community = GlobalConsts.eCommunityType.Administrator Then
                    AddAlert(eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.AdministratorParametersModifiedDirtyMsg)
                Else
                    AddAlert(eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.NetworkSettingsModifiedDirtyMsg)
                End If
            End If
            ' Only one message
            If HSSSupported AndAlso (HSSDirty OrElse HSSRFPDirty) Then
                ' A single HSS alert covers both state and RFP changes.
                checkForHSSAlerts(GetHSSDesiredValue(), HSSRFPStatus.RFPStatus)
            End If
            ' Check if the VLAN parameter need a reset
            If m_productID.VLANSupported Then
                ' Enabling or disabling VLAN gets its own alert. An id change is announced only
                ' while VLAN is enabled and the id is not empty.
                If m_VLANEnabled.IsDirty Then
                    If CType(m_VLANEnabled, CheckBox).Checked Then
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANEnableDirtyMsg)
                    Else
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANDisableDirtyMsg)
                    End If
                ElseIf m_VLANId.IsDirty AndAlso DirectCast(m_VLANEnabled, CheckBox).Checked AndAlso Not DirectCast(m_VLANId, TextBox).Text.Equals(String.Empty) Then
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.VLANIDDirtyMsg)
                End If
            End If
            ' Check that the Link Lock parameter doesn't need a reset
            If m_productID.LinkLockSupported Then
                If chkLinkLock.IsDirty Then
                    If CType(chkLinkLock, CheckBox).Checked Then
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.LinkLockDirtyMsg)
                    Else
                        UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.LinkUnLockDirtyMsg)
                    End If
                End If
            End If
            ' An IDU detection change always needs a reset, with the alert matching the new state.
            If m_productID.IDUDetectionModeSupported AndAlso chbIDUDetectionEnabled.IsDirty Then
                m_Reset = True
                If CType(chbIDUDetectionEnabled, CheckBox).Checked Then
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.EnableIDUDetectionDirtyMsg)
                Else
                    UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.DisableIDUDetectionDirtyMsg)
                End If
            End If
            ' Check the Mode a reset is needed
            If optODUModeHub.IsDirty OrElse _
               optODUModeBridge.IsDirty Then
                m_Reset = True
            End If
            ' Check that paired parameter doesn't need a reset
            If txtSSId.IsDirty Then
                Resync = True
            End If
            ' Only one of reset, resync or Tx power is announced, in that order of precedence.
            ' With hub mode and SSID both dirty, only the reset alert shows, yet Resync stays set,
            ' so SetInstallationAndSpecialConfiguration resets and then enters installation mode.
            If m_Reset Then
                'Update Text and tooltip 
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ResetDirtyMsg)
            ElseIf Resync Then
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ResyncDirtyMsg)
            ElseIf udTxPower.IsDirty Then
                'In case of only tx power change there is no reset , but also no resync
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.TxPowerDirtyMsg)
            End If
            If cbxDesiredPort1.IsDirty OrElse _
               cbxDesiredPort2.IsDirty OrElse _
               cbxDesiredPort3.IsDirty OrElse _
               cbxFMPort1.IsDirty OrElse _
               cbxFMPort2.IsDirty OrElse _
               cbxFMPort3.IsDirty Then
                ' Changes to the three Ethernet ports' desired state or failure action add one
                ' shared alert.
                UICommonAlerts.AddAlert(UICommonAlerts.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.FecPortOperatingModeDirtyMsg)
            End If
            ' end of alarms
            If PromptAlerts(UICommonAlerts.eSenders.eConfigSiteApply, Me) = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Releases the references this form holds and disposes the HSS RFP control. m_isCanceled is
    ''' reset in Finally even after an error.
    ''' </summary>
    Private Sub closeForm()
        Try
            m_Ini = Nothing
            m_productID = Nothing
            m_ODUReflectionObjRef = Nothing
            If arrDTCList IsNot Nothing Then
                arrDTCList.Clear()
                arrDTCList = Nothing
            End If

            If (HSSRFPStatus IsNot Nothing) Then
                HSSRFPStatus.Dispose()
                HSSRFPStatus = Nothing
            End If

            m_Regional = Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_isCanceled = False
        End Try
    End Sub

    ''' <summary>
    ''' A link loss not caused by a move to installation mode blocks Apply, detaches the handlers
    ''' and tells the user. An open password dialog that already changed the password is disposed
    ''' quietly. Otherwise it is closed through CCloseFormAfterMessageCommand with the disconnection
    ''' message.
    ''' </summary>
    Private Sub applyLinkDisconnection()
        Try
            If Not m_moveToInstallModeCausedResynch Then
                m_blockApply = True
                cmdApply.Enabled = False
                removeHandlers()
                If Not m_frmLinkPassword Is Nothing Then
                    If m_frmLinkPassword.ChangedSuccessfully = True Then
                        m_frmLinkPassword.Dispose()
                        m_frmLinkPassword = Nothing
                    Else
                        Dim oCommand As ICommandInThreadSafeFasion = New CCloseFormAfterMessageCommand(m_frmLinkPassword, GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        oCommand.ExecuteCommandInThreadSafeFasion()
                    End If
                Else
                    MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A reconnection only deals with an open password dialog, as applyLinkDisconnection does.
    ''' m_blockApply is not cleared here.
    ''' </summary>
    Private Sub applyLinkReconnection()
        Try

            If Not m_frmLinkPassword Is Nothing Then
                If m_frmLinkPassword.ChangedSuccessfully = True Then
                    m_frmLinkPassword.Dispose()
                    m_frmLinkPassword = Nothing
                Else
                    Dim oCommand As ICommandInThreadSafeFasion = New CCloseFormAfterMessageCommand(m_frmLinkPassword, GlobalConsts.WmuxLinkReconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    oCommand.ExecuteCommandInThreadSafeFasion()
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' An unreachable unit always blocks Apply and detaches the handlers, with no check of
    ''' m_moveToInstallModeCausedResynch.
    ''' </summary>
    Private Sub applyDeviceUnreachable()
        Try
            m_blockApply = True
            cmdApply.Enabled = False
            removeHandlers()

            If Not m_frmLinkPassword Is Nothing Then
                Dim oCommand As ICommandInThreadSafeFasion = New CCloseFormAfterMessageCommand(m_frmLinkPassword, GlobalConsts.WmuxLinkUnreachable, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                oCommand.ExecuteCommandInThreadSafeFasion()
            Else
                MessageBox.Show(GlobalConsts.WmuxLinkUnreachable, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only on products with the date/time clock, the clock button is disabled and an open clock
    ''' dialog disposed. m_ClockFrm is not cleared here; btnTime_Click clears it once ShowDialog
    ''' returns.
    ''' </summary>
    Private Sub closeDTCDialog()
        Try
            If m_productID.DateTimeClockSupported Then
                Me.btnChangeDateTimeClock.Enabled = False
                If m_ClockFrm IsNot Nothing Then
                    m_ClockFrm.Dispose()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The enable path changes nothing in read-only mode. The antenna button follows
    ''' AntennaGainExternal, and the password button is enabled only when the product supports link
    ''' passwords. The disable path always locks every link-level control.
    ''' </summary>
    Private Sub enableLinkStatusUIChanges(ByVal p_enabled As Boolean)
        Try
            If p_enabled Then
                If Not Link.BLCLAdapter.ReadOnlyMode Then ' Avoid ActiveX security exception from WinForms.ListBox.Enabled property setter
                    txtSSId.Enabled = True
                    cbxChannel.Enabled = True
                    udSpecific.Enabled = True
                    cmbCBWValues.Enabled = True
                    lblCBWValue.Enabled = True

                    btnAntennaGain.Enabled = m_productID.AntennaGainExternal

                    If Not m_productID Is Nothing AndAlso m_productID.LinkPasswordSupported Then
                        btnChangeLinkPassword.Enabled = True
                    End If

                    ctlHotStanby.Enabled = True

                End If

            Else
                txtSSId.Enabled = False
                cbxChannel.Enabled = False
                udSpecific.Enabled = False
                btnChangeLinkPassword.Enabled = False
                cmbCBWValues.Enabled = False
                lblCBWValue.Enabled = False
                btnAntennaGain.Enabled = False
                ctlHotStanby.Enabled = False

            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The password button is enabled only outside read-only mode and when the product supports
    ''' link passwords. Disabling is unconditional.
    ''' </summary>
    Private Sub enableLinkPasswordUIChanges(ByVal p_enabled As Boolean)
        Try
            If p_enabled Then
                If Not Link.BLCLAdapter.ReadOnlyMode AndAlso m_productID IsNot Nothing AndAlso m_productID.LinkPasswordSupported Then
                    btnChangeLinkPassword.Enabled = True
                End If

            Else
                btnChangeLinkPassword.Enabled = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' After a service change the product id and its INI section are re-read and the inventory
    ''' refreshed. The aging box is enabled only with an IDU object whose name is not Unknown.
    ''' </summary>
    Private Sub ServiceUpdated()

        Try

            'Refresh INI Section
            m_productID.Refresh()
            m_productID.ReadINI(m_Info)
            RefreshInventoryList()

            If Not BLCLAdapter.ReadOnlyMode Then

                'Enable AGING box only when we have connected the idu
                txtAging.Enabled = m_ODUReflectionObjRef.IDUObj IsNot Nothing AndAlso Not m_ODUReflectionObjRef.IDUObj.Name.Equals(Unknown)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The clock dialog passes DT ByRef to ask for the current time, and receives the parsed label
    ''' text. When parsing fails, DT keeps its value and the error is logged.
    ''' </summary>
    Private Sub m_ClockFrmUpdateTime(ByRef DT As Date)
        Try
            DT = Date.Parse(lblDateTime.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clock queries are skipped in some link states. For rwGET only UnknownState stops them; for
    ''' rwCMD the idle, scanning and configuration states do too. Other communities always query.
    ''' GetDataAsynch returns at once, and the answer arrives later.
    ''' </summary>
    Private Sub LoadDTClockParameters()
        Try
            Select Case Community
                Case WmuxCommonCS.GlobalConsts.eCommunityType.rwGET
                    Select Case WmuxBusinessLogic.Link.BasicDataObj.LinkStatus
                        Case WmuxCommonCS.GlobalConsts.eLinkStatus.UnknownState
                            Exit Sub
                    End Select
                Case WmuxCommonCS.GlobalConsts.eCommunityType.rwCMD
                    Select Case WmuxBusinessLogic.Link.BasicDataObj.LinkStatus
                        Case WmuxCommonCS.GlobalConsts.eLinkStatus.UnknownState, GlobalConsts.eLinkStatus.Idle, GlobalConsts.eLinkStatus.Atpc, GlobalConsts.eLinkStatus.WaitRemoteConnecting, GlobalConsts.eLinkStatus.ScanForMinimalFreq, GlobalConsts.eLinkStatus.InstallationMode_Connected, GlobalConsts.eLinkStatus.Configuration_Changing
                            Exit Sub
                    End Select
            End Select


            ' A new list is filled from arrDTCList for the request, so the request does not hold
            ' the list closeForm clears.
            Dim GetDTCList As List(Of String) = New List(Of String)
            GetDTCList.AddRange(arrDTCList)
            Dim oSnmpComm As SSNMPCommunication = New SSNMPCommunication
            oSnmpComm.BLType = GlobalConsts.eBusinessLogicTypes.Status
            oSnmpComm.QueryStage = GlobalConsts.eQueryStages.DTC
            oSnmpComm.Variables = GetDTCList
            oSnmpComm.CommunityType = Community
            Link.BLCLAdapter.GetDataAsynch(oSnmpComm)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After loading, a failure stops the pending refresh, reports once and re-enables the form.
    ''' Before loading, it reports once and closes the form with DialogResult Ignore, so Closing
    ''' does not ask about changes.
    ''' </summary>
    Private Sub HandleFailedData(ByVal p_queryStage As eQueryStages)

        If Loaded = True Then
            m_needToRefreshData = False

            If (m_refreshFailedWasNotified = False) Then
                m_refreshFailedWasNotified = True
                If (pbRetrievingData.Visible = True) Then
                    StopRetrieveDataProgressBar()
                End If
                MessageBox.Show(Me, WmuxRefreshDataFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            EnableForm(True)

        Else
            If (m_refreshFailedWasNotified = False) Then
                m_refreshFailedWasNotified = True
                StopRetrieveDataProgressBar()
                MessageBox.Show(Me, WmuxUnableToCommunicate, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = DialogResult.Ignore
                Me.Close()
            End If
        End If

        ' Every failure is logged with its stage, even when the user was already notified.
        ErrorLogger.addToLog(WmuxRefreshDataFailed, p_queryStage.ToString, LogLevel.eError)

    End Sub

    ''' <summary>
    ''' String.Equals compares ordinally, so this match keeps case despite Option Compare Text. Text
    ''' other than the two states maps to Disabled.
    ''' </summary>
    Private Function getEAIEnumByAdminState(ByVal p_stateStr As String) As GlobalConsts.eAdminState

        Try
            If Not p_stateStr Is Nothing Then
                If p_stateStr.Equals(GlobalConsts.WmuxEAIState_Enabled) Then
                    Return GlobalConsts.eAdminState.Enabled
                ElseIf p_stateStr.Equals(GlobalConsts.WmuxEAIState_Disabled) Then
                    Return GlobalConsts.eAdminState.Disabled
                End If
                Return GlobalConsts.eAdminState.Disabled
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return GlobalConsts.eAdminState.Disabled
        End Try

    End Function

    ''' <summary>
    ''' Select Case on strings follows Option Compare Text, so the match ignores case. Unmatched
    ''' text returns the zero value of eLanDesiredStatus, because result is never assigned.
    ''' </summary>
    Private Function CEMDesStatusEnumByName(ByVal Status As String) As eLanDesiredStatus
        Dim result As eLanDesiredStatus
        Select Case Status
            Case LanmeraLAN100_FD
                result = eLanDesiredStatus.Lan100FD
            Case LanmeraLAN10_FD
                result = eLanDesiredStatus.Lan10FD
            Case LanmeraLAN100_HD
                result = eLanDesiredStatus.Lan100HD
            Case LanmeraLAN10_HD
                result = eLanDesiredStatus.Lan10HD
            Case LanmeraLANAutoDetect
                result = eLanDesiredStatus.AutoDetect
            Case LanmeraLANDisabled
                result = eLanDesiredStatus.Disabled
            Case LanmeraLANAutoSense
                result = eLanDesiredStatus.AutoSense
            Case LanmeraLAN1G_FD
                result = eLanDesiredStatus.Lan1GFD
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Same mapping for failure actions, with four texts. Unmatched text gives the zero value of
    ''' eLanFAStatus.
    ''' </summary>
    Private Function CEMFAStatusEnumByName(ByVal Status As String) As eLanFAStatus
        Dim result As eLanFAStatus
        Select Case Status
            Case LanmeraLAN10_FD
                result = eLanFAStatus.Lan10FD
            Case LanmeraLAN10_HD
                result = eLanFAStatus.Lan10HD
            Case LanmeraLANNoAction
                result = eLanFAStatus.NoAction
            Case LanmeraLANDisabled
                result = eLanFAStatus.Disabled
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Snaps a frequency down onto the grid that starts at Low with step Increment. With Low
    ''' 5470000, Increment 5000 and Val 5807.3: 5807300 - 5470000 = 337300, \ 5000 gives 67, times
    ''' 5000 is 335000, and adding Low then dividing by 1000 gives 5805. On an exception Val is
    ''' returned unchanged.
    ''' </summary>
    Private Function GetValidValue(ByVal Val As Double) As Double
        Try
            GetValidValue = (Low + (CLng((Val * 1000) - Low) \ Increment) * Increment) / 1000
            Return GetValidValue
        Catch ex As Exception
            GetValidValue = Val
        End Try
    End Function

    Private Sub setCBWErrorIcon(ByVal p_errMessage As String)
        ' Nothing is ignored and "" clears the icon. The icon is set only while the bandwidth
        ' combo is visible.
        Try
            If (p_errMessage IsNot Nothing AndAlso epCfg IsNot Nothing) Then

                If (cmbCBWValues.Visible) Then
                    epCfg.SetError(cmbCBWValues, p_errMessage)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' On non-HR products with bandwidth support, the combo is filled from the reflection object's
    ''' bandwidth list and the unit's current bandwidth is selected. It returns True only when that
    ''' value is found, or on HR products, which have no combo.
    ''' </summary>
    Private Function loadCBWValues() As Boolean
        Try
            Dim status As Boolean = False
            Dim channelBandwidths As List(Of CCBWItemWrapper)
            Dim currentBWValue As Integer = 0

            If m_productID.IsHighResolution Then 'There is no combo box in this version
                Return True
            End If
            If m_productID.CBWSupported Then
                If m_ODUReflectionObjRef IsNot Nothing Then
                    'ODU
                    lblCBWName.Visible = True
                    channelBandwidths = m_ODUReflectionObjRef.AvailableChannelBandwidths
                    currentBWValue = m_ODUReflectionObjRef.CurrentChannelBandwidthValue

                    ' Dividing by 1000 gives a Double that is rounded into the Integer, so 20000
                    ' becomes 20.
                    currentBWValue = currentBWValue / 1000

                    If channelBandwidths IsNot Nothing AndAlso channelBandwidths.Count > 0 Then
                        If cmbCBWValues.Items.Count > 0 Then
                            cmbCBWValues.Items.Clear()
                        End If
                        For i As Integer = 0 To channelBandwidths.Count - 1
                            Dim value As Integer = channelBandwidths.Item(i).CBWValue
                            If GlobalMethods.IsNumeric(value) Then
                                cmbCBWValues.Items.Add(value)
                            End If
                        Next
                    End If

                    ' Items hold Integer values, so Contains compares with the Integer bandwidth.
                    ' When it is absent, nothing is selected, the label keeps its text and the
                    ' result is False.
                    If cmbCBWValues.Items IsNot Nothing AndAlso cmbCBWValues.Items.Contains(currentBWValue) Then
                        cmbCBWValues.SelectedItem = currentBWValue
                        Me.lblCBWValue.Text = currentBWValue.ToString()
                        status = True
                    End If

                    ' The combo is shown when more than one bandwidth is available. With one or
                    ' none, the read-only label is shown instead.
                    If m_ODUReflectionObjRef.AvailableChannelBandwidths IsNot Nothing AndAlso m_ODUReflectionObjRef.AvailableChannelBandwidths.Count > 1 Then
                        cmbCBWValues.Visible = True
                        lblCBWValue.Visible = False
                    Else
                        cmbCBWValues.Visible = False
                        lblCBWValue.Visible = True
                    End If
                End If
                ' The up-down's range tooltip depends on the bandwidth, so it is refreshed after
                ' the combo is filled.
                AdjustRangeTooltip(udSpecific)
            Else
                cmbCBWValues.Visible = False
                lblCBWValue.Visible = False
                lblCBWName.Visible = False
                status = False
            End If

            Return status
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Final handling for applying device parameters
    ''' </summary>
    ''' <remarks>
    ''' This last function makes the final decision:
    ''' 1. Should we restart the configuration sequence? if so - when?
    ''' 2. Should we do a resync (=this is a Lineofsight for MMDS) and perform restart
    ''' 3. Display progress bar during processes taking a long time (e.g. protection switch)
    ''' and apply during the progress bar time and return the rad to Operational mode?
    ''' 
    ''' After this line everytihng is sent to the unit.
    ''' This layer is above all others.
    ''' </remarks>
    Private Function SetInstallationAndSpecialConfiguration() As Boolean
        ' Runs after the writes. A reset waits m_WaitingTime, resets the unit, and then either
        ' enters installation mode when Resync is set or closes the form with Ignore. A resync
        ' alone enters installation mode. m_showPB resynchronizes behind a five-step progress bar,
        ' and a Tx power change alone just waits.
        Dim bReturn As Boolean = False
        Try
            ' if the unit requires reset
            If m_Reset Then
                ' m_WaitingTime is 100 after a hub or bridge change, or 2000 or 5000 after
                ' SetIPParams, whichever ran last.
                Sleep(m_WaitingTime)
                ' Reset the unit
                CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).ResetOdu()
                If Resync Then
                    MoveToInstallationMode()
                    Resync = False
                Else
                    ' The reset ends the session, so the form closes with Ignore and skips the
                    ' Closing question.
                    Me.DialogResult = Windows.Forms.DialogResult.Ignore
                    Me.Close()
                End If
            ElseIf Resync Then
                MoveToInstallationMode()
                Resync = False
            ElseIf m_showPB Then
                m_ODUReflectionObjRef.Resynchronize()
                RunProgressBar(GlobalResource.frmCnfgMilRTMsg_ChangingConfiguration, 5)
            ElseIf udTxPower.IsDirty Then
                Sleep(m_WaitingTime)
            End If
            bReturn = True
        Catch excep As Exception
            addToLog(excep.StackTrace, excep.Message)
            bReturn = False
        End Try
        Return bReturn
    End Function

    Private Function InstallationRequired() As Boolean
        Try
            Dim msg As String = ""
            Dim installation As Boolean
            Dim currBuzzerMode As GlobalConsts.BuzzerMode = GetBuzzerCurrentState()
            ' A buzzer in Auto or On counts as audible. When it is muted, the prompt below offers
            ' to turn it on.
            installation = (currBuzzerMode = GlobalConsts.BuzzerMode.Auto OrElse currBuzzerMode = GlobalConsts.BuzzerMode.On)

            ' The switch is refused while Apply is blocked, for FCC-restricted users, and when
            ' CanContinueInLocalMode refuses.
            If m_blockApply Then
                Return False
            ElseIf LocalProductId.IsFCCRestrictedUser Then
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestrictedOperation, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf Not CanContinueInLocalMode() Then
                Return False
            End If

            ' With the link down on an HR product, the BRS or HR control must be valid. Pending
            ' edits there must be applied with Yes, discarded and reloaded with No, or the switch
            ' cancelled.
            If BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.linkDown AndAlso LocalProductId.IsHighResolution Then
                If m_ctlBRSConfig IsNot Nothing Then
                    If Not (LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSValid OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsValid) Then
                        Return False
                    End If
                    If LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSDirty OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsDirty Then 'need aply new data
                        msg &= GlobalResource.frmCnfgMilRTMsg_FrequencyChanged
                        Select Case MessageBox.Show(msg, GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                            Case Windows.Forms.DialogResult.Yes
                                If LocalProductId.BRSSupported Then
                                    SetBRSValues()
                                Else
                                    SetHRValues()
                                End If
                                m_ctlBRSConfig_Changed()

                            Case Windows.Forms.DialogResult.No
                                InitHRData()
                                If Not (LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSValid OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsValid) Then Return False
                            Case Windows.Forms.DialogResult.Cancel
                                Return False
                        End Select
                    End If

                End If
                If m_ctlBRSConfig IsNot Nothing Then
                    ' The install prompt names the air frequency divided by 1000, with four
                    ' integer and two decimal digits, so 5805500 shows "5805.50".
                    Dim minFrequency As String = String.Format("{0:0000.00}", Convert.ToDouble(m_ctlBRSConfig.AirFrequency / 1000))
                    msg = String.Format(GlobalResource.frmCnfgMilRTMsg_EnterInstallAt, minFrequency)
                Else
                    msg = GlobalResource.frmCnfgMilRTMsg_EnterInstall
                End If

            Else
                msg = GlobalResource.frmCnfgMilRTMsg_EnterInstall
            End If
            ' With a muted buzzer the user can turn it to Auto and switch, switch without it, or
            ' cancel.
            If Not installation Then
                Select Case MessageBox.Show((msg & System.Environment.NewLine & System.Environment.NewLine & WmuxCommonCS.GlobalResource.frmCnfgMilRTMsg_BuzzerMuted), GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    Case Windows.Forms.DialogResult.Yes
                        SetBuzzerState(GlobalConsts.BuzzerMode.Auto)
                        Me.MoveToInstallationMode()
                    Case Windows.Forms.DialogResult.No
                        Me.MoveToInstallationMode()
                    Case Windows.Forms.DialogResult.Cancel
                        Return False
                End Select
            ElseIf MessageBox.Show((msg & System.Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE), GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Me.MoveToInstallationMode()
            Else
                Return False
            End If
            ' Every path returns False, including after MoveToInstallationMode, so Navigate then
            ' flips the Installation Mode button's pushed state.
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub FillBackTofactoryData()
        Try
            ' Products with back-to-factory support get the warning text, and the navigation label
            ' moves just below the toolbar.
            If m_productID.BackToFactorySupported Then
                lblNavigation.Top = tbOperations.Height + 2
                txtFactorySettings.Text = WmuxBTF_WARNING1 + Environment.NewLine + Environment.NewLine + WmuxBTF_WARNING3
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#Region "Handlers of this form only (no model in frmCnfgMilRT2000/GSS)"

    ''' <summary>Shows the unit's current Tx power beside the desired one.</summary>
    Private Sub updateTXCurrentValueDisplay()
        ' Shows the unit's current Tx power with a dBm suffix, so 17 becomes "17 dBm". Without a
        ' reflection object the label is left as it is.
        Try
            If m_ODUReflectionObjRef Is Nothing Then Return
            lblCurTxPowerVal.Text = m_ODUReflectionObjRef.TxPowerCurrentValue.ToString() & " dBm"
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>A changed desired Tx power enables Apply (after loading).</summary>
    Private Sub udTxPower_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udTxPower.ValueChanged
        Try
            ' Changes count only after loading and while m_AntennaManualChange is set, the same
            ' condition saveODUReflectorData needs to write Tx power.
            If Loaded AndAlso m_AntennaManualChange Then
                CleanErrors()
                cmdApply.Enabled = IsDirty()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>Entering the Tx power box shows its allowed range as a tooltip.</summary>
    Private Sub udTxPower_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles udTxPower.GotFocus
        Try
            ' The tooltip shows the allowed range, so Minimum -5 and Maximum 20 give "-5 - 20
            ' dBm".
            Information.SetToolTip(udTxPower, udTxPower.Minimum.ToString() & " - " & udTxPower.Maximum.ToString() & " dBm")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hub site sync on or off: the desired operating state can be chosen only while it is on;
    ''' the change enables Apply.
    ''' </summary>
    Private Sub chkHSSEnabled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHSSEnabled.CheckedChanged
        Try
            ' The desired state combo is usable only when the HSS box is both checked and enabled.
            ' On HSS2 products the HSS2 controls are hidden while the box is unchecked.
            cbxHSSOperStates.Enabled = chkHSSEnabled.Checked AndAlso chkHSSEnabled.Enabled
            If HSS2Supported Then Hide_HSS2(Not chkHSSEnabled.Checked)
            If Loaded Then
                CleanErrors()
                cmdApply.Enabled = IsDirty()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>A new desired HSS operating state enables Apply (after loading).</summary>
    Private Sub cbxHSSOperStates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxHSSOperStates.SelectedIndexChanged
        Try
            ' A new desired HSS state clears errors and re-evaluates Apply, but only after
            ' loading.
            If Loaded Then
                CleanErrors()
                cmdApply.Enabled = IsDirty()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

End Class
