' Handles the control events of the site configuration form and keeps its state in step with what
' the user edits. Change handlers run only once the Loaded flag is set. After each edit they clear
' errors and enable Apply only while IsDirty reports pending changes. Link state-machine
' transitions are moved onto the UI thread, then switch buttons and refresh dependent panels.
' Navigation tree selections pick tab pages, and the HSS choice is remembered in m_hssTabPage.
' Option Compare Text makes every string "=", "<>" and Select Case comparison here
' case-insensitive, but String.Equals calls stay ordinal.
Option Compare Text
#Region " Imports "
Imports WmuxCommonCS
Imports BraveRo.WinForm
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports System.Drawing
Imports SeltaVel.AppUtils
Imports BraveRo
Imports System.ComponentModel
#End Region

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region "Handlers"
#Region "Methods"
#Region "UI"
    Private Sub cbxChannel_NotFounded(ByVal value As String) Handles cbxChannel.NotFounded
        Try
            'In case the item does not exist, we assume a specific channel
            Dim txtValue As String = String.Empty
            Dim m_SelIdx As Integer = -1
            With cbxChannel
                If .Items.Count > 0 Then
                    ' The last entry is taken as the specific-channel choice; with an empty list
                    ' the combo is just cleared.
                    txtValue = CStr(.Items(cbxChannel.Items.Count - 1))
                    If GlobalMethods.IsNumeric(txtValue) Then
                        .Text = String.Empty
                    Else
                        .Text = txtValue
                        ' txtValue came from the list, so FindStringExact finds it and
                        ' SelectedIndex points at that same entry.
                        m_SelIdx = cbxChannel.FindStringExact(txtValue)
                        .SelectedIndex = m_SelIdx
                    End If
                Else
                    .Text = String.Empty
                End If
            End With

            ' Records the final combo text, blank or not, as the combo's initial value.
            cbxChannel.updateInitialValue(cbxChannel.Text)

            With udSpecific
                ' Visibility follows the final combo text, so the up-down is shown only when its
                ' value is set below.
                .Visible = (cbxChannel.Text <> String.Empty)
                If cbxChannel.Text <> String.Empty Then
                    ' Uses the current culture's number format.
                    Dim dblValue As Double = Convert.ToDouble(value)
                    ' Values above 1000 are scaled down by 1000, e.g. "5745" becomes 5.745, while
                    ' 5.8 passes unchanged; the result is then clamped to the up-down's
                    ' Minimum..Maximum.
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
                    ' Tag and the initial value are both set to the clamped value, not the raw
                    ' input.
                    .Tag = .Value
                    udSpecific.UpdateInitialValue(udSpecific.Value)
                End If
                ' Runs whether or not the up-down was shown.
                handleSpecificFreqReselection()
            End With

            setChannelUpDownBackColor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Snaps a value to the Low/Increment grid in thousandths. Example with Low=5725, Increment=5,
    ''' Val=5.7473: 5747.3-5725=22.3, CLng gives 22, 22\5=4, 4*5=20, (5725+20)/1000=5.745. CLng
    ''' rounds half to even before the integer division. Any exception, such as a zero Increment in
    ''' "\", makes the function return Val unchanged through the Catch.
    ''' </summary>
    Private Function GetValidValue(ByVal Val As Double) As Double
        Try
            GetValidValue = (Low + (CLng((Val * 1000) - Low) \ Increment) * Increment) / 1000
            Return GetValidValue
        Catch ex As Exception
            GetValidValue = Val
        End Try
    End Function

    'Handles the updown validation from the contingency selected
    Private Sub udSpecific_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udSpecific.ValueChanged
        Try
            ' Ignores changes made while the form is still loading, so filling the controls does
            ' not enable Apply.
            If Not Loaded Then
                Return
            End If

            CleanErrors()
            cmdApply.Enabled = IsDirty()
            Dim errorString As String = String.Empty

            ' When the text falls outside Low..High or off the Increment step, the error is
            ' cleared and the text is replaced with the snapped value rather than reported. The
            ' error is cleared in both branches.
            If Not CheckChannelRange(udSpecific.Text, errorString, Low, High, Increment) Then
                epCfg.SetError(udSpecific, "")
                udSpecific.Text = (GetValidValue(udSpecific.Value)).ToString
            Else
                epCfg.SetError(udSpecific, "")
            End If

            handleSpecificFreqReselection()
            Return
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return
        End Try
    End Sub
    ' This is just to clear the error provider as soon as something is changed
    Private Sub Ip_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFirstIp.TextChanged, txtFirstGateway.TextChanged, txtFirstSubnetMask.TextChanged
        Try
            ' These three boxes also feed SNMPTextChanged, which re-evaluates Apply; this handler
            ' only clears their error marks.
            If Loaded Then epCfg.SetError(sender, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the form's references and disposes the HSS status object. Each step runs once because
    ''' every field is set to Nothing afterwards. The Finally resets m_isCanceled even if a release
    ''' step throws.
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
    ''' A DialogResult of Ignore closes without a prompt. Otherwise pending changes ask the user: No
    ''' cancels the close, and Yes hides the form while the close continues and discards the
    ''' changes.
    ''' </summary>
    Private Sub frmCnfgMilRT_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            'In case the form is closed by an ALT-F4 event
            If Me.DialogResult <> Windows.Forms.DialogResult.Ignore AndAlso _
               Me.IsDirty Then
                If MessageBox.Show(frmCnfgMilRTMsg_ChangesNotApplied, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                    e.Cancel = True
                Else
                    'We hide the current form based on the user choice.
                    Me.Hide()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared refresh for the TDM, Ethernet and no-services transitions. It reloads the product INI
    ''' section into m_Info and rebuilds the inventory list.
    ''' </summary>
    Private Sub ServiceUpdated()

        Try

            'Refresh INI Section
            m_productID.Refresh()
            ' ReadINI runs after Refresh so it reads the reloaded section.
            m_productID.ReadINI(m_Info)
            RefreshInventoryList()

            ' In read-only mode the aging box is left as it is. Otherwise it is enabled only when
            ' an IDU object exists and its name is not Unknown, using a case-sensitive Equals.
            If Not BLCLAdapter.ReadOnlyMode Then

                'Enable AGING box only when we have connected the idu
                txtAging.Enabled = m_ODUReflectionObjRef.IDUObj IsNot Nothing AndAlso Not m_ODUReflectionObjRef.IDUObj.Name.Equals(Unknown)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Receives state-machine transitions, which may arrive off the UI thread. bUpdateGui decides
    ''' whether the HR, link lock, FCC DFS and HSS configurability refreshes run after the
    ''' event-specific work. Events not listed skip that refresh.
    ''' </summary>
    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

        Try

            ' Posts the same call back onto the UI thread with BeginInvoke and returns at once, so
            ' the rest of the method always runs on the form's thread.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New TransitionCompletedHandler(AddressOf TransitionCompleted), New Object() {sender, e})
                Exit Sub
            End If

            Dim bUpdateGui As Boolean = True

            Select Case CType(e.EventID, CBLStateMachine.EventID)

                Case CBLStateMachine.EventID.EIDLinkOff

                    ' A read-only community loses the link view entirely: disconnection is
                    ' applied, the DTC dialog is closed, VLAN and port buttons are disabled and
                    ' the later refresh is skipped. Other communities only get the clock button
                    ' back, and only outside read-only mode.
                    If Me.Community = eCommunityType.ReadOnlyCommunity Then
                        applyLinkDisconnection()
                        closeDTCDialog()
                        bUpdateGui = False
                        btnIduVLANConfiguration.Enabled = False
                        btnPortConnections.Enabled = False
                        btnDisableVlan.Enabled = False
                    Else
                        If Not BLCLAdapter.ReadOnlyMode Then
                            btnChangeDateTimeClock.Enabled = True
                        End If
                    End If
                    ' Both branches of link-off unlock link status and password UI changes;
                    ' link-on locks them again below.
                    enableLinkStatusUIChanges(True)
                    enableLinkPasswordUIChanges(True)

                Case CBLStateMachine.EventID.EIDLinkOn, CBLStateMachine.EventID.EIDLinkOn

                    ' Entering install mode resets m_moveToInstallModeCausedResynch before the
                    ' reconnection is applied.
                    If (Link.BasicDataObj.LinkStatus = eLinkStatus.InstallMode) Then
                        m_moveToInstallModeCausedResynch = False
                    End If

                    applyLinkReconnection()

                    If Not BLCLAdapter.ReadOnlyMode Then
                        btnChangeDateTimeClock.Enabled = True
                    End If

                    enableLinkStatusUIChanges(False)
                    enableLinkPasswordUIChanges(False)

                ' Losing the connection also disables the ODU VLAN button, which link-off leaves
                ' alone, and suppresses the refresh.
                Case CBLStateMachine.EventID.EIDConnectionOff
                    applyDeviceUnreachable()
                    closeDTCDialog()
                    bUpdateGui = False
                    btnIduVLANConfiguration.Enabled = False
                    btnPortConnections.Enabled = False
                    btnOduVLANConfiguration.Enabled = False
                    btnDisableVlan.Enabled = False

                Case CBLStateMachine.EventID.EIDTDMOn
                    ServiceUpdated()

                Case CBLStateMachine.EventID.EIDEthernetOn
                    'The current service was succesfully updated. 
                    ServiceUpdated()

                Case CBLStateMachine.EventID.EIDOperationModeChanged

                    ' Only events for this form's own community recompute the operating mode. The
                    ' stored mode is then used by the HSS configurability call at the end.
                    If (Community = e.Community) Then
                        m_unitOperatingState = determineUnitOperationMode()
                        hssSiteTabItemControl.HandleInstallModeVisibility(tbbtnInstallationMode, mnuActionsInstallationMode)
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
                hssSiteTabItemControl.SetHSSConfigurability(m_unitOperatingState)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' The aging box toggles between two number types. On focus, while it is IntegerNonNegative,
    ''' the first two characters are selected and DoEvents lets pending messages run. The box then
    ''' switches to Other, and LostFocus switches it back when the text is "--".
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

            If txtAging.Text = "--" Then
                txtAging.NumberType = NumericalTextBox.NumericalTypes.IntegerNonNegative
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' GetNodeAt returns Nothing over empty tree space, which clears the tooltip.
    ''' </summary>
    Private Sub tvwNavigation_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwNavigation.MouseMove

        Dim node As TreeNode = tvwNavigation.GetNodeAt(e.X, e.Y)

        ' m_lastHoveredNode holds the node last hovered. The tooltip is changed only when the mouse moves to a
        ' different node, not on every move.
        If (node IsNot m_lastHoveredNode) Then

            m_lastHoveredNode = node

            If (m_lastHoveredNode Is Nothing) Then
                Information.SetToolTip(tvwNavigation, "")
            Else
                Information.SetToolTip(tvwNavigation, node.Text)
            End If

        End If

    End Sub
#End Region
#End Region
#Region "Events"
#Region "UI"
    ''' <summary>
    ''' changeLinkPassword logs its own exceptions; the Boolean it returns is not used here.
    ''' </summary>
    Private Sub btnChangeLinkPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeLinkPassword.Click
        Try
            changeLinkPassword()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#Region "EAIEAO"
    ''' <summary>
    ''' The four EAI resize handlers keep each row's label, status label and text box at the height
    ''' of that row's mode combo.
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
    Private Sub cmbEAIInput1Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput1Mode.Resize
        Try
            lblEAIInput1.Height = cmbEAIInput1Mode.Height
            lblEAI1CurrentStatus.Height = cmbEAIInput1Mode.Height
            txtEAIInput1Text.Height = cmbEAIInput1Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub cmbEAIInput3Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput3Mode.Resize
        Try
            lblEAIInput3.Height = cmbEAIInput3Mode.Height
            lblEAI3CurrentStatus.Height = cmbEAIInput3Mode.Height
            txtEAIInput3Text.Height = cmbEAIInput3Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub cmbEAIInput4Mode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEAIInput4Mode.Resize
        Try
            lblEAIInput4.Height = cmbEAIInput4Mode.Height
            lblEAI4CurrentStatus.Height = cmbEAIInput4Mode.Height
            txtEAIInput4Text.Height = cmbEAIInput4Mode.Height
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Shared change handler for nearly every editable control. While Loaded, it runs the side
    ''' effects tied to a few senders, updates the recommendation text for V3, clears errors and
    ''' recomputes Apply. udSpecific is wired here through TextChanged and also has its own
    ''' ValueChanged handler, so one edit can run handleSpecificFreqReselection from both.
    ''' </summary>
    Private Sub SNMPTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        udSpecific.TextChanged, txtAging.TextChanged, optODUModeHub.CheckedChanged, optODUModeBridge.CheckedChanged, _
        cmbEAIInput1Mode.SelectedIndexChanged, cmbEAIInput2Mode.SelectedIndexChanged, txtEAIInput2Text.TextChanged, txtEAIInput1Text.TextChanged, _
        cbxFMPort3.SelectedIndexChanged, cbxDesiredPort3.SelectedIndexChanged, cbxFMPort1.SelectedIndexChanged, cbxFMPort2.SelectedIndexChanged, _
        cbxDesiredPort1.SelectedIndexChanged, cbxDesiredPort2.SelectedIndexChanged, cbxChannel.SelectedIndexChanged, cmbCBWValues.SelectedIndexChanged, _
        txtSSId.TextChanged, cmbEAIInput3Mode.SelectedIndexChanged, cmbEAIInput4Mode.SelectedIndexChanged, txtEAIInput4Text.TextChanged, txtEAIInput3Text.TextChanged, _
        cbxMIR.SelectedIndexChanged, udSpecificMIR.ValueChanged, udSpecificMIR.TextChanged, chkLinkLock.CheckedChanged, rbtnSlave.CheckedChanged, rbtnMaster.CheckedChanged, _
        chbIDUDetectionEnabled.CheckedChanged, txtSysName.TextChanged, txtSysContact.TextChanged, txtSysLocation.TextChanged, ctlTxPowerAntenna.Changed, _
        txtFirstIp.TextChanged, txtFirstGateway.TextChanged, txtFirstSubnetMask.TextChanged, m_VLANEnabled.CheckedChanged, m_VLANPriority.TextChanged, m_VLANId.TextChanged, _
        udDTOffset.ValueChanged, udDTOffset.TextChanged, txtDTNTP.TextChanged, chkTelnetProtocol.CheckedChanged, _
        cbxDesiredPortSFP.SelectedIndexChanged, cbxFMPortSFP.SelectedIndexChanged, chkWiSupport.CheckedChanged, _
        hssSiteTabItemControl.DirtyChaged, falseRadarTabItemControl.DirtyChanged, rbtnV1V3.CheckedChanged, rbtnV3.CheckedChanged, rbtnV1.CheckedChanged

        Try
            If Loaded Then

                If ((sender Is cbxChannel) OrElse (sender Is udSpecific)) Then
                    handleSpecificFreqReselection()
                End If

                If sender Is optODUModeHub OrElse sender Is optODUModeBridge Then
                    ' Switching the ODU between hub and bridge sets m_WaitingTime to 100.
                    m_WaitingTime = 100
                End If

                ' A channel bandwidth change updates the range tooltip shown on the
                ' specific-channel up-down.
                If sender Is cmbCBWValues Then
                    AdjustRangeTooltip(udSpecific)
                End If

                rtxtRecomendation.Visible = rbtnV3.Checked

                CleanErrors()
                cmdApply.Enabled = IsDirty()

            End If

            ' VLAN config
            If (sender Is m_VLANId) OrElse (sender Is m_VLANPriority) Then

                epCfg.SetError(sender, "")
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
                epCfg.SetError(sender, "")
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub udSpecific_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udSpecific.EnabledChanged

        Try
            ' The up-down's back colour depends on its Enabled state, so it is recomputed each
            ' time that state changes.
            setChannelUpDownBackColor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
#Region "Menu"
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Giving the button focus first makes the control being edited raise its leave and
        ' validation events before the values are read.
        CType(sender, Button).Focus()
        ' ApplyValues runs only while Apply is enabled. A failed apply sets DialogResult to None,
        ' which keeps the dialog open; otherwise Close raises the Closing prompt logic.
        If cmdApply.Enabled = True AndAlso Not ApplyValues(Nothing, Nothing) Then
            Me.DialogResult = DialogResult.None
        Else
            Me.Close()
        End If

    End Sub
    'Page Navigation. Focus on the active page
    Private Sub tvwNavigation_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwNavigation.AfterSelect

        Try
            ' Ampersands are doubled so the label shows them literally instead of treating them as
            ' mnemonic markers.
            lblNavigation.Text = " " & e.Node.Text.Replace("&", "&&")
            lblNavigation.ImageIndex = e.Node.ImageIndex

            ' The node Tag must hold an eNodesNames member name. Any other tag makes Enum.Parse
            ' throw, and the exception is logged with no tab change.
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
                    ' While applying is blocked, the previously chosen HSS page is shown again.
                    ' Otherwise the page depends on HSS availability and is remembered for that
                    ' case.
                    If m_blockApply Then
                        tabsSite.SelectedTab = m_hssTabPage
                    Else
                        If (hssSiteTabItemControl.IsHssAvailable) Then
                            tabsSite.SelectedTab = tpHubSiteSync
                            m_hssTabPage = tpHubSiteSync
                        Else
                            tabsSite.SelectedTab = tpNotSupported
                            m_hssTabPage = tpNotSupported
                        End If
                    End If

                ' The Tx power and radar pages replace the node text in the header with fixed
                ' titles.
                Case UIConsts.eNodesNames.eTxPower
                    tabsSite.SelectedTab = tpTxPowerAntenna
                    lblNavigation.Text = " " & frmAntenna2000Title

                Case UIConsts.eNodesNames.eServices
                    tabsSite.SelectedTab = tpAdvServices

                Case UIConsts.eNodesNames.eRadar
                    tabsSite.SelectedTab = tpAdvRadar
                    lblNavigation.Text = " " & FalseRadarTitle
            End Select

            ' When the last top-level node has the frmOptionsTxt_TP2 text (case-insensitive here),
            ' its last child is scrolled into view.
            If (tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = frmOptionsTxt_TP2) Then
                tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' The Finally returns focus to the tree even when the selection failed.
            tvwNavigation.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Focus that lands on the tab control or tbOperations is pushed back to the navigation tree,
    ''' so keyboard navigation stays in the tree.
    ''' </summary>
    Private Sub tabsSite_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles tabsSite.GotFocus, tbOperations.GotFocus
        Try
            tvwNavigation.Focus()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuAppHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
        Try
            HelpUtility.ShowContextHelp(Me.Owner, False)
        Catch ex As Exception
            ' Any failure opening help is reported with the help path rather than logged.
            MessageBox.Show(Me, frmMDIMsg_CannotOpenFile & Environment.NewLine & HelpUtility.HelpPath, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
#End Region
#End Region
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gate read by the change handlers; until it is set, their dirty tracking and error clearing
    ''' do nothing.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return m_Loaded
        End Get
        Set(ByVal value As Boolean)
            m_Loaded = value
        End Set
    End Property

    Public ReadOnly Property Community() As eCommunityType
        Get
            Return m_community
        End Get
    End Property
#End Region

#Region "Community"
    ''' <summary>
    ''' The site passed to the community dialog is the system location text, with Nothing or "" both
    ''' sent as "". The dialog is modal and is disposed once it closes.
    ''' </summary>
    Private Sub btnChangeCommunity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeCommunity.Click
        Try
            Dim site As String = ""
            site = txtSysLocation.Text
            If site Is Nothing OrElse site.Equals("") Then
                site = ""
            End If

            Dim frm As New frmCommunity(m_community, False, False, site, "")
            frm.ShowDialog()
            frm.Dispose()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Ethernet status"
    ''' <summary>
    ''' Maps a desired-status display string to its enum value. Matching is case-insensitive under
    ''' Option Compare Text. A string matching none of the eight names returns the enum's zero
    ''' value.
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
    ''' Same mapping for the four fail-action strings; unmatched input also returns the enum's zero
    ''' value.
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
#End Region

#Region "Methods"
#Region "UI"
    ''' <summary>
    ''' Opens the link password wizard modally and returns whether it reports a successful change.
    ''' adminCapable is always False here. A missing MAC is passed as "". The result is read before
    ''' the dialog is disposed and the field cleared, and any exception returns False.
    ''' </summary>
    Private Function changeLinkPassword() As Boolean

        Dim success As Boolean

        Try

            Dim adminCapable As Boolean = False
            Dim site As String = ""
            Dim encryptedMacAddress As String = ""

            site = txtSysLocation.Text
            If (site Is Nothing) Then
                site = ""
            End If
            If (m_encryptedMACAddress IsNot Nothing) Then
                encryptedMacAddress = m_encryptedMACAddress
            Else
                encryptedMacAddress = ""
            End If

            Me.m_frmLinkPassword = New WmuxWizard.frmLinkPassword(Link.BLCLAdapter, m_community, site, adminCapable, encryptedMacAddress)

            m_frmLinkPassword.ShowDialog()

            success = m_frmLinkPassword.ChangedSuccessfully()

            m_frmLinkPassword.Dispose()
            m_frmLinkPassword = Nothing

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            success = False
        End Try

        Return success

    End Function
    ''' <summary>
    ''' Encrypts the given MAC with CAESCrypto and stores it for changeLinkPassword. Nothing or ""
    ''' leave the stored value untouched, as does an encryption result of Nothing. The ByRef
    ''' argument is only read.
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

#End Region
#End Region
End Class
