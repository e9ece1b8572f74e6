' Validation, change detection and a few unit actions for the MilRT2000 configuration form.
' validateForm runs the per-tab checks in a fixed order and stops at the first failure. Each check
' hands back the offending control and a message through ByRef parameters, and its Finally block
' uses ControlTab and TabContainer to bring that control's tab, navigation node and nested tab
' into view. IsDirty scans the same controls to decide whether anything needs applying. The buzzer
' and installation-mode actions write a property on the shared m_ODUReflectionObjRef and push it
' with setObjData. Option Compare Text makes every = comparison of strings here case-insensitive,
' including the empty-text and SSID literal tests.
Option Compare Text

Imports ServiceStarter
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxDALCommon
Imports WmuxDALIntefaces
Imports WmuxMVCInterfaces
Imports WmuxSnmpMng
Imports BraveRo.WinForm

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Shows or hides a notification panel beside a title label and resizes the label so the two
    ''' keep their combined width. The Visible tests make repeated calls harmless. With a title of
    ''' 200 and a panel of 20, showing gives 180, showing again keeps 180, and hiding restores 200.
    ''' The panel's first child must be a CLabelNotify, or the cast fails.
    ''' </summary>
    Private Sub UpdateCrcNotifyIcon(ByRef panel As Panel, ByRef titleLabel As Label, ByVal apply As Boolean, ByVal tooltipText As String)
        If apply Then
            ' The tooltip is refreshed on every apply, even when the panel is already visible.
            CType(panel.Controls(0), CLabelNotify).TooltipText = tooltipText

            If Not (panel.Visible) Then
                ' The label shrinks only on the hidden-to-visible transition; the matching grow
                ' below happens only on visible-to-hidden.
                titleLabel.Width -= panel.Width
            End If

            panel.Visible = True
        Else
            If panel.Visible Then
                titleLabel.Width += panel.Width
            End If

            panel.Visible = False
        End If
    End Sub

    ''' <summary> Updates enabling state of the VLAN configuration buttons and the VLAN notification </summary>
    Private Sub UpdateOduVlanConfigButtonState()
        'Update ODU VLAN and ODU port VLAN tagging state
        If m_ODUReflectionObjRef.SiteConfig.OduVlanSupported Then
            EnableOduVlanButton()
        Else
            btnOduVLANConfiguration.Enabled = False
        End If
        Dim v_idu As Boolean = m_ODUReflectionObjRef.IDUObj.IsExist
        Dim v_oduVlanSupported = m_ODUReflectionObjRef.SiteConfig.OduVlanSupported
        ' A missing VLAN tagging object counts as no tagging support, so no member of Nothing is
        ' read.
        Dim v_vlanObjSupportsVlanTagging = If(m_ODUReflectionObjRef.VLANTaggingObj Is Nothing, False, m_ODUReflectionObjRef.VLANTaggingObj.Supported)

        ' The notification appears when ODU VLAN is unsupported and it is not true that an IDU
        ' exists with tagging support. For example, no IDU, or an IDU without tagging, both show
        ' the stopwatch icon.
        If m_productID.PortConnectionsSupported Then
            'If ODU VLAN tagging and port's VLAN support is disabled - show notification
            If Not (v_oduVlanSupported) AndAlso Not (v_idu And v_vlanObjSupportsVlanTagging) Then
                Dim notifyIconMsg As New CLabelNotify(True)
                ' The panel is cleared before the icon is added so repeated calls leave exactly
                ' one icon in it.
                pnlVlanNotification.Controls.Clear()
                notifyIconMsg.NotificatinIcon = GlobalConsts.eNotifyIcon.Stopwatch
                notifyIconMsg.TooltipText = GlobalResource.VlanConfigurationTimeoutNotification
                notifyIconMsg.Dock = DockStyle.Fill
                pnlVlanNotification.Controls.Add(notifyIconMsg)
            End If
            ' This line sits inside the PortConnectionsSupported branch, so here it always enables
            ' the button.
            btnDisableVlan.Enabled = m_productID.PortConnectionsSupported
        End If
    End Sub

    ''' <summary>
    ''' Checks the aging value against the range for the current mode. The lower bound is
    ''' AgingBridgeMin when hub mode is off and AgingHubMin when it is on; the upper bound AgingMax
    ''' is shared. The check runs only when the mode or aging control changed, or when forced. If
    ''' the Advanced tab is not shown, everything passes. An empty or disabled aging box also
    ''' passes. On an exception, the error is logged and False is returned with Message left
    ''' unchanged.
    ''' </summary>
    Private Function ValidateBridge(ByRef Message As String, Optional ByVal ForceValidation As Boolean = False) As Boolean
        Try
            If Not (tabsSite.TabPages.Contains(tpAdvanced)) Then
                Return True
            End If
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

            If (optODUModeHub.IsDirty Or txtAging.IsDirty Or ForceValidation) Then
                If Not (optODUModeHub.Checked) Then
                    ' AgingMin is a form field, so this check also leaves it holding the minimum
                    ' for the selected mode.
                    AgingMin = AgingBridgeMin
                    If txtAging.Text = "" OrElse Not (txtAging.Enabled) Then
                        Return True
                    End If
                    ' Example: in bridge mode with AgingBridgeMin 10 and AgingMax 100, a value of
                    ' 5 or 101 fails with the bridge message and 10 or 100 passes.
                    If ((txtAging.Value < AgingMin) OrElse (txtAging.Value > AgingMax)) Then
                        Message = GlobalConsts.WmuxAgingProblemsBridge
                        Return False

                    End If
                Else
                    AgingMin = AgingHubMin
                    If txtAging.Text = "" OrElse Not (txtAging.Enabled) Then
                        Return True
                    End If
                    If ((txtAging.Value < AgingMin) OrElse (txtAging.Value > AgingMax)) Then
                        Message = GlobalConsts.WmuxAgingProblemsHub
                        Return False
                    End If
                End If
            End If
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary> Handles Bridging Tab validation </summary>
    Private Function isBridgingValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        ' Combines the aging check with a ring-compatibility check. The ring check runs even after
        ' an aging failure, and when it also fails its message and control replace the aging ones.
        ' Without ring support, only the aging result counts.
        Try
            Dim v_retVal As Boolean = True
            p_errMessage = ""

            If Not (ValidateBridge(p_errMessage)) Then
                p_selectedControl = txtAging
                v_retVal = False
            Else
                v_retVal = True
            End If

            'Bridge vs. Ring End

            If (Link.MasterSiteReflector.RingObj Is Nothing) OrElse Not Link.MasterSiteReflector.RingObj.Supported Then
                'Ring not supported
                Return v_retVal
            End If

            ' A dirty, unchecked hub option means the user has just switched to bridge mode.
            ' Bridge mode is rejected while the ring link mode is RPL or NonRPL, and the bridge
            ' option is reported as the offending control.
            If (optODUModeHub.IsDirty AndAlso Not optODUModeHub.Checked) Then
                If (Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.NonRPL OrElse Link.MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL) Then
                    p_errMessage = GlobalResource.RingBridgeAndRingValidationFailure
                    p_selectedControl = optODUModeBridge
                    v_retVal = False
                End If
            End If

            Return v_retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary> Handles IP tab validation </summary>
    Private Function isIPValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            Dim v_retVal As Boolean = True
            Dim v_errorKind As Integer = -1
            p_errMessage = ""

            ' IsIpParamsValid reports which field failed through v_errorKind. Values 0, 1 and 2
            ' map to address, mask and gateway. For -1, p_selectedControl is left as the caller
            ' passed it, so validateForm has no control to highlight.
            If Not (CValidateIPs.IsIpParamsValid(txtFirstIp.Text, m_ODUReflectionObjRef.IPParamsObj.OppositeIP,
                                                 txtFirstSubnetMask.Text, txtFirstGateway.Text,
                                                 m_productID.IPConfigureSupported, p_errMessage, v_errorKind, False)) Then

                Select Case v_errorKind
                    Case 0
                        p_selectedControl = txtFirstIp
                    Case 1
                        p_selectedControl = txtFirstSubnetMask
                    Case 2
                        p_selectedControl = txtFirstGateway
                    Case -1
                        '--> No Error to handle
                End Select
                v_retVal = False
            Else
                v_retVal = True
            End If

            Return v_retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary> Handles Channel tab validation </summary>
    Private Function isChannelValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        ' retVal starts True and is returned after the Try, so an exception inside the check is
        ' logged and the tab still counts as valid.
        Dim retVal As Boolean = True
        Try
            p_errMessage = ""

            'Sub band validation
            If isSpecificInstallationChannelVisible() AndAlso udSpecific.IsDirty Then
                ' The specific channel text is checked only while the combo shows its non-numeric
                ' choice and the specific box was edited. CheckChannelRange tests it against the
                ' Low, High and Increment fields and fills p_errMessage on failure.
                If GlobalMethods.CheckChannelRange(udSpecific.Text, p_errMessage, Low, High, Increment) Then
                    retVal = True
                    p_errMessage = ""
                    ' Setting the control on success is harmless because callers read it only when
                    ' the result is False.
                    p_selectedControl = udSpecific
                Else
                    retVal = False
                    p_selectedControl = udSpecific
                End If
                ' After the specific value is checked, the combo's current text is recorded as its
                ' initial value.
                cbxChannel.updateInitialValue(cbxChannel.Text)
            ElseIf cbxChannel.IsDirty Then
                ' When only the combo changed, the specific box's current value is recorded as its
                ' initial value instead.
                udSpecific.UpdateInitialValue(udSpecific.Value)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary> Handles SSID tab validation </summary>
    Private Function isSSIDValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        ' Two rules apply to the link ID. With underscores removed, it must not equal the fixed
        ' literal, compared case-insensitively under Option Compare Text. It must also be at least
        ' 8 characters long. The literal is itself 8 characters, so the length rule alone would
        ' not reject it. Example: "AB_CD" has length 5 and fails the minimum.
        Try
            Dim v_retVal As Boolean = True
            p_errMessage = ""
            'LinkId validation
            If txtSSId.Text.Replace("_", "") = "SELUCREH" Then
                p_selectedControl = txtSSId
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_SelectLinkId
                v_retVal = False
            ElseIf txtSSId.Text.Length < 8 Then
                p_selectedControl = txtSSId
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_LinkIdMinLength
                v_retVal = False
            Else
                v_retVal = True
            End If
            Return v_retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    ''' <summary> Checks text validation </summary>
    ''' <param name="p_selectedControl"> Textbox control object </param>
    ''' <param name="avoidSSIDEmptyValidation"> Flag that indicates if SSid Text dialog empty should be validate </param>
    Private Function IsTextValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String, ByVal avoidSSIDEmptyValidation As Boolean) As Boolean
        ' Checks one text control, in this order: required, no ';', and for the four EAI texts no
        ' ',' or '%'. The first failure sets the message, focuses the control and leaves it in
        ' p_selectedControl. On success p_selectedControl is set to Nothing, clearing the caller's
        ' variable so validateForm's Finally block has nothing to highlight.
        Try
            Dim v_retVal As Boolean = True
            p_errMessage = ""

            ' Disabled controls, the system contact and the system name may be empty.
            If p_selectedControl.Text = "" AndAlso p_selectedControl.Enabled AndAlso p_selectedControl IsNot txtSysContact AndAlso p_selectedControl IsNot txtSysName Then
                ' An empty SSID is accepted only when the caller asks to skip the empty check;
                ' every other listed control must be filled.
                If p_selectedControl IsNot txtSSId OrElse Not (avoidSSIDEmptyValidation) Then
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                    p_selectedControl.Focus()
                    Return False
                End If
            End If

            'Check that ';' character not in any user input.
            If p_selectedControl.Text.IndexOf(";") <> -1 Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_WrongCharacter & " ';'"
                p_selectedControl.Focus()
                Return False
            End If

            'Check that ',', '%' characters not in EAI inputs' Free Text.
            If p_selectedControl Is txtEAIInput1Text OrElse _
               p_selectedControl Is txtEAIInput2Text OrElse _
               p_selectedControl Is txtEAIInput3Text OrElse _
               p_selectedControl Is txtEAIInput4Text Then

                ' Example: "zone,3" or "50%" in an EAI text fails here, while the same text in the
                ' location field passes this rule.
                If p_selectedControl.Text.IndexOf(",") <> -1 OrElse _
                   p_selectedControl.Text.IndexOf("%") <> -1 Then
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_WrongCharacter & " ', %'"
                    p_selectedControl.Focus()
                    Return False
                End If
            End If

            p_selectedControl = Nothing

            p_errMessage = ""
            Return v_retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary> Initiate validation for various form controls </summary>
    Private Function validateForm() As Boolean
        ' v_retVal starts False and is read in the Finally block. Every early Return False leaves
        ' it False with the failing control set, which triggers the highlight. The final Return
        ' True comes only after the last check succeeded.
        Dim v_errorKind As Integer = -1
        Dim v_selectedControl As Control = Nothing
        Dim v_selectedNodeControl As TreeNode = Nothing
        Dim v_errMessage As String = ""
        Dim v_retVal As Boolean = False
        Dim v_avoidTextEmptyValidation As Boolean = False

        Try
            '   General validations
            CleanErrors()

            '1. check bridge
            v_retVal = isBridgingValid(v_selectedControl, v_errMessage)
            ' The order of checks decides which error the user sees first when several fields are
            ' wrong.
            If Not v_retVal Then
                Return False
            End If

            '2. check IP
            v_retVal = isIPValid(v_selectedControl, v_errMessage)
            If Not v_retVal Then
                Return False
            End If

            '3. check TX Power Validation 
            ctlTxPowerAntenna.ShowTxPowerStatusPerRateForm(m_community)

            '4. check channel
            If Not Link.LocalProductId.IsHighResolution Then
                ' Channel and channel-bandwidth checks are skipped entirely for high-resolution
                ' products.
                v_retVal = isChannelValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
                'CBW validation
                If CentralFrequencySupported Then
                    ' IsCBWValid takes no parameters, so it sets neither the control nor the
                    ' message.
                    v_retVal = IsCBWValid()
                    If Not v_retVal Then
                        Return False
                    End If
                End If
            End If


            'In case the link is not available, the unit state is installation and the ssid is empty, skip ssid empty validation
            If ((Not Link.LinkManager.LinkAvailable) AndAlso m_unitOperatingState = GlobalConsts.eUnitOperationStates.Installation AndAlso txtSSId.Text = "") Then
                ' With no link, installation state and an empty SSID, the required and
                ' minimum-length SSID checks are skipped. This lets the unit be configured before
                ' a link ID exists.
                v_avoidTextEmptyValidation = True
            End If

            If (Link.LocalProductId.BRSSupported) Then
                If m_ctlBRSConfig.IsBRSDirty Then
                    ' BRS products validate BRS settings only when they changed. High-resolution
                    ' products without BRS validate the shared control whenever it is dirty.
                    v_retVal = isBRSValid(v_selectedControl, v_errMessage)
                    If Not v_retVal Then
                        Return False
                    End If
                End If
            ElseIf (Link.LocalProductId.IsHighResolution AndAlso m_ctlBRSConfig.IsDirty) Then
                v_retVal = IsHRValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
            End If



            ' The skip flag is also raised when BRS/high-resolution settings or any IP field
            ' changed but the first IP did not. Example: only the gateway edited gives a True
            ' flag, so the SSID checks are skipped. The flag is only ever set here, never cleared.
            If ((Link.LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSDirty) OrElse (txtFirstIp.IsDirty OrElse txtFirstGateway.IsDirty OrElse txtFirstSubnetMask.IsDirty) OrElse
                (Link.LocalProductId.IsHighResolution AndAlso m_ctlBRSConfig.IsDirty)) Then

                If Not txtFirstIp.IsDirty Then
                    v_avoidTextEmptyValidation = True
                End If

            End If

            'Mod limit validation
            If m_productID.IsFCCDFSProduct AndAlso OpModeIsDirty AndAlso hssSiteTabItemControl.IsHssSupported Then
                ' The mode-limit check runs only for FCC DFS products whose operation mode changed
                ' while HSS is supported.
                v_retVal = ValidateOpModeAndHSSConfiguration()
                If Not v_retVal Then
                    Return False
                End If
            End If

            'ssid validation
            If Not v_avoidTextEmptyValidation Then
                v_retVal = isSSIDValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
            End If


            '---------------------------------------------------
            'Validates text
            '---------------------------------------------------
            v_selectedControl = txtSysLocation
            ' Each text check first loads the control into v_selectedControl. IsTextValid reads it
            ' from there and, on failure, leaves it there for the Finally block.
            v_retVal = IsTextValid(v_selectedControl, v_errMessage, v_avoidTextEmptyValidation)
            If Not v_retVal Then
                Return False
            End If
            v_selectedControl = txtEAIInput1Text
            v_retVal = IsTextValid(v_selectedControl, v_errMessage, v_avoidTextEmptyValidation)
            If Not v_retVal Then
                Return False
            End If
            v_selectedControl = txtEAIInput2Text
            v_retVal = IsTextValid(v_selectedControl, v_errMessage, v_avoidTextEmptyValidation)
            If Not v_retVal Then
                Return False
            End If
            v_selectedControl = txtEAIInput3Text
            v_retVal = IsTextValid(v_selectedControl, v_errMessage, v_avoidTextEmptyValidation)
            If Not v_retVal Then
                Return False
            End If
            v_selectedControl = txtEAIInput4Text
            v_retVal = IsTextValid(v_selectedControl, v_errMessage, v_avoidTextEmptyValidation)
            If Not v_retVal Then
                Return False
            End If

            'Date/Time and NTP validation
            If m_productID.DateTimeClockSupported Then
                ' Date/time and NTP settings are checked only on products with a clock.
                v_retVal = isDTCValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
            End If

            'Unicode encoding languages validation
            v_retVal = m_Regional.ValidateUnicode(tpSystem.Controls(0).Controls, v_selectedControl, v_errMessage, Me)
            ' Unicode validation covers the controls of the System tab's first child and may
            ' itself set the failing control and message.
            If Not v_retVal Then
                Return False
            End If

            ' The MIR and VLAN checks test m_productID for Nothing, unlike the earlier checks that
            ' use it directly.
            If m_productID IsNot Nothing AndAlso m_productID.MIRSupported Then
                v_retVal = isMIRValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
            End If

            If m_productID IsNot Nothing AndAlso m_productID.VLANSupported Then
                v_retVal = isVLANValid(v_selectedControl, v_errMessage)
                If Not v_retVal Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' After logging, no value is returned here, so the function yields False, the default
            ' for Boolean.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Finally runs on every return path. It acts only when validation failed with a known
            ' control, re-enabling the form and cursor in case the caller disabled them.
            If Not (v_retVal) AndAlso v_selectedControl IsNot Nothing Then
                Me.Enabled = True
                Me.Cursor = Cursors.Default
                ' ControlTab gives the index of the top-level page holding the control. That
                ' page's text is used to find the matching navigation tree node.
                v_errorKind = ControlTab(v_selectedControl)
                v_selectedNodeControl = FindNode(tabsSite.TabPages(v_errorKind).Text, tvwNavigation.Nodes)
                tabsSite.SelectedIndex = v_errorKind
                ' The message is attached to the control through the form's error provider.
                epCfg.SetError(v_selectedControl, v_errMessage)
                ' This walk selects the nearest TabPage that belongs to a TabControl. It reveals a
                ' control on an inner tab after the outer tab was chosen through SelectedIndex.
                Dim c As Control = v_selectedControl.Parent
                Do While c IsNot Nothing
                    If TypeOf c Is TabPage AndAlso c.Parent IsNot Nothing AndAlso TypeOf c.Parent Is TabControl Then
                        CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
                        Exit Do
                    End If
                    c = c.Parent
                Loop

                If (v_selectedNodeControl IsNot Nothing) Then
                    tvwNavigation.SelectedNode = v_selectedNodeControl
                End If
                ' Focus comes last so it lands on a control whose tab pages are already selected.
                v_selectedControl.Focus()
            End If
        End Try
    End Function

    ''' <summary> Check dirty value of Configuration form </summary>
    Private Function IsDirty() As Boolean
        ' Returns True at the first changed setting it finds; the order only affects speed. While
        ' m_blockApply is set, the form always reports no changes.
        Try
            If m_blockApply Then
                Return False
            End If

            ' Channel controls count only for products that are not high-resolution, matching
            ' validateForm.
            If Not m_productID.IsHighResolution Then
                If (isSpecificInstallationChannelVisible() AndAlso udSpecific.IsDirty) Then
                    Return True
                End If

                If (cbxChannel.IsDirty) Then
                    Return True
                End If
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

            If (txtFirstIp.IsDirty) Then
                Return True
            End If

            If (txtFirstSubnetMask.IsDirty) Then
                Return True
            End If

            If (txtFirstGateway.IsDirty) Then
                Return True
            End If

            If (txtDTNTP.IsDirty) Then
                Return True
            End If

            If (udDTOffset.IsDirty) Then
                Return True
            End If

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

            If (cbxDesiredPortSFP.IsDirty) Then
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

            ' The bandwidth combo counts only when bandwidth is supported and the product is not
            ' high-resolution.
            If (m_productID.CBWSupported AndAlso Not m_productID.IsHighResolution AndAlso (cmbCBWValues.IsDirty)) Then
                Return True
            End If

            ' HSS changes count only while HSS is available.
            If (hssSiteTabItemControl.IsHssAvailable AndAlso hssSiteTabItemControl.IsDirty) Then
                Return True
            End If
            If (falseRadarTabItemControl.IsDirty) Then
                Return True
            End If

            If (m_productID IsNot Nothing AndAlso m_productID.MIRSupported AndAlso IsMIRDirty) Then
                Return True
            End If

            If (m_productID IsNot Nothing AndAlso m_productID.BRSSupported) Then
                If m_ctlBRSConfig.IsBRSDirty Then
                    Return True
                End If
            ElseIf (m_productID IsNot Nothing AndAlso m_productID.IsHighResolution AndAlso m_ctlBRSConfig.IsDirty) Then
                Return True
            End If

            If (m_productID IsNot Nothing AndAlso (m_productID.VLANSupported) AndAlso (m_VLANInitiated)) Then
                ' VLAN ID and priority changes count only while VLAN is enabled. Example: if VLAN
                ' stays disabled and only the ID was edited, nothing is dirty; toggling the enable
                ' box is dirty on its own.
                If m_VLANEnabled.IsDirty OrElse (m_VLANEnabled.Checked AndAlso (m_VLANId.IsDirty OrElse m_VLANPriority.IsDirty)) Then
                    Return True
                End If
            End If

            If ((m_productID IsNot Nothing) AndAlso (m_productID.LinkLockSupported) AndAlso (chkLinkLock.IsDirty)) Then
                Return True
            End If

            If (ctlTxPowerAntenna.IsDirty) Then
                Return True
            End If
            'DFS product mod limit dirty checks
            If m_productID.IsFCCDFSProduct AndAlso OpModeIsDirty Then
                Return True
            End If
            'Check if IDU Detection Mod
            If ((m_productID.IDUDetectionModeSupported) AndAlso (chbIDUDetectionEnabled.IsDirty)) Then
                Return True
            End If

            'Check if Hot Standby Changed
            If ((OPOSupported) AndAlso (ctlHotStanby.IsDirty)) Then
                Return True
            End If

            ' Check if Telnet protocol admin state was changed
            If m_productID.TelnetSupported AndAlso chkTelnetProtocol.IsDirty Then
                Return True
            End If

            ' check if WI configuration changed
            If m_productID.GbeSupported AndAlso chkWiSupport.IsDirty Then
                Return True
            End If

            'Check if snmpv3 params changed
            If (CType(m_productID, CProductID2000).SnmpV3Supported AndAlso (IsSnmpModelDirty())) Then
                ' m_productID is cast to CProductID2000 here. If the cast fails, the exception is
                ' logged and the function yields the default False.
                Return True
            End If
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary> Sets unit buzzer state and updates the buzzer button and menus </summary>
    Private Sub SetBuzzerState(p_state As GlobalConsts.BuzzerMode)
        ' The menus and toolbar button change only after the unit accepted the new state. Both
        ' menus are cleared first, then the entries for the new state are checked in each menu.
        ' Auto and On share one toolbar image and Off uses another. A state outside the three
        ' cases leaves every entry unchecked.
        Try
            If SetBuzzer(p_state) Then
                UncheckAllItems(mnuActionsBuzzer.MenuItems)
                UncheckAllItems(ctxBuzzer.MenuItems)
                Select Case p_state
                    Case GlobalConsts.BuzzerMode.Auto
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerAuto
                        mnuActionsBuzzerAuto.Checked = True
                        mnuBtnBuzzerAuto.Checked = True
                    Case GlobalConsts.BuzzerMode.On
                        tbbtnBuzzer.ImageIndex = 3
                        tbbtnBuzzer.Text = GlobalResource.frmCnfgMilRTMsg_BuzzerOn
                        mnuActionsBuzzerOn.Checked = True
                        mnuBtnBuzzerOn.Checked = True
                    Case GlobalConsts.BuzzerMode.Off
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

    ''' <summary> Sets unit buzzer state on the unit </summary>
    Private Function SetBuzzer(p_state As GlobalConsts.BuzzerMode) As Boolean
        ' The requested state is written to the shared reflection object and pushed with
        ' setObjData. A refused write shows a warning and returns False. An exception is logged
        ' and the function yields the default False.
        Try
            m_ODUReflectionObjRef.BuzzerAdminState = p_state
            Dim v_retVal As Boolean = m_ODUReflectionObjRef.setObjData()

            If v_retVal Then
                Return v_retVal
            Else
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_SetBuzzerFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary> Activate unit to installation state </summary>
    Private Function MoveToInstallationMode() As Boolean
        ' The form stays disabled while the unit is moved to installation mode. It is re-enabled
        ' on both the normal and the exception paths.
        Try
            Dim v_titleMessage = GlobalResource.frmCnfgMilRTMsg_MovingToInstall
            Me.Enabled = False

            ' The flag is raised before the write and stays set whether or not the write succeeds.
            m_moveToInstallModeCausedResynch = True
            m_ODUReflectionObjRef.OperationMode = GlobalConsts.UnitOperationMode.Installation
            If m_ODUReflectionObjRef.setObjData Then
                ' Resynchronize is requested only when the link is not already activating. While
                ' activating, the progress dialog shows the activating message instead.
                If Link.BasicDataObj.LinkStatus <> GlobalConsts.eLinkStatus.Activating Then
                    m_ODUReflectionObjRef.Resynchronize()
                Else
                    v_titleMessage = GlobalResource.frmCnfgMilRTMsg_ActivatingProduct
                End If

                ' The modal progress dialog runs for up to MOVE_TO_INSTALL_TIMEOUT and is disposed
                ' as soon as it closes.
                Dim progressFrm As New BraveRo.ProgressFrm(v_titleMessage, MOVE_TO_INSTALL_TIMEOUT)
                progressFrm.ShowDialog(Me)
                progressFrm.Dispose()
            Else
                MessageBox.Show(GlobalResource.genMsg_SET_FAILED, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Me.Enabled = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Me.Enabled = True
        End Try
    End Function

    ''' <summary> Return tab index of given Control </summary>
    Private Function ControlTab(ByRef Cntrl As Control) As Integer
        ' TabContainer returns the nearest TabPage above the control, or the form. If that page is
        ' not a top-level page of tabsSite, it is treated as an inner page one level down, so its
        ' grandparent (page, then inner TabControl, then outer page) is looked up. Example: a
        ' control on an inner page of tpAdvanced first gives -1, then tpAdvanced's index. -1 is
        ' returned when nothing matches or on an exception.
        Dim v_parentTab As Control = Nothing
        Try
            'Nevigates on the Control hierarchy where tab is the root parent
            TabContainer(Cntrl, v_parentTab)
            Dim v_tabIndex As Integer
            If Not (v_parentTab Is Nothing) Then
                '-) Check if it is not sunTab (We have only one level of subtab)
                v_tabIndex = tabsSite.TabPages.IndexOf(v_parentTab)
                If ((v_tabIndex = -1) AndAlso (Not v_parentTab.Parent Is Nothing) AndAlso (Not v_parentTab.Parent.Parent Is Nothing)) Then
                    v_tabIndex = tabsSite.TabPages.IndexOf(v_parentTab.Parent.Parent)
                End If
            Else
                v_tabIndex = -1
            End If
            Return v_tabIndex
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        Finally
            v_parentTab = Nothing
        End Try
    End Function

    ''' <summary> Verifies that the passed Control is contanined inside a TabPage, or inside a GroupBox or any other composite control inside a TabPage on the main form, and returns that TabPage.
    '''  If the Control is not inside a TabPage, returns the form </summary>
    ''' <param name="Ctrl"> Parameter Control The control to look for </param>
    ''' <param name="tabControl"> [Out] The TabPage containing the passed Control, or the form </param>
    ''' <remarks> Nevigates on the Control hierarchy where tab is the root parent </remarks>
    Private Sub TabContainer(ByRef Ctrl As Control, ByRef tabControl As Control)
        ' Climbs the parent chain recursively while the parent is neither a TabPage nor the form.
        ' It stops at the first TabPage, or at the form. A control with no parent yields the form.
        Try
            If Not (Ctrl.Parent Is Nothing) Then
                If Not (TypeOf Ctrl.Parent Is TabPage) AndAlso Ctrl.Parent IsNot Me Then
                    TabContainer(Ctrl.Parent, tabControl)

                ElseIf Not (Ctrl.Parent Is Me) Then 'the parent is a tab page, containing the control directly
                    ' The parent is a TabPage that holds the control directly.
                    tabControl = Ctrl.Parent
                    Exit Sub
                ElseIf Ctrl.Parent Is Me Then
                    ' The control sits directly on the form, outside any tab.
                    tabControl = Me
                    Exit Sub
                End If
            Else
                tabControl = Me
                Exit Sub
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary> Update specific combo choice if IsNumeric </summary>
    ''' <param name="p_value"> String to check </param>
    Private Sub updateSpecificInstallationChannel(ByVal p_value As String)
        ' Runs only while the combo shows its non-numeric choice, and hands the value to
        ' cbxChannel_NotFounded first. The Nothing test comes before any parse, so Decimal.Parse
        ' never receives Nothing.
        Try
            If isSpecificInstallationChannelVisible() Then
                cbxChannel_NotFounded(p_value)
                ' The new value is applied only if the text is numeric and lies between the
                ' minimum and the maximum. Otherwise udSpecific keeps its value.
                If ((Not p_value Is Nothing) AndAlso (GlobalMethods.IsNumeric(p_value)) AndAlso (Decimal.Parse(p_value) >= udSpecific.Minimum) AndAlso (Decimal.Parse(p_value) <= udSpecific.Maximum)) Then
                    udSpecific.Value = Decimal.Parse(p_value)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary> Checks if control for specific installation channel is visible. </summary>
    Private Function isSpecificInstallationChannelVisible() As Boolean
        ' Despite the name, this reads no Visible property. It returns True when the channel
        ' combo's text is non-empty and not numeric. Examples: "" gives False, a numeric text
        ' gives False, and any other text gives True. IsDirty, isChannelValid and
        ' updateSpecificInstallationChannel rely on it to decide whether udSpecific matters.
        Try
            Dim specificInstallationChannelString As String = ""
            Dim retVal As Boolean = False
            specificInstallationChannelString = cbxChannel.Text
            If Not specificInstallationChannelString Is Nothing AndAlso Not specificInstallationChannelString.Equals("") Then
                If Not (GlobalMethods.IsNumeric(specificInstallationChannelString)) Then
                    retVal = True
                Else
                    retVal = False
                End If
            End If
            Return retVal
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class
