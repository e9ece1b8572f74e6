' Handles the trap-destination list, the device IP settings, the date/time clock tab, and the
' form's toolbar, menu and navigation-tree events. Trap hosts go from
' m_GSSReflectionObjRef.IPParamsObj.TrapHosts into lvwListeners. They are edited in a modal
' frmHostIP whose UpdateData event writes back to the selected row, and cleared through
' frmHostIP.ClearHostsParams. IP and clock values are sent as SNMP sets through Link.BLCLAdapter
' in SSNMPCommunication objects, and clock values are polled by tmrDTClock only while the clock
' tab is shown. m_ClockFrm is shared by the clock button, the lblDateTime text handler and
' closeDTCDialog. Option Compare Text makes = and <> string comparisons here case-insensitive,
' including button names and node texts.
Option Compare Text

Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxSnmpMng
Imports BraveRo
Imports BraveRo.WinForm
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region "Host IP list"

    ''' <summary>
    ''' Rebuilds the list as exactly ten rows from TrapHosts entries 0 to 9, with Tag holding the
    ''' 1-based index. If TrapHosts has entries but fewer than ten, the index error is caught and
    ''' logged. The list stays as it was because it is cleared only after all rows are built. If
    ''' IPParamsObj is Nothing or has no hosts, the view is left untouched.
    ''' </summary>
    Private Sub UpdateHostIPView()
        Try
            Dim local_Hosts(9) As ListViewItemSNMP
            Dim NewItem As ListViewItemSNMP
            Dim HostIdx As Integer
            If Not m_GSSReflectionObjRef.IPParamsObj Is Nothing AndAlso m_GSSReflectionObjRef.IPParamsObj.TrapHosts.Count > 0 Then
                For HostIdx = 1 To 10
                    ' The row starts with two empty columns so that SubItems(0) and SubItems(1)
                    ' exist before the IP and port are written into them.
                    NewItem = New ListViewItemSNMP(New String() {"", ""}, -1, SystemColors.WindowText, SystemColors.Window, Nothing, New String() {"", ""}, New Integer() {-1, -1})
                    NewItem.Tag = HostIdx
                    local_Hosts(HostIdx - 1) = NewItem
                    NewItem.SubItems(0).Text = m_GSSReflectionObjRef.IPParamsObj.TrapHosts(HostIdx - 1).IP
                    NewItem.SubItems(1).Text = m_GSSReflectionObjRef.IPParamsObj.TrapHosts(HostIdx - 1).Port
                Next
                'Synch view with configuration
                lvwListeners.Items.Clear()
                lvwListeners.Items.AddRange(local_Hosts)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the IP, subnet mask and gateway in one set, but only when at least one of the three
    ''' boxes is dirty; otherwise it returns True without sending. A result of 0 from SetData counts
    ''' as success. After success, updateInitialValue makes the current texts the new baseline, so a
    ''' later call will not resend them.
    ''' </summary>
    Private Function SetIPParams() As Boolean
        Dim Res As Boolean
        Dim BLCommunicator As SSNMPCommunication
        Dim blRes As GlobalConsts.ErrorStatusSNMP
        Dim waitingTimeOut As Integer

        Try
            If txtFirstIp.IsDirty OrElse txtFirstSubnetMask.IsDirty OrElse txtFirstGateway.IsDirty Then
                m_variables = New List(Of String)()
                m_IP_Params_Changed_Version_No_Reset = True 'to prevent static reset after configuration change
                m_WaitingTime = 5000
                m_variables.Add("winlink1000OduAdmIpParamsCnfg|" & CStr(0) & "|" & txtFirstIp.Text & "|" & txtFirstSubnetMask.Text & "|" & txtFirstGateway.Text & "|")
                ' Saves the current interval so that the longer 20000 value applies only to this
                ' set. Both result branches below restore it.
                waitingTimeOut = Link.BLCLAdapter.ShortInterval
                Link.BLCLAdapter.ShortInterval = 20000
                BLCommunicator = New SSNMPCommunication
                BLCommunicator.BLType = GlobalConsts.eBusinessLogicTypes.Wmux
                BLCommunicator.Variables = m_variables
                BLCommunicator.CommunityType = GlobalConsts.eCommunityType.Configuration
                blRes = Link.BLCLAdapter.SetData(BLCommunicator)
                If blRes = 0 Then
                    Link.BLCLAdapter.ShortInterval = waitingTimeOut
                    txtFirstIp.updateInitialValue(txtFirstIp.Text)
                    txtFirstSubnetMask.updateInitialValue(txtFirstSubnetMask.Text)
                    txtFirstGateway.updateInitialValue(txtFirstGateway.Text)
                    Res = True
                Else
                    Link.BLCLAdapter.ShortInterval = waitingTimeOut
                    Res = False
                End If
            Else
                Res = True
            End If
            Return Res
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            ' waitingTimeOut is still 0 if the exception came before the interval was saved, and
            ' then the interval is not touched.
            If waitingTimeOut <> 0 Then Link.BLCLAdapter.ShortInterval = waitingTimeOut
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Raised by the frmHostIP dialog opened in btnEdit_Click, which checks that a row is selected
    ''' before opening. Copies the dialog's TrapDestination and Port into the selected row only when
    ''' either differs.
    ''' </summary>
    Private Sub frmHostIpInstance_UpdateData() Handles frmHostIpInstance.UpdateData
        Dim selectedHostIPListViewItemSNMP As ListViewItemSNMP = lvwListeners.SelectedItems(0)

        If (selectedHostIPListViewItemSNMP.SubItems(0).Text <> frmHostIpInstance.TrapDestination Or _
            selectedHostIPListViewItemSNMP.SubItems(1).Text <> frmHostIpInstance.Port) Then
            selectedHostIPListViewItemSNMP.SubItems(0).Text = frmHostIpInstance.TrapDestination
            selectedHostIPListViewItemSNMP.SubItems(1).Text = frmHostIpInstance.Port
        End If

        Return
    End Sub

    ''' <summary>
    ''' Serves both Edit and Remove, choosing the branch by the sender's Name. After either action,
    ''' cmdApply is re-enabled or disabled from IsDirty().
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click, btnRemove.Click
        Try
            Select Case DirectCast(sender, Button).Name
                Case "btnEdit"
                    If lvwListeners.SelectedItems.Count <> 0 Then
                        ' The dialog gets the live TrapHosts list and the selected row index. It
                        ' opens 20 pixels right of this form and level with the list's top.
                        frmHostIpInstance = New frmHostIP(m_GSSReflectionObjRef.IPParamsObj.TrapHosts, lvwListeners.SelectedItems(0).Index, eCommunityType.Configuration, False)
                        With frmHostIpInstance
                            .Left = Me.Left + 20
                            .Top = Me.Top + lvwListeners.Top
                            .ShowDialog(Me)
                            .Dispose()
                            Call lvwListeners_SelectedIndexChanged(lvwListeners, Nothing)
                        End With
                    Else
                        MessageBox.Show(frmCnfgMilRTMsg_ItemNotSelected, genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Case "btnRemove"
                    If lvwListeners.SelectedItems.Count <> 0 Then
                        Dim selectedHostListViewItem As ListViewItemSNMP = lvwListeners.SelectedItems(0)
                        If MessageBox.Show(frmCnfgMilRTMsg_ClearEntry, genTrapDestination, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                            selectedHostListViewItem.SubItems(0).Text = "0.0.0.0"
                            selectedHostListViewItem.SubItems(1).Text = "162"
                            ' Clears the same index in the backing TrapHosts list, so the data
                            ' matches the row just reset.
                            frmHostIP.ClearHostsParams(m_GSSReflectionObjRef.IPParamsObj.TrapHosts, False, lvwListeners.SelectedItems(0).Index, eCommunityType.Configuration)
                        End If
                        Call lvwListeners_SelectedIndexChanged(lvwListeners, Nothing)
                    Else
                        MessageBox.Show(frmCnfgMilRTMsg_ItemNotSelected, genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
            End Select
            cmdApply.Enabled = IsDirty()
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
        End Try
    End Sub

    Private Sub lvwListeners_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwListeners.DoubleClick
        ' Passing btnEdit as the sender makes the Select Case take the edit branch.
        Call btnEdit_Click(btnEdit, Nothing)
    End Sub

    Private Sub lvwListeners_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwListeners.SelectedIndexChanged
        Try
            Dim ItemColl As ListView.SelectedListViewItemCollection = lvwListeners.SelectedItems
            If ItemColl.Count = 0 Then
                btnRemove.Enabled = False
            Else
                btnRemove.Enabled = Not (ItemColl(0).SubItems(0).Text = "0.0.0.0" AndAlso ItemColl(0).SubItems(1).Text = "162")
            End If
        Catch Ex As Exception
            btnRemove.Enabled = False
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Active maps to green and not active to red. notSet and any other value both give gray.
    ''' </summary>
    Private Function getEAIStatusColorByEnum(ByVal p_status As eEAIStatus) As Color
        Try
            Select Case p_status
                Case eEAIStatus.isActive
                    Return Color.Green
                Case eEAIStatus.isNotActive
                    Return Color.Red
                Case eEAIStatus.notSet
                    Return Color.Gray
                Case Else
                    Return Color.Gray
            End Select
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            Return Color.Gray ' trying to leave with a 'clean' color
        End Try
    End Function

    ''' <summary>
    ''' Returns asEnabled only when the text equals WmuxEAIState_Enabled. String.Equals compares
    ''' ordinally and case-sensitively whatever Option Compare says. Any other non-null text gives
    ''' asDisabled. For Nothing, the function reaches End Function and returns the enum's default
    ''' value.
    ''' </summary>
    Private Function getEAIEnumByAdminState(ByVal p_stateStr As String) As eAdminState
        Try
            If p_stateStr IsNot Nothing Then
                If p_stateStr.Equals(WmuxEAIState_Enabled) Then
                    Return eAdminState.asEnabled
                End If
                Return eAdminState.asDisabled
            End If
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            Return eAdminState.asDisabled
        End Try
    End Function

    ''' <summary>
    ''' Has no Handles clause, so it runs only for controls attached with AddHandler. It sets the
    ''' hovered text box's current text as its tooltip through Information.
    ''' </summary>
    Private Sub TextBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim p_text As String = ""

            If sender IsNot Nothing Then
                If TypeOf sender Is TextBox Then
                    p_text = DirectCast(sender, TextBox).Text
                    If (p_text IsNot Nothing) Then
                        Information.SetToolTip(sender, p_text)
                    End If

                End If
            End If
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
        End Try
    End Sub

#Region "Date Time Clock controls"

    ''' <summary>
    ''' Handler for frmClock.UpdateTime. It fills the ByRef DT with the time currently parsed from
    ''' lblDateTime. If parsing fails, the error is logged and DT keeps the value passed in.
    ''' </summary>
    Private Sub m_ClockFrmUpdateTime(ByRef DT As System.DateTime)
        Try
            DT = DateTime.Parse(lblDateTime.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmClock seeded with the system location and the displayed device time. On OK it sends
    ''' the chosen time as an octet value with query stage SetCM. The result of SetData is not
    ''' checked. The UpdateTime handler stays attached only while the dialog is open.
    ''' </summary>
    Private Sub btnTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeDateTimeClock.Click
        Try
            Dim outDT As DialogResult
            Dim Data2Set As SSNMPCommunication
            Dim OctetDate() As Byte

            ' DateTime.Parse throws if the label does not hold a parseable date. m_ClockFrm is
            ' then still Nothing, and the catch skips the cleanup.
            m_ClockFrm = New frmClock(txtSysLocation.Text, DateTime.Parse(lblDateTime.Text))
            AddHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime

            outDT = m_ClockFrm.ShowDialog(Me)

            RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
            If outDT = DialogResult.OK Then
                Data2Set = New SSNMPCommunication
                Data2Set.Variables = New List(Of String)
                ' The variable is addressed as the label's variable name, a dot, and its index,
                ' for example "name.0".
                Data2Set.Variables.Add(Me.lblDateTime.get_VarName() & "." & CInt(Me.lblDateTime.get_VarIndex()))
                OctetDate = ConvertDateToOctet(Convert.ToDateTime(m_ClockFrm.DT))
                Data2Set.HexBytes = OctetDate
                Data2Set.CommunityType = eCommunityType.Configuration
                Data2Set.QueryStage = eQueryStages.SetCM
                Link.BLCLAdapter.SetData(Data2Set)
            End If
            ' Clearing m_ClockFrm stops lblDateTime_TextChanged from forwarding later readings to
            ' a disposed dialog.
            m_ClockFrm.Dispose()
            m_ClockFrm = Nothing

        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            If m_ClockFrm IsNot Nothing Then
                RemoveHandler m_ClockFrm.UpdateTime, AddressOf m_ClockFrmUpdateTime
                m_ClockFrm.Dispose()
                m_ClockFrm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the offset within the control's Minimum and Maximum by clamping whatever value it
    ''' reports after typing. The last branch assigns back the same in-range value.
    ''' </summary>
    Private Sub udDTOffset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDTOffset.TextChanged
        Try
            Dim decTempValue As Decimal = Me.udDTOffset.Value
            If decTempValue > Me.udDTOffset.Maximum Then
                Me.udDTOffset.Value = Me.udDTOffset.Maximum
            ElseIf decTempValue < Me.udDTOffset.Minimum Then
                Me.udDTOffset.Value = Me.udDTOffset.Minimum
            Else
                Me.udDTOffset.Value = decTempValue
            End If
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each change of the offset refreshes the hours:minutes text in lblOffsetHM.
    ''' </summary>
    Private Sub udDTOffset_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udDTOffset.ValueChanged
        Try
            updateDTCOffsetDisplayedValue()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Treats the offset as minutes and shows it as hh:mm, with "- " in front when negative. For
    ''' example, -90 gives "- 01:30" and 45 gives "00:45".
    ''' </summary>
    Private Sub updateDTCOffsetDisplayedValue()
        Try
            Dim strBuiltText As String
            Dim nAbsHours As Integer
            Dim nAbsMinutes As Integer

            ' Integer division truncates toward zero, so -90 \ 60 is -1, which Abs turns into 1.
            ' Minutes are then 90 - 60 = 30.
            nAbsHours = Math.Abs(Convert.ToInt32(Me.udDTOffset.Value) \ 60)
            nAbsMinutes = Convert.ToInt32(Math.Abs(Me.udDTOffset.Value) - (Math.Abs(nAbsHours) * 60))

            If Math.Sign(Me.udDTOffset.Value) < 0 Then
                strBuiltText = "- " & String.Format("{0:00}", nAbsHours) & ":" & String.Format("{0:00}", nAbsMinutes)
            Else
                strBuiltText = String.Format("{0:00}", nAbsHours) & ":" & String.Format("{0:00}", nAbsMinutes)
            End If

            lblOffsetHM.Text = strBuiltText
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each tick queues another asynchronous read of the clock values, so the display keeps
    ''' updating while the timer runs.
    ''' </summary>
    Private Sub tmrDTClock_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDTClock.Tick
        Call LoadDTClockParameters()
    End Sub

    ''' <summary>
    ''' Queues an asynchronous read of the arrDTCList variables with the Rtc business-logic type and
    ''' query stage PVGet. Results arrive later through the adapter and are not returned here. On a
    ''' CrossConnect link nothing is requested.
    ''' </summary>
    Private Sub LoadDTClockParameters()
        Try

            Dim BLCommunicator As SSNMPCommunication
            Dim lstDTCVariables As List(Of String)
            Dim linkStt As eLinkStatus
            linkStt = Link.BasicDataObj.LinkStatus

            If linkStt = eLinkStatus.CrossConnect Then Exit Sub ' DTC is not available on CC link mode

            lstDTCVariables = New List(Of String)
            ' AddRange copies the names into a new list, so the request does not hold arrDTCList
            ' itself.
            lstDTCVariables.AddRange(arrDTCList)

            BLCommunicator = New SSNMPCommunication
            BLCommunicator.BLType = GlobalConsts.eBusinessLogicTypes.Rtc
            BLCommunicator.QueryStage = eQueryStages.PVGet
            BLCommunicator.Variables = lstDTCVariables
            BLCommunicator.CommunityType = eCommunityType.Configuration
            Link.BLCLAdapter.GetDataAsynch(BLCommunicator)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds an 8-byte value: two year bytes with the high byte first, then one byte each for
    ''' month, day, hour, minute and second. Byte 7 stays zero. On any failure the error is logged
    ''' and Nothing is returned.
    ''' </summary>
    Public Function ConvertDateToOctet(ByVal Date2Convert As System.DateTime) As Byte()
        Try
            Dim SysTime() As Byte = New Byte(7) {}
            ' The year is formatted as hex digits and split before the last two. For example, 2024
            ' gives "7e8", so byte 0 is 0x07 and byte 1 is 0xE8.
            Dim YearStr As String = String.Format("{0:x2}", Date2Convert.Year)

            'Convert Year into Byte occupies 2 Bytes of the SysTime() byte
            SysTime(0) = Convert.ToByte(YearStr.Substring(0, YearStr.Length - 2), 16)
            SysTime(1) = Convert.ToByte(YearStr.Substring(YearStr.Length - 2, 2), 16)
            ' Each part goes through its decimal string and back, so it is stored as a plain
            ' binary value. For example, December is stored as 0x0C.
            SysTime(2) = Convert.ToByte(CStr(Date2Convert.Month))
            SysTime(3) = Convert.ToByte(CStr(Date2Convert.Day))
            SysTime(4) = Convert.ToByte(CStr(Date2Convert.Hour))
            SysTime(5) = Convert.ToByte(CStr(Date2Convert.Minute))
            SysTime(6) = Convert.ToByte(CStr(Date2Convert.Second))
            ConvertDateToOctet = SysTime
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Entering the clock tab while the timer is off loads the values at once and then starts
    ''' polling. Leaving the tab stops polling. Re-selecting the tab while the timer is already
    ''' running does nothing.
    ''' </summary>
    Private Sub tabsSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabsSite.SelectedIndexChanged
        If Not tmrDTClock.Enabled AndAlso _
            tabsSite.SelectedTab Is tpDTClock Then
            tmrDTClock_Tick(Nothing, Nothing)
            tmrDTClock.Enabled = True
        ElseIf tabsSite.SelectedTab IsNot tpDTClock Then
            tmrDTClock.Enabled = False
        End If
    End Sub

    Private Sub btnClearNTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearNTP.Click
        txtDTNTP.Text = "0.0.0.0"
    End Sub

    Private Sub lblDateTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.TextChanged
        ' While the clock dialog is open, each new device time shown in the label is copied into
        ' the dialog's DT.
        If Not m_ClockFrm Is Nothing Then
            m_ClockFrm.DT = Convert.ToDateTime(lblDateTime.Text)
        End If

    End Sub

    ''' <summary>
    ''' Checks the clock fields in a fixed order. NTP address empty, then NTP address invalid, then
    ''' offset empty, then offset not numeric, then offset out of range. The first failure returns
    ''' False and sets the offending control and message through the ByRef parameters. An exception
    ''' returns False without setting the control.
    ''' </summary>
    Private Function isDTCValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            Dim selectedVal As Decimal
            p_errMessage = ""
            If txtDTNTP.Text = "" Then
                p_errMessage = frmCnfgMilRTMsg_FillTheField
                p_selectedControl = txtDTNTP
                Return False
            End If
            ' For an invalid address, the message comes from ValidateOnlyIp through the shared
            ' p_errMessage.
            If txtDTNTP.Text <> "0.0.0.0" AndAlso Not CValidateIPs.ValidateOnlyIp(txtDTNTP.Text, p_errMessage, False) Then
                p_selectedControl = txtDTNTP
                Return False
            End If

            If udDTOffset.Text = "" Then
                p_errMessage = frmCnfgMilRTMsg_FillTheField
                p_selectedControl = udDTOffset
                Return False
            End If
            If Not GlobalMethods.IsNumeric(udDTOffset.Text) Then
                p_errMessage = frmCnfgMilRTMsg_InvalidOffset
                p_selectedControl = udDTOffset
                Return False
            Else
                selectedVal = Convert.ToDecimal(udDTOffset.Text)
                ' The bounds are inclusive, so an offset equal to Minimum or Maximum passes.
                If selectedVal > udDTOffset.Maximum Or selectedVal < udDTOffset.Minimum Then
                    p_errMessage = frmCnfgMilRTMsg_InvalidOffset
                    p_selectedControl = udDTOffset
                    Return False
                End If

            End If
            Return True
        Catch Ex As Exception
            ErrorLogger.addToLog(Ex.StackTrace, Ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stops clock polling, disables the change-time button and disposes any open clock dialog.
    ''' </summary>
    Private Sub closeDTCDialog()
        Try
            tmrDTClock.Enabled = False
            btnChangeDateTimeClock.Enabled = False
            If Not m_ClockFrm Is Nothing Then
                m_ClockFrm.Dispose()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Refreshes the form by queuing the clock read and then raising a current-bus refresh
    ''' interrupt on the device manager. The data arrives asynchronously, so this method only starts
    ''' the refresh and shows the progress bar.
    ''' </summary>
    Private Sub RefreshValues()
        Try
            CleanErrors()

            ' The check comes after CleanErrors, so old errors are cleared even when the refresh
            ' is blocked.
            If m_blockApply Then Exit Sub
            StartRetrieveDataProgressBar()

            '=== 1. Get Date Time Clock parameters which share a different screen ===
            LoadDTClockParameters()

            '=== 2. Get Main values ===
            If Not Link.DeviceManager Is Nothing Then
                Link.DeviceManager.RaiseBLInterrupt(eBLInterruptTypes.ltRefreshCurrentBus, Nothing, eCommunityType.Configuration)
            End If
            ' The flag is reset only after the refresh request has been raised without an
            ' exception.
            m_refreshFailedWasNotified = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the whole form together with the refresh button and menu item, and sets
    ''' the matching cursor and panel color. Enabling also disables cmdApply, which stays off until
    ''' IsDirty() turns it back on, for example in btnEdit_Click.
    ''' </summary>
    Private Sub EnableForm(ByVal p_enable As Boolean)
        If p_enable Then
            Me.Cursor = Cursors.Default
            pnlLeft.BackColor = System.Drawing.SystemColors.Window
            cmdApply.Enabled = False
        Else
            Me.Cursor = Cursors.WaitCursor
            pnlLeft.BackColor = System.Drawing.SystemColors.Control
        End If
        Me.Enabled = p_enable
        tbbtnRefresh.Enabled = p_enable
        Me.mnuFileRefresh.Enabled = p_enable
    End Sub

    ''' <summary>
    ''' Maps each menu item to its toolbar button and sends it through Navigate, so menu and toolbar
    ''' commands take one path. An unknown sender leaves through Exit Try without navigating.
    ''' </summary>
    Private Sub menuSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileBackup.Click, mnuFileRefresh.Click
        Dim mitem As MenuItem
        Dim tbarButton As ToolBarButton
        mitem = DirectCast(sender, MenuItem)
        tbarButton = tbbtnRefresh
        Try

            If mitem Is mnuFileBackup Then
                tbarButton = tbbtnBackup
            ElseIf mitem Is mnuFileRefresh Then
                tbarButton = tbbtnRefresh
            Else
                Exit Try
            End If
            Call Navigate(Nothing, New ToolBarButtonClickEventArgs(tbarButton))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            mitem = Nothing
            tbarButton = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Push-style buttons are shown pressed while the action runs, and the Finally block releases
    ''' them. Refresh and Backup run directly. Restore opens ctxRestore just under the Restore
    ''' button.
    ''' </summary>
    Private Sub Navigate(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbOperations.ButtonClick
        Try
            If e.Button Is Nothing Then Exit Sub
            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = True
            If e.Button Is tbbtnRefresh Then
                Call RefreshValues()
            ElseIf e.Button Is tbbtnBackup Then
                Call BackupData()
            ElseIf e.Button Is tbbtnRestore Then
                ctxRestore.Show(tbOperations, New Point(tbbtnRestore.Rectangle.Left, tbbtnRestore.Rectangle.Bottom))
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = False
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether this exact button instance is in tbOperations, comparing references and not
    ''' text. Any exception gives False.
    ''' </summary>
    Private Function ButtonInToolBar(ByRef tbButton As ToolBarButton) As Boolean
        Try
            Dim Res As Boolean = False
            Dim tmpButton As ToolBarButton
            For Each tmpButton In tbOperations.Buttons
                If tmpButton Is tbButton Then
                    Res = True
                    Exit For
                End If
            Next
            Return Res
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub tvwNavigation_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwNavigation.BeforeCollapse
        ' Cancelling every collapse keeps the navigation tree fully expanded.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Removes the first node anywhere in the tree whose text matches, found through FindNode.
    ''' Returns True when a node was removed. If no node is found or an error occurs, it returns the
    ''' Boolean default, False.
    ''' </summary>
    Private Function RemoveNode(ByVal Text As String) As Boolean
        Try

            'Remove from tree
            Dim aNode As TreeNode = FindNode(Text, tvwNavigation.Nodes)
            If Not aNode Is Nothing Then
                tvwNavigation.Nodes.Remove(aNode)
                aNode = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Searches depth-first, checking each node before its children, and returns the first node
    ''' whose text matches case-insensitively. Returns Nothing when there is no match or on error.
    ''' </summary>
    Private Function FindNode(ByVal Text As String, ByRef nodes As TreeNodeCollection) As TreeNode
        Dim aNode As TreeNode
        Try
            For Each aNode In nodes
                If aNode.Text = Text Then
                    Return aNode
                ElseIf aNode.Nodes.Count > 0 Then
                    Dim bNode As TreeNode = FindNode(Text, aNode.Nodes)
                    If Not bNode Is Nothing Then
                        Return bNode
                    End If
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return Nothing
        End Try
    End Function


End Class
