' Lets a user change their password by checking the old one against the copy stored under the
' current user's registry hive, then validating and saving the new one. The user type chosen at
' construction decides which registry value is used and whether it is encrypted. On OK, the stored
' password is read, compared, the new entry is validated, and the value is written back. Each
' failed check shows an error and keeps the dialog open. Typing in any box clears the error
' markers.
Option Compare Text

Imports WmuxCommonCS
Imports BraveRo
Imports BraveRo.UIMethods
Imports Microsoft.Win32

Friend Class frmPassword
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Decides which registry value is read and written: installer level uses the encrypted
    ''' "InstPsw" value, and every other type uses the plain "password" value.
    ''' </summary>
    Private m_userType As WmuxCommonCS.GlobalConsts.eUserType
    ''' <summary>
    ''' Mask character shown in place of each typed character in all three password boxes.
    ''' </summary>
    Private ReadOnly ES_PASSWORD As Char = Convert.ToChar(9679)

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="userType">User type</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal userType As WmuxCommonCS.GlobalConsts.eUserType)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Apply cultured text to all controls
        ApplyCultureToForm(Me)

        'user type
        m_userType = userType

        txtConfirmNewPassword.PasswordChar = ES_PASSWORD
        txtNewPassword.PasswordChar = ES_PASSWORD
        txtOldPassword.PasswordChar = ES_PASSWORD
        txtOldPassword.Focus()

    End Sub


    ''' <summary>
    ''' Handles cancel clicked event. 
    ''' </summary>
    ''' <param name="eventSender">Sender object</param>
    ''' <param name="eventArgs">Event arguments</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub


    ''' <summary>
    ''' Handles ok clicked.
    ''' </summary>
    ''' <param name="eventSender">Sender object</param>
    ''' <param name="eventArgs">Event arguments</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOk.Click

        Try

            Dim regkey As RegistryKey
            Dim oldPswStr As String

            ' The installer value is stored encrypted, so it is decrypted before comparing. The
            ' other value falls back to a built-in default when it is absent.
            If m_userType = GlobalConsts.eUserType.InstallerLevel Then
                regkey = OpenProductKey(False)
                oldPswStr = regkey.GetValue("InstPsw", "")
                regkey.Close()
                If oldPswStr IsNot Nothing Then
                    oldPswStr = CAESCryptoNEW.DecryptString(oldPswStr, "PLACEHOLDER_ENCRYPTION_KEY")
                End If
            Else
                regkey = OpenProductKey(False)
                oldPswStr = regkey.GetValue("password", "admin")
                regkey.Close()
            End If

            'does the old password match?
            If txtOldPassword.Text.Equals(oldPswStr) = False Then
                'old password incorrect.
                MessageBox.Show(GlobalConsts.WmuxPaswordOld, GlobalConsts.SeltaVelName, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Clearing must come before SetError. Clearing changes Text, which fires
                ' TextBoxChanged, and that would wipe an error set any earlier.
                ClearControls()
                epLogin.SetError(txtOldPassword, GlobalResource.frmPasswordMsg_OldPassword)
                ' Resetting DialogResult to None keeps a modal dialog from closing after a failed
                ' check.
                DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            ' This runs before the emptiness check. So a blank new entry with a blank confirmation
            ' passes here and is caught below.
            If txtNewPassword.Text.Equals(txtConfirmNewPassword.Text) = False Then
                'new passwords don't match.
                MessageBox.Show(GlobalConsts.WmuxPasswordNotMatch, GlobalConsts.SeltaVelName, _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearControls()
                DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            'password
            If txtNewPassword.Text = "" Then
                'password not typed
                epLogin.SetError(txtNewPassword, GlobalResource.frmLoginMsg_EnterPassword)
                txtNewPassword.Focus()
                DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub

            ElseIf txtNewPassword.Text.Length < 5 Then
                'password too short
                epLogin.SetError(txtNewPassword, GlobalResource.frmLoginMsg_PasswordMinSize)
                txtNewPassword.Focus()
                DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub

            ElseIf txtNewPassword.Text.IndexOf("#") <> -1 Or txtNewPassword.Text.IndexOf("@") <> -1 _
                              Or txtNewPassword.Text.IndexOf("|") <> -1 Or txtNewPassword.Text.IndexOf("*") <> -1 _
                              Or txtNewPassword.Text.IndexOf("?") <> -1 Then
                'illegal characters
                epLogin.SetError(txtNewPassword, GlobalResource.frmLoginMsg_InvalidChars)
                txtNewPassword.Focus()
                DialogResult = System.Windows.Forms.DialogResult.None
                Exit Sub
            End If

            'write password into the registry..
            If m_userType = GlobalConsts.eUserType.InstallerLevel Then
                ' The key is reopened writable and disposed by Using. The installer value is
                ' encrypted with the same key string used for decryption above.
                Using prodKey As RegistryKey = OpenProductKey(True)
                    prodKey.SetValue("InstPsw", CAESCryptoNEW.EncryptString(txtNewPassword.Text, "PLACEHOLDER_ENCRYPTION_KEY"))
                End Using
            Else
                Using prodKey As RegistryKey = OpenProductKey(True)
                    prodKey.SetValue("password", txtNewPassword.Text)
                End Using
            End If

            Close()

        Catch ex As System.Exception
            ' A missing registry key makes OpenSubKey return Nothing, so the following call throws
            ' and ends up here. The error is logged without a message box, and the dialog stays
            ' open.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            DialogResult = System.Windows.Forms.DialogResult.None
        End Try

    End Sub


    ''' <summary>
    ''' Opens the product registry key, closing the parent keys.
    ''' </summary>
    Private Function OpenProductKey(ByVal writable As Boolean) As RegistryKey
        ' Walks SOFTWARE, then the company key, then the product name with spaces removed, passing
        ' the writable flag at each level. The parent keys are disposed on return, while the
        ' returned child key is left for the caller to close.
        Using swKey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE", writable)
            Using compKey As RegistryKey = swKey.OpenSubKey(GlobalConsts.WmuxCompany, writable)
                Return compKey.OpenSubKey(GlobalConsts.SeltaVelName.Replace(" ", ""), writable)
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Clear controls.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub ClearControls()

        Try

            ' Setting each Text fires TextBoxChanged, which also clears all error markers.
            txtOldPassword.Text = ""
            txtNewPassword.Text = ""
            txtConfirmNewPassword.Text = ""
            txtOldPassword.Focus()

        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles textbox changed event.
    ''' </summary>
    ''' <param name="sender">Sender object</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub TextBoxChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtConfirmNewPassword.TextChanged, txtNewPassword.TextChanged, txtOldPassword.TextChanged
        Try
            ' Any edit to any of the three boxes removes every error marker, not only the one on
            ' the edited box.
            epLogin.SetError(txtNewPassword, "")
            epLogin.SetError(txtOldPassword, "")
            epLogin.SetError(txtConfirmNewPassword, "")
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Form activated event.
    ''' </summary>
    ''' <param name="sender">Sender object</param>
    ''' <param name="e">Event arguments</param>
    ''' <remarks></remarks>
    Private Sub frmPassword_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            'set focus to old password
            txtOldPassword.Focus()
        Catch ex As System.Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

End Class
