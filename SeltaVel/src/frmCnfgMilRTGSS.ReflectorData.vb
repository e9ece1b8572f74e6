' Binds this configuration form to the shared device reflection object m_GSSReflectionObjRef.
' Handlers attached in addHandlers take reflector and SNMP events from other threads, move them to
' the UI thread, and fill the form pages once the extended data stage arrives. Saving copies dirty
' controls into the reflection object and pushes them to the device, then runs the RFP, VLAN,
' telnet, TX ratio and phase setters. The back-to-factory flow asks for confirmation, sends one
' SNMP set, resets the unit and closes the form. Option Compare Text makes the = and <> string
' operators case-insensitive here, but String.Equals calls stay ordinal.
Option Compare Text

Imports Caliburn.Micro
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports WmuxWizard
Imports BLCL = WmuxBusinessLogic

Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region "Clean Errors"
    ''' <summary>
    ''' Clears every error mark that epCfg shows on the tab pages, so a new round of validation
    ''' starts from a blank state.
    ''' </summary>
    Private Sub CleanErrors()
        Try
            ' reset all errors
            ' The walk runs over copies and skips ErrorProvider's icons: under Mono, SetError adds an
            ' icon control beside the control it is given.
            For Each tp As TabPage In tabsSite.TabPages
                For Each ctl As Control In tp.Controls.Cast(Of Control)().ToArray()
                    ' A control that has children is only recursed into, so its own error text is
                    ' not cleared here; only leaf controls get SetError with an empty message.
                    If ctl.Controls.Count > 0 Then
                        CleanInnerControlsErrors(ctl)
                    ElseIf ctl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                        epCfg.SetError(ctl, "")
                    End If
                Next ctl
            Next tp
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursive helper for CleanErrors that applies the same leaf-only rule at every nesting
    ''' depth. It stops when a control has no children.
    ''' </summary>
    Private Sub CleanInnerControlsErrors(ByRef p_control As Control)
        For Each ctl As Control In p_control.Controls.Cast(Of Control)().ToArray()
            If ctl.Controls.Count > 0 Then
                CleanInnerControlsErrors(ctl)
            ElseIf ctl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                epCfg.SetError(ctl, "")
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Saves in a fixed order and returns True only if every step succeeded. Success is combined
    ''' with And rather than AndAlso, so a failing step does not stop the later ones. For example,
    ''' if the NTP push fails, the RFP, VLAN, telnet and TX steps still run and the result is False.
    ''' </summary>
    Private Function saveODUReflectorData() As Boolean
        Try
            Dim success As Boolean = True
            Dim retVal As Boolean = True
            Dim needUpdate As Boolean
            ' Check if we have anything to change with only one reflection data
            needUpdate = False
            ' The name, contact and location are sent together by a single setObjData call, and
            ' only when at least one of them changed.
            If txtSysName.IsDirty Then
                m_GSSReflectionObjRef.SysName = txtSysName.Text
                needUpdate = True
            End If
            If txtSysContact.IsDirty Then
                m_GSSReflectionObjRef.SysContact = txtSysContact.Text
                needUpdate = True
            End If
            If txtSysLocation.IsDirty Then
                m_GSSReflectionObjRef.SetLocationName(txtSysLocation.Text)
                needUpdate = True
            End If

            If needUpdate Then
                retVal = m_GSSReflectionObjRef.setObjData()
                ' Each control's initial value moves to the new text only after the device
                ' accepted the push. After a failure the fields keep differing from their baseline
                ' and can be saved again.
                If retVal Then
                    If txtSysName.IsDirty Then
                        txtSysName.updateInitialValue(txtSysName.Text)
                    End If
                    If txtSysContact.IsDirty Then
                        txtSysContact.updateInitialValue(txtSysContact.Text)
                    End If
                    If txtSysLocation.IsDirty Then
                        txtSysLocation.updateInitialValue(txtSysLocation.Text)
                    End If
                End If
                ' This reset is required. Without it, a change to only the system fields would
                ' also trigger the NTP push below.
                needUpdate = False
            End If
            success = success And retVal

            ' Update DT NTP
            If udDTOffset.IsDirty Then
                ' The up-down value is converted with Convert.ToInt32, which rounds a fractional
                ' value to the nearest integer, with ties going to the even one.
                m_GSSReflectionObjRef.NtpServerOffset = Convert.ToInt32(udDTOffset.Value)
                needUpdate = True
            End If
            If txtDTNTP.IsDirty Then
                m_GSSReflectionObjRef.NtpServerIp = txtDTNTP.Text
                needUpdate = True
            End If

            ' The NTP offset and server address travel in their own setObjData call, separate from
            ' the system identity push above.
            If needUpdate Then
                retVal = m_GSSReflectionObjRef.setObjData()
                If retVal Then
                    If udDTOffset.IsDirty Then
                        udDTOffset.UpdateInitialValue(udDTOffset.Value)
                    End If
                    If txtDTNTP.IsDirty Then
                        txtDTNTP.updateInitialValue(txtDTNTP.Text)
                    End If
                End If
                needUpdate = False
            End If

            success = success And retVal

            ' Save RFP
            If HSSRFPDirty = True Then
                retVal = setHSSRFP()
            End If

            success = success And retVal

            ' Save Vlan Info
            retVal = SetVLANValues()

            success = success And retVal

            ' Send telnet terminal command
            retVal = SetTelnetOn()
            success = success And retVal

            retVal = SetTxRatio()
            success = success And retVal
            ' The TX phase is written only when the form has flagged that a phase change is
            ' needed.
            If m_setPhaseRequired Then
                retVal = SetTxPhase()
                success = success And retVal
            End If

            Return success
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Repopulates the system, management and date/time pages from the reflection object. Apply is
    ''' enabled last, because its state is computed from the dirtiness of all the fields refreshed
    ''' before it.
    ''' </summary>
    Private Sub RefreshODUReflectionData()
        Try
            InitSystemPageData()
            updateFormText()
            InitManagementPageData()
            InitDateTimePageData()
            ' The RFP view is refreshed only when the reflection object and its HSS state exist
            ' and the state holds at least one RFP table entry.
            If Not (m_GSSReflectionObjRef Is Nothing) AndAlso Not (m_GSSReflectionObjRef.HSSState Is Nothing) AndAlso m_GSSReflectionObjRef.HSSState.RFPTableList.Count > 0 Then
                HSSRFPStatus.RefreshRFP()
            End If
            RefreshInventoryList()
            cmdApply.Enabled = IsDirty()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reflector callback for finished query stages. When raised off the UI thread, it re-posts
    ''' itself with BeginInvoke, which does not wait, so the reflector thread is never blocked by UI
    ''' work.
    ''' </summary>
    Private Sub ODUReflector_DataUpdated(ByVal p_queryStage As GlobalConsts.eQueryStages)
        Try
            If InvokeRequired Then
                BeginInvoke(New BraveRo.SiteReflectorHandler(AddressOf ODUReflector_DataUpdated), _
                          New Object() {p_queryStage})
            Else
                Select Case p_queryStage

                    ' Basic data needs no UI action; all page filling waits for the extended data
                    ' stage.
                    Case GlobalConsts.eQueryStages.BasicData

                    Case GlobalConsts.eQueryStages.ExtraPrefData
                        ' HSS settings are loaded only on the first extended-data update; later
                        ' updates skip that step.
                        If m_firstTimRefreshedData Then
                            loadHSSSettings()
                            m_firstTimRefreshedData = False
                        End If
                        InitVLANParams()
                        FillDateTimeAttr()
                        FillBackTofactoryData()
                        InitInventoryList()
                        CheckVisibility()
                        InitHelpMenu()
                        LoadDTClockParameters()
                        InitAtddControl()
                        InitTxPhase()
                        ' Both phase choices become available only when the ATDD desired value is
                        ' exactly 500, and the ATDD control itself can be edited only while the
                        ' normal phase is selected.
                        Me.rdbShiftedPhase.Enabled = (Me.ctlATDD.DesiredValue = 500)
                        Me.rdbNormalPhase.Enabled = (Me.ctlATDD.DesiredValue = 500)
                        Me.ctlATDD.Enabled = Me.rdbNormalPhase.Checked
                        RefreshODUReflectionData()
                        ' Jumps the progress bar to full, because the data it was waiting for has
                        ' arrived.
                        If pbRetrievingData.Visible Then pbRetrievingData.Value = pbRetrievingData.Maximum
                        If pnlInventory.Controls.Count > 0 Then
                            ' Assumes the first control in pnlInventory is the inventory control
                            ' and refreshes it for the Misc community.
                            CType(pnlInventory.Controls(0), BraveRo.ctlInventory).Refresh(GlobalConsts.eCommunityType.Misc)
                        End If
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles failed reflector queries only while the first refresh is still pending and only for
    ''' the extended data stage. Failures at other stages or on later refreshes are ignored here.
    ''' </summary>
    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_queryStage As GlobalConsts.eQueryStages)
        If InvokeRequired Then
            BeginInvoke(New BraveRo.SiteReflectorFailedHandler(AddressOf ODUReflector_FailedGetData), _
                      New Object() {p_communityType, p_queryStage})
        Else
            If m_firstTimRefreshedData = True Then
                Select Case p_queryStage
                    Case GlobalConsts.eQueryStages.ExtraPrefData
                        HandleFailedData(p_queryStage)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the form has already loaded, the user gets one failure message and the form is
    ''' re-enabled. If not, the user is told the device cannot be reached and the form closes with
    ''' DialogResult.Ignore. In both cases the failure is logged with the stage name.
    ''' </summary>
    Private Sub HandleFailedData(ByVal p_queryStage As GlobalConsts.eQueryStages)
        If (Loaded) Then
            m_firstTimRefreshedData = False
            ' m_refreshFailedWasNotified makes sure the message box appears once, even if failures
            ' arrive repeatedly.
            If m_refreshFailedWasNotified = False Then
                m_refreshFailedWasNotified = True
                If pbRetrievingData.Visible Then
                    StopRetrieveDataProgressBar()
                End If
                MessageBox.Show(Me, GlobalConsts.WmuxRefreshDataFailed, Me.Text, _
                                MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
            EnableForm(True)
        Else
            If m_refreshFailedWasNotified = False Then
                m_refreshFailedWasNotified = True
                StopRetrieveDataProgressBar()
                MessageBox.Show(Me, GlobalConsts.WmuxUnableToCommunicate, Me.Text, _
                                MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Me.DialogResult = Windows.Forms.DialogResult.Ignore
                Me.Close()
            End If
        End If
        ErrorLogger.addToLog(GlobalConsts.WmuxRefreshDataFailed, p_queryStage.ToString)
    End Sub

#Region "90 day warning"

    ''' <summary>
    ''' Takes asynchronous SNMP responses on the UI thread and updates the date/time label. Only the
    ''' first result of an EventDetails response is examined.
    ''' </summary>
    Private Sub AsynchResponseUIArrived(ByVal sender As Object, ByVal p_snmpResponse As ResponseEventArgs)
        Try
            If InvokeRequired Then
                BeginInvoke(New AsynchResponseUIArrivedHandler(AddressOf AsynchResponseUIArrived), _
                                  New Object() {sender, p_snmpResponse})
            Else
                Select Case p_snmpResponse.QueryStage
                    Case GlobalConsts.eQueryStages.EventDetails
                        Dim valueStr As String = p_snmpResponse.Results(0).Name
                        If valueStr.Equals(String.Empty) Then Exit Sub
                        ' String.Equals is ordinal and case-sensitive, so Option Compare Text does
                        ' not affect this match.
                        If valueStr.Equals(ATTR_AGN_REAL_DATETIME) Then

                            ' The octets are converted to a string and kept in Tag. The label text
                            ' is rewritten only when the value differs, which avoids redrawing an
                            ' unchanged value.
                            lblDateTime.Tag = GlobalMethods.ConvertOctetToDate(p_snmpResponse.Results(0).ValueBytes)
                            If Not CType(lblDateTime.Tag, String).Equals(lblDateTime.Text) Then
                                lblDateTime.Text = lblDateTime.Tag
                            End If
                            ' Clearing IsDirty keeps a device clock update from counting as a user
                            ' edit.
                            lblDateTime.IsDirty = False
                        End If
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Back to Factory Settings"
    Private Sub FillBackTofactoryData()
        Try

            ' Places the navigation label 2 pixels below the operations toolbar, whatever height
            ' the toolbar has.
            lblNavigation.Top = tbOperations.Height + 2
            txtFactorySettings.Text = GlobalConsts.WmuxBTF_WARNING1 + Environment.NewLine + Environment.NewLine + _
                                       GlobalConsts.WmuxBTF_WARNING3
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs the back-to-factory flow: confirm, check local mode, send the command, wait, reset the
    ''' unit, then close this form. The finally block always clears the saved message box state, so
    ''' the next run starts with a fresh dialog.
    ''' </summary>
    Private Sub btnBackToFactory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackToFactory.Click
        Dim frm As BraveRo.ProgressFrm = Nothing
        Dim dr As DialogResult = DialogResult.None
        Dim IperVal As Integer
        Dim execValue As Integer = 0

        Try
            Dim mbox As BraveRo.MessageBoxEx
            Try
                mbox = BraveRo.MessageBoxExManager.CreateMessageBox(GlobalConsts.WmuxBTF)
                mbox.AddButtons(MessageBoxButtons.YesNo)
                mbox.Caption = GlobalConsts.SeltaVelName
                ' On the IDU_LOOP_OK and MATE_LOOP_OK link states, the prompt includes an extra
                ' warning line; every other state gets the shorter text.
                Select Case BLCL.Link.BasicDataObj.LinkStatus
                    Case GlobalConsts.eLinkStatus.IDU_LOOP_OK, GlobalConsts.eLinkStatus.MATE_LOOP_OK
                        mbox.Icon = BraveRo.UIConsts.MessageBoxExIcon.Information
                        mbox.Text = GlobalConsts.WmuxBTF_RESTORE_Q1 & Environment.NewLine & _
                            GlobalConsts.WmuxBTF_WARNING2 & Environment.NewLine & Environment.NewLine & _
                            GlobalConsts.WmuxBTF_RESET
                    Case Else
                        mbox.Icon = BraveRo.UIConsts.MessageBoxExIcon.Information
                        mbox.Text = GlobalConsts.WmuxBTF_RESTORE_Q1 & Environment.NewLine & Environment.NewLine & _
                            GlobalConsts.WmuxBTF_RESET
                End Select
                mbox.SaveResponseText = GlobalConsts.WmuxBTF_IP_ZERO
                mbox.AllowSaveResponse = True
                dr = mbox.Show(Me)

                ' The save-response checkbox picks the command value and the wait target. Checked
                ' gives IperVal 1 and execValue 20; unchecked gives 2 and 5.
                If mbox.SaveResponse = True Then
                    IperVal = 1
                Else
                    IperVal = 2
                End If
                If IperVal = 1 Then
                    execValue = 20
                Else
                    execValue = 5
                End If

                If dr = Windows.Forms.DialogResult.Yes Then
                    If CanContinueInLocalMode() = False Then
                        ' Setting dr to No before Exit Sub matters, because the Finally block
                        ' still runs and closes the form only when dr is Yes.
                        dr = DialogResult.No
                        Exit Sub
                    End If

                    ' put this dialog away
                    Me.Left = -20000
                    ' The progress form is shown modeless and on top, so it stays visible while
                    ' this form is off-screen.
                    frm = New BraveRo.ProgressFrm(GlobalConsts.WmuxBTF_START, 30)

                    ' Show modless procgress bar
                    Dim t As DateTime = DateTime.Now
                    frm.TopMost = True
                    frm.Show()

                    ' restore the factory parameters
                    If (BackToFactory(IperVal)) Then ' Send Request 
                        While ((DateTime.Now.AddSeconds(-t.Second).Second) < execValue)
                            ' DoEvents keeps the progress form painting and responsive during the
                            ' busy wait.
                            Application.DoEvents()
                        End While
                        ' The unit is reset only after the back-to-factory set succeeded and the
                        ' wait finished.
                        m_GSSReflectionObjRef.ResetOdu()
                        frm.Message = GlobalConsts.Wmux_RESET_SITE
                        t = DateTime.Now
                        Try
                            frm.convergeProgress(2)
                            While ((DateTime.Now.AddSeconds(-t.Second).Second) < 2)
                                Application.DoEvents()
                            End While
                        Catch exx As Exception
                        End Try
                        ' Jumps past the failure branch below, so the "not finished" message
                        ' appears only when the command could not be sent.
                        GoTo J
                    End If

                    ' Records in the traps viewer that the back-to-factory command did not
                    ' complete.
                    m_ctlTrapsViewer.AddLine((GlobalConsts.WmuxBTF + GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED), GlobalConsts.eTrapType.R_STATUS_NO_CHANGE)
                    Try
                        frm.Message = GlobalConsts.WmuxBTF + GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED
                        t = DateTime.Now
                        frm.convergeProgress(1)
                        While ((DateTime.Now.AddSeconds(-t.Second).Second) < 2)
                            Application.DoEvents()
                        End While
                    Catch ebx As Exception
                    End Try
J:
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Finally

                Try
                    Try
                        If frm IsNot Nothing Then
                            frm.Close()
                            frm.Dispose()
                            frm = Nothing
                        End If
                    Catch exClose As Exception
                    End Try
                    mbox = Nothing
                    ' Both the remembered checkbox answer and the message box registered under
                    ' WmuxBTF are removed, so the prompt is rebuilt from scratch next time.
                    BraveRo.MessageBoxExManager.ResetSavedResponse(GlobalConsts.WmuxBTF)
                    BraveRo.MessageBoxExManager.DeleteMessageBox(GlobalConsts.WmuxBTF)
                Catch exCleanup As Exception
                End Try

                ' Return to login screen.
                If dr = Windows.Forms.DialogResult.Yes Then
                    Me.DialogResult = Windows.Forms.DialogResult.Ignore
                    Me.Close()
                End If
            End Try
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Returns True unless the runtime IP address is the limited broadcast address 255.255.255.255.
    ''' In that case the user must confirm the unit's serial number in a modal dialog. On an
    ''' exception the function falls through and returns the Boolean default, False.
    ''' </summary>
    Private Function CanContinueInLocalMode() As Boolean
        Dim frmSerialVerification As BraveRo.frmSerialVerification = Nothing
        Try

            If IoC.Get(Of IRuntimeSettings)().IpAddress.Equals("255.255.255.255") Then
                frmSerialVerification = New BraveRo.frmSerialVerification(m_GSSReflectionObjRef.ODUObj.ODUSerialNumber)
                frmSerialVerification.ShowDialog()
                If frmSerialVerification.IsSerialValid Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If (Not frmSerialVerification Is Nothing) Then
                frmSerialVerification.Dispose()
                frmSerialVerification = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Sends one SNMP set of the back-to-factory command with the given value, on the Misc
    ''' community at the SaveData stage. It returns True only on SNMP_NO_ERROR and returns the
    ''' default False if an exception is thrown.
    ''' </summary>
    Private Function BackToFactory(ByVal val As Integer) As Boolean
        Try
            Dim s As SSNMPCommunication
            Dim enabledVar As New List(Of String)
            m_ctlTrapsViewer.AddLine(GlobalConsts.WmuxBTF_STARTED & BLCL.Link.LocalDeviceReflector.Name, GlobalConsts.eTrapType.R_STATUS_NO_CHANGE)
            ' Variables entries are pipe-separated: the object name, 0, then the value. With val =
            ' 2 the entry ends in "|0|2".
            enabledVar.Add("winlink1000OduAdmBackToFactorySettingsCmd|0|" & val)
            s = New SSNMPCommunication
            s.BLType = GlobalConsts.eBusinessLogicTypes.NOT_KNOWN
            s.QueryStage = GlobalConsts.eQueryStages.SaveData
            s.Variables = enabledVar
            s.CommunityType = GlobalConsts.eCommunityType.Misc
            If BLCL.Link.BLCLAdapter.SetData(s) <> GlobalConsts.ErrorStatusSNMP.SNMP_NO_ERROR Then
                Return False
            End If
            Return True
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
        End Try
    End Function


    ''' <summary>
    ''' Calling removeHandlers first keeps repeated calls from attaching the same delegate twice,
    ''' which would make each event run its handler more than once.
    ''' </summary>
    Private Sub addHandlers()
        Try
            removeHandlers()
            ' Unlike removeHandlers, this line does not check DeviceManager for Nothing before
            ' subscribing.
            AddHandler BLCL.Link.DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted

            If Not m_GSSReflectionObjRef Is Nothing Then
                AddHandler m_GSSReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler m_GSSReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            If Not BLCL.Link.BLCLAdapter Is Nothing Then
                AddHandler BLCL.Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches every handler that addHandlers may have attached. Each source is checked for
    ''' Nothing, so the method can run before the sources exist.
    ''' </summary>
    Private Sub removeHandlers()
        Try
            If Not BLCL.Link.DeviceManager Is Nothing Then
                RemoveHandler BLCL.Link.DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If

            If Not m_GSSReflectionObjRef Is Nothing Then
                RemoveHandler m_GSSReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler m_GSSReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            If Not BLCL.Link.BLCLAdapter Is Nothing Then
                RemoveHandler BLCL.Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a menu item. If it was the only child of a MenuItem parent, the parent is deleted
    ''' too, and this repeats upward until a parent with other children or the top-level menu is
    ''' reached.
    ''' </summary>
    Public Sub DeleteMenuItem(ByRef mniDeleteThis As MenuItem)
        Try
            ' Remove this menu item from it's parent menu/menuitem
            ' Doesn't currently delete this item's grandchildren.
            If mniDeleteThis.Parent.MenuItems.Count = 1 And TypeOf mniDeleteThis.Parent Is MenuItem Then
                Dim mniTmp As MenuItem = mniDeleteThis.Parent
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
                DeleteMenuItem(mniTmp)
            Else
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the form menu, always taking index 0 because each removal shifts the remaining items
    ''' down. Click handlers are detached and items disposed, then the menu itself is disposed and
    ''' cleared.
    ''' </summary>
    Private Sub removeMenus()
        Try
            If Not Me.Menu Is Nothing AndAlso Not Me.Menu.MenuItems Is Nothing Then

                While Me.Menu.MenuItems.Count > 0

                    Dim oItem As MenuItem = Me.Menu.MenuItems.Item(0)
                    While oItem.MenuItems.Count > 0
                        If Not oItem Is Nothing Then
                            Dim oSubItem As MenuItem = oItem.MenuItems.Item(0)
                            If Not oSubItem Is Nothing Then
                                ' Items whose text is "-" are separators and were given no click
                                ' handler, so only the handler detach is skipped for them; they
                                ' are still removed and disposed.
                                If oSubItem.Text <> "-" Then
                                    RemoveHandler oSubItem.Click, AddressOf menuSelected
                                End If
                                oItem.MenuItems.Remove(oSubItem)
                                oSubItem.Dispose()
                            End If
                        End If
                    End While
                    Me.Menu.MenuItems.Remove(oItem)
                    RemoveHandler oItem.Click, AddressOf menuSelected
                    oItem.Dispose()
                End While
                Me.Menu.Dispose()
                Me.Menu = Nothing
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#Region "HSS"
    ''' <summary>
    ''' True when the RFP status control holds an unsaved change; saveODUReflectorData uses it to
    ''' decide whether to send RFP data.
    ''' </summary>
    Private ReadOnly Property HSSRFPDirty() As Boolean
        Get
            Return HSSRFPStatus.IsDirty
        End Get
    End Property
    ''' <summary>
    ''' Sets up HSS RFP editing only when the reflection object reports at least one RFP table
    ''' entry, then marks m_isHSSInit.
    ''' </summary>
    Private Sub loadHSSSettings()

        Try
            Dim hssl As New BraveRo.Forms.HSS.ctlHSSStatusList
            ' The status list is sized 426 by 68 and initialized for Site_100 as both sites.
            hssl.Size = New System.Drawing.Size(426, 68)
            If Not (m_GSSReflectionObjRef Is Nothing) AndAlso m_GSSReflectionObjRef.HSSState.RFPTableList.Count > 0 Then
                hssl.InitHSSStatusList(GlobalConsts.eSites.Site_100, GlobalConsts.eSites.Site_100)
                hssl.Dock = DockStyle.Fill
                InitiateRfp()
                If Not m_GSSReflectionObjRef.HSSState Is Nothing Then
                    HSSRFPStatus.EnableRFPTable = True
                End If
                m_isHSSInit = True

            End If
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Initializes the RFP status control for Site_100. If that fails, it shows a load-failure
    ''' message and returns False; an exception is logged and also returns False.
    ''' </summary>
    Private Function InitiateRfp() As Boolean
        Try
            Dim curSite As GlobalConsts.eSites = GlobalConsts.eSites.Site_100
            If Not HSSRFPStatus.InitHSSRFP(curSite, False) Then
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return False
            End If
            Return True

        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the RFP status into the reflection object's desired RFP value and pushes it to the
    ''' device. It returns False when there is no reflection object or the push fails.
    ''' </summary>
    Private Function setHSSRFP() As Boolean
        Try
            Dim retVal As Boolean = False

            If Not m_GSSReflectionObjRef Is Nothing Then
                m_GSSReflectionObjRef.HSSDesiredRFPValue = HSSRFPStatus.RFPStatus
                retVal = m_GSSReflectionObjRef.setObjData()
            End If

            If retVal = True Then
                ' Assigning the value to itself runs the property setter again, and only after the
                ' device accepted the new value.
                HSSRFPStatus.RFPStatus = HSSRFPStatus.RFPStatus
            End If
            Return retVal
        Catch e As Exception
            ErrorLogger.addToLog(e.StackTrace, e.Message)
            Return False
        End Try
    End Function

#End Region

End Class
