' Runs a dialog where the user picks which site, local or remote, should run HSS and in which
' operating state, and, where the checked site's product supports HSS2, an RFP pulse type. Load
' builds the status list, fills the state combo and creates the RFP control. It then checks a
' radio button, which loads the combo. Only after that does it attach the event handlers. Whether
' the checked radio's site supports HSS2 decides which RFP controls show and whether OK is
' enabled. OK runs the alert prompt and, if confirmed, stores the desired states that the
' read-only properties expose.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic
Imports BraveRo.Forms.HSS
Imports BraveRo.UIMethods
Imports BraveRo

''' <summary>
''' Results are written only in ReturnHSSParams, and only after PromptHSSMessage returns True. Until
''' then every result property keeps its default value.
''' </summary>
Public Class frmHSSConfigurationOld
    Inherits BraveRo.FormEx

    ''' <summary>
    ''' Holds localSite, remoteSite or bothSites. It decides which radio can ever be enabled, which
    ''' branch InitFormControls takes, and which reflectors PromptHSSMessage asks for alerts.
    ''' </summary>
    Private m_supportedSites As eSites

    Protected m_disposed As Boolean

#Region " class members "

    ''' <summary>
    ''' Copied from the combo's IsDirty on a confirmed OK. It stays False when the form closes
    ''' without changes or is cancelled.
    ''' </summary>
    Private m_isOperStateDirty As Boolean
    ''' <summary>
    ''' Set True only when HSS2 is supported, Enabled is chosen, and either the RFP selection
    ''' changed or the site is newly enabled with RFP current enabled.
    ''' </summary>
    Private m_isRFPStateDirty As Boolean
    ''' <summary>
    ''' The site whose radio is not checked is always given CURRENT_OPER_STATE_DISABLED, so at most
    ''' one desired state is active.
    ''' </summary>
    Private m_desiredOperStateLocal As eHSSOperatingStates
    Private m_desiredOperStateRemote As eHSSOperatingStates
    ''' <summary>
    ''' Meaningful only when m_isRFPStateDirty is True; otherwise it keeps the enum's default value.
    ''' </summary>
    Private m_desiredRFPState As eHSSExtPulseTypes

    ''' <summary>
    ''' Created in InitHSS2. Hide_RFPStatus, HandleRFPCurrentEnabled and ReturnHSSParams all read
    ''' it, so it must exist before any radio gets checked.
    ''' </summary>
    Private m_CtlHSSRFPStatus As ctlHSSRFPStatus

#End Region

#Region " constructor "


    ''' <summary>
    ''' Only stores the supported sites; all data loading waits for the Load event.
    ''' </summary>
    Public Sub New(ByVal p_supportedSites As eSites)

        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent because the culture is applied to controls that must
        ' already exist.
        ApplyCultureToForm(Me)

        'set supported site
        m_supportedSites = p_supportedSites

        m_disposed = False

    End Sub

#End Region

    ''' <summary>
    ''' The order of steps matters: the combo and the RFP control must be ready before
    ''' InitFormControls checks a radio, and handlers are attached last.
    ''' </summary>
    Private Sub frmHSSConfiguration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim m_listCtl As New BraveRo.Forms.HSS.ctlHSSStatusList()
            m_listCtl.Size = pnlHSSListView.Size
            ' If the status list cannot be initialised, the user is told and the form disposes
            ' itself. Exit Sub then skips every remaining step.
            If Not m_listCtl.InitHSSStatusList(eSites.bothSites, m_supportedSites) Then
                MessageBox.Show(frmCnfgMilRTMsg_LoadFailed, Me.Text, _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Dispose()
                Exit Sub
            End If
            ' Clearing first guarantees the panel holds exactly one status list, filling the
            ' panel.
            pnlHSSListView.Controls.Clear()
            m_listCtl.Dock = DockStyle.Fill
            pnlHSSListView.Controls.Add(m_listCtl)
            'set radio boxes text
            SetText(LocalSiteReflector.Name, rbtnLocal)
            SetText(RemoteSiteReflector.Name, rbtnRemote)
            'apply tooltip
            HSSToolTip.SetToolTip(rbtnLocal, LocalSiteReflector.Name)
            HSSToolTip.SetToolTip(rbtnRemote, RemoteSiteReflector.Name)
            'handle only one site supported controls
            If (m_supportedSites = eSites.localSite) Then
                rbtnRemote.Enabled = False
                lblRemoteOperState.Enabled = False
            ElseIf (m_supportedSites = eSites.remoteSite) Then
                rbtnLocal.Enabled = False
                lblLocalOperState.Enabled = False
            End If
            'Update HSS Oper state combo
            Dim arr As New ArrayList(3)
            arr.Add(New CHSSState(eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED))
            arr.Add(New CHSSState(eHSSOperatingStates.CURRENT_OPER_STATE_STANDBY))
            arr.Add(New CHSSState(eHSSOperatingStates.CURRENT_OPER_STATE_FAULT))

            ' DisplayMember and ValueMember are set before DataSource, so SelectedValue yields
            ' each CHSSState's CurrentOperatingState rather than the object itself.
            cbxHSSOperStates.DisplayMember = "CurrentOperatingStateDisplayValue"
            cbxHSSOperStates.ValueMember = "CurrentOperatingState"
            cbxHSSOperStates.DataSource = arr

            ' Must run before InitFormControls. Checking a radio there fires its CheckedChanged
            ' handler, which reaches Hide_RFPStatus and uses m_CtlHSSRFPStatus.
            Dim displayRFPControls As Boolean = InitHSS2()

            InitFormControls()
            ' The RFP group is sized and shown only when the RFP control was placed successfully.
            If displayRFPControls Then
                Load_HSS2()
            End If
            ' When Enabled is already selected, this checks at once whether RFP current is
            ' enabled, which may disable OK.
            If displayRFPControls AndAlso CInt(cbxHSSOperStates.SelectedValue) = eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED Then
                HandleRFPCurrentEnabled()
            End If

            ' The combo's SelectedValueChanged handler has no Handles clause, so it is attached
            ' only here. Selections made during setup therefore never trigger it.
            AddHandlers()

        Catch ex As Exception
            ' Any exception is only logged, so the form may open with the setup steps after the
            ' failure left undone.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub



    ''' <summary>
    ''' If RFP current is enabled, shows an info note. Otherwise it shows a red error note, disables
    ''' OK and subscribes HSSRFPChanged so that the next RFP selection change unlocks OK.
    ''' </summary>
    Private Sub HandleRFPCurrentEnabled()
        Try
            If HSS2_Supported() Then
                If m_CtlHSSRFPStatus.IsRFPCurrentEnabled() Then
                    lblRFPNote.NotificatinIcon = eNotifyIcon.INFO_ICON
                    lblRFPNote.Text = frmHSSConfigurationMsg_RfpDepends
                Else
                    lblRFPNote.NotificatinIcon = eNotifyIcon.ERROR_ICON
                    lblRFPNote.Text = frmCnfgMilRTMsg_FillValidRFP
                    lblRFPNote.ForeColor = Color.Red
                    ' OK becomes enabled again through HSSRFPChanged, through
                    ' Hide_RFPStatus(False), or through Load_HSS2 when HSS2 is not supported.
                    btnOK.Enabled = False
                    AddHandler m_CtlHSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Acts only while OK is disabled. It restores the info note and normal colour, then
    ''' unsubscribes itself, so one error state is cleared by one RFP selection change.
    ''' </summary>
    Private Sub HSSRFPChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Not btnOK.Enabled Then
                btnOK.Enabled = True
                lblRFPNote.NotificatinIcon = eNotifyIcon.INFO_ICON
                lblRFPNote.Text = frmHSSConfigurationMsg_RfpDepends
                lblRFPNote.ForeColor = SystemColors.ControlText
                RemoveHandler m_CtlHSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Occurs when HSS configuration changed
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Event HSSConfigurationModified(ByVal sender As Object, ByVal e As frmHSSConfigEventArgs)

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialize HSS2 controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function InitHSS2() As Boolean

        ' Returns True only when the RFP control initialised and was added to the panel. If
        ' InitHSSRFP fails it returns False, and if an exception is caught the function ends
        ' without Return and yields False.
        Try

            m_CtlHSSRFPStatus = New ctlHSSRFPStatus()
            If Not m_CtlHSSRFPStatus.InitHSSRFP(eSites.bothSites, LocalProductId.BRSSupported) Then
                Return False
            End If
            ' The panel takes the control's size before the control is added, so the table is not
            ' clipped.
            pnlHSSRFPTable.Size = m_CtlHSSRFPStatus.Size()
            pnlHSSRFPTable.Controls.Clear()
            pnlHSSRFPTable.Controls.Add(m_CtlHSSRFPStatus)
            Return True


        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Function

#Region "Handle events"

    ' Handle oper state
    Private Sub cbxHSSOperStates_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        ' Whenever the user picks a new state for the checked site, the other site's label shows
        ' HSS_OPER_STATE_DISPLAY_INU.
        Try

            If rbtnLocal.Checked Then
                lblRemoteOperState.Text = HSS_OPER_STATE_DISPLAY_INU
            ElseIf rbtnRemote.Checked Then
                lblLocalOperState.Text = HSS_OPER_STATE_DISPLAY_INU
            End If


            If HSS2_Supported() Then
                ' A True argument shows the RFP table and note, so the table appears only while
                ' Enabled is selected.
                Me.Hide_RFPStatus((CInt(cbxHSSOperStates.SelectedValue) = eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED))
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on both the radio being cleared and the radio being checked; the
    ''' Checked test makes only the newly checked radio act.
    ''' </summary>
    Private Sub rbtnLocal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnLocal.CheckedChanged
        Try
            If rbtnLocal.Checked Then
                lblLocalOperState.Visible = False
                lblRemoteOperState.Visible = True
                lblRemoteOperState.Text = HSS_OPER_STATE_DISPLAY_INU
                ' The combo is moved onto the local label's spot and that label is hidden, so the
                ' combo stands in for the local state while the remote label shows the fixed text.
                cbxHSSOperStates.Location = lblLocalOperState.Location
                ' Without HSSState the combo keeps its previous value, and Load_HSS2 is not run
                ' for this site.
                If Not (LocalSiteReflector.HSSState Is Nothing) Then
                    Me.SetValueToHSSCombo(LocalSiteReflector)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle remote site check event
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub rbtnRemote_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnRemote.CheckedChanged
        Try
            ' Mirrors rbtnLocal_CheckedChanged: the combo takes the remote label's place and loads
            ' from RemoteSiteReflector.
            If rbtnRemote.Checked Then
                lblLocalOperState.Visible = True
                lblLocalOperState.Text = HSS_OPER_STATE_DISPLAY_INU
                lblRemoteOperState.Visible = False
                cbxHSSOperStates.Location = lblRemoteOperState.Location
                If Not (RemoteSiteReflector.HSSState Is Nothing) Then
                    Me.SetValueToHSSCombo(RemoteSiteReflector)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle OK button click event
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try

            ' If neither radio is checked, for example because both are disabled, clicking OK does
            ' nothing and the form stays open.
            If rbtnLocal.Checked Then
                ReturnHSSParams(True)
            ElseIf rbtnRemote.Checked Then
                ReturnHSSParams(False)
            End If

        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle cancel button click event
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            ' Closes first and then sets DialogResult to Cancel. No result fields are written, so
            ' every property keeps its default.
            Me.Close()
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

#End Region

#Region "UI handling"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialize form controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub InitFormControls()

        Try

            ' Chooses the radio to check first. Checking it fires that radio's CheckedChanged
            ' handler, which loads the combo and the HSS2 visibility.
            Select Case m_supportedSites
                Case eSites.bothSites

                    ' if no references
                    If LocalSiteReflector.HSSState Is Nothing Then
                        Exit Sub
                    ElseIf RemoteSiteReflector.HSSState Is Nothing Then
                        Exit Sub
                    End If

                    ' Passes the combined localSite and remoteSite flags, which are matched
                    ' against the cases of UpdateHSSConfigForm's Select.
                    UpdateHSSConfigForm(eSites.localSite Or eSites.remoteSite)

                    ' Prefers a site that is not Disabled, local first, then falls back to the
                    ' first enabled radio. Example: local Disabled and remote Standby with
                    ' rbtnRemote enabled, so rbtnRemote is checked.
                    If (LocalSiteReflector.HSSState.CurrentOperatingState <> eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED) AndAlso rbtnLocal.Enabled Then
                        rbtnLocal.Checked = True
                    ElseIf RemoteSiteReflector.HSSState.CurrentOperatingState <> eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED AndAlso rbtnRemote.Enabled Then
                        rbtnRemote.Checked = True
                    Else
                        If rbtnLocal.Enabled Then
                            rbtnLocal.Checked = True
                        ElseIf rbtnRemote.Enabled Then
                            rbtnRemote.Checked = True
                        End If
                    End If

                ' With a single supported site, that site's radio is checked only if
                ' UpdateHSSConfigForm left it enabled.
                Case eSites.localSite
                    If LocalSiteReflector.HSSState Is Nothing Then
                        Exit Sub
                    End If
                    UpdateHSSConfigForm(eSites.localSite)
                    If rbtnLocal.Enabled Then rbtnLocal.Checked = True
                Case eSites.remoteSite
                    If RemoteSiteReflector.HSSState Is Nothing Then
                        Exit Sub
                    End If
                    UpdateHSSConfigForm(eSites.remoteSite)
                    If rbtnRemote.Enabled Then rbtnRemote.Checked = True

            End Select

        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set the OperationState text of the radio button and set its Value ss accordingly.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetValueToHSSCombo(ByRef p_ODUReflectionObjRef As CODUReflectionObj)

        Try

            ' A Disabled site has no combo entry. It is shown as Fault when external pulse
            ' detection reports PARAM_STATUS_EXTERNAL_PULSES_TEMPERATURE_LOW, and as Enabled
            ' otherwise.
            If (p_ODUReflectionObjRef.HSSState.CurrentOperatingState = eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED) Then
                If (p_ODUReflectionObjRef.HSSState.ExternalPulsesDetectionStatus = eHSSExtPulsesDetectionStatus.PARAM_STATUS_EXTERNAL_PULSES_TEMPERATURE_LOW) Then
                    cbxHSSOperStates.SelectedValue = eHSSOperatingStates.CURRENT_OPER_STATE_FAULT
                    ' For a Disabled site, updateInitialValue receives HSS_OPER_STATE_DISPLAY_INU
                    ' rather than the combo's own text.
                    cbxHSSOperStates.updateInitialValue(HSS_OPER_STATE_DISPLAY_INU)

                Else : cbxHSSOperStates.SelectedValue = eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED
                    cbxHSSOperStates.updateInitialValue(HSS_OPER_STATE_DISPLAY_INU)
                End If
            Else : cbxHSSOperStates.SelectedValue = p_ODUReflectionObjRef.HSSState.CurrentOperatingState
                cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text)
            End If
            'Set Hss2 Visiblity
            Load_HSS2()
        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub
#End Region

#Region "HSS2 handle"


    ''' <summary>
    ''' Handle load visibility of EAU,Rfp and OperState note
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub Load_HSS2()
        ' The Visible checks make each resize happen once per change. Example: a 400-pixel-high
        ' form with a 120-pixel group shrinks to 280 when support is lost and grows back to 400
        ' when it returns.
        Try

            'Handle load visibility
            If Not (HSS2_Supported()) Then
                If grpHSSRFPStatus.Visible Then
                    grpHSSRFPStatus.Visible = False
                    Me.Size = New Size(Me.Size.Width, Me.Size.Height - grpHSSRFPStatus.Size.Height)
                End If
                ' Without HSS2 there is no RFP selection to validate, so OK is always enabled.
                btnOK.Enabled = True
                Exit Sub
            ElseIf Not grpHSSRFPStatus.Visible Then
                grpHSSRFPStatus.Visible = True
                Me.Size = New Size(Me.Size.Width, Me.Size.Height + grpHSSRFPStatus.Size.Height)
            End If
            ' The RFP table shows only while Enabled is selected; any other state shows the status
            ' view instead.
            Hide_RFPStatus(CInt(cbxHSSOperStates.SelectedValue) = eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED)
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    '''   Sets the Visibility of  Hss2
    ''' </summary>
    ''' <param name="p_hide">Visible or not</param>
    ''' -----------------------------------------------------------------------------
    Private Sub Hide_RFPStatus(ByVal p_hide As Boolean)


        ' True shows the table, note and bandwidth label, hides the status view, and may disable
        ' OK through HandleRFPCurrentEnabled. False shows the status view, uses the other group
        ' caption and enables OK.
        Try

            'set RFP Table visible if > installed
            'set the groupbox text too
            m_CtlHSSRFPStatus.VisibleRFPTable = p_hide
            m_CtlHSSRFPStatus.VisibleRFPStatus = Not (p_hide)
            lblRFPNote.Visible = p_hide
            lblHSSChannelBandwidth.Visible = p_hide
            If p_hide Then
                grpHSSRFPStatus.Text = frmHSSConfigurationTxt_grpHSSRFPStatus
                HandleRFPCurrentEnabled()
            Else
                grpHSSRFPStatus.Text = frmCnfgMilRTMsg_RfpStatus
                btnOK.Enabled = True
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' <summary>
    '''   Checks if  HSS2 is supported and for which site
    ''' </summary>
    ''' <returns>HSS2 support</returns>
    ''' -----------------------------------------------------------------------------
    Private Function HSS2_Supported() As Boolean

        ' The answer follows the checked radio's product id. If neither radio is checked, or an
        ' exception is caught, the function ends without Return and yields False.
        Try
            If rbtnLocal.Checked Then
                Return LocalProductId.HSSP2Supported
            ElseIf rbtnRemote.Checked Then
                Return RemoteProductId.HSSP2Supported
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Function


#End Region

    Private Sub ResetHSSOperStatesList()

        Try
            ' DataSource is cleared before Items.Clear because a ComboBox throws when Items is
            ' modified while DataSource is set.
            If Not cbxHSSOperStates.Items Is Nothing Then
                cbxHSSOperStates.DataSource = Nothing
                cbxHSSOperStates.DisplayMember = ""
                cbxHSSOperStates.ValueMember = ""
                cbxHSSOperStates.Items.Clear()
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Send HSS parameters to the system and close the form after sending
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ReturnHSSParams(ByVal p_isLocal As Boolean)

        Try
            Dim curState As eHSSOperatingStates
            Dim fDirty As Boolean = False
            Dim success As Boolean = False
            Dim isMasterSwitchNeeded As Boolean = False
            ' Stays -1 when the checked site lacks HSS2 support; this value is what
            ' PromptHSSMessage passes to getHSSAlertMessages.
            Dim HSSRFPStatus As eHSSExtPulseTypes = -1
            If (HSS2_Supported()) Then
                HSSRFPStatus = m_CtlHSSRFPStatus.RFPStatus
            End If
            ' Nothing changed: the form closes without setting DialogResult or any result field,
            ' so IsOperStateDirty and IsRFPStateDirty stay False.
            If Not cbxHSSOperStates.IsDirty AndAlso (Not HSS2_Supported() OrElse Not m_CtlHSSRFPStatus.IsDirty) Then
                Me.Close()
                Return
            End If

            ' The type test skips everything when SelectedValue is not an eHSSOperatingStates, for
            ' example when nothing is selected.
            If TypeOf cbxHSSOperStates.SelectedValue Is eHSSOperatingStates Then

                'Alerts CHECK:- 
                success = PromptHSSMessage(p_isLocal, HSSRFPStatus, m_CtlHSSRFPStatus.IsDirty)
                ' If the user rejects the alerts or the prompt fails, nothing is stored and the
                ' form stays open for another try.
                If (success) Then
                    Me.Close()
                    Me.DialogResult = DialogResult.OK
                    ' Example: local checked with Standby gives a local desired state of Standby
                    ' and a remote desired state of Disabled.
                    If (p_isLocal) Then
                        m_isOperStateDirty = cbxHSSOperStates.IsDirty
                        m_desiredOperStateLocal = CInt(cbxHSSOperStates.SelectedValue)
                        m_desiredOperStateRemote = eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED
                    Else : m_isOperStateDirty = cbxHSSOperStates.IsDirty
                        m_desiredOperStateLocal = eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED
                        m_desiredOperStateRemote = CInt(cbxHSSOperStates.SelectedValue)
                    End If
                    ' curState is the site's state before this change, read from the reflector. It
                    ' is used only to detect a move into Enabled.
                    If (p_isLocal) Then
                        curState = LocalSiteReflector.HSSState.CurrentOperatingState
                    Else
                        curState = RemoteSiteReflector.HSSState.CurrentOperatingState
                    End If

                    ' AndAlso binds tighter than OrElse, so this reads: HSS2 support, and Enabled
                    ' chosen, and either the RFP selection changed or a non-Enabled site becomes
                    ' Enabled with RFP current enabled. Example: Standby to Enabled with RFP
                    ' untouched but current enabled, so the RFP state is stored.
                    If (HSS2_Supported AndAlso CInt(cbxHSSOperStates.SelectedValue) = eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED AndAlso (m_CtlHSSRFPStatus.IsDirty OrElse curState <> eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED AndAlso m_CtlHSSRFPStatus.IsRFPCurrentEnabled())) Then
                        'set RFP state
                        m_isRFPStateDirty = True
                        m_desiredRFPState = m_CtlHSSRFPStatus.RFPStatus

                    End If

                End If
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Prompt HSS configuration message
    ''' </summary>
    ''' <param name="p_isLocal"></param>
    ''' <returns>If operation success</returns>
    ''' -----------------------------------------------------------------------------
    Private Function PromptHSSMessage(ByVal p_isLocal As Boolean, ByVal p_HSSRFPStatus As eHSSExtPulseTypes, ByVal p_rfpDirty As Boolean) As Boolean

        ' Collects alerts for the desired states from the relevant reflectors, adds the
        ' master-switch and RFP warnings, and shows them. It returns True without any prompt when
        ' no alert results.
        Try

            Dim success As Boolean = False
            Dim alerts As List(Of CAlertObj) = New List(Of CAlertObj)
            Dim alertCount As Integer = 0
            Dim isMasterSwitchNeeded As Boolean = False


            Select Case m_supportedSites
                Case eSites.bothSites
                    If (LocalSiteReflector Is Nothing) OrElse (RemoteSiteReflector Is Nothing) Then
                        Return False
                    End If
                    Dim lcklout As List(Of CAlertObj)
                    Dim rcklout As List(Of CAlertObj)
                    ' As in ReturnHSSParams, the unchecked site is evaluated as going to
                    ' CURRENT_OPER_STATE_DISABLED.
                    If p_isLocal Then
                        lcklout = LocalSiteReflector.getHSSAlertMessages(CInt(cbxHSSOperStates.SelectedValue), p_HSSRFPStatus)
                        rcklout = RemoteSiteReflector.getHSSAlertMessages(eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED, p_HSSRFPStatus)
                        isMasterSwitchNeeded = Me.IsMasterSwitchNeeded(CInt(cbxHSSOperStates.SelectedValue), eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED)

                    Else
                        lcklout = LocalSiteReflector.getHSSAlertMessages(eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED, p_HSSRFPStatus)
                        rcklout = RemoteSiteReflector.getHSSAlertMessages(CInt(cbxHSSOperStates.SelectedValue), p_HSSRFPStatus)
                        isMasterSwitchNeeded = Me.IsMasterSwitchNeeded(eHSSOperatingStates.CURRENT_OPER_STATE_DISABLED, CInt(cbxHSSOperStates.SelectedValue))
                    End If

                    If ((Not lcklout Is Nothing) AndAlso lcklout.Count > 0) Then
                        alerts.AddRange(lcklout)
                    End If
                    If ((Not rcklout Is Nothing) AndAlso rcklout.Count > 0) Then
                        alerts.AddRange(rcklout)
                    End If

                Case eSites.localSite
                    If (LocalSiteReflector Is Nothing) Then
                        Return False
                    End If
                    Dim lcklout = LocalSiteReflector.getHSSAlertMessages(CInt(cbxHSSOperStates.SelectedValue), p_HSSRFPStatus)
                    ' With only the local site supported, the remote state passed is INSTALLED,
                    ' which IsMasterSwitchNeeded never counts. Example: local is master, so the
                    ' answer is False whatever the local choice.
                    isMasterSwitchNeeded = Me.IsMasterSwitchNeeded(CInt(cbxHSSOperStates.SelectedValue), eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED)

                    If ((Not lcklout Is Nothing) AndAlso lcklout.Count > 0) Then
                        alerts.AddRange(lcklout)
                    End If
                Case eSites.remoteSite
                    If (RemoteSiteReflector Is Nothing) Then
                        Return False
                    End If

                    Dim rcklout = RemoteSiteReflector.getHSSAlertMessages(CInt(cbxHSSOperStates.SelectedValue), p_HSSRFPStatus)
                    isMasterSwitchNeeded = Me.IsMasterSwitchNeeded(eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED, CInt(cbxHSSOperStates.SelectedValue))
                    If ((Not rcklout Is Nothing) AndAlso rcklout.Count > 0) Then
                        alerts.AddRange(rcklout)
                    End If
            End Select
            ' The master-switch warning is added only when the local product is an FCC DFS product
            ' and IsMasterSwitchNeeded returned True.
            If LocalProductId.IsFCCDFSProduct AndAlso isMasterSwitchNeeded Then
                alerts.Add(New CAlertObj(eAlertIds.RFP_anyStateChanged, eNodeNames.HssDev, eSeverities.Warning))
            End If



            ' Any change to the RFP selection adds this warning, regardless of the chosen
            ' operating state.
            If p_rfpDirty Then
                alerts.Add(New CAlertObj(eAlertIds.OperStateRfpOffDfs, eNodeNames.HssDev, eSeverities.Warning))
            End If

            ' alerts is created at the top and never set to Nothing, so in practice this returns
            ' True only when the list is empty.
            If (alerts Is Nothing) OrElse (alerts.Count() = 0) Then
                Return True
            End If

            ' Alerts are queued under eWizardHSS and prompted with this form as owner. The
            ' prompt's answer becomes the result, and the local list is then cleared.
            AlertsManager.AddAlerts(AlertsManager.eSenders.eWizardHSS, alerts)
            success = AlertsManager.PromptAlerts(AlertsManager.eSenders.eWizardHSS, Me)
            alerts.Clear()
            Return success

        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' Returning False on an exception makes ReturnHSSParams leave the form open and store
            ' nothing.
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Shows the full text if it fits with room for one "W" plus an 18-pixel margin. Otherwise it
    ''' drops characters from the end until text plus "...W" plus the margin fits, then appends
    ''' "...". Example: width 100 with "...W" measuring 22 keeps trimming until the text measures at
    ''' most 60.
    ''' </summary>
    Private Sub SetText(ByVal Text As String, ByRef p_myControl As Control)
        Const nMargin As Integer = 18
        ' The Graphics object is used only for measuring and is disposed in Finally, even on
        ' error.
        Dim g As Graphics = Me.CreateGraphics
        Dim strBld As Text.StringBuilder = New Text.StringBuilder(Text)
        Try
            If (p_myControl.Width >= g.MeasureString(Text, p_myControl.Font).Width + g.MeasureString("W", p_myControl.Font).Width + nMargin) Then
                p_myControl.Text = Text
                Exit Sub
            End If
            Dim nStrWidth As Single = g.MeasureString("...W", p_myControl.Font).Width + nMargin

            ' If even the empty string does not fit, Remove is called with index -1 and throws.
            ' The catch then falls back to the full text.
            While (p_myControl.Width < g.MeasureString(strBld.ToString, p_myControl.Font).Width + nStrWidth)
                strBld.Remove(strBld.Length - 1, 1)
            End While
            strBld.Append("...")
            p_myControl.Text = strBld.ToString
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

            ' Any failure leaves the control showing the untruncated text.
            p_myControl.Text = Text
        Finally
            g.Dispose()
            g = Nothing
            strBld = Nothing
        End Try


    End Sub

    Private Sub AddHandlers()

        Try

            ' DataUpdated lets the form re-evaluate which radios are enabled when a reflector
            ' finishes a query while the dialog is open.
            If Not LocalSiteReflector Is Nothing Then
                AddHandler LocalSiteReflector.DataUpdated, AddressOf DataUpdatedLocal
            End If
            If Not RemoteSiteReflector Is Nothing Then
                AddHandler RemoteSiteReflector.DataUpdated, AddressOf DataUpdatedRemote
            End If
            If Not cbxHSSOperStates Is Nothing Then
                AddHandler cbxHSSOperStates.SelectedValueChanged, AddressOf cbxHSSOperStates_SelectedValueChanged
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Detaches exactly what AddHandlers attached, plus the RFP ChangeSelected handler.
    ''' </summary>
    Private Sub RemoveHandlers()

        Try
            If Not LocalSiteReflector Is Nothing Then
                RemoveHandler LocalSiteReflector.DataUpdated, AddressOf DataUpdatedLocal
            End If
            If Not RemoteSiteReflector Is Nothing Then
                RemoveHandler RemoteSiteReflector.DataUpdated, AddressOf DataUpdatedRemote
            End If
            If Not cbxHSSOperStates Is Nothing Then
                RemoveHandler cbxHSSOperStates.SelectedValueChanged, AddressOf cbxHSSOperStates_SelectedValueChanged
            End If

            'Unregister RFP Current 
            If Not m_CtlHSSRFPStatus Is Nothing AndAlso Not m_CtlHSSRFPStatus.IsRFPCurrentEnabled() Then
                RemoveHandler m_CtlHSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
            End If
        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle data updated even of local site
    ''' </summary>
    ''' <param name="p_queryStage">Query stage</param>
    ''' -----------------------------------------------------------------------------
    Private Sub DataUpdatedLocal(ByVal p_queryStage As eQueryStages)
        Try
            ' Intermediate query stages are ignored. Only a finished query re-evaluates the local
            ' radio's enabled state; the combo is not reloaded.
            If (p_queryStage = eQueryStages.QUERY_COMPLETE) Then
                UpdateHSSConfigForm(eSites.localSite)
            End If
        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Handle data updated even of remote site
    ''' </summary>
    ''' <param name="p_queryStage">Query stage</param>
    ''' -----------------------------------------------------------------------------
    Private Sub DataUpdatedRemote(ByVal p_queryStage As eQueryStages)
        Try
            If (p_queryStage = eQueryStages.QUERY_COMPLETE) Then
                UpdateHSSConfigForm(eSites.remoteSite)
            End If
        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Update HSS configuration form.
    ''' </summary>
    ''' <param name="p_updatedSite">Updated site</param>
    ''' -----------------------------------------------------------------------------
    Private Sub UpdateHSSConfigForm(ByVal p_updatedSite As eSites)

        Try

            ' A site's radio is disabled while its HSSState is missing or the site is only
            ' Installed, and stays disabled when the form supports only the other site.
            Select Case p_updatedSite
                ' Each radio is checked independently with the same rule the single-site cases
                ' use. Only Enabled changes; Checked and the combo value are left as they are.
                Case eSites.bothSites
                    If ((LocalSiteReflector.HSSState Is Nothing) OrElse LocalSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED) Then
                        rbtnLocal.Enabled = False
                    Else
                        rbtnLocal.Enabled = (m_supportedSites <> eSites.remoteSite)

                    End If

                    If RemoteSiteReflector.HSSState Is Nothing OrElse RemoteSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED Then
                        rbtnRemote.Enabled = False
                    Else
                        rbtnRemote.Enabled = (m_supportedSites <> eSites.localSite)
                    End If
                Case eSites.localSite
                    If ((LocalSiteReflector.HSSState Is Nothing) OrElse LocalSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED) Then
                        rbtnLocal.Enabled = False
                    Else
                        rbtnLocal.Enabled = (m_supportedSites <> eSites.remoteSite)
                    End If
                Case eSites.remoteSite
                    If RemoteSiteReflector.HSSState Is Nothing OrElse RemoteSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.CURRENT_OPER_STATE_INSTALLED Then
                        rbtnRemote.Enabled = False
                    Else
                        rbtnRemote.Enabled = (m_supportedSites <> eSites.localSite)
                    End If

            End Select


        Catch ex As Exception

            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' The answer depends on the local reflector's community type. For a master it looks at the
    ''' remote desired state, for a slave at the local one, and in either case it returns True for
    ''' Enabled, Standby or Fault. Any other community type, or an exception, gives False.
    ''' </summary>
    Friend Function IsMasterSwitchNeeded(ByVal p_localDesiredHSSOperState As eHSSOperatingStates, _
                                ByVal p_remoteDesiredHSSOperState As eHSSOperatingStates _
                                ) As Boolean

        Try
            Dim needAck As Boolean = False
            Dim et As eCommunityType = LocalSiteReflector.MasterCommunityType
            If et = eCommunityType.MASTER_COMMUNITY_TYPE Then 'local is master  
                'need ack if remote goes enable or disable
                Select Case p_remoteDesiredHSSOperState
                    ' Example: local is master and the remote desired state is Disabled, so
                    ' needAck is False. With remote Fault it is True.
                    Case eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED, eHSSOperatingStates.CURRENT_OPER_STATE_STANDBY, eHSSOperatingStates.CURRENT_OPER_STATE_FAULT
                        needAck = True
                    Case Else
                        needAck = False
                End Select
            ElseIf et = eCommunityType.SLAVE_COMMUNITY_TYPE Then
                ' Example: local is slave and the local desired state is Standby, so needAck is
                ' True.
                Select Case p_localDesiredHSSOperState
                    Case eHSSOperatingStates.CURRENT_OPER_STATE_ENABLED, eHSSOperatingStates.CURRENT_OPER_STATE_STANDBY, eHSSOperatingStates.CURRENT_OPER_STATE_FAULT
                        needAck = True
                    Case Else
                        needAck = False
                End Select
            End If


            Return needAck

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' True only after a confirmed OK on which the combo reported a change.
    ''' </summary>
    Public ReadOnly Property IsOperStateDirty() As Boolean
        Get
            Return m_isOperStateDirty
        End Get
    End Property

    ''' <summary>
    ''' True only after a confirmed OK that met the HSS2 RFP condition in ReturnHSSParams.
    ''' </summary>
    Public ReadOnly Property IsRFPStateDirty() As Boolean
        Get
            Return m_isRFPStateDirty
        End Get
    End Property
    ''' <summary>
    '''   Sets the Desired RFP State
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public ReadOnly Property DesiredRFPState() As eHSSExtPulseTypes
        Get

            ' Read it only when IsRFPStateDirty is True; otherwise the value was never set.
            Return m_desiredRFPState
        End Get
    End Property
    ''' <summary>
    ''' CURRENT_OPER_STATE_DISABLED whenever the remote radio was the one checked on OK.
    ''' </summary>
    Public ReadOnly Property DesiredOperStateLocal() As eHSSOperatingStates
        Get
            Return m_desiredOperStateLocal
        End Get
    End Property

    ''' <summary>
    ''' CURRENT_OPER_STATE_DISABLED whenever the local radio was the one checked on OK.
    ''' </summary>
    Public ReadOnly Property DesiredOperStateRemote() As eHSSOperatingStates
        Get
            Return m_desiredOperStateRemote
        End Get
    End Property

End Class
