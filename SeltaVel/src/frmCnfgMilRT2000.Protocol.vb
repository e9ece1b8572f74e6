' Loads and saves the protocol settings of a site configuration form: telnet, web interface and
' SNMP model controls. It also ends the data-retrieval progress bar, locks the form in a limited
' application state, and opens the VLAN, port-connection and sync-loss dialogs. InitProtocolData
' fills the controls from m_ODUReflectionObjRef and m_productID, then records each value as the
' control's initial value. SetTelnetOn, SetWebInterfaceOn and SetSnmpModel later compare against
' that baseline through IsDirty. They write only changed values with setObjData and move the
' baseline forward only when the write succeeds. With Option Compare Text, string comparisons in
' this file, such as the empty-message test, ignore case.
Option Compare Text

#Region "Imports"
Imports WmuxCommonCS
Imports WmuxCommonCS.ErrorLogger
Imports WmuxBusinessLogic
Imports BraveRo
Imports System.Diagnostics
Imports System.Threading
Imports WmuxMVCInterfaces
Imports WmuxMVCControllers
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.Device
Imports System.Linq
Imports LogoFX.Client.Mvvm.ViewModel.Extensions
Imports WmuxDALIntefaces
Imports BraveRo.Extensions
Imports Caliburn.Micro
Imports WmuxDALCommon
Imports LogoFX.Client.Mvvm.View
Imports BraveRo.Controls


#End Region

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ' For 2000

    ' For 2000


    Private Sub StopRetrieveDataProgressBar()
        ' With no timer there is no retrieval in progress, so the form is left exactly as it is,
        ' including its disabled state and the Loaded flag.
        If m_retrieveDataTimer Is Nothing Then
            Return
        End If

        ' Hides the bar and its label and stops the timer before re-enabling the form, so no
        ' further tick can run while the form is being finalised.
        pbRetrievingData.Visible = False
        lblpbRetrievingData.Visible = False
        m_retrieveDataTimer.Enabled = False
        EnableForm(True)
        ' The test reads Loaded before it is set to True below, so the jump to the second tree
        ' node happens only on the first completed load in active read-only mode. It assumes the
        ' tree has at least two root nodes.
        If Loaded = False AndAlso m_unitOperatingState = GlobalConsts.eUnitOperationStates.eActiveReadOnlyMode Then
            tvwNavigation.SelectedNode = tvwNavigation.Nodes(1)
            tvwNavigation.Select()
        End If

        ' Resolution handling and the read-only check run after EnableForm(True), so any controls
        ' they disable stay disabled rather than being re-enabled by EnableForm.
        ResolutionTreatment()
        CheckReadonlyMode()
        Loaded = True
        m_needToRefreshData = False

        ' Detaching here means this timer stops calling the tick method until the handler is
        ' attached again for the next retrieval.
        RemoveHandler m_retrieveDataTimer.Tick, AddressOf m_retrieveDataTimer_Tick
    End Sub

    Private Sub m_retrieveDataTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' Each tick moves the bar forward by one step, and the tick after it reaches Maximum
            ' ends retrieval. For example, with Maximum 10 and Value 0, ten ticks raise Value to
            ' 10 and the eleventh calls StopRetrieveDataProgressBar.
            If pbRetrievingData.Value >= pbRetrievingData.Maximum Then
                StopRetrieveDataProgressBar()
            Else
                pbRetrievingData.Value += 1
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Initialises the antenna control from the community and the product's active and external
    ''' antenna gains, and only then refreshes its TX power and RSS balance displays, which use that
    ''' data.
    ''' </summary>
    Private Sub InitAntennaParams()
        Try
            ctlTxPowerAntenna.InitData(m_community, m_productID.AntennaGainActive, m_productID.AntennaGainExternal)
            ctlTxPowerAntenna.updateTXCurrentTotalAndPerRadioDisplay()
            ctlTxPowerAntenna.UpdateRSSBalance(m_community, False)
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub InitProtocolData()

        Try
            ' Enable disable telnet and Web Interface things
            If m_productID.TelnetSupported Then
                chkTelnetProtocol.Enabled = True
                chkTelnetProtocol.Checked = m_ODUReflectionObjRef.TelnetOn
            Else
                ' If it is not supported then it is always enabled in the product hence always checked
                chkTelnetProtocol.Enabled = False
                chkTelnetProtocol.Checked = True
            End If

            If m_productID.GbeSupported Then
                ' The two Supported states lock the checkbox, showing only the device's state. The
                ' two NotSupported states leave it editable, which matches SetWebInterfaceOn, the
                ' only writer, since it sends only NotSupported states.
                Select Case m_ODUReflectionObjRef.SiteConfig.WiSupportedState
                Case eWISupportState.eWISupportedChecked
                    chkWiSupport.Enabled = False
                    chkWiSupport.Checked = True

                Case eWISupportState.eWISupportedNotChecked
                    chkWiSupport.Enabled = False
                    chkWiSupport.Checked = False

                Case eWISupportState.eWINotSupportedChecked
                    chkWiSupport.Enabled = True
                    chkWiSupport.Checked = True

                Case eWISupportState.eWINotSupportedNotChecked
                    chkWiSupport.Enabled = True
                    chkWiSupport.Checked = False

                End Select
            Else
                chkWiSupport.Enabled = False
                chkWiSupport.Checked = False
            End If

            ' The cast throws InvalidCastException if m_productID is not a CProductID2000. The
            ' catch below then logs it, and the baseline updates that follow are skipped.
            If (CType(m_productID, CProductID2000)).SnmpV3Supported Then
                pnlProtocolModel.Enabled = True
                Select Case m_ODUReflectionObjRef.SiteConfig.SnmpModel
                    Case SnmpMode.eSNMPModeV1
                        rbtnV1.Checked = True
                    Case SnmpMode.eSNMPModeV3
                        rbtnV3.Checked = True
                    Case SnmpMode.eSNMPModeV1AndV3
                        rbtnV1V3.Checked = True
                End Select
                ' The recommendation text is shown only when pure V3 is the loaded model. Without
                ' V3 support the panel is locked to V1.
                rtxtRecomendation.Visible = rbtnV3.Checked
            Else
                pnlProtocolModel.Enabled = False
                rbtnV1.Checked = True
                rtxtRecomendation.Visible = False
            End If


            ' Records the loaded values as each control's initial value, so IsDirty starts False
            ' and the Set methods skip device writes until the user actually changes something.
            chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)
            chkWiSupport.UpdateInitialValue(chkWiSupport.Checked)
            rbtnV1.UpdateInitialValue(rbtnV1.Checked)
            rbtnV3.UpdateInitialValue(rbtnV3.Checked)
            rbtnV1V3.UpdateInitialValue(rbtnV1V3.Checked)

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True without touching the device when the checkbox is unchanged. After a write, the
    ''' baseline moves only on success, so a failed write leaves the box dirty and it is sent again
    ''' on the next save.
    ''' </summary>
    Private Function SetTelnetOn() As Boolean

        Try
            If chkTelnetProtocol.IsDirty = False Then
                Return True
            End If

            m_ODUReflectionObjRef.TelnetOn = chkTelnetProtocol.Checked

            Dim retVal As Boolean = m_ODUReflectionObjRef.setObjData()

            If retVal Then
                chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)
            End If

            Return retVal
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    Private Function SetWebInterfaceOn() As Boolean
        Try
            ' The default is the unchecked state. Only eWINotSupportedChecked or
            ' eWINotSupportedNotChecked is ever written, depending on the checkbox.
            Dim newState As GlobalConsts.eWISupportState = GlobalConsts.eWISupportState.eWINotSupportedNotChecked

            If Not chkWiSupport.IsDirty Then
                Return True
            End If

            If chkWiSupport.Checked = True Then
                newState = GlobalConsts.eWISupportState.eWINotSupportedChecked
            End If

            m_ODUReflectionObjRef.WiSupportState = newState
            Dim retVal As Boolean = m_ODUReflectionObjRef.setObjData()

            If retVal Then
                chkWiSupport.UpdateInitialValue(chkWiSupport.Checked)
            End If

            Return retVal
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function


    Private Function SetSnmpModel() As Boolean
        Try
            ' Starts from V1, and each checked radio button then overrides it in turn. If more
            ' than one were checked, the last test, V1AndV3, would win.
            Dim newSnmpMode As GlobalConsts.SnmpMode = GlobalConsts.SnmpMode.eSNMPModeV1

            If Not IsSnmpModelDirty Then
                Return True
            End If


            If rbtnV1.Checked Then
                newSnmpMode = GlobalConsts.SnmpMode.eSNMPModeV1
            End If

            If rbtnV3.Checked Then
                newSnmpMode = GlobalConsts.SnmpMode.eSNMPModeV3
            End If

            If rbtnV1V3.Checked Then
                newSnmpMode = GlobalConsts.SnmpMode.eSNMPModeV1AndV3
            End If

            ' The setter exists only on CODUSiteReflection2000, so this cast throws for any other
            ' reflection type. The exception is caught, logged and the method returns False.
            CType(m_ODUReflectionObjRef, CODUSiteReflection2000).SnmpModelSet = newSnmpMode
            Dim retVal As Boolean = m_ODUReflectionObjRef.setObjData()

            If retVal Then
                ' After a successful write on the eCommunity1_Set community, the application's
                ' runtime SNMP working mode is updated as well. V1 stays V1, while V3 and V1AndV3
                ' both become V3. For example, choosing V1V3 sends eSNMPModeV1AndV3 to the device
                ' but sets SnmpWorkingMode to eSNMPModeV3.
                If m_community = eCommunityType.eCommunity1_Set Then
                    If newSnmpMode = SnmpMode.eSNMPModeV1 Then
                        IoC.Get(Of IRuntimeSettings)(). _
                            SnmpWorkingMode = newSnmpMode
                    Else
                        IoC.Get(Of IRuntimeSettings)(). _
                            SnmpWorkingMode = SnmpMode.eSNMPModeV3
                    End If
                End If

                ' All three buttons are re-baselined together because a single selection change
                ' makes two of them dirty, one turning on and one turning off.
                rbtnV1.UpdateInitialValue(rbtnV1.Checked)
                rbtnV3.UpdateInitialValue(rbtnV3.Checked)
                rbtnV1V3.UpdateInitialValue(rbtnV1V3.Checked)
            End If

            Return retVal
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ' set indication if any of snmp buttons was changed
    Public ReadOnly Property IsSnmpModelDirty() As Boolean
        Get
            ' True if any radio differs from its recorded initial value. Moving from V1 to V3
            ' makes both rbtnV1 and rbtnV3 dirty while rbtnV1V3 stays clean.
            Return rbtnV1.IsDirty OrElse rbtnV3.IsDirty OrElse rbtnV1V3.IsDirty
        End Get
    End Property

    Private Delegate Sub AsynchResponseUIArrivedHandler(ByVal sender As Object, ByVal p_snmpResponse As ResponseEventArgs)

#End Region


    ''' <summary>
    ''' Does nothing unless a limited-states manager exists and reports eLimited for the
    ''' application. In that case it warns the user and disables the advanced and configuration
    ''' parts of the form.
    ''' </summary>
    Private Sub CheckApplicationState()
        Try
            ' Handle platform limited states
            If Link.LimitedStatesManager Is Nothing Then
                Return
            End If

            If Link.LimitedStatesManager.CheckLimitedState() <> CLimitedStatesManager.eApplicationStates.eLimited Then
                Return
            End If

            Dim sLimitedMessage As String = Link.LimitedStatesManager.GetLimitedStateMessage(CLimitedStatesManager.eActions.eOpenConfigSite, eSites.eLocal)

            ' The message is shown only when it is non-empty. The {Local} and {Remote}
            ' placeholders are first replaced with the local and remote site names.
            If sLimitedMessage <> "" AndAlso sLimitedMessage IsNot Nothing Then
                sLimitedMessage = sLimitedMessage.Replace("{Local}", Link.LocalSiteReflector.Name)
                sLimitedMessage = sLimitedMessage.Replace("{Remote}", Link.RemoteSiteReflector.Name)
                MessageBox.Show(sLimitedMessage, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            hssSiteTabItemControl.HandleInstallModeVisibility(tbbtnInstallationMode, mnuActionsInstallationMode)

            ' Each of these tab pages may have been removed from tabsSite, so only pages still
            ' present are disabled.
            If tabsSite.TabPages.Contains(tpAirInterface) = True Then
                Me.tpAirInterface.Enabled = False
            End If

            If tabsSite.TabPages.Contains(tpTxPowerAntenna) = True Then
                Me.tpTxPowerAntenna.Enabled = False
            End If

            If tabsSite.TabPages.Contains(tpHubSiteSync) = True Then
                Me.tpHubSiteSync.Enabled = False
            End If

            ' These groups and the backup and restore toolbar and menu items are disabled
            ' unconditionally while limited.
            Me.grpAdvancedOperations.Enabled = False
            Me.tbbtnRestore.Enabled = False
            Me.tbbtnBackup.Enabled = False
            Me.mnuFileRestore.Enabled = False
            Me.mnuFileBackup.Enabled = False
            Me.grpVLAN.Enabled = False
            Me.grpLinkPassword.Enabled = False
            Me.grpLinkLock.Enabled = False
            Me.grpMIR.Enabled = False
            Me.grpHotStandby.Enabled = False
            Me.grpEAI.Enabled = False
            Me.grpIDUDetectionMode.Enabled = False
            Me.grpLicenseKey.Enabled = False
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Launch the VLAN configuration manager
    ''' </summary>
    Private Sub btnVLANConfiguration_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnIduVLANConfiguration.Click
        If m_ODUReflectionObjRef Is Nothing Then
            Return
        End If
        ' Products with port connections get the multi-VLAN dialog, seeded with the current IDU
        ' VLAN mode and read-only flag. Others build a CVLANTaggingController from the two factory
        ' methods below, and the controller is disposed as soon as its constructor returns.
        If m_productID.PortConnectionsSupported Then
            Dim frmVlanConfig As New frmVlanMultiConfiguration(m_community, Link.BLCLAdapter.ReadOnlyMode, m_ODUReflectionObjRef.SiteConfig.IduVlanMode)
            frmVlanConfig.ShowDialog()
            frmVlanConfig.Dispose()
        Else
            Dim ctrlr As New CVLANTaggingController(New VLANTaggingViewFactory(AddressOf VLANTaggingViewerFactory), New VLANTaggingModelFactory(AddressOf VLANTaggingModelFactory))
            ctrlr.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Launch the VLAN configuration manager
    ''' </summary>
    Private Sub btnOduVLANConfiguration_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnOduVLANConfiguration.Click
        If m_ODUReflectionObjRef Is Nothing Then
            Return
        End If

        ' Shown modally and disposed once closed, with the read-only flag taken from the adapter
        ' so the dialog can block edits.
        Dim frmVlanConfig As New frmOduVlanConfiguration(m_community, Link.BLCLAdapter.ReadOnlyMode)

        frmVlanConfig.ShowDialog()
        frmVlanConfig.Dispose()


    End Sub



    ''' <summary>
    ''' Enables the ODU VLAN configuration button and hides the VLAN notification panel.
    ''' </summary>
    Private Sub EnableOduVlanButton()
        ' Acts only on the change from disabled to enabled, so the notification panel is hidden
        ' just when the button first becomes available.
        If btnOduVLANConfiguration.Enabled Then
            Return
        End If

        btnOduVLANConfiguration.Enabled = True
        pnlVlanNotification.Visible = False
    End Sub

    Private Function VLANTaggingModelFactory() As IVLANTaggingModel
        ' Model factory handed to the VLAN tagging controller. It passes this form and the current
        ' community.
        Return New CVLANTaggingModelWithFiltering(Me, m_community)
    End Function

    Private Function VLANTaggingViewerFactory() As IVLANTaggingViewer
        ' Viewer factory for the same controller. Its first argument is True only when a VLAN id
        ' above zero is currently set.
        Return New frmVLANConfiguration(m_vlanIdCurrent > 0, Link.BLCLAdapter.ReadOnlyMode)
    End Function

    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblSnmpCommunities.MouseClick, _
                                                                                              lblLinkPassword.MouseClick, _
                                                                                              Label14.MouseClick, _
                                                                                              Label15.MouseClick, _
                                                                                              lblEAICurrentState.MouseClick, _
                                                                                              lblEAI1CurrentStatus.MouseClick, _
                                                                                              lblEAI2CurrentStatus.MouseClick, _
                                                                                              lblEAIText.MouseClick, _
                                                                                              lblEAIPorts.MouseClick, _
                                                                                              lblEAIMode.MouseClick, _
                                                                                              lblEAIInput1.MouseClick, _
                                                                                              lblEAIInput2.MouseClick, _
                                                                                              lblPort3.MouseClick, _
                                                                                              lblOperatingPort3.MouseClick, _
                                                                                              lblPort1.MouseClick, _
                                                                                              lblPort2.MouseClick, _
                                                                                              lblOperatingPort1.MouseClick, _
                                                                                              lblOperatingPort2.MouseClick, _
                                                                                              txtFactorySettings.MouseClick, _
                                                                                              lblRthPL4.MouseClick, _
                                                                                              lblRthPL2.MouseClick, _
                                                                                              lblRthPL3.MouseClick, _
                                                                                              lblRthPL1.MouseClick, _
                                                                                              lblEAI3CurrentStatus.MouseClick, _
                                                                                              lblEAI4CurrentStatus.MouseClick, _
                                                                                              lblEAIInput3.MouseClick, _
                                                                                              lblEAIInput4.MouseClick, _
                                                                                              lblMIRTitle.MouseClick, _
                                                                                              pbxLinkLockIcon.MouseClick, _
                                                                                              lblSysName.MouseClick, _
                                                                                              lblSysDescription.MouseClick, _
                                                                                              lblSysObjectID.MouseClick, _
                                                                                              lblSysContact.MouseClick, _
                                                                                              lblSysUpTime.MouseClick, _
                                                                                              lblSysLocation.MouseClick, _
                                                                                              lblSubnetMask.MouseClick, _
                                                                                              lblIPAddress.MouseClick, _
                                                                                              lblDefaultGateway.MouseClick, _
                                                                                              lblVLANPriority.MouseClick, _
                                                                                              lblVLANId.MouseClick, _
                                                                                              lblDT.MouseClick, _
                                                                                              lblOffset.MouseClick, _
                                                                                              lblNTPAddress.MouseClick


        ' Clicking any of these labels or display boxes moves keyboard focus onto the clicked
        ' control itself.
        CType(sender, Control).Focus()

    End Sub


    Private ReadOnly Property UserType As GlobalConsts.eUserType
        Get
            ' Read from the shared settings object on each access, not cached.
            Return m_settings.UserType
        End Get
    End Property


    Private Sub portConnectionsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPortConnections.Click
        ' Opened modally for the current community and disposed after the user closes it.
        Dim frmPortConn As New frmPortConnection(m_community)
        frmPortConn.ShowDialog()
        frmPortConn.Dispose()
    End Sub


    ''' <summary>
    ''' Disables the VLAN configuration and shows the result to the user.
    ''' </summary>
    Private Sub btnDisableVlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisableVlan.Click
        If m_ODUReflectionObjRef Is Nothing Then
            Return
        End If

        Dim msg As String = String.Empty
        ' Marks the VLAN-disable command on the reflection object, and setObjData then sends it.
        ' The user sees a success or failure message either way.
        CType(m_ODUReflectionObjRef, CODUSiteReflection2000).SetVlanDisableCommand()

        If m_ODUReflectionObjRef.setObjData() Then
            ' if deactivation success need also to set the IDU VLAN mode to disabled
            msg = "VLAN Configurations was disabled successfully."
            ' On success the locally held IDU VLAN mode is also set to Undefined, keeping it
            ' consistent with the disabled configuration.
            CType(m_ODUReflectionObjRef, CODUSiteReflection2000).UpdateIduVlanMode(WmuxBusinessLogic.eIduVlanMode.Undefined)
        Else
            msg = "VLAN Configurations could not be disabled."
        End If

        MessageBox.Show(msg, Me.Text)
    End Sub

    Private Sub syncLossThreshold_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles syncLossThreshold.Click

        ' Modal dialog for the current community, disposed when closed.
        Dim frmSyncLossThreshold As New frmSyncLossThreshold(m_community)
        frmSyncLossThreshold.ShowDialog()
        frmSyncLossThreshold.Dispose()
    End Sub

    Private Sub resetOduCrcErrorsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resetOduCrcErrorsBtn.Click
        ' Adds the current CRC error counts into the zero-base values, then redraws the LAN ports.
        ' For example, a zero base of 5 with 12 counted errors becomes 17. Unlike the other
        ' handlers, this one has no check for an absent reflection object.
        m_ODUReflectionObjRef.CrcData.OduCableErrorsZeroBase += m_ODUReflectionObjRef.CrcData.OduCableCrcErrors
        m_ODUReflectionObjRef.CrcData.IduCableErrorsZeroBase += m_ODUReflectionObjRef.CrcData.IduCableCrcErrors
        UpdateLanPorts()
    End Sub
End Class
