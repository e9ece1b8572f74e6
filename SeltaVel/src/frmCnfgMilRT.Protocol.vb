' A partial class of a configuration form that covers the telnet protocol setting, opening VLAN
' tagging, a progress-bar timer tick and giving focus to clicked labels. InitProtocolData loads
' the telnet state from the device reflection object and records it as the checkbox's initial
' value. SetTelnetOn later writes it back only when that value changed. The VLAN button builds a
' controller from two factory methods on this form, which pick the model and view from product
' capabilities and current form state.
Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form
#Region "Private data members"
    'dev-id

#End Region

#Region "Private properties"
    Private ReadOnly Property UserType() As WmuxCommonCS.GlobalConsts.eUserType
        Get
            Return m_settings.UserType
        End Get
    End Property
#End Region

    Private Sub m_retrieveDataTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' When the bar reaches its maximum, the tick stops it instead of incrementing; with
            ' Maximum 100, a value of 100 stops it and 99 becomes 100.
            If pbRetrievingData.Value >= pbRetrievingData.Maximum Then
                StopRetrieveDataProgressBar()
            Else
                pbRetrievingData.Value += 1
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so a failing tick never escapes into the timer's
            ' event loop.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Protected Events"
    Private Sub btnVLANConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVLANConfiguration.Click
        If (Not m_ODUReflectionObjRef Is Nothing) Then
            ' The controller gets the view and model factories as delegates, and is disposed as
            ' soon as construction returns.
            Dim vlanController = New WmuxMVCControllers.CVLANTaggingController(AddressOf VLANTaggingViewerFactory, AddressOf VLANTaggingModelFactory)
            vlanController.Dispose()
        End If
    End Sub

#End Region

    Private Delegate Sub AsynchResponseUIArrivedHandler(ByVal sender As Object, ByVal p_snmpResponse As WmuxCommonCS.ResponseEventArgs)

#Region "Create controllers"
    Private Function VLANTaggingModelFactory() As WmuxMVCInterfaces.IVLANTaggingModel
        ' Ring-capable products get the filtering model; all others get the plain model, both
        ' bound to this form and its community.
        If m_productID.RingSupported Then
            Return New WmuxBusinessLogic.CVLANTaggingModelWithFiltering(Me, m_community)
        End If
        Return New WmuxBusinessLogic.CVLANTaggingModel(Me, m_community)
    End Function


    Private Function VLANTaggingViewerFactory() As WmuxMVCInterfaces.IVLANTaggingViewer
        ' The first argument is true only for a positive current VLAN id; zero gives false.
        Dim view = New BraveRo.frmVLANConfiguration(m_vlanIdCurrent > 0, WmuxBusinessLogic.Link.BLCLAdapter.ReadOnlyMode)
        Return view
    End Function

#End Region


#Region "Protocol"
    Public Sub InitProtocolData()

        Try
            ' Without telnet support, the box is disabled and shown checked regardless of the
            ' device.
            If m_productID.TelnetSupported Then
                chkTelnetProtocol.Enabled = True
                chkTelnetProtocol.Checked = CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).TelnetOn
            Else
                chkTelnetProtocol.Enabled = False
                chkTelnetProtocol.Checked = True
            End If

            ' Sets the baseline that IsDirty compares against, so freshly loaded data does not
            ' count as a user change.
            chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetTelnetOn() As Boolean
        Dim fCanSet As Boolean
        Try
            ' An unchanged checkbox counts as success with no device write.
            If chkTelnetProtocol.IsDirty Then
                CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CDeviceReflection).TelnetOn = chkTelnetProtocol.Checked
                fCanSet = CType(m_ODUReflectionObjRef, WmuxBusinessLogic.CReflectionObj).setObjData()
                ' The baseline moves only after a successful write; on failure it keeps the old
                ' value.
                If fCanSet Then
                    chkTelnetProtocol.UpdateInitialValue(chkTelnetProtocol.Checked)
                End If
            Else
                fCanSet = True
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Any exception during the write reports failure to the caller.
            fCanSet = False
        End Try

        Return fCanSet
    End Function

#End Region

#Region "On mouse click get focus"
    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles lblDT.MouseClick, lblSnmpCommunities.MouseClick, lblLinkPassValue.MouseClick, lblAgingTime.MouseClick, _
                    txtFactorySettings.MouseClick, lblEAI1CurrentStatus.MouseClick, lblVLANId.MouseClick, lblVLANPriority.MouseClick, _
                    lblIPAddress.MouseClick, lblSubnetMask.MouseClick, lblDefaultGateway.MouseClick, lblSSID.MouseClick, lblTxPower.MouseClick, _
                    lblCurTxPower.MouseClick, lblCurTxPowerVal.MouseClick, lblAvailableChannels.MouseClick, lblSysName.MouseClick, _
                    lblSysDescription.MouseClick, lblSysObjectID.MouseClick, lblSysContact.MouseClick, lblSysUpTime.MouseClick, _
                    lblSysLocation.MouseClick, lblChannel.MouseClick, lblCBWName.MouseClick, lblOpMode.MouseClick, pbxLinkLockIcon.MouseClick

        ' The cast holds because only controls listed in Handles route here.
        CType(sender, System.Windows.Forms.Control).Focus()
    End Sub
#End Region
End Class
