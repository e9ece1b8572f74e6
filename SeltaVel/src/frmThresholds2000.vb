' Shows a dialog for reading and changing six SNMP performance-monitor thresholds through a
' CPerformanceMonitorModel2000 instance. The constructor ties each input control to a MIB variable
' and turns that variable's syntax range into a "min to max" string in the control's Tag, which
' later drives range checks and tooltips. Loading asks the manager for the current values, which
' arrive through its UpdateThreshholdsHandler event and are shown scaled. Edits mark controls
' dirty and enable Apply, which sends only the dirty values back in device units, while the
' manager's link-status and failure events switch the buttons off and on.
Option Compare Text
Option Explicit On

Imports WmuxDALIntefaces
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxCommonCS
Imports BraveRo
Imports WmuxSnmpMng
Imports System.ComponentModel
Imports System.Text

Public Class frmThresholds2000
    Inherits FormEx

#Region " Intarnal Data Members "
    ''' <summary>
    ''' WithEvents lets the manager's threshold, link-status and failure events reach the handlers
    ''' below; assigning Nothing in the Closed handler detaches them again.
    ''' </summary>
    Private WithEvents m_pPMManager As CPerformanceMonitorModel2000
    Private m_vars As SNMPVariables
    Private m_Community As eCommunityType
    ''' <summary>
    ''' False before the first fill and while UpdateView fills the controls, so programmatic
    ''' ValueChanged events don't mark controls dirty and the Closing prompt is skipped; Apply also
    ''' clears it so the close after sending doesn't prompt.
    ''' </summary>
    Private m_WasLoaded As Boolean = False
    ''' <summary>
    ''' Set once a link loss or query failure is reported, so the warning box appears only once per
    ''' loss; the link-status handler clears it when the link is usable again, and while set it
    ''' suppresses the unsaved-changes prompt.
    ''' </summary>
    Private m_LinkDisconnection As Boolean = False
    Private m_SeparatorProblem As Boolean = False
    ''' <summary>
    ''' MIB names of the six thresholds; InitThresholdControl binds one to each input, and
    ''' UpdateView matches incoming variables back to controls by these names.
    ''' </summary>
    Private Const TxCommonThresh As String = "winlink1000OduPerfMonTxThresh1"
    Private Const RxCommonThresh1 As String = "winlink1000OduPerfMonRxThresh1"
    Private Const RxCommonThresh2 As String = "winlink1000OduPerfMonRxThresh2"
    Private Const BBERCommonThresh1 As String = "winlink1000OduPerfMonBBERThresh1"
    Private Const ThroughputThresh As String = "winlink1000OduPerfMonEthCapacityThreshKbps"
    Private Const HighTrafficThresh As String = "winlink1000OduPerfMonHighTrafficThreshKbps"
    ''' <summary>
    ''' Fragments replaced in or stripped from a MIB syntax string to get a plain range: "Integer
    ''' (-100..0)" becomes "Integer (-100 to 0)" and then "-100 to 0".
    ''' </summary>
    Private Const SNTX_INTEGER As String = "Integer ("
    Private Const SNTX_SEPARATOR As String = ".."
    Private Const SNTX_CLOSE As String = ")"
    ''' <summary>
    ''' Also the split token used to read the bounds back out of a Tag, so every Tag must keep
    ''' exactly this form.
    ''' </summary>
    Private Const SNTX_SEPARATOR2 As String = " to "

    Private ReadOnly WmuxBeforeCancelMsg As String
    Public ReadOnly WmuxBound As String
    Public ReadOnly WmuxSeparator As String
#End Region

#Region " Constructors "
    Public Sub New(ByRef pPMManager As WmuxBusinessLogic.CPerformanceMonitorModel2000, _
                          ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal Caption As String)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        UIMethods.ApplyCultureToForm(Me)

        WmuxBeforeCancelMsg = GlobalResource.frmPMDialogMsg_NotApplied & Environment.NewLine & Environment.NewLine & GlobalResource.frmMDIMsg_WantToExit & "?"
        ' Prefix of the range error text; Validation appends the control's Tag and a period.
        WmuxBound = GlobalResource.frmPMDialogMsg_InvalidValue & " "
        WmuxSeparator = GlobalResource.frmPMDialogMsg_UseEnglishSeparator

        '#### update form caption with version of the link
        Me.Text += " - " + Caption
        '#### keep community
        m_Community = Community
        '#### get access to PM object
        m_pPMManager = pPMManager

        ' InitThresholdControl logs and swallows its own failures, so one bad variable doesn't
        ' stop the rest; a control left without a two-part range Tag is then rejected by
        ' Validation.
        Try
            InitThresholdControl(udTxThreshold1, TxCommonThresh)
            InitThresholdControl(udRxThreshold1, RxCommonThresh1)
            InitThresholdControl(udRxThreshold2, RxCommonThresh2)
            ' BBER is shown in tenths: its MIB bounds are scaled by 0.1 with ".0" appended,
            ' matching the *0.1 in UpdateView and the /0.1 in VarsToSet.
            InitThresholdControl(udBBERThreshold1, BBERCommonThresh1, 0.1, ".0")
            ' Capacity and traffic are shown divided by 1000 (UpdateView divides, VarsToSet
            ' multiplies back), and only their upper bound is rewritten.
            InitThresholdControl(txtUnderThroughput, ThroughputThresh, , ".9")
            InitThresholdControl(txtAboveTraffic, HighTrafficThresh, , ".9")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        '#### Checking readonly mode
        CheckReadonlyMode()
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Combines all six dirty flags; if reading them throws, the function keeps its default False,
    ''' so closing proceeds without a prompt.
    ''' </summary>
    Private Function IsDirty() As Boolean
        Try
            IsDirty = udBBERThreshold1.IsDirty Or udRxThreshold1.IsDirty Or udRxThreshold2.IsDirty Or udTxThreshold1.IsDirty Or txtUnderThroughput.IsDirty Or txtAboveTraffic.IsDirty
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads the bounds back from the Tag and accepts only non-empty text whose value lies within
    ''' them, both ends inclusive: Tag "-100 to 0" accepts -100 and 0 but rejects 1. On failure it
    ''' shows the range beside the control and focuses it; any exception, such as a Tag that doesn't
    ''' split into two numbers, counts as invalid.
    ''' </summary>
    Private Function Validation(ByRef ThresholdCtrl As NumericalTextBoxSNMP) As Boolean
        Try
            Dim Validations() As String = CStr(ThresholdCtrl.Tag).Split(New String() {SNTX_SEPARATOR2}, StringSplitOptions.RemoveEmptyEntries)
            Validation = ((ThresholdCtrl.Text <> "") AndAlso (ThresholdCtrl.Value >= Convert.ToDouble(Validations(0)) And ThresholdCtrl.Value <= Convert.ToDouble(Validations(1))))

            '   If component is not validated...
            If Not Validation Then
                epThreshold.SetError(ThresholdCtrl, WmuxBound + CStr(ThresholdCtrl.Tag) + ".")
                ThresholdCtrl.Focus()
                Validation = False
            End If
        Catch ex As Exception
            epThreshold.SetError(ThresholdCtrl, WmuxBound + CStr(ThresholdCtrl.Tag) + ".")
            ThresholdCtrl.Focus()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns BLCLAdapter.ReadOnlyMode and syncs controls with it: read-only disables Apply, the
    ''' Tx, Rx and BBER inputs and the port panel; otherwise it enables those inputs and enables the
    ''' panel only when the manager reports ODU port support for this community. It never enables
    ''' Apply itself, callers decide from the result; an exception yields False.
    ''' </summary>
    Private Function CheckReadonlyMode() As Boolean
        Try
            '#### Checking readonly mode
            If BLCLAdapter.ReadOnlyMode Then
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
            CheckReadonlyMode = BLCLAdapter.ReadOnlyMode
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' AndAlso stops at the first invalid control in this order, so only that one gets the error
    ''' icon and focus; an exception yields False.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Try
            Return Validation(udTxThreshold1) AndAlso _
                   Validation(udRxThreshold1) AndAlso _
                   Validation(udRxThreshold2) AndAlso _
                   Validation(udBBERThreshold1) AndAlso _
                   Validation(txtUnderThroughput) AndAlso _
                   Validation(txtAboveTraffic)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Binds a control to MIB variable Var and derives its allowed range, input type and length
    ''' from the variable's syntax. Percent scales both bounds and appends Floating; Floating ".9"
    ''' on its own rewrites only the upper bound; otherwise the range stays as read and input is
    ''' integer. Returns False after logging any failure.
    ''' </summary>
    Private Function InitThresholdControl(ByRef ThresholdCtrl As NumericalTextBoxSNMP, _
                                          ByVal Var As String, _
                                          Optional ByVal Percent As Double = -1.0, _
                                          Optional ByVal Floating As String = "") As Boolean

        Dim sb As StringBuilder = Nothing

        Try
            With ThresholdCtrl
                '#### Set to threshold control existing var name
                .set_VarName(Var)

                '#### Get var syntax (range)
                sb = New StringBuilder(BLCLAdapter.Mib.SyntaxByOID(BLCLAdapter.Mib.GetOID(Var)))

                '#### Set control's tag to range (formatted)
                ThresholdCtrl.Tag = sb.Replace(SNTX_SEPARATOR, SNTX_SEPARATOR2).Replace(SNTX_INTEGER, "").Replace(SNTX_CLOSE, "").ToString

                ' Splitting on " to " yields the two bounds; a syntax without a range gives fewer
                ' parts, and the index accesses below then throw into the Catch.
                Dim Validations() As String = CStr(ThresholdCtrl.Tag).Split(New String() {SNTX_SEPARATOR2}, StringSplitOptions.RemoveEmptyEntries)

                ' With Percent 0.1 and Floating ".0", range "0 to 1000" becomes "0.0 to 100.0";
                ' neither bound has a minus, so input is non-negative floating point, and
                ' MaxLength is 5 + 2 = 7.
                If Percent <> -1.0 Then
                    '#### if 'percent' parameter was passed, calc new Max value and remove floating point (transpose)

                    Validations(0) = CStr(CInt(Validations(0)) * Percent) & Floating
                    Validations(1) = CStr(CInt(Validations(1)) * Percent) & Floating

                    '#### empty the string builder before reuse
                    sb.Remove(0, sb.Length)
                    ' StringBuilder.Replace edits sb in place, so in every branch sb ends up
                    ' holding the same "min to max" text as the Tag, which the tooltip below
                    ' reuses after a prefix.
                    sb.Append(Validations(0)).Append(SNTX_SEPARATOR2).Append(Validations(1))
                    .Tag = sb.ToString

                    If Validations(0).IndexOf("-") <> -1 OrElse _
                            Validations(1).IndexOf("-") <> -1 Then
                        .NumberType = NumericalTextBox.NumericalTypes.FloatingPoint
                    Else
                        .NumberType = NumericalTextBox.NumericalTypes.FloatingPointNonNegative
                    End If
                    .MaxLength = Math.Max(Validations(0).Length, Validations(1).Length) + 2
                ElseIf Floating.Equals(".9") Then
                    ' Capacity and traffic use the ".9" form. Only the upper bound changes, to
                    ' max/1000 - 1 with ".9" appended: a MIB range of 0..100000 gives "0 to 99.9".
                    ' The lower bound stays as read.
                    Validations(1) = CStr(CDbl(Validations(1)) / 1000 - 1) & Floating
                    '#### empty the string builder before reuse
                    sb.Remove(0, sb.Length)
                    sb.Append(Validations(0)).Append(SNTX_SEPARATOR2).Append(Validations(1))
                    ThresholdCtrl.Tag = sb.ToString
                    ' This branch always allows non-negative floating point whatever the bounds'
                    ' signs; for "0 to 99.9" MaxLength is 4 + 2 = 6.
                    ThresholdCtrl.NumberType = NumericalTextBox.NumericalTypes.FloatingPointNonNegative
                    ThresholdCtrl.MaxLength = Math.Max(Validations(0).Length, Validations(1).Length) + 2
                Else
                    ' Integer example: syntax "Integer (-100..0)" leaves "-100" and "0"; the minus
                    ' allows signed integers, and MaxLength is 4, the longer bound's length.
                    If Validations(0).IndexOf("-") <> -1 OrElse _
                            Validations(1).IndexOf("-") <> -1 Then
                        .NumberType = NumericalTextBox.NumericalTypes.Integer
                    Else
                        .NumberType = NumericalTextBox.NumericalTypes.IntegerNonNegative
                    End If
                    '#### Set MaxLength to MaxValue length in string
                    .MaxLength = Math.Max(Validations(0).Length, Validations(1).Length)
                End If

                '#### set tooltip to the list of acceptable values
                ttThreshold.SetToolTip(ThresholdCtrl, sb.Replace(SNTX_SEPARATOR, SNTX_SEPARATOR2).Insert(0, GlobalResource.frmCnfgMilRTMsg_FreqRange & " ").ToString)

                '#### all done
                ThresholdCtrl.IsDirty = False
            End With
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' The constructor ignores this result; the control keeps whatever Tag and settings
            ' were set before the failure.
            Return False
        Finally
            '### release the Stringbuilder
            If Not sb Is Nothing Then
                sb.Remove(0, sb.Length)
                sb = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Copies the manager's variables into the matching controls, converting device units to
    ''' display units, then leaves every control clean, Apply disabled and all error icons cleared.
    ''' </summary>
    Private Sub UpdateView(ByVal p_variables As SNMPVariables)
        Dim ctrlThreshold As ISNMPControl = Nothing
        Try
            ' Cleared first so the set_VarValue calls below, which raise ValueChanged, don't mark
            ' controls dirty or enable Apply.
            m_WasLoaded = False

            '#### if var list is empty (nothing to update), than exit procedure
            If p_variables Is Nothing Then
                ' Exiting still runs the Finally block, so a Nothing list still marks the form
                ' loaded and clears the errors.
                Exit Sub
            End If

            '#### go through new var list and populate view
            For Each var As SNMPVariable In p_variables
                ' Variables without a value are skipped and leave their control unchanged.
                If Not var.Value Is Nothing Then

                    Try
                        '#### finding Field (control), related to actual SNMP var
                        Select Case var.Name
                            Case udTxThreshold1.get_VarName()
                                ctrlThreshold = udTxThreshold1
                            Case udRxThreshold1.get_VarName()
                                ctrlThreshold = udRxThreshold1
                            Case udRxThreshold2.get_VarName()
                                ctrlThreshold = udRxThreshold2
                            Case udBBERThreshold1.get_VarName()
                                ctrlThreshold = udBBERThreshold1
                            Case txtUnderThroughput.get_VarName()
                                ctrlThreshold = txtUnderThroughput
                            Case txtAboveTraffic.get_VarName()
                                ctrlThreshold = txtAboveTraffic
                            Case Else
                                ctrlThreshold = Nothing
                        End Select
                    Catch ex As Exception
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                    End Try

                    If Not ctrlThreshold Is Nothing Then
                        ' Scaling by control name: BBER raw 25 shows as 2.5; capacity and traffic
                        ' raw 45678 show as 45.7 after dividing by 1000 and rounding to one
                        ' decimal; the others show as integers.
                        If CType(ctrlThreshold, Control).Name = "udBBERThreshold1" Then
                            ctrlThreshold.set_VarValue((CInt(var.Value) * 0.1).ToString)
                        ElseIf CType(ctrlThreshold, Control).Name = "txtUnderThroughput" OrElse _
                               CType(ctrlThreshold, Control).Name = "txtAboveTraffic" Then
                            ctrlThreshold.set_VarValue(CStr(Math.Round(CDbl(var.Value) / 1000, 1)))
                        Else
                            ctrlThreshold.set_VarValue(CInt(var.Value).ToString)
                        End If
                        ' Loading is not an edit, so the dirty flag is reset after each value is
                        ' set.
                        ctrlThreshold.IsDirty = False
                    End If
                End If
            Next

            ' Freshly loaded values match the device, so there is nothing to apply.
            cmdApply.Enabled = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' From here on later ValueChanged events count as user edits.
            m_WasLoaded = True
            epThreshold.SetError(udTxThreshold1, "")
            epThreshold.SetError(udRxThreshold1, "")
            epThreshold.SetError(udRxThreshold2, "")
            epThreshold.SetError(udBBERThreshold1, "")
            epThreshold.SetError(txtUnderThroughput, "")
            epThreshold.SetError(txtAboveTraffic, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends "name|0|value" entries to the caller's list for dirty controls only, undoing the
    ''' display scaling: a shown BBER of 2 goes out as 20, a shown capacity of 12.5 as 12500.
    ''' Untouched thresholds are not sent; if a read throws, entries already added stay in the list.
    ''' </summary>
    Private Function VarsToSet(ByVal Variables As List(Of String)) As Boolean
        Try
            If udBBERThreshold1.IsDirty Then
                Variables.Add(udBBERThreshold1.get_VarName() & "|0|" & CStr(udBBERThreshold1.Value / 0.1))
            End If
            If udRxThreshold1.IsDirty Then
                Variables.Add(udRxThreshold1.get_VarName() & "|0|" & CStr(udRxThreshold1.Value))
            End If
            If udRxThreshold2.IsDirty Then
                Variables.Add(udRxThreshold2.get_VarName() & "|0|" & CStr(udRxThreshold2.Value))
            End If
            If udTxThreshold1.IsDirty Then
                Variables.Add(udTxThreshold1.get_VarName() & "|0|" & CStr(udTxThreshold1.Value))
            End If
            If txtUnderThroughput.IsDirty Then
                Variables.Add(txtUnderThroughput.get_VarName() & "|0|" & CStr(txtUnderThroughput.Value * 1000))
            End If
            If txtAboveTraffic.IsDirty Then
                Variables.Add(txtAboveTraffic.get_VarName() & "|0|" & CStr(txtAboveTraffic.Value * 1000))
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
#End Region

#Region " Handlers definitions "
    ''' <summary>
    ''' Asks the manager for all thresholds of this community; the values come back through the
    ''' UpdateThreshholdsHandler event, not as a return value.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        '#### initialize var list (ask for all variables)
        m_pPMManager.GetThresholds(m_Community)
    End Sub

    ''' <summary>
    ''' Prompts only when values were loaded, something is dirty and the link is up; answering No
    ''' cancels the close, Yes drops the edits.
    ''' </summary>
    Private Sub frmPMDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            '#### ask operator to save or cancel unsaved changes
            If m_WasLoaded AndAlso IsDirty() AndAlso (Not m_LinkDisconnection) Then
                If MessageBox.Show(WmuxBeforeCancelMsg, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmPMDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The initial load reuses the Refresh path, which ignores its arguments.
            cmdRefresh_Click(Nothing, Nothing)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends only when every control passes its range check. When shown as a modal dialog,
    ''' DialogResult OK closes it after this handler returns, and clearing m_WasLoaded first keeps
    ''' the Closing handler from asking about values just sent; None keeps the dialog open on the
    ''' failing control.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Try
            If ValidateForm() Then
                Dim vars As New List(Of String)
                VarsToSet(vars)

                '#### set thresholds
                m_pPMManager.SetThresholds(m_Community, vars)

                Me.DialogResult = Windows.Forms.DialogResult.OK
                m_WasLoaded = False
            Else
                Me.DialogResult = Windows.Forms.DialogResult.None
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmPMDialog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Assigning Nothing to the WithEvents field detaches its Handles-bound handlers, so the
        ' manager no longer calls into the closed form.
        m_pPMManager = Nothing
        '#### At this point cancel is OK or closed successfully
        m_vars = Nothing
    End Sub

    ''' <summary>
    ''' Tracks link state and toggles Apply and Refresh. Statuses fall into three groups: usable
    ''' link, transitional states, and lost or unknown link; m_LinkDisconnection makes each loss
    ''' warn only once.
    ''' </summary>
    Private Sub m_pPMManager_UpdatedLink(ByVal LinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus, ByVal pForceUpdate As Boolean) Handles m_pPMManager.UpdatedInterfacesTableEvent
        Try
            Select Case LinkStatus
                Case eLinkStatus.lsConnected, _
                     eLinkStatus.lsPLUG, _
                     eLinkStatus.lsPLUGnPLAY, _
                     eLinkStatus.lsStarted, _
                     eLinkStatus.lsStartStopSupported, _
                     eLinkStatus.lsTransmitting

                    ' On a usable link the PM community reconnects the form, while ODU1 is handled
                    ' like a loss: one warning and both buttons off until another status clears
                    ' the flag.
                    Select Case m_Community
                        Case eCommunityType.cmtyPM
                            '#### setting link disconnection status
                            m_LinkDisconnection = False

                            '#### After disconnection, set new discovered thresholds in UI
                            '#### update UI only if Apply button is disabled (user is not busy with it)
                            If m_WasLoaded AndAlso (udBBERThreshold1.IsDirty Or udRxThreshold1.IsDirty Or udRxThreshold2.IsDirty Or udTxThreshold1.IsDirty Or txtUnderThroughput.IsDirty Or txtAboveTraffic.IsDirty) Then
                                '# loading state finished and something changed
                                If CheckReadonlyMode() = False Then
                                    cmdApply.Enabled = True
                                End If
                            Else
                                ' A form that isn't loaded and dirty loses an enabled Apply, with
                                ' the link-disconnection warning shown.
                                If cmdApply.Enabled Then
                                    cmdApply.Enabled = False
                                    MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, _
                                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                End If
                            End If
                            cmdRefresh.Enabled = True
                        Case eCommunityType.cmtyODU1
                            If m_LinkDisconnection = False Then
                                m_LinkDisconnection = True
                                cmdApply.Enabled = False
                                cmdRefresh.Enabled = False
                                MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, _
                                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                    End Select
                ' Transitional states clear the disconnection flag and set Apply as in the PM case
                ' above, but without any warning.
                Case eLinkStatus.lsDownloading, _
                        eLinkStatus.lsLinkReset, _
                        eLinkStatus.lsStarting, _
                        eLinkStatus.lsStopped, _
                        eLinkStatus.lsStopping, _
                        eLinkStatus.lsUploading

                    '#### setting link disconnection status
                    m_LinkDisconnection = False

                    '#### After disconnection, set new discovered thresholds in UI
                    '#### update UI only if Apply button is disabled (user is not busy with it)
                    If m_WasLoaded AndAlso (udBBERThreshold1.IsDirty Or udRxThreshold1.IsDirty Or udRxThreshold2.IsDirty Or udTxThreshold1.IsDirty Or txtUnderThroughput.IsDirty Or txtAboveTraffic.IsDirty) Then
                        '# loading state finished and something changed
                        If CheckReadonlyMode() = False Then
                            cmdApply.Enabled = True
                        End If
                    Else
                        cmdApply.Enabled = False
                    End If
                    cmdRefresh.Enabled = True

                ' Only the first report of a lost or unknown link warns and disables both buttons;
                ' later ones are ignored until a status from another group clears the flag.
                Case eLinkStatus.eLinkStatus_Unknown, _
                     eLinkStatus.lsDisconnected, _
                     eLinkStatus.lsPLAY
                    If m_LinkDisconnection = False Then
                        m_LinkDisconnection = True
                        MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        cmdApply.Enabled = False
                        cmdRefresh.Enabled = False
                    End If

            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same name as the link-status handler but a different signature; it receives the thresholds
    ''' requested by cmdRefresh_Click.
    ''' </summary>
    Private Sub m_pPMManager_UpdatedLink(ByVal p_vars As WmuxCommonCS.SNMPVariables) Handles m_pPMManager.UpdateThreshholdsHandler
        '#### Delegate filling view to private method
        UpdateView(p_vars)
    End Sub

    Private Sub m_pPMManager_Failed(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal queryStage As WmuxCommonCS.GlobalConsts.eQueryStages) Handles m_pPMManager.Failed
        ' Failures for the PM community or for this form's own community count as a link loss,
        ' warned about once.
        If Community = eCommunityType.cmtyPM OrElse Community = m_Community Then
            If Not m_LinkDisconnection Then
                m_LinkDisconnection = True
                MessageBox.Show(GlobalConsts.WmuxLinkDisconnection, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                cmdApply.Enabled = False
                cmdRefresh.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the English-separator hint on the BBER control when the sender's string form contains
    ''' no "." and GlobalMethods.IsNumeric accepts it.
    ''' </summary>
    Private Sub udBBERThreshold1_ValidationFailed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles udBBERThreshold1.ValidationFailed
        Try
            '#### Check if user press "."
            If CStr(sender).IndexOf(".") = -1 AndAlso GlobalMethods.IsNumeric(sender) Then
                epThreshold.SetError(udBBERThreshold1, WmuxSeparator)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all six inputs and inactive until loading finishes. After that it clears every
    ''' error icon, marks the changed control dirty and enables Apply unless the link is down or the
    ''' application is read-only; the CheckReadonlyMode call also reapplies the read-only state to
    ''' the controls on each edit.
    ''' </summary>
    Private Sub Threshold_ValueChanged(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles udBBERThreshold1.ValueChanged, _
                                               udRxThreshold1.ValueChanged, _
                                               udRxThreshold2.ValueChanged, _
                                               udTxThreshold1.ValueChanged, _
                                               txtUnderThroughput.ValueChanged, _
                                               txtAboveTraffic.ValueChanged
        Try
            If m_WasLoaded Then
                '#### Clearing error
                epThreshold.SetError(udBBERThreshold1, "")
                epThreshold.SetError(udRxThreshold1, "")
                epThreshold.SetError(udRxThreshold2, "")
                epThreshold.SetError(udTxThreshold1, "")
                epThreshold.SetError(txtUnderThroughput, "")
                epThreshold.SetError(txtAboveTraffic, "")

                CType(sender, ISNMPControl).IsDirty = True

                '#### enable Apply button when at least one control value is differ
                If (Not m_LinkDisconnection) AndAlso _
                         (CheckReadonlyMode() = False) Then
                    cmdApply.Enabled = m_WasLoaded
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

End Class
