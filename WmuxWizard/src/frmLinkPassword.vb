Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.CAESCrypto
Imports WmuxCommonCS.ErrorLogger
Imports BraveRo.UIMethods
Imports WmuxDALIntefaces.Types
Imports WmuxBusinessLogic.Link

''' <summary>
''' Windows form which displayed in case you want to change the Link's password
''' </summary>
Public Class frmLinkPassword : Inherits Form
    Private m_BLCLAdapter As WmuxDALIntefaces.ICommunicationAdapter
    Private m_generalCommunityType As WmuxCommonCS.GlobalConsts.eCommunityType
    Private m_timeout As Integer
    Private m_successfull As Boolean = False
    Private m_siteName As String = ""
    ''' <summary>
    ''' Holds either EncryptString of the typed current password or the encrypted alternative
    ''' password. It is empty until checkCurrentLinkPassword succeeds.
    ''' </summary>
    Private m_encryptedCurrentLinkPassword As String = ""
    ''' <summary>
    ''' Plain text, kept only until setLinkPassword encrypts it.
    ''' </summary>
    Private m_newLinkPassword As String = ""
    Private m_passwordAttribute As String = ""
    ''' <summary>
    ''' When True after setLinkPassword, btnOK_Click keeps the dialog open.
    ''' </summary>
    Private m_errorsFound As Boolean = False

    Private m_encryptedMACAddress As String = ""

    '''Indicates whether this form is launching from the aligment wizard.
    '''It changes the sas appearance			
    Private m_externalMode As Boolean = False

    '''For MIB2 Implementation
    '''Changing the attribute according the mode of  using.
    '''Wizrad mode - password.
    '''Regular mode - site password
    Private m_isWizardMode As Boolean = False

    'Alternative login password
    Private m_alternativeLinkPassword As String = ""

    Private Const LINE_DELIMITER As String = "|"
    Private Const PERIOD_DELIMETER As String = "."
    Private Const QUERY_TIMEOUT As Integer = 900
    Private Const MAX_SITE_NAME_LENGTH As Integer = 15
    Private Const LEGAL_ALTERNATIVE_LP_LENGTH As Integer = 32

    'For MIB2 Implementation
    Private Const SITE_PASSWORD_ATTR As String = "winlink1000OduAdmSiteLinkPassword|0"
    Private Const LINK_PASSWORD_ATTR As String = "winlink1000OduAdmLinkPassword|0"

    'Default text of lblCurrentLP- changed in case of alternative login password
    Private ReadOnly DEFAULT_CURRENT_LP_LABEL_TEXT As String
    Private ReadOnly ALTERNATIVE_CURRENT_LP_LABEL_TEXT As String

    ''' <summary>
    ''' This constructor leaves m_BLCLAdapter unset. A write attempted without it ends in
    ''' setLinkPassword's catch block and returns WmuxGeneralFailure.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ApplyCultureToForm(Me)

        'ToolTips initialization
        ToolTip.SetToolTip(txtLPOld, frmLinkPasswordOldPswTooltip)

        ' These ReadOnly fields can only be set in a constructor, and they are set after
        ' ApplyCultureToForm.
        DEFAULT_CURRENT_LP_LABEL_TEXT = frmLinkPasswordTxt_lblCurrentLP
        ALTERNATIVE_CURRENT_LP_LABEL_TEXT = frmAlternativeLinkPasswordTitle & ":"

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Specifies if the Link Password was changed and if an error was encountered
    '''   during link password modification
    ''' </summary>
    ''' <remarks>
    '''   This property receives its value of True/False in setLinkPassword method 
    '''   (called from a button click event).
    '''   It is important as in case of success the calling form will disable gui 
    '''   elements, set single banding without possibility to change it, etc.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Public ReadOnly Property ChangedSuccessfully() As Boolean
        Get
            ' Set True only by a successful write in setLinkPassword.
            Return m_successfull
        End Get
    End Property

    Public Sub New(ByRef p_BLCLAdapter As WmuxDALIntefaces.ICommunicationAdapter, _
                       ByVal p_communityType As WmuxCommonCS.GlobalConsts.eCommunityType, _
                       ByVal p_siteName As String, _
                       ByVal p_isWizardMode As Boolean, _
                       ByVal p_EncMACAddress As String)
        ' Runs InitializeComponent and sets the label text constants, which InitForm reads below.
        Me.New()
        Try
            'Assign values from constructor parameters
            m_BLCLAdapter = p_BLCLAdapter
            m_siteName = p_siteName
            m_generalCommunityType = p_communityType
            m_encryptedMACAddress = p_EncMACAddress

            'MIB2 Implementation
            'Changing the attribute according the mode of  using.
            'Wizard mode - password.
            'Regular mode - site password
            m_isWizardMode = p_isWizardMode
            ' Wizard mode writes LINK_PASSWORD_ATTR; regular mode writes SITE_PASSWORD_ATTR.
            If p_isWizardMode Then
                m_passwordAttribute = LINK_PASSWORD_ATTR
            Else
                m_passwordAttribute = SITE_PASSWORD_ATTR
            End If


            'Init form - initialize some members and set visibility
            InitForm()
        Catch ex As Exception
            ' Exceptions are only logged, so the form is still created and can be shown half
            ' initialised.
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Initializes form and its default controls values
    ''' </summary>
    ''' -----------------------------------------------------------------------------

    Private Sub InitForm()
        Try
            'Reset variables
            m_successfull = False
            m_externalMode = False
            m_timeout = QUERY_TIMEOUT
            m_encryptedCurrentLinkPassword = ""
            m_newLinkPassword = ""
            m_alternativeLinkPassword = ""
            lblCurrentLP.Text = DEFAULT_CURRENT_LP_LABEL_TEXT

            'Call method to set visibility of elements
            setVisibility(True)

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Updates new login and password on the Link and writes new values to related 
    '''   text boxes
    ''' </summary>
    ''' <returns>
    '''   String: text information about link password modification failure/success
    ''' </returns>
    ''' <remarks>
    '''   Called from button click event. Depending on returned results, this method
    '''   enables or disables controls and calls some additional functions to finalize 
    '''   GUI changes according to new given conditions.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Private Function setLinkPassword() As String
        Try
            'Initialize variables
            Dim l_strMessageText As String = ""
            Dim l_strEncNewPswd As String = ""
            Dim l_strParameterToSet As String = ""

            ' Cleared first so ChangedSuccessfully reflects only this attempt, whichever branch
            ' returns.
            m_successfull = False


            'Problem without at least one password on IDU
            If String.IsNullOrEmpty(m_encryptedCurrentLinkPassword) Then
                l_strMessageText = WmuxGeneralFailure & Environment.NewLine
                m_successfull = False
                m_errorsFound = True
                Return l_strMessageText
            End If

            'Encrypt new password on field only if something is written inside
            l_strEncNewPswd = DoubleEncryption(m_newLinkPassword)

            ' If encryption gives Nothing or an empty string, nothing is written and an empty
            ' message is returned. m_errorsFound then keeps the value btnOK_Click gave it.
            If (Not l_strEncNewPswd Is Nothing AndAlso Not l_strEncNewPswd.Equals("")) Then
                ' The value sent is the attribute, "|", the encrypted current password, "." and
                ' the encrypted new password. For example, in wizard mode it reads
                ' "winlink1000OduAdmLinkPassword|0|<current>.<new>".
                l_strParameterToSet = m_encryptedCurrentLinkPassword & PERIOD_DELIMETER & l_strEncNewPswd

                'MIB2 Implementation
                l_strParameterToSet = m_passwordAttribute & LINE_DELIMITER & l_strParameterToSet

                'Write new login and password to the Site
                Dim l_isSuccesfull As Boolean = _
                    m_BLCLAdapter.SetVariableOnTarget(m_generalCommunityType, _
                                                      l_strParameterToSet)

                ' On failure m_errorsFound is set, and btnOK_Click leaves the dialog open so the
                ' user can retry.
                If l_isSuccesfull Then
                    'Link password modification succeed
                    l_strMessageText = WmuxLinkPasswordModificationSucceed
                    m_successfull = True
                    m_errorsFound = False
                Else
                    'Old password on the Site was different than in Winlink 1000 database
                    l_strMessageText = WmuxLinkPasswordModificationFailed & Environment.NewLine
                    m_successfull = False
                    m_errorsFound = True
                End If
            End If

            Return l_strMessageText
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            m_errorsFound = True
            m_successfull = False
            Return WmuxGeneralFailure
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Sets error provider message according input
    ''' </summary>
    ''' <param name="p_control">Control to set the error on</param>
    ''' <param name="p_message">Message to be displayed or a empty string if no error</param>
    ''' -----------------------------------------------------------------------------

    Private Sub setControlError(ByRef p_control As Control, ByVal p_message As String)
        Try
            ' A message of Nothing is ignored. An empty message clears the error icon, which is
            ' how TextChanged removes errors.
            If p_control IsNot Nothing AndAlso p_message IsNot Nothing Then
                If Not Me.errProvider Is Nothing Then
                    Me.errProvider.SetError(p_control, "")
                    Me.errProvider.SetError(p_control, p_message)
                End If
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Correctly sets visibility of form and display site name (only first 15 letters) 
    '''   in case of error or success
    ''' </summary>
    ''' <remarks>
    '''   Called from init form, both if it completed successfully or if there was a 
    '''   problem
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Private Sub setVisibility(ByVal p_onInit As Boolean)
        Try
            ' Nothing becomes "" so the title code below needs no null branch.
            If m_siteName Is Nothing Then
                m_siteName = ""
            End If

            ' Names longer than MAX_SITE_NAME_LENGTH are cut and marked. For example, a
            ' 20-character name becomes its first 15 characters plus "...", 18 in total.
            If Not m_siteName Is Nothing AndAlso m_siteName.Length > MAX_SITE_NAME_LENGTH Then
                m_siteName = m_siteName.Substring(0, MAX_SITE_NAME_LENGTH)
                m_siteName += "..."
            End If

            ' The site name is appended to the title only when p_onInit is True. Another call with
            ' True would append it again.
            If p_onInit Then
                If Not m_siteName Is Nothing AndAlso Not m_siteName.Equals("") Then
                    Me.Text = Me.Text & " - " & m_siteName
                End If
            End If

        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Check for link password legality
    ''' </summary>
    ''' <returns>
    '''   Boolean:  True if both new password and confirm fields match 
    '''             (according to length limitations/invalid chars set),
    '''             else false
    ''' </returns>
    ''' <remarks>
    '''   Called from button click event.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Private Function checkLinkPasswordValidity() As Boolean
        Try
            'Initialize variables
            Dim l_boolIsLegal As Boolean = False
            Dim l_strNewLP As String = ""
            Dim l_strNewLPConfirm As String = ""
            Dim l_strMessage As String = ""

            'Check for old LP existance and validity
            Dim isCurrentLPLegal As Boolean = checkCurrentLinkPassword()

            'Check for new LP and confirm
            If isCurrentLPLegal Then
                l_strNewLP = txtLPNew.Text
                l_strNewLPConfirm = txtLPConfirm.Text

                'In case of succeed for both new LP legallity check and confirm mathces - 
                'set new LP in memory
                If isLinkPasswordValid(l_strNewLP, l_strMessage) Then
                    ' A confirmation of Nothing is reported as an empty new password on the
                    ' confirm box.
                    If Not l_strNewLPConfirm Is Nothing Then
                        If l_strNewLPConfirm.Equals(l_strNewLP) Then
                            ' m_newLinkPassword is set only on full success. Every failing path
                            ' clears it.
                            m_newLinkPassword = l_strNewLP
                            l_boolIsLegal = True
                        Else
                            'Display error on confirm text box that repeated link password doesn't match new one(s)
                            m_newLinkPassword = ""
                            l_boolIsLegal = False
                            setControlError(txtLPConfirm, WmuxLinkPasswordsMismatch)
                        End If
                    Else
                        m_newLinkPassword = ""
                        l_boolIsLegal = False
                        setControlError(txtLPConfirm, WmuxNewLinkPasswordEmpty)
                    End If
                Else
                    m_newLinkPassword = ""
                    l_boolIsLegal = False

                    ' isLinkPasswordValid reports an empty input with the current-password
                    ' wording. Here it is swapped for the new-password wording because the error
                    ' goes on txtLPNew.
                    If l_strMessage.Equals(WmuxCurrentLinkPasswordEmpty) Then
                        l_strMessage = WmuxNewLinkPasswordEmpty
                    End If

                    setControlError(txtLPNew, l_strMessage)
                End If
            Else
                m_newLinkPassword = ""
                l_boolIsLegal = False
            End If

            Return l_boolIsLegal
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Check that user input old password is the one stored in the Win1k database
    ''' </summary>
    ''' <returns>
    '''   Boolean:  True if password matches, else false
    ''' </returns>
    ''' <remarks>
    '''   Called from button click event.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Private Function checkCurrentLinkPassword() As Boolean
        Try
            'Initialize variables
            Dim l_boolIsOK As Boolean = False
            Dim l_strCurrentLP As String = ""
            Dim l_strMessage As String = ""

            l_strCurrentLP = txtLPOld.Text

            ' In normal mode the typed current password is checked with the same rules as a new
            ' one and then encrypted with EncryptString. The new password goes through
            ' DoubleEncryption instead.
            If Not m_externalMode Then
                'Compare whether the user considers same current LP as one stored in the Win1k database
                If isLinkPasswordValid(l_strCurrentLP, l_strMessage) Then
                    m_encryptedCurrentLinkPassword = EncryptString(l_strCurrentLP)
                    l_boolIsOK = True
                Else
                    setControlError(txtLPOld, l_strMessage)
                    l_boolIsOK = False
                End If
            Else
                ' In external mode the length check applies to the already encrypted alternative
                ' password, not to the text in txtLPOld.
                If Not m_alternativeLinkPassword Is Nothing AndAlso _
                   Not m_alternativeLinkPassword.Equals("") AndAlso _
                   m_alternativeLinkPassword.Length = LEGAL_ALTERNATIVE_LP_LENGTH Then
                    ' Used as is; this value was encrypted by EncryptAlternativeString in
                    ' forgotLinkPassword.
                    m_encryptedCurrentLinkPassword = Me.m_alternativeLinkPassword
                    l_boolIsOK = True
                Else
                    setControlError(txtLPOld, WmuxWrongLinkPassword)
                    l_boolIsOK = False
                End If
            End If

            Return l_boolIsOK
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Checks if password is legal (definition of legality - it has at least 8 chars 
    '''   and at most 16 chars, is not null or an empty string, and does not include 
    '''   any of the illegal characters)
    ''' </summary>
    ''' <param name="p_password">Password to check its legality</param>
    ''' <returns>
    '''   Boolean:  True if legal, else is false.
    '''   If the password if not legal the Message return paramete will contain
    '''   a descrption message of the illegality.
    ''' </returns>
    ''' <remarks>
    '''   Called from button click event.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------

    Private Function isLinkPasswordValid(ByVal p_password As String, _
                                         ByRef p_message As String) As Boolean
        Try
            Dim l_blnIsValid As Boolean = False
            'Initialize variables
            p_message = ""

            If Not p_password Is Nothing Then
                If Not p_password.Equals("") Then
                    ' Accepted length is 8 to 16 characters inclusive. For example, 8 passes and
                    ' 17 gives WmuxLinkPasswordTooLong. Checks run in order (empty, short, long,
                    ' characters) and the first failure decides the message, so "ab.c" reports too
                    ' short.
                    If Not p_password.Length < Convert.ToInt32("8") Then
                        If Not p_password.Length > Convert.ToInt32("16") Then
                            ' Rejected characters are ".", ";", space, "*", "@", "?", "|" and "#".
                            ' Or evaluates every test, so all IndexOf calls run.
                            If (p_password.IndexOf(".") <> -1) _
                                Or (p_password.IndexOf(";") <> -1) _
                                Or (p_password.IndexOf(" ") <> -1) _
                                Or (p_password.IndexOf(" ") <> -1) _
                                Or (p_password.IndexOf("*") <> -1) _
                                Or (p_password.IndexOf("@") <> -1) _
                                Or (p_password.IndexOf("?") <> -1) _
                                Or (p_password.IndexOf("|") <> -1) _
                                Or (p_password.IndexOf("#") <> -1) Then
                                'Password includes illegal character
                                p_message = WmuxLinkPasswordHasInvalidChars
                                l_blnIsValid = False
                            Else
                                p_message = ""
                                l_blnIsValid = True
                            End If
                        Else
                            'Password length is more than 16 characters
                            p_message = WmuxLinkPasswordTooLong
                            l_blnIsValid = False
                        End If
                    Else
                        'Password length is less than 8 characters
                        p_message = WmuxLinkPasswordTooShort
                        l_blnIsValid = False
                    End If
                Else
                    p_message = WmuxCurrentLinkPasswordEmpty
                    l_blnIsValid = False
                End If
            Else
                p_message = WmuxCurrentLinkPasswordEmpty
                l_blnIsValid = False
            End If

            Return l_blnIsValid
        Catch ex As Exception
            ' p_message was already set to "" at the start, so on an exception the caller gets no
            ' error text.
            Return False
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Reflects all attributes stored on WM2400 to SQL database
    ''' </summary>
    ''' -----------------------------------------------------------------------------

    Private Sub checkBeforeReSynch()
        Try
            ' Resynchronisation is offered only while the link is available, and only after the
            ' user confirms.
            If LinkManager.LinkAvailable Then
                If MessageBox.Show(WmuxAskBeforeReSynch, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' The form is disabled with a wait cursor while Resynchronize runs, so no
                    ' other button can be pressed during it.
                    Me.Enabled = False
                    Me.Cursor = Cursors.WaitCursor

                    LocalSiteReflector.Resynchronize()

                    Me.Cursor = Cursors.Default
                    Me.Enabled = True
                End If
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Calls alternative link password form in case user forgets LP 
    ''' </summary>
    ''' -----------------------------------------------------------------------------

    Private Function forgotLinkPassword() As Boolean
        Try
            Dim l_objAlternativeLP As frmAlternativeLinkPassword
            Dim l_bolIsAlternativeLPSuccessfull As Boolean = False
            Dim l_strAlternativeLinkPassword As String = ""
            Dim l_strEncAlternativeLP As String = ""

            'Reset variables
            m_externalMode = False

            'Create a new instance of Alternative LinkPassword
            l_objAlternativeLP = New frmAlternativeLinkPassword(Me.m_generalCommunityType, Me.m_siteName, Me.m_encryptedMACAddress, Me.m_isWizardMode)
            l_objAlternativeLP.ShowDialog()
            l_bolIsAlternativeLPSuccessfull = l_objAlternativeLP.ChangedSuccessfully

            If l_bolIsAlternativeLPSuccessfull Then
                l_strAlternativeLinkPassword = l_objAlternativeLP.AlternativeLinkPassword
                If (Not l_strAlternativeLinkPassword Is Nothing AndAlso _
                    Not l_strAlternativeLinkPassword.Equals("")) Then
                    ' Raised to LEGAL_ALTERNATIVE_LP_LENGTH to match the length
                    ' isSpecificExternalMode expects in this box; the designer sets 16.
                    txtLPOld.MaxLength = 32
                    txtLPOld.Text = l_strAlternativeLinkPassword
                    l_strEncAlternativeLP = WmuxCommonCS.CAESCrypto.EncryptAlternativeString(l_strAlternativeLinkPassword)
                    'Encrypted alternative password
                    If (Not l_strEncAlternativeLP Is Nothing AndAlso Not l_strEncAlternativeLP.Equals("")) Then
                        m_alternativeLinkPassword = l_strEncAlternativeLP
                        ' The disabled state is one of the signals isSpecificExternalMode reads
                        ' later.
                        txtLPOld.Enabled = False
                        m_externalMode = True
                        lblCurrentLP.Text = ALTERNATIVE_CURRENT_LP_LABEL_TEXT
                    End If
                End If
            End If

            l_objAlternativeLP.Dispose()

            ' Keeps external mode when the dialog gave nothing new but an earlier alternative
            ' password is still shown in the disabled box.
            If Not m_externalMode Then
                If isSpecificExternalMode() Then
                    m_externalMode = True
                End If
            End If
            ' Returns the dialog's result even when encryption of the alternative password gave an
            ' empty string and external mode was not entered.
            Return l_bolIsAlternativeLPSuccessfull
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''   Check whether external mode is valid by alternative LP 
    ''' </summary>
    ''' -----------------------------------------------------------------------------

    Private Function isSpecificExternalMode() As Boolean
        Try
            Dim l_bolIsExternalMode As Boolean = False
            Dim l_strAlternativeLinkPassword As String = ""
            Dim l_bolIsTextEnabled As Boolean = False

            l_strAlternativeLinkPassword = txtLPOld.Text
            l_bolIsTextEnabled = txtLPOld.Enabled
            ' External mode requires the old-password box to be disabled and to hold exactly
            ' LEGAL_ALTERNATIVE_LP_LENGTH characters. Typed input cannot meet this because the box
            ' stays enabled while the user can type.
            If Not l_strAlternativeLinkPassword Is Nothing AndAlso _
                Not l_strAlternativeLinkPassword.Equals("") AndAlso _
                l_strAlternativeLinkPassword.Length = LEGAL_ALTERNATIVE_LP_LENGTH AndAlso _
                Not l_bolIsTextEnabled Then
                'External mode is on
                l_bolIsExternalMode = True
            End If
            Return l_bolIsExternalMode
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    'Events

    Private Sub btnForgottenPassword_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnForgottenPassword.Click
        Try
            forgotLinkPassword()
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            'Initialize variables
            Dim l_isOK As Boolean = False
            Dim l_resultMsg As String = ""
            ' Reset so that only the outcome of this click decides whether the form closes.
            m_errorsFound = False

            'Check new password validity
            l_isOK = checkLinkPasswordValidity()
            If l_isOK Then
                'Ask user for confirmation
                If MessageBox.Show(WmuxAskBeforeLinkPasswordChange, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    'Change the password
                    l_resultMsg = setLinkPassword()

                    'Present message of success/failure to user
                    If (Not l_resultMsg Is Nothing AndAlso Not l_resultMsg.Equals("")) Then
                        MessageBox.Show(l_resultMsg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                    'Close when operation completed with no errors
                    If Not m_errorsFound Then
                        ' Resynchronisation is offered only outside wizard mode. The form closes
                        ' whatever the user answers.
                        If Not Me.m_isWizardMode Then
                            checkBeforeReSynch()
                        End If

                        Close()

                    End If
                End If
            End If
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Try
            'Indicates success/fail of link password modification
            m_successfull = False

            'Close form
            Close()
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub chkMaskChars_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMaskChars.CheckedChanged
        Try
            ' Unchecking "Hide characters" passes True, which shows the text in all three boxes.
            txtLPOld.textAppearanceMode(Not (chkMaskChars.Checked))
            txtLPNew.textAppearanceMode(Not (chkMaskChars.Checked))
            txtLPConfirm.textAppearanceMode(Not (chkMaskChars.Checked))
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLPOld.TextChanged, txtLPNew.TextChanged, txtLPConfirm.TextChanged
        Try
            ' Any edit in one of the three password boxes clears the error shown on that box.
            setControlError(sender, "")
        Catch ex As Exception
            addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

End Class
