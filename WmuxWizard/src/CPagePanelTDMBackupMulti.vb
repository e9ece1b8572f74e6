''' <summary>
''' Edits the TDM backup settings of the local monitor: whether backup is enabled, whether it uses
''' the air link or external equipment, and whether a cascaded Repeater/Line arrangement is chosen
''' from a two-row list. InitPageData reads TDMBackupState(1) into the controls with event handlers
''' detached, records each control's initial value, then reattaches the handlers. The handlers then
''' keep the cascaded controls, the Air option, the notification panel and the wizard buttons
''' consistent while the user edits. ValidatePageData rejects forbidden combinations and caches the
''' dirty flag, and the read-only properties turn the control state back into mode and link enums.
''' </summary>
Public Class CPagePanelTDMBackupMulti
    Inherits BraveRo.CPagePanel
    Implements BraveRo.Interfaces.ITdmBackupPanel

    ''' <summary>
    ''' Only read and written through the Supported property.
    ''' </summary>
    Private m_isSupported As Boolean = False 'flag to indicate if current device supports TDMBackup
    ''' <summary>
    ''' Cleared while InitPageData sets the controls and set again once the controls hold their
    ''' loaded values.
    ''' </summary>
    Private m_isInitDone As Boolean = True

    ''' <summary>
    ''' The list height is the first row's height times (row count + 1.7). With 2 rows of 17 pixels
    ''' that is 17 * 3.7 = 62.9, which CInt rounds to 63.
    ''' </summary>
    Private Const LIST_ITEMS_HEIGHT_OFFSET As Single = 1.7 'rowHeight*(rowCount+offset)
    Private Const FONT_NAME As String = "Tahoma"
    ''' <summary>
    ''' Used when IsScreenFontSmall is true; FONT_ITEM_SMALL_SIZE is used otherwise.
    ''' </summary>
    Private Const FONT_ITEM_NORMAL_SIZE As Single = 8
    Private Const FONT_ITEM_SMALL_SIZE As Single = 7

    ''' <summary>
    ''' The hook must implement ISubWizardMgr, or CType throws. The cascaded list is filled and
    ''' sized here, once, before any page data is loaded.
    ''' </summary>
    Public Sub New(ByRef hook As Object)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        '<Initialization Multilanguage
        BraveRo.UIMethods.ApplyCultureToForm(Me)

        ' Add any initialization after the InitializeComponent() call.
        m_pSubWizardMgr = CType(hook, BraveRo.Interfaces.ISubWizardMgr)
        InitCascadedList()

        ' PadLeft to the current length plus nine adds exactly nine leading spaces. For example, a
        ' 7-character caption becomes 16 characters.
        Me.grpEnabled.Text = Me.grpEnabled.Text.PadLeft(9 + Me.grpEnabled.Text.Length)

        Me.lblNotification.AddTooltipEvent()
        Me.lblNotification.TooltipText = WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMultiMsg_AvailableTooltip
        m_disposed = False
    End Sub

#Region "Page Methods"
    ''' <summary>
    ''' Returns False when there is no local monitor, when TDMBackupState(1) is missing, or when the
    ''' mode is Unknown or unrecognized. Exceptions are logged and also return False. Any early
    ''' return after RemoveHandlers skips AddHandlers, so the handlers stay detached until a later
    ''' call succeeds.
    ''' </summary>
    Public Overrides Function InitPageData() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.InitPageData

        Dim localMode As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes
        Dim localLink As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks
        ' Cleared when backup is enabled together with a cascaded link, the combination that
        ' ValidatePageData rejects for the Air option.
        Dim isValidBackupMode As Boolean = True 'currentBackupMode is enabled by default 
        Try
            MyBase.InitPageData()
            ' OrElse short-circuits, so TDMBackupState is read only when the monitor exists.
            If WmuxBusinessLogic.Link.LocalMonitor Is Nothing OrElse _
                WmuxBusinessLogic.Link.LocalMonitor.TDMBackupState(1) Is Nothing Then
                Return False
            End If

            ' Column 1 holds the local side's role and column 2 the remote side's, matching the
            ' row texts set in InitCascadedList.
            Me.lstCascaded.Columns(1).Text = WmuxBusinessLogic.Link.LocalSiteReflector.Name
            Me.lstCascaded.Columns(2).Text = WmuxBusinessLogic.Link.RemoteSiteReflector.Name
            'Remove handlers before initializing values
            RemoveHandlers()


            localMode = WmuxBusinessLogic.Link.LocalMonitor.TDMBackupState(1).TDMBackupMode
            localLink = WmuxBusinessLogic.Link.LocalMonitor.TDMBackupState(1).TDMBackupLinkMode

            Me.rbtnUseAir.Text = String.Format(WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMsg_UseLink, WmuxCommonCS.GlobalConsts.WmuxProductName)
            'Init Backup Mode & Link
            m_isInitDone = False
            ' Every control is reset to unchecked and enabled before the Select Case, so each case
            ' starts from the same state and only changes what it needs.
            Me.rbtnUseAir.Checked = False : Me.rbtnUseAir.Enabled = True
            Me.rbtnUseExternal.Checked = False
            Me.chkEnabled.Checked = False : Me.pnlNotification.Visible = False
            Me.chkCascaded.Checked = False : Me.chkCascaded.Enabled = True : Me.lstCascaded.Enabled = True
            Select Case localMode
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.Unknown
                    Return False
                ' The two Enabled modes leave the cascaded controls enabled. The two Disabled
                ' modes below turn off both the checkbox and the list.
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByExternalEquipmentEnabled
                    'Enabled(External): backupMode => local;
                    Me.chkEnabled.Checked = True
                    Me.rbtnUseExternal.Checked = True
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByAirEnabled
                    'Enabled(Air): backupMode => local;
                    Me.chkEnabled.Checked = True
                    Me.rbtnUseAir.Checked = True
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByExternalEquipmentDisabled
                    'Disabled(External): backupMode => (remote)
                    Me.chkEnabled.Checked = False  'Disabled
                    Me.rbtnUseExternal.Checked = True

                    EnableCascaded(False) 'disable cascaded
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByAirDisabled
                    'Disabled(Air): backupMode => (remote)
                    Me.chkEnabled.Checked = False  'Disabled
                    Me.rbtnUseAir.Checked = True

                    EnableCascaded(False) 'disable cascaded
                Case Else
                    Return False
            End Select
            ' These baselines are what the controls' IsDirty compares against in
            ' IsTdmBackupModeDirty.
            Me.rbtnUseAir.UpdateInitialValue(Me.rbtnUseAir.Checked)
            Me.rbtnUseExternal.UpdateInitialValue(Me.rbtnUseExternal.Checked)
            Me.chkEnabled.UpdateInitialValue(Me.chkEnabled.Checked)

            'Init Backup Redundancy
            Select Case localLink
                ' When backup is enabled with a cascaded link, Air is made unselectable and the
                ' notification is shown. When backup is disabled, the checkbox stays checked but
                ' both cascaded controls are disabled.
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsRepeaterToLine 'backupLink=Repeater-Line
                    Me.chkCascaded.Checked = True
                    If Me.chkEnabled.Checked Then
                        Me.rbtnUseAir.Enabled = False
                        pnlNotification.Visible = True
                        isValidBackupMode = False
                    Else
                        EnableCascaded(False)
                    End If

                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineToRepeater 'backupLink=Line-Repeater
                    Me.chkCascaded.Checked = True
                    If Me.chkEnabled.Checked Then
                        Me.rbtnUseAir.Enabled = False
                        Me.pnlNotification.Visible = True
                        isValidBackupMode = False
                    Else
                        EnableCascaded(False)
                    End If

                ' For Line only, the checkbox stays unchecked and the list is emptied of its
                ' selection. The checkbox keeps whatever enabled state the mode case left it in.
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly 'Use Line only
                    Me.lstCascaded.ClearSelection()
                    Me.lstCascaded.Enabled = False
                ' This also covers Unknown links, which disable both cascaded controls.
                Case Else
                    EnableCascaded(False)
            End Select
            Me.chkCascaded.UpdateInitialValue(Me.chkCascaded.Checked)
            ' For example, AsRepeaterToLine with a Farend master community selects row 0, and
            ' AsLineOnly gives -1, meaning no row.
            Me.lstCascaded.CurrentState = GetCurrentEndIndex(localLink)
            '</Init Backup Redundancy/backupMode>

            m_isInitDone = True
            ' Handlers are reattached only after all programmatic changes, so the settings above
            ' do not fire the change handlers.
            AddHandlers()
            ' The wizard buttons are refreshed only in the invalid case, using the same call the
            ' handlers make for invalid combinations.
            If Not isValidBackupMode Then Me.SubWizardMgr.UpdateWizardButtons(Me, True, False, True)

            Return True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The mode is Unknown when neither radio button is checked.
    ''' </summary>
    Public Overrides Function ValidatePageData() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.ValidatePageData
        If TDMBackupMode = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.Unknown OrElse _
            TDMBackupLinkLocal = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.Unknown Then
            Return False
        End If
        ' Rejects an enabled backup with a cascaded link over Air. It also rejects an enabled
        ' cascaded link with no row chosen: a CurrentState of -1 maps to AsLineOnly.
        If (Me.rbtnUseAir.Checked AndAlso Me.chkEnabled.Checked AndAlso Me.chkCascaded.Checked) OrElse _
            (Me.chkEnabled.Checked AndAlso Me.chkCascaded.Checked AndAlso GetCurrentEndValue(Me.lstCascaded.CurrentState) = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly) Then
            Return False
        End If
        ' m_isDirty changes only here, after validation passes; IsDirty returns this cached value.
        m_isDirty = IsTDMBackupChanged()
        Return True
    End Function

    ''' <summary>
    ''' Makes the current control values the new baseline for the dirty checks. The cascaded
    ''' controls are re-baselined only when the link part is dirty.
    ''' </summary>
    Friend Sub ResetFlags() Implements BraveRo.Interfaces.ITdmBackupPanel.ResetFlags
        Try
            rbtnUseAir.UpdateInitialValue(Me.rbtnUseAir.Checked)
            rbtnUseExternal.UpdateInitialValue(Me.rbtnUseExternal.Checked)
            Me.chkEnabled.UpdateInitialValue(Me.chkEnabled.Checked)
            If Me.IsTdmBackupLinkDirty Then
                ' Unchecking here raises Cascaded_CheckedChanged if the handlers are attached.
                ' That clears the list, restores the Air option and re-enables the buttons.
                If Me.chkCascaded.Checked AndAlso Me.lstCascaded.CurrentState = -1 Then
                    'Cascaded Link Checked but no option selected
                    Me.chkCascaded.Checked = False
                End If
                Me.chkCascaded.UpdateInitialValue(Me.chkCascaded.Checked)
                Me.lstCascaded.UpdateInitialValue()
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Fields"
    Private Sub InitCascadedList()
        Try
            Me.lstCascaded.HighlightChecked = True
            ' Row 0 means local Repeater and remote Line. Row 1 means local Line and remote
            ' Repeater. These rows are indexes 0 and 1 in GetCurrentEndIndex and
            ' GetCurrentEndValue.
            Me.lstCascaded.Items(0).SubItems(1).Text = WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMultiTxt_Repeater
            Me.lstCascaded.Items(0).SubItems(2).Text = WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMultiTxt_Line
            Me.lstCascaded.Items(1).SubItems(1).Text = WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMultiTxt_Line
            Me.lstCascaded.Items(1).SubItems(2).Text = WmuxCommonCS.GlobalResource.CPagePanelTDMBackupMultiTxt_Repeater

            Me.lstCascaded.AddRadioButtons()
            Me.lstCascaded.LockColumnSize = True
            Me.lstCascaded.ClearRowsForDisabling()

            'Adjust highets and font based on current screen font size
            HandleListViewSize(Me.lstCascaded)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a link mode to a list row. The row depends on the local site's master community type:
    ''' AsRepeaterToLine is row 0 for Farend and row 1 otherwise, and AsLineToRepeater is the
    ''' reverse.
    ''' </summary>
    Private Function GetCurrentEndIndex(ByVal p_linkMode As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks) As Integer
        Dim mainCommunutyType As WmuxCommonCS.GlobalConsts.eCommunityType
        Dim index As Integer = -1
        Select Case p_linkMode
            Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsRepeaterToLine 'backupLink=Repeater-Line
                mainCommunutyType = WmuxBusinessLogic.Link.LocalSiteReflector.MasterCommunityType
                If mainCommunutyType = WmuxCommonCS.GlobalConsts.eCommunityType.Farend Then
                    index = 0
                Else
                    index = 1
                End If
            Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineToRepeater 'backupLink=Line-Repeater
                mainCommunutyType = WmuxBusinessLogic.Link.LocalSiteReflector.MasterCommunityType
                If mainCommunutyType = WmuxCommonCS.GlobalConsts.eCommunityType.Farend Then
                    index = 1
                Else
                    index = 0
                End If
            Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly 'Use Line only
                ' Unknown and any other value also leave index at -1.
                index = -1
        End Select
        Return index
    End Function
    ''' <summary>
    ''' Maps a list row back to a link mode without looking at the community type. Any index other
    ''' than 0 or 1, including -1, gives AsLineOnly, so this never returns Unknown.
    ''' </summary>
    Private Function GetCurrentEndValue(ByVal p_index As Integer) As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks
        Dim link As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.Unknown
        Select Case p_index

            Case 0
                link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsRepeaterToLine
            Case 1
                link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineToRepeater
            Case Else
                link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly
        End Select

        Return link
    End Function
    ''' <summary>
    ''' Combines the mode and link dirty checks; an exception is logged and counted as unchanged.
    ''' </summary>
    Private Function IsTDMBackupChanged() As Boolean
        Try
            If IsTdmBackupModeDirty OrElse IsTdmBackupLinkDirty Then
                Return True
            End If
            Return False
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The checkbox always follows p_enable. The list is enabled only when enabling with the
    ''' checkbox checked. Enabling while unchecked leaves the list's enabled state as it was.
    ''' </summary>
    Private Sub EnableCascaded(ByVal p_enable As Boolean)
        '1-Enable/disable checkbox
        chkCascaded.Enabled = p_enable
        '2-Enable/disable cascaded_radiolist
        If p_enable AndAlso Me.chkCascaded.Checked Then
            Me.lstCascaded.Enabled = p_enable
            Exit Sub
        End If
        If Not p_enable Then
            Me.lstCascaded.Enabled = p_enable
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Passing False marks the invalid state: Air becomes unselectable and the notification
    ''' appears. Passing True reverses both.
    ''' </summary>
    Private Sub EnableInvalidBackupMode(ByVal p_enable As Boolean)
        Me.rbtnUseAir.Enabled = p_enable
        Me.pnlNotification.Visible = Not p_enable
    End Sub
    Private Sub HandleListViewSize(ByVal p_listview As System.Windows.Forms.ListView)
        Try
            ' A small screen font gets the 8-point font; otherwise the list uses 7 points.
            If WmuxCommonCS.GlobalMethods.IsScreenFontSmall Then
                'Init font
                p_listview.Font = New System.Drawing.Font(FONT_NAME, FONT_ITEM_NORMAL_SIZE)
            Else
                'Init font
                p_listview.Font = New System.Drawing.Font(FONT_NAME, FONT_ITEM_SMALL_SIZE)
            End If
            ' The height uses the first row's bounds, so it reflects the font just set; an empty
            ' list keeps its designer height.
            If p_listview.Items.Count > 0 Then
                p_listview.Height = CInt(p_listview.Items(0).Bounds.Height * (p_listview.Items.Count + LIST_ITEMS_HEIGHT_OFFSET))
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
#Region "Event Handlers"
    ''' <summary>
    ''' Shared by both radio buttons and the enable checkbox. Enabling with a cascaded row chosen
    ''' makes Air invalid. Enabling with the checkbox checked but no row chosen blocks the buttons.
    ''' Checking Air while it is unselectable also blocks the buttons. Disabling backup turns off
    ''' the cascaded controls and restores Air.
    ''' </summary>
    Private Sub TDMBackupMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            'Enable/Disable Cascaded options
            If Me.chkEnabled.Checked Then
                EnableCascaded(True)
                ' The notification is hidden first and is shown again by
                ' EnableInvalidBackupMode(False) when a row is selected.
                Me.pnlNotification.Visible = False
                If Me.GetCurrentEndValue(Me.lstCascaded.CurrentState) <> WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly Then
                    EnableInvalidBackupMode(False)
                Else
                    If Me.chkCascaded.Checked Then
                        Me.SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
                        Exit Sub
                    End If
                End If
                If Me.rbtnUseAir.Checked AndAlso Not Me.rbtnUseAir.Enabled Then Me.SubWizardMgr.UpdateWizardButtons(Me, True, False, True) : Exit Sub
            Else
                EnableCascaded(False)
                EnableInvalidBackupMode(True)
            End If

            Me.SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box enables the list but blocks the buttons until a row is chosen in
    ''' CascadedList_SelectedChanged. Unchecking clears the selection and restores Air.
    ''' </summary>
    Private Sub Cascaded_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Me.chkCascaded.Checked Then
                Me.lstCascaded.Enabled = True
                Me.SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
            Else
                Me.lstCascaded.ClearSelection()
                Me.lstCascaded.Enabled = False
                EnableInvalidBackupMode(True)

                Me.SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Any row selection marks Air invalid. The buttons stay blocked only if Air is the selected
    ''' medium.
    ''' </summary>
    Private Sub CascadedList_SelectedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            EnableInvalidBackupMode(False)
            If Me.rbtnUseAir.Checked Then
                Me.SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
            Else
                Me.SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region
#Region "Add/Remove Handlers"
    ''' <summary>
    ''' Must stay symmetric with RemoveHandlers, because InitPageData detaches and reattaches this
    ''' exact set on every load.
    ''' </summary>
    Protected Overrides Sub AddHandlers()
        AddHandler Me.rbtnUseAir.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        AddHandler Me.rbtnUseExternal.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        AddHandler Me.chkEnabled.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        AddHandler Me.chkCascaded.CheckedChanged, AddressOf Me.Cascaded_CheckedChanged
        AddHandler Me.lstCascaded.ChangeSelected, AddressOf Me.CascadedList_SelectedChanged
    End Sub

    ''' <summary>
    ''' Removing a handler that is not attached does nothing, so this is safe to call before the
    ''' first AddHandlers.
    ''' </summary>
    Protected Overrides Sub RemoveHandlers()
        RemoveHandler Me.rbtnUseAir.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        RemoveHandler Me.rbtnUseExternal.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        RemoveHandler Me.chkEnabled.CheckedChanged, AddressOf Me.TDMBackupMode_CheckedChanged
        RemoveHandler Me.chkCascaded.CheckedChanged, AddressOf Me.Cascaded_CheckedChanged
        RemoveHandler Me.lstCascaded.ChangeSelected, AddressOf Me.CascadedList_SelectedChanged
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Combines the enable checkbox with the chosen medium. For example, unchecked with Air checked
    ''' gives BackupByAirDisabled, and no radio button checked gives Unknown.
    ''' </summary>
    Friend ReadOnly Property TDMBackupMode() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupMode
        Get
            Dim mode As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.Unknown
            If Me.chkEnabled.Checked Then
                If Me.rbtnUseAir.Checked Then
                    mode = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByAirEnabled
                ElseIf Me.rbtnUseExternal.Checked Then
                    mode = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByExternalEquipmentEnabled
                End If
            Else
                If Me.rbtnUseAir.Checked Then
                    mode = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByAirDisabled
                ElseIf Me.rbtnUseExternal.Checked Then
                    mode = WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BackupByExternalEquipmentDisabled
                End If
            End If

            Return mode
        End Get
    End Property

    ''' <summary>
    ''' Without the cascaded checkbox, the link is always AsLineOnly. With it, the list row decides
    ''' through GetCurrentEndValue.
    ''' </summary>
    Friend ReadOnly Property TDMBackupLinkLocal() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupLinkLocal
        Get
            Dim link As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.Unknown
            If Me.chkCascaded.Checked Then
                link = Me.GetCurrentEndValue(Me.lstCascaded.CurrentState)
            Else
                link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly

            End If

            Return link
        End Get
    End Property
    ''' <summary>
    ''' Mirrors the local link for the far side: AsLineToRepeater locally gives AsRepeaterToLine
    ''' remotely, and any other local value gives AsLineToRepeater. This includes AsLineOnly from a
    ''' checked box with no row chosen.
    ''' </summary>
    Friend ReadOnly Property TDMBackupLinkRemote() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupLinkRemote
        Get
            Dim link As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.Unknown
            If Me.chkCascaded.Checked Then
                If TDMBackupLinkLocal = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineToRepeater Then
                    link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsRepeaterToLine
                Else
                    link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineToRepeater
                End If
            Else
                link = WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks.AsLineOnly

            End If

            Return link
        End Get
    End Property
    Friend Property Supported() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.Supported
        Get
            Return m_isSupported
        End Get
        Set(ByVal Value As Boolean)
            m_isSupported = Value
        End Set
    End Property
    ''' <summary>
    ''' Reflects the state at the last successful ValidatePageData, not the live controls.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsDirty
        Get
            Return m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Always True for this multi-site panel.
    ''' </summary>
    Friend ReadOnly Property IsMulti() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsMulti
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' True when either radio button or the enable checkbox differs from the baseline recorded in
    ''' InitPageData or ResetFlags.
    ''' </summary>
    Friend ReadOnly Property IsTdmBackupModeDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsTdmBackupModeDirty
        Get
            If Me.rbtnUseAir.IsDirty OrElse Me.rbtnUseExternal.IsDirty OrElse _
                Me.chkEnabled.IsDirty Then
                Return True
            End If
            Return False
        End Get
    End Property
    ''' <summary>
    ''' A change in the checkbox counts only when it ends unchecked. Checking it without choosing a
    ''' row is not a link change until the list itself changes.
    ''' </summary>
    Friend ReadOnly Property IsTdmBackupLinkDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsTdmBackupLinkDirty
        Get
            If Me.lstCascaded.IsDirty OrElse (Not Me.chkCascaded.Checked AndAlso Me.chkCascaded.IsDirty) Then
                Return True
            End If
            Return False
        End Get
    End Property

#End Region
End Class
