Option Compare Text

Imports Microsoft.Win32
Imports System.IO
Imports System.Globalization

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports BraveRo
Imports BraveRo.Interfaces
Imports WmuxMVCInterfaces
Imports Caliburn.Micro

Partial Friend Class frmOptions
#Region "Private declarations"
    '----------------------------
    Private m_bCancel As Boolean
    ''' <summary>
    ''' True only while the Load handler fills the controls. Every change handler tests it so that
    ''' loading values does not enable Apply, and VerifyPath passes any path while it is set.
    ''' </summary>
    Private m_bIsLoading As Boolean
    Private m_ctlTrapsViewer As ICtlTrapsViewer
    ''' <summary>
    ''' Load and Submit cast this to ctlMonitor, so the instance handed to the constructor must be a
    ''' ctlMonitor or those steps throw and are logged.
    ''' </summary>
    Private m_monitor As IMonitor
    ''' <summary>
    ''' Resolved at the end of the constructor, so it is already set when Load reads the trap
    ''' credentials and SNMP values from it.
    ''' </summary>
    Private m_settings As IRuntimeSettings
    ''' <summary>
    ''' These are property names on CMyCulture. LoadSupportedLanguages binds the language combo's
    ''' display text and value to them, so they must match those properties exactly.
    ''' </summary>
    Private Const CULTURE_DISPLAY_MEMBER As String = "DisplayValue"
    Private Const CULTURE_VALUE_MEMBER As String = "MyCultureInfo"
#End Region

    Public Sub New(ByVal trapViewer As ICtlTrapsViewer, ByVal monitor As IMonitor)
        '----------------------------------------------------------------------------
        InitializeComponent()

        UIMethods.ApplyCultureToForm(Me)

        '--- load monitor
        '----------------
        m_monitor = monitor
        m_ctlTrapsViewer = trapViewer

        ToolTip1.SetToolTip(Me.numMonitorInterval, GlobalResource.frmOptionsNumMonitorIntervalTooltip)
        ToolTip1.SetToolTip(Me.numSNMPTimeout, GlobalResource.frmOptionsNumTimeoutTooltip)
        ToolTip1.SetToolTip(Me.btnMonitorFindFile, GlobalResource.frmOptionsMsg_SelectFile)
        ToolTip1.SetToolTip(Me.chkMonitorLogToFile, GlobalResource.frmOptionsMsg_SaveMonitorFile)
        ToolTip1.SetToolTip(Me.lblPeriod, GlobalResource.frmOptionsMsg_SamplingInterval)
        ToolTip1.SetToolTip(Me.chkLoggerLogToFile, GlobalResource.frmOptionsMsg_SaveLoggerToFile)

        ' Mobile projects cannot log the monitor to a file or change its period here. Load also
        ' removes the quick-install panel for this project type.
        If Link.LinkType = GlobalConsts.eProjectType.ptMobile Then
            chkMonitorLogToFile.Enabled = False
            txtMonitorPath.Enabled = False
            btnMonitorFindFile.Enabled = False
            Period1.Enabled = False
        End If

        m_settings = IoC.Get(Of IRuntimeSettings)()
    End Sub

    ''' <summary>
    ''' Lines a colour button up with row itemIndex of lvwSeverity so that it sits inside the right
    ''' edge of that row. Example: list Left 10, Width 200 and a 30-wide button give Left = 200 + 10
    ''' - 30 - 2 = 178.
    ''' </summary>
    Private Sub setPosition(ByRef btn As Button, ByVal itemIndex As Integer)
        '------------------------------------------------------------------
        Try
            ' Item bounds are measured from the list's client area, so the list's own Top is
            ' added. This places the button correctly only when it shares the list's parent
            ' container.
            With lvwSeverity.Items(itemIndex).Bounds
                btn.Height = .Height
                btn.Top = .Top + lvwSeverity.Top + 1
            End With

            btn.Left = lvwSeverity.Width + lvwSeverity.Left - btn.Width - 2
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnLoggerFindFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLoggerFindFile.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            ' CommonDialog is shared with the monitor picker and with Load, so every option that
            ' matters is set again here before each use.
            With CommonDialog
                .Title = GlobalResource.frmOptionsMsg_SelectFile
                .Filter = "Text File|*.txt|RichTextFormat|*.rtf"
                .FileName = "EventsLog.txt"
                ' CheckFileExists = False lets the user name a file that does not exist yet, which
                ' the logger will create.
                .CheckFileExists = False
                .CheckPathExists = True
                .OverwritePrompt = False
                .CreatePrompt = False

                Try
                    ' A path text that is empty or malformed either fails Directory.Exists or
                    ' throws. Both routes start the dialog in the user's Personal folder.
                    Dim currentDir = Path.GetDirectoryName(txtLoggerPath.Text)
                    If (Directory.Exists(currentDir)) Then
                        .InitialDirectory = currentDir
                    Else
                        .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End If
                Catch ex As Exception
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End Try

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The chosen name is not checked here. Setting the text raises myTextChanged,
                    ' which clears old error marks, and the path is verified at Apply only if the
                    ' check box Tag is "IsDirty".
                    If .FileName <> "" Then
                        txtLoggerPath.Text = .FileName
                        txtLoggerPath.SelectionStart = txtLoggerPath.TextLength
                        ToolTip1.SetToolTip(txtLoggerPath, txtLoggerPath.Text)
                    End If
                    ' Only this picker resets the process-wide current directory after a confirmed
                    ' choice. Anything that resolves a relative path afterwards starts from the
                    ' root of drive C.
                    Directory.SetCurrentDirectory("C:\")
                End If
            End With
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key; a missing key in the chain below gives no path,
    ''' and the default paths are used.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Attention!!! An VB6toVB.NET converter transforms code placed on class
        'initialize event, from parent to current form
        '----------------------------------------------------------------------
        Try
            ' The key is HKCU\SOFTWARE\<company constant>\<application name with spaces removed>.
            ' Submit writes EventLogPath and MonitorPath back to this same key, so what Load finds
            ' here is the last path a user applied successfully.
            Dim EventPath As String = CType(Registry. _
                       CurrentUser.OpenSubKey("SOFTWARE", False)?. _
                       OpenSubKey(GlobalConsts.WmuxCompany, False)?. _
                       OpenSubKey(GlobalConsts.SeltaVelName.Replace(" ", ""), False)?. _
                       GetValue("EventLogPath", ""), String)

            Dim MonitorPath As String = CType(Registry. _
                  CurrentUser.OpenSubKey("SOFTWARE", False)?. _
                  OpenSubKey(GlobalConsts.WmuxCompany, False)?. _
                  OpenSubKey(GlobalConsts.SeltaVelName.Replace(" ", ""), False)?. _
                  GetValue("MonitorPath", ""), String)

            ' Set only after the registry reads and before any control is touched. Every control
            ' assignment from here until the reset below is treated as loading, not as a user
            ' edit.
            m_bIsLoading = True

            With CommonDialog
                .CreatePrompt = True
                .OverwritePrompt = True
            End With

            ' When logging is already on, the path box and picker are disabled, so the path can
            ' only be changed after unchecking. Both check-box click handlers keep this inverse
            ' relation.
            chkLoggerLogToFile.Checked = m_ctlTrapsViewer.LogToFile

            If chkLoggerLogToFile.Checked Then
                btnLoggerFindFile.Enabled = False
                txtLoggerPath.Enabled = False
            End If

            ' The path comes from the first source that is not empty: the component's current
            ' file, then the registry value, then EventsLog.txt in the Personal folder. A
            ' component with no file and no registry entry gives "<Personal>\EventsLog.txt".
            If m_ctlTrapsViewer.FilePath <> "" Then
                txtLoggerPath.Text = m_ctlTrapsViewer.FilePath
            ElseIf EventPath <> "" Then
                txtLoggerPath.Text = EventPath
            Else
                txtLoggerPath.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\EventsLog.txt"
            End If

            ToolTip1.SetToolTip(txtLoggerPath, txtLoggerPath.Text)
            txtLoggerPath.SelectionLength = 0

            ' Assigning Text while loading means Period1_ValueChanged neither clamps nor enables
            ' Apply for the initial value.
            Period1.Text = m_monitor.Period.ToString

            ' The LogToFile and FilePath used for the monitor belong to ctlMonitor, not to
            ' IMonitor, hence the cast.
            With CType(m_monitor, ctlMonitor)
                chkMonitorLogToFile.Checked = .LogToFile

                If chkMonitorLogToFile.Checked Then
                    btnMonitorFindFile.Enabled = False
                    txtMonitorPath.Enabled = False
                End If

                ' Uses the same precedence as the logger path: the component's file, then the
                ' registry MonitorPath, then Monitor.txt in the Personal folder.
                If .FilePath <> "" Then
                    txtMonitorPath.Text = .FilePath
                ElseIf MonitorPath <> "" Then
                    txtMonitorPath.Text = MonitorPath
                Else
                    txtMonitorPath.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\Monitor.txt"
                End If
            End With

            ToolTip1.SetToolTip(txtMonitorPath, txtMonitorPath.Text)
            txtMonitorPath.SelectionLength = 0

            ' Mobile projects keep TP3 and lose the quick-install panel. Every other project type
            ' loads the quick-install state and removes TP3 from the tab control.
            If Link.LinkType = GlobalConsts.eProjectType.ptMobile Then
                TP2.Controls.Remove(pnlQuickInstall)
            Else
                LoadQuickInstall()
                tcOptions.Controls.Remove(TP3)
            End If

            ' The credential TextChanged handlers compare against these same m_settings values, so
            ' only text that differs from the stored user or password enables Apply.
            txtTrapUser.Text = m_settings.TrapUser
            txtTrapPswd.Text = m_settings.TrapPassword

            ' Disabled here, before the remaining loaders run under m_bIsLoading, so the dialog
            ' opens with no unsaved changes.
            btnApply.Enabled = False

            LoadTrapColors()
            LoadCheckForUpdates()

            ' The language group is hidden. cbxLanguage still gets a baseline so that its IsDirty
            ' stays False and Submit skips SetCulture.
            grpLanguage.Visible = False

            cbxLanguage.updateInitialValue(cbxLanguage.Text)

            ' Fills the second-based baselines that the numeric ValueChanged handlers and
            ' SetSNMPParams compare against. It must run before the user can edit those fields.
            GetSNMPParams()
            GetGSSLocationFormat()

            m_bIsLoading = False
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnSubmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSubmit.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            ' With Apply disabled nothing is pending, so OK just closes.
            If btnApply.Enabled Then
                If Validation() Then
                    ' Submit(False) does the real work. Submit(True) only reports the status of
                    ' the last attempt and is used by Closing.
                    If Submit(False) Then
                        ' Apply is disabled before Close so the Closing handler sees nothing
                        ' pending and does not ask again.
                        m_bCancel = False
                        btnApply.Enabled = False
                        Me.Close()
                    Else
                        ' Setting DialogResult to None cancels any close that the button's own
                        ' DialogResult would cause. The dialog stays open so the user can see the
                        ' error marks set by Submit.
                        Me.DialogResult = Windows.Forms.DialogResult.None
                        Exit Sub
                    End If
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.None
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------

        m_bCancel = True
        ' Close still raises Closing. If Apply is enabled there, the user is asked whether to
        ' apply, so Cancel does not drop edits without a prompt.
        Me.Close()
    End Sub

    Private Sub btnMonitorFindFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnMonitorFindFile.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            ' Works like the logger picker, except that it does not reset the current directory
            ' afterwards.
            With CommonDialog
                .Title = GlobalResource.frmOptionsMsg_SelectFile
                .Filter = "Text File|*.txt|RichTextFormat|*.rtf"
                .FileName = "Monitor.txt"
                .CheckFileExists = False
                .CheckPathExists = True
                .OverwritePrompt = False
                .CreatePrompt = False

                Try
                    Dim currentDir = Path.GetDirectoryName(txtMonitorPath.Text)
                    If Directory.Exists(currentDir) Then
                        .InitialDirectory = currentDir
                    Else
                        .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                    End If
                Catch ex As Exception
                    .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End Try

                If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    If .FileName <> "" Then
                        txtMonitorPath.Text = .FileName
                        txtMonitorPath.SelectionStart = txtMonitorPath.TextLength
                        ToolTip1.SetToolTip(txtMonitorPath, txtMonitorPath.Text)
                    End If
                End If
            End With
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and myTextChanged both run on this click. The "IsDirty" tag makes Validation
    ''' run VerifyPath on the monitor path, and btnApply_Click clears the tag after a successful
    ''' Apply.
    ''' </summary>
    Private Sub chkMonitorLogToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMonitorLogToFile.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on check box
        'click event, from parent to current form
        '-------------------------------------------------------------------------
        ' The value of a Tag property is a string value.
        ' These tag settings are used to determine whether the option 
        ' is changed or not by the user.
        Try
            txtMonitorPath.Enabled = Not (chkMonitorLogToFile.Checked)
            btnMonitorFindFile.Enabled = Not (chkMonitorLogToFile.Checked)
            btnApply.Enabled = True
            chkMonitorLogToFile.Tag = "IsDirty" ' Setting the Tag property to "IsDirty" indicates that the user changed the value in the check box.
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears all three error marks whenever either path text changes or either log check box is
    ''' clicked, so stale messages vanish as soon as the user edits. Editing a path text alone does
    ''' not enable Apply.
    ''' </summary>
    Private Sub myTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLoggerPath.TextChanged, txtMonitorPath.TextChanged, chkMonitorLogToFile.Click, chkLoggerLogToFile.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on text
        'change event, from parent to current form
        '--------------------------------------------------------------------
        Try
            Me.epOptions.SetError(btnLoggerFindFile, "")
            Me.epOptions.SetError(btnMonitorFindFile, "")
            Me.epOptions.SetError(lblTime, "")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clamps typed text back into the control's range and marks the form dirty. Example: with
    ''' Maximum 60, typing 75 leaves "60". Text that Decimal.Parse rejects throws, the exception is
    ''' logged, and Apply stays as it was.
    ''' </summary>
    Private Sub Period1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Period1.ValueChanged
        'Attention!!! An VB6toVB.NET converter transforms code placed on TextChanged
        'event, from parent to current form
        '----------------------------------------------------------------------------
        Try
            If Not m_bIsLoading Then

                If Decimal.Parse(Period1.Text) > Period1.Maximum Then
                    Period1.Text = Period1.Maximum.ToString
                ElseIf Decimal.Parse(Period1.Text) < Period1.Minimum Then
                    Period1.Text = Period1.Minimum.ToString
                End If

                btnApply.Enabled = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On success the check-box tags are cleared, so VerifyPath (and its overwrite prompt) runs
    ''' again only after another click. Colorize clears the colour-button tags itself.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            If Validation() Then
                If Submit() Then
                    chkMonitorLogToFile.Tag = ""
                    chkLoggerLogToFile.Tag = ""
                    btnApply.Enabled = False
                Else
                    ' A failed Submit leaves Apply enabled, so a later close will notice that
                    ' changes are still pending.
                    btnApply.Enabled = True
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub Colors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCritical.Click, btnMajor.Click, btnMinor.Click, btnSevere.Click, btnWarning.Click, btnNormal.Click, btnInfo.Click, btnLogger.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            ' Rows 0 to 6 are Critical, Severe, Major, Minor, Warning, Normal and Info. This order
            ' must match LoadTrapColors and Colorize. btnLogger changes the list background
            ' instead of a row.
            If cdSeverity.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The row is chosen by button name. A renamed button would match no Case but would
                ' still be tagged and coloured below, so Colorize would save that row's old
                ' colour.
                Select Case DirectCast(sender, Button).Name
                    Case "btnCritical"
                        lvwSeverity.Items(0).ForeColor = cdSeverity.Color
                    Case "btnSevere"
                        lvwSeverity.Items(1).ForeColor = cdSeverity.Color
                    Case "btnMajor"
                        lvwSeverity.Items(2).ForeColor = cdSeverity.Color
                    Case "btnMinor"
                        lvwSeverity.Items(3).ForeColor = cdSeverity.Color
                    Case "btnWarning"
                        lvwSeverity.Items(4).ForeColor = cdSeverity.Color
                    Case "btnNormal"
                        lvwSeverity.Items(5).ForeColor = cdSeverity.Color
                    Case "btnInfo"
                        lvwSeverity.Items(6).ForeColor = cdSeverity.Color
                    Case "btnLogger"
                        lvwSeverity.BackColor = cdSeverity.Color
                End Select

                ' The button's background shows the chosen colour, and the tag tells Colorize
                ' which values to save. Nothing is persisted until Apply or OK.
                DirectCast(sender, Button).BackColor = cdSeverity.Color
                DirectCast(sender, Button).Tag = "IsDirty"
                btnApply.Enabled = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' The form repaints whether the colour dialog was accepted, cancelled or failed.
            Me.Refresh()
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            If MessageBox.Show(GlobalResource.frmOptionsMsg_IfResetColors, GlobalResource.frmOptionsTitle, _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes _
                        Then

                ' Only the list and the tags change here. The defaults are written to the registry
                ' and GlobalConsts later, when Apply or OK runs Colorize.
                LoadDefaultTrapColors()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            Me.Refresh()
        End Try
    End Sub

    Private Sub chkLoggerLogToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoggerLogToFile.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on check box
        'click event, from parent to current form
        '-------------------------------------------------------------------------
        ' The value of a Tag property is a string value.
        ' These tag settings are used to determine whether the option 
        ' is changed or not by the user.
        Try
            txtLoggerPath.Enabled = Not (chkLoggerLogToFile.Checked)
            btnLoggerFindFile.Enabled = Not (chkLoggerLogToFile.Checked)
            btnApply.Enabled = True
            chkLoggerLogToFile.Tag = "IsDirty" ' Setting the Tag property to "IsDirty" indicates that the user changed the value in the check box.
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub frmOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Attention!!! An VB6toVB.NET converter transforms code placed on form
        'UnLoad event, from parent to current form
        '------------------------------------------------------------------------
        Try
            ' Apply enabled means edits are still pending.
            If btnApply.Enabled Then
                ' Returns the status of the last Submit and does nothing else. The static status
                ' starts True, so a form that never submitted also gets the prompt.
                Dim bSubmitSuccess As Boolean = Submit(True)

                ' When the last Submit failed, no prompt is shown and the close continues with the
                ' pending edits dropped. The error marks from that failure have already been
                ' shown.
                If bSubmitSuccess Then
                    If MessageBox.Show(GlobalResource.frmOptionsMsg_NotApplied, _
                                                GlobalResource.frmOptionsTitle, _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes _
                                    Then
                        ' Yes runs the normal validate-and-submit sequence, and any failure
                        ' cancels the close so the user can correct the input. No closes without
                        ' writing anything.
                        If Validation() Then
                            If Not Submit() Then
                                e.Cancel = True
                            End If
                        Else
                            e.Cancel = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnRestoreAlertsDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreAlertsDefaults.Click
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            If MessageBox.Show(GlobalResource.frmOptionsMsg_IfResetAlerts, _
                                    GlobalResource.frmOptionsTitle, _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Information) _
                        = Windows.Forms.DialogResult.Yes Then

                ' Takes effect at once and does not wait for Apply. Restoring is not recorded as a
                ' pending change.
                restoreAlertsDefaults()

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order: the same-file clash, the monitor path, the logger path,
    ''' the period range, then the language notice. The first failure marks the field, switches to
    ''' its tab, focuses it and returns False. If an exception is caught, the function ends without
    ''' a Return and yields False.
    ''' </summary>
    Private Function Validation() As Boolean
        'Purpose: to verify user input in options form
        '--------------------------------------------
        Try
            Me.epOptions.SetError(btnLoggerFindFile, "")
            Me.epOptions.SetError(btnMonitorFindFile, "")
            Me.epOptions.SetError(lblTime, "")

            Dim ErrorMessage As String = String.Empty

            ' Because of Option Compare Text, paths that differ only in case count as the same
            ' file. For example, "C:\Logs\A.txt" and "c:\logs\a.txt" are rejected.
            If chkMonitorLogToFile.Checked And chkLoggerLogToFile.Checked Then
                If txtLoggerPath.Text = txtMonitorPath.Text Then
                    ErrorMessage = GlobalResource.frmOptionsMsg_SelectDifferentFile
                    ' The error goes to the side the user is not looking at: from tab 0 it marks
                    ' the monitor picker, from any other tab it marks the logger picker and
                    ' switches to tab 1.
                    If tcOptions.SelectedIndex = 0 Then
                        Me.epOptions.SetError(btnMonitorFindFile, ErrorMessage)
                        tcOptions.SelectedIndex = 0
                        Me.chkMonitorLogToFile.Focus()
                    Else
                        Me.epOptions.SetError(btnLoggerFindFile, ErrorMessage)
                        tcOptions.SelectedIndex = 1
                        Me.chkLoggerLogToFile.Focus()
                    End If
                    Return False
                End If
            End If

            ' The path is verified only when logging is on and the box was clicked since the last
            ' Apply. VerifyPath may show the overwrite prompt, and answering No fails validation.
            If chkMonitorLogToFile.Checked AndAlso CStr(chkMonitorLogToFile.Tag) = "IsDirty" AndAlso Not VerifyPath(txtMonitorPath.Text, ErrorMessage) Then
                If ErrorMessage <> "" Then
                    Me.epOptions.SetError(btnMonitorFindFile, ErrorMessage)
                End If
                tcOptions.SelectedIndex = 0
                Me.chkMonitorLogToFile.Focus()
                Return False
            End If

            If chkLoggerLogToFile.Checked AndAlso CStr(chkLoggerLogToFile.Tag) = "IsDirty" AndAlso Not VerifyPath(txtLoggerPath.Text, ErrorMessage) Then
                If ErrorMessage <> "" Then
                    Me.epOptions.SetError(btnLoggerFindFile, ErrorMessage)
                End If
                tcOptions.SelectedIndex = 1
                Me.chkLoggerLogToFile.Focus()
                Return False
            End If

            ' Repeats the clamp from Period1_ValueChanged in case the text is out of range. Text
            ' that CDbl rejects throws and makes Validation return False.
            If CDbl(Period1.Text) > Convert.ToDouble(Period1.Maximum) Or CDbl(Period1.Text) < Convert.ToDouble(Period1.Minimum) Then
                Me.epOptions.SetError(lblTime, GlobalConsts.WmuxIntervalRange)
                tcOptions.SelectedIndex = 1
                Me.Period1.Focus()
                Return False
            End If

            ' A language change does not block validation. The user only sees a notice that uses
            ' the application name constant.
            If cbxLanguage.IsDirty Then
                MessageBox.Show(String.Format(GlobalResource.frmOptionsMsg_CHANGE_CULTURE, GlobalConsts.SeltaVelName), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' For each colour button tagged "IsDirty", copies the row colour into the shared GlobalConsts
    ''' value, clears the tag and stores the colour under "\EventLogger". ToArgb returns a signed
    ''' Int32, so an opaque colour is stored as a negative decimal string, which
    ''' LoadSeverityListBackColor reads back with Convert.ToInt32.
    ''' </summary>
    Private Sub Colorize()
        'Attention!!! An VB6toVB.NET converter transforms code placed on form
        'Load event, from parent to current form
        '----------------------------------------
        Try
            Dim bRefresh As Boolean = False

            If CStr(btnCritical.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorCritical = Me.lvwSeverity.Items(0).ForeColor
                btnCritical.Tag = ""
                GlobalMethods.SetRegistryValues("CriticalColor", Me.lvwSeverity.Items(0).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnSevere.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorSevere = Me.lvwSeverity.Items(1).ForeColor
                btnSevere.Tag = ""
                GlobalMethods.SetRegistryValues("SevereColor", Me.lvwSeverity.Items(1).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnMajor.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorMajor = Me.lvwSeverity.Items(2).ForeColor
                btnMajor.Tag = ""
                GlobalMethods.SetRegistryValues("MajorColor", Me.lvwSeverity.Items(2).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnMinor.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorMinor = Me.lvwSeverity.Items(3).ForeColor
                btnMinor.Tag = ""
                GlobalMethods.SetRegistryValues("MinorColor", Me.lvwSeverity.Items(3).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnWarning.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorWarning = Me.lvwSeverity.Items(4).ForeColor
                btnWarning.Tag = ""
                GlobalMethods.SetRegistryValues("WarningColor", Me.lvwSeverity.Items(4).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnNormal.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorNormal = Me.lvwSeverity.Items(5).ForeColor
                btnNormal.Tag = ""
                GlobalMethods.SetRegistryValues("NormalColor", Me.lvwSeverity.Items(5).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            If CStr(btnInfo.Tag) = "IsDirty" Then
                bRefresh = True
                GlobalConsts.TrapColorInfo = Me.lvwSeverity.Items(6).ForeColor
                btnInfo.Tag = ""
                GlobalMethods.SetRegistryValues("InfoColor", Me.lvwSeverity.Items(6).ForeColor.ToArgb.ToString, "\EventLogger")
            End If

            ' The background colour goes straight to the viewer and does not set bRefresh. Only a
            ' change to a severity colour makes the viewer refresh.
            If CStr(btnLogger.Tag) = "IsDirty" Then
                m_ctlTrapsViewer.LoggerBackColor = Me.lvwSeverity.BackColor
                btnLogger.Tag = ""
                GlobalMethods.SetRegistryValues("LoggerBackColor", Me.lvwSeverity.BackColor.ToArgb.ToString, "\EventLogger")
            End If

            ' One RefreshViewer call covers any number of changed severity colours.
            If bRefresh Then
                m_ctlTrapsViewer.RefreshViewer()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function Submit(Optional ByVal bLastError As Boolean = False) As Boolean
        'Attention!!! An VB6toVB.NET converter transforms code placed on 
        'button Click event, from parent to current form
        '-----------------------------------------------------------------
        Static bStatus As Boolean = True

        Try
            ' bStatus is a Static variable: it keeps its value through each call
            ' bLastError is an Optional parameter which value is False by default
            ' It should be used when the function is called from the form's unload event. If used in such a way,
            ' the function will return the value obtained from the last attempt which ended by an error 
            ' and will do nothing more
            If bLastError Then
                Return bStatus
            End If

            'From here the function will work in normal mode....
            If chkEnableCheckUpdates.IsDirty Then
                SetCheckForUpdates(chkEnableCheckUpdates.Checked)
            End If

            If chkEnableQuickInstall.IsDirty Then
                SetQuickInstall(chkEnableQuickInstall.Checked)
            End If

            If cbxLanguage.IsDirty Then
                SetCulture()
            End If

            ' These two run on every Submit. Each one checks its own baselines or IsDirty flags
            ' before writing.
            SetSNMPParams()

            SetGSSLocationFormat()

            ' The logger is updated when the check box differs from the viewer's state, or when
            ' the path text is not empty and differs from the viewer's file. Example: LogToFile
            ' True, FilePath "a.txt" and text "b.txt" reopens on b.txt.
            If chkLoggerLogToFile.Checked <> m_ctlTrapsViewer.LogToFile OrElse (txtLoggerPath.Text <> "" AndAlso m_ctlTrapsViewer.FilePath <> txtLoggerPath.Text) Then
                If chkLoggerLogToFile.Checked Then
                    Try
                        ' Unlike the reads in Load, this chain has no null checks. A missing key
                        ' throws here and the exception is swallowed, so the file is still opened
                        ' but the path is not saved for the next Load.
                        Registry. _
                        CurrentUser.OpenSubKey("SOFTWARE", False). _
                        OpenSubKey(GlobalConsts.WmuxCompany, False). _
                        OpenSubKey(GlobalConsts.SeltaVelName.Replace(" ", ""), True). _
                        SetValue("EventLogPath", txtLoggerPath.Text)
                    Catch ex As Exception
                        ' do nothing
                    End Try

                    Try
                        ' The file is opened before LogToFile is switched on, so logging is never
                        ' enabled for a file that failed to open.
                        m_ctlTrapsViewer.OpenFile(txtLoggerPath.Text)
                        m_ctlTrapsViewer.LogToFile = chkLoggerLogToFile.Checked
                    Catch ex As Exception
                        ' The check box stays checked while the viewer is switched off. The error
                        ' mark on the picker and the False status tell the user that the change
                        ' did not take.
                        m_ctlTrapsViewer.LogToFile = False

                        Dim Msg As String

                        ' Only an HResult equal to this one literal gets the NoSpace text. Any
                        ' other code is shown as a number in the message.
                        If GlobalMethods.HResult(ex).ToString = "-2147024784" Then
                            Msg = GlobalResource.frmLoggerMsg_CannotWriteEventsLog & "  " & GlobalResource.frmLoggerMsg_NoSpace
                        Else
                            Msg = GlobalResource.frmLoggerMsg_WindowsError & " " & GlobalMethods.HResult(ex) & "." & _
                                Environment.NewLine & GlobalResource.frmLoggerMsg_CannotWriteEventsLog

                        End If

                        Me.epOptions.SetError(btnLoggerFindFile, Msg)
                        tcOptions.SelectedIndex = 1
                        txtLoggerPath.Focus()

                        ' bStatus is the variable that will keep the returned value of this function
                        ' In order to avoid checking the result of this function each time it is called
                        ' during task execution, loading or leaving, it is set only by the last attempt
                        ' which has either succeeded or ended by an error. If the returned value changes
                        ' during task processing, the last change of bStatus' value will present the result of 
                        ' the last attempt and should be assigned to the returned value.
                        bStatus = False
                        Return bStatus
                    End Try
                Else
                    Try
                        ' Unchecked logging closes the viewer's file. A failure here returns False
                        ' without an error mark.
                        m_ctlTrapsViewer.CloseFile()
                    Catch ex As Exception
                        bStatus = False
                        Return bStatus
                    End Try
                End If
            End If

            Try
                ' Colorize catches and logs its own exceptions, so a failed colour write does not
                ' reach this handler and Submit goes on.
                Me.Colorize()
            Catch ex As Exception
                bStatus = False
                Return bStatus
            End Try

            Try
                ' The range is checked again before Integer.Parse. Text that is in range but not
                ' an integer, such as "2.5", makes Integer.Parse throw, and the outer handler
                ' returns False.
                If CDbl(Period1.Text) > Convert.ToDouble(Period1.Maximum) Or CDbl(Period1.Text) < Convert.ToDouble(Period1.Minimum) Then
                    Me.epOptions.SetError(lblTime, GlobalConsts.WmuxIntervalRange)
                    tcOptions.SelectedIndex = 0
                    Me.Period1.Focus()
                    bStatus = False
                    Return bStatus
                End If

                ' The period is applied before the monitor file step, so it stays changed even if
                ' that step fails.
                m_monitor.Period = Integer.Parse(Period1.Text)

                With CType(m_monitor, ctlMonitor)
                    ' This differs from the logger condition: it compares only when the monitor
                    ' already has a file. With no file yet, only a change to the check box
                    ' triggers the branch.
                    If chkMonitorLogToFile.Checked <> .LogToFile OrElse (.FilePath <> "" AndAlso .FilePath <> txtMonitorPath.Text) Then
                        If chkMonitorLogToFile.Checked Then
                            Try
                                ' As with the logger, a missing registry key is swallowed here and
                                ' the file is still opened.
                                Registry. _
                                CurrentUser.OpenSubKey("SOFTWARE", False). _
                                OpenSubKey(GlobalConsts.WmuxCompany, False). _
                                OpenSubKey(GlobalConsts.SeltaVelName.Replace(" ", ""), True). _
                                SetValue("MonitorPath", txtMonitorPath.Text)
                            Catch ex As Exception
                                ' do nothing
                            End Try

                            Try
                                .OpenFile(txtMonitorPath.Text)
                                .LogToFile = chkMonitorLogToFile.Checked
                            Catch ex As Exception
                                .LogToFile = False

                                Dim Msg As String

                                If GlobalMethods.HResult(ex).ToString = "-2147024784" Then
                                    Msg = GlobalResource.frmOptionsMsg_CannotWriteMonitor & " " & GlobalResource.frmLoggerMsg_NoSpace
                                Else
                                    Msg = GlobalResource.frmLoggerMsg_WindowsError & " " & GlobalMethods.HResult(ex) & "." & _
                                        Environment.NewLine & GlobalResource.frmOptionsMsg_CannotWriteMonitor
                                End If

                                Me.epOptions.SetError(btnMonitorFindFile, Msg)
                                tcOptions.SelectedIndex = 0
                                txtMonitorPath.Focus()

                                bStatus = False
                                Return bStatus
                            End Try
                        Else
                            Try
                                .CloseFile()
                            Catch ex As Exception
                                bStatus = False
                                Return bStatus
                            End Try
                        End If
                    End If
                End With
            Catch err As Exception
                ErrorLogger.addToLog(err.StackTrace, err.Message)
                bStatus = False
                Return bStatus
            End Try

            ' A complete pass records success, so a later Closing call to Submit(True) returns
            ' True and shows the unapplied-changes prompt if Apply is enabled again.
            bStatus = True
            Return bStatus

        Catch ex As Exception
            ' An exception that reaches this point returns False without updating the static
            ' status.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Applies three rules in order: the directory must exist, the name must have an extension, and
    ''' an existing file may be replaced only with the user's consent. Examples: "events.txt" has an
    ''' empty directory part, so it fails with DirNotExists; "C:\Logs\events" fails with
    ''' ExtNotExists. Every False result fills Msg for the caller's error mark.
    ''' </summary>
    Private Function VerifyPath(ByVal FilePath As String, ByRef Msg As String) As Boolean
        'Purpose: to verify user input in options form
        '--------------------------------------------
        Try
            Dim Status As Boolean = False

            ' While loading, every path is accepted without checks or prompts.
            If Not m_bIsLoading Then

                If Not Directory.Exists(Path.GetDirectoryName(FilePath)) Then
                    Msg = GlobalResource.frmOptionsMsg_DirNotExists
                    Status = False
                ElseIf Path.GetExtension(FilePath) = "" Then
                    Msg = GlobalResource.frmOptionsMsg_ExtNotExists
                    Status = False
                ElseIf File.Exists(FilePath) Then
                    If MessageBox.Show(FilePath & " " & GlobalResource.frmOptionsMsg_Exists & "." & _
                        Environment.NewLine & GlobalResource.frmOptionsMsg_IfReplace, GlobalResource.frmOptionsMsg_SelectFile, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) _
                        = Windows.Forms.DialogResult.No _
                    Then
                        Msg = FilePath & " " & GlobalResource.frmOptionsMsg_Exists & "."
                        Status = False
                    Else
                        Status = True
                    End If
                Else
                    Status = True
                End If
            Else
                Status = True
            End If

            ' If an exception is caught, the function ends without a Return and gives False, so
            ' Validation treats the path as invalid.
            Return Status

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub LoadTrapColors()
        'Attention!!! An VB6toVB.NET converter transforms code placed on form
        'Load event, from parent to current form
        '----------------------------------------
        Try
            With Me.lvwSeverity
                ' Sizes the list to its rows plus one and a half row heights. Example: 7 rows of
                ' height 17 give 17 × 8.5 = 144.5, and CInt rounds half to even, giving 144.
                .Height = CInt((.Items(0).Bounds.Height) * (.Items.Count + 1.5))
                ' The list must hold at least seven items. With fewer, the exception skips the
                ' remaining rows, the button placement and the background load.
                .Items(0).Text = GlobalResource.frmOptionsMsg_Critical
                .Items(1).Text = GlobalResource.frmOptionsMsg_Severe
                .Items(2).Text = GlobalResource.frmOptionsMsg_Major
                .Items(3).Text = GlobalResource.frmOptionsMsg_Minor
                .Items(4).Text = GlobalResource.frmOptionsMsg_Warning
                .Items(5).Text = GlobalResource.frmOptionsMsg_Normal
                .Items(6).Text = GlobalResource.frmOptionsMsg_Info

                .Items(0).ForeColor = GlobalConsts.TrapColorCritical
                ' Each button is placed right after its row is set up, using that row's bounds.
                Me.setPosition(Me.btnCritical, 0)

                .Items(1).ForeColor = GlobalConsts.TrapColorSevere
                Me.setPosition(Me.btnSevere, 1)

                .Items(2).ForeColor = GlobalConsts.TrapColorMajor
                Me.setPosition(Me.btnMajor, 2)

                .Items(3).ForeColor = GlobalConsts.TrapColorMinor
                Me.setPosition(Me.btnMinor, 3)

                .Items(4).ForeColor = GlobalConsts.TrapColorWarning
                Me.setPosition(Me.btnWarning, 4)

                .Items(5).ForeColor = GlobalConsts.TrapColorNormal
                Me.setPosition(Me.btnNormal, 5)

                .Items(6).ForeColor = GlobalConsts.TrapColorInfo
                Me.setPosition(Me.btnInfo, 6)
            End With

            ' Runs after the rows are set up, so a bad registry value for the background cannot
            ' stop the row colours from loading.
            LoadSeverityListBackColor()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub LoadDefaultTrapColors()
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try
            ' These are fixed ARGB literals for rows 0 to 6, in the same row order as Colors_Click
            ' and Colorize.
            lvwSeverity.Items(0).ForeColor = Color.FromArgb(&HFFFF0000)
            lvwSeverity.Items(1).ForeColor = Color.FromArgb(&HFFFFA500)
            lvwSeverity.Items(2).ForeColor = Color.FromArgb(&HFF800000)
            lvwSeverity.Items(3).ForeColor = Color.FromArgb(&HFFFF00FF)
            lvwSeverity.Items(4).ForeColor = Color.FromArgb(&HFF0000FF)

            lvwSeverity.Items(5).ForeColor = Color.FromArgb(&HFF008000)
            lvwSeverity.Items(6).ForeColor = Color.FromArgb(&HFF000000)
            lvwSeverity.BackColor = Color.White

            ' Tagging every colour button makes the next Colorize write all seven row colours and
            ' the background to GlobalConsts and the registry.
            btnCritical.Tag = "IsDirty"
            btnInfo.Tag = "IsDirty"
            btnLogger.Tag = "IsDirty"
            btnMajor.Tag = "IsDirty"
            btnMinor.Tag = "IsDirty"
            btnNormal.Tag = "IsDirty"
            btnSevere.Tag = "IsDirty"
            btnWarning.Tag = "IsDirty"
            btnLogger.Tag = "IsDirty"
            btnApply.Enabled = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub LoadSeverityListBackColor()
        'Attention!!! An VB6toVB.NET converter transforms code placed on form
        'Load event, from parent to current form
        '----------------------------------------
        Try
            Dim Col As String = String.Empty
            ' If the value is missing, the list keeps its designer background. A stored string
            ' that is not numeric throws in Convert.ToInt32 and is logged.
            If GlobalMethods.GetRegistryValues("LoggerBackColor", Col, "\EventLogger") Then
                lvwSeverity.BackColor = Color.FromArgb(Convert.ToInt32(Col))
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub restoreAlertsDefaults()
        'Attention!!! An VB6toVB.NET converter transforms code placed on button click
        'event, from parent to current form
        '------------------------------------------------------------------------------
        Try

            'Restore Message Responses stored in the Register
            MessageBoxExManager.ResetAllSavedResponses()

            MessageBoxExManager.DeleteAllMessageBoxes()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub LoadCheckForUpdates()
        Try
            Dim regPath As String = GlobalMethods.GetRegistryPath("")
            Dim regKey As RegistryKey
            Dim checkUpdates As String = String.Empty
            ' With no update URL configured, the group is hidden and the baseline is set to False,
            ' so IsDirty stays False and Submit never writes CheckUpdates.
            Dim updateURL As String = GlobalConsts.m_Info.GetKey("UpdateURL")
            Dim lookLocalMachine As Boolean = False

            If String.IsNullOrEmpty(updateURL) Then
                grpCheckUpdates.Visible = False
                chkEnableCheckUpdates.UpdateInitialValue(False)
                Return
            End If

            ' With an empty registry path, the check box keeps its designer state and no baseline
            ' is set.
            If Not String.IsNullOrEmpty(regPath) Then
                regKey = Registry.CurrentUser.OpenSubKey(regPath)

                If regKey IsNot Nothing Then
                    ' An HKCU value that is missing or empty counts as corrupted, so the same path
                    ' is then read from HKLM.
                    checkUpdates = CType(regKey.GetValue("CheckUpdates"), String)
                    'If regvalue CheckUpdates is empty, it is considered corrupted -> fetch from HKLM
                    If String.IsNullOrEmpty(checkUpdates) Then
                        lookLocalMachine = True
                    End If
                Else
                    lookLocalMachine = True
                End If

                If lookLocalMachine Then
                    regKey = Registry.LocalMachine.OpenSubKey(regPath)

                    If regKey IsNot Nothing Then
                        checkUpdates = CType(regKey.GetValue("CheckUpdates"), String)
                    End If
                End If

                If Not String.IsNullOrEmpty(checkUpdates) Then
                    ' String.Equals is ordinal and is not affected by Option Compare Text, so only
                    ' exactly "Yes" checks the box. Any other text, or no value at all, leaves it
                    ' unchecked.
                    If checkUpdates.Equals("Yes") Then chkEnableCheckUpdates.Checked = True Else chkEnableCheckUpdates.Checked = False
                Else
                    chkEnableCheckUpdates.Checked = False
                End If

                ' Records the loaded state as the baseline, so IsDirty reports only the user's
                ' changes.
                chkEnableCheckUpdates.UpdateInitialValue(chkEnableCheckUpdates.Checked)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes "Yes" or "No" under the HKCU path. A missing key makes OpenSubKey return Nothing, and
    ''' SetValue then throws. In that case the exception is logged and the baseline, CWebUpdates and
    ''' the WebUpdatesChanged event are all skipped.
    ''' </summary>
    Private Sub SetCheckForUpdates(ByVal p_value As Boolean)
        Try
            Dim regPath As String = GlobalMethods.GetRegistryPath("")
            Dim checkUpdates As String = String.Empty

            If p_value Then
                checkUpdates = "Yes"
            Else
                checkUpdates = "No"
            End If

            If Not String.IsNullOrEmpty(regPath) Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regPath, True).SetValue("CheckUpdates", checkUpdates, Microsoft.Win32.RegistryValueKind.String)
            End If

            chkEnableCheckUpdates.UpdateInitialValue(p_value)

            ' The shared CWebUpdates flag is switched and the event tells subscribers the new
            ' value.
            CWebUpdates.Enabled = p_value
            RaiseEvent WebUpdatesChanged(p_value)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub chkEnableCheckUpdates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCheckUpdates.CheckedChanged
        Try
            ' Apply is enabled only for a real change. Unchecking back to the original value does
            ' not disable it again.
            If Not m_bIsLoading AndAlso chkEnableCheckUpdates.IsDirty Then btnApply.Enabled = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub LoadQuickInstall()
        Try
            ' The baseline is taken from the registry-derived state, so a change the user later
            ' reverts no longer counts as dirty.
            chkEnableQuickInstall.Checked = CQuickInstall.IsQuickInstallEnabledViaReg()
            chkEnableQuickInstall.UpdateInitialValue(chkEnableQuickInstall.Checked)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores "enabled" or "disabled" under HKCU. As with SetCheckForUpdates, a missing key throws
    ''' before the baseline is updated.
    ''' </summary>
    Private Sub SetQuickInstall(ByVal p_value As Boolean)
        Try
            Dim regPath As String = GlobalMethods.GetRegistryPath("")
            Dim qInstall As String = String.Empty

            If p_value Then
                qInstall = "enabled"
            Else
                qInstall = "disabled"
            End If

            If Not String.IsNullOrEmpty(regPath) Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regPath, True).SetValue("QuickInstall", qInstall, Microsoft.Win32.RegistryValueKind.String)
            End If

            chkEnableQuickInstall.UpdateInitialValue(p_value)
            CQuickInstall.IsQuickInstallEnabledViaReg()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub chkEnableQuickInstall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableQuickInstall.CheckedChanged
        Try
            If Not m_bIsLoading AndAlso chkEnableQuickInstall.IsDirty Then btnApply.Enabled = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the language list with English first, followed by the neutral cultures from
    ''' UIMethods. Example: 3 loaded cultures give ReDim(3), which makes 4 elements, and CopyTo at
    ''' offset 1 fills elements 1 to 3.
    ''' </summary>
    Private Sub LoadSupportedLanguages()
        Try
            Dim supportedCultures() As CMyCulture
            Dim loadedCultures() As CMyCulture
            Dim loadedCulture As CMyCulture = Nothing

            loadedCultures = UIMethods.getSupportedCultures(CultureTypes.NeutralCultures)

            ' Add English culture
            ReDim supportedCultures(loadedCultures.Length)
            supportedCultures(0) = New CMyCulture("English")

            ' append the localized cultures
            loadedCultures.CopyTo(supportedCultures, 1)

            If supportedCultures IsNot Nothing AndAlso supportedCultures.Length > 0 Then
                cbxLanguage.DisplayMember = CULTURE_DISPLAY_MEMBER
                cbxLanguage.ValueMember = CULTURE_VALUE_MEMBER

                cbxLanguage.DataSource = supportedCultures

                Dim cultureString As String = GlobalMethods.GetCultureFormRegistry()
                If Not String.IsNullOrEmpty(cultureString) Then
                    ' The stored culture is matched by the exact CultureInfo.Name. If nothing
                    ' matches, index 0 (English) is selected.
                    For Each item As CMyCulture In supportedCultures
                        If item.MyCultureInfo.Name.Equals(cultureString) Then
                            loadedCulture = item
                            Exit For
                        End If
                    Next
                End If
            End If

            If loadedCulture IsNot Nothing Then
                cbxLanguage.SelectedItem = loadedCulture
            Else
                cbxLanguage.SelectedIndex = 0
            End If
            ' The chosen entry becomes the baseline, so selecting it does not count as a change.
            cbxLanguage.updateInitialValue(cbxLanguage.Text)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetCulture() As Boolean
        'Attention!!! An VB6toVB.NET converter transforms code placed on
        'button Click event, from parent to current form
        '-----------------------------------------------

        Try
            Dim cultureInfo As CultureInfo
            Dim regPath As String = GlobalMethods.GetRegistryPath("")

            ' The English entry maps to GlobalConsts.DefaultCulture, and every other entry
            ' supplies its own CultureInfo. The culture's Name is stored as "Language" under the
            ' HKCU path, and Submit ignores this function's result.
            If cbxLanguage.Text = "English" Then
                cultureInfo = GlobalConsts.DefaultCulture
            Else
                cultureInfo = DirectCast(cbxLanguage.SelectedItem, CMyCulture).MyCultureInfo
            End If

            If Not String.IsNullOrEmpty(regPath) Then
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regPath, True).SetValue("Language", cultureInfo.Name, Microsoft.Win32.RegistryValueKind.String)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub cbxLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxLanguage.SelectedIndexChanged
        If Not m_bIsLoading AndAlso cbxLanguage.IsDirty Then btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Baselines in whole seconds, matching the numeric controls. m_settings holds the same values
    ''' in milliseconds.
    ''' </summary>
    Private m_initValueSNMPMonitorInterval As Integer = 0
    Private m_initValueSNMPTimeout As Integer = 0

    Private Sub GetSNMPParams()
        Try
            ' Milliseconds are divided by 1000 into a Double, and Convert.ToInt32 rounds half to
            ' even. Example: 2500 ms shows as 2 and 3500 ms as 4.
            Me.m_initValueSNMPMonitorInterval = Convert.ToInt32(m_settings.MonitorInterval / 1000)
            Me.numMonitorInterval.Value = Me.m_initValueSNMPMonitorInterval

            Me.m_initValueSNMPTimeout = Convert.ToInt32(m_settings.Timeout / 1000)
            Me.numSNMPTimeout.Value = Me.m_initValueSNMPTimeout

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Function SetSNMPParams() As Boolean
        'Attention!!! An VB6toVB.NET converter transforms code placed on 
        'button Click event, from parent to current form
        '-----------------------------------------------------------------
        Try

            Dim newMonitorInterval As Integer = 0

            ' A value is written only when the control differs from its baseline. It is stored in
            ' milliseconds (5 seconds becomes 5000), the baseline is updated so a second Apply
            ' does nothing, and the live DeviceManager gets the new interval when it exists.
            If Me.numMonitorInterval.Value <> Me.m_initValueSNMPMonitorInterval Then
                newMonitorInterval = Convert.ToInt32(Me.numMonitorInterval.Value) * 1000
                m_settings.MonitorInterval = newMonitorInterval
                Me.m_initValueSNMPMonitorInterval = Convert.ToInt32(Me.numMonitorInterval.Value)

                If Link.DeviceManager IsNot Nothing Then
                    Link.DeviceManager.MonitorInterval = newMonitorInterval
                End If
            End If

            ' The variable is reused for the timeout. The new timeout goes to m_settings and, when
            ' present, to BLCLAdapter.ShortInterval.
            If Me.numSNMPTimeout.Value <> Me.m_initValueSNMPTimeout Then
                newMonitorInterval = Convert.ToInt32(Me.numSNMPTimeout.Value) * 1000
                m_settings.Timeout = newMonitorInterval
                Me.m_initValueSNMPTimeout = Convert.ToInt32(Me.numSNMPTimeout.Value)

                If Link.BLCLAdapter IsNot Nothing Then
                    Link.BLCLAdapter.ShortInterval = newMonitorInterval
                End If
            End If

            ' Credentials are written only when both boxes are filled, so clearing either one
            ' leaves the stored pair as it is. When both are filled, the trap service update runs
            ' on every Submit, even if they did not change.
            If Not txtTrapUser.Text.Equals("") AndAlso Not txtTrapPswd.Text.Equals("") Then
                m_settings.TrapUser = Me.txtTrapUser.Text
                m_settings.TrapPassword = Me.txtTrapPswd.Text

                Dim errMsg As String = ""
                Dim status As Boolean = MultiServiceStarter.ServiceStarter.WinSnmpHelper.UpdateTrapService(m_settings.TrapUser, m_settings.TrapPassword, m_settings.GetAuthProtocol(m_settings.AuthenticationMode), "-1", errMsg, -1)

                ' The helper's message is logged at Info when the update succeeded and at eError
                ' when it failed. The dialog shows nothing to the user.
                ErrorLogger.addToLog(errMsg, String.Empty, If(status, LogLevel.Info, LogLevel.eError))
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub numMonitorInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMonitorInterval.ValueChanged
        ' Compares against the baseline, so a value changed and then changed back does not enable
        ' Apply. Once enabled, Apply stays enabled.
        If Not m_bIsLoading AndAlso Me.numMonitorInterval.Value <> Me.m_initValueSNMPMonitorInterval Then btnApply.Enabled = True
    End Sub

    Private Sub numSNMPTimeout_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numSNMPTimeout.ValueChanged
        If Not m_bIsLoading AndAlso Me.numSNMPTimeout.Value <> Me.m_initValueSNMPTimeout Then btnApply.Enabled = True
    End Sub

    Private Sub GetGSSLocationFormat()
        Try
            Dim gssLocationFormat As String = String.Empty
            Dim GsuLocationFormatEnumVal As GlobalConsts.eGSSLocationFormat = GlobalConsts.eGSSLocationFormat.gssDegreesMinutesSeconds
            ' The registry call's result is ignored. When the stored value is missing or fails
            ' GlobalMethods.IsNumeric, the degrees-minutes-seconds default stays.
            GlobalMethods.GetRegistryValues("GSSLocationFormat", gssLocationFormat)
            If GlobalMethods.IsNumeric(gssLocationFormat) Then
                GsuLocationFormatEnumVal = CType(Convert.ToInt32(CInt(gssLocationFormat)), GlobalConsts.eGSSLocationFormat)
            End If
            ' Only gssDecimalDegrees selects the decimal radio. Any other stored number selects
            ' degrees-minutes-seconds.
            If GsuLocationFormatEnumVal = GlobalConsts.eGSSLocationFormat.gssDecimalDegrees Then
                rdDecimalDegrees.Checked = True
            Else
                rdDegreesMinutesSeconds.Checked = True
            End If
            ' Both radios get baselines, since either one can report IsDirty after a switch.
            rdDecimalDegrees.UpdateInitialValue(rdDecimalDegrees.Checked)
            rdDegreesMinutesSeconds.UpdateInitialValue(rdDegreesMinutesSeconds.Checked)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Function SetGSSLocationFormat() As Boolean
        'Attention!!! An VB6toVB.NET converter transforms code placed on 
        'button Click event, from parent to current form
        '-----------------------------------------------------------------
        Try
            Dim gssLocationFormat As Integer = 0
            Dim newGssLocationFormatEnumVal As GlobalConsts.eGSSLocationFormat = GlobalConsts.eGSSLocationFormat.gssDegreesMinutesSeconds
            ' The integer value of the chosen enum is stored. Only after a successful registry
            ' write do the shared GlobalConsts value and the baselines change.
            If rdDecimalDegrees.IsDirty OrElse rdDegreesMinutesSeconds.IsDirty Then
                If rdDecimalDegrees.Checked Then
                    newGssLocationFormatEnumVal = GlobalConsts.eGSSLocationFormat.gssDecimalDegrees
                End If
                gssLocationFormat = newGssLocationFormatEnumVal
                If GlobalMethods.SetRegistryValues("GSSLocationFormat", gssLocationFormat.ToString) Then
                    GlobalConsts.GSSLocationFormat = newGssLocationFormatEnumVal
                    rdDecimalDegrees.UpdateInitialValue(rdDecimalDegrees.Checked)
                    rdDegreesMinutesSeconds.UpdateInitialValue(rdDegreesMinutesSeconds.Checked)
                Else
                    ' On failure the baselines stay old, so the radios remain dirty and the next
                    ' Apply tries the write again.
                    MessageBox.Show("Failed to update GSU Location Format")
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    Private Sub rdDecimalDegrees_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdDecimalDegrees.CheckedChanged
        ' Switching radios raises CheckedChanged on both. Either handler can enable Apply once its
        ' radio differs from the baseline.
        If Not m_bIsLoading AndAlso rdDecimalDegrees.IsDirty Then btnApply.Enabled = True
    End Sub

    Private Sub rdDegreesMinutesSeconds_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdDegreesMinutesSeconds.CheckedChanged
        If Not m_bIsLoading AndAlso rdDegreesMinutesSeconds.IsDirty Then btnApply.Enabled = True
    End Sub

    Private Sub Control_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblSNMPMonitor.MouseClick, lblSNMPTimeout.MouseClick, lblLogger.MouseClick
        ' One handler serves three labels and moves focus to whichever label was clicked.
        DirectCast(sender, Control).Focus()
    End Sub

    Private Sub txtTrapUser_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrapUser.TextChanged
        ' The typed text is compared with the stored user. Retyping the original value does not
        ' disable Apply again.
        If Not (m_bIsLoading OrElse txtTrapUser.Text.Equals(m_settings.TrapUser)) Then btnApply.Enabled = True
    End Sub

    Private Sub txtTrapPswd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrapPswd.TextChanged
        If Not (m_bIsLoading OrElse txtTrapPswd.Text.Equals(m_settings.TrapPassword)) Then btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Raised by SetCheckForUpdates with the newly applied update-check setting.
    ''' </summary>
    Public Event WebUpdatesChanged(ByVal p_create As Boolean)
  
End Class
