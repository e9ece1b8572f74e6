' Attaches and detaches the link wizard form's event handlers. These cover its channel and DFS
' channel pickers, text boxes, numeric and radio controls, the expander panel, and events raised
' by the link's frequency manager and master site reflector. AddEvents subscribes each handler
' with AddHandler, and RemoveEvents unsubscribes the same handler and event pairs, so the two
' methods work as a matched pair. Both read the shared Link object, and the link-level
' subscriptions happen only when those objects exist at the time of the call. Errors in either
' method are logged rather than raised, which leaves any later steps in that method undone.
Imports WizardControl
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.CDeviceReflection
Imports WmuxMVCInterfaces
Imports WmuxSnmpMng
Imports XPanderControl


Partial Public Class LinkWiz
    Inherits Form

#Region "Initialization"

    ''' <summary>
    ''' Subscribes every wizard handler. AddHandler does not guard against duplicates, so calling
    ''' this twice without RemoveEvents in between makes each handler run twice per event.
    ''' </summary>
    Private Sub AddEvents()
        Try
            ' Changes to link name and local location checks if the finish button should be active or not
            AddHandler cbxChannel.NotFounded, AddressOf cbxChannel_NotFounded
            AddHandler cbxChannel.SelectedIndexChanged, AddressOf cbxChannel_SelectedIndexChanged
            ' Both list selection and free text edits of the channel box are handled. The shared
            ' myTextChanged handler also serves the DFS picker and the location, SSID and link
            ' name boxes below, so any of them re-runs the same check.
            AddHandler cbxChannel.TextChanged, AddressOf myTextChanged
            ' The DFS channel picker mirrors the regular picker's three subscriptions, with its
            ' own selection and not-found handlers but the same text handler.
            AddHandler cbxDFSChannels.SelectedIndexChanged, AddressOf cbxDFSChannels_SelectedIndexChanged
            AddHandler cbxDFSChannels.NotFounded, AddressOf cbxDFSChannels_NotFounded
            AddHandler cbxDFSChannels.TextChanged, AddressOf myTextChanged
            AddHandler txtLocalLocation.TextChanged, AddressOf myTextChanged
            AddHandler txtRemoteLocation.TextChanged, AddressOf myTextChanged
            AddHandler txtSSID.TextChanged, AddressOf myTextChanged
            AddHandler txtLinkName.TextChanged, AddressOf myTextChanged

            ' Validating fires when focus leaves the control and can cancel that focus change
            ' through its CancelEventArgs, while ValueChanged fires on each value change.
            AddHandler udSpecific.Validating, AddressOf udSpecific_Validating
            AddHandler udSpecific.ValueChanged, AddressOf udSpecific_ValueChanged
            AddHandler rbtLineCode1.CheckedChanged, AddressOf rbtLineCode1_CheckedChanged
            AddHandler rbtLineCode3.CheckedChanged, AddressOf rbtLineCode3_CheckedChanged

            AddHandler udDFSSpecific.Validating, AddressOf udDFSSpecific_Validating
            AddHandler udDFSSpecific.ValueChanged, AddressOf udDFSSpecific_ValueChanged
            ' The DFS value box also reports EnabledChanged, so its handler runs whenever the box
            ' is enabled or disabled, not only when its value changes.
            AddHandler udDFSSpecific.EnabledChanged, AddressOf udDFSSpecific_EnabledChanged
            ' The frequency manager is optional. When Link has none, no radar subscriptions are
            ' made here.
            If (Link.FrequencyManager IsNot Nothing) Then
                AddHandler Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                ' MismatchDetected is routed to the same handler as RadarDetectionOff, so a
                ' mismatch is handled exactly like radar detection being switched off.
                AddHandler Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                AddHandler Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If

            AddHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            AddHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged
            AddHandler btnARATDMEvaluate.Click, AddressOf btnARATDMEvaluate_Click

            ' XPander1 is checked for Nothing here, while most other controls in this method are
            ' used without a check.
            If (XPander1 IsNot Nothing) Then
                AddHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                AddHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If

            AddHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged

            ' These subscriptions bring master site data refreshes and fetch failures to the form,
            ' and are made only if the reflector exists when this runs.
            If (Link.MasterSiteReflector IsNot Nothing) Then
                AddHandler Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            ' Any exception ends the method at the failing line and is only logged, so every
            ' subscription after that point is silently missing.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the handlers added by AddEvents. RemoveHandler for a delegate that is not attached
    ''' has no effect, so this can run even if AddEvents stopped early.
    ''' </summary>
    Private Sub RemoveEvents()
        Try
            ' Removed events
            If (cbxChannel Is Nothing = False) Then
                RemoveHandler cbxChannel.NotFounded, AddressOf cbxChannel_NotFounded
                RemoveHandler cbxChannel.SelectedIndexChanged, AddressOf cbxChannel_SelectedIndexChanged
                RemoveHandler cbxChannel.TextChanged, AddressOf myTextChanged
            End If

            If (cbxDFSChannels Is Nothing = False) Then
                RemoveHandler cbxDFSChannels.TextChanged, AddressOf myTextChanged
                RemoveHandler cbxDFSChannels.SelectedIndexChanged, AddressOf cbxDFSChannels_SelectedIndexChanged
                RemoveHandler cbxDFSChannels.NotFounded, AddressOf cbxDFSChannels_NotFounded
            End If

            If (txtLocalLocation Is Nothing = False) Then
                RemoveHandler txtLocalLocation.TextChanged, AddressOf myTextChanged
            End If

            If (txtRemoteLocation Is Nothing = False) Then
                RemoveHandler txtRemoteLocation.TextChanged, AddressOf myTextChanged
            End If

            If (txtSSID Is Nothing = False) Then
                RemoveHandler txtSSID.TextChanged, AddressOf myTextChanged
            End If

            If (txtLinkName Is Nothing = False) Then
                RemoveHandler txtLinkName.TextChanged, AddressOf myTextChanged
            End If

            If (rbtLineCode1 Is Nothing = False) Then
                RemoveHandler rbtLineCode1.CheckedChanged, AddressOf rbtLineCode1_CheckedChanged
            End If

            If (rbtLineCode3 Is Nothing = False) Then
                RemoveHandler rbtLineCode3.CheckedChanged, AddressOf rbtLineCode3_CheckedChanged
            End If

            If (udSpecific Is Nothing = False) Then
                RemoveHandler udSpecific.Validating, AddressOf udSpecific_Validating
                RemoveHandler udSpecific.ValueChanged, AddressOf udSpecific_ValueChanged
            End If

            If (udDFSSpecific Is Nothing = False) Then
                RemoveHandler udDFSSpecific.Validating, AddressOf udDFSSpecific_Validating
                RemoveHandler udDFSSpecific.ValueChanged, AddressOf udDFSSpecific_ValueChanged
                RemoveHandler udDFSSpecific.EnabledChanged, AddressOf udDFSSpecific_EnabledChanged
            End If
            ' Removal targets whatever FrequencyManager Link holds at this moment, so it detaches
            ' from the subscribed object only if that reference is unchanged since AddEvents.
            If (Link.FrequencyManager IsNot Nothing) Then
                RemoveHandler Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                RemoveHandler Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                RemoveHandler Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If

            If (cmbCBWValues Is Nothing = False) Then
                RemoveHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            End If

            If (cbxARAServices Is Nothing = False) Then
                RemoveHandler cbxARAServices.SelectedIndexChanged, AddressOf cbxARAServices_SelectedIndexChanged
            End If

            If (btnARATDMEvaluate Is Nothing = False) Then
                RemoveHandler btnARATDMEvaluate.Click, AddressOf btnARATDMEvaluate_Click
            End If

            If (XPander1 IsNot Nothing) Then
                RemoveHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                RemoveHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If

            RemoveHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged

            ' The reflector is likewise read again from Link here, with the same dependence on the
            ' reference being unchanged.
            If (Link.MasterSiteReflector IsNot Nothing) Then
                RemoveHandler Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Members"

    ''' <summary>
    ''' Declared WithEvents, so any methods with Handles clauses on this field are attached and
    ''' detached automatically whenever the field is reassigned.
    ''' </summary>
    Public WithEvents RadioView As RadioViewCtrl

#End Region

End Class
