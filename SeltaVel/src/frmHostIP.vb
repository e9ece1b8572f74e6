' Edits one row of a trap destination list shared with the caller: the row's address and port and,
' when SNMPv3 is supported, its security model, user and password. The constructor copies the row
' into private fields, and Load copies those fields into the controls. OK validates the form,
' sends only the values that differ from the loaded ones as one SNMP set, and on success writes
' them back into the shared list and raises UpdateData. ClearHostsParams is shared and resets a
' row on the device and in the list without showing the dialog. Option Compare Text makes every =
' and <> string comparison in this file ignore case.
Option Compare Text

Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports System.ComponentModel
Imports WmuxCommonCS
Imports BraveRo

Partial Public Class frmHostIP

    ''' <summary>
    ''' Each attribute name goes into a "name|row|value" string whose row is the zero-based list
    ''' index plus one. For example, index 2 with port 161 gives "winlink1000OduAdmHostsPort|3|161".
    ''' </summary>
    Private Const ATTR_ADM_HOSTS_IP As String = "winlink1000OduAdmHostsIp"
    Private Const ATTR_ADM_HOST_PORT As String = "winlink1000OduAdmHostsPort"
    Private Const ATTR_TRAP_HOST_MODEL As String = "winlink1000OduAdmHostsSecurityModel"
    Private Const ATTR_TRAP_HOST_USER As String = "winlink1000OduAdmHostsUserName"
    Private Const ATTR_TRAP_HOST_PASSWORD As String = "winlink1000OduAdmHostsPassword"


    ''' <summary>
    ''' These hold the values loaded from the row. They are the baseline that SetHostIPParams and
    ''' the duplicate check in ValidateForm compare the text boxes against.
    ''' </summary>
    Private _trapDestination As String = ""
    Private _port As String = ""
    Private _model As SnmpTrapMode = SnmpTrapMode.v1
    Private _user As String = String.Empty
    Private _password As String = String.Empty

    ''' <summary>
    ''' This is the caller's own list reference, so the writes made after a successful set are
    ''' visible to the caller.
    ''' </summary>
    Private _globalHostsList As List(Of TrapHosts)
    ''' <summary>
    ''' The index is zero-based. The device row number sent in each variable string is this value
    ''' plus one.
    ''' </summary>
    Private _index As Integer
    Private _community As eCommunityType
    Private _snmpV3Supported As Boolean


    ''' <summary>
    ''' Stops the change handlers from running while Load fills the controls.
    ''' </summary>
    Dim Loaded As Boolean = False

    ''' <summary>
    ''' Raised only from btnOK_Click, after SetHostIPParams reports success.
    ''' </summary>
    Public Event UpdateData()

    Public ReadOnly Property TrapDestination() As String
        Get
            Return _trapDestination
        End Get
    End Property

    Public ReadOnly Property Port() As String
        Get
            Return _port
        End Get
    End Property

    ''' <summary>
    ''' Me.New runs InitializeComponent first, so btnOK already exists when its text and state are
    ''' changed below. A bad index throws on the first list access; the exception is logged and the
    ''' fields keep their defaults.
    ''' </summary>
    Public Sub New(globalHostsList As List(Of TrapHosts), index As Integer, community As eCommunityType, snmpV3Supported As Boolean)
        Me.New()
        Try
            _community = community
            _globalHostsList = globalHostsList
            _snmpV3Supported = snmpV3Supported
            _index = index
            _trapDestination = _globalHostsList(index).IP
            _port = _globalHostsList(index).Port

            ' A row with an empty address is treated as new: the button is relabelled and stays
            ' disabled until myTextChanged sees both boxes filled.
            If (_globalHostsList(index).IP = "") Then
                btnOK.Text = frmHostIPMsg_New + "..."
                btnOK.Enabled = False
            End If
            ' Without SNMPv3 support, the model stays v1 and the user and password stay empty.
            If _snmpV3Supported Then
                _model = _globalHostsList(index).Model
                _user = _globalHostsList(index).User
                _password = _globalHostsList(index).Password
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        UIMethods.ApplyCultureToForm(Me)
    End Sub

#Region "Methods"

    Private Sub frmHostIP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            txtPort.Text = _port
            txtTrapDest.Text = _trapDestination

            If Not _snmpV3Supported Then
                ' Without SNMPv3, the form shrinks to the address and port area.
                Me.Size = New Size(328, 144)
                pnlSnmpV3.Visible = False
            Else
                txtUser.Text = _user
                txtPswd.Text = _password
                ' A model other than v1 or v3 selects nothing, so SelectedIndex stays -1.
                Select Case _model
                    Case SnmpTrapMode.v1
                        cbxModel.SelectedIndex = 0
                    Case SnmpTrapMode.v3
                        cbxModel.SelectedIndex = 1
                End Select
            End If
            ' Runs even when the panel is hidden. SelectedIndex is then -1, which leaves both
            ' fields disabled.
            EnableTrapSecurityParams(cbxModel.SelectedIndex)
            ' From here on, the TextChanged and SelectedIndexChanged handlers act. Before this
            ' line, their events are ignored.
            Loaded = True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strError As String = String.Empty
        Dim ctrl As System.Windows.Forms.Control = Nothing

        ' Moving focus onto the button takes it off the input field, so that field's leave
        ' handling runs before its value is read.
        DirectCast(sender, Button).Focus()
        ' ValidateForm reports its failure through strError and ctrl. SetHostIPParams runs only
        ' when every check passes.
        If ValidateForm(strError, ctrl) Then
            If SetHostIPParams() Then
                ' Refreshes the loaded values after a successful write, so a later OK sends only
                ' the newer differences.
                _port = txtPort.Text
                _trapDestination = txtTrapDest.Text
                RaiseEvent UpdateData()
            Else
                MessageBox.Show(genMsg_SET_FAILED, genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            If ctrl IsNot Nothing Then
                Me.epHostIP.SetError(ctrl, strError)
                ctrl.Focus()
            End If
            ' btnOK has DialogResult.OK, so resetting it here keeps the dialog open after a failed
            ' validation.
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    ''' <summary>
    ''' Each edit of the address or port clears the error markers on all four inputs. OK is enabled
    ''' only while both the address and the port are non-empty.
    ''' </summary>
    Private Sub myTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrapDest.TextChanged, txtPort.TextChanged
        Try
            If Loaded Then
                Me.epHostIP.SetError(Me.txtTrapDest, "")
                Me.epHostIP.SetError(Me.txtPort, "")
                Me.epHostIP.SetError(Me.txtUser, "")
                Me.epHostIP.SetError(Me.txtPswd, "")
                Me.btnOK.Enabled = txtPort.Text <> "" And txtTrapDest.Text <> ""
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and stop at the first failure. Each failure sets Ctrl to the
    ''' field to mark, and most also set sStr to the message. An empty address sets no message, so
    ''' sStr keeps whatever the caller passed.
    ''' </summary>
    Private Function ValidateForm(ByRef sStr As String, ByRef Ctrl As Control) As Boolean
        Try

            If txtTrapDest.Text = "" Then
                Ctrl = txtTrapDest
                Return False
            End If

            If txtPort.Text = "" Then
                sStr = frmHostIPMsg_IvalidPort
                Ctrl = txtPort
                Return False
            End If

            ' ValidateOnlyIp writes its own message into sStr when it rejects the address.
            If (Not CValidateIPs.ValidateOnlyIp(txtTrapDest.Text, sStr, False)) Then
                Ctrl = txtTrapDest
                Return False
            End If

            ' &HFFFF is 65535, so the valid port range is 1 to 65535.
            If txtPort.Value > &HFFFF Or txtPort.Value < 1 Then
                sStr = frmHostIPMsg_IvalidPort
                Ctrl = txtPort
                Return False
            End If

            ' The duplicate check runs only when the address or port differs from the ones loaded. .Equals
            ' compares ordinally, while the = inside IsUnique follows Option Compare Text and
            ' ignores case.
            If (Not txtTrapDest.Text.Equals(_trapDestination) OrElse Not txtPort.Text.Equals(_port)) AndAlso Not IsUnique(txtTrapDest.Text, txtPort.Text) Then
                Ctrl = txtTrapDest
                MessageBox.Show(frmCnfgMilRTMsg_TrapDestExists, genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            ' The user and password are required only when SNMPv3 is supported and the second
            ' model entry is selected.
            If _snmpV3Supported AndAlso cbxModel.SelectedIndex = 1 Then

                If txtUser.Text = "" Then
                    sStr = "Value can not be empty."
                    Ctrl = txtUser
                    Return False
                End If
                If txtPswd.Text = "" Then
                    sStr = frmLoginMsg_EnterPassword
                    Ctrl = txtPswd
                    Return False
                End If

                ' Equals compares ordinally here, so only the exact lowercase text "admin"
                ' triggers the prompt despite Option Compare Text.
                If Me.txtUser.Text.Equals("admin") Then
                    ' Cancel returns False with no control set, so no error marker is shown and
                    ' the dialog stays open.
                    If (MessageBox.Show(String.Format(snmpv3PasswordsConflict, "netman"), genTrapDestination, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel) Then
                        Return False
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Scans every row, including the row being edited. It returns False on the first row whose
    ''' address and port both match.
    ''' </summary>
    Private Function IsUnique(ip As String, port As String) As Boolean
        Try
            For i As Integer = 0 To _globalHostsList.Count - 1
                If _globalHostsList(i).IP = ip AndAlso _globalHostsList(i).Port = port Then
                    Return False
                End If
            Next
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        ' If the scan throws, the pair is treated as unique.
        Return True
    End Function

    ''' <summary>
    ''' Builds the variable list from the differences between the controls and the loaded values.
    ''' All variables go to the device in a single SetData call.
    ''' </summary>
    Private Function SetHostIPParams() As Boolean
        Try

            Dim const_SNMPv3_parametersUpdated As Boolean

            Dim variablesList As New List(Of String)

            If Not txtTrapDest.Text.Equals(_trapDestination) Then
                variablesList.Add(ATTR_ADM_HOSTS_IP + "|" + (_index + 1).ToString + "|0.0.0.0")
            End If
            If Not txtPort.Text.Equals(_port) Then
                variablesList.Add(ATTR_ADM_HOST_PORT + "|" + (_index + 1).ToString + "|" + txtPort.Text)
            End If

            If Not txtTrapDest.Text.Equals(_trapDestination) Then
                variablesList.Add(ATTR_ADM_HOSTS_IP + "|" + (_index + 1).ToString + "|" + txtTrapDest.Text)
            End If


            If _snmpV3Supported Then
                Dim selectedModel As SnmpTrapMode = GetSelectedMode()
                ' The model is sent as the enum's integer value, and only when it differs from the
                ' loaded model.
                If selectedModel <> _model Then
                    variablesList.Add(ATTR_TRAP_HOST_MODEL + "|" + (_index + 1).ToString + "|" + CType(selectedModel, Integer).ToString())
                End If

                If selectedModel = SnmpTrapMode.v3 Then
                    ' A changed user name always sends the current password with it. The flag then
                    ' stops the password from being added a second time below.
                    If Not txtUser.Text.Equals(_user) Then
                        variablesList.Add(ATTR_TRAP_HOST_USER + "|" + (_index + 1).ToString + "|" + Me.txtUser.Text)
                        variablesList.Add(ATTR_TRAP_HOST_PASSWORD + "|" + (_index + 1).ToString + "|" + Me.txtPswd.Text)
                        const_SNMPv3_parametersUpdated = True
                    End If

                    ' A password change on its own, with the user unchanged, sends only the
                    ' password.
                    If Not txtPswd.Text.Equals(_password) AndAlso Not const_SNMPv3_parametersUpdated Then
                        variablesList.Add(ATTR_TRAP_HOST_PASSWORD + "|" + (_index + 1).ToString + "|" + Me.txtPswd.Text)
                    End If
                End If
            End If


            ' If nothing differs from the loaded values, nothing is sent to the device and the
            ' call still counts as success.
            If variablesList.Count > 0 Then
                ' The request carries the variable list and the community type given to the
                ' constructor.
                Dim querySNMP As New SSNMPCommunication()
                querySNMP.BLType = -1
                querySNMP.Variables = variablesList
                querySNMP.CommunityType = _community

                Dim resultQuery As ErrorStatusSNMP = WmuxBusinessLogic.Link.BLCLAdapter.SetData(querySNMP)

                ' The shared hosts list is updated only after the device reports NoError.
                If resultQuery = ErrorStatusSNMP.NoError Then
                    ' Every field is written back, changed or not, so the shared row matches the
                    ' controls.
                    _globalHostsList(_index).IP = txtTrapDest.Text
                    _globalHostsList(_index).Port = txtPort.Text
                    If _snmpV3Supported Then
                        _globalHostsList(_index).Model = GetSelectedMode()
                        _globalHostsList(_index).User = Me.txtUser.Text
                        _globalHostsList(_index).Password = Me.txtPswd.Text
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    Public Shared Sub ClearHostsParams(globalHostsList As List(Of TrapHosts), snmpV3Supported As Boolean, index As Integer, community As eCommunityType)
        Try

            Dim variablesList As New List(Of String)

            variablesList.Add(ATTR_ADM_HOSTS_IP + "|" + (index + 1).ToString + "|0.0.0.0")
            variablesList.Add(ATTR_ADM_HOST_PORT + "|" + (index + 1).ToString + "|" + "162")
            ' The user and model variables are sent only when the row currently holds v3. The
            ' model is sent as the literal "1".
            If snmpV3Supported AndAlso globalHostsList(index).Model = SnmpTrapMode.v3 Then
                variablesList.Add(ATTR_TRAP_HOST_USER + "|" + (index + 1).ToString + "|" + "")
                variablesList.Add(ATTR_TRAP_HOST_MODEL + "|" + (index + 1).ToString + "|" + "1")
            End If

            Dim querySNMP As New SSNMPCommunication()
            querySNMP.BLType = -1
            querySNMP.Variables = variablesList
            querySNMP.CommunityType = community

            Dim resultQuery As ErrorStatusSNMP = WmuxBusinessLogic.Link.BLCLAdapter.SetData(querySNMP)

            If resultQuery = ErrorStatusSNMP.NoError Then
                ' Locally, every field is reset when SNMPv3 is supported, whatever model the row
                ' had.
                globalHostsList(index).IP = "0.0.0.0"
                globalHostsList(index).Port = "162"
                If snmpV3Supported Then
                    globalHostsList(index).Model = SnmpTrapMode.v1
                    globalHostsList(index).User = ""
                    globalHostsList(index).Password = ""
                End If
            Else
                MessageBox.Show(genMsg_SET_FAILED, genTrapDestination, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any index other than 0 or 1, such as -1 with nothing selected, maps to v1.
    ''' </summary>
    Private Function GetSelectedMode() As SnmpTrapMode
        If cbxModel.SelectedIndex = 0 Then
            Return SnmpTrapMode.v1
        ElseIf cbxModel.SelectedIndex = 1 Then
            Return SnmpTrapMode.v3
        End If
        Return SnmpTrapMode.v1
    End Function

    ''' <summary>
    ''' The guard stops the SelectedIndex assignment in Load from running this handler. Load calls
    ''' EnableTrapSecurityParams itself once the controls are filled.
    ''' </summary>
    Private Sub cbxModel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxModel.SelectedIndexChanged
        If Loaded Then
            EnableTrapSecurityParams(cbxModel.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Called from Load with the initial selection, and from the model selection change once Loaded
    ''' is set.
    ''' </summary>
    Private Sub EnableTrapSecurityParams(index As Integer)
        ' Only index 1 (SNMPv3) enables the user and password fields.
        Dim bIsV3 As Boolean = index = 1

        txtUser.Enabled = bIsV3
        txtPswd.Enabled = bIsV3
    End Sub

#End Region

End Class
