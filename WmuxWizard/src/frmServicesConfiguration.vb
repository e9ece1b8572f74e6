' Lets the user pick a TDM trunk type (E1 or T1, otherwise Ethernet) and the TDM ports that carry
' services for a link. On OK it writes the type to both sites and raises a services-updated
' interrupt. The constructor builds the port control and a hidden notification label. The caller
' then runs InitFormData, or UpdateFormData, which resets the controls and, on the first call,
' derives the stored type, counts and services that later calls reuse. The event handlers, wired
' on Load and removed on FormClosing, keep the spinner, port boxes and status labels in step
' around the shared cap m_maxAvailableNum.
#Region "Imports"

Imports WmuxCommonCS
Imports WmuxCommonCS.ErrorLogger
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.CARAServiceWrapper


#End Region

Partial Public Class frmServicesConfiguration

#Region "Declarations"

    ''' <summary>
    ''' Cap on how many ports may be selected for the type now chosen. It is copied from the E1 or
    ''' T1 count when the type is set or changed, and is read by the port handler, the spinner,
    ''' Enable Maximum and OK.
    ''' </summary>
    Private m_maxAvailableNum As Integer = 0
    ''' <summary>
    ''' Per-type counts stored on the first InitFormData call, as bitmaskToTrueCount of the masks
    ''' passed in; later calls reuse them.
    ''' </summary>
    Private m_maxAvailableNumE1 As Integer = 0
    Private m_maxAvailableNumT1 As Integer = 0

    ''' <summary>
    ''' Services bitmap. It is set from the caller on first initialization and from the checked
    ''' ports on OK.
    ''' </summary>
    Private m_desiredServices As Integer
    ''' <summary>
    ''' Set by AnalyzeTdmType on the first initialization and from the radio buttons on OK;
    ''' non-first initializations keep using it.
    ''' </summary>
    Private m_desiredTDMType As eTrunksType

    ''' <summary>
    ''' Created in the constructor; most methods dereference it without a null check.
    ''' </summary>
    Private ctlTDMPorts As ctlTDMPortsServices = Nothing
    Private lblNotification As CLabelNotify = Nothing

    ''' <summary>
    ''' Read only by CheckForBannedServices, where Modify can turn the warning icon into an info
    ''' icon.
    ''' </summary>
    Private m_operation As eOperation

    ''' <summary>
    ''' When True, OK refuses a non-empty selection with fewer set bits than the master site's
    ''' active trunks.
    ''' </summary>
    Private m_jbChanged As Boolean = False

    ''' <summary>
    ''' Cleared by every InitFormData call and set by OK after SetTDMType succeeds. It then stays
    ''' True for later OK clicks and is exposed through IsTDMTypeChanged.
    ''' </summary>
    Private m_tdmTypeChanged As Boolean = False

    ''' <summary>
    ''' ReadOnly, so these can be assigned only in the constructor, and they must be set before
    ''' AddNotificationLabel reads them.
    ''' </summary>
    Private ReadOnly TDM_TYPE_NOTIFICATION_TEXT As String
    Private ReadOnly TDM_TYPE_NOTIFICATION_TOOLTIP As String
    Private ReadOnly TDM_SELECTION_NOT_ALLOWED As String

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The order matters: the designer controls must exist and the strings must be set before the
    ''' port control and notification label are built into their panels.
    ''' </summary>
    Public Sub New(ByVal p_operation As WmuxCommonCS.GlobalConsts.eOperation)

        InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)

        TDM_TYPE_NOTIFICATION_TEXT = frmServicesConfigurationMsg_ChangeTdmTypeEth
        TDM_TYPE_NOTIFICATION_TOOLTIP = frmServicesConfigurationMsg_ChangeTdmTypeClearTdm
        TDM_SELECTION_NOT_ALLOWED = frmHSSConfigurationMsg_LargeSelectedNumber

        m_operation = p_operation
        AddTDMPortsControl()
        AddNotificationLabel()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Puts the port control and status labels back to a neutral state with the Ethernet-only text.
    ''' InitFormData calls it first; if InitTDMTypeConfiguration returns False, these values are
    ''' what the user sees.
    ''' </summary>
    Private Sub SetTDMDefaultValues()

        Try

            ctlTDMPorts.ResetPorts()
            lblMaxServicesValue.Text = genMsg_WmuxEthernetOnly
            stsLblCurrentSelectionValue.Text = 0.ToString
            stsLblRemainingSelectionValue.Text = 0.ToString

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Attached on Load and detached on FormClosing. Both radio buttons share one handler, and the
    ''' port control is given TDMPort_CheckedChanged as its CheckedChangedHandler.
    ''' </summary>
    Private Sub AddHandlers()
        Try

            AddHandler rbtnT1.CheckedChanged, AddressOf TDMType_CheckedChanged
            AddHandler rbtnE1.CheckedChanged, AddressOf TDMType_CheckedChanged

            AddHandler nupEnableN.ValueChanged, AddressOf nupEnableN_ValueChanged

            ctlTDMPorts.AddHandlers(New CheckedChangedHandler(AddressOf TDMPort_CheckedChanged))

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors AddHandlers one for one.
    ''' </summary>
    Private Sub RemoveHandlers()
        Try

            RemoveHandler rbtnT1.CheckedChanged, AddressOf TDMType_CheckedChanged
            RemoveHandler rbtnE1.CheckedChanged, AddressOf TDMType_CheckedChanged

            RemoveHandler nupEnableN.ValueChanged, AddressOf nupEnableN_ValueChanged

            ctlTDMPorts.RemoveHandlers()

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The port count is the smaller mounted-trunk count of the two sites, so 8 local and 4 remote
    ''' gives a control with 4. The panel is cleared first so the new control is its only child.
    ''' </summary>
    Private Sub AddTDMPortsControl()
        Try

            Dim maxPorts As Integer = Math.Min(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, _
                                               Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr)

            ctlTDMPorts = New ctlTDMPortsServices(maxPorts)
            pnlTDMPorts.Controls.Clear()
            ctlTDMPorts.Dock = DockStyle.Fill
            pnlTDMPorts.Controls.Add(ctlTDMPorts)

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' p_enable drives both groups. The read-only branch only disables the inner controls, so with
    ''' p_isReadonly False they keep whatever Enabled state they already had.
    ''' </summary>
    Private Sub EnableControls(ByVal p_enable As Boolean, ByVal p_isReadonly As Boolean)
        Try

            grpTDMType.Enabled = p_enable
            grpTDMPorts.Enabled = p_enable
            If p_isReadonly Then

                rbtnE1.Enabled = Not p_isReadonly
                rbtnT1.Enabled = Not p_isReadonly
                pnlTDMPorts.Enabled = Not p_isReadonly
                btnEnableMaximum.Enabled = Not p_isReadonly
                btnDisableAll.Enabled = Not p_isReadonly
                pnlEnableN.Enabled = Not p_isReadonly
            End If

            ' A Fibber link always gets a disabled, read-only port control. A DualLink compares
            ' licensed with mounted counts, both taken as the smaller of the two sites: mounted 8
            ' and licensed 4 passes 4 to DisableUnLicensePorts.
            If Link.LinkType = eProjectType.Fibber Then
                ctlTDMPorts.Enabled = False
                ctlTDMPorts.IsReadOnly = True
            ElseIf Link.LinkType = eProjectType.DualLink Then

                Dim maxPorts As Integer = Math.Min(Link.LocalSiteReflector.IDUObj.MountedTrunksNbr, _
                                                   Link.RemoteSiteReflector.IDUObj.MountedTrunksNbr)
                Dim licensedPorts As Integer = Math.Min(Link.LocalSiteReflector.IDUObj.LicensedTrunksNbr, _
                                                        Link.RemoteSiteReflector.IDUObj.LicensedTrunksNbr)

                If licensedPorts < maxPorts Then
                    ctlTDMPorts.DisableUnLicensePorts(licensedPorts)
                End If
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Built hidden with the type-change warning text and tooltip. InitTDMTypeConfiguration reveals
    ''' it once services exist, and its Visible flag also guards the one-time form resize there.
    ''' </summary>
    Private Sub AddNotificationLabel()
        Try
            lblNotification = New CLabelNotify(True)
            pnlNotoification.Controls.Clear()
            lblNotification.Dock = DockStyle.Fill

            lblNotification.NotificatinIcon = eNotifyIcon.Warning
            lblNotification.Text = TDM_TYPE_NOTIFICATION_TEXT
            lblNotification.TextAlign = ContentAlignment.MiddleLeft
            lblNotification.TooltipText = TDM_TYPE_NOTIFICATION_TOOLTIP
            lblNotification.Visible = False

            pnlNotoification.Controls.Add(lblNotification)

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the radio button that matches the type and takes that type's cap. Any other type
    ''' unchecks both buttons and leaves m_maxAvailableNum as it was. Returns False to tell
    ''' InitFormData to skip the port and spinner setup.
    ''' </summary>
    Private Function InitTDMTypeConfiguration(ByVal p_currentServicesBitmap As Integer, ByVal p_TDMType As eTrunksType, ByVal p_isFirstTime As Boolean) As Boolean
        Try
            Dim retVal As Boolean = True

            If p_TDMType = eTrunksType.E1 Then
                rbtnE1.Checked = True
                m_maxAvailableNum = m_maxAvailableNumE1
            ElseIf p_TDMType = eTrunksType.T1 Then
                rbtnT1.Checked = True
                m_maxAvailableNum = m_maxAvailableNumT1
            Else
                rbtnE1.Checked = False
                rbtnT1.Checked = False
            End If

            ' On the first call, the radio states just set become the initial values that
            ' IsTDMTypeDirty compares against.
            If p_isFirstTime Then
                UpdateTdmTypeInitialValues()
            End If


            ' Nothing in the code hides the label again once it is shown, so the shrink by the
            ' type panel height and the group caption change happen at most once per form
            ' instance.
            If p_currentServicesBitmap > 0 Then

                If Not lblNotification.Visible Then
                    Me.Size = New Size(Me.Width, Me.Height - pnlTDMType.Height)
                    lblNotification.Visible = True

                    If p_TDMType = eTrunksType.E1 Then
                        grpTDMPorts.Text = "E1 " & ctlTDMService1800Msg_Ports
                    ElseIf p_TDMType = eTrunksType.T1 Then
                        grpTDMPorts.Text = "T1 " & ctlTDMService1800Msg_Ports
                    End If

                End If

            ElseIf p_currentServicesBitmap = 0 Then

                If p_TDMType = eTrunksType.Ethernet Then
                    grpTDMPorts.Enabled = False
                    retVal = False

                End If
            End If

            Return retVal

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            ' An exception also makes InitFormData skip the port setup.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Active services are selected on the control, and the type group is locked while they exist.
    ''' Remaining is the cap minus the selected count, clamped at zero: cap 8 with 3 selected shows
    ''' 5, while cap 4 with 6 selected shows 0 instead of -2.
    ''' </summary>
    Private Sub InitTDMPortsConfiguration(ByVal p_isFirstTime As Boolean)
        Try
            If m_desiredServices > 0 Then
                ctlTDMPorts.SelectActiveServices(m_desiredServices, p_isFirstTime)
                grpTDMType.Enabled = False
            End If

            lblMaxServicesValue.Text = getServicesDisplayValue(m_maxAvailableNum, m_desiredTDMType)
            stsLblCurrentSelectionValue.Text = bitmaskToTrueCount(m_desiredServices).ToString

            If (m_maxAvailableNum - bitmaskToTrueCount(m_desiredServices)) <= 0 Then
                stsLblRemainingSelectionValue.Text = "0"
            Else
                stsLblRemainingSelectionValue.Text = (m_maxAvailableNum - bitmaskToTrueCount(m_desiredServices)).ToString
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' A TDM type is kept only when both sites agree. Local E1 with remote T1, or any other value,
    ''' yields Ethernet.
    ''' </summary>
    Private Function AnalyzeTdmType(ByVal p_TDMTypeLocal As eTrunksType, _
                                    ByVal p_TDMTypeRemote As eTrunksType) As eTrunksType
        Try

            Dim retVal As eTrunksType = eTrunksType.Ethernet

            If (p_TDMTypeLocal = eTrunksType.E1 And _
                p_TDMTypeRemote = eTrunksType.E1) Then
                retVal = eTrunksType.E1
            ElseIf p_TDMTypeLocal = eTrunksType.T1 And _
                p_TDMTypeRemote = eTrunksType.T1 Then
                retVal = eTrunksType.T1
            End If

            Return retVal

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return eTrunksType.Ethernet
        End Try
    End Function

    ''' <summary>
    ''' The Maximum is raised to the selected count when the selection exceeds the cap, because
    ''' NumericUpDown throws if Value is set above Maximum. For example, 6 selected with a cap of 4
    ''' gives Maximum 6 and Value 6.
    ''' </summary>
    Private Sub InitEnableNControl()
        Try

            Dim selectedServicesNum As Integer = bitmaskToTrueCount(m_desiredServices)

            If selectedServicesNum > m_maxAvailableNum Then
                nupEnableN.Maximum = selectedServicesNum
            Else
                nupEnableN.Maximum = m_maxAvailableNum
            End If

            nupEnableN.Value = selectedServicesNum

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only an unavailable-service record on the master site with reason eHSS or eThroughput counts
    ''' as banned. The HSS operating state, HSM versus HSC or Standby_Master, then picks the tooltip
    ''' text.
    ''' </summary>
    Private Sub CheckForBannedServices(ByVal p_TDMType As eTrunksType)
        Try

            Dim bIsBannedType As Boolean = False
            Dim uReason As eTDMUnavailableReasons = CType(-1, eTDMUnavailableReasons)
            Dim sTooltip As String = String.Empty
            Dim icon As eNotifyIcon = Nothing

            If p_TDMType = eTrunksType.E1 Then
                If Not Link.MasterSiteReflector.UnavailableE1Service Is Nothing AndAlso _
                    (Link.MasterSiteReflector.UnavailableE1Service.TDMUReason = eTDMUnavailableReasons.eHSS OrElse _
                     Link.MasterSiteReflector.UnavailableE1Service.TDMUReason = eTDMUnavailableReasons.eThroughput) Then

                    bIsBannedType = True
                    uReason = Link.MasterSiteReflector.UnavailableE1Service.TDMUReason
                End If
            ElseIf p_TDMType = eTrunksType.T1 Then
                If Not Link.MasterSiteReflector.UnavailableT1Service Is Nothing AndAlso _
                    (Link.MasterSiteReflector.UnavailableT1Service.TDMUReason = eTDMUnavailableReasons.eHSS OrElse _
                     Link.MasterSiteReflector.UnavailableT1Service.TDMUReason = eTDMUnavailableReasons.eThroughput) Then

                    bIsBannedType = True
                    uReason = Link.MasterSiteReflector.UnavailableT1Service.TDMUReason
                End If
            End If

            If bIsBannedType Then
                If uReason = eTDMUnavailableReasons.eHSS Then
                    If Not Link.MasterSiteReflector.HSSState Is Nothing Then
                        If Link.MasterSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.HSM Then
                            sTooltip = genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSM
                        ElseIf Link.MasterSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.HSC OrElse _
                        Link.MasterSiteReflector.HSSState.CurrentOperatingState = eHSSOperatingStates.Standby_Master Then
                            sTooltip = genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSC
                        End If
                    End If
                ElseIf uReason = eTDMUnavailableReasons.eThroughput Then
                    sTooltip = genMsg_TDM_UNAVAILABLE_DUE_THROUGHPUT

                End If

                ' With no tooltip, for example an HSS reason with no HSS state or some other
                ' state, the method returns and leaves any icon already in the panel untouched.
                If sTooltip <> String.Empty Then
                    icon = eNotifyIcon.Warning
                Else
                    Return
                End If

                ' In Modify, a master site whose desired trunks exceed its active trunks shows the
                ' same text with an info icon instead of a warning.
                If m_operation = eOperation.Modify Then
                    'Protection against opening the link with Ethernet type but in the same manner 
                    'allow the customer to open the link as two 1+0 separately 
                    If Link.MasterSiteReflector.DesiredTrunks > 0 AndAlso _
                        Link.MasterSiteReflector.DesiredTrunks > Link.MasterSiteReflector.ActiveTrunks Then
                        icon = eNotifyIcon.Info
                    End If
                End If

            Else
                ' A type that is not banned also returns without clearing the panel.
                ' TDMType_CheckedChanged does not call RemoveServicesInformationIcon, so an icon
                ' from the other type can remain.
                Return
            End If


            ' Any run that reaches this point has set icon to Warning or Info.
            If Not icon = eNotifyIcon.None Then

                Dim lblNotificaton As New CLabelNotify(True)
                pnlServiceIcon.Controls.Clear()
                lblNotificaton.NotificatinIcon = icon
                lblNotificaton.TooltipText = sTooltip
                lblNotificaton.Dock = DockStyle.Fill
                pnlServiceIcon.Controls.Add(lblNotificaton)

            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the one label placed by CheckForBannedServices. A failed cast is caught, and the
    ''' panel is still cleared.
    ''' </summary>
    Private Sub RemoveServicesInformationIcon()
        Try

            If pnlServiceIcon.Controls.Count > 0 Then
                Dim removedLbl As CLabelNotify = CType(pnlServiceIcon.Controls(0), CLabelNotify)
                removedLbl.Dispose()
                pnlServiceIcon.Controls.Clear()
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            pnlServiceIcon.Controls.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Both sites get the same type, then the slave site is written before the master. And does not
    ''' short-circuit, so the master write runs even if the slave write failed, and the result is
    ''' True only when both succeed.
    ''' </summary>
    Private Function SetTDMType() As Boolean
        Try
            Dim retval As Boolean = False
            Link.LocalSiteReflector.TDMType = m_desiredTDMType
            Link.RemoteSiteReflector.TDMType = m_desiredTDMType
            retval = Link.SlaveSiteReflector.setObjData()
            retval = (retval And Link.MasterSiteReflector.setObjData())
            Return retval

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Records each radio button's current Checked state as its initial value. It runs on the first
    ''' initialization and after a successful type write.
    ''' </summary>
    Private Sub UpdateTdmTypeInitialValues()
        rbtnE1.UpdateInitialValue(rbtnE1.Checked)
        rbtnT1.UpdateInitialValue(rbtnT1.Checked)
    End Sub

#End Region

#Region "Internal Methods"

    ''' <summary>
    ''' Refreshes the state and controls of the form according to the parameters set
    ''' on opening.
    ''' </summary>
    Friend Sub InitFormData(ByVal p_serviceBitmap As Integer, _
                            ByVal p_TDMTypeLocal As eTrunksType, _
                            ByVal p_TDMTypeRemote As eTrunksType, _
                            ByVal p_maxAvailableNumE1 As Integer, _
                            ByVal p_maxAvailableNumT1 As Integer, _
                            ByVal p_isFirstTime As Boolean, _
                            ByVal p_isReadonly As Boolean, _
                            ByVal p_jbChanged As Boolean)
        ' EnableControls and SetTDMDefaultValues run first, so every call starts from a reset
        ' state before the stored values are applied.
        Try
            Dim success As Boolean = True

            EnableControls(True, p_isReadonly)
            SetTDMDefaultValues()

            m_jbChanged = p_jbChanged

            m_tdmTypeChanged = False

            ' Only the first call reads the type and mask arguments. The icon is removed before
            ' CheckForBannedServices so an old icon does not survive.
            If p_isFirstTime Then

                m_maxAvailableNumE1 = bitmaskToTrueCount(p_maxAvailableNumE1)
                m_maxAvailableNumT1 = bitmaskToTrueCount(p_maxAvailableNumT1)
                m_desiredServices = p_serviceBitmap
                m_desiredTDMType = AnalyzeTdmType(p_TDMTypeLocal, p_TDMTypeRemote)
                success = InitTDMTypeConfiguration(m_desiredServices, m_desiredTDMType, p_isFirstTime)
                RemoveServicesInformationIcon()
                CheckForBannedServices(m_desiredTDMType)

            Else

                ' Later calls reuse the stored type and counts. p_serviceBitmap here only decides
                ' the notification and Ethernet handling; it does not replace m_desiredServices.
                success = InitTDMTypeConfiguration(p_serviceBitmap, m_desiredTDMType, p_isFirstTime)

            End If

            ' When this is False, the defaults from SetTDMDefaultValues stay on screen.
            If success Then
                InitTDMPortsConfiguration(p_isFirstTime)
                InitEnableNControl()
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' InitFormData reads the type and mask arguments only when p_isFirstTime is True. With False,
    ''' the type and counts stored by the first call stay in use.
    ''' </summary>
    Friend Sub UpdateFormData(ByVal p_currentServiceBitmap As Integer, _
                              ByVal p_isFirstTime As Boolean, _
                              ByVal p_isReadOnly As Boolean, _
                              ByVal p_jbChanged As Boolean)
        InitFormData(p_currentServiceBitmap, CType(-1, eTrunksType), CType(-1, eTrunksType), 0, 0, p_isFirstTime, p_isReadOnly, p_jbChanged)
    End Sub

#End Region

#Region "Handlers"

    ''' <summary>
    ''' The event wiring lasts only while the form is open, from Load until FormClosing.
    ''' </summary>
    Private Sub frmServicesConfiguration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            AddHandlers()

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub frmServicesConfiguration_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            RemoveHandlers()

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Both buttons raise this, the one being cleared as well as the one being checked. Each run
    ''' reads rbtnE1, so anything other than E1 checked is treated as T1. The port group is
    ''' re-enabled in case Ethernet initialization disabled it.
    ''' </summary>
    Private Sub TDMType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            If Not grpTDMPorts.Enabled Then
                grpTDMPorts.Enabled = True
            End If

            If rbtnE1.Checked Then

                m_maxAvailableNum = m_maxAvailableNumE1

                lblMaxServicesValue.Text = getServicesDisplayValue(m_maxAvailableNum, eTrunksType.E1)

                CheckForBannedServices(eTrunksType.E1)

            Else

                m_maxAvailableNum = m_maxAvailableNumT1

                lblMaxServicesValue.Text = getServicesDisplayValue(m_maxAvailableNum, eTrunksType.T1)

                CheckForBannedServices(eTrunksType.T1)

            End If

            ' Remaining shows the full cap, without subtracting the current selection.
            nupEnableN.Maximum = m_maxAvailableNum

            stsLblRemainingSelectionValue.Text = m_maxAvailableNum.ToString

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When a check pushes the count over the cap, the sender is unchecked, which raises this
    ''' handler again with a count back within the cap. With a cap of 4, checking a fifth port
    ''' undoes that check.
    ''' </summary>
    Private Sub TDMPort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            Dim selectedTdmPorts As Integer = ctlTDMPorts.CheckedPortsNumber

            If selectedTdmPorts > m_maxAvailableNum Then
                CType(sender, cmpTDMPort).CheckState = CheckState.Unchecked
            Else

                stsLblCurrentSelectionValue.Text = selectedTdmPorts.ToString
                stsLblRemainingSelectionValue.Text = (m_maxAvailableNum - selectedTdmPorts).ToString

                ' The type may change only when no port is selected and the local site's active
                ' service index is 0; the same rule is used in btnDisableAll_Click.
                If selectedTdmPorts = 0 Then
                    If Link.LocalSiteReflector.ActiveService.ServiceIndex = 0 Then
                        grpTDMType.Enabled = True
                    End If
                Else
                    grpTDMType.Enabled = False
                End If


                ' The spinner handler is detached while syncing, so setting the value does not
                ' call SelectFirstN and overwrite the ports the user picked.
                If nupEnableN.Value <> selectedTdmPorts Then

                    RemoveHandler nupEnableN.ValueChanged, AddressOf nupEnableN_ValueChanged
                    nupEnableN.Value = selectedTdmPorts
                    AddHandler nupEnableN.ValueChanged, AddressOf nupEnableN_ValueChanged

                End If

            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The guard on m_jbChanged blocks the case shown: if the master has 4 active-trunk bits and
    ''' the selection has 2, a message appears and the form stays open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            Dim selectedPorts As Integer = DesiredTDMPorts
            If m_jbChanged AndAlso selectedPorts > 0 AndAlso bitmaskToTrueCount(selectedPorts) < bitmaskToTrueCount(Link.MasterSiteReflector.ActiveTrunks) Then
                MessageBox.Show(ServicesPreventConfig, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            m_desiredServices = selectedPorts
            m_desiredTDMType = DesiredTDMType

            ' The type is written to the sites before the ports are checked. A later return on the
            ' cap check leaves the type already written.
            If IsTDMTypeDirty Then

                Dim successOperation As Boolean = SetTDMType()

                If successOperation Then

                    UpdateTdmTypeInitialValues()
                    m_tdmTypeChanged = True

                End If

            End If

            ' An empty selection raises no interrupt. The service index is built from the selected
            ' count and the chosen type, then a progress dialog is shown modally before the form
            ' closes.
            If m_desiredServices > 0 AndAlso _
               (m_tdmTypeChanged OrElse IsTDMPortsDirty) Then

                If nupEnableN.Value > m_maxAvailableNum Then

                    MessageBox.Show(TDM_SELECTION_NOT_ALLOWED, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                Link.LinkManager.RaiseBLInterrupt(eBLInterruptTypes.ServicesUpdated, getServicesIndex(bitmaskToTrueCount(m_desiredServices), m_desiredTDMType), eCommunityType.eNone)

                Dim progress As New BraveRo.ProgressFrm(frmCnfgMilRTMsg_RetrievingData, 2)
                progress.ShowDialog(Me)
                progress.Dispose()
                progress = Nothing

            End If

            Me.Close()
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes without writing anything or setting DialogResult.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Drives the port selection from the spinner, converting its Decimal value to Int32.
    ''' </summary>
    Private Sub nupEnableN_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            ctlTDMPorts.SelectFirstN(Convert.ToInt32(nupEnableN.Value))

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Moving the spinner to its minimum goes through nupEnableN_ValueChanged, which calls
    ''' SelectFirstN with that minimum.
    ''' </summary>
    Private Sub btnDisableAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisableAll.Click
        Try

            nupEnableN.Value = nupEnableN.Minimum

            If Link.LocalSiteReflector.ActiveService.ServiceIndex = 0 Then
                grpTDMType.Enabled = True
            Else
                grpTDMType.Enabled = False
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If InitEnableNControl raised Maximum above the cap, this lowers the selection to the cap,
    ''' for example from 6 to 4.
    ''' </summary>
    Private Sub btnEnableMaximum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnableMaximum.Click
        Try

            nupEnableN.Value = m_maxAvailableNum

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Compares the radio buttons' state with the initial values recorded by
    ''' UpdateTdmTypeInitialValues.
    ''' </summary>
    Friend ReadOnly Property IsTDMTypeDirty() As Boolean
        Get
            Return (rbtnE1.IsDirty OrElse rbtnT1.IsDirty)
        End Get
    End Property

    Friend ReadOnly Property IsTDMPortsDirty() As Boolean
        Get
            Return ctlTDMPorts.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' If the control throws, the error is logged and the getter ends without a Return, so Visual
    ''' Basic returns the Integer default of 0.
    ''' </summary>
    Friend ReadOnly Property DesiredTDMPorts() As Integer
        Get

            Try

                Return ctlTDMPorts.GetSelectedServices()

            Catch ex As Exception
                addToLog(ex.StackTrace, ex.Message)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' With neither button checked, the result is Ethernet, matching AnalyzeTdmType's default.
    ''' </summary>
    Friend ReadOnly Property DesiredTDMType() As eTrunksType
        Get
            If rbtnE1.Checked Then
                Return eTrunksType.E1
            ElseIf rbtnT1.Checked Then
                Return eTrunksType.T1
            End If

            Return eTrunksType.Ethernet
        End Get
    End Property

    ''' <summary>
    ''' True after OK has written the type successfully, until the next InitFormData call.
    ''' </summary>
    Friend ReadOnly Property IsTDMTypeChanged() As Boolean
        Get
            Return m_tdmTypeChanged
        End Get
    End Property

#End Region


End Class
