' Handles the TDM jitter buffer and services steps of the link wizard, plus the checks for mixed
' product support and for the install frequency. Jitter buffer sizes come from the local and
' remote site reflectors and are shown in the up/down controls divided by ten. They are written
' back, times ten, either as an evaluation value or as the final size, and each reflector then
' sends its data. Selecting the service tab checks whether the jitter buffer controls are dirty
' and, from that, narrows or restores the ARA service list. Most methods log exceptions through
' ErrorLogger rather than passing them on.
#Region " Imports "

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxMVCInterfaces

#End Region

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form


#Region " TDM "

#Region " Jitter Buffer "
    ''' <summary>
    ''' Load TDM Jitter Buffer values
    ''' </summary>
    ''' 
    Private Sub loadTDMJitterBufferValues()
        ' Loads the controls only when both reflectors have a jitter buffer object. Otherwise
        ' nothing is filled, no error is shown and the controls keep their previous state.
        Try

            Dim backgroundLocalObj As CTDMJBObj = Nothing
            Dim remoteBackgroundObj As CTDMJBObj = Nothing


            ' Shared by the local and remote range checks below. Each error provider message
            ' therefore shows whatever description the most recent IsInRange call left in it.
            Dim l_ErrorDesription As String = String.Empty


            If ((Not Link.LocalSiteReflector.TDMJBObj Is Nothing) AndAlso (Not Link.RemoteSiteReflector.TDMJBObj Is Nothing)) Then

                backgroundLocalObj = Link.LocalSiteReflector.TDMJBObj
                remoteBackgroundObj = Link.RemoteSiteReflector.TDMJBObj

                'Fill  groupBoxes header
                If (Not Link.LocalSiteReflector.Name Is Nothing) Then
                    GlobalMethods.SetText(grpJBLocalSite, Link.LocalSiteReflector.Name)
                End If
                If (Not Link.RemoteSiteReflector.Name Is Nothing) Then
                    GlobalMethods.SetText(grpJBRemoteSite, Link.RemoteSiteReflector.Name)
                End If

                ' Link creation local side ! 
                nudJBSizeLocal.Minimum = Convert.ToDecimal(backgroundLocalObj.TdmJitterBufferMinSize / 10)
                nudJBSizeLocal.Maximum = Convert.ToDecimal(backgroundLocalObj.TdmJitterBufferMaxSize / 10)
                nudJBSizeRemote.Minimum = Convert.ToDecimal(remoteBackgroundObj.TdmJitterBufferMinSize / 10)
                nudJBSizeRemote.Maximum = Convert.ToDecimal(remoteBackgroundObj.TdmJitterBufferMaxSize / 10)


                ' The range check uses the raw stored size and the raw bounds, not the divided
                ' values.
                If GlobalMethods.IsInRange(backgroundLocalObj.TdmJitterBufferSize.ToString(), l_ErrorDesription, backgroundLocalObj.TdmJitterBufferMinSize, backgroundLocalObj.TdmJitterBufferMaxSize) Then
                    ' The recorded initial value lets IsDirty be judged later, in
                    ' CheckServiceModificationPermit.
                    nudJBSizeLocal.Value = Convert.ToDecimal(backgroundLocalObj.TdmJitterBufferSize / 10)
                    nudJBSizeLocal.UpdateInitialValue(CType(nudJBSizeLocal.Value, Decimal))
                Else
                    epWizard.SetError(nudJBSizeLocal, l_ErrorDesription)
                    ' An out-of-range size is written to Text rather than Value, so the stored
                    ' number is still shown next to the error. The initial value is recorded as 0.
                    nudJBSizeLocal.Text = Convert.ToDecimal(backgroundLocalObj.TdmJitterBufferSize / 10).ToString()
                    nudJBSizeLocal.UpdateInitialValue(0)
                End If

                If GlobalMethods.IsInRange(remoteBackgroundObj.TdmJitterBufferSize.ToString(), l_ErrorDesription, remoteBackgroundObj.TdmJitterBufferMinSize, remoteBackgroundObj.TdmJitterBufferMaxSize) Then
                    nudJBSizeRemote.Value = Convert.ToDecimal(remoteBackgroundObj.TdmJitterBufferSize / 10)
                    nudJBSizeRemote.UpdateInitialValue(CType(nudJBSizeRemote.Value, Decimal))
                Else
                    epWizard.SetError(nudJBSizeRemote, l_ErrorDesription)
                    nudJBSizeRemote.Text = Convert.ToDecimal(remoteBackgroundObj.TdmJitterBufferSize / 10).ToString()
                    nudJBSizeRemote.UpdateInitialValue(0)
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sending TDM JB Size EVAL get method
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Private Function setTDMJitterBufferEval() As Boolean
        Try

            ' If the far community type is neither LocalSite nor RemoteSite, no branch runs and
            ' False is returned.
            Dim l_isSent As Boolean = False
            Dim l_eFarCommunityType As WmuxCommonCS.GlobalConsts.eCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.RemoteSite


            ' The far side is the community opposite the master. The branch chosen below writes
            ' and sends that side first.
            l_eFarCommunityType = Link.LocalSiteReflector.getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)

            If l_eFarCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.LocalSite Then

                ' The display value is multiplied by ten to return to the stored unit, so a
                ' control showing 25.5 writes 255.
                Link.LocalSiteReflector.TdmJitterBufferSizeEval = nudJBSizeLocal.Value * 10
                Link.RemoteSiteReflector.TdmJitterBufferSizeEval = nudJBSizeRemote.Value * 10

                l_isSent = Link.LocalSiteReflector.setObjData()
                ' VB's And evaluates both operands, so the second setObjData call runs even when
                ' the first returned False. The result is True only if both sends succeed.
                l_isSent = l_isSent And Link.RemoteSiteReflector.setObjData()

            ElseIf l_eFarCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.RemoteSite Then

                Link.RemoteSiteReflector.TdmJitterBufferSizeEval = nudJBSizeRemote.Value * 10
                Link.LocalSiteReflector.TdmJitterBufferSizeEval = nudJBSizeLocal.Value * 10

                l_isSent = Link.RemoteSiteReflector.setObjData()
                l_isSent = l_isSent And Link.LocalSiteReflector.setObjData()

            End If

            Return l_isSent

        Catch ex As Exception
            ' No Return is made in this handler, so after logging the function falls out with the
            ' Boolean default, False.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sending TDM JB value / update business objects
    ''' </summary>
    ''' <returns>Send result</returns>
    ''' <remarks></remarks>
    ''' 
    Private Function setTDMJitterBuffer() As Boolean
        ' Same flow as setTDMJitterBufferEval, but it writes TdmJitterBufferSize instead of the
        ' evaluation property.
        Try

            Dim l_isSent As Boolean = False

            Dim l_eFarCommunityType As WmuxCommonCS.GlobalConsts.eCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.RemoteSite

            l_eFarCommunityType = Link.LocalSiteReflector.getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)


            If l_eFarCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.LocalSite Then

                Link.LocalSiteReflector.TdmJitterBufferSize = nudJBSizeLocal.Value * 10
                Link.RemoteSiteReflector.TdmJitterBufferSize = nudJBSizeRemote.Value * 10

                l_isSent = Link.LocalSiteReflector.setObjData()
                l_isSent = l_isSent And Link.RemoteSiteReflector.setObjData()

            ElseIf l_eFarCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.RemoteSite Then

                Link.RemoteSiteReflector.TdmJitterBufferSize = nudJBSizeRemote.Value * 10
                Link.LocalSiteReflector.TdmJitterBufferSize = nudJBSizeLocal.Value * 10

                l_isSent = Link.RemoteSiteReflector.setObjData()
                l_isSent = l_isSent And Link.LocalSiteReflector.setObjData()

            End If

            Return l_isSent

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Enable configuration. Recursive procedure.
    ''' </summary>
    ''' <param name="p_enable">Enable/Disable flag</param>
    ''' <param name="p_controlCol">Control collection</param>
    ''' <remarks></remarks>
    Private Sub enableConfiguration(ByVal p_enable As Boolean, ByRef p_controlCol As System.Windows.Forms.Control.ControlCollection)
        ' Reaches only two levels. A control that has children is left as it is while each of its
        ' direct children is toggled, and grandchildren are not touched. Labels are skipped at
        ' both levels.
        Try
            If p_controlCol.Count > 0 Then
                For Each l_Control As Control In p_controlCol
                    If l_Control.Controls.Count > 0 Then
                        For Each l_OqjectControl As Control In l_Control.Controls
                            If Not TypeOf l_OqjectControl Is Label Then
                                l_OqjectControl.Enabled = p_enable
                            End If
                        Next
                    Else
                        If Not TypeOf l_Control Is Label Then
                            l_Control.Enabled = p_enable
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tells whether the services tab was modified somehow or it contains the default values
    ''' </summary>
    ''' <returns><c>True</c> if changed from defaults, <c>False</c> is still containing default values</returns>
    ''' <remarks>Verification criterias may be more expanded on request</remarks>
    ''' 
    Private Function CheckServiceModificationPermit() As Boolean
        ' Returns False when the jitter buffer is supported and either side's control is dirty,
        ' and True otherwise. An exception also yields False, which the tab handler treats as the
        ' limiting case.
        Try
            If TDMJBSupported AndAlso (nudJBSizeLocal.IsDirty OrElse nudJBSizeRemote.IsDirty) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prevent further modification to services page
    ''' </summary>
    ''' <remarks>It also disables ARA service switching</remarks>
    ''' 
    Private Sub LimitServiceModification()
        Try
            ' The master site's active service sets the lowest priority index that stays
            ' selectable.
            Dim l_CurrentMasterPriority As CARAServiceWrapper = Link.MasterSiteReflector.ActiveService
            Dim l_CurrentSelectedService As CARAServiceWrapper = DirectCast(cbxARAServices.SelectedItem, CARAServiceWrapper)
            Dim l_FilteredAvailableServices As SortedList = Nothing

            ' An index of 0 or 1 leaves nothing to filter. The method returns before the handler
            ' is detached, so the handler stays attached.
            If (l_CurrentMasterPriority.ServiceIndex <= 1) Then
                'No more restriction needed to be applied
                Return
            End If

            ' Detached so that rebinding the data source and restoring the selection do not run
            ' the selection-changed logic. It is reattached after the selection is set.
            RemoveHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged

            'Prepare collection for filtered values
            If m_availableServices IsNot Nothing Then
                l_FilteredAvailableServices = New SortedList
                For Each l_service As CARAServiceWrapper In m_availableServices
                    ' Keeps services at or above the master's index, and always keeps index 0. For
                    ' example, with a master index of 3 and services 0 to 4, the list keeps 0, 3
                    ' and 4.
                    If l_service.ServiceIndex < l_CurrentMasterPriority.ServiceIndex AndAlso l_service.ServiceIndex <> 0 Then Continue For
                    ' ServiceIndex is the SortedList key, so it must be unique. SortedList.Add
                    ' throws on a repeated key, which ends up in the Catch block.
                    l_FilteredAvailableServices.Add(l_service.ServiceIndex, l_service)
                Next
            End If

            If l_FilteredAvailableServices IsNot Nothing Then
                'Change ARA services data source
                cbxARAServices.DisplayMember = ARA_SERVICES_DISPLAY_MEMBER
                cbxARAServices.ValueMember = ARA_SERVICES_VALUE_MEMBER
                cbxARAServices.DataSource = l_FilteredAvailableServices.Values
            End If


            ' Restores the selection that was current before the data source was replaced.
            cbxARAServices.SelectedItem = l_CurrentSelectedService

            AddHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged

            If pnlServiceIcon.Controls.Count > 0 Then
                Dim l_Icon As CLabelNotify = DirectCast(pnlServiceIcon.Controls(0), CLabelNotify)
                ' The Contains check stops the notice from being appended more than once when the
                ' tab is entered repeatedly. The first panel control is assumed to be a
                ' CLabelNotify.
                If Not l_Icon.TooltipText.Contains(GlobalConsts.ServicesPreventConfig) Then
                    l_Icon.TooltipText &= Environment.NewLine & GlobalConsts.ServicesPreventConfig
                End If
            Else
                ' When the panel is empty, a cancel icon is created that carries only the
                ' prevention notice.
                Dim l_Icon As New CLabelNotify(True)
                l_Icon.NotificatinIcon = GlobalConsts.eNotifyIcon.Cancel
                l_Icon.TooltipText = GlobalConsts.ServicesPreventConfig
                l_Icon.Dock = DockStyle.Fill
                pnlServiceIcon.Controls.Add(l_Icon)
            End If



        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-allow all possible modification of services and their settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReleaseServiceModification()
        Try
            Dim l_CurrentlySelectedService As CARAServiceWrapper = DirectCast(cbxARAServices.SelectedItem, CARAServiceWrapper)

            RemoveHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged
            ' BeginUpdate and EndUpdate suppress repainting while the full list is rebound, and
            ' the handler is detached for the same reason as in LimitServiceModification.
            cbxARAServices.BeginUpdate()
            'Change ARA services data source
            If m_availableServices IsNot Nothing Then
                cbxARAServices.DisplayMember = ARA_SERVICES_DISPLAY_MEMBER
                cbxARAServices.ValueMember = ARA_SERVICES_VALUE_MEMBER
                ' Rebinds the unfiltered services, undoing the filter applied by
                ' LimitServiceModification.
                cbxARAServices.DataSource = m_availableServices
            End If

            cbxARAServices.SelectedItem = l_CurrentlySelectedService
            cbxARAServices.EndUpdate()
            AddHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged

            If pnlServiceIcon.Controls.Count > 0 Then
                Dim l_Icon As CLabelNotify = DirectCast(pnlServiceIcon.Controls(0), CLabelNotify)
                ' An icon whose tooltip is only the notice was created by
                ' LimitServiceModification, so it is disposed and removed. A tooltip that also
                ' holds other text keeps the icon and loses only the notice.
                If l_Icon.TooltipText.Equals(GlobalConsts.ServicesPreventConfig) Then
                    l_Icon.Dispose()
                    pnlServiceIcon.Controls.Clear()
                ElseIf l_Icon.TooltipText.Contains(GlobalConsts.ServicesPreventConfig) Then
                    l_Icon.TooltipText = l_Icon.TooltipText.Replace(GlobalConsts.ServicesPreventConfig, "")
                End If
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Jitter Buffer center button click - get default jb max size
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' 
    Private Sub btnJBDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJBDefaultLocal.Click, btnJBDefaultRemote.Click
        Try
            ' One handler serves both default buttons. The sender's identity picks the side, and a
            ' side without a jitter buffer object is ignored.
            Dim l_btn As Button = DirectCast(sender, Button)

            If l_btn Is btnJBDefaultLocal AndAlso Not Link.LocalSiteReflector.TDMJBObj Is Nothing Then
                ' The default size is also stored at ten times the displayed unit. Setting Value
                ' here raises nudJBSize_ValueChanged like a user edit would.
                nudJBSizeLocal.Value = Convert.ToDecimal(Link.LocalSiteReflector.TDMJBObj.TdmJitterBufferDefaultSize / 10)
            ElseIf l_btn Is btnJBDefaultRemote AndAlso Not Link.RemoteSiteReflector.TDMJBObj Is Nothing Then
                nudJBSizeRemote.Value = Convert.ToDecimal(Link.RemoteSiteReflector.TDMJBObj.TdmJitterBufferDefaultSize / 10)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Jitter buffer numeric up/down value changed - permit\prevent Wizard Apply action.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' 
    Private Sub nudJBSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudJBSizeLocal.ValueChanged, nudJBSizeRemote.ValueChanged
        Try
            Dim ledJBSize As CNumericUpDown = DirectCast(sender, CNumericUpDown)

            ' While an evaluation is needed, the evaluate button is enabled and the first two
            ' wizard buttons are disabled. Once no evaluation is needed, the reverse holds.
            btnARATDMEvaluate.Enabled = checkTDMEvaluationNeed()
            enableWizardButtons(Not btnARATDMEvaluate.Enabled, Not btnARATDMEvaluate.Enabled, True)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


#Region "Ethernet"

    Private Sub tabCtrlService_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabCtrlService.SelectedIndexChanged
        ' Only the service tab triggers the check, so switching to any other tab leaves the ARA
        ' list and the icon as they are.
        If tabCtrlService.SelectedTab Is tpService Then
            'Check if services modification prevention should be invoked or released
            If CheckServiceModificationPermit() Then
                'Allow all services modification
                ReleaseServiceModification()
            Else
                'Disable ARA services selection "change control"
                LimitServiceModification()
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Mix Compatibility"

    Friend ReadOnly Property TdmTypeSupportedWithMC() As Boolean
        Get
            'in order to support TDM type upgrade, one of the following products versions should be supported.
            If (Link.LocalProductId Is Nothing OrElse Link.RemoteProductId Is Nothing) Then Return False
            ' Needs both products to report TDM type support and both IDU objects to be E1T1.
            ' AndAlso checks each IDUObj for Nothing before its Type is read.
            Return Link.LocalProductId.TdmTypeSupported AndAlso Link.RemoteProductId.TdmTypeSupported AndAlso _
                            Link.LocalSiteReflector.IDUObj IsNot Nothing AndAlso _
                            Link.LocalSiteReflector.IDUObj.Type = BLConsts.eIDUType.E1T1 AndAlso _
                            Link.RemoteSiteReflector.IDUObj IsNot Nothing AndAlso _
                            Link.RemoteSiteReflector.IDUObj.Type = BLConsts.eIDUType.E1T1
        End Get
    End Property

    Friend ReadOnly Property TdmTypeSupported() As Boolean
        Get
            ' Unlike TdmTypeSupportedWithMC, this reads both product IDs without a Nothing check,
            ' so both must already be set.
            Return Link.LocalProductId.TdmTypeSupported AndAlso Link.RemoteProductId.TdmTypeSupported
        End Get
    End Property

    ''' <summary>
    ''' Removes the three older service pages. RemoveNewServicesPages is the counterpart that
    ''' removes the two newer pages.
    ''' </summary>
    Friend Sub RemoveOldServicesPages()
        Try
            RemoveObsoletePage(wpARAServices)
            RemoveObsoletePage(wpTDMBackup)
            RemoveObsoletePage(wpTDMParameters)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Sub RemoveNewServicesPages()
        Try
            RemoveObsoletePage(wpMCServices)
            RemoveObsoletePage(wpMCTdmParameters)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetTDMType() As Boolean
        Try
            Dim l_result As Boolean = False
            ' The local side is tested first. The remote branch is considered only when the local
            ' side does not both support TDM type and have an E1T1 IDU.
            If Link.LocalProductId.TdmTypeSupported AndAlso Link.LocalSiteReflector.IDUObj.Type = BLConsts.eIDUType.E1T1 Then
                ' Only one side is ever changed, and it takes the other side's current trunks
                ' type.
                If Not (Link.LocalSiteReflector.IDUObj.TrunksType = Link.RemoteSiteReflector.IDUObj.TrunksType) Then
                    'trunks type mismatch... change the object's trunks type according to the remote status.
                    Link.LocalSiteReflector.TDMType = Link.RemoteSiteReflector.IDUObj.TrunksType
                    l_result = Link.LocalSiteReflector.setObjData
                End If
            ElseIf Link.RemoteProductId.TdmTypeSupported AndAlso Link.RemoteSiteReflector.IDUObj.Type = BLConsts.eIDUType.E1T1 Then
                If Not (Link.LocalSiteReflector.IDUObj.TrunksType = Link.RemoteSiteReflector.IDUObj.TrunksType) Then
                    'Trunks type mismatch... change the object's trunks type (remote) according to the local status.
                    Link.RemoteSiteReflector.TDMType = Link.LocalSiteReflector.IDUObj.TrunksType
                    l_result = Link.RemoteSiteReflector.setObjData
                End If
            End If
            ' Returns True only when a mismatch existed and the send succeeded. When the trunks
            ' types already match, it returns False even though nothing failed.
            Return l_result
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region


    'ROI Central frequency feature support
    Private ReadOnly Property CentralFrequencySupported() As Boolean
        Get
            Try
                ' Both ends must support the feature. Any exception, for example a product ID that
                ' is not set, yields False.
                If Link.LocalProductId.CentralFrequencySupported AndAlso Link.RemoteProductId.CentralFrequencySupported Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

    'Get CBW index according to 'cmbCBWValues' value.
    Private Function GetCBWIndex(ByVal p_CBWvalue As String) As Integer
        ' The CBW text is used directly as the number passed to the frequency manager. A
        ' non-numeric string, or a conversion failure that is caught and logged, yields 0.
        Dim l_CBWindex As Integer = 0
        Try
            If GlobalMethods.IsNumeric(p_CBWvalue) Then
                l_CBWindex = Convert.ToInt32(p_CBWvalue)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return l_CBWindex
    End Function

    Private Function IsInstallFreqAndCBWCompatible(ByVal p_CBWvalue As String, ByVal p_channelsValue As String) As Boolean
        Dim l_res As Boolean = False
        Try
            ' An empty CBW or channel string gives False without asking the frequency manager. A
            ' Nothing argument throws on Equals and is logged, which also gives False.
            If Not p_CBWvalue.Equals(String.Empty) AndAlso Not p_channelsValue.Equals(String.Empty) Then
                l_res = (Link.FrequencyManager.IsChannelEnabled(p_channelsValue, GetCBWIndex(p_CBWvalue), Community))
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return l_res
    End Function

    Private Sub HandleSpecificInstallFreqReselection()
        Dim l_count As Integer = 0, l_itemComparer As Integer
        Dim l_goesUpwards As Boolean
        Dim l_reselection As Boolean = False
        Dim l_minimumValue As String
        Dim l_maximumValue As String
        Dim l_lastInstallChannel As String
        Try
            If CentralFrequencySupported Then
                ' Each call moves the control at most one step. The counter limits a search to 100
                ' calls and is reset when an enabled channel is found or the value has not moved.
                If m_frequencySearchCounter < 100 Then
                    m_frequencySearchCounter += 1

                    ' With no enabled channels for this CBW, the method returns without moving the
                    ' control.
                    l_count = Link.FrequencyManager.Get_NumOfEnabledChannels(Community, GetCBWIndex(cmbCBWValues.Text))

                    If l_count > 0 Then
                        ' The bounds are kept as text because they are compared below with the
                        ' current value's text.
                        l_minimumValue = nudInstallFreq.Minimum.ToString
                        l_maximumValue = nudInstallFreq.Maximum.ToString

                        ' A Static local is set from the control only the first time this line
                        ' runs and then keeps its value between calls. On that first call it
                        ' equals the current value, so the counter resets and the direction is
                        ' upward.
                        Static l_previousInstallChannel As String = nudInstallFreq.Value.ToString

                        l_lastInstallChannel = nudInstallFreq.Value.ToString

                        ' When the previous value's text sorts after the current one, the search
                        ' continues downward. An equal value means no movement yet, so the counter
                        ' resets and the search, if needed, starts upward.
                        l_itemComparer = String.Compare(l_previousInstallChannel, l_lastInstallChannel)
                        l_previousInstallChannel = l_lastInstallChannel
                        If l_itemComparer > 0 Then
                            l_goesUpwards = False
                        ElseIf l_itemComparer = 0 Then
                            'values are the same
                            'reset counter
                            m_frequencySearchCounter = 0
                            l_goesUpwards = True
                        Else
                            l_goesUpwards = True
                        End If


                        ' Only a disabled channel causes a step. An enabled one ends the search.
                        l_reselection = Link.FrequencyManager.IsChannelEnabled(l_lastInstallChannel, GetCBWIndex(cmbCBWValues.Text), Community)
                        If Not l_reselection Then
                            ' At the minimum the only way is up, and at the maximum the only way
                            ' is down. Between them the step follows the direction inferred above,
                            ' for example moving from "5" to "6" keeps stepping up.
                            If l_lastInstallChannel.Equals(l_minimumValue) Then
                                nudInstallFreq.UpButton()
                            ElseIf l_lastInstallChannel.Equals(l_maximumValue) Then
                                nudInstallFreq.DownButton()
                            Else
                                If l_goesUpwards Then
                                    nudInstallFreq.UpButton()
                                ElseIf Not l_goesUpwards Then
                                    nudInstallFreq.DownButton()
                                End If
                            End If
                        Else
                            m_frequencySearchCounter = 0
                        End If
                    Else
                        Return
                    End If
                Else
                    Return
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub SetIncompatibleInstallFreqAndCBW(ByVal p_CBWValue As String, ByVal p_freqValue As String)
        Dim l_userMsg As String = String.Empty
        Dim l_freq As String
        Dim l_cbw As String
        Try
            ' Values above 1000 are scaled down by 1000 for display. A frequency of "5745" becomes
            ' "5.745", and a CBW of "20000" becomes "20". Double.Parse uses the current culture,
            ' and a parse failure is logged, leaving the message field unchanged.
            If Double.Parse(p_freqValue) > 1000 Then
                l_freq = String.Format("{0:0.000}", Double.Parse(p_freqValue) / 1000)
            Else
                l_freq = p_freqValue
            End If

            If Double.Parse(p_CBWValue) > 1000 Then
                l_cbw = (Convert.ToInt32(p_CBWValue) / 1000).ToString
            Else
                l_cbw = p_CBWValue
            End If

            l_userMsg = String.Format(GlobalResource.LinkWzdMsg_InstallFreqNotAvailable, l_freq, l_cbw)
            ' The message is only stored here, for later display by other wizard code.
            m_incompatibleIstallCBWmessage = l_userMsg
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

End Class
