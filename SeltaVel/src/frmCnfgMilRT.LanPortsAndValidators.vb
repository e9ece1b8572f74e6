' Partial form logic that fills the site configuration dialog from the device model and checks the
' user's edits before they are applied. The Init routines set localized tab and tree-node
' captions, the help menu and the buzzer button tags. The Update routines copy the hub/bridge
' mode, aging time and Ethernet port states from m_ODUReflectionObjRef into controls, then record
' the shown values as each control's initial value; the IsDirty checks in the validators work
' against that baseline. Each validator returns a Boolean and reports the offending control and
' message through ByRef arguments. Option Compare Text makes every string "=" below ignore case.
Option Compare Text

#Region " Imports "

Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports WmuxDALCommon.DataAccessLayer.MngDevice
Imports WmuxDALIntefaces.DataAccessLayer
Imports BraveRo
Imports BraveRo.UIConsts
Imports WmuxBusinessLogic

#End Region

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Copies localized captions from GlobalResource onto each tab page; an exception stops the
    ''' remaining assignments and is only logged, so later tabs keep their designer text.
    ''' </summary>
    Private Sub InitTabPageName()
        Try
            tpAdvanced.Text = GlobalResource.frmOptionsTxt_TP2 'Advanced System
            tpAdvEthernet.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet 'Ethernet 
            tpAdvExtAlarms.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvExtAlarms 'External Alarms
            tpAdvOperations.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations 'Bridge VLAN Protection
            tpAirInterface.Text = GlobalResource.frmPMDialogTxt_grpAir 'Air Interface
            tpHubSiteSync.Text = GlobalResource.frmCnfgMilRTMsg_HSSHeading 'Hub Site Syncronization
            tpDTClock.Text = GlobalResource.genDateTime 'Date/Time/Clock
            tpInventory.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory 'Inventory
            tpManagement.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement 'Mgmt.
            tpSecurity.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity 'Security
            tpSystem.Text = GlobalResource.LinkWizTxt_wpSystemHeading 'System Name
            tpAdvServices.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvServices 'Services

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Three outcomes: the "&lt;NoFile&gt;" marker hides only the application help item and leaves
    ''' mnuHelp as it was, an existing file shows both items, and a configured path to a missing
    ''' file hides both.
    ''' </summary>
    Private Sub InitHelpMenu()
        Try
            'HandleHelpDisplay
            If HelpUtility.HelpPath = "<NoFile>" Then
                'Disable help
                mnuAppHelp.Visible = False
            ElseIf System.IO.File.Exists(HelpUtility.HelpPath) Then
                'Manager help
                mnuAppHelp.Visible = True
                mnuHelp.Visible = True
                ' The caption joins the product name, the localized help word and a trailing
                ' ellipsis.
                mnuAppHelp.Text = GlobalConsts.SeltaVelName & " " & GlobalResource.genTxt_mnuHelp & "..."
            Else
                'Disable help (file does not exist
                mnuAppHelp.Visible = False
                mnuHelp.Visible = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the mode strings "Auto", "On" and "Off" in the Tag of the three buzzer menu buttons,
    ''' so each button carries its mode as text.
    ''' </summary>
    Private Sub InitBuzzerTags()
        Try
            'Set Buzzer Tags
            mnuBtnBuzzerAuto.Tag = "Auto"
            mnuBtnBuzzerOn.Tag = "On"
            mnuBtnBuzzerOff.Tag = "Off"
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Relabels a tree depth-first from each node's Tag, which must hold the exact name of an
    ''' eNodesNames member; Enum.Parse is case-sensitive here and throws on an unknown or missing
    ''' tag, and with no Try block that exception reaches the caller.
    ''' </summary>
    Private Sub InitTreeViewNodesTexts(ByRef p_nodes As TreeNodeCollection)
        Dim tmpNodeEnum As eNodesNames

        For Each tmpNode As TreeNode In p_nodes
            'set the current value
            tmpNodeEnum = CType([Enum].Parse(GetType(eNodesNames), tmpNode.Tag.ToString()), eNodesNames)
            ' Enum values not listed keep the node's current text.
            Select Case tmpNodeEnum
                Case eNodesNames.eOperations
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations 'Bridge VLAN Protection
                Case eNodesNames.eEthernet
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet 'Ethernet
                Case eNodesNames.eExtAlarms
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvExtAlarms 'External Alarms
                Case eNodesNames.eAdvanced
                    tmpNode.Text = GlobalResource.frmOptionsTxt_TP2 'Advanced System 
                Case eNodesNames.eSystem
                    tmpNode.Text = GlobalResource.LinkWizTxt_wpSystemHeading 'System Name
                Case eNodesNames.eManagement
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement 'Management
                Case eNodesNames.eAirInterface
                    tmpNode.Text = GlobalResource.frmPMDialogTxt_grpAir 'Air Interface
                Case eNodesNames.eDateTime
                    tmpNode.Text = GlobalResource.genDateTime ' Date/Time
                Case eNodesNames.eInventory
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory 'Inventory
                Case eNodesNames.eSecurity
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity 'Security
                Case eNodesNames.eHss
                    tmpNode.Text = GlobalResource.frmCnfgMilRTMsg_HSSHeading ' Hub Site Syncronization
                Case eNodesNames.eServices
                    tmpNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvServices 'Services
            End Select

            ' Recurses into child nodes so nested levels are relabeled with the same mapping.
            If tmpNode.Nodes.Count > 0 Then
                InitTreeViewNodesTexts(tmpNode.Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the hub/bridge mode as two option buttons, then records both checked states as initial
    ''' values so the loaded mode is the baseline for IsDirty in ValidateBridge and isBridgingValid;
    ''' nothing changes when SiteConfig is Nothing.
    ''' </summary>
    Private Sub UpdateBridgeMode()


        Try

            If m_ODUReflectionObjRef.SiteConfig Is Nothing = False Then
                Select Case m_ODUReflectionObjRef.HubBridgeMode

                    Case GlobalConsts.eOduBridgeMode.Hub
                        optODUModeHub.Checked = True
                        optODUModeBridge.Checked = False
                    Case GlobalConsts.eOduBridgeMode.Bridge
                        optODUModeHub.Checked = False
                        optODUModeBridge.Checked = True
                    ' Any mode other than Hub or Bridge leaves both options unchecked, so neither
                    ' is shown as selected.
                    Case Else
                        optODUModeHub.Checked = False
                        optODUModeBridge.Checked = False
                End Select
                optODUModeHub.UpdateInitialValue(optODUModeHub.Checked)
                optODUModeBridge.UpdateInitialValue(optODUModeBridge.Checked)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    Private Sub UpdateAgingTime()
        Try
            If m_ODUReflectionObjRef.SiteConfig Is Nothing = False Then
                'In case Aging value is from calculation based only on VLAN, value can be negative

                If (m_ODUReflectionObjRef.SiteConfig.AgingTime < 0) OrElse (m_ODUReflectionObjRef.SiteConfig.AgingTime > AgingMax) Then
                    ' The box is switched to the Other type before the placeholder text is
                    ' written, and back to Integer before a numeric Value is set.
                    Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.Other
                    txtAging.Text = "--"
                Else
                    Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.Integer
                    txtAging.Value = CDbl(m_ODUReflectionObjRef.SiteConfig.AgingTime)
                End If

            Else

                ' With no SiteConfig the same "--" placeholder is shown.
                Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.Other
                txtAging.Text = "--"
            End If
            ' Records whatever is displayed, a number or "--", as the initial value so loading
            ' alone does not mark the box as changed.
            txtAging.UpdateInitialValue(txtAging.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads operational state, desired state and failure action for up to four Ethernet ports into
    ''' label/combo rows, shows or hides the rows by port count and GbE state, decides whether the
    ''' management row is editable, and shrinks the group box for missing LAN rows.
    ''' </summary>
    Private Sub UpdateLanPorts()

        Try
            Dim tmpSelectedIndex As Integer
            Dim SFPPortExist As Boolean = Me.m_ODUReflectionObjRef.IDUObj.IsExist
            Dim OduGbePortExist As Boolean = m_ODUReflectionObjRef.SiteConfig.OduGbeSupported
            Dim iduGbeSupported = m_ODUReflectionObjRef.IduGbeSupported
            'First set the combined gbe state
            Dim tmpCombinedGbeState =
                    GlobalMethods.GetCombinegGbeState(OduGbePortExist, SFPPortExist, iduGbeSupported)
            FillCEMAttr(tmpCombinedGbeState)
            'Get the ethernet ports configuration
            Dim ethPortsConfig As Dictionary(Of Integer, SEthPortStates) = Nothing
            tmpSelectedIndex = -1

            If m_ODUReflectionObjRef.SiteConfig Is Nothing = False Then
                ' Dictionary keys map to rows: 1 management, 2 service, 3 enterprise, 4 SFP; keys
                ' 2 and 3 are read only when NumOfLanPorts exceeds 0 and 1, and key 4 only when
                ' the SFP condition holds.
                ethPortsConfig = m_ODUReflectionObjRef.SiteConfig.EthPortStates

                'Management Port
                lblOperatingPort3.Text =
                    GlobalMethods.CEMCurStatusNameByEnum(ethPortsConfig(1).OperState)
                cbxDesiredPort3.Text =
                    GlobalMethods.CEMDesStatusNameByEnum(ethPortsConfig(1).AdminState)
                ' FindStringExact returns -1 when the text is not one of the combo's items, so the
                ' selected index is then -1.
                tmpSelectedIndex = Me.cbxDesiredPort3.FindStringExact(cbxDesiredPort3.Text)
                Me.cbxDesiredPort3.SelectedIndex = tmpSelectedIndex

                'Failure Action
                cbxFMPort3.Text =
                    GlobalMethods.CEMDesFAStatusByEnum(
                        ethPortsConfig(1).FailureAction)
                tmpSelectedIndex =
                    Me.cbxFMPort3.FindStringExact(cbxFMPort3.
                                                      Text)
                Me.cbxFMPort3.SelectedIndex = tmpSelectedIndex
                cbxDesiredPort3.updateInitialValue(cbxDesiredPort3.Text)
                cbxFMPort3.updateInitialValue(cbxFMPort3.Text)
                ' Later rules override earlier ones: enabled only with no LAN ports, replaced by
                ' the GbE rule when the product supports GbE, and forced off in read-only mode.
                Dim isManagementPortEnabled As Boolean = False

                If m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 0 Then
                    isManagementPortEnabled = True
                End If

                If m_productID.GbeSupported Then
                    isManagementPortEnabled = GlobalMethods.MngPortGbeEnabled(tmpCombinedGbeState)
                End If

                If BLCLAdapter.ReadOnlyMode Then
                    isManagementPortEnabled = False
                End If

                lblPort3.Enabled = isManagementPortEnabled
                lblOperatingPort3.Enabled = isManagementPortEnabled
                cbxDesiredPort3.Enabled = isManagementPortEnabled
                ' The failure-action combo is also disabled in the PortsGbeManagementSFP state
                ' even when the rest of the management row is enabled.
                cbxFMPort3.Enabled = (isManagementPortEnabled) And (Not tmpCombinedGbeState = GlobalMethods.CombinedGbeState.PortsGbeManagementSFP)

                'Service Port
                If m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 0 Then
                    lblOperatingPort1.Text =
                        GlobalMethods.CEMCurStatusNameByEnum(ethPortsConfig(2).OperState)
                    lblOperatingPort1.Visible = True
                    lblOperatingPort1.Enabled = True

                    'Set current value
                    cbxDesiredPort1.Text =
                        GlobalMethods.CEMDesStatusNameByEnum(ethPortsConfig(2).AdminState)
                    tmpSelectedIndex =
                        Me.cbxDesiredPort1.FindStringExact(cbxDesiredPort1.Text)
                    Me.cbxDesiredPort1.SelectedIndex = tmpSelectedIndex
                    Me.cbxDesiredPort1.Visible = True
                    lblPort1.Visible = True

                    cbxFMPort1.Text =
                        GlobalMethods.CEMDesFAStatusByEnum(
                            ethPortsConfig(2).FailureAction)
                    tmpSelectedIndex =
                        Me.cbxFMPort1.
                            FindStringExact(cbxFMPort1.Text)
                    Me.cbxFMPort1.SelectedIndex = tmpSelectedIndex
                    Me.cbxFMPort1.Visible = True
                    cbxDesiredPort1.updateInitialValue(cbxDesiredPort1.Text)
                    cbxFMPort1.updateInitialValue(cbxFMPort1.Text)
                Else
                    lblOperatingPort1.Visible = False
                    Me.cbxDesiredPort1.Visible = False
                    lblPort1.Visible = False
                    Me.cbxFMPort1.Visible = False
                End If

                'Enterprise Port
                If m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 1 Then

                    lblOperatingPort2.Text =
                        GlobalMethods.CEMCurStatusNameByEnum(ethPortsConfig(3).OperState)
                    lblOperatingPort2.Visible = True
                    lblOperatingPort2.Enabled = True
                    'Set current value
                    cbxDesiredPort2.Text =
                        GlobalMethods.CEMDesStatusNameByEnum(ethPortsConfig(3).AdminState)
                    tmpSelectedIndex =
                        Me.cbxDesiredPort2.
                            FindStringExact(cbxDesiredPort2.Text)
                    Me.cbxDesiredPort2.SelectedIndex = tmpSelectedIndex
                    Me.cbxDesiredPort2.Visible = True
                    lblPort2.Visible = True

                    cbxFMPort2.Text =
                        GlobalMethods.CEMDesFAStatusByEnum(
                            ethPortsConfig(3).FailureAction)
                    tmpSelectedIndex =
                        Me.cbxFMPort2.
                            FindStringExact(cbxFMPort2.Text)
                    Me.cbxFMPort2.SelectedIndex = tmpSelectedIndex
                    Me.cbxFMPort2.Visible = True
                    cbxDesiredPort2.updateInitialValue(cbxDesiredPort2.Text)
                    cbxFMPort2.updateInitialValue(cbxFMPort2.Text)
                Else
                    lblOperatingPort2.Visible = False
                    Me.cbxDesiredPort2.Visible = False
                    lblPort2.Visible = False
                    Me.cbxFMPort2.Visible = False

                End If
                ' The SFP row is shown in the PortsGbeSfp state, or in the PortsGbeManagementSFP
                ' state when at least one SFP port is reported; for example PortsGbeManagementSFP
                ' with zero SFP ports hides it.
                If (((m_ODUReflectionObjRef.NumOfSfpPorts > 0) AndAlso (tmpCombinedGbeState = GlobalMethods.CombinedGbeState.PortsGbeManagementSFP))) Or (tmpCombinedGbeState = GlobalMethods.CombinedGbeState.PortsGbeSfp) Then

                    lblOperatingPortSFP.Text =
                        GlobalMethods.CEMCurStatusNameByEnum(ethPortsConfig(4).OperState)
                    lblOperatingPortSFP.Visible = True
                    lblOperatingPortSFP.Enabled = True
                    'Set current value
                    cbxDesiredPortSFP.Text =
                        GlobalMethods.CEMDesStatusNameByEnum(ethPortsConfig(4).AdminState)
                    tmpSelectedIndex =
                        Me.cbxDesiredPortSFP.
                            FindStringExact(cbxDesiredPortSFP.Text)
                    Me.cbxDesiredPortSFP.SelectedIndex = tmpSelectedIndex
                    Me.cbxDesiredPortSFP.Visible = True
                    lblPortSfp.Visible = True

                    cbxFMPortSFP.Text =
                        GlobalMethods.CEMDesFAStatusByEnum(
                            ethPortsConfig(4).FailureAction)
                    tmpSelectedIndex =
                        Me.cbxFMPortSFP.
                            FindStringExact(cbxFMPortSFP.Text)
                    Me.cbxFMPortSFP.SelectedIndex = tmpSelectedIndex
                    Me.cbxFMPortSFP.Visible = True
                    ' The SFP failure action is displayed but can never be edited here.
                    Me.cbxFMPortSFP.Enabled = False
                    cbxDesiredPortSFP.updateInitialValue(cbxDesiredPortSFP.Text)
                    cbxFMPortSFP.updateInitialValue(cbxFMPortSFP.Text)
                Else
                    lblOperatingPortSFP.Visible = False
                    Me.cbxDesiredPortSFP.Visible = False
                    lblPortSfp.Visible = False
                    Me.cbxFMPortSFP.Visible = False
                End If

                'Set group box height
                If (m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 0) Then
                    Me.grpConnections.Height -= (cbxFMPort1.Height + cbxFMPort2.Height)
                ElseIf (m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 1) Then
                    Me.grpConnections.Height -= cbxFMPort2.Height
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Checks the aging value against the range for the selected mode and returns False with
    ''' Message set when it is out of range; the AgingMin field is reassigned as a side effect.
    ''' </summary>
    Private Function ValidateBridge(ByRef Message As String, _
                                     Optional ByVal ForceValidation As Boolean = False) As Boolean

        Try

            ' When the Advanced tab has been removed from the tab control, there is nothing to
            ' validate.
            If Me.tabsSite.TabPages.Contains(tpAdvanced) = False Then
                Return True
            End If
            'Validate aging values
            If (Me.optODUModeHub.IsDirty Or Me.txtAging.IsDirty) Or ForceValidation Then
                Dim numValAging As Double
                If Me.optODUModeHub.Checked = False Then
                    'Validate user's selection
                    AgingMin = AgingBridgeMin
                    ' An empty aging box counts as valid and ends validation.
                    If Me.txtAging.Text = "" Then
                        Return True
                    End If
                    ' A disabled aging box skips the range check and passes.
                    If Me.txtAging.Enabled = True Then
                        numValAging = Me.txtAging.Value
                        If (numValAging < AgingMin) OrElse (numValAging > AgingMax) Then
                            Message = GlobalConsts.WmuxAgingProblemsBridge
                            Return False
                        End If
                    End If
                Else
                    'Validate user's selection
                    AgingMin = AgingHubMin
                    If Me.txtAging.Text = "" Then
                        Return True
                    End If
                    If Me.txtAging.Enabled = True Then
                        numValAging = Me.txtAging.Value
                        If (numValAging < AgingMin) OrElse (numValAging > AgingMax) Then
                            Message = GlobalConsts.WmuxAgingProblemsHub
                            Return False
                        End If
                    End If
                End If
            End If

            Return True 'All OK

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On an exception the result is False and Message is left as it was.
            Return False
        End Try
    End Function
#Region "Configuration data validation functions"

    ''' <summary>
    ''' Combines the aging check with a ring-compatibility check; p_errMessage is cleared first, and
    ''' the control to focus is returned through p_selectedControl.
    ''' </summary>
    Private Function isBridgingValid(ByRef p_selectedControl As System.Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        'return value is configturation is valid 
        Try
            Dim retVal As Boolean = True
            p_errMessage = ""

            If ValidateBridge(p_errMessage) = False Then
                ' Any aging failure points the user at the aging box.
                p_selectedControl = txtAging
                retVal = False
            Else
                retVal = True
            End If

            ' Runs even after an aging failure and, if it also fails, replaces the message and
            ' selected control; a change away from hub mode is refused while the ring link mode is
            ' RPL or NonRPL.
            If MasterSiteReflector.RingObj Is Nothing = False AndAlso MasterSiteReflector.RingObj.Supported Then
                If optODUModeHub.IsDirty AndAlso Not optODUModeHub.Checked Then
                    If MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.RPL OrElse _
                        MasterSiteReflector.RingObj.LinkMode = CRingDataObj.eRingLinkMode.NonRPL Then

                        p_errMessage = GlobalResource.RingBridgeAndRingValidationFailure

                        p_selectedControl = optODUModeBridge
                        retVal = False
                    End If
                End If
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Passes the three typed IP fields, the opposite IP from the device model and the product's
    ''' IP-configure flag to CValidateIPs, which fills p_errMessage and the index of the bad field.
    ''' </summary>
    Private Function isIPValid(ByRef p_selectedControl As System.Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        'return value is configturation is valid
        Try
            Dim retVal As Boolean = True
            Dim errInField As Integer = -1
            p_errMessage = ""

            If CValidateIPs.IsIpParamsValid(txtFirstIp.Text, m_ODUReflectionObjRef.IPParamsObj.OppositeIP, txtFirstSubnetMask.Text, txtFirstGateway.Text, _
                                            m_productID.IPConfigureSupported, p_errMessage, errInField, False) = False Then
                ' Index 0, 1 or 2 selects IP, subnet mask or gateway; any other index leaves
                ' p_selectedControl as the caller passed it.
                Select Case errInField
                    Case 0
                        p_selectedControl = txtFirstIp
                    Case 1
                        p_selectedControl = txtFirstSubnetMask
                    Case 2
                        p_selectedControl = txtFirstGateway
                End Select
                retVal = False
            Else
                retVal = True
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Validates the transmit power only when the product supports it and the spin control changed;
    ''' otherwise it returns True without checks.
    ''' </summary>
    Private Function isTxPowerValid(ByRef p_selectedControl As System.Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        'return value is configturation is valid 
        Try
            Dim retVal As Boolean = True
            Dim minValue As Integer = 0
            Dim maxValue As Integer = 0
            p_errMessage = ""

            If m_productID Is Nothing = False AndAlso m_productID.TxPowerSupported Then
                If udTxPower.IsDirty Then
                    minValue = Me.m_ODUReflectionObjRef.MinTxPowerValue
                    ' The upper bound is the maximum power at LinkManager.MinRateIndex, and the
                    ' lower bound is MinTxPowerValue.
                    maxValue = Me.m_ODUReflectionObjRef.MaxTxPowerValues(Link.LinkManager.MinRateIndex)

                    Try
                        ' Text must be within bounds and equal its own Int32 round-trip: "05" and
                        ' "+5" fail because they come back as "5", and "5.0" or non-numeric text
                        ' makes a conversion throw into the inner handler; Or evaluates all three
                        ' conversions.
                        If Convert.ToDouble(udTxPower.Text) > maxValue Or _
                            Convert.ToDouble(udTxPower.Text) < minValue Or _
                            Not Convert.ToInt32(udTxPower.Text).ToString = udTxPower.Text Then
                            p_errMessage = _
                                String.Format(GlobalResource.frmCnfgMilRTMsg_TX_POWER_ERR_MESSAGE_PREFIX, minValue, maxValue)

                            p_selectedControl = udTxPower
                            retVal = False
                        Else
                            ' An accepted value opens a modal status dialog for CBW-capable
                            ' products unless the form was canceled; the dialog is disposed once
                            ' it closes.
                            If m_productID.CBWSupported AndAlso (Me.m_ODUReflectionObjRef Is Nothing = False) Then
                                If (Not Me.m_isCanceled) Then
                                    Dim tmpfrmTxPowerStatus As New frmTxPowerStatus(m_ODUReflectionObjRef, Convert.ToInt32(udTxPower.Text))
                                    tmpfrmTxPowerStatus.ShowDialog()
                                    tmpfrmTxPowerStatus.Dispose()
                                End If
                            End If
                            retVal = True
                        End If
                    Catch ex As Exception

                        ' A conversion failure reports the same range message as an out-of-range
                        ' value.
                        p_errMessage = _
                            String.Format(GlobalResource.frmCnfgMilRTMsg_TX_POWER_ERR_MESSAGE_PREFIX, minValue, maxValue)

                        p_selectedControl = udTxPower
                        Return False
                    End Try
                End If
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Validates the channel through whichever control is active: the specific-channel spin when
    ''' visible, otherwise the channel combo.
    ''' </summary>
    Private Function isChannelValid(ByRef p_selectedControl As System.Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        'return value is configturation is valid 
        Try
            Dim retVal As Boolean = True
            p_errMessage = ""

            If isSpecificInstallationChannelVisible() Then
                If udSpecific.IsDirty Then
                    ' CheckChannelRange tests the text against Low, High and Increment and writes
                    ' its own message on failure; on success the message is cleared, and
                    ' udSpecific is the selected control either way.
                    If GlobalMethods.CheckChannelRange(udSpecific.Text, p_errMessage, Me.Low, Me.High, Me.Increment) Then
                        retVal = True

                        p_errMessage = ""
                        p_selectedControl = udSpecific
                    Else
                        retVal = False
                        p_selectedControl = udSpecific
                    End If
                    ' After a specific-channel edit, the combo's current text becomes its initial
                    ' value.
                    cbxChannel.updateInitialValue(cbxChannel.Text)
                End If
            Else
                If cbxChannel.IsDirty Then
                    ' After a combo edit, the spin's current value becomes its initial value.
                    udSpecific.UpdateInitialValue(udSpecific.Value)
                End If
            End If
            Return retVal

        Catch ex As Exception
            ' On an exception the function falls through and returns Boolean's default, False,
            ' after logging.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Raises an apply alert when the new channel's band, centre plus or minus half the channel
    ''' bandwidth, overlaps the span between 5600 and 5650; no value is returned.
    ''' </summary>
    Private Sub HandleWarningForDFSChannelETSI()

        Try
            Dim newChannelValue As Integer = -1
            If cbxChannel.IsDirty = True Then

                ' A value below c_kHzInMHz is multiplied by it before comparing; larger values are
                ' used as they are.
                If Convert.ToDouble(cbxChannel.Text) < (CDbl(WmuxCommonCS.GlobalConsts.c_kHzInMHz)) Then
                    newChannelValue = Convert.ToInt32(Convert.ToDouble(cbxChannel.Text) * (CDbl(WmuxCommonCS.GlobalConsts.c_kHzInMHz)))
                Else
                    newChannelValue = Convert.ToInt32(cbxChannel.Text)
                End If

            End If
            ' When both controls changed, the spin value overrides the combo value.
            If udSpecific.IsDirty = True Then
                If CDbl(udSpecific.Value) < (CDbl(WmuxCommonCS.GlobalConsts.c_kHzInMHz)) Then
                    newChannelValue = Convert.ToInt32(CDbl(udSpecific.Value) * (CDbl(WmuxCommonCS.GlobalConsts.c_kHzInMHz)))
                Else
                    newChannelValue = CInt(udSpecific.Value)
                End If
            End If

            ' The -1 start value means neither control changed, so no check is made.
            If newChannelValue < 0 Then
                Return 'Invalid Channel values -> Don't check
            End If

            Dim curCBWConfig = Convert.ToDouble(cmbCBWValues.Text)
            Dim tempSumBandWidth As Double = curCBWConfig / 2

            ' Example: channel 5630 with bandwidth 40 gives half 20, and 5650 > 5600 and 5610 <
            ' 5650 raise the alert; channel 5580 with bandwidth 20 gives 5590, which is not above
            ' 5600, so no alert.
            If newChannelValue + tempSumBandWidth > 5600 AndAlso newChannelValue - tempSumBandWidth < 5650 Then
                Call BraveRo.AlertsManager.AddAlert(AlertsManager.eSenders.eConfigSiteApply, GlobalConsts.eAlertIds.ChannelBandWidthAroundFreqCentralChannelNotAllowedInEtsiCntry)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Refuses one fixed link ID and any ID shorter than eight characters, pointing at the SSID
    ''' box.
    ''' </summary>
    Private Function isSSIDValid(ByRef p_selectedControl As System.Windows.Forms.Control, ByRef p_errMessage As String) As Boolean
        'return value is configuration is valid 
        Try
            Dim retVal As Boolean = True
            p_errMessage = ""

            ' Underscores are removed before the comparison, and under Option Compare Text case is
            ' ignored, so variants that differ only by underscores or case are also refused.
            If txtSSId.Text.Replace("_", "") = "SELUCREH" Then
                p_selectedControl = txtSSId
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_SelectLinkId
                retVal = False
            ElseIf txtSSId.Text.Length < 8 Then
                p_selectedControl = txtSSId
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_LinkIdMinLength
                retVal = False
            Else
                retVal = True
            End If

            Return retVal

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region
#End Region

End Class
