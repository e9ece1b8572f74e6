' Shows a dialog that asks for an alternative link password and accepts it when OK is pressed. An
' entry is accepted in one of two ways: it exactly matches the encrypted MAC address passed to the
' constructor, or, in wizard mode, it passes a format check for 32 lowercase hex characters. The
' parameterized constructor stores its inputs and adds the site name to the title. btnOK_Click
' calls checkAlternativeLinkPassword, which may call isAlternativeLinkPasswordValid and marks the
' text box through setControlError. After the form closes, the caller reads ChangedSuccessfully
' and AlternativeLinkPassword; Cancel leaves them False and empty.
Imports WmuxCommonCS
Imports BraveRo
Imports System.Text

Public Class frmAlternativeLinkPassword
    Private m_generalCommunityType As GlobalConsts.eCommunityType
    Private m_alternativeLinkPassword As String = ""
    Private m_successfull As Boolean = False
    Private m_encryptedMACAddress As String = ""
    Private m_isWizardMode As Boolean = False

    Private Const CHAR_ZERO As Char = "0"c
    Private Const CHAR_NINE As Char = "9"c
    Private Const CHAR_LCASE_A As Char = "a"c
    Private Const CHAR_LCASE_F As Char = "f"c
    ''' <summary>
    ''' The format check requires exactly this many characters, so 31 or 33 characters fail before
    ''' any character is examined.
    ''' </summary>
    Private Const ALTERNATIVE_LP_LENGTH As Integer = 32 'number of password characters

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        UIMethods.ApplyCultureToForm(Me)
    End Sub

    Public ReadOnly Property ChangedSuccessfully() As Boolean
        Get
            Return m_successfull
        End Get
    End Property

    Public ReadOnly Property AlternativeLinkPassword() As String
        Get
            Return m_alternativeLinkPassword
        End Get
    End Property

    ''' <summary>
    ''' Exceptions during setup are swallowed without logging, so the form keeps only the fields
    ''' assigned before the failure.
    ''' </summary>
    Public Sub New(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_siteName As String, ByVal p_encryptedMACAddress As String, ByVal p_isWizardMode As Boolean)
        Me.New()

        Try
            m_generalCommunityType = p_communityType
            m_successfull = False
            m_alternativeLinkPassword = ""
            m_encryptedMACAddress = p_encryptedMACAddress
            m_isWizardMode = p_isWizardMode

            setDataLabel()

            ' Nothing is tested first so Equals is never called on a null reference. Only a
            ' non-empty name is appended, so "Site1" turns the title into "<title> - Site1".
            Dim isSiteNameEmpty As Boolean = (Nothing Is p_siteName OrElse p_siteName.Equals(""))
            If Not isSiteNameEmpty Then
                Me.Text &= " - " & p_siteName
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub setDataLabel()
        Try
            Dim dataLabelString As String = GlobalResource.frmAlternativeLinkPasswordMsg_PasswordLabel
            lblData.Text = dataLabelString
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the rule to apply. With no encrypted MAC, or in wizard mode, only the format is
    ''' checked. Otherwise the text must equal m_encryptedMACAddress exactly, including case. Any
    ''' exception is logged and gives False.
    ''' </summary>
    Private Function checkAlternativeLinkPassword() As Boolean
        Try
            Dim retValue As Boolean = False
            Dim currentAlternativeLinkPassword As String = txtAlternativeLinkPassword.Text

            If Nothing IsNot currentAlternativeLinkPassword Then
                If (Nothing Is m_encryptedMACAddress OrElse m_encryptedMACAddress.Equals("")) OrElse m_isWizardMode Then
                    retValue = isAlternativeLinkPasswordValid(currentAlternativeLinkPassword)
                Else
                    If currentAlternativeLinkPassword.Equals(m_encryptedMACAddress) Then
                        retValue = True
                    End If
                End If
            End If

            ' A rejected entry is not kept in m_alternativeLinkPassword, and the box shows the
            ' wrong-password error. An accepted entry is stored, and the empty message clears any
            ' earlier error.
            If Not retValue Then
                m_alternativeLinkPassword = ""
                setControlError(txtAlternativeLinkPassword, GlobalConsts.WmuxWrongLinkPassword)
            Else
                m_alternativeLinkPassword = currentAlternativeLinkPassword
                setControlError(txtAlternativeLinkPassword, "")
            End If

            Return retValue
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for a 32-character string made of 0-9 and a-f. For example,
    ''' "0123456789abcdef0123456789abcdef" passes, while the same text ending in "F" fails at index
    ''' 31 and the loop exits early.
    ''' </summary>
    Private Function isAlternativeLinkPasswordValid(ByVal p_alternativeLinkPassword As String) As Boolean
        Dim sb As StringBuilder = Nothing

        Try
            Dim retValue As Boolean = True

            If Not (Nothing Is p_alternativeLinkPassword) AndAlso (p_alternativeLinkPassword.Length = ALTERNATIVE_LP_LENGTH) Then
                Dim currentCharacter As Char
                sb = New StringBuilder(p_alternativeLinkPassword)
                For currentId As Integer = 0 To (sb.Length - 1)
                    currentCharacter = sb(currentId)
                    ' Char comparison works on character codes, so these ranges admit just the ten
                    ' digits and the six lowercase letters a to f; uppercase hex is rejected.
                    If ((currentCharacter >= CHAR_ZERO AndAlso currentCharacter <= CHAR_NINE) Or _
                         (currentCharacter >= CHAR_LCASE_A AndAlso currentCharacter <= CHAR_LCASE_F)) Then
                        ' And True leaves the value unchanged, so only the Else branch can turn
                        ' the result False.
                        retValue = retValue And True
                    Else
                        retValue = False
                        Exit For
                    End If
                Next
            Else
                retValue = False
            End If

            Return retValue
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)

            Return False
        Finally
            ' The Finally block empties the builder on every exit path, including the Return
            ' inside Try.
            If Not (Nothing Is sb) Then
                sb.Remove(0, sb.Length)
                sb = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Clears the error before setting the new one, so a repeated message is shown again. An empty
    ''' message leaves no error at all. A null control or null message does nothing.
    ''' </summary>
    Private Sub setControlError(ByRef p_control As Control, ByVal p_message As String)
        Try
            If (Nothing IsNot p_control AndAlso Nothing IsNot p_message) Then
                If Nothing IsNot errProvider Then
                    errProvider.SetError(p_control, "")
                    errProvider.SetError(p_control, p_message)
                End If
            End If
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim retVal As Boolean = False

            ' When no encrypted MAC was supplied, OK does nothing: the form stays open and
            ' ChangedSuccessfully stays False.
            If Not (Nothing Is m_encryptedMACAddress OrElse m_encryptedMACAddress.Equals("")) Then
                retVal = checkAlternativeLinkPassword()
                If retVal Then
                    m_successfull = True
                    ' The success flag is set before Close so the caller reads True once the
                    ' dialog returns.
                    Me.Close()
                Else
                    m_successfull = False
                End If
            End If
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            m_successfull = False
            Me.Close()
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error as soon as the user edits the text, so a stale wrong-password message from
    ''' the last OK does not linger.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlternativeLinkPassword.TextChanged
        Try
            setControlError(CType(sender, Control), "")
        Catch ex As Exception
            Dim details As String = ex.StackTrace
            Dim description As String = ex.Message

            ErrorLogger.addToLog(details, description)
        End Try
    End Sub
End Class
