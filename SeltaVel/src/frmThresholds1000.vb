' Edits the performance-monitoring thresholds of one community through six numeric boxes, reading
' their ranges from the MIB and exchanging values with a CPerformanceMonitorModel1000 instance.
' The constructor gives each box its variable name, its allowed range (kept in Tag as "min to
' max"), its number type and its length. Load then asks the manager for the current thresholds,
' which come back through its UpdateThreshholdsHandler event into UpdateView. Edits mark boxes
' dirty and enable Apply; Apply validates every box, converts the dirty ones back to raw units and
' passes them to SetThresholds. The manager's link-status and failure events enable or disable
' Apply and Refresh, sharing m_WasLoaded and m_LinkDisconnection as state.
Option Compare Text

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxSnmpMng
Imports BraveRo
Imports WmuxDALIntefaces

Public Class frmThresholds1000
    Inherits FormEx

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind the manager's threshold, link-status
    ''' and failure events; setting it to Nothing on close detaches them.
    ''' </summary>
    Private WithEvents m_pPMManager As CPerformanceMonitorModel1000
    Private m_vars As SNMPVariables
    ''' <summary>
    ''' The community that every Get/Set request and the ODU port support check are issued for.
    ''' </summary>
    Private m_Community As GlobalConsts.eCommunityType
    ''' <summary>
    ''' False while values are being loaded, so ValueChanged events raised by UpdateView neither
    ''' mark boxes dirty nor enable Apply; it is also cleared after Apply so that closing does not
    ''' prompt.
    ''' </summary>
    Private m_WasLoaded As Boolean = False
    ''' <summary>
    ''' True once a disconnection or failure has been reported, so the warning box is shown once per
    ''' outage and the close prompt is skipped.
    ''' </summary>
    Private m_LinkDisconnection As Boolean = False
    Private m_SeparatorProblem As Boolean = False

    Private Const TxCommonThresh As String = "winlink1000OduPerfMonTxThresh1"
    Private Const RxCommonThresh1 As String = "winlink1000OduPerfMonRxThresh1"
    Private Const RxCommonThresh2 As String = "winlink1000OduPerfMonRxThresh2"
    Private Const BBERCommonThresh1 As String = "winlink1000OduPerfMonBBERThresh1"
    Private Const ThroughputThresh As String = "winlink1000OduPerfMonEthCapacityThreshKbps"
    Private Const HighTrafficThresh As String = "winlink1000OduPerfMonHighTrafficThreshKbps"

    ''' <summary>
    ''' Tokens used to turn a MIB syntax such as "Integer (-100..20)" into the Tag range "-100 to
    ''' 20"; Validation and InitThresholdControl split the Tag on " to ".
    ''' </summary>
    Private Const SNTX_INTEGER As String = "Integer ("
    Private Const SNTX_SEPARATOR As String = ".."
    Private Const SNTX_CLOSE As String = ")"
    Private Const SNTX_SEPARATOR2 As String = " to "

    ''' <summary>
    ''' Built once in the constructor from resource strings: the close-confirmation text, the prefix
    ''' of the out-of-range error, and the wrong-separator message.
    ''' </summary>
    Private ReadOnly WmuxBeforeCancelMsg As String
    Public ReadOnly WmuxBound As String
    Public ReadOnly WmuxSeparator As String

    ''' <summary>
    ''' True when any of the six boxes has been edited since its last load; the Closing handler uses
    ''' it to decide whether to ask before discarding changes.
    ''' </summary>
    Private Function IsDirty() As Boolean
        Try
            Return ((udBBERThreshold1.IsDirty) Or _
                    (udRxThreshold1.IsDirty) Or _
                    (udRxThreshold2.IsDirty) Or _
                    (udTxThreshold1.IsDirty) Or
                    (txtUnderThroughput.IsDirty) Or
                    (txtAboveTraffic.IsDirty))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Public Sub New(ByRef pPMManager As WmuxBusinessLogic.CPerformanceMonitorModel1000, Community As GlobalConsts.eCommunityType, Caption As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        UIMethods.ApplyCultureToForm(Me)

        WmuxBeforeCancelMsg = GlobalResource.frmPMDialogMsg_NotApplied & System.Environment.NewLine & System.Environment.NewLine & GlobalResource.frmMDIMsg_WantToExit & "?"

        WmuxBound = GlobalResource.frmPMDialogMsg_InvalidValue & " "

        WmuxSeparator = GlobalResource.frmPMDialogMsg_UseEnglishSeparator


        'Add any initialization after the InitializeComponent() call.
        Me.Text = Me.Text & " - " & Caption

        ' Both fields are set before the boxes are initialised and before CheckReadonlyMode, which
        ' queries m_pPMManager with m_Community.
        m_Community = Community
        m_pPMManager = pPMManager
        Try
            Me.InitThresholdControl(udTxThreshold1, "winlink1000OduPerfMonTxThresh1")              ' [dBm]      No %
            Me.InitThresholdControl(udRxThreshold1, "winlink1000OduPerfMonRxThresh1")              ' [dBm]      No %
            Me.InitThresholdControl(udRxThreshold2, "winlink1000OduPerfMonRxThresh2")              ' [dBm]      No %
            ' Scale 0.1 with a ".0" suffix: a raw range of 0 to 1000 is shown and validated as
            ' "0.0 to 100.0", and UpdateView and VarsToSet convert by the same factor.
            Me.InitThresholdControl(udBBERThreshold1, "winlink1000OduPerfMonBBERThresh1", 0.1, ".0")              ' [%]      Percent   10 = 1, value must be divided by 10.
            ' The ".9" suffix selects the branch that rescales only the upper bound by 1000;
            ' displayed values are the raw value divided by 1000.
            Me.InitThresholdControl(txtUnderThroughput, "winlink1000OduPerfMonEthCapacityThreshKbps", Floating:=".9")       ' [Kbps]     Percent
            Me.InitThresholdControl(txtAboveTraffic, "winlink1000OduPerfMonHighTrafficThreshKbps", Floating:=".9")          ' [Kbps]     Percent
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        ' Runs after the boxes exist so it can enable or disable them, and the ODU port panel,
        ' according to read-only mode.
        CheckReadonlyMode()
    End Sub

    ' Validate entered values from string passed as parameter.
    Private Function Validation(ByRef ThresholdCtrl As NumericalTextBoxSNMP) As Boolean
        Try
            ' Reads the bounds back from the Tag written by InitThresholdControl, so the check
            ' always uses the rescaled display range. With Tag "-100 to 20", "-50" passes and "25"
            ' fails; the bounds are inclusive and an empty box fails.
            Dim ValidationSpecifics() As String = CType(ThresholdCtrl.Tag, String).Split(New String() {SNTX_SEPARATOR2}, System.StringSplitOptions.RemoveEmptyEntries)

            Validation = ThresholdCtrl.Text <> "" AndAlso (ThresholdCtrl.Value >= Convert.ToDouble(ValidationSpecifics(0)) And _
            ThresholdCtrl.Value <= Convert.ToDouble(ValidationSpecifics(1)))

            ' On failure the error icon shows the allowed range and focus moves to the box, so
            ' ValidateForm leaves the user at the first bad value.
            If Not Validation Then
                Me.epThreshold.SetError(ThresholdCtrl, WmuxBound & CType(ThresholdCtrl.Tag, String) & ".")
                ThresholdCtrl.Focus()

                Return False
            End If
        Catch
            Me.epThreshold.SetError(ThresholdCtrl, WmuxBound & CType(ThresholdCtrl.Tag, String) & ".")
            ThresholdCtrl.Focus()

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the edit boxes and the panel for read-only mode and returns that mode,
    ''' which callers use to decide whether Apply may be enabled. The ODU port panel is enabled only
    ''' when the manager reports port support for this community. This method only ever disables
    ''' Apply; enabling it is left to the edit and link-status handlers.
    ''' </summary>
    Private Function CheckReadonlyMode() As Boolean
        Try
            If Link.BLCLAdapter.ReadOnlyMode Then
                cmdApply.Enabled = False
                udTxThreshold1.Enabled = False
                udRxThreshold1.Enabled = False
                udRxThreshold2.Enabled = False
                udBBERThreshold1.Enabled = False
                pnlOduPortTresholds.Enabled = False
            Else
                udTxThreshold1.Enabled = True
                udRxThreshold1.Enabled = True
                udRxThreshold2.Enabled = True
                udBBERThreshold1.Enabled = True

                If m_pPMManager.IsOduPortSupported(m_Community) Then
                    pnlOduPortTresholds.Enabled = True
                Else
                    pnlOduPortTresholds.Enabled = False
                End If
            End If
            Return Link.BLCLAdapter.ReadOnlyMode
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' AndAlso stops at the first invalid box, so only that box gets an error and the focus; the
    ''' order is Tx, Rx1, Rx2, BBER, throughput, traffic.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Try
            Return ((Validation(udTxThreshold1)) AndAlso _
                    (Validation(udRxThreshold1)) AndAlso _
                    (Validation(udRxThreshold2)) AndAlso _
                    (Validation(udBBERThreshold1)) AndAlso
                    (Validation(txtUnderThroughput)) AndAlso
                    (Validation(txtAboveTraffic)))
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Binds a box to its MIB variable and derives its range, number type and MaxLength from the
    ''' variable's MIB syntax. Percent scales both bounds and appends Floating; Floating ".9" alone
    ''' rescales only the upper bound; otherwise the integer bounds are used unchanged. Returns True
    ''' on success and False when the syntax cannot be read or parsed.
    ''' </summary>
    Private Function InitThresholdControl(ByRef ThresholdCtrl As NumericalTextBoxSNMP, Var As String, Optional Percent As Double = -1, Optional Floating As String = "") As Boolean
        Dim sntx As Text.StringBuilder = Nothing

        Try
            ThresholdCtrl.set_VarName(Var)
            sntx = New Text.StringBuilder(Link.BLCLAdapter.Mib.SyntaxByOID(Link.BLCLAdapter.Mib.GetOID(Var)))
            ' StringBuilder.Replace changes sntx in place, so after this line sntx itself holds
            ' "min to max", which the tooltip below reuses when no rescaling happens.
            ThresholdCtrl.Tag = sntx.Replace(SNTX_SEPARATOR, SNTX_SEPARATOR2).Replace(SNTX_INTEGER, "").Replace(SNTX_CLOSE, "").ToString

            Dim ValidationSpecifics() As String = CType(ThresholdCtrl.Tag, String).Split(New String() {SNTX_SEPARATOR2}, System.StringSplitOptions.RemoveEmptyEntries)

            If Percent <> -1 Then
                ' Example: bounds 0 and 1000 with Percent 0.1 and Floating ".0" become "0.0" and
                ' "100.0"; the suffix is appended to the text of the scaled number.
                ValidationSpecifics(0) = CInt(ValidationSpecifics(0)) * Percent & Floating
                ValidationSpecifics(1) = CInt(ValidationSpecifics(1)) * Percent & Floating

                sntx.Remove(0, sntx.Length)
                sntx.Append(ValidationSpecifics(0)).Append(SNTX_SEPARATOR2).Append(ValidationSpecifics(1))
                ThresholdCtrl.Tag = sntx.ToString

                ' A minus sign in either bound allows signed decimals; otherwise only non-negative
                ' decimals are accepted.
                If ValidationSpecifics(0).IndexOf("-") <> -1 OrElse ValidationSpecifics(1).IndexOf("-") <> -1 Then
                    ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.FloatingPoint
                Else
                    ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.FloatingPointNonNegative
                End If

                ' Two extra characters leave room for the decimal part; for "0.0" and "100.0"
                ' MaxLength is 7.
                ThresholdCtrl.MaxLength = Math.Max(ValidationSpecifics(0).Length, ValidationSpecifics(1).Length) + 2
            ElseIf Floating.Equals(".9") Then
                ' Only the upper bound is rewritten: the raw maximum divided by 1000, less one,
                ' with ".9" appended, e.g. 100000 becomes "99.9". The lower bound stays as read
                ' from the MIB.
                ValidationSpecifics(1) = (CDbl(ValidationSpecifics(1)) / 1000 - 1) & Floating

                sntx.Remove(0, sntx.Length)
                sntx.Append(ValidationSpecifics(0)).Append(SNTX_SEPARATOR2).Append(ValidationSpecifics(1))
                ThresholdCtrl.Tag = sntx.ToString
                ' In this branch the box always takes non-negative decimals, whatever the lower
                ' bound is.
                ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.FloatingPointNonNegative
                ThresholdCtrl.MaxLength = Math.Max(ValidationSpecifics(0).Length, ValidationSpecifics(1).Length) + 2
            Else
                ' Unscaled integer ranges are signed if either bound has a minus sign and natural
                ' numbers otherwise; MaxLength is the length of the longer bound's text, e.g. 4
                ' for "-100 to 20".
                If ValidationSpecifics(0).IndexOf("-") <> -1 OrElse ValidationSpecifics(1).IndexOf("-") <> -1 Then
                    ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.Integer
                Else
                    ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.Natural
                End If
                ThresholdCtrl.MaxLength = Math.Max(ValidationSpecifics(0).Length, ValidationSpecifics(1).Length)
            End If

            ' The tooltip is the range resource text followed by the range now held in sntx, e.g.
            ' the resource text and then "-100 to 20".
            Me.ttThreshold.SetToolTip(ThresholdCtrl, sntx.Replace(SNTX_SEPARATOR, SNTX_SEPARATOR2).Insert(0, GlobalResource.frmCnfgMilRTMsg_FreqRange & " ").ToString)
            ' Initialisation must not count as an edit, so the dirty flag is reset after the range
            ' is set.
            ThresholdCtrl.IsDirty = False


            Return True
        Catch ex As Exception
            InitThresholdControl = False
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#Region " Methods Declaration "
    ''' <summary>
    ''' Copies values received from the device into the matching boxes, converting raw units to
    ''' display units. BBER raw 25 becomes "2.5", throughput raw 12340 becomes "12.3" (divided by
    ''' 1000, rounded to one decimal), and the other values are shown as integers. Variables with no
    ''' value or an unknown name are skipped.
    ''' </summary>
    Private Sub UpdateView(ByVal p_variables As SNMPVariables)
        Dim control As WmuxDALIntefaces.ISNMPControl = Nothing

        Try
            ' Cleared for the whole update so the ValueChanged events raised by set_VarValue are
            ' ignored; the Finally block sets it back even on the early return for Nothing.
            m_WasLoaded = False
            If p_variables Is Nothing Then
                Return
            End If

            Dim thrVariable As SNMPVariable

            For Each thrVariable In p_variables
                If thrVariable.Value IsNot Nothing Then
                    Try
                        ' Matching uses the variable name each box received in
                        ' InitThresholdControl; under Option Compare Text the comparison ignores
                        ' case.
                        Select Case thrVariable.Name
                            Case udTxThreshold1.get_VarName() : control = udTxThreshold1
                            Case udRxThreshold1.get_VarName() : control = udRxThreshold1
                            Case udRxThreshold2.get_VarName() : control = udRxThreshold2
                            Case udBBERThreshold1.get_VarName() : control = udBBERThreshold1
                            Case txtUnderThroughput.get_VarName() : control = txtUnderThroughput
                            Case txtAboveTraffic.get_VarName() : control = txtAboveTraffic
                            Case Else : control = Nothing
                        End Select
                    Catch ex As Exception
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                    End Try

                    If control IsNot Nothing Then
                        ' Scaling is chosen by control name and must mirror both
                        ' InitThresholdControl and VarsToSet.
                        If CType(control, Control).Name = "udBBERThreshold1" Then
                            control.set_VarValue((CInt(thrVariable.Value) * 0.1).ToString)

                        ElseIf CType(control, Control).Name = "txtUnderThroughput" OrElse CType(control, Control).Name = "txtAboveTraffic" Then
                            control.set_VarValue(CStr(Math.Round(CDbl(thrVariable.Value) / 1000, 1)))
                        Else
                            control.set_VarValue(CInt(thrVariable.Value).ToString)
                        End If
                        ' A freshly loaded value is not an edit, so Apply and the close prompt
                        ' ignore it.
                        control.IsDirty = False
                    End If
                End If
            Next

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            m_WasLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' Appends one "name|0|value" entry per dirty box to Variables, undoing the display scaling:
    ''' BBER 2.5 is sent as 25 and throughput 12.3 as 12300. Clean boxes are left out, so only
    ''' edited thresholds are written.
    ''' </summary>
    Private Function VarsToSet(ByVal Variables As List(Of String)) As Boolean
        Try
            If udBBERThreshold1.IsDirty Then
                Variables.Add(udBBERThreshold1.get_VarName() & "|0|" & CType(CType(udBBERThreshold1.Value, Double) / 0.1, String))
            End If
            If udRxThreshold1.IsDirty Then
                Variables.Add(udRxThreshold1.get_VarName() & "|0|" & CType(udRxThreshold1.Value, String))
            End If
            If udRxThreshold2.IsDirty Then
                Variables.Add(udRxThreshold2.get_VarName() & "|0|" & CType(udRxThreshold2.Value, String))
            End If
            If udTxThreshold1.IsDirty Then
                Variables.Add(udTxThreshold1.get_VarName() & "|0|" & CType(udTxThreshold1.Value, String))
            End If
            If txtUnderThroughput.IsDirty Then
                Variables.Add(txtUnderThroughput.get_VarName() & "|0|" & CType(CType(txtUnderThroughput.Value, Double) * 1000, String))
            End If
            If txtAboveTraffic.IsDirty Then
                Variables.Add(txtAboveTraffic.get_VarName() & "|0|" & CType(CType(txtAboveTraffic.Value, Double) * 1000, String))
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Requests the current thresholds for this community; they are shown when the manager raises
    ''' UpdateThreshholdsHandler. Error marks are cleared in Finally, even when the request throws.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Try
            m_pPMManager.GetThresholds(m_Community)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            Me.epThreshold.SetError(udTxThreshold1, "")
            Me.epThreshold.SetError(udRxThreshold1, "")
            Me.epThreshold.SetError(udRxThreshold2, "")
            Me.epThreshold.SetError(udBBERThreshold1, "")
            Me.epThreshold.SetError(txtUnderThroughput, "")
            Me.epThreshold.SetError(txtAboveTraffic, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks before closing only when values were loaded, something is dirty and the link is up;
    ''' answering No cancels the close.
    ''' </summary>
    Private Sub frmPMDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If (m_WasLoaded) AndAlso _
               (IsDirty) AndAlso
               (Not m_LinkDisconnection) AndAlso
                (MessageBox.Show(WmuxBeforeCancelMsg, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmPMDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Loading reuses the Refresh path, so the first values arrive through the same event
            ' as a manual refresh.
            cmdRefresh_Click(Nothing, Nothing)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends only after every box passes. DialogResult OK closes a modal form, while None keeps it
    ''' open with the error shown on the first bad box.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            If (ValidateForm()) Then
                Dim Vars As New List(Of String)

                VarsToSet(Vars)
                m_pPMManager.SetThresholds(m_Community, Vars)
                Me.DialogResult = Windows.Forms.DialogResult.OK
                ' Cleared so the Closing handler does not ask about changes that were just
                ' applied.
                m_WasLoaded = False
            Else
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dropping the WithEvents reference detaches every Handles m_pPMManager handler, so no further
    ''' manager event reaches the closed form.
    ''' </summary>
    Private Sub frmPMDialog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        m_pPMManager = Nothing
        m_vars = Nothing
    End Sub

    ''' <summary>
    ''' Turns link-status changes into button states. The first group of statuses counts as link up
    ''' only for the Unit community; for Radio it is reported as a disconnection. The second group
    ''' is link up for any community and shows no message, and the third group is a disconnection.
    ''' m_LinkDisconnection makes each disconnection warning appear once until the link comes back.
    ''' </summary>
    Private Sub m_pPMManager_UpdatedLink(ByVal LinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus, ByVal pForceUpdate As Boolean) Handles m_pPMManager.UpdatedInterfacesTableEvent
        Try
            Select Case LinkStatus
                Case GlobalConsts.eLinkStatus.ACTIVE, _
                    GlobalConsts.eLinkStatus.BUSY, _
                    GlobalConsts.eLinkStatus.FAULT, _
                    GlobalConsts.eLinkStatus.MESSAGE_ARRIVED, _
                    GlobalConsts.eLinkStatus.PENDING_CONFIG, _
                    GlobalConsts.eLinkStatus.SYNCHRONIZING

                    Select Case m_Community
                        Case GlobalConsts.eCommunityType.Unit

                            m_LinkDisconnection = False
                            ' Apply stays enabled only while there are loaded, edited values and
                            ' the link is writable; otherwise an enabled Apply is turned off and
                            ' the disconnection warning is shown.
                            If (m_WasLoaded) AndAlso ((((udBBERThreshold1.IsDirty Or udRxThreshold1.IsDirty) Or _
                               (udRxThreshold2.IsDirty)) Or _
                               (udTxThreshold1.IsDirty)) Or
                               (txtUnderThroughput.IsDirty) Or
                               (txtAboveTraffic.IsDirty)) Then
                                If Not CheckReadonlyMode() Then
                                    cmdApply.Enabled = True
                                End If
                            Else
                                If cmdApply.Enabled Then
                                    cmdApply.Enabled = False
                                    MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                            cmdRefresh.Enabled = True

                        Case GlobalConsts.eCommunityType.Radio
                            If Not m_LinkDisconnection Then
                                m_LinkDisconnection = True
                                cmdApply.Enabled = False
                                cmdRefresh.Enabled = False
                                MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                    End Select

                Case GlobalConsts.eLinkStatus.DOWNLINK, _
                    GlobalConsts.eLinkStatus.INITIALISING, _
                    GlobalConsts.eLinkStatus.INITIALIZED, _
                    GlobalConsts.eLinkStatus.POLLING, _
                    GlobalConsts.eLinkStatus.WAITING, _
                    GlobalConsts.eLinkStatus.WAITING_RECONNECT

                    m_LinkDisconnection = False
                    If (m_WasLoaded) AndAlso (((((udBBERThreshold1.IsDirty Or udRxThreshold1.IsDirty) Or _
                        (udRxThreshold2.IsDirty)) Or _
                        (udTxThreshold1.IsDirty)) Or
                        (txtUnderThroughput.IsDirty) Or txtAboveTraffic.IsDirty)) Then
                        If Not CheckReadonlyMode() Then
                            cmdApply.Enabled = True
                        End If
                    Else
                        ' Unlike the Unit case above, turning Apply off here shows no message.
                        cmdApply.Enabled = False
                    End If
                    cmdRefresh.Enabled = True

                Case GlobalConsts.eLinkStatus.ERROROCURED, _
                    GlobalConsts.eLinkStatus.NONE, _
                    GlobalConsts.eLinkStatus.NOSNMP
                    If Not m_LinkDisconnection Then
                        m_LinkDisconnection = True
                        MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        cmdApply.Enabled = False
                        cmdRefresh.Enabled = False
                    End If
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Overload with the same name as the link-status handler, told apart by its signature; it
    ''' forwards the received thresholds to UpdateView.
    ''' </summary>
    Private Sub m_pPMManager_UpdatedLink(ByVal p_vars As SNMPVariables) Handles m_pPMManager.UpdateThreshholdsHandler
        UpdateView(p_vars)
    End Sub

    ''' <summary>
    ''' A failure of the Unit community, or of the community this form edits, is treated as a
    ''' disconnection: one warning, then Apply and Refresh are disabled.
    ''' </summary>
    Private Sub m_pPMManager_Failed(Community As WmuxCommonCS.GlobalConsts.eCommunityType, queryStage As WmuxCommonCS.GlobalConsts.eQueryStages) Handles m_pPMManager.Failed
        If Community = GlobalConsts.eCommunityType.Unit OrElse _
           m_Community = Community Then
            If Not m_LinkDisconnection Then
                m_LinkDisconnection = True
                MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cmdApply.Enabled = False
                cmdRefresh.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Here sender is the rejected text. When it contains no "." yet GlobalMethods.IsNumeric
    ''' accepts it, the error asks the user to use the English decimal separator.
    ''' </summary>
    Private Sub udBBERThreshold1_ValidationFailed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udBBERThreshold1.ValidationFailed
        Try
            If CType(sender, String).IndexOf(".") = -1 AndAlso GlobalMethods.IsNumeric(sender) Then
                Me.epThreshold.SetError(udBBERThreshold1, WmuxSeparator)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all six boxes. After loading, any edit clears every error mark and marks the
    ''' edited box dirty; when the link is up and not read-only, it also enables Apply, since
    ''' m_WasLoaded is True on that path. Edits made during UpdateView are ignored because
    ''' m_WasLoaded is then False.
    ''' </summary>
    Private Sub Threshold_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles udBBERThreshold1.ValueChanged, _
            udRxThreshold1.ValueChanged, _
            udRxThreshold2.ValueChanged, _
            udTxThreshold1.ValueChanged, txtUnderThroughput.ValueChanged, _
        txtAboveTraffic.ValueChanged
        Try
            If m_WasLoaded Then
                Me.epThreshold.SetError(udBBERThreshold1, "")
                Me.epThreshold.SetError(udRxThreshold1, "")
                Me.epThreshold.SetError(udRxThreshold2, "")
                Me.epThreshold.SetError(udTxThreshold1, "")
                Me.epThreshold.SetError(txtUnderThroughput, "")
                Me.epThreshold.SetError(txtAboveTraffic, "")
                CType(sender, WmuxDALIntefaces.ISNMPControl).IsDirty = True

                If Not m_LinkDisconnection Then
                    If Not CheckReadonlyMode() Then
                        cmdApply.Enabled = m_WasLoaded
                    End If
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

End Class
