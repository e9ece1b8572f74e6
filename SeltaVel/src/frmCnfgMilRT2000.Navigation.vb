Option Compare Text
Imports System.Threading
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.LongOperationsMngm
Imports WmuxBusinessLogic.Link
Imports WmuxWizard

Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form
#Region "Members"

#End Region
    ''' <summary>
    ''' The clock timer runs only while tpDTClock is the selected tab. Calling the tick handler
    ''' directly fills the clock display at once instead of after the first interval.
    ''' </summary>
    Private Sub tabsSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabsSite.SelectedIndexChanged
        If Not tmrDTClock.Enabled Then
            If tabsSite.SelectedTab Is tpDTClock Then
                tmrDTClock_Tick(Nothing, Nothing)
                tmrDTClock.Enabled = True
            End If
        Else
            If Not tabsSite.SelectedTab Is tpDTClock Then
                tmrDTClock.Enabled = False
            End If
        End If
    End Sub
    Private Sub btnClearNTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearNTP.Click
        txtDTNTP.Text = "0.0.0.0"
    End Sub
    ''' <summary>
    ''' This forwards each displayed time to the clock dialog while it exists. The label text must
    ''' parse as a date for Convert.ToDateTime.
    ''' </summary>
    Private Sub lblDateTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDateTime.TextChanged
        If m_ClockFrm IsNot Nothing Then
            m_ClockFrm.DT = Convert.ToDateTime(Me.lblDateTime.Text)
        End If
    End Sub
    ''' <summary>
    ''' Stops at the first failing field, in this order: NTP empty, NTP not a valid IP, offset
    ''' empty, offset non-numeric, offset outside the spin control's range. On failure it returns
    ''' False, sets the message and sets the control the caller should focus. The message is cleared
    ''' first, so an exception path returns False with an empty message.
    ''' </summary>
    Private Function isDTCValid(ByRef p_selectedControl As Control, ByRef p_errMessage As String) As Boolean
        Try
            p_errMessage = ""
            If Me.txtDTNTP.Text = "" Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                p_selectedControl = txtDTNTP
                Return False
            ElseIf Me.txtDTNTP.Text <> "0.0.0.0" AndAlso Not CValidateIPs.ValidateOnlyIp(Me.txtDTNTP.Text, p_errMessage, False) Then
                p_selectedControl = txtDTNTP
                Return False
            End If
            'Offset
            If udDTOffset.Text = "" Then
                p_errMessage = GlobalResource.frmCnfgMilRTMsg_FillTheField
                p_selectedControl = udDTOffset
                Return False
            Else
                If GlobalMethods.IsNumeric(udDTOffset.Text) Then
                    Dim offSet As Decimal = Convert.ToDecimal(udDTOffset.Text)
                    ' The range is taken from the spin control itself. For example, with Maximum
                    ' 12 and the text "13", the offset is rejected with the invalid-offset
                    ' message.
                    If offSet > udDTOffset.Maximum Or offSet < udDTOffset.Minimum Then
                        p_errMessage = GlobalResource.frmCnfgMilRTMsg_InvalidOffset
                        p_selectedControl = udDTOffset
                        Return False
                    End If
                Else
                    p_errMessage = GlobalResource.frmCnfgMilRTMsg_InvalidOffset
                    p_selectedControl = udDTOffset
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    Private Sub closeDTCDialog()
        Try
            ' The button is disabled and the dialog disposed only on products that support the
            ' date/time clock. On other products nothing is touched.
            If m_productID.DateTimeClockSupported Then
                Me.btnChangeDateTimeClock.Enabled = False
                If m_ClockFrm IsNot Nothing Then
                    m_ClockFrm.Dispose()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    Private Sub RefreshValues()
        Try
            ' The errors and the reset/resync flags are cleared before the m_blockApply check, so
            ' even a blocked refresh discards them.
            CleanErrors()
            m_Reset = False
            m_Resync = False
            If m_blockApply Then Return
            StartRetrieveDataProgressBar()
            LoadDTClockParameters()
            ' Products with ARA support also request the full basic data. m_needToRefreshData
            ' marks that those results are still to be applied.
            If m_productID.ARASupported Then
                InterruptBLData(GlobalConsts.eBLInterruptTypes.trGetFullBasicData)
                m_needToRefreshData = True
            End If
            m_refreshFailedWasNotified = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Enabling also disables cmdApply, so no changes count as pending after a reload. Disabling
    ''' shows the wait cursor and greys the left panel. The refresh button and menu item follow the
    ''' same state.
    ''' </summary>
    Private Sub EnableForm(ByVal p_enable As Boolean)
        If p_enable Then
            Me.Cursor = Cursors.Default
            Me.pnlLeft.BackColor = SystemColors.Window
            cmdApply.Enabled = False
        Else
            Me.Cursor = Cursors.WaitCursor
            Me.pnlLeft.BackColor = SystemColors.Control
        End If
        Me.Enabled = p_enable
        tbbtnRefresh.Enabled = p_enable
        mnuFileRefresh.Enabled = p_enable

    End Sub

    ''' <summary>
    ''' Menu items reuse the toolbar handler so both paths behave the same. The buzzer items bypass
    ''' it because the buzzer toolbar button only opens a context menu.
    ''' </summary>
    Private Sub menuSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileBackup.Click, mnuFileRefresh.Click, mnuActionsInstallationMode.Click, mnuActionsBuzzerAuto.Click, mnuActionsBuzzerOn.Click, mnuActionsBuzzerOff.Click
        Dim m_sender As MenuItem = CType(sender, MenuItem)
        Dim m_button As ToolBarButton
        Try
            If m_sender Is mnuFileBackup Then
                m_button = Me.tbbtnBackup
            ElseIf m_sender Is mnuFileRefresh Then
                m_button = Me.tbbtnRefresh
            ElseIf m_sender Is mnuActionsBuzzerAuto Then
                BuzzerClicked(GlobalConsts.BuzzerMode.Auto)
                Exit Sub
            ElseIf m_sender Is mnuActionsBuzzerOn Then
                BuzzerClicked(GlobalConsts.BuzzerMode.On)
                Exit Sub
            ElseIf m_sender Is mnuActionsBuzzerOff Then
                BuzzerClicked(GlobalConsts.BuzzerMode.Off)
                Exit Sub
            ElseIf m_sender Is mnuActionsInstallationMode Then
                m_button = tbbtnInstallationMode
            Else
                Exit Sub
            End If
            Navigate(Nothing, New ToolBarButtonClickEventArgs(m_button))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_sender = Nothing
            m_button = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Push-style buttons show as pressed while their action runs and are released in Finally, even
    ''' if the action throws.
    ''' </summary>
    Private Sub Navigate(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbOperations.ButtonClick
        Try
            If e.Button Is Nothing Then Exit Sub

            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = True

            If e.Button Is tbbtnRefresh Then
                RefreshValues()
            ElseIf e.Button Is tbbtnBuzzer Then
                ' The context menu opens just under the button: its left edge and bottom are in
                ' tbOperations coordinates.
                Me.ctxBuzzer.Show(tbOperations, New Point(tbbtnBuzzer.Rectangle.Left, tbbtnBuzzer.Rectangle.Bottom))
            ElseIf e.Button Is tbbtnInstallationMode Then
                ' Every path of InstallationRequired, including the exception path, yields False.
                ' So the pressed state flips after each click, whatever the user answered.
                If Not InstallationRequired() Then tbbtnInstallationMode.Pushed = Not tbbtnInstallationMode.Pushed
            ElseIf e.Button Is tbbtnBackup Then
                BackupData()
            ElseIf e.Button Is tbbtnRestore Then
                Me.ctxRestore.Show(tbOperations, New Point(tbbtnRestore.Rectangle.Left, tbbtnRestore.Rectangle.Bottom))
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If e.Button.Style = ToolBarButtonStyle.PushButton Then e.Button.Pushed = False
        End Try
    End Sub


    ''' <summary>
    ''' Matches by reference, not by text. It returns False if the button has been removed from
    ''' tbOperations.
    ''' </summary>
    Private Function ButtonInToolBar(ByRef tbButton As ToolBarButton) As Boolean
        Try
            Dim result As Boolean = False
            For Each item As ToolBarButton In tbOperations.Buttons
                If item Is tbButton Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Guard order: a blocked apply, an FCC-restricted user (who gets a warning), then local-mode
    ''' permission. Any of these returns without a prompt. On a high-resolution unit with the link
    ''' down, pending frequency edits must be applied or discarded before the installation prompt.
    ''' The prompt's wording depends on the buzzer: Auto or On counts as audible.
    ''' </summary>
    Private Function InstallationRequired() As Boolean
        Try
            Dim msg As String = ""
            Dim installation As Boolean
            Dim currBuzzerMode As GlobalConsts.BuzzerMode = GetBuzzerCurrentState()
            installation = (currBuzzerMode = GlobalConsts.BuzzerMode.Auto OrElse currBuzzerMode = GlobalConsts.BuzzerMode.On)

            If m_blockApply Then
                Return False
            ElseIf LocalProductId.IsFCCRestrictedUser Then
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_RestrictedOperation, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            ElseIf Not CanContinueInLocalMode() Then
                Return False
            End If

            If BasicDataObj.LinkStatus = GlobalConsts.eLinkStatus.linkDown AndAlso LocalProductId.IsHighResolution Then
                If m_ctlBRSConfig IsNot Nothing Then
                    ' AndAlso binds tighter than OrElse. So this reads as (BRS supported and BRS
                    ' valid) or (BRS not supported and plain valid), and the check matches the
                    ' product type.
                    If Not (LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSValid OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsValid) Then
                        Return False
                    End If
                    If LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSDirty OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsDirty Then 'need aply new data
                        msg &= GlobalResource.frmCnfgMilRTMsg_FrequencyChanged
                        ' Yes writes the edited values and raises the changed handler. No reloads
                        ' the stored data and checks validity again. Cancel aborts.
                        Select Case MessageBox.Show(msg, GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                            Case Windows.Forms.DialogResult.Yes
                                If LocalProductId.BRSSupported Then
                                    SetBRSValues()
                                Else
                                    SetHRValues()
                                End If
                                m_ctlBRSConfig_Changed()

                            Case Windows.Forms.DialogResult.No
                                InitHRData()
                                If Not (LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsBRSValid OrElse Not LocalProductId.BRSSupported AndAlso m_ctlBRSConfig.IsValid) Then Return False
                            Case Windows.Forms.DialogResult.Cancel
                                Return False
                        End Select
                    End If

                End If
                If m_ctlBRSConfig IsNot Nothing Then
                    ' The division yields a Double that is padded to four integer digits. For
                    ' example, an AirFrequency of 900000 gives "0900.00".
                    Dim minFrequency As String = String.Format("{0:0000.00}", Convert.ToDouble(m_ctlBRSConfig.AirFrequency / 1000))
                    msg = String.Format(GlobalResource.frmCnfgMilRTMsg_EnterInstallAt, minFrequency)
                Else
                    msg = GlobalResource.frmCnfgMilRTMsg_EnterInstall
                End If

            Else
                msg = GlobalResource.frmCnfgMilRTMsg_EnterInstall
            End If
            ' With the buzzer muted, Yes first switches it to Auto and No enters installation mode
            ' with the buzzer left muted. With the buzzer audible, only a Yes/No confirmation is
            ' asked.
            If Not installation Then
                Select Case MessageBox.Show((msg & System.Environment.NewLine & System.Environment.NewLine & WmuxCommonCS.GlobalResource.frmCnfgMilRTMsg_BuzzerMuted), GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    Case Windows.Forms.DialogResult.Yes
                        SetBuzzerState(GlobalConsts.BuzzerMode.Auto)
                        Me.MoveToInstallationMode()
                    Case Windows.Forms.DialogResult.No
                        Me.MoveToInstallationMode()
                    Case Windows.Forms.DialogResult.Cancel
                        Return False
                End Select
            ElseIf MessageBox.Show((msg & System.Environment.NewLine & GlobalResource.genMsg_IF_CONTINUE), GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Me.MoveToInstallationMode()
            Else
                Return False
            End If
            Return False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Cancelling every collapse keeps the navigation tree fully expanded.
    ''' </summary>
    Private Sub tvwNavigation_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwNavigation.BeforeCollapse
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Removes the first node whose text matches, found depth-first. If none is found, it falls
    ''' through and returns the default False.
    ''' </summary>
    Private Function RemoveNode(ByVal Text As String) As Boolean
        Try
            Dim nodeForRemove As TreeNode = FindNode(Text, tvwNavigation.Nodes)
            If nodeForRemove IsNot Nothing Then
                tvwNavigation.Nodes.Remove(nodeForRemove)
                nodeForRemove = Nothing
                Return True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Pre-order depth-first search that returns the first match. A parent is tested before its
    ''' children, and earlier siblings' subtrees are searched before later siblings. Because of
    ''' Option Compare Text, the match is case-insensitive.
    ''' </summary>
    Private Function FindNode(ByVal Text As String, ByRef nodes As TreeNodeCollection) As TreeNode
        Try

            For Each node As TreeNode In nodes
                If node.Text = Text Then
                    Return node
                ElseIf node.Nodes.Count > 0 Then
                    Dim n As TreeNode = FindNode(Text, node.Nodes)
                    If n IsNot Nothing Then
                        Return n
                    End If
                End If
            Next
            Return Nothing
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return Nothing
        End Try
    End Function
    Private Sub CleanErrors()
        Try
            ' The walk runs over copies and skips ErrorProvider's icons: under Mono, SetError adds an
            ' icon control beside the control it is given.
            For Each tab As TabPage In tabsSite.TabPages
                For Each ctrl As Control In tab.Controls.Cast(Of Control)().ToArray()
                    ' Only leaf controls get their error cleared. Containers are recursed into
                    ' rather than cleared themselves.
                    If ctrl.Controls.Count > 0 Then
                        CleanInnerControlsErrors(ctrl)
                    ElseIf ctrl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                        epCfg.SetError(ctrl, "")
                    End If

                Next
            Next
            ' These indicators sit outside the tab-page walk, so they are cleared explicitly.
            setCBWErrorIcon("")
            setMIRErrorIcon("")
            epCfg.SetError(optODUModeBridge, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Applies the same leaf-only and ErrorProvider-skip rule as CleanErrors, recursively, over a
    ''' copy of the child list.
    ''' </summary>
    Private Sub CleanInnerControlsErrors(ByRef p_control As Control)
        For Each ctrl As Control In p_control.Controls.Cast(Of Control)().ToArray()
            If ctrl.Controls.Count > 0 Then
                CleanInnerControlsErrors(ctrl)
            ElseIf ctrl.GetType().DeclaringType IsNot GetType(ErrorProvider) Then
                epCfg.SetError(ctrl, "")
            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns True only when the ODU's current bandwidth is among the listed values, or on
    ''' high-resolution products, which have no combo box. If the ODU reference is Nothing, it
    ''' returns False without changing visibility, but the range tooltip is still adjusted.
    ''' </summary>
    Private Function loadCBWValues() As Boolean
        Try
            Dim status As Boolean = False
            Dim channelBandwidths As List(Of CCBWItemWrapper)
            Dim currentBWValue As Integer = 0

            If m_productID.IsHighResolution Then 'There is no combo box in this version
                Return True
            End If
            If m_productID.CBWSupported Then
                If m_ODUReflectionObjRef IsNot Nothing Then
                    'ODU
                    lblCBWName.Visible = True
                    channelBandwidths = m_ODUReflectionObjRef.AvailableChannelBandwidths
                    currentBWValue = m_ODUReflectionObjRef.CurrentChannelBandwidthValue

                    ' The ODU value is divided by 1000. Assigning the Double result to an Integer
                    ' rounds half to even: 20000 becomes 20, and 12500 becomes 12.
                    currentBWValue = currentBWValue / 1000

                    ' The combo is refilled only when the ODU reports bandwidths. An empty or
                    ' missing list leaves the previous items in place.
                    If channelBandwidths IsNot Nothing AndAlso channelBandwidths.Count > 0 Then
                        If cmbCBWValues.Items.Count > 0 Then
                            cmbCBWValues.Items.Clear()
                        End If
                        For i As Integer = 0 To channelBandwidths.Count - 1
                            Dim value As Integer = channelBandwidths.Item(i).CBWValue
                            If GlobalMethods.IsNumeric(value) Then
                                cmbCBWValues.Items.Add(value)
                            End If
                        Next
                    End If

                    ' The items were added as Integer, so Contains and SelectedItem compare the
                    ' Integer currentBWValue by value.
                    If cmbCBWValues.Items IsNot Nothing AndAlso cmbCBWValues.Items.Contains(currentBWValue) Then
                        cmbCBWValues.SelectedItem = currentBWValue
                        Me.lblCBWValue.Text = currentBWValue.ToString()
                        status = True
                    End If

                    ' The combo is shown only when there is a real choice (more than one
                    ' bandwidth). Otherwise the fixed value is shown in the label.
                    If m_ODUReflectionObjRef.AvailableChannelBandwidths IsNot Nothing AndAlso m_ODUReflectionObjRef.AvailableChannelBandwidths.Count > 1 Then
                        cmbCBWValues.Visible = True
                        lblCBWValue.Visible = False
                    Else
                        cmbCBWValues.Visible = False
                        lblCBWValue.Visible = True
                    End If
                End If
                AdjustRangeTooltip(udSpecific)
            Else
                ' Products without CBW support hide the name, the combo and the label.
                cmbCBWValues.Visible = False
                lblCBWValue.Visible = False
                lblCBWName.Visible = False
                status = False
            End If

            Return status
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

End Class
