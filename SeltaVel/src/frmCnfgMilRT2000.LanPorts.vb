' Fills part of the configuration form from the device reflection object m_ODUReflectionObjRef and
' its SiteConfig: tab and tree captions, bridge mode, aging time, LAN port rows and CRC (FCS)
' error icons. The bridge, aging and port methods set each control's value and then call
' UpdateInitialValue, so the control keeps the device value as its baseline. UpdateLanPorts and
' UpdateCrcErrorsData build the combined GbE state from the same three inputs and use the same
' port-count and SFP conditions, so they show and hide the same rows. Most methods catch
' exceptions and log them with ErrorLogger, which leaves controls partly filled rather than
' stopping the form; InitTreeViewNodesTexts and UpdateCrcErrorsData have no Try and pass
' exceptions to their callers.
Option Explicit On
Option Strict On
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalMethods
Imports WmuxSnmpMng
Imports WmuxMVCInterfaces.ExternalParameters
Imports WmuxMVCInterfaces
Imports WmuxMVCInterfaces.WizardData
Imports WmuxMVCControllers
Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so handlers elsewhere in the class can bind to their events with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents pnlProtocolModel As System.Windows.Forms.Panel
    Private WithEvents rbtnV1V3 As WmuxCommonCS.CRadioButton
    Private WithEvents rbtnV3 As WmuxCommonCS.CRadioButton
    Private WithEvents rbtnV1 As WmuxCommonCS.CRadioButton

    ''' <summary>
    ''' Secondary forms held as WithEvents fields, so the form can handle events that these dialogs
    ''' raise.
    ''' </summary>
    Private WithEvents m_frmLinkPassword As WmuxWizard.frmLinkPassword
    Private WithEvents frmHostIpInstance As frmHostIP

#Region " Methods "
#Region "Direct updating Members"
    ''' <summary>
    ''' Gives each tab page its caption from GlobalResource, using the same resource keys that
    ''' InitTreeViewNodesTexts uses for the matching tree nodes, so a tab and its node show the same
    ''' text. If a lookup throws, the exception is logged and the remaining tabs keep their designer
    ''' text.
    ''' </summary>
    Private Sub InitTabPageName()
        Try
            ' init the TabPage name
            Me.tpSystem.Text = GlobalResource.LinkWizTxt_wpSystemHeading
            Me.tpAirInterface.Text = GlobalResource.frmPMDialogTxt_grpAir
            Me.tpTxPowerAntenna.Text = GlobalResource.frmCnfgMilRT2000Msg_tpTxPower
            Me.tpHubSiteSync.Text = GlobalResource.frmCnfgMilRTMsg_HSSHeading
            Me.tpManagement.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement
            Me.tpInventory.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory
            Me.tpSecurity.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity
            Me.tpDTClock.Text = GlobalResource.genDateTime
            Me.tpAdvanced.Text = GlobalResource.frmOptionsTxt_TP2
            Me.tpAdvEthernet.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet
            Me.tpAdvServices.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvServices
            Me.tpAdvExtAlarms.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvExtAlarms
            Me.tpAdvOperations.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations
            Me.tpAdvRadar.Text = GlobalResource.FalseRadarTitle
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the tree depth-first. Each node's Tag must hold the name of an eNodesNames member, for
    ''' example "eEthernet" gives the Ethernet caption. A null Tag or an unknown name makes the
    ''' parse throw, and with no Try here that exception goes to the caller. Enum values not listed
    ''' in the Select keep their current text.
    ''' </summary>
    Private Sub InitTreeViewNodesTexts(ByRef p_nodes As TreeNodeCollection)
        Dim enuNode As UIConsts.eNodesNames
        For Each treeNode As TreeNode In p_nodes
            enuNode = CType([Enum].Parse(GetType(UIConsts.eNodesNames), treeNode.Tag.ToString()), UIConsts.eNodesNames)
            Select Case enuNode
                Case UIConsts.eNodesNames.eOperations
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvOperations

                Case UIConsts.eNodesNames.eEthernet
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet

                Case UIConsts.eNodesNames.eExtAlarms
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvExtAlarms

                Case UIConsts.eNodesNames.eAdvanced
                    treeNode.Text = GlobalResource.frmOptionsTxt_TP2

                Case UIConsts.eNodesNames.eSystem
                    treeNode.Text = GlobalResource.LinkWizTxt_wpSystemHeading

                Case UIConsts.eNodesNames.eManagement
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpManagement

                Case UIConsts.eNodesNames.eAirInterface
                    treeNode.Text = GlobalResource.frmPMDialogTxt_grpAir

                Case UIConsts.eNodesNames.eDateTime
                    treeNode.Text = GlobalResource.genDateTime

                Case UIConsts.eNodesNames.eInventory
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpInventory

                Case UIConsts.eNodesNames.eSecurity
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpSecurity

                Case UIConsts.eNodesNames.eHss
                    treeNode.Text = GlobalResource.frmCnfgMilRTMsg_HSSHeading

                Case UIConsts.eNodesNames.eTxPower
                    treeNode.Text = GlobalResource.frmCnfgMilRT2000Msg_tpTxPower

                Case UIConsts.eNodesNames.eServices
                    treeNode.Text = GlobalResource.frmCnfgMilRTTxt_tpAdvServices

            End Select
            ' Recurses into the child nodes after renaming the parent, so nested nodes at any
            ' depth are renamed as well.
            If treeNode.Nodes.Count > 0 Then _
                InitTreeViewNodesTexts(treeNode.Nodes)
        Next
    End Sub
    ''' <summary>
    ''' Puts a fixed string in each buzzer menu button's Tag, so code that reads the Tag can tell
    ''' the three buttons apart.
    ''' </summary>
    Private Sub InitBuzzerTags()
        Try
            Me.mnuBtnBuzzerAuto.Tag = "Auto"
            Me.mnuBtnBuzzerOn.Tag = "On"
            Me.mnuBtnBuzzerOff.Tag = "Off"
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Without SiteConfig, returns before touching either option or its baseline. A mode other than
    ''' HUB or Bridge clears both options.
    ''' </summary>
    Private Sub UpdateBridgeMode()
        Try
            If Me.m_ODUReflectionObjRef.SiteConfig Is Nothing Then
                Return
            End If
            Select Case m_ODUReflectionObjRef.HubBridgeMode
                Case GlobalConsts.eOduBridgeMode.HUB
                    Me.optODUModeHub.Checked = True
                    Me.optODUModeBridge.Checked = False
                Case GlobalConsts.eOduBridgeMode.Bridge
                    Me.optODUModeHub.Checked = False
                    Me.optODUModeBridge.Checked = True
                Case Else
                    Me.optODUModeHub.Checked = False
                    Me.optODUModeBridge.Checked = False
            End Select
            ' The baselines are recorded after Checked is set, so they hold the device's mode and
            ' not the previous display.
            optODUModeHub.UpdateInitialValue(optODUModeHub.Checked)
            optODUModeBridge.UpdateInitialValue(optODUModeBridge.Checked)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub 'UpdateBridgeMode
    ''' <summary>
    ''' A valid AgingTime must lie between 0 and AgingMax inclusive. If AgingMax is 300, a value of
    ''' 300 is shown as a number and 301 is shown as "--".
    ''' </summary>
    Private Sub UpdateAgingTime()
        Try
            If Me.m_ODUReflectionObjRef.SiteConfig Is Nothing Then
                ' NumberType is switched to Other before "--" is written, because the box's
                ' numeric type would not otherwise describe that text.
                Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.Other
                Me.txtAging.Text = "--"
            Else
                If Me.m_ODUReflectionObjRef.SiteConfig.AgingTime < 0 OrElse Me.m_ODUReflectionObjRef.SiteConfig.AgingTime > Me.AgingMax Then
                    'If (AgingTime is not in the range) OR (not able to read parameters from the ODU):
                    Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.Other
                    Me.txtAging.Text = "--"
                Else ' if it has a number within the range
                    Me.txtAging.NumberType = NumericalTextBox.NumericalTypes.IntegerNonNegative
                    Me.txtAging.Value = Me.m_ODUReflectionObjRef.SiteConfig.AgingTime
                End If
            End If

            ' The baseline is taken from Text in both branches, so "--" becomes the initial value
            ' when the time cannot be shown.
            txtAging.UpdateInitialValue(txtAging.Text)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Fills one row per port from the EthPortStates dictionary. Key 1 feeds the Port3 (ODU) row,
    ''' key 2 LAN1, key 3 LAN2 and key 4 SFP. In each row the operating label comes from OperState,
    ''' the desired combo from AdminState and the FM combo from FailureAction.
    ''' </summary>
    Private Sub UpdateLanPorts()
        Try
            Dim mngPortIsEnable As Boolean = m_ODUReflectionObjRef.IDUObj.IsExist
            Dim oduGbeSupported As Boolean = m_ODUReflectionObjRef.SiteConfig.OduGbeSupported
            Dim iduGbeSupported As Boolean = m_ODUReflectionObjRef.IduGbeSupported
            Dim gbeState As GlobalMethods.CombinedGbeState = GlobalMethods.GetCombinegGbeState(oduGbeSupported, mngPortIsEnable, iduGbeSupported)
            Me.FillCEMAttr(gbeState)
            Dim PortStates As Dictionary(Of Int32, SEthPortStates)
            Dim curIndex As Integer = -1
            Dim isDisable As Boolean
            PortStates = Nothing
            If Me.m_ODUReflectionObjRef.SiteConfig IsNot Nothing Then
                PortStates = Me.m_ODUReflectionObjRef.SiteConfig.EthPortStates

                lblOperatingPort3.Text = GlobalMethods.CEMCurStatusNameByEnum(CType(PortStates(1).OperState, eLanCurrentStatus))
                cbxDesiredPort3.Text = GlobalMethods.CEMDesStatusNameByEnum(CType(PortStates(1).AdminState, eLanDesiredStatus))
                ' FindStringExact returns -1 when the mapped name is not among the items, and a
                ' SelectedIndex of -1 leaves the combo with no selection.
                curIndex = cbxDesiredPort3.FindStringExact(cbxDesiredPort3.Text)
                cbxDesiredPort3.SelectedIndex = curIndex

                cbxFMPort3.Text = GlobalMethods.CEMDesFAStatusByEnum(CType(PortStates(1).FailureAction, eLanFAStatus))
                curIndex = cbxFMPort3.FindStringExact(cbxFMPort3.Text)
                cbxFMPort3.SelectedIndex = curIndex
                cbxDesiredPort3.updateInitialValue(cbxDesiredPort3.Text)
                cbxFMPort3.updateInitialValue(cbxFMPort3.Text)
                ' isDisable ends up as the Enabled value for the Port3 row, and the last rule that
                ' applies wins. It starts False, becomes True when there are no LAN ports, is
                ' replaced by MngPortGbeEnabled when the product supports GbE, and is forced False
                ' in read-only mode.
                If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 0 Then
                    isDisable = True
                End If
                If Me.m_productID.GbeSupported Then
                    isDisable = MngPortGbeEnabled(gbeState)
                End If
                If Link.BLCLAdapter.ReadOnlyMode Then
                    isDisable = False
                End If
                Me.lblPort3.Enabled = isDisable
                Me.lblOperatingPort3.Enabled = isDisable
                Me.cbxDesiredPort3.Enabled = isDisable
                ' The FM combo has one extra rule: it stays disabled in the SFP_Uplink state even
                ' when the rest of the row is enabled.
                Me.cbxFMPort3.Enabled = isDisable And gbeState <> CombinedGbeState.SFP_Uplink
                ' The tooltip always lists the ODU cable CRC count. The IDU cable count is
                ' appended only when LAN1 exists and sync loss is supported.
                Dim notifyText As String = GlobalResource.oduCrcErrorsOduPort + ": " + CStr(Me.m_ODUReflectionObjRef.CrcData.OduCableCrcErrors)
                ' Without any LAN port, the LAN1 row and its CRC panel are hidden and dictionary
                ' key 2 is never read.
                If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 0 Then

                    lblOperatingPort1.Text = GlobalMethods.CEMCurStatusNameByEnum(CType(PortStates(2).OperState, eLanCurrentStatus))
                    lblOperatingPort1.Visible = True
                    lblOperatingPort1.Enabled = True
                    cbxDesiredPort1.Text = GlobalMethods.CEMDesStatusNameByEnum(CType(PortStates(2).AdminState, eLanDesiredStatus))

                    curIndex = Me.cbxDesiredPort1.FindStringExact(cbxDesiredPort1.Text)
                    cbxDesiredPort1.SelectedIndex = curIndex
                    cbxDesiredPort1.Visible = True
                    lblPort1.Visible = True
                    cbxFMPort1.Text = GlobalMethods.CEMDesFAStatusByEnum(CType(PortStates(2).FailureAction, eLanFAStatus))

                    curIndex = Me.cbxFMPort1.FindStringExact(cbxFMPort1.Text)
                    cbxFMPort1.SelectedIndex = curIndex
                    cbxFMPort1.Visible = True
                    cbxDesiredPort1.updateInitialValue(cbxDesiredPort1.Text)
                    cbxFMPort1.updateInitialValue(cbxFMPort1.Text)
                    If Me.m_productID.OduSyncLossSupported Then
                        ' Raises the synchronization-loss-threshold interrupt through the link
                        ' manager with m_community each time this row is filled.
                        CType(Link.LinkManager, IDeviceReflectionManager).RaiseBLInterrupt(eBLInterruptTypes.SYNCHRONIZATION_LOSS_THRESHOLD, Nothing, m_community)
                        notifyText += Environment.NewLine + GlobalResource.iduCrcErrorsOduPort + ": " + CStr(Me.m_ODUReflectionObjRef.CrcData.IduCableCrcErrors)
                    End If
                Else
                    lblOperatingPort1.Visible = False
                    cbxDesiredPort1.Visible = False
                    lblPort1.Visible = False
                    cbxFMPort1.Visible = False
                    lan1CrcPanel.Visible = False
                End If
                ' The LAN2 row needs at least two LAN ports. Otherwise it is hidden together with
                ' its CRC panel, and key 3 is never read.
                If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 1 Then

                    lblOperatingPort2.Text = GlobalMethods.CEMCurStatusNameByEnum(CType(PortStates(3).OperState, eLanCurrentStatus))
                    lblOperatingPort2.Visible = True
                    lblOperatingPort2.Enabled = True
                    cbxDesiredPort2.Text = GlobalMethods.CEMDesStatusNameByEnum(CType(PortStates(3).AdminState, eLanDesiredStatus))
                    curIndex = cbxDesiredPort2.FindStringExact(cbxDesiredPort2.Text)
                    cbxDesiredPort2.SelectedIndex = curIndex
                    cbxDesiredPort2.Visible = True
                    lblPort2.Visible = True
                    cbxFMPort2.Text = GlobalMethods.CEMDesFAStatusByEnum(CType(PortStates(3).FailureAction, eLanFAStatus))
                    curIndex = cbxFMPort2.FindStringExact(cbxFMPort2.Text)
                    cbxFMPort2.SelectedIndex = curIndex
                    cbxFMPort2.Visible = True
                    cbxDesiredPort2.updateInitialValue(cbxDesiredPort2.Text)
                    cbxFMPort2.updateInitialValue(cbxFMPort2.Text)
                Else
                    lblOperatingPort2.Visible = False
                    cbxDesiredPort2.Visible = False
                    lblPort2.Visible = False
                    cbxFMPort2.Visible = False
                    lan2CrcPanel.Visible = False

                End If
                ' AndAlso binds tighter than Or, so this reads (NumOfSfpPorts > 0 AndAlso
                ' SFP_Uplink) Or Double_GbE_SFP_Downlink. The Double_GbE_SFP_Downlink state
                ' therefore shows the SFP row even when NumOfSfpPorts is 0.
                If Me.m_ODUReflectionObjRef.NumOfSfpPorts > 0 AndAlso gbeState = CombinedGbeState.SFP_Uplink Or gbeState = CombinedGbeState.Double_GbE_SFP_Downlink Then
                    lblOperatingPortSFP.Text = GlobalMethods.CEMCurStatusNameByEnum(CType(PortStates(4).OperState, eLanCurrentStatus))
                    lblOperatingPortSFP.Visible = True
                    lblOperatingPortSFP.Enabled = True
                    cbxDesiredPortSFP.Text = GlobalMethods.CEMDesStatusNameByEnum(CType(PortStates(4).AdminState, eLanDesiredStatus))
                    curIndex = cbxDesiredPortSFP.FindStringExact(cbxDesiredPortSFP.Text)
                    cbxDesiredPortSFP.SelectedIndex = curIndex
                    cbxDesiredPortSFP.Visible = True
                    lblPortSfp.Visible = True
                    cbxFMPortSFP.Text = GlobalMethods.CEMDesFAStatusByEnum(CType(PortStates(4).FailureAction, eLanFAStatus))
                    curIndex = cbxFMPortSFP.FindStringExact(cbxFMPortSFP.Text)
                    cbxFMPortSFP.SelectedIndex = curIndex
                    cbxFMPortSFP.Visible = True
                    ' The SFP failure-action combo is filled and shown but always left disabled.
                    cbxFMPortSFP.Enabled = False
                    cbxDesiredPortSFP.updateInitialValue(cbxDesiredPortSFP.Text)
                    cbxFMPortSFP.updateInitialValue(cbxFMPortSFP.Text)
                Else
                    lblOperatingPortSFP.Visible = False
                    cbxDesiredPortSFP.Visible = False
                    lblPortSfp.Visible = False
                    cbxFMPortSFP.Visible = False
                    sfpCrcPanel.Visible = False
                End If
                ' The ODU port icon appears when either cable CRC counter is above zero, for
                ' example IDU 0 and ODU 3, and its text is the notifyText built above.
                UpdateCrcNotifyIcon(OduCrcPanel, Me.lblPort3, Me.m_ODUReflectionObjRef.CrcData.IduCableCrcErrors > 0 Or Me.m_ODUReflectionObjRef.CrcData.OduCableCrcErrors > 0, notifyText)
                ' Shrinks the connections group by the height of the hidden rows: two FM combo
                ' heights for no LAN ports, one for a single port. The amount is taken from the
                ' current height on each call.
                If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 0 Then
                    Me.grpConnections.Height -= Me.cbxFMPort1.Height + Me.cbxFMPort2.Height
                ElseIf Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts = 1 Then
                    Me.grpConnections.Height -= Me.cbxFMPort2.Height
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Update the labels that showing an error , according to given notify data 
    ''' </summary>
    Private Sub UpdateCrcErrorsData()
        ' Nothing is updated when CrcData is missing. There is no Try here, so a missing
        ' SiteConfig or IDUObj throws to the caller.
        Dim crcData As CrcDataHolder = Me.m_ODUReflectionObjRef.CrcData
        If crcData Is Nothing Then
            Exit Sub
        End If
        If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 0 Then
            ' LAN1's icon is set only when the LAN1 row exists, the same condition UpdateLanPorts
            ' uses. For example, 5 errors show the icon with "LAN1 FCS errors: 5".
            UpdateCrcNotifyIcon(Me.lan1CrcPanel, Me.lblPort1, crcData.Lan1CrcErrors > 0, "LAN1 FCS errors: " + CStr(crcData.Lan1CrcErrors))
        End If
        If Me.m_ODUReflectionObjRef.SiteConfig.NumOfLanPorts > 1 Then
            UpdateCrcNotifyIcon(Me.lan2CrcPanel, Me.lblPort2, crcData.Lan2CrcErrors > 0, "LAN2 FCS errors: " + CStr(crcData.Lan2CrcErrors))
        End If
        ' Recomputes the GbE state from the same three inputs, in the same order, as
        ' UpdateLanPorts, so the SFP check below matches whether the SFP row is shown.
        Dim gbeState As GlobalMethods.CombinedGbeState = GetCombinegGbeState(Me.m_ODUReflectionObjRef.SiteConfig.OduGbeSupported, Me.m_ODUReflectionObjRef.IDUObj.IsExist, Me.m_ODUReflectionObjRef.IduGbeSupported)
        ' Uses the same precedence as UpdateLanPorts: in the Double_GbE_SFP_Downlink state the SFP
        ' icon is updated whatever the SFP port count.
        If Me.m_ODUReflectionObjRef.NumOfSfpPorts > 0 AndAlso gbeState = CombinedGbeState.SFP_Uplink Or gbeState = CombinedGbeState.Double_GbE_SFP_Downlink Then
            UpdateCrcNotifyIcon(Me.sfpCrcPanel, Me.lblPortSfp, crcData.SfpCrcErrors > 0, "SFP FCS errors: " + CStr(crcData.SfpCrcErrors))
        End If
    End Sub
#End Region
End Class
