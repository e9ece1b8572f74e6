' Validates, tracks and applies edits on the unit configuration form. validateForm runs a fixed
' chain of checks and stops at the first failure. Each check reports the failing control and a
' message through the shared selected and errMessage variables, and the Finally block uses them to
' switch the tab strip and navigation tree to that control and show the error. The Init*PageData
' routines load values from the unit reflection object and record each one with
' updateInitialValue, and IsDirty polls the controls' IsDirty flags to decide whether anything
' changed. The buzzer and installation-mode routines write a value to the same reflection object
' with setObjData and update the interface only when the write succeeds. Option Compare Text makes
' the = string comparisons here case-insensitive.
Option Compare Text
Imports System.ComponentModel
Imports System.Resources
Imports System.Threading
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo
Imports BraveRo.WinForm

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region "Functions"

    ''' <summary>
    ''' Checks one text control against three rules and stops at the first broken one, setting
    ''' p_errMessage and focusing the control. The rules are: no empty text, no semicolon, and no
    ''' comma or percent in the four EAI input boxes. Because the control is passed ByRef, a failure
    ''' leaves the caller's variable pointing at the bad control, while success sets it to Nothing.
    ''' validateForm's Finally block relies on this to decide what to highlight.
    ''' </summary>
    Private Function IsTextValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String, avoidSSIDEmptyValidation As Boolean) As Boolean

        Try

            Dim isValid As Boolean = True
            p_errMessage = ""

            ' Empty text fails only for enabled controls other than the system contact and system
            ' name boxes, which may stay blank. Under VB string comparison, a Nothing text also
            ' equals "".
            If p_selectedControl.Text = "" AndAlso p_selectedControl.Enabled AndAlso _
                (p_selectedControl IsNot txtSysContact) AndAlso (p_selectedControl IsNot txtSysName) Then
                ' Only the SSID box can escape the empty rule, and only when the caller passes
                ' avoidSSIDEmptyValidation True. For example, an empty enabled txtSSId with the
                ' flag False gets the fill-the-field message and returns False.
                If Not p_selectedControl Is txtSSId OrElse avoidSSIDEmptyValidation = False Then
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                    p_selectedControl.Focus()
                    Return False
                End If
            End If
            ' The semicolon rule applies to every control checked here, including those allowed to
            ' be empty; IndexOf returns -1 when the character is absent.
            If p_selectedControl.Text.IndexOf(";") <> -1 Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_WrongCharacter + " ';'"
                p_selectedControl.Focus()
                Return False
            End If
            ' The EAI input texts get an extra rule: a comma or percent sign anywhere in the text
            ' is rejected with a message naming both characters.
            If p_selectedControl Is txtEAIInput1Text OrElse p_selectedControl Is txtEAIInput2Text OrElse p_selectedControl Is txtEAIInput3Text OrElse p_selectedControl Is txtEAIInput4Text Then
                If p_selectedControl.Text.IndexOf(",") <> -1 OrElse (p_selectedControl.Text.IndexOf("%") <> -1) Then
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_WrongCharacter + " ', %'"
                    p_selectedControl.Focus()
                    Return False
                End If
            End If

            ' Clearing the ByRef control on success is what stops the caller from highlighting a
            ' field that passed.
            p_selectedControl = Nothing
            p_errMessage = ""
            Return isValid
        Catch ex As Exception
            ' An exception is logged and reported as invalid; in that case p_selectedControl still
            ' holds the control the caller passed.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Runs every check in a fixed order and returns True only if all of them pass. The first
    ''' failing helper leaves selected and errMessage set, and the Finally block then shows that
    ''' error. Later checks run only after the earlier ones pass, so a user fixes errors one at a
    ''' time in this order.
    ''' </summary>
    Private Function validateForm() As Boolean
        Dim tabIndex As Integer = -1
        Dim selected As Control = Nothing
        Dim tn As TreeNode = Nothing
        Dim lastTabText As String
        Dim errMessage As String = ""
        Dim isValid As Boolean = False
        ' This flag is raised at two points below. It controls whether isSSIDValid is skipped, and
        ' it is also passed to IsTextValid.
        Dim avoidSSIDEmptyValidation As Boolean = False

        Try
            CleanErrors()
            'Checking of Duplicated IP Address
            isValid = isBridgingValid(selected, errMessage)
            If Not isValid Then
                Return False
            End If

            isValid = isIPValid(selected, errMessage)
            If Not isValid Then
                Return False
            End If

            'Start VWA2 TX Power
            If m_productID.TxPowerSupported Then
                ' TX power is checked only on products that report TxPowerSupported.
                isValid = isTxPowerValid(selected, errMessage)
                If Not isValid Then
                    Return False
                End If
            End If
            'End VWA2 Power

            If Not Link.LocalProductId.IsHighResolution Then

                ' High-resolution units skip both the channel and the CBW checks; CBW is checked
                ' only when CentralFrequencySupported is also set.
                isValid = isChannelValid(selected, errMessage)
                If Not isValid Then
                    Return False
                End If

                'Changing CBW in Installation Mode
                If CentralFrequencySupported Then
                    isValid = IsCBWValid()
                    If Not isValid Then
                        Return False
                    End If
                End If
            End If

            'If LABEL AP, dont validate SSID
            If Not Link.LinkManager.LinkAvailable AndAlso m_unitOperatingState = GlobalConsts.eUnitOperationStates.InstallationMode AndAlso txtSSId.Text = "" Then
                ' With no link available, in installation mode, and with an empty SSID box, the
                ' empty-SSID check is turned off.
                avoidSSIDEmptyValidation = True
            End If

            ' BRS products validate their BRS settings only when those are dirty. Other products
            ' validate the high-resolution settings of the same control only if they are
            ' high-resolution and dirty. Products that are neither skip both checks.
            If Link.LocalProductId.BRSSupported Then
                If m_ctlBRSConfig.IsBRSDirty Then
                    isValid = isBRSValid(selected, errMessage)
                    If Not isValid Then
                        Return False
                    End If
                End If
            Else
                If Link.LocalProductId.IsHighResolution Then
                    If m_ctlBRSConfig.IsDirty Then
                        isValid = IsHRValid(selected, errMessage)
                        If Not isValid Then
                            Return False
                        End If
                    End If
                End If
            End If

            If (Link.LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSDirty) OrElse _
                (txtFirstIp.IsDirty OrElse txtFirstGateway.IsDirty OrElse txtFirstSubnetMask.IsDirty OrElse (Link.LocalProductId.IsHighResolution AndAlso m_ctlBRSConfig.IsDirty)) Then
                ' When BRS, HR, gateway or subnet settings changed but the IP address did not, the
                ' SSID check is skipped too. For example, if only the gateway was edited, the
                ' condition is true, txtFirstIp is clean, and the flag becomes True. If the IP was
                ' edited, the flag keeps its value from above.
                If Not txtFirstIp.IsDirty Then
                    avoidSSIDEmptyValidation = True
                End If
            End If


            'Perform HSS on RT FCC/DFS regulatory domain Operation Mode Validations
            'Ignore this validation is Operation Mode is not dirty (already accepted by the user with an alert message)
            If m_productID.IsFCCDFSProduct AndAlso OpModeIsDirty AndAlso HSSSupported Then
                ' The operation-mode/HSS check runs only for FCC/DFS products whose operation mode
                ' is dirty and that support HSS.
                isValid = ValidateOpModeAndHSSConfiguration()
                If Not isValid Then
                    Return False
                End If
            End If

            ' Whichever of the two conditions above raised the flag, the dedicated SSID validation
            ' is skipped entirely.
            If Not avoidSSIDEmptyValidation Then
                'Do not validate if SSID is empty AND if Detailed Back RT or Hub/Virtual Port although all Ethernet chanels re disabled AND Unit is NOT IDU(LABEL AP)
                isValid = isSSIDValid(selected, errMessage)
                If Not isValid Then
                    Return False
                End If
            End If

            ' Assigning the control to selected before each call is what lets the Finally block
            ' locate it when IsTextValid fails.
            selected = txtSysLocation
            ' IsTextValid consults the flag only for txtSSId. For the location and EAI fields,
            ' empty text therefore fails whenever the box is enabled.
            isValid = IsTextValid(selected, errMessage, avoidSSIDEmptyValidation)
            If Not isValid Then
                Return False
            End If

            ' The four EAI texts also reject commas and percent signs, in addition to the empty
            ' and semicolon rules.
            selected = txtEAIInput1Text
            isValid = IsTextValid(selected, errMessage, avoidSSIDEmptyValidation)
            If Not isValid Then
                Return False
            End If

            selected = txtEAIInput2Text
            isValid = IsTextValid(selected, errMessage, avoidSSIDEmptyValidation)
            If Not isValid Then
                Return False
            End If

            selected = txtEAIInput3Text
            isValid = IsTextValid(selected, errMessage, avoidSSIDEmptyValidation)
            If Not isValid Then
                Return False
            End If

            selected = txtEAIInput4Text
            isValid = IsTextValid(selected, errMessage, avoidSSIDEmptyValidation)
            If Not isValid Then
                Return False
            End If

            If (m_productID.DateTimeClockSupported) Then
                ' The date/time clock settings are checked only on products that report
                ' DateTimeClockSupported.
                isValid = isDTCValid(selected, errMessage)
                If Not isValid Then
                    Return False
                End If
            End If

            ' The Unicode check is given only the system tab page's Controls collection, together
            ' with selected and errMessage.
            isValid = m_Regional.ValidateUnicode(tpSystem.Controls, selected, errMessage, Me)
            If Not isValid Then
                Return False
            End If

            ' MIR and then VLAN are validated, each only when the product supports it.
            If m_productID IsNot Nothing Then
                If m_productID.MIRSupported Then
                    isValid = isMIRValid(selected, errMessage)
                    If Not isValid Then
                        Return False
                    End If
                End If

                If m_productID.VLANSupported Then
                    isValid = isVLANValid(selected, errMessage)
                    If Not isValid Then
                        Return False
                    End If
                End If
            End If

            ' This is the only path that returns True; every failure returns earlier.
            Return True
        Catch ex As Exception
            ' After an exception is logged, execution falls out of the Try and the function
            ' returns the Boolean default, False.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Finally runs on every exit, but highlighting happens only on failure when a helper
            ' left a control in selected. For example, a comma in txtEAIInput2Text leaves selected
            ' pointing at that box. The code then selects its tab and tree node, sets the error
            ' icon and focuses it.
            If Not isValid Then
                If selected IsNot Nothing Then
                    'Enable tabStrip before focus shifts
                    Me.Enabled = True
                    Me.Cursor = Cursors.Default
                    'Select the tabStrip page with the error
                    tabIndex = ControlTab(selected)

                    ' The caption of the top-level tab is the key used to find the matching
                    ' navigation tree node.
                    lastTabText = Me.tabsSite.TabPages(tabIndex).Text

                    tn = FindNode(lastTabText, Me.tvwNavigation.Nodes)

                    Me.tabsSite.SelectedIndex = tabIndex

                    'Display error message
                    Me.epCfg.SetError(selected, errMessage)

                    ' Walks up from the control to the first TabPage that sits inside a TabControl
                    ' and selects that page. This makes a control on a nested tab visible; for a
                    ' control on a top-level page, it re-selects the page already chosen above.
                    Dim parent As Control = selected.Parent
                    Do While parent IsNot Nothing
                        If TypeOf parent Is System.Windows.Forms.TabPage AndAlso TypeOf parent.Parent Is TabControl Then
                            CType(parent.Parent, TabControl).SelectedTab = CType(parent, System.Windows.Forms.TabPage)
                            Exit Do
                        End If
                        parent = parent.Parent
                    Loop
                    ' The tree selection changes only if FindNode found a node with the tab's
                    ' caption.
                    If tn IsNot Nothing Then
                        tvwNavigation.SelectedNode = tn
                    End If
                    selected.Focus()
                End If
            End If
        End Try

    End Function

    'This function must return the configurations or properties that where or were dirty. In other words all the "dirty" configurations.
    Private Function IsDirty() As Boolean
        Try
            ' Returns True at the first dirty setting found, in the order below. While
            ' m_blockApply is set, the answer is always False, whatever was edited.
            If (m_blockApply) Then
                Return False
            End If
            'Site Config
            If Not m_productID.IsHighResolution AndAlso isSpecificInstallationChannelVisible() AndAlso udSpecific.IsDirty Then
                Return True
            End If
            If Not m_productID.IsHighResolution AndAlso cbxChannel.IsDirty Then
                Return True
            End If

            If (txtSysName.IsDirty) Then
                Return True
            End If

            If (txtSysContact.IsDirty) Then
                Return True
            End If

            If (txtSysLocation.IsDirty) Then
                Return True
            End If

            If (txtSSId.IsDirty) Then
                Return True
            End If

            'Management Page
            If (txtFirstIp.IsDirty) Then
                Return True
            End If

            If (txtFirstSubnetMask.IsDirty) Then
                Return True
            End If

            If (txtFirstGateway.IsDirty) Then
                Return True
            End If

            'Date Time
            If txtDTNTP.IsDirty Then
                Return True
            End If

            If udDTOffset.IsDirty Then
                Return True
            End If

            'Ethernet Page
            If (optODUModeBridge.IsDirty OrElse optODUModeHub.IsDirty) Then
                Return True
            End If

            If (txtAging.IsDirty) Then
                Return True
            End If

            If (cbxDesiredPort1.IsDirty) Then
                Return True
            End If

            If (cbxDesiredPort2.IsDirty) Then
                Return True
            End If

            If (cbxDesiredPort3.IsDirty) Then
                Return True
            End If

            If (cbxFMPort1.IsDirty) Then
                Return True
            End If

            If (cbxFMPort2.IsDirty) Then
                Return True
            End If

            If (cbxFMPort3.IsDirty) Then
                Return True
            End If

            If (cmbEAIInput1Mode.IsDirty) Then
                Return True
            End If

            If (cmbEAIInput2Mode.IsDirty) Then
                Return True
            End If

            If (cmbEAIInput3Mode.IsDirty) Then
                Return True
            End If

            If (cmbEAIInput4Mode.IsDirty) Then
                Return True
            End If

            If (txtEAIInput1Text.IsDirty) Then
                Return True
            End If

            If (txtEAIInput2Text.IsDirty) Then
                Return True
            End If

            If (txtEAIInput3Text.IsDirty) Then
                Return True
            End If

            If (txtEAIInput4Text.IsDirty) Then
                Return True
            End If

            'CBW in Installation Mode
            If (m_productID.CBWSupported AndAlso Not m_productID.IsHighResolution) AndAlso (cmbCBWValues.IsDirty) Then
                Return True
            End If

            'HSS
            If HSSSupported AndAlso HSSActive AndAlso HSSDirty AndAlso m_isHSSInit Then
                Return True
            End If

            'HSS2
            If HSS2Supported AndAlso HSSRFPDirty Then
                Return True
            End If

            If m_productID IsNot Nothing AndAlso m_productID.MIRSupported Then
                If (IsMIRDirty) Then
                    Return True
                End If
            End If

            If m_productID IsNot Nothing AndAlso m_productID.BRSSupported Then
                If m_ctlBRSConfig.IsBRSDirty Then
                    Return True
                End If
            Else
                If m_productID IsNot Nothing AndAlso m_productID.IsHighResolution AndAlso m_ctlBRSConfig.IsDirty Then
                    Return True
                End If
            End If

            'VLAN
            If m_productID IsNot Nothing AndAlso m_productID.VLANSupported AndAlso m_VLANInitiated Then
                ' Toggling VLAN on or off always counts. The ID and priority count only while the
                ' VLAN box is checked, so editing the ID of a disabled VLAN does not make the form
                ' dirty.
                If m_VLANEnabled.IsDirty OrElse (m_VLANEnabled.Checked AndAlso (m_VLANId.IsDirty OrElse m_VLANPriority.IsDirty)) Then
                    Return True
                End If
            End If

            'Optical Link Lock
            If m_productID IsNot Nothing AndAlso m_productID.LinkLockSupported AndAlso chkLinkLock.IsDirty Then
                Return True
            End If

            'TX Power for VWA2 products
            If udTxPower.IsDirty AndAlso m_AntennaManualChange Then
                Return True
            End If

            'Perform HSS on RT FCC/DFS regulatory domain Operation Mode Validations
            If m_productID.IsFCCDFSProduct AndAlso OpModeIsDirty Then
                Return True

            End If

            'IDU detection mode
            If m_productID.IDUDetectionModeSupported AndAlso chbIDUDetectionEnabled.IsDirty Then
                Return True
            End If

            'RAS
            If OPOSupported AndAlso ctlHotStanby.IsDirty Then
                Return True
            End If

            'Telnet
            If m_productID.TelnetSupported AndAlso chkTelnetProtocol.IsDirty Then
                Return True
            End If

            'SFP Port
            If cbxDesiredPortSFP.IsDirty Then
                Return True
            End If

            Return False
        Catch ex As Exception
            ' After an exception is logged, the function returns the default False, so the form is
            ' treated as unchanged.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the buzzer mode to the unit first and touches the interface only if that write
    ''' succeeded, so the menus keep showing the last mode the unit accepted. Both menus are cleared
    ''' and then the matching pair of items is checked. AUTO and ON share toolbar image 3, and OFF
    ''' uses image 4.
    ''' </summary>
    Private Sub SetBuzzerState(p_state As BuzzerMode)
        Try

            'Update the interface
            If SetBuzzer(p_state) Then
                UncheckAllItems(mnuActionsBuzzer.MenuItems)
                UncheckAllItems(ctxBuzzer.MenuItems)
                Select Case p_state
                    Case BuzzerMode.AUTO
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerAuto
                        mnuActionsBuzzerAuto.Checked = True
                        mnuBtnBuzzerAuto.Checked = True
                    Case BuzzerMode.ON
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOn
                        mnuActionsBuzzerOn.Checked = True
                        mnuBtnBuzzerOn.Checked = True
                    Case BuzzerMode.OFF
                        tbbtnBuzzer.ImageIndex = 4
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOff
                        mnuActionsBuzzerOff.Checked = True
                        mnuBtnBuzzerOff.Checked = True
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetBuzzer(ByVal p_state As BuzzerMode) As Boolean
        Try

            ' The enum is converted with CInt, so its underlying numeric value is what gets stored
            ' in the reflection object.
            m_ODUReflectionObjRef.BuzzerAdminState = CInt(p_state)
            ' Returns True when setObjData succeeds. Otherwise it shows a warning and returns
            ' False; an exception is logged and also yields the default False.
            If m_ODUReflectionObjRef.setObjData Then
                Return True
            Else
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_SetBuzzerFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Moves to Installation Mode from Initial or Idle.
    ''' </summary>
    Private Function MoveToInstallationMode() As Boolean
        ' Starts with the moving-to-install text. When the unit has no link, this is replaced by
        ' the activating-product text and no resynchronization is requested.
        Dim message As String = ""
        Try

            message = GlobalResource.frmCnfgMilRTMsg_MovingToInstall

            'Disable site.
            Me.Enabled = False


            'Causes a re-synchronization that triggers some events that can cause some resets
            m_moveToInstallModeCausedResynch = True
            'After setting it to Installation Mode the unit resets and the settings dialog opens.
            m_ODUReflectionObjRef.OperationMode = CInt(GlobalConsts.eUnitOperationModes.Installation)

            ' The operation mode is sent here. Only after a successful write does the code
            ' resynchronize or change the message and then wait on the progress dialog. A failed
            ' write shows a warning instead.
            If m_ODUReflectionObjRef.setObjData Then


                If Link.BasicDataObj.LinkStatus <> eLinkStatus.noLink Then
                    m_ODUReflectionObjRef.Resynchronize()
                Else
                    message = GlobalResource.frmCnfgMilRTMsg_ActivatingProduct
                End If


                ' The modal progress dialog waits up to MOVE_TO_INSTALL_TIMEOUT. It is disposed
                ' explicitly because a form shown with ShowDialog is not disposed when it closes.
                Dim moveToInstallModeProgressFrm As New ProgressFrm(message, MOVE_TO_INSTALL_TIMEOUT)
                moveToInstallModeProgressFrm.ShowDialog(Me)
                moveToInstallModeProgressFrm.Dispose()

            Else
                MessageBox.Show(GlobalResource.genMsg_SET_FAILED, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' The form is re-enabled on both the normal and exception paths, whether or not the
            ' write succeeded.
            Me.Enabled = True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Me.Enabled = True
        End Try
    End Function

    ''' <summary>
    ''' Maps a control to an index in tabsSite's TabPages, or -1. TabContainer finds the nearest
    ''' enclosing TabPage. If that page is nested, its parent is an inner TabControl whose parent is
    ''' the outer page, so the grandparent is tried next. For example, a control on inner page X
    ''' inside top page Y gives IndexOf(X) = -1 and then IndexOf(Y). A control sitting directly on
    ''' the form gets -1.
    ''' </summary>
    Private Function ControlTab(ByRef Cntrl As Control) As Integer
        Dim tabControl As Control = Nothing
        Try
            TabContainer(Cntrl, tabControl)
            If tabControl IsNot Nothing Then
                Dim tabIndex As Integer = Me.tabsSite.TabPages.IndexOf(tabControl)
                'If it is in the second level looks for the first level index 
                If tabIndex = -1 AndAlso (tabControl.Parent IsNot Nothing AndAlso tabControl.Parent.Parent IsNot Nothing) Then
                    tabIndex = Me.tabsSite.TabPages.IndexOf(tabControl.Parent.Parent)
                End If
                Return tabIndex
            Else
                Return -1
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        Finally
            tabControl = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Recursively climbs the parent chain and returns, through the ByRef argument, the first
    ''' TabPage it meets. It returns the form itself when the chain reaches the form or a control
    ''' with no parent. The recursion depth equals the nesting depth of the control.
    ''' </summary>
    Private Sub TabContainer(ByRef Ctrl As Control, ByRef tabControl As Control)
        Try
            'the UnControl control (find) is raising control found  when
            'the form isn't closed yet so when it trying to get the parent it's
            'is setting to null , so I add a check to avoid this when the parent is null
            'this function is recursive 
            If Ctrl.Parent IsNot Nothing Then
                If TypeOf Ctrl.Parent Is System.Windows.Forms.TabPage Then
                    tabControl = Ctrl.Parent
                Else
                    If (Ctrl.Parent Is Me) Then
                        tabControl = Me
                    Else
                        TabContainer(Ctrl.Parent, tabControl)
                    End If
                End If
            Else
                tabControl = Me
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while the specific-channel box is shown, which happens when the channel combo
    ''' holds non-numeric text. A Nothing or non-numeric value reaches cbxChannel_NotFounded but
    ''' leaves udSpecific unchanged.
    ''' </summary>
    Private Sub updateSpecificInstallationChannel(ByVal p_value As String)
        Try

            If isSpecificInstallationChannelVisible() Then
                cbxChannel_NotFounded(p_value)
                If p_value IsNot Nothing Then
                    If GlobalMethods.IsNumeric(p_value) Then
                        ' Decimal.Parse is reached only after the IsNumeric check. The box is set
                        ' only when the value is between its Minimum and its Maximum.
                        If Decimal.Parse(p_value) >= udSpecific.Minimum AndAlso Decimal.Parse(p_value) <= udSpecific.Maximum Then
                            udSpecific.Value = Decimal.Parse(p_value)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The box is shown only when the combo text is non-empty and not numeric. For example, a
    ''' non-numeric label gives True, "5800" gives False, and an empty text gives False. Any
    ''' exception also gives False.
    ''' </summary>
    Private Function isSpecificInstallationChannelVisible() As Boolean
        Try
            Dim current As String = ""
            Dim show As Boolean = False

            current = cbxChannel.Text
            If current IsNot Nothing AndAlso Not current.Equals("") Then
                If Not GlobalMethods.IsNumeric(current) Then
                    show = True
                Else
                    show = False
                End If
            End If

            Return show
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The up-down gets the Window background only when it is both shown and enabled; otherwise it
    ''' gets the Control background.
    ''' </summary>
    Private Sub setChannelUpDownBackColor()
        Try
            'estos dos ifs (los cuales deberian ser uno sólo, sin embargo la propiedad readonly funciona raro en net control grid) realizan un despliegue tipo textbox para los updown
            If isSpecificInstallationChannelVisible AndAlso udSpecific.Enabled Then
                udSpecific.BackColor = SystemColors.Window
            Else
                udSpecific.BackColor = SystemColors.Control
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the system page and records each editable value as its initial value, which is the
    ''' baseline for later dirty checks. The location box is loaded from the reflection object's
    ''' Name, not from SiteConfig.
    ''' </summary>
    Private Sub InitSystemPageData()
        Try
            lblDescription.Text = m_ODUReflectionObjRef.SiteConfig.SysDescription
            lblObjectID.Text = m_ODUReflectionObjRef.SysObejctId

            txtSysName.Text = m_ODUReflectionObjRef.SiteConfig.SysName
            txtSysName.updateInitialValue(m_ODUReflectionObjRef.SiteConfig.SysName)

            txtSysContact.Text = m_ODUReflectionObjRef.SiteConfig.SysContact
            txtSysContact.updateInitialValue(m_ODUReflectionObjRef.SiteConfig.SysContact)

            txtSysLocation.Text = m_ODUReflectionObjRef.Name
            txtSysLocation.updateInitialValue(m_ODUReflectionObjRef.Name)

            If (String.IsNullOrEmpty(m_ODUReflectionObjRef.SiteConfig.SysUptime)) Then
                lblUpTime.Text = String.Empty
            Else
                ' SysUptime is divided by 100 to get seconds and subtracted from now to show the
                ' start time. For example, "360000" becomes 3600 seconds, so the label shows the
                ' time one hour ago. An empty value leaves the label blank.
                lblUpTime.Text = DateTime.Now.AddSeconds(-(Convert.ToDouble(m_ODUReflectionObjRef.SiteConfig.SysUptime) / 100)).ToString()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The SSID is loaded before the early return, so high-resolution units still get it while
    ''' their channel controls stay untouched.
    ''' </summary>
    Private Sub InitAirPageData()
        Try
            txtSSId.Text = Link.BasicDataObj.Details.SSID
            txtSSId.updateInitialValue(txtSSId.Text)

            If m_productID.IsHighResolution Then
                Return
            End If

            ' The channel and specific-channel baselines are recorded only when the combo finds
            ' the unit's current air frequency; otherwise neither baseline is updated.
            If cbxChannel.FoundValue(m_ODUReflectionObjRef.CurrentAirFrequency.ToString) Then
                cbxChannel.updateInitialValue(cbxChannel.Text)
                udSpecific.UpdateInitialValue(udSpecific.Value)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the IP address, gateway and subnet mask and records each as the initial value before
    ''' the host IP view and protocol data are refreshed.
    ''' </summary>
    Private Sub InitManagementPageData()
        Try
            txtFirstIp.Text = m_ODUReflectionObjRef.IPParamsObj.IPAddress
            txtFirstIp.updateInitialValue(txtFirstIp.Text)
            txtFirstGateway.Text = m_ODUReflectionObjRef.IPParamsObj.DefaultGateway
            txtFirstGateway.updateInitialValue(txtFirstGateway.Text)
            txtFirstSubnetMask.Text = m_ODUReflectionObjRef.IPParamsObj.SubnetMask
            txtFirstSubnetMask.updateInitialValue(txtFirstSubnetMask.Text)

            UpdateHostIPView()

            InitProtocolData()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitDateTimePageData()
        Try
            udDTOffset.Text = m_ODUReflectionObjRef.SiteConfig.OffsetDt
            ' The offset is set through Text, but its baseline is taken from Value, the up-down's
            ' numeric reading of that text.
            udDTOffset.UpdateInitialValue(udDTOffset.Value)
            txtDTNTP.Text = m_ODUReflectionObjRef.SiteConfig.NtpServerDt
            txtDTNTP.updateInitialValue(txtDTNTP.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub InitEthernetPageData()
        Try
            ' These three updates run in order, and if one throws, the later ones do not run for
            ' this call.
            UpdateBridgeMode()
            UpdateAgingTime()
            UpdateLanPorts()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#End Region

End Class
