' Shows and edits the per-trunk loopback mode (none, reverse or line) of the local and remote
' sites of a link, one port control per site. The constructor builds the two controls and the
' menus, but no data is loaded until Load asks the link manager for ODU data and both site
' reflectors report their first completed query; only then does InitFormData fill the controls
' from the reflectors' loopback tables. Two flags shared by the reflector handlers make that
' initialisation run once, and a failure handler re-enables the form instead. OK validates each
' site's choices against the opposite control, stages the values into the reflectors and commits
' them, opposite community first.
Option Compare Text

Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports BraveRo
Imports System.IO

Public Class frmLoopback2000

#Region "Constructor"

    ''' <summary>
    ''' Both reflectors must already hold their IDU objects, because the port controls are sized
    ''' from their mounted trunk counts here, long before the loopback data itself arrives through
    ''' Load.
    ''' </summary>
    Public Sub New(ByVal p_readOnly As Boolean)
        MyBase.New()
        Me.InitializeComponent()

        UIMethods.ApplyCultureToForm(Me)

        m_readOnly = p_readOnly
        InitTDMPortsControls()

        InitConfigMenu()
        InitHelpMenu()
    End Sub

#End Region

#Region "Private members"

    ''' <summary>
    ''' Created in InitTDMPortsControls; each shows one site's trunks and keeps its own dirty state
    ''' and desired loopback table, read back on OK.
    ''' </summary>
    Private ctlTDMLocalPorts As ctlTDMPortsLoopback = Nothing
    Private ctlTDMRemotePorts As ctlTDMPortsLoopback = Nothing

    ''' <summary>
    ''' Taken from the reflectors in InitFormData and passed to the controls as the current values;
    ''' they stay Nothing if the data fetch fails.
    ''' </summary>
    Private m_localLoopbackTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing
    Private m_remoteLoopbackTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing

    ''' <summary>
    ''' Service value of the local site's active service; it is the limit handed to
    ''' SelectMaxActivated by both Select buttons.
    ''' </summary>
    Private m_desiredServices As Integer

    ''' <summary>
    ''' Each flag is set when its site reports CompleteFirstTime; whichever handler finds the other
    ''' flag already set clears both and initialises the form, so that step runs once.
    ''' </summary>
    Private m_localDataUpdated As Boolean = False
    Private m_remoteDataUpdated As Boolean = False

    Private m_readOnly As Boolean = False

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Called only when the form is editable, so in read-only mode checking ports never enables the
    ''' Configure menus.
    ''' </summary>
    Private Sub AddHandlers()

        ctlTDMLocalPorts.AddHandlers(New CheckedChangedHandler(AddressOf TDMPort_CheckedChangedLocal))
        ctlTDMRemotePorts.AddHandlers(New CheckedChangedHandler(AddressOf TDMPort_CheckedChangedRemote))
    End Sub

    ''' <summary>
    ''' Subscribed in Load before the data request is raised, so a reply cannot arrive unheard.
    ''' </summary>
    Private Sub AddOduReflectionHandlers()
        'subscribe odu reflecter data update event
        AddHandler Link.LocalSiteReflector.DataUpdated, AddressOf ODULocalReflector_DataUpdated
        AddHandler Link.RemoteSiteReflector.DataUpdated, AddressOf ODURemoteReflector_DataUpdated

        'subscribe odu reflecter failed get data event
        AddHandler Link.LocalSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
        AddHandler Link.RemoteSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
    End Sub

    ''' <summary>
    ''' Called just before the form closes from OK or Cancel.
    ''' </summary>
    Private Sub RemoveHandlers()

        ctlTDMLocalPorts.RemoveHandlers()
        ctlTDMRemotePorts.RemoveHandlers()
    End Sub

    ''' <summary>
    ''' Unsubscribed as soon as both sites have reported or a fetch has failed, so later reflector
    ''' refreshes do not initialise the form again.
    ''' </summary>
    Private Sub RemoveOduReflectionHandlers()

        'unsubscribe odu reflecter data update event
        RemoveHandler Link.LocalSiteReflector.DataUpdated, AddressOf ODULocalReflector_DataUpdated
        RemoveHandler Link.RemoteSiteReflector.DataUpdated, AddressOf ODURemoteReflector_DataUpdated

        'unsubscribe odu reflecter failed get data event
        RemoveHandler Link.LocalSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
        RemoveHandler Link.RemoteSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
    End Sub

    ''' <summary>
    ''' The boolean argument tells each control whether it shows the local (True) or the remote
    ''' (False) site; each panel is cleared so the control docked into it is its only child.
    ''' </summary>
    Private Sub InitTDMPortsControls()
        Try

            ctlTDMLocalPorts = New ctlTDMPortsLoopback(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, True)
            pnlLocalPorts.Controls.Clear()
            ctlTDMLocalPorts.Dock = DockStyle.Fill
            pnlLocalPorts.Controls.Add(ctlTDMLocalPorts)


            ctlTDMRemotePorts = New ctlTDMPortsLoopback(Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr, False)

            pnlRemotePorts.Controls.Clear()
            ctlTDMRemotePorts.Dock = DockStyle.Fill
            pnlRemotePorts.Controls.Add(ctlTDMRemotePorts)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the loopback menus: the tool-strip items (mnuItm*) get their icon and a Tag holding
    ''' the eLoopback value, and the context-menu items (mnu*) copy image, Tag and text from them so
    ''' both menus look alike and carry the same values.
    ''' </summary>
    Private Sub InitConfigMenu()
        Try

            ' Stay disabled until a port is checked; TDMPort_CheckedChangedLocal and
            ' TDMPort_CheckedChangedRemote switch them on and off.
            tlsMnuItmConfigureLocal.Enabled = False
            tlsMnuItmConfigureRemote.Enabled = False

            'Local menu
            mnuItmNoneLocal.Image = Nothing
            ' Icons come from resources embedded in WmuxCommonCS, left-facing for local and
            ' right-facing for remote; if a stream cannot be opened the Bitmap constructor throws
            ' and the catch skips every Tag and Text assignment below.
            mnuItmReverseLocal.Image = New System.Drawing.Bitmap(Reflection.Assembly.Load("WmuxCommonCS") _
                                                                 .GetManifestResourceStream("WmuxCommonCS.Resources.port_left_Reverse.ico"))
            mnuItmLineLocal.Image = New System.Drawing.Bitmap(Reflection.Assembly.Load("WmuxCommonCS") _
                                                              .GetManifestResourceStream("WmuxCommonCS.Resources.port_left_Line.ico"))


            'Remote menu
            mnuItmNoneRemote.Image = Nothing
            mnuItmReverseRemote.Image = New System.Drawing.Bitmap(Reflection.Assembly.Load("WmuxCommonCS") _
                                                                  .GetManifestResourceStream("WmuxCommonCS.Resources.port_right_Reverse.ico"))
            mnuItmLineRemote.Image = New System.Drawing.Bitmap(Reflection.Assembly.Load("WmuxCommonCS") _
                                                               .GetManifestResourceStream("WmuxCommonCS.Resources.port_right_Line.ico"))

            mnuNoneLocal.Image = mnuItmNoneLocal.Image
            mnuReverseLocal.Image = mnuItmReverseLocal.Image
            mnuLineLocal.Image = mnuItmLineLocal.Image

            mnuNoneRemote.Image = mnuItmNoneRemote.Image
            mnuReverseRemote.Image = mnuItmReverseRemote.Image
            mnuLineRemote.Image = mnuItmLineRemote.Image

            ' The Tag is the only link between a menu item and a loopback mode; the click handlers
            ' pass it straight to SetSelectedLoopbackValue.
            mnuItmNoneLocal.Tag = GlobalConsts.eLoopback.none
            mnuItmReverseLocal.Tag = GlobalConsts.eLoopback.reverse
            mnuItmLineLocal.Tag = GlobalConsts.eLoopback.line

            mnuItmNoneRemote.Tag = GlobalConsts.eLoopback.none
            mnuItmReverseRemote.Tag = GlobalConsts.eLoopback.reverse
            mnuItmLineRemote.Tag = GlobalConsts.eLoopback.line


            mnuNoneLocal.Tag = mnuItmNoneLocal.Tag
            mnuReverseLocal.Tag = mnuItmReverseLocal.Tag
            mnuLineLocal.Tag = mnuItmLineLocal.Tag

            mnuNoneLocal.Text = mnuItmNoneLocal.Text
            mnuReverseLocal.Text = mnuItmReverseLocal.Text
            mnuLineLocal.Text = mnuItmLineLocal.Text

            mnuNoneRemote.Tag = mnuItmNoneRemote.Tag
            mnuReverseRemote.Tag = mnuItmReverseRemote.Tag
            mnuLineRemote.Tag = mnuItmLineRemote.Tag

            mnuNoneRemote.Text = mnuItmNoneRemote.Text
            mnuReverseRemote.Text = mnuItmReverseRemote.Text
            mnuLineRemote.Text = mnuItmLineRemote.Text
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Gives each control the services value and its site's current loopback table, then puts the
    ''' context-menu items into new strips attached to the controls and titles the group boxes with
    ''' the site names.
    ''' </summary>
    Private Function InitLoopbackData(ByVal p_desiredServices As Integer) As Boolean

        Try

            ctlTDMLocalPorts.InitLoopbackValues(p_desiredServices, m_localLoopbackTable, True)
            ctlTDMRemotePorts.InitLoopbackValues(p_desiredServices, m_remoteLoopbackTable, False)

            'Set menu to context menu strip
            Dim cntxMnuStrp As New System.Windows.Forms.ContextMenuStrip()
            cntxMnuStrp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuNoneLocal, mnuReverseLocal, mnuLineLocal})
            cntxMnuStrp.RenderMode = ToolStripRenderMode.System
            ctlTDMLocalPorts.SetContextMenu(cntxMnuStrp)


            Dim cntxMnuStrp2 As New System.Windows.Forms.ContextMenuStrip()
            cntxMnuStrp2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {mnuNoneRemote, mnuReverseRemote, mnuLineRemote})
            cntxMnuStrp2.RenderMode = ToolStripRenderMode.System
            ctlTDMRemotePorts.SetContextMenu(cntxMnuStrp2)

            ' Stored only after both controls accepted the values, for later use by the Select
            ' buttons.
            m_desiredServices = p_desiredServices

            GlobalMethods.SetText(grpLocal, Link.LocalSiteReflector.Name)
            GlobalMethods.SetText(grpRemote, Link.RemoteSiteReflector.Name)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Stages every trunk of each desired table into its site reflector with setLoopbackValue, then
    ''' commits a site with setObjData only if its table had entries. The site committed first is
    ''' the community opposite the local reflector's master community: if that is RemoteComm,
    ''' LocalComm comes out and the local site is written before the remote one.
    ''' </summary>
    Private Function SetLoopback() As Boolean
        Try
            Dim sucessOperation As Boolean = True
            Dim setLocal As Boolean = False
            Dim setRemote As Boolean = False
            Dim firstcommunity As GlobalConsts.eCommunityType = Nothing
            'check which table to set first:
            firstcommunity = Link.LocalSiteReflector.getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType)
            Dim localTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing
            Dim remoteTable As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing
            'get the loopback table from each control-after update one anthor destroy the old selections,
            'so the order of update matters
            ctlTDMLocalPorts.GetLoopbackDesiredTable(localTable)
            ctlTDMRemotePorts.GetLoopbackDesiredTable(remoteTable)

            If Not localTable Is Nothing AndAlso localTable.Count > 0 Then
                ' Only trunks present in the desired table are staged; other trunks keep their
                ' current values in the reflector.
                For Each trunkIndex As GlobalConsts.eTrunkIndices In localTable.Keys
                    Link.LocalSiteReflector.setLoopbackValue(trunkIndex, localTable.Item(trunkIndex))
                Next
                setLocal = True
            End If

            If Not remoteTable Is Nothing AndAlso remoteTable.Count > 0 Then
                For Each trunkIndex As GlobalConsts.eTrunkIndices In remoteTable.Keys
                    Link.RemoteSiteReflector.setLoopbackValue(trunkIndex, remoteTable.Item(trunkIndex))
                Next
                setRemote = True
            End If


            'set the loopback value from the opposite unit first
            If firstcommunity = GlobalConsts.eCommunityType.LocalComm Then
                If setLocal Then
                    sucessOperation = Link.LocalSiteReflector.setObjData()
                End If

                If setRemote Then
                    ' And evaluates both sides, so the second site is committed even when the
                    ' first commit failed; the result is True only when every commit that ran
                    ' succeeded.
                    sucessOperation = sucessOperation And Link.RemoteSiteReflector.setObjData()
                End If


            ElseIf firstcommunity = GlobalConsts.eCommunityType.RemoteComm Then
                If setRemote Then
                    sucessOperation = Link.RemoteSiteReflector.setObjData()
                End If

                If setLocal Then
                    sucessOperation = sucessOperation And Link.LocalSiteReflector.setObjData()
                End If

            End If

            Return sucessOperation

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks each site's desired table against the opposite site's control: local choices are
    ''' checked by the remote control and remote choices by the local control. The invalid trunk
    ''' lists are merged without duplicates and sorted; for example local {2, 5} and remote {5, 7}
    ''' give {2, 5, 7}. p_invalidIndices is assigned only when validation fails, and stays Nothing
    ''' when an exception returns False.
    ''' </summary>
    Private Function ValidateLoopback(ByRef p_invalidIndices As List(Of GlobalConsts.eTrunkIndices)) As Boolean
        Try
            Dim validationSucceed As Boolean = True
            Dim localLoopbacks As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing
            Dim remoteLoopbacks As SortedList(Of GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback) = Nothing

            Dim localValidInvalidIndices As New List(Of GlobalConsts.eTrunkIndices)
            Dim remoteValidInvalidIndices As New List(Of GlobalConsts.eTrunkIndices)

            ctlTDMLocalPorts.GetLoopbackDesiredTable(localLoopbacks)
            ctlTDMRemotePorts.GetLoopbackDesiredTable(remoteLoopbacks)


            If Not localLoopbacks Is Nothing AndAlso localLoopbacks.Count > 0 Then

                ' An empty or missing table skips its check, leaving its list empty so it cannot
                ' cause a failure.
                localValidInvalidIndices = ctlTDMRemotePorts.ValidateLoopback(localLoopbacks)

            End If

            If Not remoteLoopbacks Is Nothing AndAlso remoteLoopbacks.Count > 0 Then

                remoteValidInvalidIndices = ctlTDMLocalPorts.ValidateLoopback(remoteLoopbacks)

            End If


            'in case that there are invalid indices-check masterslave validaity
            If localValidInvalidIndices.Count > 0 OrElse remoteValidInvalidIndices.Count > 0 Then
                validationSucceed = False
                'add the invalid remote for caption of non valid trunk
                For Each validInvalidIndex As GlobalConsts.eTrunkIndices In remoteValidInvalidIndices
                    If Not localValidInvalidIndices.Contains(validInvalidIndex) Then
                        localValidInvalidIndices.Add(validInvalidIndex)
                    End If

                Next

            End If

            If Not validationSucceed Then
                localValidInvalidIndices.Sort()
                p_invalidIndices = localValidInvalidIndices

                Return validationSucceed
            End If

            Return validationSucceed

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Three cases: the "&lt;NoFile&gt;" marker hides only the application help item, an existing
    ''' help file shows both items with a composed caption, and a missing file hides both.
    ''' </summary>
    Private Sub InitHelpMenu()
        Try

            ' Option Compare Text makes this comparison ignore case.
            If HelpUtility.HelpPath = "<NoFile>" Then
                mnuAppHelp.Visible = False
            ElseIf File.Exists(HelpUtility.HelpPath) Then
                mnuAppHelp.Visible = True
                mnuHelp.Visible = True
                mnuAppHelp.Text = GlobalConsts.SeltaVelName & " " & GlobalResource.genTxt_mnuHelp & "..."
            Else
                mnuAppHelp.Visible = False
                mnuHelp.Visible = False
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once both sites have delivered data: re-enables the form that Load disabled, loads the
    ''' tables into the controls and, in read-only mode, disables the loopback group instead of
    ''' hooking checkbox changes. The Finally block restores the cursor that Load set to waiting,
    ''' even when initialisation fails.
    ''' </summary>
    Private Function InitFormData() As Boolean
        Try
            Me.Enabled = True

            m_localLoopbackTable = Link.LocalSiteReflector.LoopbackTable
            m_remoteLoopbackTable = Link.RemoteSiteReflector.LoopbackTable

            InitLoopbackData(Link.LocalSiteReflector.ActiveService.ServicesValue)
            If m_readOnly Then
                grpLoopback.Enabled = False
            Else
                AddHandlers()
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

#End Region

#Region "Events and handlers"

#Region "TDMPorts checked changed events"
    ''' <summary>
    ''' Keeps the local Configure menu enabled exactly while at least one local port is checked.
    ''' </summary>
    Private Sub TDMPort_CheckedChangedLocal(ByVal sender As Object, ByVal e As EventArgs)
        Dim tlsmenuItem As ToolStripMenuItem
        Try

            If ctlTDMLocalPorts.CheckedPortsNumber > 0 Then
                tlsmenuItem = tlsMnuItmConfigureLocal
                tlsmenuItem.Enabled = True
            Else
                tlsmenuItem = tlsMnuItmConfigureLocal
                tlsmenuItem.Enabled = False
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the local handler, for the remote Configure menu.
    ''' </summary>
    Private Sub TDMPort_CheckedChangedRemote(ByVal sender As Object, ByVal e As EventArgs)
        Dim tlsmenuItem As ToolStripMenuItem
        Try
            If ctlTDMRemotePorts.CheckedPortsNumber > 0 Then
                tlsmenuItem = tlsMnuItmConfigureRemote
                tlsmenuItem.Enabled = True
            Else
                tlsmenuItem = tlsMnuItmConfigureRemote
                tlsmenuItem.Enabled = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Menu items events"
    ''' <summary>
    ''' Applies the clicked item's loopback mode to the checked local ports; with no port checked,
    ''' or an item without a Tag, the click does nothing.
    ''' </summary>
    Private Sub mnuItemLocal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItmLineLocal.Click, mnuItmReverseLocal.Click, mnuItmNoneLocal.Click
        Try
            Dim menuItm As ToolStripMenuItem
            If ctlTDMLocalPorts.CheckedPortsNumber > 0 Then
                menuItm = sender
                If Not menuItm.Tag Is Nothing Then
                    ctlTDMLocalPorts.SetSelectedLoopbackValue(menuItm.Tag, True)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remote counterpart of mnuItemLocal_Click; False marks the remote control.
    ''' </summary>
    Private Sub mnuItemRemote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuItmLineRemote.Click, mnuItmReverseRemote.Click, mnuItmNoneRemote.Click
        Try
            Dim menuItm As ToolStripMenuItem
            If ctlTDMRemotePorts.CheckedPortsNumber > 0 Then
                menuItm = sender
                If Not menuItm.Tag Is Nothing Then
                    ctlTDMRemotePorts.SetSelectedLoopbackValue(menuItm.Tag, False)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "OK/Cancel Button events"
    ''' <summary>
    ''' Writes only when at least one control is dirty; otherwise OK just closes. On a validation
    ''' failure the form stays open with the invalid trunks listed. A failed write shows a message
    ''' but the form still closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
        Try
            Dim setSucceed As Boolean = True
            Dim invalidLoopbackList As List(Of GlobalConsts.eTrunkIndices) = Nothing
            If ctlTDMLocalPorts.IsDirty OrElse ctlTDMRemotePorts.IsDirty Then
                If ValidateLoopback(invalidLoopbackList) Then
                    setSucceed = SetLoopback()
                Else
                    If Not invalidLoopbackList Is Nothing AndAlso invalidLoopbackList.Count > 0 Then
                        'caption of index
                        Dim invalidIndices As String = String.Empty

                        ' Indices are shown one-based with a leading comma that Substring removes;
                        ' for example indices 0 and 3 build ",1,4" and then "1,4". The list is
                        ' known to be non-empty here, so Substring(1) always has a character to
                        ' drop.
                        For Each invalidIndex As Integer In invalidLoopbackList
                            invalidIndices &= "," & (invalidIndex + 1).ToString
                        Next

                        invalidIndices = invalidIndices.Substring(1)
                        MessageBox.Show(String.Format(GlobalResource.frmLoopback2000Msg_InvalidConfiguration, invalidIndices), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Else
                        ' Reached when validation returned False without a list, as happens when
                        ' ValidateLoopback caught an exception.
                        ErrorLogger.addToLog("Validation failed", "ValidateLoopback method error", LogLevel.Warning)
                    End If

                    Exit Sub
                End If
            End If

            If Not setSucceed Then
                MessageBox.Show(GlobalResource.frmLoopback2000Msg_FailedUpdate, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            RemoveHandlers()
            Me.Close()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without calling SetLoopback, so nothing chosen in the controls is staged or
    ''' committed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Try
            RemoveHandlers()
            Me.Close()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region "Help Menu events"

    ''' <summary>
    ''' Any failure opening the help shows the configured help path so the user can see which file
    ''' was looked for.
    ''' </summary>
    Private Sub mnuAppHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAppHelp.Click
        Try
            HelpUtility.ShowContextHelp(Me, False)
        Catch ex As Exception
            MessageBox.Show(Me, GlobalResource.frmMDIMsg_CannotOpenFile & Environment.NewLine & HelpUtility.HelpPath, GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "TDMPorts buttons events"
    ''' <summary>
    ''' Selects ports in the local control up to what m_desiredServices allows; it is 0 until
    ''' InitFormData has run.
    ''' </summary>
    Private Sub tlsMnuItmSelectLocal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlsMnuItmSelectLocal.Click
        ctlTDMLocalPorts.SelectMaxActivated(m_desiredServices)
    End Sub
    ''' <summary>
    ''' Deselect buttons clear all checked ports of their control.
    ''' </summary>
    Private Sub tlsMnuItmDeselectLocal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlsMnuItmDeselectLocal.Click
        ctlTDMLocalPorts.ResetPorts()
    End Sub
    Private Sub tlsMnuItmSelectRemote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlsMnuItmSelectRemote.Click
        ctlTDMRemotePorts.SelectMaxActivated(m_desiredServices)
    End Sub
    Private Sub tlsMnuItmDeselectRemote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tlsMnuItmDeselectRemote.Click
        ctlTDMRemotePorts.ResetPorts()
    End Sub
#End Region

#Region "form events"

    ''' <summary>
    ''' Disables the form and shows a wait cursor until data arrives, subscribes to the reflector
    ''' events first, then raises the GetODUData interrupt; the reply comes back through
    ''' ODULocalReflector_DataUpdated, ODURemoteReflector_DataUpdated or ODUReflector_FailedGetData.
    ''' </summary>
    Private Sub frmLoopback2000_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            Me.Enabled = False

            Cursor.Current = Cursors.WaitCursor
            AddOduReflectionHandlers()
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.GetODUData, Nothing, GlobalConsts.eCommunityType.None)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Odu Reflector events"

    ''' <summary>
    ''' Reflector events may arrive on another thread, so the call is re-posted to the UI thread
    ''' with BeginInvoke before any flag or control is touched.
    ''' </summary>
    Private Sub ODULocalReflector_DataUpdated(ByVal p_queryStage As GlobalConsts.eQueryStages)

        Try

            If InvokeRequired Then
                BeginInvoke(New SiteReflectorHandler(AddressOf ODULocalReflector_DataUpdated), p_queryStage)
                Exit Sub
            End If


            ' Only the first complete query counts; other stages are ignored so a partial result
            ' cannot start initialisation.
            If p_queryStage = GlobalConsts.eQueryStages.CompleteFirstTime Then
                m_localDataUpdated = True
                ' The remote site already finished, so this call is the second of the pair: reset
                ' both flags, unsubscribe and initialise.
                If m_remoteDataUpdated Then
                    m_remoteDataUpdated = False
                    m_localDataUpdated = False

                    RemoveOduReflectionHandlers()

                    InitFormData()
                End If
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of ODULocalReflector_DataUpdated for the remote site; the same pair of flags decides
    ''' which handler initialises the form.
    ''' </summary>
    Private Sub ODURemoteReflector_DataUpdated(ByVal p_queryStage As GlobalConsts.eQueryStages)

        Try

            If InvokeRequired Then
                BeginInvoke(New SiteReflectorHandler(AddressOf ODURemoteReflector_DataUpdated), p_queryStage)
                Exit Sub
            End If


            If p_queryStage = GlobalConsts.eQueryStages.CompleteFirstTime Then
                m_remoteDataUpdated = True
                If m_localDataUpdated Then
                    m_remoteDataUpdated = False
                    m_localDataUpdated = False

                    RemoveOduReflectionHandlers()

                    InitFormData()
                End If

            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both sites. A failure at the first-complete stage while either site is still
    ''' unfinished unsubscribes, logs, warns and re-enables the form so the user can leave it;
    ''' InitFormData does not run, so the tables stay Nothing and no checkbox handlers are added.
    ''' </summary>
    Private Sub ODUReflector_FailedGetData(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_queryStage As GlobalConsts.eQueryStages)
        Try

            If InvokeRequired Then
                BeginInvoke(New SiteReflectorFailedHandler(AddressOf ODUReflector_FailedGetData), _
                                                              p_communityType, p_queryStage)
                Exit Sub
            End If

            If p_queryStage = GlobalConsts.eQueryStages.CompleteFirstTime Then
                ' Once both sites have reported, a late failure changes nothing.
                If Not (m_localDataUpdated AndAlso m_remoteDataUpdated) Then
                    RemoveOduReflectionHandlers()
                    ErrorLogger.addToLog(GlobalConsts.WmuxRefreshDataFailed, p_queryStage.ToString, LogLevel.Warning)
                    MessageBox.Show(Me, GlobalConsts.WmuxRefreshDataFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Enabled = True
                    Cursor.Current = Cursors.Default
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#End Region


#End Region

End Class
