' Loads device settings from the reflection object into the configuration pages, tracks edits, and
' applies them back to the device. SetEntries takes m_productID and m_GSSReflectionObjRef from
' Link, so it must run before the Init*PageData routines that read them. Init registers handlers
' and asks Link.DeviceManager for a device reflector. After loading, each edit goes through
' SNMPTextChanged, which re-enables Apply from IsDirty. ApplyValues validates, collects and
' prompts alerts, saves, sets the IP parameters and may close the form when the address changed.
' Option Compare Text makes the string comparisons here, such as the Select Case mappings and the
' "=" tests, case-insensitive; nearly every routine logs exceptions to ErrorLogger instead of
' rethrowing.
Option Compare Text
#Region " Imports "
#Region " Imports "
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo
Imports BraveRo.UIConsts
Imports System.Resources
Imports BraveRo.NumericUpDownCtr
Imports Microsoft.VisualBasic
Imports System.ComponentModel
#End Region
#End Region
Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

#Region " Form Init "
#Region "Init Local Device Management - Page Routine"
    Private Sub InitSystemPageData()
        Try


            lblDescription.Text = m_GSSReflectionObjRef.SiteConfig.SysDescription
            lblObjectID.Text = m_GSSReflectionObjRef.SysObejctId
            txtSysName.Text = m_GSSReflectionObjRef.SiteConfig.SysName
            ' Each loaded value is also passed to updateInitialValue, and the edit checks later in
            ' this file (IsDirty, txtFirstIp.IsDirty) run against these controls.
            txtSysName.updateInitialValue(m_GSSReflectionObjRef.SiteConfig.SysName)
            txtSysContact.Text = m_GSSReflectionObjRef.SiteConfig.SysContact
            txtSysContact.updateInitialValue(m_GSSReflectionObjRef.SiteConfig.SysContact)
            ' The location box is filled from the reflection object's Name, not from SiteConfig,
            ' and updateFormText puts this text into the window title.
            txtSysLocation.Text = m_GSSReflectionObjRef.Name
            txtSysLocation.updateInitialValue(m_GSSReflectionObjRef.Name)

            If String.IsNullOrEmpty(m_GSSReflectionObjRef.SiteConfig.SysUptime) Then
                lblUpTime.Text = String.Empty
            Else
                ' The uptime is read as hundredths of a second and subtracted from now to show the
                ' start time; for example "360000" gives 3600 seconds, so the label shows the
                ' current time minus one hour.
                lblUpTime.Text = DateTime.Now.AddSeconds(-Convert.ToDouble(m_GSSReflectionObjRef.SiteConfig.SysUptime) / 100.0).ToString
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub InitManagementPageData()
        Try


            txtFirstIp.Text = m_GSSReflectionObjRef.IPParamsObj.IPAddress
            txtFirstIp.updateInitialValue(txtFirstIp.Text)

            txtFirstGateway.Text = m_GSSReflectionObjRef.IPParamsObj.DefaultGateway
            txtFirstGateway.updateInitialValue(txtFirstGateway.Text)

            txtFirstSubnetMask.Text = m_GSSReflectionObjRef.IPParamsObj.SubnetMask
            txtFirstSubnetMask.updateInitialValue(txtFirstSubnetMask.Text)

            ' These run only after the three IP boxes have been filled; an exception in either is
            ' logged without undoing the values already set.
            UpdateHostIPView()
            InitProtocolData()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub InitDateTimePageData()
        Try


            udDTOffset.Text = m_GSSReflectionObjRef.SiteConfig.OffsetDt
            ' The baseline is taken from udDTOffset.Value, the value after the control parsed the
            ' text, not from the raw SiteConfig string.
            udDTOffset.UpdateInitialValue(udDTOffset.Value)
            txtDTNTP.Text = m_GSSReflectionObjRef.SiteConfig.NtpServerDt
            txtDTNTP.updateInitialValue(txtDTNTP.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub FillDateTimeAttr()
        Try
            Information.SetToolTip(udDTOffset, GlobalResource.frmCnfgMilRTMsg_DTRange)

            ' The date label is bound to ATTR_AGN_REAL_DATETIME, and arrDTCList is rebuilt with a
            ' single "name|index" entry for it; closeForm clears this list.
            lblDateTime.set_VarName(ATTR_AGN_REAL_DATETIME)

            arrDTCList = New List(Of String)
            arrDTCList.Add(lblDateTime.get_VarName() + "|" + lblDateTime.get_VarIndex())


            updateDTCOffsetDisplayedValue()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub CheckVisibility()
        Try


            lblAdvanced.Text = GlobalResource.frmCnfgMilRTMsg_AdvanceTitle + Environment.NewLine + Environment.NewLine
            ' Convert.ToChar(9) is a tab character, placed on its own line before the operations
            ' tab's caption.
            lblAdvanced.Text += Convert.ToChar(9) + Environment.NewLine + "- " + tpAdvOperations.Text + Environment.NewLine


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub SetEntries()
        Try


            ' If the reflector is not a CGSSReflection, CType throws, the error is logged and
            ' m_GSSReflectionObjRef keeps its earlier value.
            m_Ini = New INIClass
            m_productID = Link.LocalProductId
            m_GSSReflectionObjRef = CType(Link.LocalDeviceReflector, CGSSReflection)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub updateFormText()
        Try


            Text = GlobalResource.frmCnfgMilRTTitle + " - " + txtSysLocation.Text

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub CheckReadonlyMode()
        Try


            ' Nothing is disabled unless Link.BLCLAdapter.ReadOnlyMode is set, and nothing here
            ' re-enables the controls if the mode later changes.
            If Link.BLCLAdapter.ReadOnlyMode Then
                cmdApply.Enabled = False
                tbbtnRestore.Enabled = False
                mnuFileRestore.Enabled = False

                txtSysContact.Enabled = False
                txtSysName.Enabled = False
                txtSysLocation.Enabled = False

                ' HSSRFPStatus may already be Nothing, since closeForm disposes and clears it.
                If HSSRFPStatus IsNot Nothing Then
                    HSSRFPStatus.EnableRFPTable = False
                End If

                rdbNormalPhase.Enabled = False
                rdbShiftedPhase.Enabled = False

                btnChangeCommunity.Enabled = False

                txtFirstIp.Enabled = False
                txtFirstSubnetMask.Enabled = False
                txtFirstGateway.Enabled = False
                grpTrapDestination.Enabled = False

                m_VLANEnabled.Enabled = False
                m_VLANId.Enabled = False
                m_VLANPriority.Enabled = False
                chkTelnetProtocol.Enabled = False

                btnClearNTP.Enabled = False
                btnChangeDateTimeClock.Enabled = False
                txtDTNTP.Enabled = False
                udDTOffset.Enabled = False

                ctlATDD.IsReadOnly = True
                btnBackToFactory.Enabled = False

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region
#End Region

#Region " Apply Values "
#Region "Apply System Values"
    ''' <summary>
    ''' Returns True only when validation passes and both saveODUReflectorData and SetIPParams
    ''' report success; it returns False when m_productID is Nothing, when validation fails, or on
    ''' an exception.
    ''' </summary>
    Private Function ApplyValues(ByVal sender As System.Object, ByVal e As System.EventArgs) As Boolean
        Dim applied As Boolean = True
        Try


            'Exit sub if for some reason it happens here
            If m_productID Is Nothing Then Return False

            ' The Finally block undoes these UI changes on every exit path, including the early
            ' Return False above, so the panel, cursor and Refresh controls are always restored.
            pnlLeft.BackColor = Drawing.SystemColors.Control

            Me.Cursor = Cursors.WaitCursor

            tbbtnRefresh.Enabled = False
            mnuFileRefresh.Enabled = False

            If validateForm() Then
                Me.Enabled = False
                ' The form is disabled while the alert prompt and the save run; the Finally
                ' re-enables it.
                If userConfirmedAlerts() Then
                    ' removeHandlers and addHandlers bracket the save and IP steps; an exception
                    ' between them skips addHandlers, since the catch only logs.
                    removeHandlers()
                    ' "And" rather than "AndAlso" is used, so SetIPParams still runs even when
                    ' saveODUReflectorData failed.
                    applied = applied And saveODUReflectorData()


                    ' The IP edit state is read before SetIPParams runs, and that value decides
                    ' whether handleLogoff closes the form.
                    Dim IpAddrChanged As Boolean = txtFirstIp.IsDirty
                    applied = applied And SetIPParams()
                    handleLogoff(IpAddrChanged)
                    addHandlers()

                    ' Apply stays enabled only after a failed save; in that case the user is
                    ' warned and RefreshValues reloads the values.
                    cmdApply.Enabled = Not applied
                    If Not applied Then
                        MessageBox.Show(Me, GlobalConsts.LanmeraFail2Save, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        RefreshValues()
                    End If

                End If
            Else
                applied = False
            End If
            Return applied

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            Return False
        Finally
            pnlLeft.BackColor = System.Drawing.SystemColors.Window

            Me.Enabled = True
            Me.Cursor = Cursors.Default

            tbbtnRefresh.Enabled = True
            mnuFileRefresh.Enabled = True
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Alerts are queued under the eConfigSiteApply sender and shown together by PromptAlerts; its
    ''' answer is the result, and any exception also counts as not confirmed.
    ''' </summary>
    Private Function userConfirmedAlerts() As Boolean
        Try


            If txtFirstIp.IsDirty OrElse _
                txtFirstGateway.IsDirty OrElse _
                txtFirstSubnetMask.IsDirty Then
                BraveRo.AlertsManager.AddAlert( _
                    BraveRo.AlertsManager.eSenders.eConfigSiteApply, _
                    GlobalConsts.eAlertIds.AleCnfgMilRTIP)

            End If


            ' The -1 cast serves as a placeholder pulse type and is replaced by the control's
            ' RFPStatus only when HSSRFPDirty is set.
            Dim seletedStaVal As GlobalConsts.eHSSExtPulseTypes = CType(-1, WmuxCommonCS.GlobalConsts.eHSSExtPulseTypes)
            If HSSRFPDirty Then
                seletedStaVal = HSSRFPStatus.RFPStatus
            End If
            If HSSRFPDirty Then
                checkForHSSAlerts(GlobalConsts.eHSSOperatingStates.Enabled, seletedStaVal)
            End If

            ' A change to the VLAN enable box takes precedence; an ID alert is queued only when
            ' the box is unchanged, the VLAN is enabled and the ID is not empty.
            If m_VLANEnabled.IsDirty Then

                If m_VLANEnabled.Checked Then
                    BraveRo.AlertsManager.AddAlert( _
                        BraveRo.AlertsManager.eSenders.eConfigSiteApply, _
                        GlobalConsts.eAlertIds.AleCnfgMilRTVlanEnabled)
                Else
                    BraveRo.AlertsManager.AddAlert( _
                        BraveRo.AlertsManager.eSenders.eConfigSiteApply, _
                        GlobalConsts.eAlertIds.AleCnfgMilRTVlanDisabled)
                End If
            ElseIf m_VLANId.IsDirty AndAlso _
                m_VLANEnabled.Checked AndAlso Not m_VLANId.Text.Equals(String.Empty) Then
                BraveRo.AlertsManager.AddAlert( _
                    BraveRo.AlertsManager.eSenders.eConfigSiteApply, _
                    GlobalConsts.eAlertIds.AleCnfgMilRTVlanId)
            End If

            If Not BraveRo.AlertsManager.PromptAlerts( _
                BraveRo.AlertsManager.eSenders.eConfigSiteApply, _
                Me) Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The wait happens whenever m_IP_Params_Changed_Version_No_Reset is set, whether or not a
    ''' logoff follows.
    ''' </summary>
    Private Function handleLogoff(ByVal p_Required As Boolean) As Boolean
        Try
            'Sleep waiting for IP address to be changed
            If m_IP_Params_Changed_Version_No_Reset Then
                Sleep(m_WaitingTime)
            End If

            ' When the IP changed, the new address is stored as DesiredIPAddress and the form
            ' closes with DialogResult Abort; since Abort is not Ignore, the Closing handler still
            ' checks IsDirty.
            If p_Required Then
                m_GSSReflectionObjRef.IPParamsObj.DesiredIPAddress = txtFirstIp.Text
                DialogResult = DialogResult.Abort

                Me.Enabled = False
                Me.Close()
            End If

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "SYSTEM - Buttons" '====================================================================
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Focusing the button first moves focus off the field being edited, so its Leave and
        ' Validating events run before the values are read.
        DirectCast(sender, Button).Focus()
        ApplyValues(sender, e)
    End Sub

    Private Sub ResolutionTreatment()
        Try


            ' The list height is set to 11.7 row heights, taken from the first row; for a 17-pixel
            ' row, CInt(198.9) gives 199. An empty list keeps its height.
            If lvwListeners.Items.Count > 0 Then
                Dim rc As Rectangle = lvwListeners.Items(0).Bounds
                lvwListeners.Height = CInt(rc.Height * 11.7)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Friend Sub frmCnfgMilRT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub


    ''' <summary>
    ''' m_firstTimRefreshedData is set before the reflector request; when Link.DeviceManager is
    ''' Nothing no request is raised, but the handlers and progress bar are already started.
    ''' </summary>
    Friend Sub Init()
        Try


            m_firstTimRefreshedData = True
            addHandlers()
            StartRetrieveDataProgressBar()

            If Link.DeviceManager IsNot Nothing Then
                Link.DeviceManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.GetDeviceReflector, Nothing, GlobalConsts.eCommunityType.GSR_RT)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try


            ' m_isCanceled is set before Close so the closing path can see it; closeForm resets it
            ' to False in its Finally.
            m_isCanceled = True
            Me.Close()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region


#Region " IPAddr validation "
    'Added for MREG Design Change For Maintenance Release
    Private Function GetValidValue(ByVal Val As Double) As Double
        ' Snaps Val to the grid Low + k*Increment, working in thousandths; with Low 0 and
        ' Increment 5, 1.237 gives 1237, 1237 \ 5 = 247, 247*5 = 1235, returned as 1.235. "\"
        ' truncates, so values round down toward Low. A zero Increment or an overflow throws, and
        ' Val is returned unchanged.
        Try
            GetValidValue = CDbl((Low + (CLng(Val * 1000 - Low) \ Increment) * Increment) / 1000)
            Return GetValidValue
        Catch
            Return Val
        End Try
    End Function


    Private Sub Ip_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _
        txtFirstIp.TextChanged, _
        txtFirstGateway.TextChanged, _
        txtFirstSubnetMask.TextChanged

        Try
            ' Errors are cleared only after the form is marked Loaded, so filling the boxes during
            ' load leaves epCfg untouched.
            If Loaded Then
                epCfg.SetError(CType(sender, Control), "")
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

    Private Sub closeForm()
        Try


            ' Drops the references taken in SetEntries, disposes the status control and clears the
            ' date list; the Finally resets m_isCanceled even if a step throws.
            m_Ini = Nothing
            m_productID = Nothing
            m_GSSReflectionObjRef = Nothing

            If arrDTCList IsNot Nothing Then
                arrDTCList.Clear()
                arrDTCList = Nothing
            End If
            If HSSRFPStatus IsNot Nothing Then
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

    Private Sub frmCnfgMilRT_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try


            ' The unsaved-changes prompt is skipped when DialogResult is Ignore; answering No
            ' cancels the close, and Yes hides the form at once while closing continues.
            If DialogResult <> Windows.Forms.DialogResult.Ignore AndAlso IsDirty() Then
                If MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_ChangesNotApplied, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                    Return
                End If
                Me.Hide()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub TransitionCompleted(ByVal sender As System.Object, ByVal e As WmuxCommonCS.TransitionCompletedEventArgs)
        Try
            ' Events from other threads are re-posted to the UI thread through BeginInvoke, which
            ' re-enters this method there; only ConnectionOff is acted on.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New BraveRo.TransitionCompletedHandler(AddressOf TransitionCompleted), New Object() {sender, e})
            Else
                Select Case CType(e.EventID, CGSSStateMachine.EventID)
                    Case CGSSStateMachine.EventID.ConnectionOff
                        applyDeviceUnreachable()
                        closeDTCDialog()

                End Select
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub tvwNavigation_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwNavigation.MouseMove
        Dim Node As TreeNode = tvwNavigation.GetNodeAt(e.X, e.Y)
        ' m_lastHoveredNode holds the last hovered node, so the tooltip is reset only when the hovered node
        ' changes, not on every mouse move.
        If Node IsNot m_lastHoveredNode Then
            m_lastHoveredNode = Node
            If m_lastHoveredNode Is Nothing Then
                Information.SetToolTip(tvwNavigation, "")
            Else
                Information.SetToolTip(tvwNavigation, Node.Text)
            End If
        End If
    End Sub

    Private Sub SNMPTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtSysName.TextChanged, _
        txtSysContact.TextChanged, _
        txtSysLocation.TextChanged, _
        txtFirstIp.TextChanged, _
        txtFirstSubnetMask.TextChanged, _
        txtFirstGateway.TextChanged, _
        txtDTNTP.TextChanged, _
        ctlATDD.Changed, _
        udDTOffset.TextChanged, _
        udDTOffset.ValueChanged, _
        chkTelnetProtocol.CheckedChanged, _
        rdbNormalPhase.CheckedChanged, _
        m_VLANEnabled.CheckedChanged, _
        m_VLANPriority.TextChanged, _
        m_VLANId.TextChanged, _
        HSSRFPStatus.ChangeSelected

        Try
            ' Before Loaded is set, the error clearing and Apply update are skipped, but the
            ' sender-specific rules below still run.
            If Loaded Then
                CleanErrors()
                cmdApply.Enabled = IsDirty()
            End If

            If sender Is txtDTNTP Then
                epCfg.SetError(CType(sender, Control), "")
            End If

            If sender Is ctlATDD Then
                ' The phase radio buttons are usable only while ctlATDD's desired value is exactly
                ' 500, and ctlATDD itself is usable only while normal phase is checked.
                rdbShiftedPhase.Enabled = ctlATDD.DesiredValue = 500
                rdbNormalPhase.Enabled = ctlATDD.DesiredValue = 500
            End If

            If sender Is rdbNormalPhase Then
                ctlATDD.Enabled = rdbNormalPhase.Checked
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region " Ok/Cancel/Apply Routines "
#Region " Button Routines "
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        DirectCast(sender, Button).Focus()
        ' Values are applied only when Apply is enabled, that is, when there are edits; if
        ' applying fails, DialogResult None keeps the form open.
        If cmdApply.Enabled AndAlso Not ApplyValues(Nothing, Nothing) Then
            DialogResult = Windows.Forms.DialogResult.None
            Return
        End If

        Me.Close()
    End Sub

    Private Sub tvwNavigation_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwNavigation.AfterSelect
        Try

            ' "&" is doubled so the label shows a literal ampersand instead of a mnemonic
            ' underline.
            lblNavigation.Text = " " + CStr(e.Node.Text.Replace("&", "&&"))
            lblNavigation.ImageIndex = e.Node.ImageIndex
            ' The node Tag must be an eNodesNames member name; Enum.Parse is case-sensitive
            ' regardless of Option Compare Text, and an unknown tag throws, which is logged while
            ' the Finally still refocuses the tree.
            Select Case CType([Enum].Parse(GetType(eNodesNames), e.Node.Tag.ToString), eNodesNames)
                Case eNodesNames.eOperations
                    tabsSite.SelectedTab = tpAdvOperations
                Case eNodesNames.eAdvanced
                    tabsSite.SelectedTab = tpAdvanced

                Case eNodesNames.eSystem
                    tabsSite.SelectedTab = tpSystem
                Case eNodesNames.eManagement
                    tabsSite.SelectedTab = tpManagement
                Case eNodesNames.eDateTime
                    tabsSite.SelectedTab = tpDTClock
                Case eNodesNames.eInventory
                    tabsSite.SelectedTab = tpInventory
                Case eNodesNames.eSecurity
                    tabsSite.SelectedTab = tpSecurity
                Case eNodesNames.eGSS
                    tabsSite.SelectedTab = tpHubSiteSync

            End Select
            ' When the last top-level node's caption matches frmOptionsTxt_TP2, its last child is
            ' scrolled into view.
            If tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = GlobalResource.frmOptionsTxt_TP2 Then tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            tvwNavigation.Focus()
        End Try
    End Sub

#End Region

#Region " Generic Routines "
    Private Sub tabsSite_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
		tabsSite.GotFocus, _
		tbOperations.GotFocus
        Try


            ' Focus given to the tab control or operations tab is sent back to the navigation
            ' tree.
            tvwNavigation.Focus()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#End Region


#Region " MenuItems Routines "
#Region " Help Menu "
    Private Sub mnuAppHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
        Try
            ' Any failure to open help is reported with HelpUtility.HelpPath so the user can see
            ' which file was looked for.
            HelpUtility.ShowContextHelp(Me.Owner, False)
        Catch ex As Exception
            MessageBox.Show(Me, GlobalResource.frmMDIMsg_CannotOpenFile + Environment.NewLine + HelpUtility.HelpPath, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
#End Region


    ''' <summary>
    ''' Gates SNMPTextChanged and Ip_Changed, so changes made while the form is being filled do not
    ''' clear errors or enable Apply.
    ''' </summary>
    Public Property Loaded() As Boolean
        Get
            Return m_Loaded
        End Get
        Set(ByVal Value As Boolean)
            m_Loaded = Value
        End Set
    End Property


    Private Sub btnChangeCommunity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeCommunity.Click
        Try


            ' A location that is Nothing or empty reaches frmCommunity as an empty string; the
            ' dialog is disposed once ShowDialog returns.
            Dim m_Location As String = ""

            m_Location = txtSysLocation.Text
            If m_Location Is Nothing OrElse m_Location.Equals("") Then _
                m_Location = ""

            Dim frmC As New frmCommunity(GlobalConsts.eCommunityType.GSR_RT, False, False, m_Location, "")
            frmC.ShowDialog()
            frmC.Dispose()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps a LAN status caption to its enum value; matching is case-insensitive under Option
    ''' Compare Text, and an unmatched string returns the enum's default value.
    ''' </summary>
    Private Function CEMDesStatusEnumByName(ByVal Status As String) As GlobalConsts.eLanDesiredStatus
        Select Case Status
            Case GlobalConsts.LanmeraLAN100_FD
                Return GlobalConsts.eLanDesiredStatus.w100_FD
            Case GlobalConsts.LanmeraLAN10_FD
                Return GlobalConsts.eLanDesiredStatus.w10_FD
            Case GlobalConsts.LanmeraLAN100_HD
                Return GlobalConsts.eLanDesiredStatus.w100_HD
            Case GlobalConsts.LanmeraLAN10_HD
                Return GlobalConsts.eLanDesiredStatus.w10_HD
            Case GlobalConsts.LanmeraLANAutoDetect
                Return GlobalConsts.eLanDesiredStatus.wAutoDetect
            Case GlobalConsts.LanmeraLANDisabled
                Return GlobalConsts.eLanDesiredStatus.wDisabled
        End Select
    End Function

    ''' <summary>
    ''' Only four captions are mapped here; any other string, including the 100 Mbit and auto-detect
    ''' captions, returns the enum's default value.
    ''' </summary>
    Private Function CEMFAStatusEnumByName(ByVal Status As String) As GlobalConsts.eLanFAStatus
        Select Case Status
            Case GlobalConsts.LanmeraLAN10_FD
                Return GlobalConsts.eLanFAStatus.w10_FD
            Case GlobalConsts.LanmeraLAN10_HD
                Return GlobalConsts.eLanFAStatus.w10_HD
            Case GlobalConsts.LanmeraLANNoAction
                Return GlobalConsts.eLanFAStatus.wNoAction
            Case GlobalConsts.LanmeraLANDisabled
                Return GlobalConsts.eLanFAStatus.wDisabled
        End Select
    End Function

    ''' <summary>
    ''' m_encryptedMACAddress changes only for a non-empty input whose encryption returns a string;
    ''' otherwise the previous value stays. The ByRef argument is not modified.
    ''' </summary>
    Public Sub setEncryptedMACAddress(ByRef p_MACAddress As String)
        Try

            Dim encStr As String = ""
            If p_MACAddress IsNot Nothing AndAlso _
                Not p_MACAddress.Equals("") Then

                encStr = CAESCrypto.EncryptString(p_MACAddress)
                If encStr IsNot Nothing Then
                    m_encryptedMACAddress = encStr
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' m_blockApply is set and Apply disabled before the warning, so the user cannot apply while
    ''' the message is shown; TransitionCompleted calls this on ConnectionOff before closing the
    ''' date dialog.
    ''' </summary>
    Private Sub applyDeviceUnreachable()
        Try

            m_blockApply = True
            cmdApply.Enabled = False
            removeHandlers()
            MessageBox.Show(WmuxCommonCS.GlobalConsts.LanmeraLinkUnreachable, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

End Class
