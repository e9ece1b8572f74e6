' Drives a performance-monitoring window where the user picks a site (local or remote), one
' interface from a tree of supported services and their ports or trunks, and a reporting interval,
' then asks for data that an asynchronous model object loads into the list view. The model is
' created in Load and raises events for link-status changes, failures and finished queries. Each
' handler re-posts itself to the UI thread with BeginInvoke before it touches any control.
' CriteriaSupported builds the tree from what the model reports for the chosen site, while
' tvwInterface_AfterCheck and Query2Criteria write the user's choice into myCriteria before it
' goes to GetPMPacketsAsynch. Window bounds and pane width are read from the registry in the
' constructor and written back on closing, and Option Compare Text makes every string = and <>
' test and every string Select Case below case-insensitive.
Option Compare Text

Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalConsts
Imports System.Text
Imports System.IO
Imports System.Math
Imports System.Windows.Forms
Imports WmuxCommonCS.GlobalConsts.eLinkStatus

Public Class frmPerformanceMonitor1000

    ''' <summary>
    ''' Starts at the user's Personal folder and is replaced by the directory of each file Save2File
    ''' writes, so the next save dialog opens where the last one saved.
    ''' </summary>
    Dim m_Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    ''' <summary>
    ''' Model that runs the queries and fills LvwPM; its UpdatedInterfacesTableEvent, Failed and
    ''' SucceedPM events are handled below and may arrive on a non-UI thread.
    ''' </summary>
    Dim WithEvents m_PMManager As CPMModelBase
    ''' <summary>
    ''' The query being built: the service, port or trunk come from the tree, and the site and
    ''' interval from the radio buttons. Its IsDirty flag is set when the selection changes and
    ''' cleared when a response arrives.
    ''' </summary>
    Dim myCriteria As New PMCriteria1000
    ''' <summary>
    ''' Owner-drawn status-bar panel created in Load; its ProgressBar is handed to the model so the
    ''' model can report query progress.
    ''' </summary>
    Private pbQuery As StatusBarProgressPanel
    ''' <summary>
    ''' Filled by m_PMManager.SupportedCriteria with the services, Ethernet ports and trunks the
    ''' selected site offers; CriteriaSupported reads its bit flags to decide which tree nodes to
    ''' create.
    ''' </summary>
    Private SupportedCriteria As PMCriteriaBase = New PMCriteria1000
#Region " TDM trunks "
    ''' <summary>
    ''' Node keys for the eight TDM trunk children; tvwInterface_AfterCheck matches a node's Name
    ''' against them to set myCriteria.Trunks.
    ''' </summary>
    Private Const TDM_ONE = "1st Trunk"
    Private Const TDM_TWO = "2nd Trunk"
    Private Const TDM_THREE = "3rd Trunk"
    Private Const TDM_FOUR = "4th Trunk"
    Private Const TDM_FIVE = "5th Trunk"
    Private Const TDM_SIX = "6th Trunk"
    Private Const TDM_SEVEN = "7th Trunk"
    Private Const TDM_EIGHT = "8th Trunk"
#End Region

#Region " Services Supported "
    ''' <summary>
    ''' Keys of the top-level service nodes, matched against the parent or top-level node's Name to
    ''' set myCriteria.Services.
    ''' </summary>
    Private Const AIR = "Air"
    Private Const TDM = "TDM"
    Private Const ETHERNET = "Ethernet"
    ''' <summary>
    ''' Keys of the Ethernet child nodes, mapped in tvwInterface_AfterCheck to the eEthPorts values.
    ''' </summary>
    Private Const ETH_PORT_ONE = "Port #1"
    Private Const ETH_PORT_TWO = "Port #2"
    Private Const SFP_PORT = "SFP"
    Private Const ODU_PORT = "ODU"
#End Region

#Region " File Extensions "
    ''' <summary>
    ''' Default extension added by the save dialog when the user types a name without one.
    ''' </summary>
    Private Const REPORT_FILE_EXTENSION = "csv"
#End Region

#Region " Dialogs and delegates "

    ''' <summary>
    ''' Non-Nothing only while the threshold dialog is open; m_PMManager_Failed checks it so that it
    ''' does not show its message and close the form under an open modal dialog.
    ''' </summary>
    Private PMTrheshold As frmThresholds1000
    ''' <summary>
    ''' Keeps the delegate that links sbMain.DrawItem to the progress panel's drawing routine.
    ''' </summary>
    Private StatusBarEvent As StatusBarDrawItemEventHandler
    ''' <summary>
    ''' Last link status that was applied to the controls; starts at 0 so that the first status
    ''' report that differs from it is applied.
    ''' </summary>
    Private PreviousStatus As GlobalConsts.eLinkStatus = 0
    ''' <summary>
    ''' Set when a local failure has already been reported to the user; cleared again when a status
    ''' from the first (fully ready) group arrives, which allows one message per disconnection.
    ''' </summary>
    Private m_LinkDisconnection As Boolean = False

#End Region

#Region "Performance Monitor Manager"

    ''' <summary>
    ''' Signature used to re-post the status handler to the UI thread with BeginInvoke.
    ''' </summary>
    Private Delegate Sub SynchUpdatedLink(ByVal LinkStatus As GlobalConsts.eLinkStatus, ByVal p_forceUpdate As Boolean)
    ''' <summary>
    ''' Convenience overload that applies a status without forcing; ByRef makes no difference here
    ''' because the value is only passed on.
    ''' </summary>
    Private Sub PMManager_UpdatedInterfacesTable(ByRef LinkStatus As GlobalConsts.eLinkStatus)
        PMManager_UpdatedInterfacesTable(LinkStatus, False)
    End Sub
    ''' <summary>
    ''' Applies a link status to the form: it decides which site radios, menus and toolbar buttons
    ''' are usable, refreshes the interface tree for the checked site and updates the site names
    ''' shown on the radios.
    ''' </summary>
    Private Sub PMManager_UpdatedInterfacesTable(ByVal LinkStatus As GlobalConsts.eLinkStatus, ByVal p_forceUpdate As Boolean) Handles m_PMManager.UpdatedInterfacesTableEvent
        Try
            ' The site names are read before the thread check, so a call that gets re-posted still
            ' reads them once on the calling thread.
            Dim sLocalSite As String = Link.LocalSiteReflector.Name
            Dim sRemoteSite As String = Link.RemoteSiteReflector.Name

            ' Controls may only be touched on the UI thread. BeginInvoke queues this same method
            ' with the same arguments, and this call returns without applying anything.
            If Me.InvokeRequired Then
                Me.BeginInvoke(New frmPerformanceMonitor1000.SynchUpdatedLink(AddressOf Me.PMManager_UpdatedInterfacesTable), New Object() {LinkStatus, p_forceUpdate})
                Exit Sub
            End If
            ' A repeated status is ignored unless p_forceUpdate is set, which keeps every periodic
            ' report from rebuilding the tree and resetting the selection.
            If PreviousStatus <> LinkStatus OrElse p_forceUpdate Then
                ' Allow operations only for interfaces managed by communities
                Select Case LinkStatus
                    ' Statuses in which both sites respond: both radios are enabled, the tree is
                    ' rebuilt for whichever site is checked, and upload and threshold editing are
                    ' allowed.
                    Case eLinkStatus.Ready, _
                        eLinkStatus.ToRfOff, _
                        eLinkStatus.ToRfOn, _
                        eLinkStatus.ToTpIGECAligned, _
                        eLinkStatus.ToTpModemAligned, _
                        eLinkStatus.ToTpRegistrationDone, _
                        eLinkStatus.ToTpSNMPcommunication

                        pnlQuery.Enabled = True
                        m_LinkDisconnection = False
                        rbtSiteLocal.Enabled = True

                        ' Passing bUI = True makes CriteriaSupported rebuild the tree even when
                        ' the model reports nothing supported for that site.
                        If rbtSiteLocal.Checked Then
                            Me.CriteriaSupported(GlobalConsts.eCommunityType.Local, True)
                        Else
                            Me.CriteriaSupported(GlobalConsts.eCommunityType.Remote, True)
                        End If

                        ' A real local name replaces the tag. An empty or not-responding name
                        ' keeps the tag already there, and the generic label is used only when no
                        ' tag was ever set.
                        If sLocalSite <> "" And sLocalSite <> GlobalConsts.WmuxNotResponding Then
                            rbtSiteLocal.Tag = sLocalSite
                        Else
                            If CStr(rbtSiteLocal.Tag) = "" Then
                                rbtSiteLocal.Tag = genTxt_LocalSite
                            End If
                        End If
                        rbtSiteRemote.Enabled = True
                        ' Unlike the local site, the remote tag falls back to the generic label at
                        ' once whenever no usable remote name is reported.
                        If sRemoteSite <> "" And sRemoteSite <> GlobalConsts.WmuxNotResponding Then
                            rbtSiteRemote.Tag = sRemoteSite
                        Else
                            rbtSiteRemote.Tag = genTxt_RemoteSite
                        End If

                        Me.mnuFileUpload.Enabled = True
                        Me.tbbUpload.Enabled = True
                        Me.tbbThreshold.Enabled = True
                        Me.mnuConfigurationThreshold.Enabled = True

                    ' Statuses in which only the local site can be queried: the remote radio is
                    ' disabled, and the local radio is forced on if the remote one was checked.
                    Case eLinkStatus.ToTpConnecting, eLinkStatus.ToTpSwdpCommunication, eLinkStatus.ToTpWaitInt, eLinkStatus.ToRfUp, _
                        eLinkStatus.Unknown, eLinkStatus.RecoveringSXU, _
                        eLinkStatus.RemotePMClear
                        pnlQuery.Enabled = True
                        rbtSiteLocal.Enabled = True
                        If rbtSiteLocal.Checked Then
                            Me.CriteriaSupported(GlobalConsts.eCommunityType.Local, True)
                        Else
                            ' Setting Checked raises rbtSiteLocal_CheckedChanged, which rebuilds
                            ' the tree for the local site, so no explicit CriteriaSupported call
                            ' is needed here.
                            rbtSiteLocal.Checked = True
                        End If

                        If sLocalSite <> "" And sLocalSite <> GlobalConsts.WmuxNotResponding Then
                            rbtSiteLocal.Tag = sLocalSite
                        Else
                            If CStr(rbtSiteLocal.Tag) = "" Then
                                rbtSiteLocal.Tag = genTxt_LocalSite
                            End If
                        End If
                        rbtSiteRemote.Enabled = False
                        If sRemoteSite <> "" And sRemoteSite <> GlobalConsts.WmuxNotResponding Then
                            rbtSiteRemote.Tag = sRemoteSite
                        Else
                            rbtSiteRemote.Tag = genTxt_RemoteSite
                        End If

                        Me.mnuFileUpload.Enabled = True
                        Me.tbbUpload.Enabled = True
                        Me.tbbThreshold.Enabled = True
                        Me.mnuConfigurationThreshold.Enabled = True

                    ' Statuses with no usable link: site selection, upload and threshold editing
                    ' are all disabled until a later status re-enables them.
                    Case eLinkStatus.NoConnection, eLinkStatus.Faulty, eLinkStatus.ToTpFault
                        pnlQuery.Enabled = False
                        rbtSiteLocal.Enabled = False
                        rbtSiteRemote.Enabled = False
                        Me.mnuFileUpload.Enabled = False
                        Me.tbbUpload.Enabled = False
                        Me.tbbThreshold.Enabled = False
                        Me.mnuConfigurationThreshold.Enabled = False
                End Select

                ' The site tags may have changed above, so the radio captions and tooltips are
                ' refreshed from them.
                Me.SetSiteNames()
                Me.EnableForm(True)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' PreviousStatus is recorded in Finally, so a status that threw while being applied is
            ' not applied again. It is only reapplied when the status changes or p_forceUpdate is
            ' set. A call that re-posted itself to the UI thread leaves it to that call.
            If Not Me.InvokeRequired Then PreviousStatus = LinkStatus
        End Try
    End Sub

    ''' <summary>
    ''' Blocks or releases the toolbar and the query pane together and shows a wait cursor while
    ''' they are blocked; an upload uses it to stop further input until its response arrives.
    ''' </summary>
    Private Sub EnableForm(ByVal p_enable As Boolean)
        If p_enable Then Me.Cursor = Cursors.Default Else Me.Cursor = Cursors.WaitCursor
        Me.tbMain.Enabled = p_enable
        Me.pnlQuery.Enabled = p_enable
    End Sub
    ''' <summary>
    ''' Signature used to re-post the failure handler to the UI thread.
    ''' </summary>
    Private Delegate Sub SynchPMManager_Failed(ByVal Community As GlobalConsts.eCommunityType, ByVal queryStage As GlobalConsts.eQueryStages)
    ''' <summary>
    ''' Reacts to a failed query. A local failure disables the form and, once per disconnection,
    ''' tells the user and closes the window. A remote failure only disables the remote site and may
    ''' warn the user.
    ''' </summary>
    Private Sub m_PMManager_Failed(ByVal Community As GlobalConsts.eCommunityType, ByVal queryStage As GlobalConsts.eQueryStages) Handles m_PMManager.Failed
        Try

            If Me.InvokeRequired Then
                Me.BeginInvoke(New frmPerformanceMonitor1000.SynchPMManager_Failed(AddressOf Me.m_PMManager_Failed), New Object() {Community, queryStage})
                Exit Sub
            End If

            If Community = GlobalConsts.eCommunityType.Local Then
                ' Storing NoConnection makes the next status report that differs from it pass the
                ' change test in PMManager_UpdatedInterfacesTable, so recovery is applied.
                PreviousStatus = eLinkStatus.NoConnection
                'Again is out off order link, should not respond to messages and only be cleared upon manual disconnection.
                If rbtSiteLocal.Checked Then
                    ' Upload and thresholds are blocked only when the local site is the one
                    ' selected, because a remote query would not use the local agent.
                    mnuFileUpload.Enabled = False
                    tbbUpload.Enabled = False
                    Me.tbbThreshold.Enabled = False
                    Me.mnuConfigurationThreshold.Enabled = False
                End If

                If Community = GlobalConsts.eCommunityType.Local Then
                    pnlQuery.Enabled = False
                ElseIf Community = GlobalConsts.eCommunityType.Remote Then
                    With rbtSiteRemote
                        .Enabled = False
                        If CStr(.Tag) = "" Then .Text = genTxt_RemoteSite
                    End With
                End If
                ' The message appears once per disconnection and never while the threshold dialog
                ' is open, since closing the form under that modal dialog is avoided.
                If Not m_LinkDisconnection AndAlso PMTrheshold Is Nothing Then
                    m_LinkDisconnection = True
                    ' m_DuringMessage is Shared, so only one of these message boxes is open at a
                    ' time across all instances of this form.
                    If Not m_DuringMessage Then
                        m_DuringMessage = True
                        MessageBox.Show(Me, frmPerformanceMonitorMsg_LocalNotResponding, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        m_DuringMessage = False
                        ' The window closes after the user acknowledges the message; it does not
                        ' wait for the link to recover.
                        Me.Close()
                    End If
                End If
            Else
                ' Allow operations only for Interfaces Managed by communities
                rbtSiteRemote.Enabled = False
                ' A failure during the stage that refreshes the current packet is not reported, so
                ' repeated current-interval polls do not raise a dialog each time.
                If queryStage <> GlobalConsts.eQueryStages.GetupdateCurrentpacket AndAlso Not m_DuringMessage Then
                    m_DuringMessage = True
                    MessageBox.Show(Me, frmPerformanceMonitorMsg_ProblemRemoteInterfaces, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    m_DuringMessage = False
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Delegate Sub SynchPMManager_DataResponse(ByVal p_succeed As Boolean)
    ''' <summary>
    ''' Called when a query finishes, whether or not all data arrived: it unblocks the form, enables
    ''' Save and Clear, and restores the tree colour that was grayed when the upload started.
    ''' </summary>
    Private Sub PMManager_DataResponse(ByVal p_succeed As Boolean) Handles m_PMManager.SucceedPM
        Try
            If Me.InvokeRequired Then
                Me.BeginInvoke(New frmPerformanceMonitor1000.SynchPMManager_DataResponse(AddressOf Me.PMManager_DataResponse), New Object() {p_succeed})
                Exit Sub
            End If
            ' Undoes the EnableForm(False) done when the upload button was handled.
            EnableForm(True)
            Me.mnuFileSave.Enabled = True
            Me.tbbSave.Enabled = True
            Me.mnuFileClear.Enabled = True
            Me.tbbClear.Enabled = True
            Me.tvwInterface.ForeColor = SystemColors.WindowText

            ' The current selection now matches the data shown, so later tree clicks start marking
            ' the criteria dirty again.
            myCriteria.IsDirty = False

            ' Partial data stays in the list; the user is only told that some of it could not be
            ' retrieved.
            If p_succeed = False Then
                If Not m_DuringMessage Then
                    m_DuringMessage = True
                    MessageBox.Show(Me, frmPMFailedToRetrieveSomeData, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    m_DuringMessage = False
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Form Setup"
    ''' <summary>
    ''' Sets the localized captions, adds the progress panel, creates the model that fits the
    ''' connected products, sizes the pane for the screen font and selects the local site, which
    ''' builds the interface tree.
    ''' </summary>
    Private Sub frmPerformanceMonitor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.xpSite.CaptionText = frmActiveAlarmsTxt_tbtnLocations
            Me.xpService.CaptionText = frmHistoryEventsTxt_colInterface
            Me.xpInterval.CaptionText = frmPerformanceMonitorTxt_xpInterval
            ' set toolbarbuttons captions
            Me.tbbUpload.ToolTipText = pmTxtgetDataTooltip
            Me.tbbSave.ToolTipText = genTxt_SaveToFile
            Me.tbbClear.ToolTipText = genTxtClear
            Me.tbbThreshold.ToolTipText = pmTxtEditThresholdsTooltip
            Me.tbbPane.ToolTipText = pmTxtEditSelectionPaneTooltip
            Me.tbbClose.ToolTipText = genTxt_tbtnClose

            ' The progress panel is owner-drawn, so the status bar's DrawItem event is routed to
            ' the panel's own handler to paint its ProgressBar.
            pbQuery = New StatusBarProgressPanel
            pbQuery.Style = StatusBarPanelStyle.OwnerDraw
            StatusBarEvent = AddressOf pbQuery.ParentDrawItemHandler
            AddHandler sbMain.DrawItem, StatusBarEvent
            ' Panel order counts: index 1 is the panel that LvwPM_SelectedIndexChanged writes the
            ' selected item's text into.
            sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpReport, Me.sbpLine, pbQuery})
            ' The progress bar stays hidden until the model shows it during a query.
            pbQuery.ProgressBar.Visible = False

            Try
                ' When either site supports the TDMBackup feature the extended model is used; both
                ' models take the same list, progress bar and owning form.
                If TDMActiveSecondsSupported Then
                    m_PMManager = New CPerformanceMonitorModel1000Ext(Me.LvwPM, pbQuery.ProgressBar, Me)
                Else
                    m_PMManager = New CPerformanceMonitorModel1000(Me.LvwPM, pbQuery.ProgressBar, Me)
                End If
                ' CriteriaSupported returns False only when it caught an exception, so the form
                ' disposes of itself only when the model cannot be queried at all.
                If Not CriteriaSupported(GlobalConsts.eCommunityType.Local, False) Then
                    Me.Dispose()
                    Exit Sub
                End If

                ttTooltip.SetToolTip(lblReport, lblReport.Text)

                ' Row height follows the system font size so that the tree nodes are not clipped
                ' with large fonts.
                If IsScreenFontSmall() Then
                    tvwInterface.ItemHeight = 16
                Else
                    tvwInterface.ItemHeight = 20
                End If
                ' The pane is made 10 pixels wider than its scroll area so that content of that
                ' minimum width fits without a horizontal scroll bar.
                pnlQuery.Width = pnlQuery.AutoScrollMinSize.Width + 10
                ' With large fonts the site group and its radios and separators grow by a quarter,
                ' for example a height of 40 becomes 50 after CInt rounding.
                If Not IsScreenFontSmall() Then
                    xpSite.Height = CInt(xpSite.Height * 1.25)
                    rbtSiteLocal.Height = CInt(rbtSiteLocal.Height * 1.25)
                    rbtSiteRemote.Height = CInt(rbtSiteRemote.Height * 1.25)
                    pnlSiteSep1.Height = CInt(pnlSiteSep1.Height * 1.25)
                    pnlSiteSep2.Height = CInt(pnlSiteSep2.Height * 1.25)
                End If

                LvwPM.SmallImageList = ilIntegrity
                ' Checking the local radio raises rbtSiteLocal_CheckedChanged when it was not
                ' already checked, which fills the tree for the local site.
                rbtSiteLocal.Checked = True
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

            ' Runs even if setup above failed, so whatever site tags are set show up on the
            ' radios.
            Me.SetSiteNames()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the layout and the model's table settings before the window goes away.
    ''' </summary>
    Private Sub frmPerformanceMonitor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            SetPersistency()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the model's table settings and the window layout under the \PM\ registry subkey,
    ''' where GetPersistency reads them on the next open.
    ''' </summary>
    Private Sub SetPersistency()
        Try
            ' The model stores its own table layout before the window values are written.
            m_PMManager.SetPersistencyTable()
            ' The window state is stored as its integer enum value, which GetPersistency converts
            ' back with CType.
            SetRegistryValues("windowstate", CStr(CInt(Me.WindowState)), "\PM\")
            ' A maximized window keeps the last stored normal bounds, so restoring it later does
            ' not turn the maximized size into the normal size.
            If Not Me.WindowState = FormWindowState.Maximized Then
                SetRegistryValues("width", CStr(Me.Width), "\PM\")
                SetRegistryValues("height", CStr(Me.Height), "\PM\")
                SetRegistryValues("left", CStr(Me.Left), "\PM\")
                SetRegistryValues("top", CStr(Me.Top), "\PM\")
            End If
            ' Pane width is saved in every window state.
            SetRegistryValues("Pane", CStr(Me.pnlQuery.Width), "\PM\")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Menu item and toolbar operations"
    ''' <summary>
    ''' Resets the layout to fixed defaults and saves it at once.
    ''' </summary>
    Private Sub mnuViewDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDefaults.Click
        Try
            Me.DefaultValues()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each File and Configuration menu item goes through ToolbarClick, so a menu item does nothing
    ''' while its toolbar button or the whole toolbar is disabled.
    ''' </summary>
    Private Sub mnuFileClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClear.Click
        Try
            ToolbarClick(Me.tbbClear)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuFileUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileUpload.Click
        Try
            ToolbarClick(Me.tbbUpload)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Try
            ToolbarClick(Me.tbbSave)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuConfigurationThreshold_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigurationThreshold.Click
        Try
            ToolbarClick(Me.tbbThreshold)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the query pane from the menu and keeps the Pane toolbar button's pushed state in
    ''' step with the menu check.
    ''' </summary>
    Private Sub mnuViewPane_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewPane.Click
        Try
            Me.mnuViewPane.Checked = Not Me.mnuViewPane.Checked
            Me.tbbPane.Pushed = Me.mnuViewPane.Checked
            Me.pnlQuery.Visible = Me.tbbPane.Pushed
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuFileClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        Try
            ToolbarClick(Me.tbbClose)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub mnuAppHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
        Try
            HelpUtility.ShowContextHelp(Me, False)
        Catch ex As Exception
            ' Any failure to open help is shown with the help file path so the user can see which
            ' file was missing.
            MessageBox.Show(Me, frmMDIMsg_CannotOpenFile & Environment.NewLine & HelpUtility.HelpPath, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the second column of the first selected result in the status bar; GotFocus is handled
    ''' too, so the text reappears when the list regains focus.
    ''' </summary>
    Private Sub LvwPM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPM.SelectedIndexChanged, LvwPM.GotFocus
        Try
            If Me.LvwPM.SelectedItems.Count > 0 Then
                Me.sbMain.Panels(1).Text = LvwPM.SelectedItems(0).SubItems(1).Text
            Else
                Me.sbMain.Panels(1).Text = ""
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the status-bar text that LvwPM_SelectedIndexChanged set while the list had focus.
    ''' </summary>
    Private Sub LvwPM_Focus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LvwPM.LostFocus
        Try
            Me.sbMain.Panels(1).Text = ""
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Single dispatcher for toolbar buttons and, through ToolbarClick, for the matching menu
    ''' items; a button is acted on only if it is enabled.
    ''' </summary>
    Private Sub tbMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
        Try

            ' Clearing empties the results and disables Save and Clear until the next successful
            ' response enables them again.
            If e.Button Is tbbClear AndAlso tbbClear.Enabled Then
                Me.LvwPM.Items.Clear()
                mnuFileSave.Enabled = False
                tbbSave.Enabled = False
                Me.mnuFileClear.Enabled = False
                Me.tbbClear.Enabled = False
            ElseIf e.Button Is Me.tbbUpload AndAlso Me.tbbUpload.Enabled Then
                Try

                    ' Gray text shows that the tree is locked until PMManager_DataResponse sets it
                    ' back to WindowText.
                    tvwInterface.ForeColor = SystemColors.InactiveCaptionText
                    Me.EnableForm(False)
                    ' For current-interval queries the UI thread spins until at least one second
                    ' has passed since the previous wait ended, which spaces repeated current-data
                    ' requests.
                    If myCriteria.Interval = CPMModelBase.eIntervalType.itCurrent Then
                        ' A Static local keeps its value between clicks and is set only the first
                        ' time this line runs, so the very first current-interval upload also
                        ' waits one second.
                        Static sw As DateTime = Date.Now
                        Do
                            Dim tEnd As DateTime = Date.Now
                            Dim diff As TimeSpan = tEnd.Subtract(sw)
                            If diff.TotalSeconds >= 1 Then
                                Exit Do
                            End If
                        Loop
                        ' The timestamp is taken after the wait, so the next current-interval
                        ' upload measures its second from here.
                        sw = Date.Now
                    End If

                    ' Snapshot of the criteria taken before Query2Criteria rewrites the site and
                    ' interval from the radio buttons.
                    Dim xCriteria As New PMCriteria1000
                    myCriteria.CopyTo(xCriteria)

                    ' The report caption without headings also becomes the suggested file name in
                    ' Save2File.
                    sbpReport.Text = Me.MyCaption(False)
                    ' Copies the site and interval radios into myCriteria; the tree selection was
                    ' already stored by tvwInterface_AfterCheck.
                    Me.Query2Criteria()

                    Dim bDirty As Boolean
                    If myCriteria.IsDirty Then
                        bDirty = True
                    Else
                        bDirty = Not myCriteria.CompareTo(xCriteria)
                    End If

                    Dim interval As CPMModelBase.eIntervalType = myCriteria.Interval

                    Dim count As Integer = LvwPM.Items.Count
                    sbMain.Panels(1).Text = ""
                    ' Returns before the data arrives; the model raises SucceedPM or Failed when
                    ' it is done.
                    m_PMManager.GetPMPacketsAsynch(myCriteria)

                Catch ex As Exception
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                End Try

            ElseIf e.Button Is Me.tbbPane Then
                ' The toolbar button's pushed state drives both the menu check and the pane's
                ' visibility.
                Me.mnuViewPane.Checked = Me.tbbPane.Pushed
                Me.pnlQuery.Visible = Me.tbbPane.Pushed
            ElseIf e.Button Is Me.tbbThreshold And Me.tbbThreshold.Enabled Then
                Try
                    Dim CommunityType As GlobalConsts.eCommunityType = GlobalConsts.eCommunityType.Remote
                    Dim SiteName As String = rbtSiteRemote.Text
                    If rbtSiteLocal.Checked Then
                        CommunityType = GlobalConsts.eCommunityType.Local
                        SiteName = rbtSiteLocal.Text
                    End If
                    ' The dialog receives the model cast to CPerformanceMonitorModel1000, so the
                    ' model created in Load must be of that type for this cast to succeed.
                    PMTrheshold = New frmThresholds1000(CType(m_PMManager, CPerformanceMonitorModel1000), CommunityType, SiteName)
                    ' The dialog is modal, and PMTrheshold stays set for as long as it is open.
                    PMTrheshold.ShowDialog()
                    PMTrheshold.Dispose()
                    PMTrheshold = Nothing
                Catch ex As Exception
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Finally
                    ' Disposes of the dialog if an exception left it assigned, and then clears the
                    ' field so failure handling works again.
                    If PMTrheshold IsNot Nothing Then PMTrheshold.Dispose()
                    PMTrheshold = Nothing
                End Try
            ElseIf e.Button Is Me.tbbClose Then
                ' Closing raises the Closing handler, which saves the layout.
                Me.Close()
            ElseIf e.Button Is Me.tbbSave And Me.tbbSave.Enabled Then
                Try
                    ' The Save button is enabled only after a response, so there is data for
                    ' Save2File to write.
                    Save2File()
                Catch ex As Exception
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                End Try
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moving the splitter changes the radios' width, so their captions are truncated again to fit.
    ''' </summary>
    Private Sub Splitter3_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter3.SplitterMoved
        SetSiteNames()
    End Sub

    ''' <summary>
    ''' Copies each site radio's Tag into its caption, cut to fit the current width, and into its
    ''' tooltip so the full name can still be read.
    ''' </summary>
    Private Sub SetSiteNames()
        Try
            ' A tag that is missing, or equal to the literal text compared here, leaves the
            ' radio's current caption and tooltip unchanged.
            If rbtSiteLocal.Tag IsNot Nothing AndAlso CStr(rbtSiteLocal.Tag) <> "genTxt_LocalSite" Then
                SetText(rbtSiteLocal, CStr(rbtSiteLocal.Tag))
                ttTooltip.SetToolTip(rbtSiteLocal, CStr(rbtSiteLocal.Tag))
            End If
            If rbtSiteRemote.Tag IsNot Nothing AndAlso CStr(rbtSiteRemote.Tag) <> "genTxt_RemoteSite" Then
                SetText(rbtSiteRemote, CStr(rbtSiteRemote.Tag))
                ttTooltip.SetToolTip(rbtSiteRemote, CStr(rbtSiteRemote.Tag))
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs a toolbar action from a menu item by raising the same handler the toolbar would, but
    ''' only while the toolbar and that button are enabled.
    ''' </summary>
    Private Sub ToolbarClick(ByVal button As System.Windows.Forms.ToolBarButton)
        Try
            If Me.tbMain.Enabled AndAlso button.Enabled Then
                tbMain_ButtonClick(Me, New System.Windows.Forms.ToolBarButtonClickEventArgs(button))
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region   'Menu item and toolbar operations

#Region "Criteria Set-up and getters/setters"

    ''' <summary>
    ''' Fits Text into the control's width. It is used as is if it fits with one "W" of spare room;
    ''' otherwise characters are cut from the end until the rest plus "...W" fits, and "..." is
    ''' appended.
    ''' </summary>
    Private Sub SetText(ByRef myTextBox As Control, ByVal Text As String)
        Dim g As Graphics = Me.CreateGraphics()
        Dim MyStr As New StringBuilder(Text)
        Try
            ' The extra "W" width is a safety margin for borders and the radio glyph. For example,
            ' text measuring 100 pixels in a 110-pixel control with a 12-pixel W gets truncated.
            If myTextBox.Width >= (g.MeasureString(Text, myTextBox.Font).Width + g.MeasureString("W", myTextBox.Font).Width) Then
                myTextBox.Text = Text
            Else
                ' The measured marker includes a "W" so the final text leaves the same margin as
                ' the untruncated case.
                Dim TruncStringSize As Single = g.MeasureString("...W", myTextBox.Font).Width
                ' If the text shrinks to nothing and still does not fit, Remove gets an index of
                ' -1 and throws, and the Catch block shows the full text.
                While myTextBox.Width < (g.MeasureString(MyStr.ToString, myTextBox.Font).Width + TruncStringSize)
                    MyStr.Remove(MyStr.Length - 1, 1)
                End While
                MyStr.Append("...")
                myTextBox.Text = MyStr.ToString
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On any measuring failure the full text is shown untruncated.
            myTextBox.Text = Text
        Finally
            g.Dispose()
            g = Nothing
            MyStr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a report title from the selected service and its port or trunk, the selected site tag
    ''' and the interval radio's caption. With bIncludeDesc the group captions are inserted as
    ''' headings before each part.
    ''' </summary>
    Private Function MyCaption(Optional ByVal bIncludeDesc As Boolean = True) As String
        Dim cCaption As New StringBuilder
        Try
            ' Product Type
            Select Case myCriteria.Services
                ' For example, Ethernet on port 1 for a local site tagged SiteA with the 15-minute
                ' radio checked gives the port-1 Ethernet title, then " - SiteA", then " - " and
                ' the radio text followed by " Report".
                Case CPMModelBase.eService.SrvAir
                    cCaption.Append(frmPerformanceMonitorMsg_AirPM)
                Case CPMModelBase.eService.SrvEthernet
                    cCaption.Append(frmPerformanceMonitorMsg_EthPM)
                    Select Case myCriteria.EthPort
                        Case CPMModelBase.eEthPorts.thpOdu
                            cCaption.Append(" - " & frmCnfgMilRTTxt_ColumnHeader4 & " " & frmCnfgMilRTTxt_lblPort3)
                        Case CPMModelBase.eEthPorts.thpFirst
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_Port1)
                        Case CPMModelBase.eEthPorts.thpSecond
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_Port2)
                        Case CPMModelBase.eEthPorts.thpSfp
                            cCaption.Append(" - " & frmCnfgMilRTTxt_ColumnHeader4 & " " & frmPerformanceMonitorMsg_SFP)
                    End Select
                Case CPMModelBase.eService.SrvTDM
                    cCaption.Append(frmPerformanceMonitorMsg_TdmPM)
                    Select Case myCriteria.Trunks
                        Case CPerformanceMonitorModel1000.eTrunks.tdmFirst
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_1Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmSecond
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_2Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmThird
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_3Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmFourth
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_4Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmFifth
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_5Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmSixth
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_6Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmSeventh
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_7Trunk)
                        Case CPerformanceMonitorModel1000.eTrunks.tdmEighth
                            cCaption.Append(" - " & frmPerformanceMonitorMsg_8Trunk)
                    End Select
            End Select
            ' Site
            If bIncludeDesc Then cCaption.Append(" " & xpSite.CaptionText & ": ")
            ' The site part comes from the radio Tag rather than its Text, so the full site name
            ' appears even when the radio caption is truncated.
            If rbtSiteLocal.Checked Then
                cCaption.Append(" - " & CStr(rbtSiteLocal.Tag))
            Else
                cCaption.Append(" - " & CStr(rbtSiteRemote.Tag))
            End If

            If bIncludeDesc Then cCaption.Append(" - " & xpService.CaptionText & ": ")
            If bIncludeDesc Then cCaption.Append(" " & xpInterval.CaptionText & ": ")
            ' If no interval radio is checked the title simply ends after the site.
            If rbtInterval15.Checked Then
                cCaption.Append(" - " & rbtInterval15.Text & " Report")
            ElseIf rbtIntervalDay.Checked Then
                cCaption.Append(" - " & rbtIntervalDay.Text & " Report")
            ElseIf rbtIntervalCurr.Checked Then
                cCaption.Append(" - " & rbtIntervalCurr.Text & " Report")
            End If
            Return cCaption.ToString
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' An empty title is returned on failure, so the caller still gets a string for the
            ' status bar and the file name.
            Return String.Empty
        Finally
            cCaption = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks for a target file and writes every row the model holds, comma-separated for the CSV
    ''' filter and tab-separated otherwise. It returns True unless the outer block throws, including
    ''' when the user cancels.
    ''' </summary>
    Private Function Save2File() As Boolean
        Try
            With CommonDialog
                .Title = frmPerformanceMonitorMsg_SavePM
                .CheckFileExists = False
                .DefaultExt = REPORT_FILE_EXTENSION
                .AddExtension = True
                .Filter = "CSV (Comma delimited) (*.csv)|*.csv|Text (Tab delimited) (*.txt)|*.txt"
                ' The report title shown in the status bar becomes the suggested file name after
                ' SanitizeFilename replaces characters with "_".
                .FileName = SanitizeFilename(sbpReport.Text, "_")
                Try
                    ' Falls back to the Personal folder when the last-used folder no longer exists
                    ' or cannot be checked.
                    If Directory.Exists(m_Folder) Then
                        .InitialDirectory = m_Folder
                    Else
                        .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End If
                Catch ex As Exception
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End Try
                ' Nothing is written unless the user confirms the dialog.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim sb As New Text.StringBuilder
                    Try
                        Try
                            ' Remembered before writing, so the next dialog opens here even if the
                            ' write below fails.
                            m_Folder = IO.Path.GetDirectoryName(.FileName) 'Save path directory
                            ' An existing file is deleted first and a new one created, so the
                            ' report replaces it rather than being added to it.
                            If File.Exists(CommonDialog.FileName) Then File.Delete(CommonDialog.FileName)
                            Dim fileToSave As StreamWriter = File.CreateText(CommonDialog.FileName)
                            Dim sSplitter As String
                            ' FilterIndex is 1-based: 1 is the CSV entry of the filter string and
                            ' 2 is the tab-delimited text entry.
                            If CommonDialog.FilterIndex = 1 Then
                                sSplitter = ","
                            Else
                                sSplitter = Convert.ToString(ControlChars.Tab)
                            End If
                            ' The model builds the entire report text in memory with the chosen
                            ' separator, and it is then written in a single call.
                            m_PMManager.AppendAllData(sb, sSplitter)
                            fileToSave.Write(sb.ToString)
                            fileToSave.Close()
                            ' Resets the process working directory after the file dialog and
                            ' write; other relative paths in the process resolve against it
                            ' afterwards.
                            Directory.SetCurrentDirectory("C:\")
                        Catch ex As Exception
                            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                        End Try
                    Finally
                        sb.Remove(0, sb.Length)
                        sb = Nothing
                    End Try
                End If
            End With
            ' Reached also when the dialog was cancelled or the inner write failed, since those
            ' cases are handled without leaving this block.
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Asks the model which services, ports and trunks the given site supports, and with bUI
    ''' rebuilds the tree to match, selects its first node, and resizes the service group and the
    ''' pane's scroll area.
    ''' </summary>
    Private Function CriteriaSupported(ByVal Community As GlobalConsts.eCommunityType, ByVal bUI As Boolean) As Boolean
        Try
            ' bUI forces the rebuild even when the model reports no support, so the tree is
            ' refreshed from SupportedCriteria as it stands. Without bUI and without support, only
            ' the site names are refreshed.
            If m_PMManager.SupportedCriteria(Me.SupportedCriteria, Nothing, Community) OrElse bUI Then
                tvwInterface.BeginUpdate()
                tvwInterface.Nodes.Clear()
                With SupportedCriteria
                    Community = .Community
                    ' Services, EthPort and Trunks in SupportedCriteria are bit sets; each flag
                    ' test below decides whether the matching node is created.
                    Dim bAir As Boolean = BitCompare(CInt(.Services), CPMModelBase.eService.SrvAir)
                    Dim bEthernet As Boolean = BitCompare(CInt(.Services), CPMModelBase.eService.SrvEthernet)
                    Dim bTdm As Boolean = BitCompare(CInt(.Services), CPMModelBase.eService.SrvTDM)
                    Dim bEthPortOne As Boolean
                    Dim bEthPortTwo As Boolean
                    Dim bSFP As Boolean
                    Dim bODU As Boolean
                    ' The Air node, like every other node, is added only when the tree is being
                    ' rebuilt.
                    If bUI Then
                        If bAir Then
                            tvwInterface.Nodes.Add(AIR, frmPerformanceMonitor2000Txt_rbtnAir)
                        End If
                    End If
                    ' Ethernet children are added in the order ODU, port 1, port 2, SFP, so ODU
                    ' becomes the first child whenever it is supported.
                    If bEthernet Then
                        bEthPortOne = BitCompare(CInt(.EthPort), CPMModelBase.eEthPorts.thpFirst)
                        bEthPortTwo = BitCompare(CInt(.EthPort), CPMModelBase.eEthPorts.thpSecond)
                        bSFP = BitCompare(CInt(.EthPort), CPMModelBase.eEthPorts.thpSfp)
                        bODU = BitCompare(CInt(.EthPort), CPMModelBase.eEthPorts.thpOdu)
                        If bUI Then
                            ' Node keys are set to the constants so that tvwInterface_AfterCheck
                            ' can recognize a node by its Name whatever its localized text.
                            With tvwInterface.Nodes.Add(ETHERNET, frmCnfgMilRTTxt_tpAdvEthernet)
                                If bODU Then
                                    .Nodes.Add(ODU_PORT, frmCnfgMilRTTxt_lblPort3)
                                End If
                                If bEthPortOne Then
                                    .Nodes.Add(ETH_PORT_ONE, frmPerformanceMonitorMsg_Port1)
                                End If
                                If bEthPortTwo Then
                                    .Nodes.Add(ETH_PORT_TWO, frmPerformanceMonitorMsg_Port2)
                                End If
                                If bSFP Then
                                    .Nodes.Add(SFP_PORT, frmPerformanceMonitorMsg_SFP)
                                End If
                            End With
                        End If
                    End If
                    ' Each of the eight trunk bits in Trunks yields one child node under TDM,
                    ' numbered first to eighth.
                    If bTdm Then
                        Dim bOne As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmFirst)
                        Dim bTwo As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmSecond)
                        Dim bThree As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmThird)
                        Dim bFour As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmFourth)
                        Dim bFive As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmFifth)
                        Dim bSix As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmSixth)
                        Dim bSeven As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmSeventh)
                        Dim bEight As Boolean = BitCompare(CInt(CType(SupportedCriteria, PMCriteria1000).Trunks), CPerformanceMonitorModel1000.eTrunks.tdmEighth)
                        If bUI Then
                            With tvwInterface.Nodes.Add(TDM, frmPerformanceMonitorMsg_TDM)
                                If bOne Then
                                    .Nodes.Add(TDM_ONE, frmPerformanceMonitorMsg_1Trunk)
                                End If
                                If bTwo Then
                                    .Nodes.Add(TDM_TWO, frmPerformanceMonitorMsg_2Trunk)
                                End If
                                If bThree Then
                                    .Nodes.Add(TDM_THREE, frmPerformanceMonitorMsg_3Trunk)
                                End If
                                If bFour Then
                                    .Nodes.Add(TDM_FOUR, frmPerformanceMonitorMsg_4Trunk)
                                End If
                                If bFive Then
                                    .Nodes.Add(TDM_FIVE, frmPerformanceMonitorMsg_5Trunk)
                                End If
                                If bSix Then
                                    .Nodes.Add(TDM_SIX, frmPerformanceMonitorMsg_6Trunk)
                                End If
                                If bSeven Then
                                    .Nodes.Add(TDM_SEVEN, frmPerformanceMonitorMsg_7Trunk)
                                End If
                                If bEight Then
                                    .Nodes.Add(TDM_EIGHT, frmPerformanceMonitorMsg_8Trunk)
                                End If
                            End With
                        End If
                    End If
                    ' The tree is always fully expanded; tvwInterface_BeforeCollapse cancels any
                    ' collapse.
                    If bUI Then
                        tvwInterface.ExpandAll()
                        ' The group is sized to show every node. For example, Air, Ethernet with
                        ' two ports and TDM with eight trunks make 13 nodes, and at 20 pixels per
                        ' row that gives 260 + 40 = 300 pixels.
                        Me.xpService.Height = CInt(tvwInterface.ItemHeight * tvwInterface.GetNodeCount(True)) + 40
                        Try
                            ' Raising AfterCheck with a non-Unknown action selects the first
                            ' service and its first child as the current criteria, so the criteria
                            ' match the new tree.
                            If tvwInterface.Nodes.Count > 0 Then Me.tvwInterface_AfterCheck(Me, New TreeViewEventArgs(Me.tvwInterface.Nodes.Item(0), TreeViewAction.ByKeyboard))
                        Catch ex As Exception
                            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                        End Try
                        ' The scroll area reaches from the top of the pane to the bottom of the
                        ' interval group plus the report label and 20 pixels of padding.
                        Me.pnlQuery.AutoScrollMinSize = New Size(Me.pnlQuery.AutoScrollMinSize.Width, (xpInterval.Top + xpInterval.Height + lblReport.Height) + 20)
                    End If
                End With
            End If
            ' Runs whether or not the tree was rebuilt, so the radio captions follow any new site
            ' tags.
            SetSiteNames()
            Me.tvwInterface.EndUpdate()
            ' True means only that no exception occurred; an unsupported site without bUI also
            ' returns True.
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the site radio and the interval radio into myCriteria and returns True only when one
    ''' of the interval radios is checked.
    ''' </summary>
    Private Function Query2Criteria() As Boolean
        Try
            Query2Criteria = False
            With myCriteria
                ' Remote is the default, and it is overridden when the local radio is checked.
                .Community = GlobalConsts.eCommunityType.Remote
                If rbtSiteLocal.Checked Then .Community = GlobalConsts.eCommunityType.Local
                ' When no interval radio is checked, the previous Interval value stays in
                ' myCriteria.
                If rbtInterval15.Checked Then
                    Query2Criteria = True : .Interval = CPMModelBase.eIntervalType.it15Minutes
                ElseIf rbtIntervalCurr.Checked Then
                    Query2Criteria = True : .Interval = CPMModelBase.eIntervalType.itCurrent
                ElseIf rbtIntervalDay.Checked Then
                    Query2Criteria = True : .Interval = CPMModelBase.eIntervalType.itDay
                End If
            End With
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Restores the default size, pane width, centred position and column widths, then saves them
    ''' as the stored layout.
    ''' </summary>
    Private Function DefaultValues() As Boolean
        Try
            ' The client size is 700 by 580 pixels whether or not it needs changing, so the call
            ' only resizes when it differs.
            If Me.ClientSize.Height <> 580 OrElse Me.ClientSize.Width <> 700 Then Me.ClientSize = New System.Drawing.Size(700, 580)
            ' The pane default is 170 pixels with small fonts and 215 otherwise, matching the
            ' enlarged site group in Load.
            If IsScreenFontSmall() Then
                If pnlQuery.Width <> 170 Then pnlQuery.Width = 170
            Else
                If pnlQuery.Width <> 215 Then pnlQuery.Width = 215
            End If
            Me.WindowState = FormWindowState.Normal
            Me.CenterToScreen()
            ' Default column widths are 40 for the first column, 120 for the second and 60 for
            ' each one after that.
            For iCount As Integer = 0 To LvwPM.Columns.Count - 1
                Select Case iCount
                    Case 0
                        ' A width within 2 pixels of its default is left as it is; for example 41
                        ' stays, while 43 is reset to 40.
                        If Abs(LvwPM.Columns(0).Width - 40) > 2 Then LvwPM.Columns(0).Width = 40
                    Case 1
                        If Abs(LvwPM.Columns(1).Width - 120) > 2 Then LvwPM.Columns(1).Width = 120
                    Case Else
                        If Abs(LvwPM.Columns(iCount).Width - 60) > 2 Then LvwPM.Columns(iCount).Width = 60
                End Select
            Next
            ' The defaults are written to the registry at once rather than only when the window
            ' closes.
            Me.SetPersistency()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Builds the designer controls, applies the current culture, keeps the form locked until the
    ''' first link status enables it, restores the saved layout and sets up the help menu.
    ''' </summary>
    Public Sub New(ByRef p_initFaled As Boolean)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

        UIMethods.ApplyCultureToForm(Me)
        ' The form starts blocked; PMManager_UpdatedInterfacesTable calls EnableForm(True) once a
        ' status is applied.
        EnableForm(False)
        ' Runs before Load, so the stored size and position are applied before the form is first
        ' shown.
        GetPersistency()
        InitHelpMenu()

    End Sub

    ''' <summary>
    ''' Reads the layout written by SetPersistency from the \PM\ registry subkey. Each value is
    ''' applied only if it exists, and a value that does not parse throws and skips all the values
    ''' after it.
    ''' </summary>
    Private Sub GetPersistency()
        Try
            Dim state As String = String.Empty
            ' The window state is restored first because it decides whether the stored width and
            ' height are used.
            If GetRegistryValues("windowstate", state, "\PM\") Then
                Me.WindowState = CType(CInt(state), FormWindowState)
            End If
            Dim width As String = String.Empty
            Dim height As String = String.Empty
            Dim left As String = String.Empty
            Dim top As String = String.Empty
            ' A maximized window ignores the stored normal size.
            If Not Me.WindowState = FormWindowState.Maximized Then
                If GetRegistryValues("width", width, "\PM\") Then
                    Me.Width = Convert.ToInt32(width)
                End If
                If GetRegistryValues("height", height, "\PM\") Then
                    Me.Height = Convert.ToInt32(height)
                End If
            End If

            ' Without a stored left edge the window is centred on the screen; a stored top is
            ' applied on its own.
            If GetRegistryValues("left", left, "\PM\") Then
                Me.Left = Convert.ToInt32(left)
            Else
                Me.StartPosition = FormStartPosition.CenterScreen
            End If
            If GetRegistryValues("top", top, "\PM\") Then
                Me.Top = Convert.ToInt32(top)
            End If
            Dim pnl As String = String.Empty
            ' Pane width is restored in every window state.
            If GetRegistryValues("Pane", pnl, "\PM\") Then
                pnlQuery.Width = CInt(pnl)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the help menu only when the help file exists, hiding both the item and its parent menu
    ''' when the path is set but the file is missing.
    ''' </summary>
    Private Sub InitHelpMenu()
        Try
            ' For this path value only the help item is hidden and the parent menu's visibility is
            ' left as it is.
            If HelpUtility.HelpPath = "<NoFile>" Then
                mnuAppHelp.Visible = False
            ElseIf (File.Exists(HelpUtility.HelpPath)) Then
                mnuAppHelp.Visible = True
                mnuHelp.Visible = True
                mnuAppHelp.Text = WmuxCommonCS.GlobalConsts.SeltaVelName & " " & genTxt_mnuHelp & "..."
            Else
                mnuAppHelp.Visible = False
                mnuHelp.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by every instance of this form, so a message box opened by one handler blocks the
    ''' others across windows until it is dismissed.
    ''' </summary>
    Private Shared m_DuringMessage As Boolean = False
#End Region 'constructors

#Region " Criteria setter determination "
    ''' <summary>
    ''' Switching sites rebuilds the tree for the newly checked site, since the local and remote
    ''' sites can support different interfaces.
    ''' </summary>
    Private Sub rbtSiteLocal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtSiteLocal.CheckedChanged
        Try
            If rbtSiteLocal.Checked Then
                Me.CriteriaSupported(GlobalConsts.eCommunityType.Local, True)
            Else
                Me.CriteriaSupported(GlobalConsts.eCommunityType.Remote, True)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets Checked on every descendant of treeNode, depth first; the root node itself is not
    ''' changed.
    ''' </summary>
    Private Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        For Each node In treeNode.Nodes
            node.Checked = nodeChecked
            If node.Nodes.Count > 0 Then
                Me.CheckAllChildNodes(node, nodeChecked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selecting a node's text behaves like checking it. The Unknown-free action makes AfterCheck
    ''' treat the selection as a user choice.
    ''' </summary>
    Private Sub tvwInterface_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwInterface.AfterSelect
        Try
            Me.tvwInterface_AfterCheck(Me, New TreeViewEventArgs(Me.tvwInterface.SelectedNode, TreeViewAction.ByKeyboard))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The tree is kept fully expanded so that every port and trunk stays visible.
    ''' </summary>
    Private Sub tvwInterface_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwInterface.BeforeCollapse
        Try
            e.Cancel = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps exactly one service and one port or trunk checked and stores them in myCriteria,
    ''' marking the criteria dirty when anything changed. Checks set in code raise AfterCheck with
    ''' TreeViewAction.Unknown, which this handler ignores, so it does not recurse.
    ''' </summary>
    Private Sub tvwInterface_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwInterface.AfterCheck
        ' A fresh instance that is overwritten by the current criteria before they change, and
        ' which serves as the baseline for the dirty test.
        Dim OldCriteria As PMCriteriaBase = New PMCriteria1000
        Try
            ' Only user actions and the forwarded calls, which pass ByKeyboard, change the
            ' selection.
            If e.Action <> TreeViewAction.Unknown Then
                ' Single selection
                For Each node As TreeNode In tvwInterface.Nodes
                    ' All checks are cleared first, so only the nodes checked below stay checked.
                    Me.CheckAllChildNodes(node, False)
                    node.Checked = False
                Next
                ' The criteria are copied only after the clearing, and the Checked changes made in
                ' code there do not reach this handler.
                myCriteria.CopyTo(OldCriteria)
                ' For a child node the parent gives the service and the child gives the port or
                ' trunk, and both nodes end up checked.
                If Not e.Node.Parent Is Nothing Then
                    e.Node.Parent.Checked = True
                    Select Case e.Node.Parent.Name
                        Case AIR
                            myCriteria.Services = CPMModelBase.eService.SrvAir
                        Case ETHERNET
                            myCriteria.Services = CPMModelBase.eService.SrvEthernet
                        Case TDM
                            myCriteria.Services = CPMModelBase.eService.SrvTDM
                    End Select
                    e.Node.Checked = True
                    Select Case e.Node.Name
                        Case ODU_PORT
                            myCriteria.EthPort = CPMModelBase.eEthPorts.thpOdu
                        Case ETH_PORT_ONE
                            myCriteria.EthPort = CPMModelBase.eEthPorts.thpFirst
                        Case ETH_PORT_TWO
                            myCriteria.EthPort = CPMModelBase.eEthPorts.thpSecond
                        Case SFP_PORT
                            myCriteria.EthPort = CPMModelBase.eEthPorts.thpSfp

                        Case TDM_ONE
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmFirst
                        Case TDM_TWO
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmSecond
                        Case TDM_THREE
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmThird
                        Case TDM_FOUR
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmFourth
                        Case TDM_FIVE
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmFifth
                        Case TDM_SIX
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmSixth
                        Case TDM_SEVEN
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmSeventh
                        Case TDM_EIGHT
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmEighth
                    End Select
                Else
                    e.Node.Checked = True
                    ' For a top-level node its first child is checked too, showing the default
                    ' port or trunk chosen below.
                    If e.Node.GetNodeCount(True) > 0 Then e.Node.Nodes(0).Checked = True
                    Select Case e.Node.Name
                        Case AIR
                            myCriteria.Services = CPMModelBase.eService.SrvAir
                        Case ETHERNET
                            myCriteria.Services = CPMModelBase.eService.SrvEthernet
                            ' Ethernet defaults to ODU when the model reports it for the current
                            ' site, and to port 1 otherwise, matching the child order set in
                            ' CriteriaSupported.
                            If m_PMManager.IsOduPortSupported(Me.SupportedCriteria.Community) Then
                                myCriteria.EthPort = CPMModelBase.eEthPorts.thpOdu
                            Else
                                myCriteria.EthPort = CPMModelBase.eEthPorts.thpFirst
                            End If
                        Case TDM
                            myCriteria.Services = CPMModelBase.eService.SrvTDM
                            ' TDM defaults to the first trunk.
                            myCriteria.Trunks = CPerformanceMonitorModel1000.eTrunks.tdmFirst
                    End Select
                End If
            End If
            ' Any difference in service, interval, site, trunk or port marks the criteria dirty;
            ' when the action was Unknown, the comparison is against a fresh default instance.
            If OldCriteria.Services <> myCriteria.Services Or OldCriteria.Interval <> myCriteria.Interval Or OldCriteria.Community <> myCriteria.Community Or CType(OldCriteria, PMCriteria1000).Trunks <> myCriteria.Trunks Or OldCriteria.EthPort <> myCriteria.EthPort Then
                myCriteria.IsDirty = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' True when either the local or the remote product reports the TDMBackup feature for its agent
    ''' version; False when neither product ID is known. Load uses it to choose the extended model.
    ''' </summary>
    Private ReadOnly Property TDMActiveSecondsSupported() As Boolean
        Get
            Dim rv As Boolean = False
            Dim feat As CProductID.Features
            ' The local site is checked first and the remote one after; either one alone is enough
            ' to return True.
            If WmuxBusinessLogic.Link.LocalProductId IsNot Nothing Then
                If WmuxBusinessLogic.Link.LocalProductId.SiteSupportedFeatures(WmuxBusinessLogic.Link.LocalProductId.AgentVersion, feat) Then
                    If feat.TDMBackup Then rv = True
                End If
            End If
            ' The same features variable is filled again for the remote product, but rv only ever
            ' changes from False to True.
            If WmuxBusinessLogic.Link.RemoteProductId IsNot Nothing Then
                If WmuxBusinessLogic.Link.RemoteProductId.SiteSupportedFeatures(WmuxBusinessLogic.Link.RemoteProductId.AgentVersion, feat) Then
                    If feat.TDMBackup Then rv = True
                End If
            End If
            Return rv
        End Get
    End Property

#End Region

End Class
