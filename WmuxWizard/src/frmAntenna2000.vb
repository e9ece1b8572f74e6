' Antenna parameters for the local or remote end of a link are edited here through the embedded
' ctlAntennaParams control and written to the device after the user confirms. Init must run before
' the form is shown: it records the community and operation, picks the matching product id from
' Link, and loads the control. btnSave_Click builds a confirmation text from the control's dirty
' flags. When the antenna type changed and GetAtddConflictMessage returns text, a frmCBWAlert is
' shown instead of a plain Yes/No box. DialogResult becomes OK only after setValuesToTarget
' succeeds.
Imports WmuxSnmpMng
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxDALCommon
Imports BraveRo
Imports BraveRo.UIMethods

Public Class frmAntenna2000
    Inherits BraveRo.FormEx

#Region "Members"
    ''' <summary>
    ''' Set by Init; picks which end's product id and desired antenna type are used, and is passed
    ''' on to the control.
    ''' </summary>
    Private m_community As GlobalConsts.eCommunityType
    ''' <summary>
    ''' Decides which wording the confirmation uses (configure versus install), and feeds the
    ''' install flag and the configure flag below.
    ''' </summary>
    Private m_operation As GlobalConsts.eOperation
    ''' <summary>
    ''' Product of the edited end. It is read in btnSave_Click, so Init must have run before save is
    ''' clicked.
    ''' </summary>
    Private m_productId As CProductID
#End Region

#Region "Properties"
    Friend ReadOnly Property TxPowerDirty() As Boolean
        Get
            Return ctlAntennaParams.IsDirtyTxPower
        End Get
    End Property

    ''' <summary>
    ''' True when either the antenna type or the antenna connection type changed, the same two flags
    ''' that trigger the type-change text on save.
    ''' </summary>
    Friend ReadOnly Property AntennaTypeDirty() As Boolean
        Get
            Return ctlAntennaParams.IsDirtyAntennaType OrElse ctlAntennaParams.IsDirtyAntennaConnectionType
        End Get
    End Property

    Friend ReadOnly Property Changed() As Boolean
        Get
            Return ctlAntennaParams.IsDirty
        End Get
    End Property
#End Region

#Region "Methods"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BraveRo.UIMethods.ApplyCultureToForm(Me)

    End Sub

    ''' <summary>
    ''' Any exception is only logged, so the form can still open with the control partly loaded.
    ''' </summary>
    Public Sub Init(ByVal p_community As GlobalConsts.eCommunityType, ByVal p_antennaSupported As Boolean, ByVal p_antennaExternal As Boolean, ByVal p_operation As GlobalConsts.eOperation)
        Try
            m_community = p_community
            m_operation = p_operation
            If m_community = GlobalConsts.eCommunityType.cmtyLocal Then
                m_productId = Link.LocalProductId
            Else
                m_productId = Link.RemoteProductId
            End If
            ctlAntennaParams.InitData(p_community, p_antennaSupported, p_antennaExternal)
            ctlAntennaParams.updateTXCurrentTotalAndPerRadioDisplay()
            ' The last argument is True only for an install operation.
            ctlAntennaParams.UpdateRSSBalance(p_community, m_operation = GlobalConsts.eOperation.operInstall)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The per-rate TX power status form is shown before anything else, even when nothing
            ' has changed.
            ctlAntennaParams.ShowTxPowerStatusPerRateForm(m_community)
            Dim l_povTypeAlert As String = String.Empty
            Dim l_atddConflict As String = String.Empty
            Dim l_atddCheck As Boolean = False
            Dim l_changeFound As Boolean = False
            ' Resetting to None means the early Returns below leave the dialog open, so the user
            ' can adjust values after declining or after a failed write.
            Me.DialogResult = System.Windows.Forms.DialogResult.None

            If (ctlAntennaParams.IsDirty = True) Then
                l_povTypeAlert = GlobalResource.frmAntenna2000Msg_ChangeParams & System.Environment.NewLine

            Else
                ' With nothing dirty the form closes without reaching the OK result at the end.
                Me.Close()
                Return
            End If

            If ctlAntennaParams.IsDirtyAntennaType = True Then

                ' The ATDD conflict check runs only when the master product supports 40 MHz
                ' channel bandwidth. Without it, a type change falls through to the plain Yes/No
                ' confirmation.
                If (Link.MasterProductId.Cbw40Supported) Then
                    l_atddConflict = GetAtddConflictMessage()

                    If Not l_atddConflict.Equals(String.Empty) Then
                        l_atddCheck = True
                    End If
                End If
                l_changeFound = True
            End If

            If ctlAntennaParams.IsDirtyAntennaConnectionType Then
                l_changeFound = True
            End If
            If l_changeFound Then
                ' An FCC DFS product always gets the install wording, even during a configure
                ' operation. Other products get the configure wording only for operConfigure.
                If m_productId.IsFCCDFSProduct Then
                    l_povTypeAlert = l_povTypeAlert & GlobalConsts.ANTENNA_TYPE_CHANGE_INSTALL & System.Environment.NewLine
                ElseIf m_operation = GlobalConsts.eOperation.operConfigure Then
                    l_povTypeAlert = l_povTypeAlert & GlobalConsts.ANTENNA_TYPE_CHANGE_CONFIGURE & System.Environment.NewLine
                Else
                    l_povTypeAlert = l_povTypeAlert & GlobalConsts.ANTENNA_TYPE_CHANGE_INSTALL & System.Environment.NewLine
                End If
            End If

            If ctlAntennaParams.IsDirtyAntennaGain OrElse ctlAntennaParams.IsDirtyFeederLoss Then
                l_povTypeAlert = l_povTypeAlert & GlobalConsts.ANTENNA_GAIN_LOSS_CHANGE & System.Environment.NewLine
            End If

            If ctlAntennaParams.IsDirtyTxPower Then
                l_povTypeAlert = l_povTypeAlert & GlobalConsts.TXPOWER_CHANGE & System.Environment.NewLine
            End If

            If l_atddCheck Then

                Dim l_frmAlert As New frmCBWAlert(l_atddConflict, l_povTypeAlert, Me.Text, True)

                l_frmAlert.ShowDialog()

                ' Result and chosen option are read before Dispose, because the alert form is not
                ' touched after that.
                Dim l_result As System.Windows.Forms.DialogResult = l_frmAlert.AlertResult
                Dim l_optionSelected As frmCBWAlert.eOptionNumber = l_frmAlert.OptionNumber
                l_frmAlert.Dispose()
                l_frmAlert = Nothing

                If l_result = DialogResult.OK Then

                    ' When the first option is chosen, a graceful HSS shutdown is written to the
                    ' master site before the new values are sent. This keeps that write ahead of
                    ' setValuesToTarget.
                    If l_optionSelected = frmCBWAlert.eOptionNumber.eONFirst Then ' Apply TX Power

                        ' Use an hss graceful shutdown before the values are set.
                        Link.MasterSiteReflector.HSSDesiredOperatingState = GlobalConsts.eHSSOperatingStates.sdInProgress
                        Link.MasterSiteReflector.setObjData()

                    End If

                    ' If the write fails, the user is told and the form stays open with
                    ' DialogResult None.
                    If Not ctlAntennaParams.setValuesToTarget Then

                        MessageBox.Show(GlobalResource.frmAntenna2000Msg_SetFailed)
                        Return
                    End If
                Else

                    Return
                End If
            Else
                ' The plain path appends the question text and a blank line, then asks Yes/No. No
                ' answers return and leave the form open.
                l_povTypeAlert = l_povTypeAlert & GlobalResource.frmCBWAlertTxt_lblQuestion & System.Environment.NewLine & System.Environment.NewLine

                If MessageBox.Show(l_povTypeAlert, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then

                    If Not ctlAntennaParams.setValuesToTarget Then

                        MessageBox.Show(GlobalResource.frmAntenna2000Msg_SetFailed)
                        Return
                    End If
                Else

                    Return
                End If
            End If
            ' Reached only after a confirmed, successful write.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the conflict text with the edited end's antenna type replaced by the desired one from
    ''' the control, so the check sees the proposed pair. The other end keeps its current type, and
    ''' both ends keep their current TX modes.
    ''' </summary>
    Private Function GetAtddConflictMessage() As String
        Try
            Dim l_atddConflict As String = String.Empty
            ' The master's bandwidth value is divided by 1000 and rounded by CInt. For example,
            ' 40000 becomes 40.
            Dim l_currentChannelBandwidthValue As Integer = CInt(Link.MasterSiteReflector.CurrentChannelBandwidthValue / 1000)
            Dim l_localAntennaType As GlobalConsts.eAntennaType = Link.LocalSiteReflector.AntennaParamsObj.AntennaType
            Dim l_remoteAntennaType As GlobalConsts.eAntennaType = Link.RemoteSiteReflector.AntennaParamsObj.AntennaType
            If m_community = GlobalConsts.eCommunityType.cmtyLocal Then
                l_localAntennaType = ctlAntennaParams.DesiredAntennaType
            Else
                l_remoteAntennaType = ctlAntennaParams.DesiredAntennaType
            End If
            ' The cast fails for a master reflector that is not a CODUSiteReflection2000. The
            ' exception is then caught, and the empty string returned below counts as "no
            ' conflict".
            l_atddConflict = CType(Link.MasterSiteReflector, CODUSiteReflection2000).GetAntennaAtddConflictMessage(l_currentChannelBandwidthValue, _
                                                                                                                  l_localAntennaType, _
                                                                                                                  l_remoteAntennaType, _
                                                                                                                  Link.LocalSiteReflector.AntennaParamsObj.AntennaTxMode, _
                                                                                                                  Link.RemoteSiteReflector.AntennaParamsObj.AntennaTxMode, _
                                                                                                                  m_operation = GlobalConsts.eOperation.operConfigure, _
                                                                                                                  True)
            Return l_atddConflict
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' An empty result makes btnSave_Click use the plain Yes/No confirmation.
            Return String.Empty
        End Try

    End Function
#End Region

End Class
