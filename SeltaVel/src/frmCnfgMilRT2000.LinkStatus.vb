Option Compare Text

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.BLTypes
Imports WmuxSnmpMng
Imports BraveRo
Imports WmuxMVCInterfaces

Imports BraveRo.ExceptionHandling

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region "frmCnfgMilRT.Link_SNMPResponseAll_Link Status Events"
#Region "Enable/Disable UI changes based on the Link.Status"
    ''' <summary>
    ''' With True, enables the link-editing controls only outside read-only mode; with False,
    ''' disables them all with no read-only check. The True branch never sets EnableAntennaType to
    ''' False, so it keeps its earlier value when neither antenna condition holds.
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

                    If m_productID.GbeSupported Then
                        ' On GbE-capable products, antenna type becomes editable only for these
                        ' two connection types.
                        If m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType = GlobalConsts.eAntennaConnectionType.RFIUSGbeCombined OrElse m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType = GlobalConsts.eAntennaConnectionType.ExternalAntennaNG Then
                            ctlTxPowerAntenna.EnableAntennaType = True
                        End If
                    End If

                    ' Non-GbE products allow antenna type editing when the antenna gain is
                    ' external.
                    If m_productID.AntennaGainExternal AndAlso Not m_productID.GbeSupported Then
                        ctlTxPowerAntenna.EnableAntennaType = True
                    End If

                    If Not m_productID Is Nothing AndAlso m_productID.LinkPasswordSupported Then
                        btnChangeLinkPassword.Enabled = True
                    End If

                    ctlHotStanby.Enabled = True

                End If

            Else
                ' The disable path also turns off the password button; enableLinkPasswordUIChanges
                ' runs afterwards in LinkStatusUpdated and may turn it back on.
                txtSSId.Enabled = False
                cbxChannel.Enabled = False
                udSpecific.Enabled = False
                btnChangeLinkPassword.Enabled = False
                cmbCBWValues.Enabled = False
                lblCBWValue.Enabled = False
                ctlTxPowerAntenna.EnableAntennaType = False
                ctlHotStanby.Enabled = False

            End If


        Catch ex As Exception
            ' Errors are logged and swallowed here, as in every handler of this class, so a UI
            ' failure never reaches the SNMP response path.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' LinkStatusUpdated calls this after enableLinkStatusUIChanges, so this call decides the
    ''' password button. Example: in Connecting, the SSID flag False first disables the button, then
    ''' the password flag True re-enables it if not read-only and the product supports link
    ''' passwords.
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

#End Region

#Region "Apply Link Disconnection USER CHANGES  are not applied (I.E. Frequency , Bandwidth, Power ,...)"
    ''' <summary>
    ''' Does nothing while m_moveToInstallModeCausedResynch is set, so an expected drop into install
    ''' mode is not reported. Otherwise it blocks Apply, detaches handlers and tells the user. An
    ''' open password dialog that already succeeded is disposed silently; one that did not is closed
    ''' through a command that first shows the disconnection message.
    ''' </summary>
    Private Sub applyLinkDisconnection()
        Try
            ' LinkStatusUpdated clears this flag in the install-disconnected, waiting and
            ' disconnecting-to-install states, so later disconnections are reported again.
            If Not m_moveToInstallModeCausedResynch Then
                m_blockApply = True
                cmdApply.Enabled = False
                removeHandlers()
                If Not m_frmLinkPassword Is Nothing Then
                    If m_frmLinkPassword.ChangedSuccessfully = True Then
                        m_frmLinkPassword.Dispose()
                        m_frmLinkPassword = Nothing
                    Else
                        ' The dialog, message, caption, buttons and icon go to a command object
                        ' instead of MessageBox.Show, so the message belongs to the password
                        ' dialog being closed.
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
#End Region

#Region "Apply Link Disconnection USER CHANGES  are not applied (I.E. Frequency , Bandwidth, Power ,...)"
    ''' <summary>
    ''' Handles only the password dialog: it is disposed if the change succeeded, otherwise closed
    ''' with the reconnection message. Apply and the handlers are not restored here.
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
#End Region

    ''' <summary>
    ''' Unlike applyLinkDisconnection, there is no install-mode guard, and an open password dialog
    ''' is always closed with the unreachable message, whatever its ChangedSuccessfully value.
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


#End Region

#Region "Link Status Updated (e.g. connected, connecting, waiting for link, disconnected,...)"
    'Perform  Link Status operations After Receiving all response from the ODU and updating UI(HSS ,Informational) (I.E enable/disable UI elements based on the current link status)
    Private Sub LinkStatusUpdated()

        Try
            Try


                ' These are locals despite the m_ prefix. Both start False, so a status not listed
                ' below leaves the link and password controls disabled.
                Dim m_SSIDEnabled As Boolean = False
                Dim m_passwordBtnEnabled As Boolean = False

                ' Connected and the install/waiting states keep the link fields locked, but open
                ' the clock button when not read-only. The transitional states allow only the
                ' password button. UnknownState locks both and closes the DTC dialog.
                Select Case Link.BasicDataObj.LinkStatus
                    Case GlobalConsts.eLinkStatus.Connected ' Connected
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = False
                        If Not Link.BLCLAdapter.ReadOnlyMode Then ' Avoid ActiveX security exception from WinForms.ListBox.Enabled property setter
                            btnChangeDateTimeClock.Enabled = True
                        End If

                    Case GlobalConsts.eLinkStatus.InstallationMode_Disconnected, GlobalConsts.eLinkStatus.WaitingForLink
                        ' Reaching an install or waiting state ends the expected resynch, so the
                        ' guard in applyLinkDisconnection stops suppressing warnings.
                        m_moveToInstallModeCausedResynch = False
                        m_SSIDEnabled = False
                        m_passwordBtnEnabled = False
                        If Not Link.BLCLAdapter.ReadOnlyMode Then ' Avoid ActiveX security exception from WinForms.ListBox.Enabled property setter
                            btnChangeDateTimeClock.Enabled = True
                        End If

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
                        closeDTCDialog()

                    ' These states enable both flag sets. In the rwCMD community they also count
                    ' as a link loss, so Apply is blocked and the DTC dialog closed. The flags are
                    ' still applied afterwards, unless that call removed handlers in a way that
                    ' matters elsewhere.
                    Case GlobalConsts.eLinkStatus.Idle, GlobalConsts.eLinkStatus.Atpc, GlobalConsts.eLinkStatus.WaitRemoteConnecting, GlobalConsts.eLinkStatus.ScanForMinimalFreq, GlobalConsts.eLinkStatus.ScanForPreInstallFreq, GlobalConsts.eLinkStatus.InstallationMode_Connected, GlobalConsts.eLinkStatus.Configuration_Changing, GlobalConsts.eLinkStatus.FailedToSwitchToWaitingForLink
                        m_SSIDEnabled = True
                        m_passwordBtnEnabled = True
                        If Community = GlobalConsts.eCommunityType.rwCMD Then
                            applyLinkDisconnection()
                            closeDTCDialog()
                        End If


                End Select

                ' Order matters: the password call must follow, because the first call disables
                ' the password button when its flag is False.
                enableLinkStatusUIChanges(m_SSIDEnabled)
                enableLinkPasswordUIChanges(m_passwordBtnEnabled)

                ' These refresh on every status update, whichever case matched.
                EnableHR()
                EnableLinkLock()
                EnableFccDfs()

            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

            ' Sits outside the inner Try, so install-mode visibility, HSS configurability and user
            ' roles are refreshed even when the status mapping above threw.
            hssSiteTabItemControl.HandleInstallModeVisibility(Me.tbbtnInstallationMode, Me.mnuActionsInstallationMode)

            hssSiteTabItemControl.SetHSSConfigurability(m_unitOperatingState)

            ApplyUserTypeRoles()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

#End Region


#Region " HOST IP "
    ''' <summary>
    ''' Builds all ten listener rows before touching the ListView, so an exception mid-loop leaves
    ''' the previously shown rows intact. Nothing changes when IPParamsObj is Nothing or TrapHosts
    ''' is empty.
    ''' </summary>
    Private Sub UpdateHostIPView()
        Try
            ' The upper bound 9 gives ten slots, indices 0 to 9, matching the 1-to-10 loop below.
            Dim arrListenerDetails(9) As ListViewItemSNMP
            Dim newitem As ListViewItemSNMP
            Dim nCount As Integer

            If Not m_ODUReflectionObjRef.IPParamsObj Is Nothing Then
                If m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Count > 0 Then
                    For nCount = 1 To 10
                        newitem = New ListViewItemSNMP(New String() {"", ""}, -1, System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window, Nothing, New String() {"", ""}, New Integer() {-1, -1})
                        ' Tag stores the 1-based row number; the host data itself is read from
                        ' TrapHosts by zero-based index.
                        newitem.Tag = nCount
                        arrListenerDetails(nCount - 1) = newitem
                        newitem.SubItems(0).Text = m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Item(nCount - 1).IP
                        newitem.SubItems(1).Text = m_ODUReflectionObjRef.IPParamsObj.TrapHosts.Item(nCount - 1).Port
                    Next

                    Me.lvwListeners.Items.Clear()
                    Me.lvwListeners.Items.AddRange(arrListenerDetails)
                End If
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without sending anything when no IP field is dirty. Products with
    ''' IPConfigureSupported get one combined variable and a 5000 wait; others get one variable per
    ''' dirty field, m_Reset and a 2000 wait. Example: on a legacy product with only the mask
    ''' changed, the single entry is "tortatra1000OduAdmMask|0|" plus the mask text. Returns the
    ''' SetData outcome, or False on an exception.
    ''' </summary>
    Private Function SetIPParams() As Boolean
        Dim blRes As Boolean
        Dim nPrevInterval As Int32
        Try
            If (txtFirstIp.IsDirty OrElse txtFirstSubnetMask.IsDirty OrElse txtFirstGateway.IsDirty) Then
                ' m_variables is replaced on each call, so entries never accumulate across calls.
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

                ' ShortInterval is raised to 20000 only for this SetData and restored on success,
                ' failure and exception alike.
                nPrevInterval = Link.BLCLAdapter.ShortInterval
                Link.BLCLAdapter.ShortInterval = 20000
                Dim snmp As New SSNMPCommunication
                snmp.BLType = GlobalConsts.eBusinessLogicTypes.none
                snmp.Variables = m_variables
                snmp.CommunityType = m_community
                Dim eResult As GlobalConsts.ErrorStatusSNMP = Link.BLCLAdapter.SetData(snmp)
                If (eResult = GlobalConsts.ErrorStatusSNMP.Succeed) Then
                    Link.BLCLAdapter.ShortInterval = nPrevInterval
                    ' After a successful set, each box's initial value is rebased to the text just
                    ' sent.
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
            ' nPrevInterval is still 0 if the exception came before the interval was saved; in
            ' that case the interval was never changed and is left alone.
            If nPrevInterval <> 0 Then Link.BLCLAdapter.ShortInterval = nPrevInterval
            blRes = False
        End Try
        Return blRes
    End Function



    ''' <summary>
    ''' Raised by the frmHostIP dialog opened from btnEdit_Click. It copies the dialog's destination
    ''' and port into the selected row, and writes them only when at least one differs.
    ''' </summary>
    Private Sub frmHostIpInstance_UpdateData() Handles frmHostIpInstance.UpdateData
        Dim lviCurrent As ListViewItemSNMP = Me.lvwListeners.SelectedItems(0)
        'if there really is difference in current and previous parameters update them, otherwise don't....
        If lviCurrent.SubItems(0).Text <> frmHostIpInstance.TrapDestination Or lviCurrent.SubItems(1).Text <> frmHostIpInstance.Port Then
            lviCurrent.SubItems(0).Text = frmHostIpInstance.TrapDestination
            lviCurrent.SubItems(1).Text = frmHostIpInstance.Port
        End If

    End Sub

    ''' <summary>
    ''' btnEdit and btnRemove share this handler and are told apart by control Name, which Option
    ''' Compare Text matches case-insensitively.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click, btnRemove.Click
        Try
            Dim lviCurrent As ListViewItemSNMP
            Select Case CType(sender, Button).Name
                Case "btnEdit"
                    ' Count is used as a Boolean, so any nonzero selection count counts as True.
                    If lvwListeners.SelectedItems.Count Then
                        ' The dialog receives the whole TrapHosts collection plus the selected row
                        ' index. The product is cast to CProductID2000 to read SnmpV3Supported.
                        frmHostIpInstance = New frmHostIP(m_ODUReflectionObjRef.IPParamsObj.TrapHosts, lvwListeners.SelectedItems(0).Index, m_community, CType(m_productID, WmuxBusinessLogic.CProductID2000).SnmpV3Supported)
                        With frmHostIpInstance
                            .Left = Me.Left + 20
                            .Top = Me.Top + Me.lvwListeners.Top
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
                        If MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ClearEntry, GlobalResource.genTrapDestination, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                            'clear data
                            lviCurrent.SubItems(0).Text = "0.0.0.0"
                            lviCurrent.SubItems(1).Text = "162"
                            frmHostIP.ClearHostsParams(m_ODUReflectionObjRef.IPParamsObj.TrapHosts, CType(m_productID, WmuxBusinessLogic.CProductID2000).SnmpV3Supported, lvwListeners.SelectedItems(0).Index, m_community)
                        End If
                        ' Runs for both Yes and No, so the Remove button reflects the row's state
                        ' after the prompt.
                        lvwListeners_SelectedIndexChanged(lvwListeners, Nothing)
                    Else
                        System.Windows.Forms.MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ItemNotSelected, GlobalResource.genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub lvwListeners_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwListeners.DoubleClick
        ' Passing btnEdit as sender makes the Name dispatch take the edit branch.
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
            btnRemove.Enabled = False
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#Region "gbeQOSEAIStatus"
    ''' <summary>
    ''' Only CONNECTED and DISCONNECTED get distinct colours; NOT_AVAILABLE and any other value fall
    ''' back to gray.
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
    ''' String.Equals compares ordinally, so Option Compare Text does not apply and the case must
    ''' match exactly. Any other non-null string maps to Disabled. A Nothing input skips every
    ''' Return, so the function yields the enum's default value.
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
#End Region


#End Region

#Region " GBN "

    ''' <summary>
    ''' The tooltip is reset to the box's current text on each hover, so it follows edits made after
    ''' load.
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

#End Region


#Region "Clock"
    ''' <summary>
    ''' Answers frmClock.UpdateTime by writing the form's displayed device time into the ByRef
    ''' argument. If lblDateTime does not parse, DT keeps the value the caller passed.
    ''' </summary>
    Private Sub m_ClockFrmUpdateTime(ByRef DT As Date)
        Try
            DT = Date.Parse(lblDateTime.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The UpdateTime handler is attached only while the dialog is modal. On OK, the chosen time is
    ''' sent as octets to the variable named by lblDateTime's VarName and VarIndex. The SetData
    ''' result is not checked. The dialog is disposed and the field cleared on both the normal and
    ''' exception paths.
    ''' </summary>
    Private Sub btnTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeDateTimeClock.Click
        Try
            m_ClockFrm = New frmClock(txtSysLocation.Text, Date.Parse(lblDateTime.Text))
            AddHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
            Dim eRes As DialogResult = m_ClockFrm.ShowDialog(Me)
            RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
            If eRes = Windows.Forms.DialogResult.OK Then
                Dim oSNMPComm As SSNMPCommunication = New SSNMPCommunication
                oSNMPComm.Variables = New List(Of String)
                ' The variable string carries only "name|index"; the value travels separately in
                ' HexBytes.
                oSNMPComm.Variables.Add(Me.lblDateTime.get_VarName() & "|" & CInt(lblDateTime.get_VarIndex()))
                oSNMPComm.HexBytes = Global.WmuxCommonCS.GlobalMethods.ConvertDateToOctet(Convert.ToDateTime(m_ClockFrm.DT))
                oSNMPComm.CommunityType = m_community
                oSNMPComm.QueryStage = GlobalConsts.eQueryStages.None
                Link.BLCLAdapter.SetData(oSNMPComm)
            End If
            m_ClockFrm.Dispose()
            m_ClockFrm = Nothing

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            If m_ClockFrm IsNot Nothing Then
                RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
                m_ClockFrm.Dispose()
                m_ClockFrm = Nothing
            End If
        End Try
    End Sub

    Private Sub udDTOffset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDTOffset.TextChanged
        Try

            ' Clamps Value into Minimum..Maximum on every text change; an in-range value is
            ' written back unchanged.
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
            updateDTCOffsetDisplayedValue()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns an offset in minutes into "HH:MM" with a "- " prefix when negative. Integer division
    ''' truncates toward zero, so magnitudes are computed separately from the sign. Example: -90
    ''' gives -1 hours, abs 1, and minutes 90-60=30, so "- 01:30". 125 gives "02:05", and 0 gives
    ''' "00:00" because Math.Sign(0) is 0.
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

    Private Sub tmrDTClock_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrDTClock.Tick
        ' Each tick requests fresh DTC values; LoadDTClockParameters may skip the request
        ' depending on link state.
        LoadDTClockParameters()
    End Sub

    ''' <summary>
    ''' rwGET skips only UnknownState. rwCMD also skips most of the states that LinkStatusUpdated
    ''' treats as a disconnection, but not ScanForPreInstallFreq or FailedToSwitchToWaitingForLink.
    ''' Other communities always poll. The request is asynchronous, so the reply is handled
    ''' elsewhere.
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


            Dim GetDTCList As List(Of String) = New List(Of String)
            ' Copies arrDTCList into a new list, so the request does not hold the array itself.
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

#End Region

End Class
