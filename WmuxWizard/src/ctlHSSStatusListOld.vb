' Shows a three-row status table (operation, synchronization, external pulses) for a local device,
' a remote device or both, with one column per shown site. InitHSSStatusList checks that the
' requested reflectors and their HSSState exist, fixes which sub-item column belongs to each site,
' builds headers and rows, refreshes them once and only then subscribes to device and
' state-machine events. Data-updated events are moved onto the UI thread and routed to
' UpdateHSSStatusList, which rewrites cells and reapplies the pulse text color and the per-site
' background color. State-machine transitions blank the remote column, and mouse movement turns
' the hovered cell's text into a tooltip. Every handler indexes rows 0 to 2 and the column indexes
' directly, so the control depends on InitHSSStatusList having run successfully first.
Imports WmuxCommonCS
Imports WmuxBusinessLogic

Public Class ctlHSSStatusListOld

    ''' <summary>
    ''' Builds the designer-created list view and tooltip, then clears the disposed flag; no rows or
    ''' columns exist until InitHSSStatusList is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.m_disposed = False

    End Sub

    ''' <summary>
    ''' Long tooltip texts loaded from resources once per instance; GetTooltip returns one of these
    ''' when a cell shows the matching short external-pulses display text.
    ''' </summary>
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_NOT_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_NotDetected
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_GENERATING_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_GeneratingDetected
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_GENERATING As String = GlobalResource.ctlHSSStatusListMsg_Generating
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_GENERATING_IMPROPER_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_GeneratingImproperDetected
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_Detected
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_IMPROPER_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_ImproperDetected
    Private ReadOnly HSS_EXT_PULSES_TOOLTIP_MULTIPLE_SOURCE_DETECTED As String = GlobalResource.ctlHSSStatusListMsg_MultipleSourceDetected

    ''' <summary>
    ''' Set only by InitHSSStatusList; the event handlers read it to decide whether they may touch
    ''' the local column, the remote column or both.
    ''' </summary>
    Private m_displayedSites As GlobalConsts.eSites
    ''' <summary>
    ''' Stored by InitHSSStatusList; it decides which site columns start with live values and which
    ''' start with placeholder texts.
    ''' </summary>
    Private m_supportedSites As GlobalConsts.eSites

    ''' <summary>
    ''' Column 0 holds the row title, so site values start at sub-item 1; InitHSSStatusList
    ''' reassigns both indexes for the chosen display mode.
    ''' </summary>
    Private m_localSubItemIndex As Integer = 1
    Private m_remoteSubItemIndex As Integer = 2
    Private m_community As GlobalConsts.eCommunityType

    Protected m_disposed As Boolean

    ''' <summary>
    ''' Row titles and the first column's header text, all loaded from resources.
    ''' </summary>
    Private ReadOnly OPERATION As String = GlobalResource.ctlHSSStatusListMsg_Operation
    Private ReadOnly SYNCHRONIZATION As String = GlobalResource.ctlHSSStatusListMsg_Synchronization
    Private ReadOnly EXTERNAL_PULSES As String = GlobalResource.frmInventoryMsg_HssExternalPulses
    Private ReadOnly STATUS As String = GlobalResource.ctlHSSStatusListMsg_Status


    ''' <summary>
    ''' Same signature as DataUpdatedLocal and DataUpdatedRemote, so either one can post itself back
    ''' to the UI thread through BeginInvoke.
    ''' </summary>
    Private Delegate Sub DataUpdatedHandler(ByVal p_queryStage As GlobalConsts.eQueryStages)

    ''' <summary>
    ''' Works out which cell is under the pointer and shows that cell's tooltip text; the pointer
    ''' over the title column clears the tooltip.
    ''' </summary>
    Private Sub HSSStatusList_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HSSStatusList.MouseMove

        Dim width As Integer = 0
        Dim index As Integer
        Dim i As Integer

        Try
            ' Hit-tests at x = 10, which is inside the title column, so the row is found from the
            ' pointer's height alone, whatever column the pointer is over; below the last row
            ' GetItemAt returns Nothing, the .Index access throws, and the Catch clears the
            ' tooltip.
            index = HSSStatusList.GetItemAt(10, e.Y).Index
            ' Adds up column widths to find the right edge of each column. Example with widths
            ' 108, 150, 150 and X = 200: after column 0 the edge is 108 and 200 is past it; after
            ' column 1 the edge is 258, so the cell in column 1 supplies the tooltip.
            For i = 0 To HSSStatusList.Columns.Count - 1
                width += HSSStatusList.Columns(i).Width
                If ((e.X <= width) AndAlso (e.X > HSSStatusList.Columns(0).Width)) Then
                    HSSToolTip.SetToolTip(Me.HSSStatusList, GetTooltip(HSSStatusList.Items(index).SubItems(i).Text))
                    Exit For
                ElseIf (e.X < HSSStatusList.Columns(0).Width) Then
                    HSSToolTip.SetToolTip(Me.HSSStatusList, "")
                End If
            Next
        Catch ex As Exception
            ' Any failure, including the pointer being below the rows, leaves no tooltip showing
            ' and is logged.
            HSSToolTip.SetToolTip(Me.HSSStatusList, "")
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the link state machine used for Hub and CPE projects. After a power-off event on
    ''' either side, the three remote cells show "--" because the remote values can no longer be
    ''' read; the local column is left as it is.
    ''' </summary>
    Private Sub TransitionCompleted(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

        Dim eventID As CBLStateMachine.EventID

        Try
            ' Runs only when both sites are shown; in single-site modes the remote index can be 1,
            ' the only value column.
            If m_displayedSites <> GlobalConsts.eSites.LOCAL_REMOTE Then Exit Sub

            ' The event carries a general event ID, which is cast to this state machine's own
            ' enumeration before it is matched.
            eventID = CType(e.EventID, CBLStateMachine.EventID)

            Select Case eventID
                Case CBLStateMachine.EventID.e_PowerOffLocal
                    'Fill remote's current status with "--" (unknown)
                    Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = "--"

                Case CBLStateMachine.EventID.e_PowerOffRemote
                    Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = "--"
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same role as TransitionCompleted for GSS projects: when the connection goes off, the three
    ''' remote cells show "--".
    ''' </summary>
    Private Sub TransitionCompletedGSS(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)

        Dim eventID As CGSSStateMachine.EventID

        Try
            If m_displayedSites <> GlobalConsts.eSites.LOCAL_REMOTE Then Exit Sub

            eventID = CType(e.EventID, CGSSStateMachine.EventID)

            Select Case eventID
                Case CGSSStateMachine.EventID.ConnectionOff
                    'Fill remote's current status with "--" (unknown)
                    Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = "--"
                    Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = "--"
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The reflector can raise this event off the UI thread. In that case the call is queued with
    ''' BeginInvoke and returns at once, and the queued call then takes the Else branch on the UI
    ''' thread.
    ''' </summary>
    Private Sub DataUpdatedLocal(ByVal p_queryStage As GlobalConsts.eQueryStages)
        Try
            If Me.InvokeRequired Then
                Dim d As New DataUpdatedHandler(AddressOf Me.DataUpdatedLocal)
                Me.BeginInvoke(d, New Object() {p_queryStage})
            Else
                ' Refreshes only at the device-type query stage, only when a local column is shown
                ' and only when local HSS state exists; passing LOCAL_ONLY refreshes just the
                ' local column, also when both sites are shown.
                If (p_queryStage = GlobalConsts.eQueryStages.Query_DeviceType AndAlso _
                    m_displayedSites <> GlobalConsts.eSites.REMOTE_ONLY AndAlso _
                    Not Link.LocalDeviceReflector.HSSState Is Nothing) Then
                    Me.UpdateHSSStatusList(GlobalConsts.eSites.LOCAL_ONLY)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of DataUpdatedLocal for the remote reflector: same thread marshalling, same
    ''' query-stage filter, and only the remote column is refreshed.
    ''' </summary>
    Private Sub DataUpdatedRemote(ByVal p_queryStage As GlobalConsts.eQueryStages)
        Try
            If Me.InvokeRequired Then
                Dim d As New DataUpdatedHandler(AddressOf Me.DataUpdatedRemote)
                Me.BeginInvoke(d, New Object() {p_queryStage})
            Else
                If (p_queryStage = GlobalConsts.eQueryStages.Query_DeviceType AndAlso _
                    m_displayedSites <> GlobalConsts.eSites.LOCAL_ONLY AndAlso _
                    Not Link.RemoteDeviceReflector.HSSState Is Nothing) Then
                    Me.UpdateHSSStatusList(GlobalConsts.eSites.REMOTE_ONLY)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Subscribes to whichever reflectors exist, then to one state machine chosen by project type:
    ''' Hub and CPE use the link manager's state machine through IDeviceReflectionManager, and GSS
    ''' uses the device manager's. Each call adds a further subscription, so one RemoveHandlers call
    ''' undoes one AddHandlers call.
    ''' </summary>
    Private Sub AddHandlers()

        Try
            If Not Link.LocalDeviceReflector Is Nothing Then
                AddHandler Link.LocalDeviceReflector.DataUpdated, AddressOf DataUpdatedLocal
            End If

            If Not Link.RemoteDeviceReflector Is Nothing Then
                AddHandler Link.RemoteDeviceReflector.DataUpdated, AddressOf DataUpdatedRemote
            End If

            If (Link.LinkType = GlobalConsts.eProjectType.Hub OrElse Link.LinkType = GlobalConsts.eProjectType.CPE) Then
                If (Not Link.LinkManager Is Nothing) Then
                    AddHandler CType(Link.LinkManager, IDeviceReflectionManager).BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
                End If
            ElseIf (Link.LinkType = GlobalConsts.eProjectType.GSS) Then
                If (Not Link.DeviceManager Is Nothing) Then
                    AddHandler Link.DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches exactly what AddHandlers attached; the conditions must stay identical to
    ''' AddHandlers so that the same event and handler pairs are removed.
    ''' </summary>
    Private Sub RemoveHandlers()

        Try
            If Not Link.LocalDeviceReflector Is Nothing Then
                RemoveHandler Link.LocalDeviceReflector.DataUpdated, AddressOf DataUpdatedLocal
            End If

            If Not Link.RemoteDeviceReflector Is Nothing Then
                RemoveHandler Link.RemoteDeviceReflector.DataUpdated, AddressOf DataUpdatedRemote
            End If

            If (Link.LinkType = GlobalConsts.eProjectType.Hub OrElse Link.LinkType = GlobalConsts.eProjectType.CPE) Then
                If Not Link.LinkManager Is Nothing Then
                    RemoveHandler CType(Link.LinkManager, IDeviceReflectionManager).BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
                End If
            ElseIf (Link.LinkType = GlobalConsts.eProjectType.GSS) Then
                If Not Link.DeviceManager Is Nothing Then
                    RemoveHandler Link.DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row: the title goes in column 0 and each extra argument becomes the next
    ''' sub-item, so callers pass one value per site column created by ListViewMakeColumnHeaders.
    ''' </summary>
    Private Sub ListViewMakeRow(ByVal item_title As String, ByVal ParamArray subitem_titles() As String)

        Dim item As ListViewItem
        Dim index As Integer

        Try
            'Add the item title
            item = Me.HSSStatusList.Items.Add(item_title)

            'Color the subitems individually
            item.UseItemStyleForSubItems = False

            'Add the subitems
            For index = subitem_titles.GetLowerBound(0) To subitem_titles.GetUpperBound(0)
                ' The UseItemStyleForSubItems setting above lets later per-cell ForeColor,
                ' BackColor and Font assignments take effect instead of the row's style.
                item.SubItems.Add(subitem_titles(index))
            Next index

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Takes a flat list of triples (header text, width, alignment). Nine values give three
    ''' columns, and six values give two.
    ''' </summary>
    Private Sub ListViewMakeColumnHeaders(ByVal ParamArray header_info() As Object)

        Dim index As Integer
        Dim col As ColumnHeader

        Try
            'Clear any list view content
            Me.HSSStatusList.Columns.Clear()

            'Build the columns
            For index = header_info.GetLowerBound(0) To header_info.GetUpperBound(0) Step 3
                ' Casts each triple member to its expected type; a list whose length is not a
                ' multiple of three fails on index + 1 or index + 2, and the failure is logged.
                Me.HSSStatusList.Columns.Add(CStr(header_info(index)), CInt(header_info(index + 1)), CType(header_info(index + 2), HorizontalAlignment))
            Next index

            'Expand any column heading text that is too long
            index = 3
            For Each col In Me.HSSStatusList.Columns
                ' Ignore the feature name column
                If (col.Index > 0) Then
                    SetHeaderText(CStr(header_info(index)), col.Index)
                    index += 3
                End If
            Next col

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only when both sites are shown, tints each site column FloralWhite while that site's HSS
    ''' operating state is FullOperation, HubSiteMaster or AutoConfig, and sets it to the window
    ''' color otherwise.
    ''' </summary>
    Private Sub SetHubSiteMasterColor()
        Dim backColor As Color
        Dim currentItem As System.Windows.Forms.ListViewItem

        Try
            backColor = SystemColors.Window

            Select Case m_displayedSites
                Case GlobalConsts.eSites.LOCAL_REMOTE 'Set color only for both panels case.
                    ' Setting color for local panel
                    If (Not Link.LocalDeviceReflector.HSSState Is Nothing AndAlso _
                        (Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.FullOperation OrElse _
                         Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.HubSiteMaster OrElse _
                         Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.AutoConfig)) Then
                        backColor = Color.FloralWhite
                    Else
                        backColor = SystemColors.Window
                    End If

                    ' Activate the background
                    For Each currentItem In Me.HSSStatusList.Items
                        ' Compares before assigning, so an unchanged color does not trigger a
                        ' repaint.
                        If Not currentItem.SubItems(Me.m_localSubItemIndex).BackColor.Equals(backColor) Then
                            currentItem.SubItems(Me.m_localSubItemIndex).BackColor = backColor
                        End If
                    Next

                    ' Setting color for remote panel
                    If (Not Link.RemoteDeviceReflector.HSSState Is Nothing AndAlso _
                        (Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.FullOperation OrElse _
                         Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.HubSiteMaster OrElse _
                         Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.AutoConfig)) Then
                        backColor = Color.FloralWhite
                    Else
                        backColor = SystemColors.Window
                    End If

                    ' Activate the background
                    For Each currentItem In Me.HSSStatusList.Items
                        If Not currentItem.SubItems(Me.m_remoteSubItemIndex).BackColor.Equals(backColor) Then
                            currentItem.SubItems(Me.m_remoteSubItemIndex).BackColor = backColor
                        End If
                    Next
            End Select


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the text color of the external-pulses row (item 2) in the given site's column. Red is
    ''' used only for ImproperDetected. Any status value not listed keeps black.
    ''' </summary>
    Private Sub SetExternalPulsesColor(ByVal p_displayedSite As GlobalConsts.eSites, _
                                       ByVal p_ExternalPulses As GlobalConsts.eHSSExtPulsesDetectionStatus)

        Dim colorValue As Color

        Try
            colorValue = Color.Black

            Select Case p_ExternalPulses
                ' NotDetected is shown green only while the site is in ReceiverInhibitInputMode,
                ' and dark goldenrod otherwise.
                Case GlobalConsts.eHSSExtPulsesDetectionStatus.NotDetected
                    Select Case p_displayedSite
                        Case GlobalConsts.eSites.LOCAL_ONLY
                            ' Only if the status of the filed is "NO" we have status change
                            If ((Not Link.LocalDeviceReflector.HSSState Is Nothing) AndAlso _
                                (Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.ReceiverInhibitInputMode)) Then
                                colorValue = Color.Green
                            Else
                                colorValue = Color.DarkGoldenrod
                            End If

                        Case GlobalConsts.eSites.REMOTE_ONLY
                            ' Only if the status of the filed is "NO" we have status change
                            If ((Not Link.RemoteDeviceReflector.HSSState Is Nothing) AndAlso _
                                (Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.ReceiverInhibitInputMode)) Then
                                colorValue = Color.Green
                            Else
                                colorValue = Color.DarkGoldenrod
                            End If
                    End Select

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.Detected
                    colorValue = Color.Green

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.Generating
                    colorValue = Color.DarkGoldenrod

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.GeneratingAndDetected
                    colorValue = Color.DarkGoldenrod

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.GeneratingAndImproperDetected
                    colorValue = Color.Green

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.ImproperDetected
                    colorValue = Color.Red

                Case GlobalConsts.eHSSExtPulsesDetectionStatus.MultipleSourcesDetected
                    colorValue = Color.DarkGoldenrod

            End Select

            ' Only LOCAL_ONLY and REMOTE_ONLY select a column; any other site value computes a
            ' color but writes nothing.
            Select Case p_displayedSite
                Case GlobalConsts.eSites.LOCAL_ONLY
                    Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).ForeColor = colorValue
                Case GlobalConsts.eSites.REMOTE_ONLY
                    Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).ForeColor = colorValue
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current HSS display values of the requested site or sites into their columns,
    ''' then always reapplies the background colors. It expects rows 0 to 2 to exist and HSSState to
    ''' be present; otherwise the exception is logged and the rest is skipped.
    ''' </summary>
    Private Sub UpdateHSSStatusList(ByVal p_displayedSite As GlobalConsts.eSites)

        Try
            Select Case p_displayedSite

                Case GlobalConsts.eSites.LOCAL_REMOTE

                    ' A site in the StartUp state shows placeholder texts instead of its reported
                    ' values, and its pulse color is not changed.
                    If Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.StartUp Then
                        Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU
                        Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                        Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                    Else
                        Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue
                        Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue
                        Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue
                        Me.SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_ONLY, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                    End If

                    If Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.StartUp Then
                        Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU
                        Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                        Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                    Else
                        Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue
                        Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue
                        Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue
                        Me.SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_ONLY, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                    End If

                ' The single-site cases write only when at least one cell differs from the
                ' reflector, which avoids redundant redraws on each data-updated event; the
                ' LOCAL_REMOTE case always writes.
                Case GlobalConsts.eSites.LOCAL_ONLY

                    If Link.LocalDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.StartUp Then
                        Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU
                        Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                        Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                    Else
                        If Me.IsStatusesUpdated(GlobalConsts.eSites.LOCAL_ONLY) Then
                            Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue
                            Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue
                            Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue
                            Me.SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_ONLY, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                        End If
                    End If

                Case GlobalConsts.eSites.REMOTE_ONLY

                    If Link.RemoteDeviceReflector.HSSState.CurrentOperatingState = GlobalConsts.eHSSOperatingStates.StartUp Then
                        Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU
                        Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                        Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED
                    Else
                        If Me.IsStatusesUpdated(GlobalConsts.eSites.REMOTE_ONLY) Then
                            Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue
                            Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue
                            Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue
                            Me.SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_ONLY, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                        End If
                    End If
            End Select

            ' Runs after every refresh, so the background color follows operating-state changes;
            ' it does nothing unless both sites are shown.
            SetHubSiteMasterColor()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shortens a header so it fits its column. Text that fits with one "W" width of spare room
    ''' stays as set by Columns.Add. Otherwise characters are dropped from the end until the rest
    ''' plus the width of "...W" fits, and then "..." is appended.
    ''' </summary>
    Private Sub SetHeaderText(ByVal Text As String, ByVal p_column As Integer)
        Dim graphics As System.Drawing.Graphics

        ' Graphics created for measuring only; the Finally block disposes it on every path.
        graphics = Me.CreateGraphics
        Dim stringBuilder As New System.Text.StringBuilder(Text)
        Try
            Try
                ' Check the header text width against the available column width
                If Me.HSSStatusList.Columns(p_column).Width >= graphics.MeasureString(Text, Me.HSSStatusList.Font).Width + graphics.MeasureString("W", Me.HSSStatusList.Font).Width Then
                    ' Leaves the inner Try, which skips the trimming and still runs the Finally.
                    Exit Try
                End If

                ' The header text will not fit in the available space, so append ellipses until it does fit
                Dim trimWidth As Single = graphics.MeasureString("...W", Me.HSSStatusList.Font).Width

                'Remove characters from the end of the string to make room for the ellipses
                While (Me.HSSStatusList.Columns(p_column).Width < graphics.MeasureString(stringBuilder.ToString, Me.HSSStatusList.Font).Width + trimWidth)
                    ' If every character is removed, Remove is called with index -1 and throws;
                    ' the Catch then restores the full untrimmed text.
                    stringBuilder.Remove(stringBuilder.Length - 1, 1)
                End While

                'Add the ellipses
                stringBuilder.Append("...")

                'Display the results
                Me.HSSStatusList.Columns(p_column).Text = stringBuilder.ToString
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Me.HSSStatusList.Columns(p_column).Text = Text
            End Try
        Finally
            graphics.Dispose()
            graphics = Nothing
            stringBuilder = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Maps a cell's short external-pulses text to its long tooltip. Any other text, such as
    ''' operation or synchronization values or "--", is returned as it is, so that cell's tooltip
    ''' repeats its own text.
    ''' </summary>
    Private Function GetTooltip(ByVal p_currentText As String) As String
        GetTooltip = String.Empty
        Try
            Select Case p_currentText
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_DETECTED
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING
                    Return HSS_EXT_PULSES_TOOLTIP_GENERATING
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_GENERATING_DETECTED
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_IMPROPER_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_GENERATING_IMPROPER_DETECTED
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_IMPROPER_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_IMPROPER_DETECTED
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_NOT_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_NOT_DETECTED
                Case GlobalConsts.HSS_EXT_PULSES_DISPLAY_MULTIPLE_SOURCES_DETECTED
                    Return HSS_EXT_PULSES_TOOLTIP_MULTIPLE_SOURCE_DETECTED
                Case Else
                    Return p_currentText
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the width for each site column and passes back, through the ByRef argument, the
    ''' title column width: 95 with small screen fonts and 108 otherwise. Two shown sites share the
    ''' remaining width; one site takes all of it; Unknown returns 0.
    ''' </summary>
    Private Function GetColumnSize(ByRef p_textColumnWidth As Integer) As Integer
        GetColumnSize = 0
        Dim tmpWidth As Integer

        Try
            If (GlobalMethods.IsScreenFontSmall()) Then
                p_textColumnWidth = 95
            Else
                p_textColumnWidth = 108
            End If

            tmpWidth = Me.Width
            If m_displayedSites = GlobalConsts.eSites.LOCAL_REMOTE Then
                ' Example: a control 401 wide with 108 for titles gives 293 / 2 = 146.5, which
                ' Math.Round turns into 146 because it rounds halves to the even number.
                Return Convert.ToInt32(Math.Round((tmpWidth - p_textColumnWidth) / 2))
            ElseIf m_displayedSites <> GlobalConsts.eSites.Unknown Then
                Return (tmpWidth - p_textColumnWidth)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when any of the site's three cells differs from the reflector's current display
    ''' value, and False when all match or when the argument is not a single site. An exception
    ''' returns True, so the caller still tries to write.
    ''' </summary>
    Private Function IsStatusesUpdated(ByVal m_updatedSite As GlobalConsts.eSites) As Boolean

        Try
            Select Case m_updatedSite
                Case GlobalConsts.eSites.LOCAL_ONLY
                    If Not Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue _
                                OrElse Not Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue _
                                OrElse Not Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Text = Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue _
                                Then
                        Return True
                    End If
                Case GlobalConsts.eSites.REMOTE_ONLY
                    If Not Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue _
                                OrElse Not Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue _
                                OrElse Not Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Text = Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue _
                                Then
                        Return True
                    End If
            End Select
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Sets up the control for the requested display mode and returns True on success. It returns
    ''' False when a needed reflector or HSS state is missing, and also after a logged exception,
    ''' because a Boolean function without a Return gives False.
    ''' </summary>
    Public Function InitHSSStatusList(ByVal p_displayedSites As GlobalConsts.eSites, _
                                        ByVal p_supportedSites As GlobalConsts.eSites) _
                                        As Boolean

        Dim col_width As Integer
        Dim site_text_col_width As Integer

        Try
            'Verify the requested sites are available
            Select Case p_displayedSites

                Case GlobalConsts.eSites.LOCAL_REMOTE
                    If Link.LocalDeviceReflector Is Nothing OrElse Link.RemoteDeviceReflector Is Nothing Then
                        Return False
                    End If
                Case GlobalConsts.eSites.LOCAL_ONLY
                    If Link.LocalDeviceReflector Is Nothing Then
                        Return False
                    End If
                Case GlobalConsts.eSites.REMOTE_ONLY
                    If Link.RemoteDeviceReflector Is Nothing Then
                        Return False
                    End If
            End Select

            ' The supported-sites check reads HSSState from each reflector it names, so those
            ' reflectors must exist as well.
            Select Case p_supportedSites
                Case GlobalConsts.eSites.LOCAL_REMOTE
                    If Link.LocalDeviceReflector.HSSState Is Nothing OrElse Link.RemoteDeviceReflector.HSSState Is Nothing Then
                        Return False
                    End If
                Case GlobalConsts.eSites.LOCAL_ONLY
                    If Link.LocalDeviceReflector.HSSState Is Nothing Then
                        Return False
                    End If
                Case GlobalConsts.eSites.REMOTE_ONLY
                    If Link.RemoteDeviceReflector.HSSState Is Nothing Then
                        Return False
                    End If
            End Select

            Me.m_displayedSites = p_displayedSites
            Me.m_supportedSites = p_supportedSites

            ' In single-site mode the shown site takes column 1. The index of the hidden site is
            ' left as it is and is not used for display. With both sites shown, local and remote
            ' take columns 1 and 2 again, also after a single-site initialisation.
            If Me.m_displayedSites <> GlobalConsts.eSites.LOCAL_REMOTE Then
                If Me.m_displayedSites = GlobalConsts.eSites.LOCAL_ONLY Then
                    Me.m_localSubItemIndex = 1
                ElseIf Me.m_displayedSites = GlobalConsts.eSites.REMOTE_ONLY Then
                    Me.m_remoteSubItemIndex = 1
                End If
            Else
                Me.m_localSubItemIndex = 1
                Me.m_remoteSubItemIndex = 2
            End If

            Me.HSSStatusList.View = View.Details
            ' Removes earlier rows so that calling this again rebuilds the three rows from
            ' scratch; ListViewMakeColumnHeaders clears the columns.
            Me.HSSStatusList.Items.Clear()

            'Set the list view width equal to the width of the control before adding headers, so a 1st item sized column will size properly
            Me.HSSStatusList.Width = Me.Width

            'Construct the list view columns
            col_width = Me.GetColumnSize(site_text_col_width)

            Select Case Me.m_displayedSites

                Case GlobalConsts.eSites.LOCAL_REMOTE

                    'Make the column headers for displaying both sites
                    Me.ListViewMakeColumnHeaders(STATUS, site_text_col_width, HorizontalAlignment.Center, _
                                                 Link.LocalDeviceReflector.Name, col_width, HorizontalAlignment.Center, _
                                                 Link.RemoteDeviceReflector.Name, col_width, HorizontalAlignment.Center)

                    ' Sites outside the supported set get placeholder texts in their column
                    ' instead of live values.
                    Select Case m_supportedSites
                        Case GlobalConsts.eSites.LOCAL_REMOTE
                            Me.ListViewMakeRow(OPERATION, Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue, Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue)
                            Me.ListViewMakeRow(SYNCHRONIZATION, Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue, Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue)
                            SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_ONLY, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                            SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_ONLY, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                        Case GlobalConsts.eSites.LOCAL_ONLY

                            Me.ListViewMakeRow(OPERATION, Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                            Me.ListViewMakeRow(SYNCHRONIZATION, Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                            SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_ONLY, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                        Case GlobalConsts.eSites.REMOTE_ONLY

                            Me.ListViewMakeRow(OPERATION, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU, Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue)
                            Me.ListViewMakeRow(SYNCHRONIZATION, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED, Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue)
                            SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_ONLY, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatus)
                        Case GlobalConsts.eSites.Unknown
                            Me.ListViewMakeRow(OPERATION, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                            Me.ListViewMakeRow(SYNCHRONIZATION, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                    End Select

                    ' Refreshes at once, which replaces values with StartUp placeholders where
                    ' needed and applies the background colors.
                    Me.UpdateHSSStatusList(GlobalConsts.eSites.LOCAL_REMOTE)

                    ' Each cell gets its own font, because rows were built with
                    ' UseItemStyleForSubItems off: 9 point for titles and 8 point for site values.
                    Me.HSSStatusList.Items(0).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(1).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(2).SubItems(0).Font = New Font("Tahoma", 9)

                    Me.HSSStatusList.Items(0).SubItems(1).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(1).SubItems(1).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(2).SubItems(1).Font = New Font("Tahoma", 8)

                    Me.HSSStatusList.Items(0).SubItems(2).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(1).SubItems(2).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(2).SubItems(2).Font = New Font("Tahoma", 8)


                Case GlobalConsts.eSites.LOCAL_ONLY

                    'Make the column headers for displaying local site only
                    Me.ListViewMakeColumnHeaders(STATUS, site_text_col_width, HorizontalAlignment.Center, _
                                                 Link.LocalDeviceReflector.Name, col_width, HorizontalAlignment.Center)

                    Select Case m_supportedSites
                        Case GlobalConsts.eSites.LOCAL_REMOTE, GlobalConsts.eSites.LOCAL_ONLY
                            Me.ListViewMakeRow(OPERATION, Link.LocalDeviceReflector.HSSState.CurrentOperatingStateDisplayValue)
                            Me.ListViewMakeRow(SYNCHRONIZATION, Link.LocalDeviceReflector.HSSState.SynchronizationStatusDisplayValue)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue)
                            SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_ONLY, Link.LocalDeviceReflector.HSSState.ExternalPulsesDetectionStatus)

                        Case GlobalConsts.eSites.REMOTE_ONLY, GlobalConsts.eSites.Unknown
                            Me.ListViewMakeRow(OPERATION, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                            Me.ListViewMakeRow(SYNCHRONIZATION, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                    End Select

                    ' LOCAL_ONLY refreshes through IsStatusesUpdated, so cells built above with
                    ' the same values are left alone.
                    Me.UpdateHSSStatusList(GlobalConsts.eSites.LOCAL_ONLY)

                    Me.HSSStatusList.Items(0).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(1).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(2).SubItems(0).Font = New Font("Tahoma", 9)

                    Me.HSSStatusList.Items(0).SubItems(Me.m_localSubItemIndex).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(1).SubItems(Me.m_localSubItemIndex).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(2).SubItems(Me.m_localSubItemIndex).Font = New Font("Tahoma", 8)

                Case GlobalConsts.eSites.REMOTE_ONLY

                    'Make the column headers for displaying remote site only
                    Me.ListViewMakeColumnHeaders(STATUS, site_text_col_width, HorizontalAlignment.Center, _
                                                 Link.RemoteDeviceReflector.Name, col_width, HorizontalAlignment.Center)

                    Select Case m_supportedSites
                        Case GlobalConsts.eSites.LOCAL_REMOTE, GlobalConsts.eSites.REMOTE_ONLY
                            Me.ListViewMakeRow(OPERATION, Link.RemoteDeviceReflector.HSSState.CurrentOperatingStateDisplayValue)
                            Me.ListViewMakeRow(SYNCHRONIZATION, Link.RemoteDeviceReflector.HSSState.SynchronizationStatusDisplayValue)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue)
                            SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_ONLY, Link.RemoteDeviceReflector.HSSState.ExternalPulsesDetectionStatus)

                        Case GlobalConsts.eSites.LOCAL_ONLY, GlobalConsts.eSites.Unknown
                            Me.ListViewMakeRow(OPERATION, GlobalConsts.HSS_OPER_STATE_DISPLAY_INU)
                            Me.ListViewMakeRow(SYNCHRONIZATION, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                            Me.ListViewMakeRow(EXTERNAL_PULSES, GlobalConsts.HSS_GENERAL_STATUS_DISPLAY_NOT_SUPPORTED)
                    End Select

                    Me.UpdateHSSStatusList(GlobalConsts.eSites.REMOTE_ONLY)

                    Me.HSSStatusList.Items(0).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(1).SubItems(0).Font = New Font("Tahoma", 9)
                    Me.HSSStatusList.Items(2).SubItems(0).Font = New Font("Tahoma", 9)

                    ' In this mode the remote index was set to 1, so these fonts apply to the only
                    ' value column.
                    Me.HSSStatusList.Items(0).SubItems(Me.m_remoteSubItemIndex).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(1).SubItems(Me.m_remoteSubItemIndex).Font = New Font("Tahoma", 8)
                    Me.HSSStatusList.Items(2).SubItems(Me.m_remoteSubItemIndex).Font = New Font("Tahoma", 8)

            End Select

            'Control the height of the listview to allow for one more item
            Me.HSSStatusList.Height = CInt((Me.HSSStatusList.Items(0).Bounds.Height * (Me.HSSStatusList.Items.Count + 1.5)))

            ' Subscribes last, so no event handler runs before the rows and column indexes exist.
            Me.AddHandlers()

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
End Class
