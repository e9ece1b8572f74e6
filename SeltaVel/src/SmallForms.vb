' Written for the build: the forms that 011 opens and that no file of the project held:
' frmDummy (CUIManager), frmHistoryEvents (frmMDI),
' frmAlternativeCommunity (frmCommunity), frmSyncLossThreshold and restoreOptions
' (frmCnfgMilRT2000). Built in code; only what their callers use.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxDALCommon

''' <summary>
''' An empty form that CUIManager shows and closes once on the first start, so that the main
''' screen's first layout has a shown window to size against.
''' </summary>
Public Class frmDummy
    Inherits Form

    ''' <summary>
    ''' Each setting keeps the window out of the user's sight while it is still a real, shown form:
    ''' no taskbar entry, no border, a manual 1 by 1 pixel size and zero opacity.
    ''' </summary>
    Public Sub New()
        Me.ShowInTaskbar = False
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.Size = New Size(1, 1)
        Me.Opacity = 0
    End Sub
End Class

''' <summary>
''' The unit's history events (local or remote site): asks the link manager for them
''' (eRetrieveHistoryEvents) and lists what the site reflector then holds.
''' </summary>
Public Class frmHistoryEvents
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to these controls without AddHandler calls.
    ''' Only lblStatus is private because no handler or caller outside the form touches it.
    ''' </summary>
    Friend WithEvents lvwEvents As New ListView()
    Friend WithEvents cbxSite As New ComboBox()
    Friend WithEvents btnRefresh As New Button()
    Friend WithEvents btnClose As New Button()
    Private ReadOnly lblStatus As New Label()
    ''' <summary>
    ''' The reflector whose DataUpdated and FailedGetData events this form may be subscribed to.
    ''' Only RequestEvents assigns it and only Detach clears it, so at most one reflector is
    ''' subscribed at any time.
    ''' </summary>
    Private m_site As CDeviceReflection

    Public Sub New(ByVal p_companyName As String, ByVal p_managerName As String)
        Me.Text = GlobalResource.frmHistoryEventsTitle & " - " & p_managerName
        Me.Size = New Size(640, 420)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MinimizeBox = False
        Dim top As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 32}
        cbxSite.DropDownStyle = ComboBoxStyle.DropDownList
        cbxSite.Width = 200
        btnRefresh.Text = GlobalResource.genTxt_btnRefresh
        btnClose.Text = GlobalResource.genTxt_mnuClose
        btnClose.DialogResult = DialogResult.Cancel
        top.Controls.AddRange(New Control() {cbxSite, btnRefresh, btnClose, lblStatus})
        lblStatus.AutoSize = True
        lvwEvents.View = View.Details
        lvwEvents.FullRowSelect = True
        lvwEvents.Dock = DockStyle.Fill
        lvwEvents.Columns.Add(GlobalResource.frmHistoryEventsTxt_colIndex, 50)
        lvwEvents.Columns.Add(GlobalResource.genDateTime, 140)
        lvwEvents.Columns.Add(GlobalResource.frmHistoryEventsTxt_colDescription, 280)
        lvwEvents.Columns.Add(GlobalResource.frmHistoryEventsTxt_colSeverity, 90)
        Me.Controls.Add(lvwEvents)
        Me.Controls.Add(top)
        Me.CancelButton = btnClose
        ' The local entry is added before the remote one because SelectedCommunity maps index 1 to
        ' Remote and every other index to Local. The remote entry is added only while the link is
        ' available.
        If Link.LocalDeviceReflector IsNot Nothing Then cbxSite.Items.Add(SiteName(Link.LocalDeviceReflector, GlobalResource.genTxt_LocalSite))
        If Link.LinkManager IsNot Nothing AndAlso Link.LinkManager.LinkAvailable AndAlso Link.RemoteDeviceReflector IsNot Nothing Then
            cbxSite.Items.Add(SiteName(Link.RemoteDeviceReflector, GlobalResource.genTxt_RemoteSite))
        End If
    End Sub

    ''' <summary>
    ''' Falls back to the given caption when the site's name is Nothing or empty.
    ''' </summary>
    Private Shared Function SiteName(ByVal p_site As CDeviceReflection, ByVal p_default As String) As String
        If String.IsNullOrEmpty(p_site.Name) Then Return p_default
        Return p_site.Name
    End Function

    Private ReadOnly Property SelectedCommunity As eCommunityType
        Get
            ' Any index other than 1 maps to Local, including -1 when nothing is selected.
            Return If(cbxSite.SelectedIndex = 1, eCommunityType.Remote, eCommunityType.Local)
        End Get
    End Property

    Private Sub frmHistoryEvents_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Setting the first index raises SelectedIndexChanged, and that handler sends the first
        ' request. An empty list sends nothing.
        If cbxSite.Items.Count > 0 Then cbxSite.SelectedIndex = 0
    End Sub

    Private Sub cbxSite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxSite.SelectedIndexChanged
        RequestEvents()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click
        RequestEvents()
    End Sub

    ''' <summary>Asks the unit of the chosen site for its history events.</summary>
    Private Sub RequestEvents()
        Try
            ' Detaching first means a refresh or a change of site never leaves the previous
            ' reflector's handlers attached, and never attaches the same handler twice.
            Detach()
            m_site = If(SelectedCommunity = eCommunityType.Local, Link.LocalDeviceReflector, Link.RemoteDeviceReflector)
            ' Handlers are attached only after this check, so an early return leaves nothing
            ' subscribed. A later Detach then removes handlers that were never attached, which
            ' does nothing.
            If m_site Is Nothing OrElse Link.LinkManager Is Nothing Then Return
            AddHandler m_site.DataUpdated, AddressOf Site_DataUpdated
            AddHandler m_site.FailedGetData, AddressOf Site_FailedGetData
            lblStatus.Text = GlobalResource.frmMDIMsg_Loading & "..."
            ' The reply comes back through the reflector events attached above, so they must be
            ' subscribed before the interrupt is raised. The same community that chose m_site is
            ' passed here.
            Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eRetrieveHistoryEvents, Nothing, SelectedCommunity)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Detach()
        If m_site Is Nothing Then Return
        RemoveHandler m_site.DataUpdated, AddressOf Site_DataUpdated
        RemoveHandler m_site.FailedGetData, AddressOf Site_FailedGetData
        m_site = Nothing
    End Sub

    Private Sub Site_DataUpdated(ByVal p_queryStage As eQueryStages)
        ' Other query stages reported by the same reflector are ignored. The call is re-posted to
        ' the UI thread with BeginInvoke before any control is touched.
        If p_queryStage <> eQueryStages.eGetHistoryEvents Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of eQueryStages)(AddressOf Site_DataUpdated), p_queryStage)
            Return
        End If
        ShowEvents()
    End Sub

    Private Sub Site_FailedGetData(ByVal p_community As eCommunityType, ByVal p_queryStage As eQueryStages)
        ' Only a failure of the history-events stage shows the failed text. The list keeps
        ' whatever rows it showed before.
        If p_queryStage <> eQueryStages.eGetHistoryEvents Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of eCommunityType, eQueryStages)(AddressOf Site_FailedGetData), p_community, p_queryStage)
            Return
        End If
        lblStatus.Text = GlobalResource.genMsgRefreshFailed
    End Sub

    ''' <summary>Lists the events that the site reflector holds.</summary>
    Friend Sub ShowEvents()
        ' The Try/Finally pairs BeginUpdate with EndUpdate, so the list does not redraw once per
        ' row, and drawing resumes even after the early Return or an exception in a row.
        lvwEvents.BeginUpdate()
        Try
            lvwEvents.Items.Clear()
            ' Clearing the status here also removes the loading text as soon as data arrives.
            lblStatus.Text = String.Empty
            ' With no reflector, or a reflector holding no event list, the view stays empty.
            If m_site Is Nothing OrElse m_site.HistoryEventsList Is Nothing Then Return
            For Each trap As STrap In m_site.HistoryEventsList
                Dim item As New ListViewItem(trap.Index.ToString())
                item.SubItems.Add(trap.Time)
                item.SubItems.Add(trap.Text)
                item.SubItems.Add(trap.Severity.ToString())
                lvwEvents.Items.Add(item)
            Next
        Finally
            lvwEvents.EndUpdate()
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Detaching on close means that later reflector events no longer reach the closed form.
        Detach()
        MyBase.OnFormClosed(e)
    End Sub
End Class

''' <summary>
''' Takes the alternative read-write community that the manufacturer's support gives for a unit
''' whose community was forgotten. frmCommunity then uses it as the current one.
''' </summary>
Public Class frmAlternativeCommunity
    Inherits Form

    Friend WithEvents txtAlternativeCommunity As New TextBox()
    Friend WithEvents btnOK As New Button()
    Friend WithEvents btnCancel As New Button()
    Private ReadOnly lblData As New Label()
    Private ReadOnly m_communityType As eCommunityType
    ''' <summary>
    ''' m_successful and m_alternative are set together, and only in btnOK_Click. After Cancel or
    ''' the close box they stay False and empty.
    ''' </summary>
    Private m_successful As Boolean
    Private m_alternative As String = String.Empty

    Public Sub New(ByVal p_communityType As eCommunityType, ByVal p_siteName As String)
        m_communityType = p_communityType
        Me.Text = GlobalResource.frmAlternativeCommunityTitle
        If Not String.IsNullOrEmpty(p_siteName) Then Me.Text &= " - " & p_siteName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 110)
        lblData.Text = GlobalResource.frmAlternativeCommunityMsg_DataLabel
        lblData.SetBounds(10, 10, 340, 20)
        txtAlternativeCommunity.SetBounds(10, 34, 340, 20)
        ' The entry is masked like a password.
        txtAlternativeCommunity.UseSystemPasswordChar = True
        btnOK.Text = GlobalResource.genTxt_btnOk
        btnOK.SetBounds(190, 72, 75, 25)
        btnCancel.Text = GlobalResource.genTxt_btnCancel
        btnCancel.SetBounds(275, 72, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblData, txtAlternativeCommunity, btnOK, btnCancel})
        ' Enter runs btnOK_Click. btnOK has no DialogResult of its own, so the dialog closes only
        ' after validation passes.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>True only after OK accepted an entry.</summary>
    Public ReadOnly Property ChangedSuccessfully As Boolean
        Get
            Return m_successful
        End Get
    End Property

    Public ReadOnly Property AlternativeRWCommunity As String
        Get
            Return m_alternative
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim text As String = txtAlternativeCommunity.Text
        Dim errMessage As String = String.Empty
        ' An empty entry is rejected before the validator runs. The warning shows the validator's
        ' message when it gives one and the prompt text otherwise, and the dialog stays open for
        ' another try.
        If String.IsNullOrEmpty(text) OrElse Not GlobalMethods.isCommunityTextValid(text, errMessage, String.Empty) Then
            MessageBox.Show(Me, If(String.IsNullOrEmpty(errMessage), GlobalResource.frmAlternativeCommunityMsg_DataLabel, errMessage), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        m_alternative = text
        m_successful = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class

''' <summary>
''' Reads and sets the ODU sync loss threshold of one site (2000 series advanced page).
''' </summary>
Public Class frmSyncLossThreshold
    Inherits Form

    Friend WithEvents udThreshold As New NumericUpDown()
    Friend WithEvents btnOK As New Button()
    Friend WithEvents btnCancel As New Button()
    Private ReadOnly lblCaption As New Label()
    Private ReadOnly m_community As eCommunityType
    Private m_site As CODUReflectionObj
    ''' <summary>
    ''' -1 means no value has been read yet. ShowValue replaces it with the first non-negative
    ''' threshold.
    ''' </summary>
    Private m_initial As Integer = -1

    Public Sub New(ByVal p_community As eCommunityType)
        m_community = p_community
        Me.Text = GlobalConsts.SeltaVelName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 100)
        lblCaption.Text = "Sync loss threshold"
        lblCaption.SetBounds(10, 14, 150, 20)
        udThreshold.SetBounds(170, 12, 110, 20)
        udThreshold.Minimum = 0
        udThreshold.Maximum = 100000
        ' The control stays disabled until a valid value arrives, so OK cannot write a value that
        ' was never read.
        udThreshold.Enabled = False
        btnOK.Text = GlobalResource.genTxt_btnOk
        btnOK.SetBounds(124, 62, 75, 25)
        btnCancel.Text = GlobalResource.genTxt_btnCancel
        btnCancel.SetBounds(205, 62, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblCaption, udThreshold, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        ' Any community other than Local selects the remote reflector.
        m_site = If(p_community = eCommunityType.Local, Link.LocalSiteReflector, Link.RemoteSiteReflector)
    End Sub

    Private Sub frmSyncLossThreshold_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            ' If there is no reflector, nothing is subscribed and the control stays disabled.
            ' Otherwise ShowValue first shows what the reflector already holds, and the retrieve
            ' interrupt then asks for a fresh value that arrives through DataUpdated.
            If m_site Is Nothing Then Return
            AddHandler m_site.DataUpdated, AddressOf Site_DataUpdated
            ShowValue()
            If Link.LinkManager IsNot Nothing Then
                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.eRetrieveSyncLossThreshold, Nothing, m_community)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Site_DataUpdated(ByVal p_queryStage As eQueryStages)
        ' Only the stage after a sync loss threshold read refreshes the value. The call is
        ' marshalled to the UI thread before the control is touched.
        If p_queryStage <> eQueryStages.eAfterSyncLossThreshold Then Return
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of eQueryStages)(AddressOf Site_DataUpdated), p_queryStage)
            Return
        End If
        ShowValue()
    End Sub

    Private Sub ShowValue()
        Dim value As Integer = m_site.SyncLossThreshold
        ' A negative threshold means no value is known yet and leaves the control as it is.
        If value < 0 Then Return
        m_initial = value
        ' Setting Value above Maximum makes NumericUpDown throw, so larger values are clamped. For
        ' example, 150000 is shown as 100000.
        udThreshold.Value = Math.Min(udThreshold.Maximum, value)
        ' The value can be edited only outside read-only mode.
        udThreshold.Enabled = Not Link.BLCLAdapter.ReadOnlyMode
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            ' A write happens only when the control is editable and its value differs from the
            ' last value read. For example, if 40 was read and left at 40, nothing is sent and OK
            ' just closes.
            If m_site IsNot Nothing AndAlso udThreshold.Enabled AndAlso CInt(udThreshold.Value) <> m_initial Then
                m_site.SyncLossThreshold = CInt(udThreshold.Value)
                ' When the write fails, the dialog stays open with an error, so the user can retry
                ' or cancel.
                If Not m_site.setObjData() Then
                    MessageBox.Show(Me, GlobalResource.genMsg_StatusFailed, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' m_site is fixed in the constructor, so this removes the handler that Load attached.
        ' Removing a handler that Load never attached does nothing.
        If m_site IsNot Nothing Then RemoveHandler m_site.DataUpdated, AddressOf Site_DataUpdated
        MyBase.OnFormClosed(e)
    End Sub
End Class

''' <summary>
''' Asks what a restore writes (configuration only, or software and configuration) once the
''' backup file was validated; a hot-standby restore shows the release of the backup too.
''' </summary>
Public Class restoreOptions
    Inherits Form

    Friend WithEvents rbtConfiguration As New RadioButton()
    Friend WithEvents rbtFull As New RadioButton()
    Friend WithEvents btnOK As New Button()
    Friend WithEvents btnCancel As New Button()

    Public Sub New(ByVal p_validation As RestoreValidationService2K, ByVal p_hotStandbyMode As Boolean,
                   ByVal p_settings As Dictionary(Of String, String))
        Me.Text = GlobalResource.RestoreConfigurationWindowName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(320, 120)
        Dim release As String = Nothing
        ' The backup's release is read from the "release" key when settings are given, and is
        ' appended in brackets to the full-restore option only when it is not empty.
        If p_settings IsNot Nothing Then p_settings.TryGetValue("release", release)
        rbtConfiguration.Text = "Configuration only"
        rbtConfiguration.SetBounds(12, 12, 300, 22)
        ' Configuration only is the default. Both radio buttons sit directly on the form, so
        ' checking one clears the other.
        rbtConfiguration.Checked = True
        rbtFull.Text = "Software and configuration" &
            If(String.IsNullOrEmpty(release), "", " (" & release & ")")
        rbtFull.SetBounds(12, 40, 300, 22)
        btnOK.Text = GlobalResource.genTxt_btnOk
        btnOK.SetBounds(150, 84, 75, 25)
        ' Both buttons close the dialog through DialogResult alone. The caller then reads
        ' eRestoreMode.
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Text = GlobalResource.genTxt_btnCancel
        btnCancel.SetBounds(235, 84, 75, 25)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {rbtConfiguration, rbtFull, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>The restore chosen: Restore (configuration) or RestoreFull.</summary>
    Public ReadOnly Property eRestoreMode As BackupRestoreModes
        Get
            ' When the full option is checked the result is RestoreFull, and in every other case
            ' it is Restore.
            Return If(rbtFull.Checked, BackupRestoreModes.RestoreFull, BackupRestoreModes.Restore)
        End Get
    End Property
End Class
