' Wizard page that shows and edits the local node's TDM backup mode using two radio buttons (air
' first or external first) and an enable checkbox. InitPageData reads the mode from
' Link.LocalMonitor, sets the controls, records their values as the baseline and then reconnects
' the radio handlers. The TDMBackupMode property maps the controls back to one of four modes.
' ValidatePageData rejects UNKNOWN and stores the changed-since-baseline result that IsDirty
' returns, and ResetFlags makes the current values the new baseline.
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxCommonCS.ApplicationConsts
Imports BraveRo.Interfaces
Imports BraveRo.UIMethods


Partial Public Class CPagePanelTDMBackup
    Inherits BraveRo.CPagePanel
    Implements BraveRo.Interfaces.ITdmBackupPanel

    ''' <summary>
    ''' Read and written only through Supported; nothing in this class sets it.
    ''' </summary>
    Private m_isSupported As Boolean = False
    ''' <summary>
    ''' Cleared while InitPageData fills the controls and set back to True once their baselines are
    ''' recorded.
    ''' </summary>
    Private m_isInitDone As Boolean = True

    ''' <summary>
    ''' The hook becomes the wizard manager that the radio handler later calls through SubWizardMgr
    ''' to update the wizard buttons.
    ''' </summary>
    Public Sub New(ByRef hook As Object)
        MyBase.New()

        Me.InitializeComponent()

        ApplyCultureToForm(Me)

        m_pSubWizardMgr = hook
        m_disposed = False
    End Sub

    Public Overrides Function InitPageData() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.InitPageData
        Try
            MyBase.InitPageData()

            ' Returns before touching any control or handler when there is no monitor or no local
            ' backup state.
            If Link.LocalMonitor Is Nothing OrElse Link.LocalMonitor.TDMBackupState(eNodeRank.RANK_LOCAL) Is Nothing Then
                Return False
            End If

            'Remove the handler
            RemoveHandlers()

            Dim currentTDMBackupMode As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes = Link.LocalMonitor.TDMBackupState(eNodeRank.RANK_LOCAL).TDMBackupMode

            rbtnUseAir.Text = String.Format(GlobalResource.CPagePanelTDMBackupMsg_UseLink, GlobalConsts.WmuxProductName)

            m_isInitDone = False

            ' The handlers were removed above, so these programmatic resets do not fire
            ' TDMBackupRadioButton_CheckedChanged.
            rbtnUseAir.Checked = False
            rbtnUseExternal.Checked = False
            chkEnabled.Checked = False

            ' For example, BACKUP_LINK_EXTERNAL_AIR_ENABLED checks chkEnabled and rbtnUseExternal.
            ' UNKNOWN or any unlisted value returns False with the handlers still removed and
            ' m_isInitDone left False.
            Select Case currentTDMBackupMode
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.UNKNOWN
                    Return False
                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BACKUP_LINK_EXTERNAL_AIR_ENABLED
                    chkEnabled.Checked = True
                    rbtnUseExternal.Checked = True

                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BACKUP_LINK_AIR_EXTERNAL_ENABLED
                    chkEnabled.Checked = True
                    rbtnUseAir.Checked = True

                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BACKUP_LINK_EXTERNAL_AIR
                    chkEnabled.Checked = False
                    rbtnUseExternal.Checked = True

                Case WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes.BACKUP_LINK_AIR_EXTERNAL
                    chkEnabled.Checked = False
                    rbtnUseAir.Checked = True

                Case Else
                    Return False
            End Select

            ' These become the reference values each control's IsDirty compares against, so only
            ' later user changes count as changes.
            rbtnUseAir.UpdateInitialValue(rbtnUseAir.Checked)
            rbtnUseExternal.UpdateInitialValue(rbtnUseExternal.Checked)
            chkEnabled.UpdateInitialValue(chkEnabled.Checked)

            m_isInitDone = True

            If Not (rbtnUseAir.Checked = True OrElse rbtnUseExternal.Checked = True) Then
                Call SubWizardMgr.UpdateWizardButtons(Me, True, False, True)
            End If

            ' The handlers are reconnected only on this successful path.
            AddHandlers()

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    Public Overrides Function ValidatePageData() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.ValidatePageData
        Try
            ' UNKNOWN here means no radio button is checked, whatever the checkbox state; see
            ' TDMBackupMode.
            If TDMBackupMode = CTDMBackupState.eTDMBackupModes.UNKNOWN Then
                Return False
            End If

            ' IsDirty returns this stored result, so it reflects the controls as they were at the
            ' last validation.
            m_isDirty = IsTDMBackupChanged()
            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#Region "Overrides"
    ''' <summary>
    ''' Makes the current control states the new baseline, so IsTDMBackupChanged returns False until
    ''' the user changes something again.
    ''' </summary>
    Friend Overloads Sub ResetFlags() Implements ITdmBackupPanel.ResetFlags

        rbtnUseAir.UpdateInitialValue(rbtnUseAir.Checked)
        rbtnUseExternal.UpdateInitialValue(rbtnUseExternal.Checked)
        chkEnabled.UpdateInitialValue(chkEnabled.Checked)

    End Sub
#End Region

    Friend Function IsTDMBackupChanged() As Boolean
        ' A change to any one of the three controls counts as a change of the backup mode.
        If rbtnUseAir.IsDirty OrElse rbtnUseExternal.IsDirty OrElse chkEnabled.IsDirty Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub TDMBackupRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' Only a check event, not an uncheck, updates the wizard buttons, passing True as the
            ' second flag.
            If rbtnUseAir.Checked = True OrElse rbtnUseExternal.Checked = True Then
                Call SubWizardMgr.UpdateWizardButtons(Me, True, True, True)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Protected Overrides Sub AddHandlers()
        AddHandler rbtnUseAir.CheckedChanged, AddressOf TDMBackupRadioButton_CheckedChanged
        AddHandler rbtnUseExternal.CheckedChanged, AddressOf TDMBackupRadioButton_CheckedChanged
    End Sub

    Protected Overrides Sub RemoveHandlers()
        RemoveHandler rbtnUseAir.CheckedChanged, AddressOf TDMBackupRadioButton_CheckedChanged
        RemoveHandler rbtnUseExternal.CheckedChanged, AddressOf TDMBackupRadioButton_CheckedChanged
    End Sub

    Friend ReadOnly Property TDMBackupMode() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupMode
        Get
            ' The checkbox selects the ENABLED variants and the radio button picks the order. For
            ' example, unchecked plus Air gives BACKUP_LINK_AIR_EXTERNAL. With neither radio
            ' checked the result stays UNKNOWN.
            Dim currentTDMBackupMode As WmuxBusinessLogic.CTDMBackupState.eTDMBackupModes = CTDMBackupState.eTDMBackupModes.UNKNOWN

            If chkEnabled.Checked Then
                If rbtnUseAir.Checked Then
                    currentTDMBackupMode = CTDMBackupState.eTDMBackupModes.BACKUP_LINK_AIR_EXTERNAL_ENABLED
                ElseIf rbtnUseExternal.Checked Then
                    currentTDMBackupMode = CTDMBackupState.eTDMBackupModes.BACKUP_LINK_EXTERNAL_AIR_ENABLED
                End If
            Else
                If rbtnUseAir.Checked Then
                    currentTDMBackupMode = CTDMBackupState.eTDMBackupModes.BACKUP_LINK_AIR_EXTERNAL
                ElseIf rbtnUseExternal.Checked Then
                    currentTDMBackupMode = CTDMBackupState.eTDMBackupModes.BACKUP_LINK_EXTERNAL_AIR
                End If
            End If

            Return currentTDMBackupMode
        End Get
    End Property

    Friend ReadOnly Property TDMBackupLinkLocal() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupLinkLocal
        Get
            ' This panel edits no backup link, so both link properties return UNKNOWN and
            ' IsTdmBackupLinkDirty returns False.
            Return CTDMBackupState.eTDMBackupLinks.UNKNOWN
        End Get
    End Property

    Friend ReadOnly Property TDMBackupLinkRemote() As WmuxBusinessLogic.CTDMBackupState.eTDMBackupLinks Implements BraveRo.Interfaces.ITdmBackupPanel.TDMBackupLinkRemote
        Get
            Return CTDMBackupState.eTDMBackupLinks.UNKNOWN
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
    ''' Returns the value stored by the last ValidatePageData, not a fresh comparison of the
    ''' controls.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsDirty
        Get
            Return m_isDirty
        End Get
    End Property

    Friend ReadOnly Property IsMulti() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsMulti
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Compares the controls with their baselines at the time of the call, unlike IsDirty.
    ''' </summary>
    Friend ReadOnly Property IsTdmBackupModeDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsTdmBackupModeDirty
        Get
            Return IsTDMBackupChanged()
        End Get
    End Property

    Friend ReadOnly Property IsTdmBackupLinkDirty() As Boolean Implements BraveRo.Interfaces.ITdmBackupPanel.IsTdmBackupLinkDirty
        Get
            Return False
        End Get
    End Property
End Class
