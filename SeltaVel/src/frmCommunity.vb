' Shows a dialog that changes the read-only, read-write and trap communities of a link unit,
' either the local one or a remote one. The constructor records the login mode and the site name,
' and InitForm loads the current read-write community. On OK, makeGeneralValidityCheck runs one
' check per ticked box; each check first re-verifies the current read-write community through
' checkCurrentRWCommunity and then compares the new value with its confirmation. If every check
' passes and the user confirms, setCommunities sends one attribute line per ticked community to
' the target through BLCLAdapter. When the target is local, it also stores the new values in the
' adapter, the runtime settings and the registry. The form closes on success, on Cancel, or when
' the business-logic state machine reports that the connection dropped.
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.Link
Imports WmuxBusinessLogic.CBLStateMachine
Imports BraveRo.UIMethods

Public Class frmCommunity
    Inherits System.Windows.Forms.Form

    ' consts for adding attrName|Index before the community requested
    Private Const READ_COMMUNITY_ATTR As String = "winlink1000OduReadCommunity|0"
    Private Const READ_WRITE_COMMUNITY_ATTR As String = "winlink1000OduReadWriteCommunity|0"
    Private Const TRAP_COMMUNITY_ATTR As String = "winlink1000OduTrapCommunity|0"
    Private Const LINE_DELIMITER As String = "|"

    ''' <summary>
    ''' Passed to every SetVariableOnTarget call. InitForm uses it to decide whether the target is
    ''' remote.
    ''' </summary>
    Private m_generalCommunityType As eCommunityType

    ' Various communities
    Private m_readCommunity As String
    Private m_readWriteCommunity As String
    Private m_trapCommunity As String
    ''' <summary>
    ''' Credential prefix for every attribute line. While it is Nothing or empty, setCommunities
    ''' sends nothing and reports a general failure. It is filled by setCurrentRWCommunity or by
    ''' checkCurrentRWCommunity.
    ''' </summary>
    Private m_encryptedRWCommunity As String
    ''' <summary>
    ''' Holds either the adapter's plain read-write community, the text typed as the current
    ''' community for a remote unit, or the external value used as-is in the login modes.
    ''' </summary>
    Private m_currentReadWriteCommunity As String ' enables the alternative RW community to be used.
    Private m_externalEncryptedReadWriteCommunity As String    'in order to save a query for rw community.

    ' indicates if the current rw community is wrong in case of RO change
    Private m_currentRWCommunityErrorFound As Boolean

    ' community setting success
    Private m_successfull As Boolean = False

    ' Indicates RW only mode (came from taskbar login)
    Private m_ROLoginMode As Boolean = False
    ''' <summary>
    ''' Besides the constructor argument, this also becomes True after a successful
    ''' forgotten-community flow. That switches later checks to the external-community branch.
    ''' </summary>
    Private m_RWLoginMode As Boolean = False

    ' Name of the changed site
    Private m_siteName As String = ""

    ' these are used when the device is in REMOTE mode,
    ' so the software won't save the changes into WMUX ini and registry.
    Private m_configuringRemote As Boolean = False
    ''' <summary>
    ''' Set by setCommunities whenever any target set fails or an exception occurs. btnOK_Click
    ''' closes the form only while this stays False.
    ''' </summary>
    Private m_errorsFound As Boolean = False

    ''' <summary>
    ''' Used here only to read the MAC address that every isCommunityTextValid call receives.
    ''' </summary>
    Private m_dataAccess As WmuxDALIntefaces.IDataAccess
    Private _settings As WmuxDALIntefaces.IRuntimeSettings
    ''' <summary>
    ''' Longer site names are cut to this many characters and get "..." appended before they go into
    ''' the title bar.
    ''' </summary>
    Private Const MAX_SITE_NAME_LENGTH As Integer = 15

    ''' <summary>
    ''' Result of makeGeneralValidityCheck. Because the checks stop at the first failure, only one
    ''' error value comes back, in the order read-write, then read-only, then trap.
    ''' </summary>
    Private Enum eCommunityErrors
        eNoErrors = 0
        eBadReadCommunity
        eBadReadWriteCommunity
        eBadTrapCommunity
        eBadEncryptedRWCommunity
        eBadEncryptedNewRWCommunity
        eBadCurrentReadWriteCommunity
        eNoCommunitySelected
        eGeneralError
    End Enum

    ''' <summary>
    ''' True only after setCommunities has set every ticked community. Cancel and a connection drop
    ''' reset it to False.
    ''' </summary>
    Public ReadOnly Property ChangedSuccessfully() As Boolean
        Get
            Return m_successfull
        End Get
    End Property

    ' variable to communicate with controller of MDI form,setting from Form1 
    Public Property ExternalEncryptedReadWriteCommunity() As String
        Get
            Return m_externalEncryptedReadWriteCommunity
        End Get
        Set(ByVal p_ExternalCommunityString As String)
            m_externalEncryptedReadWriteCommunity = p_ExternalCommunityString
        End Set
    End Property

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name: New
    ' 
    ' Description: constractor.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New()

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ApplyCultureToForm(Me)

        ' Both services are resolved from the IoC container, so the container must be configured
        ' before any instance of this form is created.
        m_dataAccess = Caliburn.Micro.IoC.Get(Of WmuxDALIntefaces.IDataAccess)()
        _settings = Caliburn.Micro.IoC.[Get](Of WmuxDALIntefaces.IRuntimeSettings)()
        ToolTip.SetToolTip(Me.txtRWOld, WmuxCommonCS.GlobalResource.frmLinkPasswordOldPswTooltip)
        ' Prepends nine spaces to each group caption. For example, a caption "Trap" of length 4 is
        ' padded to width 13, which gives nine spaces followed by "Trap". frmCommunity_Load may
        ' add one more space.
        grpRO.Text = grpRO.Text.PadLeft(9 + grpRO.Text.Length)
        grpRW.Text = grpRW.Text.PadLeft(9 + grpRW.Text.Length)
        grpTrap.Text = grpTrap.Text.PadLeft(9 + grpTrap.Text.Length)
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Name: New
    '
    ' Argument: p_communityType = eCommunityType= from GlobaleConsts,tells whether
    '           this class is for WinLINK 100 unit or ODU unit
    ' Argument: p_ROLoginMode,p_RWLoginMode = boolean, tell if we come from specific logins
    '           to cause specific behaviour of this form, if we don'thave permission
    '           to change communities, we don't let the user change them
    ' Argument: p_siteName= string= hold the string of the site's name to add for specific
    '                         behaviour case of change communities when there are long site names
    '           we shorten the value to the title bar of this form
    ' 
    ' Description: a real constractor for real communities change.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub New(ByVal p_communityType As eCommunityType, ByVal p_ROLoginMode As Boolean, ByVal p_RWLoginMode As Boolean, ByVal p_siteName As String, Optional ByVal p_externalRWCommunity As String = "")

        ' Runs designer initialisation, culture, service lookup and caption padding before the
        ' arguments are stored, so InitForm can rely on those controls and services.
        Me.New()

        ' Exceptions are logged and not rethrown, so the caller still receives a form even if
        ' initialisation stopped partway.
        Try
            m_generalCommunityType = p_communityType
            m_ROLoginMode = p_ROLoginMode
            m_RWLoginMode = p_RWLoginMode
            m_siteName = p_siteName
            m_successfull = False
            m_errorsFound = False
            ' if given parameter , and not null or empty then use it
            m_externalEncryptedReadWriteCommunity = p_externalRWCommunity

            'init form components and current values
            InitForm()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Public Sub InitForm()

        Try

            ' Runs first so the check boxes are ticked and the title is set before the community
            ' fields are filled.
            setVisibility(True)

            ' In either login mode the forgotten-community button is hidden. That flow only makes
            ' sense when the current read-write community is typed by hand.
            If m_ROLoginMode Or m_RWLoginMode Then
                btnForgottenCommunity.Visible = False
            Else
                btnForgottenCommunity.Visible = True
            End If

            m_currentRWCommunityErrorFound = False

            ' Only Nothing is replaced by an empty string. An empty external value passes through
            ' unchanged and ends up in txtRWOld.
            If (m_externalEncryptedReadWriteCommunity IsNot Nothing) Then
                m_currentReadWriteCommunity = m_externalEncryptedReadWriteCommunity
            Else
                m_currentReadWriteCommunity = ""
            End If
            Me.txtRWOld.Text = m_currentReadWriteCommunity

            ' Cleared so that a stale credential from an earlier use cannot be sent.
            ' setCurrentRWCommunity or checkCurrentRWCommunity must refill it before
            ' setCommunities can send anything.
            m_encryptedRWCommunity = ""

            ' to update remote site 

            If (m_generalCommunityType = eCommunityType.eLinkOdu) Then
                ' Local ODU: successful sets are also written to the adapter, the runtime settings
                ' and the registry. Remote ODU: they are only sent to the target. Any other type
                ' leaves the flag as it was.
                m_configuringRemote = False
            ElseIf (m_generalCommunityType = eCommunityType.eLinkRemoteOdu) Then
                m_configuringRemote = True
            End If

            ' Called last because it may overwrite both the current and the encrypted community,
            ' and txtRWOld, with the adapter's value or the external value.
            setCurrentRWCommunity()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the ticked communities in the order read-only, trap, read-write, and returns the
    ''' combined success and failure texts. The read-write change goes last, so the read-only and
    ''' trap lines are built with the same current read-write credential that validation produced.
    ''' After a local read-write success, setCurrentRWCommunity refreshes that credential from the
    ''' adapter.
    ''' </summary>
    Private Function setCommunities() As String
        'if set succeeded, prepare success message

        Try
            Dim errorMessage As String
            Dim readErrorMessage As String
            Dim writeErrorMessage As String
            Dim trapErrorMessage As String
            Dim setCommunitiesReply As String
            Dim encryptedPassword As String
            Dim attrLine As String
            Dim readSet As Boolean
            Dim writeSet As Boolean
            Dim trapSet As Boolean

            errorMessage = ""
            readErrorMessage = ""
            writeErrorMessage = ""
            trapErrorMessage = ""

            ' Cleared here so that only failures from this call decide whether btnOK_Click closes
            ' the form.
            m_errorsFound = False

            ' Set the communities
            ' check first for encrypted readWrite community is filled
            If (m_encryptedRWCommunity IsNot Nothing) _
            AndAlso (Not m_encryptedRWCommunity.Equals("")) Then

                ' Reached only when an encrypted current read-write community exists. Otherwise
                ' none of the three sets is tried, and all three flags stay False.
                attrLine = ""
                If Me.chkRO.Checked Then

                    ' The read-only value is sent in plain text after the dot. Only the prefix is
                    ' encrypted.
                    attrLine = LINE_DELIMITER + m_encryptedRWCommunity + "." + m_readCommunity
                    attrLine = READ_COMMUNITY_ATTR + attrLine

                    ' Local saving happens only after the target accepted the value, so a failed
                    ' set never changes the stored community.
                    If BLCLAdapter.SetVariableOnTarget(Me.m_generalCommunityType, attrLine) Then
                        If (Not m_configuringRemote) Then
                            'Save read-only community into the local project   
                            BLCLAdapter.ReadOnlyCommunity = m_readCommunity
                            _settings.ReadOnlyCommunity = m_readCommunity
                            ' The read-only community is also written to the registry under "ROC",
                            ' but only when encryption returns a non-empty string. The trap
                            ' community below goes only to the adapter and the settings.
                            encryptedPassword = CAESCrypto.EncryptString(m_readCommunity)

                            ' If the encryption succeed
                            If (Not encryptedPassword Is Nothing) AndAlso _
                                (Not encryptedPassword.Equals("")) Then
                                updateCommunityRegistryValues("ROC", encryptedPassword)
                            End If
                        End If
                        readErrorMessage = readErrorMessage + WmuxReadCommunitySucceed + Environment.NewLine
                        readSet = True

                    Else
                        readErrorMessage = readErrorMessage + WmuxReadCommunityFailed + Environment.NewLine
                        readSet = False
                        m_errorsFound = True
                    End If

                Else
                    ' An unticked community counts as set, so it does not block m_successfull.
                    readSet = True

                End If

                attrLine = ""
                If Me.chkTrap.Checked Then
                    attrLine = LINE_DELIMITER + m_encryptedRWCommunity + "." + m_trapCommunity
                    attrLine = TRAP_COMMUNITY_ATTR + attrLine


                    If BLCLAdapter.SetVariableOnTarget(Me.m_generalCommunityType, attrLine) Then
                        If (Not m_configuringRemote) Then
                            'Save trap community into the local project   
                            BLCLAdapter.TrapCommunity = m_trapCommunity
                            _settings.TrapCommunity = m_trapCommunity
                        End If
                        trapErrorMessage = trapErrorMessage + WmuxTrapCommunitySucceed + Environment.NewLine
                        trapSet = True
                    Else
                        trapErrorMessage = trapErrorMessage + WmuxTrapCommunityFailed + Environment.NewLine
                        trapSet = False
                        m_errorsFound = True
                    End If

                Else
                    trapSet = True

                End If

                ' Set the read&write community
                attrLine = ""
                ' The read-write change goes last because it replaces the credential that the
                ' read-only and trap lines above were built with.
                If Me.chkRW.Checked Then

                    ' set rw community, and change communities related to rw community (RO, traps) to be encrypted with it
                    encryptedPassword = WmuxCommonCS.CAESCrypto.EncryptString(m_readWriteCommunity)

                    ' If the encryption succeed
                    If (Not encryptedPassword Is Nothing) AndAlso _
                        (Not encryptedPassword.Equals("")) Then


                        attrLine = LINE_DELIMITER + m_encryptedRWCommunity + "." + encryptedPassword

                        attrLine = READ_WRITE_COMMUNITY_ATTR + attrLine
                        If BLCLAdapter.SetVariableOnTarget(Me.m_generalCommunityType, attrLine) Then
                            If (Not m_configuringRemote) Then
                                'Save read-write community into the local project   
                                BLCLAdapter.ReadWriteCommunity = m_readWriteCommunity
                                _settings.ReadWriteCommunity = m_readWriteCommunity
                                ' Reloads m_currentReadWriteCommunity and m_encryptedRWCommunity
                                ' from the adapter value just saved, so a later call uses the new
                                ' credential.
                                setCurrentRWCommunity()

                                updateCommunityRegistryValues("RWC", encryptedPassword)
                            End If
                            writeErrorMessage = writeErrorMessage + WmuxReadWriteCommunitySucceed + Environment.NewLine
                            writeSet = True

                        Else
                            writeErrorMessage = writeErrorMessage + WmuxReadWriteCommunityFailed + Environment.NewLine
                            writeSet = False
                            m_errorsFound = True
                        End If
                    End If

                Else
                    writeSet = True

                End If

            Else

                ' No current read-write credential is available, so nothing was sent.
                errorMessage = errorMessage + WmuxGeneralFailure + Environment.NewLine
                m_errorsFound = True
            End If

            ' Each flag is True when its set succeeded or its box was unticked. For example,
            ' read-only ticked and failed, trap unticked and read-write ticked and succeeded gives
            ' False And True And True, which is False.
            m_successfull = writeSet And readSet And trapSet

            ' Messages are joined as read-write, read-only, trap, then general. The read-write
            ' result appears first even though it was sent last.
            setCommunitiesReply = writeErrorMessage + readErrorMessage + trapErrorMessage + errorMessage

            Return setCommunitiesReply

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            m_errorsFound = True
            ' Any exception reports only a general failure. Sets that already went through are not
            ' rolled back.
            Return WmuxGeneralFailure
        End Try


    End Function

    ''' <summary>
    ''' Validates only the ticked communities. Each check fills its m_ field on success or clears it
    ''' and marks the failing text box on failure. A check runs only if all earlier ones passed, so
    ''' the first failure decides the returned value.
    ''' </summary>
    Private Function makeGeneralValidityCheck() As eCommunityErrors

        Try
            Dim bRWValid As Boolean
            Dim bChecksPassed As Boolean
            Dim eCommunityError As eCommunityErrors

            bRWValid = False
            bChecksPassed = False
            eCommunityError = eCommunityErrors.eNoErrors

            ' With no box ticked the result is eNoCommunitySelected, and no field is checked.
            If Me.chkRO.Checked Or Me.chkRW.Checked Or Me.chkTrap.Checked Then
                bChecksPassed = True
            Else
                bChecksPassed = False
            End If


            ' Check the communities' validity 

            If bChecksPassed Then
                'Check the new read&write community validity
                If Me.chkRW.Checked Then
                    ' checkRWValidity (and likewise the read-only and trap checks) calls
                    ' checkCurrentRWCommunity again. So the current community is re-read and
                    ' re-encrypted once per ticked box.
                    bRWValid = checkRWValidity()
                    If Not bRWValid Then
                        If m_currentRWCommunityErrorFound Then
                            eCommunityError = eCommunityErrors.eBadCurrentReadWriteCommunity
                            ' The flag is cleared after use, so a later failure of a new value is
                            ' not reported as a bad current community.
                            m_currentRWCommunityErrorFound = False
                        Else
                            eCommunityError = eCommunityErrors.eBadReadWriteCommunity
                        End If
                    End If
                Else
                    bRWValid = True
                End If

                'Check the new read-only community validity
                If bRWValid AndAlso Me.chkRO.Checked Then
                    ' bRWValid is reused to carry the combined result, so a read-only failure also
                    ' prevents the trap check.
                    bRWValid = checkROValidity()
                    If Not bRWValid Then
                        If m_currentRWCommunityErrorFound Then
                            eCommunityError = eCommunityErrors.eBadCurrentReadWriteCommunity
                            m_currentRWCommunityErrorFound = False
                        Else
                            eCommunityError = eCommunityErrors.eBadReadCommunity
                        End If
                    End If
                End If

                'Check the new trap community validity
                If bRWValid AndAlso Me.chkTrap.Checked Then
                    bRWValid = checkTrapValidity()
                    If Not bRWValid Then
                        If m_currentRWCommunityErrorFound Then
                            eCommunityError = eCommunityErrors.eBadCurrentReadWriteCommunity
                            m_currentRWCommunityErrorFound = False
                        Else
                            eCommunityError = eCommunityErrors.eBadTrapCommunity
                        End If
                    End If
                End If
            Else
                ' No box was ticked, so no validation ran.
                eCommunityError = eCommunityErrors.eNoCommunitySelected
            End If

            Return eCommunityError

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eCommunityErrors.eGeneralError
        End Try

    End Function

    ''' <summary>
    ''' Decides whether the current read-write credential is acceptable and, on success, fills
    ''' m_encryptedRWCommunity for setCommunities. In the login modes it inspects only the external
    ''' value. Otherwise it validates txtRWOld with isCommunityTextValid and encrypts it. A failure
    ''' marks txtRWOld with an error.
    ''' </summary>
    Private Function checkCurrentRWCommunity() As Boolean
        'This function checks the community in the current read-write (old read-write) password

        Try

            Dim bEncryptedPasswordIsEqual As Boolean
            Dim currentRWComunity As String
            Dim currentRWCommunityMessage As String
            Dim bForgeLoginMode As Boolean

            bEncryptedPasswordIsEqual = False
            currentRWCommunityMessage = ""
            bForgeLoginMode = False

            ' When m_currentReadWriteCommunity is Nothing, the result is False and nothing is
            ' marked. InitForm always sets it to at least "", so this case needs another path that
            ' assigns Nothing.
            If (m_currentReadWriteCommunity IsNot Nothing) Then
                'maybe is the DSL only mode (when coming from taskbar menu)
                If m_RWLoginMode Or m_ROLoginMode Then
                    ' In the login modes txtRWOld is not read. m_encryptedRWCommunity keeps the
                    ' external value that setCurrentRWCommunity put there.
                    bForgeLoginMode = True
                    If (Not m_externalEncryptedReadWriteCommunity Is Nothing) _
                    AndAlso (Not m_externalEncryptedReadWriteCommunity.Equals("")) Then

                        ' Only the length is tested: a non-empty external value of exactly 32
                        ' characters is accepted, whatever its content. Any other length returns
                        ' False without marking a control or setting
                        ' m_currentRWCommunityErrorFound.
                        If m_externalEncryptedReadWriteCommunity.Length = Convert.ToInt32("32") Then
                            bEncryptedPasswordIsEqual = True
                        End If

                    End If

                Else


                    ' bForgeLoginMode is still False here, so this branch depends only on
                    ' m_configuringRemote.
                    If m_configuringRemote And Not bForgeLoginMode Then

                        currentRWComunity = Me.txtRWOld.Text

                        currentRWCommunityMessage = WmuxWrongRWCommunity

                        If (currentRWComunity IsNot Nothing) AndAlso _
                        isCommunityTextValid(currentRWComunity, currentRWCommunityMessage, m_dataAccess.ProjectDetector.MACAddress, False) Then
                            ' For a remote unit, the typed text also replaces
                            ' m_currentReadWriteCommunity. On failure this branch leaves
                            ' m_currentRWCommunityErrorFound unchanged, so the caller reports the
                            ' new value as bad, not the current one.
                            m_currentReadWriteCommunity = currentRWComunity
                            m_encryptedRWCommunity = WmuxCommonCS.CAESCrypto.EncryptString(m_currentReadWriteCommunity)

                            m_currentRWCommunityErrorFound = False
                            bEncryptedPasswordIsEqual = True

                        Else
                            setControlError(Me.txtRWOld, currentRWCommunityMessage)
                        End If

                    Else
                        currentRWComunity = Me.txtRWOld.Text

                        currentRWCommunityMessage = WmuxWrongRWCommunity

                        If (currentRWComunity IsNot Nothing) AndAlso _
                        isCommunityTextValid(currentRWComunity, currentRWCommunityMessage, m_dataAccess.ProjectDetector.MACAddress, False) Then

                            ' For a local unit the typed text is encrypted directly.
                            ' m_currentReadWriteCommunity keeps the adapter value loaded by
                            ' setCurrentRWCommunity.
                            m_encryptedRWCommunity = WmuxCommonCS.CAESCrypto.EncryptString(currentRWComunity)

                            m_currentRWCommunityErrorFound = False
                            bEncryptedPasswordIsEqual = True

                        Else
                            ' This makes makeGeneralValidityCheck return
                            ' eBadCurrentReadWriteCommunity instead of an error for the new value.
                            m_currentRWCommunityErrorFound = True
                            setControlError(Me.txtRWOld, currentRWCommunityMessage)
                        End If

                    End If
                End If
            End If

            ' Returns False on any exception.
            Return bEncryptedPasswordIsEqual

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' The new value must pass isCommunityTextValid and isCommunityPostfixValid, match the
    ''' confirmation, and differ from the two literal values rejected below. Every failure clears
    ''' m_readWriteCommunity and marks the field at fault. A failure of the current-community check
    ''' marks nothing here, because checkCurrentRWCommunity marks txtRWOld itself.
    ''' </summary>
    Private Function checkRWValidity() As Boolean
        'This sub validates the read_write community. This is done as follows:
        '1. Compare current read-write community against last read-write community.
        '   If ok, proceed to step2, else exit with False.
        '2. Compare new-read-write comunity against confirm-read-write community,
        '   If both are equal, save the new-write community, else exit with False.

        Try
            Dim newRWCommunity As String
            Dim confirmRWCommunity As String
            Dim result As Boolean
            Dim communityText As String
            Dim communityTextMessage As String

            result = False
            communityText = ""
            communityTextMessage = ""

            If checkCurrentRWCommunity() Then

                newRWCommunity = txtRWNew.Text
                confirmRWCommunity = txtRWConfirm.Text
                ' communityText starts empty and is the text later shown as the error on txtRWNew.
                ' communityTextMessage plays the same role for the postfix check.
                If isCommunityTextValid(newRWCommunity, communityText, m_dataAccess.ProjectDetector.MACAddress, False) Then
                    If isCommunityPostfixValid(newRWCommunity, communityTextMessage) Then
                        If Not confirmRWCommunity Is Nothing Then
                            If newRWCommunity.Equals(confirmRWCommunity) Then
                                ' These two exact strings are refused with WmuxSetToDefaultError
                                ' even when the confirmation matches. The comparison is
                                ' case-sensitive.
                                If newRWCommunity.Equals("public-bru1") Or _
                                    newRWCommunity.Equals("public-bru4097") Then
                                    m_readWriteCommunity = ""
                                    result = False
                                    setControlError(Me.txtRWNew, WmuxSetToDefaultError)
                                    result = False
                                Else
                                    m_readWriteCommunity = newRWCommunity

                                    result = True
                                End If
                            Else
                                m_readWriteCommunity = ""
                                result = False
                                setControlError(Me.txtRWConfirm, WmuxCommunitiesMismatch)
                            End If
                        Else
                            m_readWriteCommunity = ""
                            result = False
                            setControlError(Me.txtRWConfirm, WmuxCommunityStringEmpty)

                        End If
                    Else
                        m_readWriteCommunity = ""
                        result = False
                        setControlError(Me.txtRWNew, communityTextMessage)
                    End If


                Else
                    ' New rw community is invalid
                    m_readWriteCommunity = ""
                    result = False
                    setControlError(Me.txtRWNew, communityText)
                End If

            Else
                m_readWriteCommunity = ""
                result = False
            End If

            Return result

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same sequence as checkRWValidity, applied to the read-only fields. The result goes into
    ''' m_readCommunity, which setCommunities sends in plain text.
    ''' </summary>
    Private Function checkROValidity() As Boolean
        'This sub validates the read only community. This is done as follows:
        '1. Compare current read-write community against last read-write community.
        '   If ok, proceed to step2, else exit with False.
        '2. Compare new read-only community against confirm read-only community,
        '   If both are equal, save the new read-only, else exit with False.

        Try
            Dim newROCommunity As String
            Dim confirmROCommunity As String
            Dim result As Boolean
            Dim communityText As String
            Dim communityTextMessage As String

            result = False
            communityText = ""
            communityTextMessage = ""

            If checkCurrentRWCommunity() Then

                newROCommunity = txtRONew.Text
                confirmROCommunity = txtROConfirm.Text

                If isCommunityTextValid(newROCommunity, communityText, m_dataAccess.ProjectDetector.MACAddress, False) Then
                    If isCommunityPostfixValid(newROCommunity, communityTextMessage) Then
                        If Not confirmROCommunity Is Nothing Then
                            If newROCommunity.Equals(confirmROCommunity) Then
                                ' The read-only community refuses the same two literal values as
                                ' the read-write one.
                                If newROCommunity.Equals("public-bru1") Or _
                                    newROCommunity.Equals("public-bru4097") Then
                                    m_readCommunity = ""
                                    result = False
                                    setControlError(Me.txtRONew, WmuxSetToDefaultError)
                                    result = False
                                Else
                                    m_readCommunity = newROCommunity

                                    result = True
                                End If
                            Else
                                m_readCommunity = ""
                                result = False
                                setControlError(Me.txtROConfirm, WmuxCommunitiesMismatch)
                            End If
                        Else
                            m_readCommunity = ""
                            result = False
                            setControlError(Me.txtROConfirm, WmuxCommunityStringEmpty)

                        End If

                    Else
                        m_readCommunity = ""
                        result = False
                        setControlError(Me.txtRONew, communityTextMessage)

                    End If
                Else
                    ' New ro community is invalid
                    m_readCommunity = ""
                    result = False
                    setControlError(Me.txtRONew, communityText)
                End If


            Else
                m_readCommunity = ""
                result = False
            End If

            Return result

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same sequence as checkRWValidity, applied to the trap fields. The result goes into
    ''' m_trapCommunity.
    ''' </summary>
    Private Function checkTrapValidity() As Boolean
        'This sub validates the trap community. This is done as follows:
        '1. Compare current read-write community against last read-write community.
        '   If ok, proceed to step2, else exit with False.
        '2. Compare new-trap comunity against confirm-trap community,
        '   If both are equal, save the new trap community, else exit with False.

        Try
            Dim newTrapCommunity As String
            Dim confirmTrapCommunity As String
            Dim result As Boolean
            Dim communityText As String
            Dim communityTextMessage As String

            result = False
            communityText = ""
            communityTextMessage = ""

            If checkCurrentRWCommunity() Then

                newTrapCommunity = txtTrapNew.Text
                confirmTrapCommunity = txtTrapConfirm.Text

                If isCommunityTextValid(newTrapCommunity, communityText, m_dataAccess.ProjectDetector.MACAddress, False) Then
                    If isCommunityPostfixValid(newTrapCommunity, communityTextMessage) Then
                        If Not confirmTrapCommunity Is Nothing Then
                            If newTrapCommunity.Equals(confirmTrapCommunity) Then
                                ' The trap community refuses the same two literal values as the
                                ' read-write one.
                                If newTrapCommunity.Equals("public-bru1") Or _
                                    newTrapCommunity.Equals("public-bru4097") Then
                                    m_trapCommunity = ""
                                    result = False
                                    setControlError(Me.txtTrapNew, WmuxSetToDefaultError)
                                    result = False
                                Else
                                    m_trapCommunity = newTrapCommunity

                                    result = True
                                End If
                            Else
                                m_trapCommunity = ""
                                result = False
                                setControlError(Me.txtTrapConfirm, WmuxCommunitiesMismatch)
                            End If
                        Else
                            m_trapCommunity = ""
                            result = False
                            setControlError(Me.txtTrapConfirm, WmuxCommunityStringEmpty)

                        End If
                    Else
                        m_trapCommunity = ""
                        result = False
                        setControlError(Me.txtTrapNew, communityTextMessage)

                    End If

                Else
                    ' New trap community is invalid
                    m_trapCommunity = ""
                    result = False
                    setControlError(Me.txtTrapNew, communityText)
                End If


            Else
                m_trapCommunity = ""
                result = False
            End If

            Return result

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Marks a control through the form's ErrorProvider. An empty message removes the mark, which
    ''' is how the TextChanged and CheckedChanged handlers clear errors. Nothing is done if the
    ''' control, the message or the provider is Nothing.
    ''' </summary>
    Private Sub setControlError(ByRef p_control As Control, ByVal p_message As String)

        Try
            ' also check that errProvider was initialized
            If p_control IsNot Nothing AndAlso p_message IsNot Nothing AndAlso errProvider IsNot Nothing Then
                ' The existing error is cleared before the new one is set on the same control.
                errProvider.SetError(p_control, "")
                errProvider.SetError(p_control, p_message)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current read-write credential from one of two sources. Outside the login modes, it
    ''' takes the adapter's plain community and encrypts it. In a login mode, it takes the external
    ''' value and uses it as-is, both as the current and as the encrypted community.
    ''' </summary>
    Private Sub setCurrentRWCommunity()

        Try
            ' Outside the login modes, when the adapter holds no RW community,
            ' m_encryptedRWCommunity keeps whatever value it had before.
            If Not m_RWLoginMode AndAlso Not m_ROLoginMode AndAlso _
                (BLCLAdapter.ReadWriteCommunity Is Nothing OrElse BLCLAdapter.ReadWriteCommunity.Equals("")) Then
                Return
            End If

            ' In this branch txtRWOld is not updated, so the text box may still hold what InitForm
            ' wrote there.
            If Not m_RWLoginMode AndAlso Not m_ROLoginMode Then

                m_currentReadWriteCommunity = BLCLAdapter.ReadWriteCommunity
                m_encryptedRWCommunity = WmuxCommonCS.CAESCrypto.EncryptString(m_currentReadWriteCommunity)

            Else

                ' The external value is not encrypted again. checkCurrentRWCommunity accepts it in
                ' the login modes only when its length is 32.
                m_encryptedRWCommunity = m_externalEncryptedReadWriteCommunity
                m_currentReadWriteCommunity = m_externalEncryptedReadWriteCommunity

                If m_currentReadWriteCommunity IsNot Nothing Then
                    Me.txtRWOld.Text = m_currentReadWriteCommunity
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the panel's enabled state to its label, icon and text box, and greys the text box
    ''' background when disabled. It is called through pnlCurrentRW_EnabledChanged whenever
    ''' setVisibility toggles the panel.
    ''' </summary>
    Private Sub enableRWPanel()

        Try
            Dim bBool As Boolean

            bBool = Me.pnlCurrentRW.Enabled

            Me.lblCurrentRW.Enabled = bBool

            Me.ICOPass.Enabled = bBool

            Me.txtRWOld.Enabled = bBool

            If bBool Then
                Me.txtRWOld.BackColor = System.Drawing.SystemColors.Window


            Else
                Me.txtRWOld.BackColor = System.Drawing.SystemColors.Control
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' With p_onInit True it also ticks read-only and appends the site name to the title. With
    ''' False, as after the forgotten-community flow, it changes only the read-write and panel
    ''' state, so the title is not appended twice.
    ''' </summary>
    Private Sub setVisibility(ByVal p_onInit As Boolean)
        'If we come from specific login level behavior just groups like RW password, we remove
        'the other unespecific password groups in the screen.
        'When long names of ODUs where given, we only display part of them in the title bar
        Try
            ' The current-community panel is usable only outside both login modes. Changing it
            ' raises EnabledChanged, and enableRWPanel then greys the related controls.
            Me.pnlCurrentRW.Enabled = Not m_RWLoginMode And Not m_ROLoginMode
            ' Checked is set before Enabled because the CheckedChanged handler sets the box's
            ' Enabled to True. Reversing the two lines would let the handler undo the lock in RW
            ' login mode.
            Me.chkRW.Checked = True
            Me.chkRW.Enabled = Not m_RWLoginMode

            If p_onInit Then
                Me.chkRO.Checked = True
                Me.chkRO.Enabled = Not m_ROLoginMode
            End If

            If m_siteName Is Nothing Then
                m_siteName = ""
            End If
            ' A 16-character name becomes its first 15 characters plus "...", which is 18
            ' characters. Running this again on that result gives the same string.
            If m_siteName IsNot Nothing AndAlso m_siteName.Length > MAX_SITE_NAME_LENGTH Then
                m_siteName = m_siteName.Substring(0, MAX_SITE_NAME_LENGTH)
                m_siteName += "..."
            End If

            ' The title gets " - " and the name only on init and only for a non-empty name.
            If p_onInit AndAlso m_siteName IsNot Nothing Then
                If Not m_siteName.Equals("") Then
                    Me.Text = Me.Text + " - " + m_siteName
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates first. When validation passes (eNoErrors), it asks for confirmation, sends the
    ''' changes and shows their summary. It closes only if no set failed. For the other results, a
    ''' warning box appears only for the cases that set bado. Field-level errors are shown by the
    ''' marks that validation placed.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        'Takes the new-write community and sets the IWX_ODU_Read_only_community, IWX_ODU_trap_community and the IWX_ODU_Read_write_community Odu settings.


        Try
            Dim eCommunityError As eCommunityErrors
            Dim msg As String = ""
            Dim bNoError As Boolean = True
            Dim bado As Boolean = False

            ' The validation also fills m_encryptedRWCommunity and the new community fields that
            ' setCommunities uses.
            eCommunityError = makeGeneralValidityCheck()

            Select Case eCommunityError
                Case eCommunityErrors.eBadReadCommunity
                    msg = WmuxInValidReadCommunity

                Case eCommunityErrors.eBadReadWriteCommunity
                    msg = WmuxInValidReadWriteCommunity

                Case eCommunityErrors.eBadTrapCommunity
                    msg = WmuxInValidTrapCommunity

                Case eCommunityErrors.eBadEncryptedRWCommunity
                    msg = WmuxGeneralCommunityError
                    bado = True

                Case eCommunityErrors.eBadEncryptedNewRWCommunity
                    msg = WmuxGeneralCommunityError
                    bado = True

                Case eCommunityErrors.eNoErrors
                    ' Here bNoError turns False only for eNoErrors, and that value leads into the
                    ' confirmation and send path below.
                    bNoError = False

                Case eCommunityErrors.eBadCurrentReadWriteCommunity
                    ' Like the other field errors, this sets msg without bado, so no box is shown.
                    ' The mark on txtRWOld shows the problem.
                    msg = WmuxInValidReadWriteCommunity


                Case eCommunityErrors.eNoCommunitySelected
                    msg = WmuxNoCommunitySelectedError
                    bado = True

                Case eCommunityErrors.eGeneralError
                    msg = WmuxGeneralCommunityError
                    bado = True
            End Select

            If Not bNoError Then
                ' not change them,just note the user once again
                If MessageBox.Show(WmuxAskBeforeCommunityChange, WmuxCommonCS.GlobalResource.frmCommunityTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = _
                    Windows.Forms.DialogResult.Yes Then

                    ' Sending happens only after the user answers Yes. Answering No leaves the
                    ' form open with nothing sent.
                    msg = setCommunities()

                    If msg IsNot Nothing AndAlso Not msg.Equals("") Then
                        MessageBox.Show(msg, WmuxCommonCS.GlobalResource.frmCommunityTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                    ' When any set failed the form stays open, so the user can retry after reading
                    ' the summary.
                    If Not m_errorsFound Then
                        Me.Close()
                    End If

                End If

            Else
                ' show msg if its not empty, and not reset
                If (bado AndAlso Not msg Is Nothing AndAlso Not msg.Equals("")) Then

                    ' Warning box for no box ticked or a general error. Both have no text box to
                    ' mark.
                    MessageBox.Show(msg, WmuxCommonCS.GlobalResource.frmCommunityTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    'When pressing the cancel button, the set community function is not executed, the current-read-write password remains and the wizard finishes.
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Set change result to false
            m_successfull = False

            ' Nothing is sent. ChangedSuccessfully reports False to the caller.
            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub chkMaskChars_CheckedChanged(sender As Object, e As EventArgs) Handles chkMaskChars.CheckedChanged
        Try
            Dim bMode As Boolean

            ' Every community field receives the inverse of the mask box, so all seven follow one
            ' setting.
            bMode = Not Me.chkMaskChars.Checked

            Me.txtROConfirm.textAppearanceMode(bMode)
            Me.txtRONew.textAppearanceMode(bMode)
            Me.txtRWConfirm.textAppearanceMode(bMode)
            Me.txtRWNew.textAppearanceMode(bMode)
            Me.txtRWOld.textAppearanceMode(bMode)
            Me.txtTrapConfirm.textAppearanceMode(bMode)
            Me.txtTrapNew.textAppearanceMode(bMode)
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any edit in any of the seven fields clears the error marks on all of them, not just on the
    ''' edited one.
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs) Handles txtROConfirm.TextChanged, txtRONew.TextChanged, _
                                            txtRWConfirm.TextChanged, txtRWNew.TextChanged, txtTrapConfirm.TextChanged, _
                                            txtTrapNew.TextChanged, txtRWOld.TextChanged
        Try
            setControlError(Me.txtROConfirm, "")
            setControlError(Me.txtRONew, "")
            setControlError(Me.txtRWConfirm, "")
            setControlError(Me.txtRWNew, "")
            setControlError(Me.txtTrapConfirm, "")
            setControlError(Me.txtTrapNew, "")
            setControlError(Me.txtRWOld, "")

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the current-community label, icon and text box in step with the panel whenever
    ''' setVisibility changes it.
    ''' </summary>
    Private Sub pnlCurrentRW_EnabledChanged(sender As Object, e As EventArgs) Handles pnlCurrentRW.EnabledChanged
        Try
            enableRWPanel()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the alternative-community dialog. On success, this form switches to RW login mode and
    ''' then behaves as if the user had arrived through that login.
    ''' </summary>
    Private Sub btnForgottenCommunity_Click(sender As Object, e As EventArgs) Handles btnForgottenCommunity.Click
        Try
            Dim bResult As Boolean
            ' The site name passed here may already be shortened by setVisibility.
            Dim ftmForgotCom As New frmAlternativeCommunity(m_generalCommunityType, m_siteName)

            ftmForgotCom.ShowDialog()
            bResult = ftmForgotCom.ChangedSuccessfully

            If bResult Then

                m_externalEncryptedReadWriteCommunity = ftmForgotCom.AlternativeRWCommunity

                ' Switching to RW login mode before setVisibility disables the current-community
                ' panel and the read-write box. setCurrentRWCommunity then copies the external
                ' value into both the current and the encrypted community.
                m_RWLoginMode = True
                setVisibility(False)

                ' From now on checkCurrentRWCommunity takes the login branch and checks only this
                ' external value.
                setCurrentRWCommunity()

                If m_externalEncryptedReadWriteCommunity IsNot Nothing Then
                    Me.txtRWOld.Text = m_externalEncryptedReadWriteCommunity
                End If

            End If

            ' Disposed on every path after ShowDialog, whether the dialog succeeded or not.
            ftmForgotCom.Dispose()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Enables or greys the new and confirm read-write fields to match the box, and clears their
    ''' error marks.
    ''' </summary>
    Private Sub chkRW_CheckedChanged(sender As Object, e As EventArgs) Handles chkRW.CheckedChanged


        Try
            Dim kvGrayed As Boolean

            kvGrayed = chkRW.Checked

            Me.lblRWNew.Enabled = kvGrayed
            Me.lblRWConfirm.Enabled = kvGrayed

            Me.txtRWNew.Enabled = kvGrayed
            Me.txtRWConfirm.Enabled = kvGrayed

            If kvGrayed Then
                Me.txtRWNew.BackColor = System.Drawing.SystemColors.Window
                Me.txtRWConfirm.BackColor = System.Drawing.SystemColors.Window
            Else
                Me.txtRWNew.BackColor = System.Drawing.SystemColors.Control
                Me.txtRWConfirm.BackColor = System.Drawing.SystemColors.Control
            End If

            ' The handler re-enables the box itself. setVisibility therefore sets Enabled after
            ' Checked, so that a login-mode lock is kept.
            Me.chkRW.Enabled = True

            setControlError(Me.txtRWNew, "")
            setControlError(Me.txtRWConfirm, "")

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same handling as chkRW_CheckedChanged, applied to the read-only fields.
    ''' </summary>
    Private Sub chkRO_CheckedChanged(sender As Object, e As EventArgs) Handles chkRO.CheckedChanged
        Try
            Dim kvGrayed As Boolean

            kvGrayed = chkRO.Checked

            Me.lblRONew.Enabled = kvGrayed
            Me.lblROConfirm.Enabled = kvGrayed

            Me.txtRONew.Enabled = kvGrayed
            Me.txtROConfirm.Enabled = kvGrayed

            If kvGrayed Then
                Me.txtRONew.BackColor = System.Drawing.SystemColors.Window
                Me.txtROConfirm.BackColor = System.Drawing.SystemColors.Window
            Else
                Me.txtRONew.BackColor = System.Drawing.SystemColors.Control
                Me.txtROConfirm.BackColor = System.Drawing.SystemColors.Control
            End If

            Me.chkRO.Enabled = True

            setControlError(Me.txtRONew, "")
            setControlError(Me.txtROConfirm, "")

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same handling as chkRW_CheckedChanged, applied to the trap fields.
    ''' </summary>
    Private Sub chkTrap_CheckedChanged(sender As Object, e As EventArgs) Handles chkTrap.CheckedChanged
        Try
            Dim kvGrayed As Boolean

            kvGrayed = chkTrap.Checked

            Me.lblTrapNew.Enabled = kvGrayed
            Me.lblTrapConfirm.Enabled = kvGrayed

            Me.txtTrapNew.Enabled = kvGrayed
            Me.txtTrapConfirm.Enabled = kvGrayed

            If kvGrayed Then
                Me.txtTrapNew.BackColor = System.Drawing.SystemColors.Window
                Me.txtTrapConfirm.BackColor = System.Drawing.SystemColors.Window
            Else
                Me.txtTrapNew.BackColor = System.Drawing.SystemColors.Control
                Me.txtTrapConfirm.BackColor = System.Drawing.SystemColors.Control

            End If

            Me.chkTrap.Enabled = True

            setControlError(Me.txtTrapNew, "")
            setControlError(Me.txtTrapConfirm, "")

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The focused box is highlighted in ivory, and the other two return to the control colour. The
    ''' read-write and trap handlers below do the same for their own box.
    ''' </summary>
    Private Sub chkRO_GotFocus(sender As Object, e As EventArgs) Handles chkRO.GotFocus
        Try
            Me.chkRO.BackColor = System.Drawing.Color.Ivory
            Me.chkRW.BackColor = System.Drawing.SystemColors.Control
            Me.chkTrap.BackColor = System.Drawing.SystemColors.Control
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub chkRW_GotFocus(sender As Object, e As EventArgs) Handles chkRW.GotFocus
        Try
            Me.chkRW.BackColor = System.Drawing.Color.Ivory
            Me.chkRO.BackColor = System.Drawing.SystemColors.Control
            Me.chkTrap.BackColor = System.Drawing.SystemColors.Control
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub chkTrap_GotFocus(sender As Object, e As EventArgs) Handles chkTrap.GotFocus
        Try
            Me.chkTrap.BackColor = System.Drawing.Color.Ivory
            Me.chkRW.BackColor = System.Drawing.SystemColors.Control
            Me.chkRO.BackColor = System.Drawing.SystemColors.Control
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Entering a new-value field or the mask box removes the highlight from all three community
    ''' boxes.
    ''' </summary>
    Private Sub Focus_Changed(sender As Object, e As EventArgs) Handles txtRWNew.Enter, txtRONew.Enter, txtTrapNew.Enter, chkMaskChars.Enter
        Try

            Me.chkTrap.BackColor = System.Drawing.SystemColors.Control
            Me.chkRW.BackColor = System.Drawing.SystemColors.Control
            Me.chkRO.BackColor = System.Drawing.SystemColors.Control
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On screens where the font is not small, one more leading space is added to each group
    ''' caption, after the nine added by the constructor.
    ''' </summary>
    Private Sub frmCommunity_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' The event handler is attached at load time, not in the constructor.
            If Not IsScreenFontSmall() Then
                grpRO.Text = " " + grpRO.Text
                grpRW.Text = " " + grpRW.Text
                grpTrap.Text = " " + grpTrap.Text
            End If

            addHandlers()
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub addHandlers()
        Try
            ' Make sure that handler added once
            removeHandlers()

            ' Subscribes to the business-logic state machine so that a disconnection can close
            ' this dialog. It reaches the state machine through a cast of LinkManager.
            AddHandler CType(LinkManager, WmuxBusinessLogic.IDeviceReflectionManager).BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches the transition handler. The null check on LinkManager protects only this removal.
    ''' </summary>
    Private Sub removeHandlers()
        Try
            If LinkManager IsNot Nothing Then
                RemoveHandler CType(LinkManager, WmuxBusinessLogic.IDeviceReflectionManager).BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to state machine transitions. Only the connection-off event is handled, and every
    ''' other event is ignored.
    ''' </summary>
    Private Sub TransitionCompleted(sender As Object, e As WmuxCommonCS.TransitionCompletedEventArgs)
        Try
            ' The event can arrive on a non-UI thread. The call is re-posted to the form's thread
            ' with BeginInvoke and returns, so the controls are touched only on the UI thread.
            If Me.InvokeRequired Then
                BeginInvoke(New BraveRo.TransitionCompletedHandler(AddressOf TransitionCompleted), sender, e)
                Return
            End If

            Dim currentEvent As EventID = CType(e.EventID, EventID)
            Select Case currentEvent
                Case EventID.EIDConnectionOff ' eEventRDToOff , device was disconnected
                    ' the device was active and connection was interrupted

                    m_successfull = False

                    ' The dialog closes with ChangedSuccessfully False, so the caller treats the
                    ' change as not done even if some sets had already gone through.
                    Me.Close()
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

End Class
