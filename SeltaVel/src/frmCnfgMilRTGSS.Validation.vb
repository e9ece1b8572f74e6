' Localizes the tab and navigation-tree captions, validates the form before applying, detects
' unsaved changes and writes the Tx ratio and Tx phase back to the device reflector. validateForm
' runs its checks in a fixed order, and each check shares one error control and one message by
' reference. The first failure stops the run, and the Finally block then moves the user to the bad
' control, using ControlTab and TabContainer to find its tab page. m_currentTxRatio is set by
' InitAtddControl and SetTxRatio and read by IsATTDValid, and m_setPhaseRequired is set by
' InitTxPhase and SetTxRatio. Option Compare Text makes the string "=" comparisons below, such as
' Text = "" and the "<NoFile>" check, case-insensitive.
Option Compare Text

Imports BraveRo.UIConsts
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxDALIntefaces
Imports WmuxDALCommon

Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region "Variables"
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on this field receive its events, and
    ''' assigning a new instance moves those handlers to it.
    ''' </summary>
    Private WithEvents frmHostIpInstance As frmHostIP

#End Region


#Region "Private Methods"
#Region "Form initialization"

    ''' <summary>
    ''' Uses the same resource strings as InitTreeViewNodesTexts; validateForm finds the tree node
    ''' by a tab page's Text, so tab and node captions must stay equal.
    ''' </summary>
    Private Sub InitTabPageName()
        Try
            tpSystem.Text = GlobalResource.LinkWizTxt_wpSystemHeading
            tpHubSiteSync.Text = GlobalResource.frmCnfgMilRTMsg_GSSHeading
            tpManagement.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement
            tpInventory.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory
            tpSecurity.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity
            tpDTClock.Text = GlobalResource.genDateTime
            tpAdvanced.Text = GlobalResource.frmOptionsTxt_TP2
            tpAdvOperations.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the tree recursively, descending only into nodes that have children. Each node's Tag
    ''' must hold the exact name of an eNodesNames member, because Enum.Parse throws on any other
    ''' text and Tag.ToString throws on Nothing; there is no Try here, so the exception reaches the
    ''' caller. A parsed name with no Case keeps its existing text.
    ''' </summary>
    Private Sub InitTreeViewNodesTexts(ByRef p_nodes As TreeNodeCollection)
        For Each node As TreeNode In p_nodes
            Dim nodeName As eNodesNames = CType([Enum].Parse(GetType(eNodesNames), node.Tag.ToString), eNodesNames)
            Select Case nodeName
                Case eNodesNames.eOperations
                    node.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations
                Case eNodesNames.eAdvanced
                    node.Text = GlobalResource.frmOptionsTxt_TP2
                Case eNodesNames.eSystem
                    node.Text = GlobalResource.LinkWizTxt_wpSystemHeading
                Case eNodesNames.eManagement
                    node.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement
                Case eNodesNames.eDateTime
                    node.Text = GlobalResource.genDateTime
                Case eNodesNames.eInventory
                    node.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory
                Case eNodesNames.eSecurity
                    node.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity
                Case eNodesNames.eGSS
                    node.Text = GlobalResource.frmCnfgMilRTMsg_GSSHeading
            End Select

            If node.Nodes.Count > 0 Then
                InitTreeViewNodesTexts(node.Nodes)
            End If
        Next
    End Sub
#End Region

#Region "Validations"

    ''' <summary>
    ''' On failure, IsIpParamsValid reports the bad field through objParamsError: 0 for the IP, 1
    ''' for the mask and 2 for the gateway.
    ''' </summary>
    Private Function isIPValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            isIPValid = True
            ' Starts at -1 so that if the validator leaves it alone, no control is chosen; the
            ' caller's control then stays Nothing and validateForm highlights nothing.
            Dim objParamsError As Integer = -1
            p_errMessage = ""

            If Not (CValidateIPs.IsIpParamsValid(txtFirstIp.Text, m_GSSReflectionObjRef.IPParamsObj.OppositeIP, _
                                                txtFirstSubnetMask.Text, txtFirstGateway.Text, True, p_errMessage, objParamsError, False)) _
                Then

                Select Case objParamsError
                    Case 0
                        p_selectedControl = Me.txtFirstIp
                    Case 1
                        p_selectedControl = Me.txtFirstSubnetMask
                    Case 2
                        p_selectedControl = Me.txtFirstGateway
                    Case -1

                End Select
                isIPValid = False
            Else
                isIPValid = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    'Returnes False if Text box is empty or containing wrong characters/
    Private Function IsTextValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String, ByVal avoidSSIDEmptyValidation As Boolean) As Boolean
        ' The empty check is skipped for disabled controls and for the contact and name boxes,
        ' while the ';' check applies to every control passed in. avoidSSIDEmptyValidation is not
        ' read.
        Try
            IsTextValid = True
            p_errMessage = ""
            If (p_selectedControl.Text = "") AndAlso (p_selectedControl.Enabled) AndAlso (p_selectedControl IsNot txtSysContact) AndAlso (p_selectedControl IsNot txtSysName) Then
                'Empty text.
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                p_selectedControl.Focus()
                Return False
            ElseIf p_selectedControl.Text.IndexOf(";") <> -1 Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_WrongCharacter + " ';'"
                p_selectedControl.Focus()
                Return False
            End If
            ' Because the parameter is ByRef, success clears the caller's error control, so a
            ' later check in validateForm starts with no control marked.
            p_selectedControl = Nothing
            p_errMessage = ""
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Every check uses the same objErrorControl and p_errMessage, and the first one that fails
    ''' returns False. If an exception is caught, the function ends without a Return and yields
    ''' False, and the Finally block still runs with the last isValidText value.
    ''' </summary>
    Private Function validateForm() As Boolean

        Dim tabIndex As Integer = -1
        Dim objErrorControl As Control = Nothing
        Dim selectedNode As TreeNode = Nothing

        Dim isValidText As Boolean = False

        Dim p_errMessage As String = ""
        Dim avoidSSIDEmptyValidation As Boolean = False

        Try

            CleanErrors()
            isValidText = isIPValid(objErrorControl, p_errMessage)
            If Not isValidText Then Return False

            ' txtSysLocation is the only text box checked by IsTextValid in this sequence.
            objErrorControl = Me.txtSysLocation
            isValidText = IsTextValid(objErrorControl, p_errMessage, avoidSSIDEmptyValidation)
            If Not isValidText Then Return False


            isValidText = isDTCValid(objErrorControl, p_errMessage)
            If Not isValidText Then Return False

            isValidText = IsATTDValid(objErrorControl, p_errMessage)
            If Not isValidText Then Return False

            ' Only the controls on the System tab page are checked for Unicode content.
            isValidText = m_Regional.ValidateUnicode(Me.tpSystem.Controls, objErrorControl, p_errMessage, Me)
            If Not isValidText Then Return False

            isValidText = isVLANValid(objErrorControl, p_errMessage)
            If Not isValidText Then Return False

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        Finally
            ' Runs only when a check failed and named a control. It re-enables the form and resets
            ' the cursor so the user can edit the field, selects the tab page returned by
            ' ControlTab, sets the error provider message and focuses the control.
            If Not isValidText AndAlso objErrorControl IsNot Nothing Then
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                tabIndex = ControlTab(objErrorControl)
                selectedNode = FindNode(tabsSite.TabPages(tabIndex).Text, tvwNavigation.Nodes)

                tabsSite.SelectedIndex = tabIndex
                epCfg.SetError(objErrorControl, p_errMessage)
                ' Climbs to the nearest TabPage whose parent is a TabControl and selects it. This
                ' brings a page inside a nested TabControl into view, while tabsSite.SelectedIndex
                ' above selects the outer page.
                Dim selectedTabPage As Control = objErrorControl.Parent
                While selectedTabPage IsNot Nothing
                    If TypeOf selectedTabPage Is TabPage AndAlso TypeOf selectedTabPage.Parent Is TabControl Then
                        CType(selectedTabPage.Parent, TabControl).SelectedTab = CType(selectedTabPage, TabPage)
                        Exit While
                    End If
                    selectedTabPage = selectedTabPage.Parent
                End While
                If selectedNode IsNot Nothing Then tvwNavigation.SelectedNode = selectedNode
                objErrorControl.Focus()

            End If
        End Try
    End Function

    ''' <summary>
    ''' m_blockApply forces False whatever has changed. An exception is logged and the function
    ''' yields False.
    ''' </summary>
    Private Function IsDirty() As Boolean
        Try
            If m_blockApply Then Return False

            If txtSysName.IsDirty Then Return True
            If txtSysContact.IsDirty Then Return True
            If txtSysLocation.IsDirty Then Return True

            'System Tab
            If txtFirstIp.IsDirty Then Return True
            If txtFirstSubnetMask.IsDirty Then Return True
            If txtFirstGateway.IsDirty Then Return True

            'DT
            If txtDTNTP.IsDirty Then Return True
            If udDTOffset.IsDirty Then Return True
            'Isolate VLAN
            If m_VLANInitiated Then
                If m_VLANEnabled.IsDirty OrElse (m_VLANEnabled.Checked AndAlso _
                    (m_VLANId.IsDirty OrElse _
                    m_VLANPriority.IsDirty)) Then
                    Return True
                End If

            End If 'VLAN enabled
            'Hub Site Sync
            If HSSRFPDirty Then Return True

            'Telnet Protocol
            If chkTelnetProtocol.IsDirty Then Return True

            'Services - ATDD
            If ctlATDD.IsDirty Then Return True

            'TxPhase
            If rdbNormalPhase.IsDirty OrElse rdbShiftedPhase.IsDirty Then Return True
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Asks the user to confirm only when the ATDD control has changed. The base message is chosen
    ''' by whether m_currentTxRatio equals 500. In both cases a value outside the sub-limits
    ''' replaces it with a formatted message naming criticalParam. Answering No fails validation and
    ''' marks ctlATDD as the error control.
    ''' </summary>
    Private Function IsATTDValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        IsATTDValid = True
        If ctlATDD.IsDirty Then
            Dim atddMsgText As String = GlobalResource.genMsg_ATDD_CHANGED_TO_STDD
            Dim criticalParam As String = String.Empty
            If m_currentTxRatio = 500 Then
                atddMsgText = GlobalResource.genMsg_ATDD_CHANGED_TO_NOT_STDD
                If ctlATDD.IsOutsideSubLimits(criticalParam) Then
                    atddMsgText = String.Format(GlobalResource.genMsg_AtddChange_StddToFatddOutOfLimits, criticalParam)
                End If
            Else
                If ctlATDD.IsOutsideSubLimits(criticalParam) Then
                    atddMsgText = String.Format(GlobalResource.genMsg_AtddChange_StddToFatddOutOfLimits, criticalParam)
                End If
            End If

            If MessageBox.Show(atddMsgText + Environment.NewLine + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE, GlobalResource.CPagePanelServicesTxt_lblServices, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                IsATTDValid = False
            End If
        End If
        If Not IsATTDValid Then p_selectedControl = ctlATDD
    End Function

#End Region

#Region "Form Initiation Methods"
    ''' <summary>
    ''' The control is reset before InitData, and the panel is shown only when InitData returns
    ''' True. m_currentTxRatio is taken from the reflector even when the panel stays hidden.
    ''' </summary>
    Private Sub InitAtddControl()
        Try
            ' Prior to setting data information, we must clear the control controls containter -
            ctlATDD.ResetData()

            If ctlATDD.InitData(False, LocalDeviceReflector.AtddMasterObj,
                                String.Empty, String.Empty, True, True, True, False) Then
                pnlAtddControlGss.Visible = True
            End If

            m_currentTxRatio = LocalDeviceReflector.AtddMasterObj.Current

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the radio button matching the device's phase and records it as the initial value, so
    ''' IsDirty starts False. If the phase is neither value, no button is checked.
    ''' </summary>
    Private Sub InitTxPhase()
        Try
            If LocalDeviceReflector Is Nothing Then Exit Sub
            If CType(LocalDeviceReflector, CGSSReflection).GSSTxPhase = GlobalConsts.eTxPhase.GSS_SHIFTED Then
                rdbShiftedPhase.Checked = True
                rdbShiftedPhase.UpdateInitialValue(True)
            End If
            If CType(LocalDeviceReflector, CGSSReflection).GSSTxPhase = GlobalConsts.eTxPhase.NORMAL_PHASE Then
                rdbNormalPhase.Checked = True
                rdbNormalPhase.UpdateInitialValue(True)
            End If
            m_setPhaseRequired = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When the phase buttons changed and ATDD is configured, a Shifted choice returns True at
    ''' once, so the ratio is not written. Otherwise SetTxPhase writes the phase first and
    ''' m_setPhaseRequired is cleared, though SetTxPhase's result is ignored. A DesiredValue of -1
    ''' skips the ratio write. After a successful write, the control's initial value and
    ''' m_currentTxRatio are updated, so the next IsATTDValid uses the new ratio. An exception
    ''' yields False.
    ''' </summary>
    Friend Function SetTxRatio() As Boolean
        Try
            Dim isSet As Boolean = True
            Dim newRatio As Integer = 0
            m_setPhaseRequired = True
            If rdbShiftedPhase.IsDirty OrElse rdbNormalPhase.IsDirty Then
                If ctlATDD.IsATTDConfigured Then
                    If rdbShiftedPhase.Checked Then
                        Return True
                    End If
                    SetTxPhase()
                    m_setPhaseRequired = False
                End If
            End If
            If ctlATDD.IsDirty Then
                If ctlATDD.DesiredValue <> -1 Then
                    LocalDeviceReflector.AtddDesiredMaster = ctlATDD.DesiredValue
                    newRatio = ctlATDD.DesiredValue
                    isSet = LocalDeviceReflector.setObjData()
                    If isSet Then
                        ctlATDD.UpdateInitialValue()
                        m_currentTxRatio = newRatio
                    End If
                End If
            End If
            Return isSet
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' When Shifted is checked while ATDD is configured, the buttons are set back to the
    ''' reflector's current phase, nothing is written and the result is True.
    ''' </summary>
    Friend Function SetTxPhase() As Boolean
        Try
            Dim isSet As Boolean = True
            If rdbShiftedPhase.Checked AndAlso ctlATDD.IsATTDConfigured Then
                If CType(LocalDeviceReflector, CGSSReflection).GSSTxPhase = GlobalConsts.eTxPhase.GSS_SHIFTED Then
                    rdbShiftedPhase.Checked = True
                Else
                    rdbNormalPhase.Checked = True
                End If
                Return True
            End If

            ' isSet stays True when neither button changed, so the block below still records the
            ' current checks as initial values.
            If rdbShiftedPhase.IsDirty OrElse rdbNormalPhase.IsDirty Then
                If rdbShiftedPhase.Checked Then
                    CType(LocalDeviceReflector, CGSSReflection).GSSTxPhase = GlobalConsts.eTxPhase.GSS_SHIFTED
                End If
                If rdbNormalPhase.Checked Then
                    CType(LocalDeviceReflector, CGSSReflection).GSSTxPhase = GlobalConsts.eTxPhase.NORMAL_PHASE
                End If
                isSet = LocalDeviceReflector.setObjData()
            End If
            If isSet Then
                rdbShiftedPhase.UpdateInitialValue(rdbShiftedPhase.Checked)
                rdbNormalPhase.UpdateInitialValue(rdbNormalPhase.Checked)
            End If
            Return isSet
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' TabContainer returns the nearest TabPage ancestor, or the form. If that page is not directly
    ''' in tabsSite, its grandparent is tried. For example, for a control on page P of TabControl T,
    ''' which sits on page Q of tabsSite, Holder is P, P.Parent is T and T.Parent is Q, so the
    ''' result is Q's index. When Holder is the form, the result is -1.
    ''' </summary>
    Private Function ControlTab(ByRef Cntrl As System.Windows.Forms.Control) As Integer
        Dim Holder As Control = Nothing

        Try
            TabContainer(Cntrl, Holder)
            If Not Holder Is Nothing Then
                ControlTab = tabsSite.TabPages.IndexOf(Holder)
                If ControlTab = -1 AndAlso Holder.Parent IsNot Nothing AndAlso Holder.Parent.Parent IsNot Nothing Then
                    ControlTab = tabsSite.TabPages.IndexOf(Holder.Parent.Parent)
                End If
            Else
                ControlTab = -1
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        Finally
            Holder = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Recurses up the parent chain. It stops at the first parent that is a TabPage and returns
    ''' that page. It returns the form when the chain reaches the form or a control with no parent.
    ''' Exceptions are logged, leaving tabControl unchanged.
    ''' </summary>
    Private Sub TabContainer(ByRef Ctrl As System.Windows.Forms.Control, ByRef tabControl As System.Windows.Forms.Control)
        Dim Holder As Control
        Try
            If Ctrl.Parent IsNot Nothing Then
                If Not TypeOf Ctrl.Parent Is TabPage Then
                    If Ctrl.Parent IsNot Me Then
                        Holder = Ctrl.Parent
                        Call TabContainer(Holder, tabControl)
                        Ctrl.Parent = Holder
                    Else
                        tabControl = Me
                        Exit Sub
                    End If
                Else
                    tabControl = Ctrl.Parent
                    Exit Sub
                End If
            Else
                tabControl = Me
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitHelpMenu()
        Try
            ' The "<NoFile>" value hides only the application help item and leaves mnuHelp as it
            ' is. An existing file shows both items and sets the caption, and a missing file hides
            ' both.
            If HelpUtility.HelpPath = "<NoFile>" Then
                Me.mnuAppHelp.Visible = False
            ElseIf IO.File.Exists(HelpUtility.HelpPath) Then
                Me.mnuAppHelp.Visible = True
                Me.mnuHelp.Visible = True
                Me.mnuAppHelp.Text = GlobalConsts.SeltaVelName & " " & GlobalResource.genTxt_mnuHelp & "..."
            Else
                Me.mnuAppHelp.Visible = False
                Me.mnuHelp.Visible = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

#End Region

End Class
