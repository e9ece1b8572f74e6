' Drives the link wizard's mode switching, parameter writes and page checks. A mode change writes
' an operation mode to both site reflectors and commits each one with setObjData. moveToNormalMode
' adds a progress dialog and a trunk-count check on top of that. Parameter changes are gathered
' from dirty SNMP-bound controls as "name|index|value" strings, split into TEST and NETMAN lists
' and sent through m_BLCLAdapter. The cancel and finish events both go through CloseMe, and
' m_readOnlyMode stops MoveToMode, SetParams and setParamsLineCode from writing anything.
Imports WizardControl
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports BraveRo
Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns a 1-based position in WizardControl.Controls, or -1 when the control, its collection
    ''' or a usable page is missing. With p_bringLastPage the scan runs backwards to the last
    ''' WizardPage and returns one past its 1-based position, so a last page at index 3 gives 5.
    ''' Otherwise a page that is not in the collection gives 0, because IndexOf returns -1. A page
    ''' whose Name is Nothing gives -1.
    ''' </summary>
    Private Function getWizardPageIndex(ByRef p_wizardPageToQuery As WizardPage, ByVal p_bringLastPage As Boolean) As Integer
        Try

            Dim ind As Integer = -1
            If Not Me.WizardControl Is Nothing AndAlso Not Me.WizardControl.Controls Is Nothing Then
                If p_bringLastPage Then
                    For i As Integer = Me.WizardControl.Controls.Count - 1 To 0 Step -1
                        If TypeOf WizardControl.Controls(i) Is WizardPage Then
                            ind = i + 2
                            Exit For
                        End If
                    Next

                ElseIf Not p_wizardPageToQuery Is Nothing AndAlso Not p_wizardPageToQuery.Name Is Nothing Then
                    ind = Me.WizardControl.Controls.IndexOf(p_wizardPageToQuery) + 1 ' Count from 1 not 0
                End If
            End If

            Return ind

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1
        End Try
    End Function


    ''' <summary>
    ''' Shows the disconnection warning at most once, because m_messageUp is set here and never
    ''' cleared in this method. Every later call returns OK without a dialog. The current page is
    ''' disabled before the dialog appears.
    ''' </summary>
    Friend Function Message4LinkDown() As DialogResult

        Try

            Dim msgRet As DialogResult = Windows.Forms.DialogResult.OK
            If Not m_messageUp Then
                ' The flag is raised before the modal box opens, so a second call that arrives
                ' while the box is up returns OK at once and no second box appears.
                m_messageUp = True
                disableCurrentWizardPage(True)
                msgRet = MessageBox.Show(Me, GlobalResource.genMsgLinkDisconnectionDetected + Environment.NewLine + GlobalResource.LinkWzdMsg_LinkDisconnection, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
            Return msgRet
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Function
    ''' <summary>
    ''' Code 0 makes CloseMe ask for confirmation before it closes the form.
    ''' </summary>
    Private Sub WizardControl_Cancelled(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardControl.CancelledEvent

        CloseMe(0)
    End Sub
    ''' <summary>
    ''' Code 1 closes the form with no question.
    ''' </summary>
    Private Sub WizardControl_Finished(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardControl.DoneEvent

        CloseMe(1)
    End Sub
    ''' <summary>
    ''' In read-only mode this returns False and nothing is sent. For normal mode the move is
    ''' refused with a warning only when installation is available and CurrentRate equals "6". If
    ''' InstallationAvailable is False, Waring stays False and setTargetMode still runs. For
    ''' configuration mode, a successful switch is followed by a resynchronisation of the local site
    ''' when the product supports CBW.
    ''' </summary>
    Friend Function MoveToMode(Optional ByVal p_moveToNormalMode As Boolean = True) As Boolean
        Try

            Dim bRet As Boolean = False
            Dim Waring As Boolean = False
            If m_readOnlyMode = False Then
                Dim bOk As Boolean
                If p_moveToNormalMode Then
                    bOk = Me.InstallationAvailable()
                    If bOk Then
                        'Incase disabled status waring
                        Dim LD As CBasicDataObj.LinkDetails = Link.BasicDataObj.Details
                        ' CurrentRate is compared as a string, so only the exact text "6" raises
                        ' the warning.
                        If LD.CurrentRate = "6" Then
                            Waring = True
                        End If
                    End If
                    If Waring Then

                        MessageBox.Show(GlobalResource.LinkWzdMsg_InstallationNotFinished, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        bRet = False
                    Else
                        bRet = setTargetMode(p_moveToNormalMode)
                    End If


                Else
                    bRet = setTargetMode(p_moveToNormalMode)
                    If bRet Then
                        ' When m_pProductID is Nothing, CBW counts as unsupported and no
                        ' resynchronisation is done.
                        bOk = If(Not m_pProductID Is Nothing AndAlso m_pProductID.CBWSupported, True, False)

                        If bOk Then 'When the product supports CBW we need to resynchronize with the disabled variables.
                            'This call will set Section and Link State variables (write only for target unit)
                            'We need this variables on target for retrieving a (Snmpget) value, because the tester by default is
                            'always on "Disabled" and without this "Resynchronization" an incorrect value will go back to the snmpget
                            Link.LocalSiteReflector.Resynchronize()
                        End If
                    End If
                End If
            End If

            Return bRet
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sets the same OperationMode on the slave reflector and the master reflector, then commits
    ''' the slave first and the master second. Normal mode needs both commits to succeed.
    ''' Configuration mode needs only one of them, so a single site accepting the change returns
    ''' True. A failure is logged at info level only.
    ''' </summary>
    Friend Function setTargetMode(ByVal p_moveToNormalMode As Boolean) As Boolean
        Try
            Dim remoteOK As Boolean
            Dim localOK As Boolean
            Dim bRet As Boolean = False
            '/////////////////////////////////////////////////////////////////////////

            '1) Set Operation Mode on both sites
            If p_moveToNormalMode Then
                Link.SlaveSiteReflector.OperationMode = GlobalConsts.eOperationMode.NormalMode
                Link.MasterSiteReflector.OperationMode = GlobalConsts.eOperationMode.NormalMode
            Else
                Link.SlaveSiteReflector.OperationMode = GlobalConsts.eOperationMode.ConfigurationMode
                Link.MasterSiteReflector.OperationMode = GlobalConsts.eOperationMode.ConfigurationMode
            End If
            ' Both commits run before either result is checked, so each site is written even when
            ' the other fails.
            remoteOK = Link.SlaveSiteReflector.setObjData
            localOK = Link.MasterSiteReflector.setObjData
            If p_moveToNormalMode Then
                If remoteOK AndAlso localOK Then bRet = True

            Else
                If remoteOK OrElse localOK Then bRet = True
            End If

            If Not bRet Then ErrorLogger.addToLog("Failed move to mode", "", LogLevel.LL_INFO)

            '/////////////////////////////////////////////////////////////////////////
            Return bRet

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies the master's TDMLineCoding into two pairs of radio buttons: 1 and 3 are checked for
    ''' AMI, 2 and 4 for B8ZS. Any other coding leaves all four unchanged. setParamsLineCode later
    ''' reads button 3 for a TTC configuration and button 1 otherwise.
    ''' </summary>
    Private Sub GetLineCode()
        Try

            If (Link.MasterSiteReflector.TDMLineCoding = BLConsts.eTDMLineCodings.AMI_TDM) Then
                Me.rbtLineCode1.Checked = True
                Me.rbtLineCode2.Checked = False
                Me.rbtLineCode3.Checked = True
                Me.rbtLineCode4.Checked = False
            ElseIf (Link.MasterSiteReflector.TDMLineCoding = BLConsts.eTDMLineCodings.B8ZS_TDM) Then
                Me.rbtLineCode1.Checked = False
                Me.rbtLineCode2.Checked = True
                Me.rbtLineCode3.Checked = False
                Me.rbtLineCode4.Checked = True
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Collects every dirty ISNMPControl directly inside pnlChannels. A control with an empty
    ''' variable name still has its flag cleared and is still remembered, but nothing is sent for
    ''' it. Returns False in read-only mode. If no control is dirty, both lists stay empty and the
    ''' result is True.
    ''' </summary>
    Private Function SetParams() As Boolean
        Try
            Dim str As String
            If m_readOnlyMode Then Return False

            Dim l_operationList As New List(Of String)
            Dim l_testOperationList As New List(Of String)
            Dim l_takenControls As New List(Of ISNMPControl)
            For Each Ctr As Control In Me.pnlChannels.Controls
                If TypeOf Ctr Is ISNMPControl Then
                    Dim snmp As ISNMPControl = CType(Ctr, ISNMPControl)
                    With snmp
                        If .IsDirty Then
                            ' The dirty flag is cleared as soon as the value is taken, so each
                            ' change is collected only once; a rejected set marks it dirty again.
                            .IsDirty = False
                            l_takenControls.Add(snmp)
                            If Not .get_VarName() = "" Then
                                Select Case CType(snmp, Control).Name
                                    Case "cbxDFSChannels"
                                        ' The DFS channel list is sent only while
                                        ' m_userSelectedChannel is 0, and then it goes into both
                                        ' lists. When m_userSelectedChannel is not 0 its dirty
                                        ' flag is cleared anyway and nothing is sent.
                                        If Me.m_userSelectedChannel = 0 Then
                                            If CType(.get_VarValue(), Double) < 1000 Then
                                                ' Writes the scaled value back into the control
                                                ' itself. A value of 5.8 becomes 5800, and any later
                                                ' read of the control also sees 5800.
                                                .set_VarValue((CType(.get_VarValue(), Double) * 1000).ToString)
                                            End If
                                            l_operationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & .get_VarValue())
                                            l_testOperationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & .get_VarValue())
                                        End If
                                    Case "udDFSSpecific"
                                        ' Scales the same way but into the local str only, so the
                                        ' control keeps its value. For example 5.8 is sent as
                                        ' "5800", and 5800 is sent unchanged.
                                        If Convert.ToDouble(.get_VarValue()) < 1000 Then
                                            str = (Convert.ToDouble(.get_VarValue()) * 1000).ToString
                                        Else
                                            str = .get_VarValue()
                                        End If
                                        l_operationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & str)
                                        l_testOperationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & str)
                                    ' Every other control goes into exactly one list: NETMAN
                                    ' controls into the operation list, and all other communities
                                    ' into the test list.
                                    Case Else
                                        If .get_VarCommunity() = GlobalConsts.eCommunityType.NETMAN Then
                                            l_operationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & .get_VarValue())
                                        Else
                                            l_testOperationList.Add(.get_VarName() & "|" & .get_VarIndex() & "|" & .get_VarValue())
                                        End If
                                End Select
                            End If
                        End If

                    End With
                End If
            Next

            Try
                ' The TEST list is sent before the NETMAN list. The result is True only when
                ' every set that was sent returned NoError.
                Dim l_setOK As Boolean = True
                If l_testOperationList.Count > 0 Then
                    Dim cm2 As New SSNMPCommunication
                    cm2.BLType = GlobalConsts.eBusinessLogicTypes.None
                    cm2.Variables = l_testOperationList
                    cm2.CommunityType = GlobalConsts.eCommunityType.TEST
                    ' An empty list skips SetData and leaves l_setOK True, so only lists that were
                    ' actually sent can make the result fail.
                    l_setOK = m_BLCLAdapter.SetData(cm2) = GlobalConsts.ErrorStatusSNMP.NoError

                End If
                If l_operationList.Count > 0 Then
                    Dim cm1 As New SSNMPCommunication
                    cm1.BLType = GlobalConsts.eBusinessLogicTypes.None
                    cm1.Variables = l_operationList
                    cm1.CommunityType = GlobalConsts.eCommunityType.NETMAN
                    ' l_setOK is placed after the call in the AndAlso, so the NETMAN set is still
                    ' sent even when the TEST set failed.
                    l_setOK = (m_BLCLAdapter.SetData(cm1) = GlobalConsts.ErrorStatusSNMP.NoError) AndAlso l_setOK

                End If
                If Not l_setOK Then
                    ' Every control taken in the loop is marked dirty again, not only the ones
                    ' whose set failed. This includes controls with an empty variable name and a
                    ' DFS channel list that was skipped.
                    For Each l_control As ISNMPControl In l_takenControls
                        l_control.IsDirty = True
                    Next
                End If

                Return l_setOK
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            End Try

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Returns False when BasicDataObj is Nothing, because moveToNormalMode is never assigned on
    ''' that path. MoveToMode is called only when installation is available, and its result is not
    ''' used. A non-negative p_desiredTrunks opens a modal progress dialog. Success then depends
    ''' only on whether the link's CurrentTrunks equals p_desiredTrunks. When neither configuration
    ''' nor installation is available, the wizard is closed through CloseMe(1), with no
    ''' confirmation.
    ''' </summary>
    Friend Function moveToNormalMode(ByVal p_desiredTrunks As Integer) As Boolean
        Try


            Dim bOK As Boolean = False
            If Not Link.BasicDataObj Is Nothing Then
                If InstallationAvailable() Then
                    MoveToMode(True)
                End If

                If p_desiredTrunks >= 0 Then
                    ' lstTTC is disabled before the dialog opens and is not enabled again in this
                    ' method.
                    lstTTC.Enabled = False
                    m_mainProgressBar = New ProgressFrm(GlobalResource.LinkWzdMsg_ActivatingService, 8)
                    ' ShowDialog blocks until the progress form closes, so the trunk check below
                    ' reads the values as they stand after that form has finished.
                    m_mainProgressBar.ShowDialog(Me)
                    m_mainProgressBar.Dispose()
                    m_mainProgressBar = Nothing
                End If

                If ConfigurationAvailable() OrElse InstallationAvailable() Then
                    'Ceck for real
                    bOK = If(CType(Link.BasicDataObj.CurrentTrunks, Integer) = p_desiredTrunks, True, False)
                    If bOK Then
                        moveToNormalMode = True
                    Else
                        MessageBox.Show(GlobalResource.LinkWzdMsg_FailedUpdateServices, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Else
                    MessageBox.Show(GlobalResource.LinkWzdMsg_FailedChangeParameters, m_msgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    moveToNormalMode = False
                    CloseMe(1)
                End If

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True in read-only mode, unlike SetParams. The dirty and checked state come from
    ''' rbtLineCode3 for a TTC configuration and from rbtLineCode1 otherwise. The variable name and
    ''' index are always taken from rbtLineCode1. When the chosen button is not dirty, nothing is
    ''' sent and the result is True.
    ''' </summary>
    Private Function setParamsLineCode(ByVal p_isTTCConfig As Boolean) As Boolean
        Try
            If m_readOnlyMode Then Return True

            Dim bRet As Boolean = False
            Dim l_isDirty As Boolean = False
            Dim valueRadiobutton As Boolean = False
            Dim l_operationList As New List(Of String)
            Dim Check As String
            If p_isTTCConfig Then
                l_isDirty = Me.rbtLineCode3.IsDirty
                valueRadiobutton = Me.rbtLineCode3.Checked
            Else
                l_isDirty = Me.rbtLineCode1.IsDirty
                valueRadiobutton = Me.rbtLineCode1.Checked
            End If

            Dim variable As String
            Dim index As String

            If l_isDirty Then
                variable = Me.rbtLineCode1.get_VarName()
                index = Me.rbtLineCode1.get_VarIndex()
                If valueRadiobutton Then
                    Check = "2" ' AMI
                Else
                    Check = "5" ' B8ZS
                End If

                Dim str As String = variable & "|" & index & "|" & Check
                l_operationList.Add(str)

                ' Sends a single "name|index|value" entry with the form's current Community, and
                ' its result becomes the method's result.
                bRet = SynchSet(l_operationList, Community) ' Move to current community

                ' After a 500 ms pause, the dirty flags on buttons 1 and 3 are cleared whether or
                ' not SynchSet succeeded.
                Sleep(500)
                If Me.rbtLineCode1.IsDirty Then Me.rbtLineCode1.IsDirty = False
                If Me.rbtLineCode3.IsDirty Then Me.rbtLineCode3.IsDirty = False
            Else
                bRet = True
            End If

            Return bRet

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears the old error marks first and then checks only the direct children of myPage. Hidden
    ''' controls and controls that are not ISNMPControl are skipped. The first visible control with
    ''' an empty value or empty Text fails with the fill-field message. The first one whose value
    ''' contains ";" fails with the bad-character message. InvalidControl and Msg are set only on a
    ''' failure.
    ''' </summary>
    Friend Function ValidatePage(ByRef myPage As WizardPage, ByRef InvalidControl As Control, ByRef Msg As String) As Boolean
        Try
            Dim ctr As Windows.Forms.Control
            CleanErrors(myPage)
            For Each ctr In myPage.Controls
                If TypeOf ctr Is ISNMPControl Then
                    Dim snmpctr As ISNMPControl = CType(ctr, ISNMPControl)
                    If ctr.Visible Then
                        If snmpctr.get_VarValue() = "" OrElse ctr.Text = "" Then
                            InvalidControl = snmpctr
                            Msg = GlobalConsts.WmuxFillField
                            Return False
                        ElseIf Not snmpctr.get_VarValue().IndexOf(";") = -1 Then
                            InvalidControl = snmpctr
                            Msg = GlobalConsts.WmuxBadChar + """;"""
                            Return False
                        End If
                    End If
                End If
            Next

            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Code 0 asks Yes/No, with text and title chosen by m_Operation. An operation other than
    ''' Config or Install shows an empty message and title. Codes 1 and 2 close at once, and any
    ''' other code does nothing.
    ''' </summary>
    Friend Sub CloseMe(ByVal i As Integer)

        Dim ShouldExit As Boolean = False
        Try
            Dim strMsgRet As String = String.Empty
            Dim strMsgTitle As String = String.Empty
            Select Case i
                Case 0
                    Select Case m_Operation

                        Case GlobalConsts.eOperation.Config
                            strMsgRet = GlobalConsts.WmuxWzdCancelConfigurationLink
                            strMsgTitle = GlobalConsts.WmuxWzdLinkConfigure
                        Case GlobalConsts.eOperation.Install
                            strMsgRet = GlobalConsts.WmuxWzdCancelInstallation
                            strMsgTitle = GlobalConsts.WmuxWzdLinkInstall

                    End Select
                    If MessageBox.Show(strMsgRet, strMsgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                        ShouldExit = True
                    End If

                Case 1, 2
                    ShouldExit = True
                Case Else

            End Select
        Catch ex As Exception
            ' An exception while the question is asked still closes the form, because Close is
            ' called in Finally.
            ShouldExit = True
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally

            If ShouldExit Then
                Me.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Clears the error mark on every direct child of myPage by passing an empty string to
    ''' setControlError.
    ''' </summary>
    Private Sub CleanErrors(ByRef myPage As WizardPage)

        Try
            For Each ctr As Control In myPage.Controls.Cast(Of Control)().ToList()  ' a copy: under Mono SetError adds icon controls to the page
                Me.setControlError(ctr, "")
            Next
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one entry for the desired-rate variable. p_byIndex chooses the index-based variable
    ''' name over the plain one. The entry is sent twice: first with the community other than the
    ''' current one, then with the current one. For example, with Community NETMAN the TEST set goes
    ''' first and the NETMAN set second. The result is True only when both return NoError. A missing
    ''' adapter or an empty value returns False, and nothing is sent.
    ''' </summary>
    Private Function setDesiredRateIntoTarget(ByVal p_variableIndex As Integer, ByVal p_variableValue As String, ByVal p_byIndex As Boolean) As Boolean
        'when true desired throughput value was set 
        Try
            Dim setOK As Boolean = False
            '1) Set desired throughput into target unit
            Dim l_communityType As GlobalConsts.eCommunityType
            Dim localErr As GlobalConsts.ErrorStatusSNMP = GlobalConsts.ErrorStatusSNMP.GeneralError
            Dim remoteErr As GlobalConsts.ErrorStatusSNMP = GlobalConsts.ErrorStatusSNMP.GeneralError
            Dim strOperation As String = ""
            Dim communityNeedsWriteAccess As GlobalConsts.eCommunityType
            Dim lstNETMAN As New List(Of String)
            Dim lstTEST As New List(Of String)

            If m_BLCLAdapter Is Nothing Then
                Return False
            End If

            If Not p_variableValue Is Nothing AndAlso Not p_variableValue.Equals("") Then
                If p_byIndex Then
                    strOperation = "winlink1000OduAirDesiredRateIdx" _
                    & "|" & p_variableIndex & "|" & p_variableValue
                Else
                    strOperation = "winlink1000OduAirDesiredRate" _
                    & "|" & p_variableIndex & "|" & p_variableValue
                End If
                ' Any Community other than NETMAN is handled as TEST, so the other set then goes
                ' to NETMAN.
                If Community = GlobalConsts.eCommunityType.NETMAN Then
                    l_communityType = GlobalConsts.eCommunityType.NETMAN
                    communityNeedsWriteAccess = GlobalConsts.eCommunityType.TEST
                Else
                    l_communityType = GlobalConsts.eCommunityType.TEST
                    communityNeedsWriteAccess = GlobalConsts.eCommunityType.NETMAN
                End If
                lstNETMAN.Add(strOperation)
                lstTEST.Add(strOperation)
                Dim cm1 As New SSNMPCommunication
                Dim cm2 As New SSNMPCommunication
                cm2.BLType = GlobalConsts.eBusinessLogicTypes.None
                cm1.BLType = GlobalConsts.eBusinessLogicTypes.None
                cm2.Variables = lstTEST
                cm1.Variables = lstNETMAN
                cm2.CommunityType = communityNeedsWriteAccess
                cm1.CommunityType = l_communityType
                ' Both sets are always sent. The second one is attempted even when the first
                ' returned an error.
                remoteErr = m_BLCLAdapter.SetData(cm2)
                localErr = m_BLCLAdapter.SetData(cm1)
                If remoteErr = GlobalConsts.ErrorStatusSNMP.NoError AndAlso localErr = GlobalConsts.ErrorStatusSNMP.NoError Then
                    setOK = True
                End If
            End If

            Return setOK
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Looks at the last item of cbxChannel. If that item is not numeric, it is selected,
    ''' udSpecific is shown, and value is loaded into udSpecific. Values above 1000 are divided by
    ''' 1000, so 5800 becomes 5.8, and the result is clamped to the control's Minimum and Maximum.
    ''' If the last item is numeric, the combo text is simply cleared.
    ''' </summary>
    Private Sub cbxChannel_NotFounded(value As String)
        Try


            Dim strTextVal As String
            Dim NumVal As Double
            If Me.cbxChannel.Items.Count > 0 Then
                strTextVal = CStr(Me.cbxChannel.Items(cbxChannel.Items.Count - 1))
            Else
                strTextVal = ""
            End If
            If Not GlobalMethods.IsNumeric(strTextVal) Then
                Me.cbxChannel.Text = strTextVal
                Me.udSpecific.Visible = True
                If Convert.ToDouble(value) > 1000 Then
                    NumVal = Convert.ToDouble(value) / 1000
                Else
                    ' A value of exactly 1000 or below is used as it is, because the test is > and
                    ' not >=. The string is converted to Double implicitly.
                    NumVal = value
                End If
                If NumVal > Convert.ToDouble(Me.udSpecific.Maximum) Then
                    Me.udSpecific.Value = Me.udSpecific.Maximum
                ElseIf NumVal < Convert.ToDouble(Me.udSpecific.Minimum) Then
                    Me.udSpecific.Value = Me.udSpecific.Minimum
                Else
                    Me.udSpecific.Value = NumVal
                End If

                ' Tag keeps the value that was finally set after clamping, not the raw input.
                Me.udSpecific.Tag = Me.udSpecific.Value
            Else
                Me.cbxChannel.Text = ""

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' IsNum is True when the selected text is not numeric. Only then is udSpecific shown, focused
    ''' and loaded. It gets the combo's variable value with the same divide-by-1000 rule and
    ''' Minimum/Maximum clamping as cbxChannel_NotFounded. Its Text is cleared on every change,
    ''' whichever branch follows.
    ''' </summary>
    Private Sub cbxChannel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try


            Dim IsNum As Boolean
            Dim sVal As Double
            IsNum = Not (GlobalMethods.IsNumeric(Me.cbxChannel.Text))
            Me.udSpecific.Visible = IsNum
            Me.udSpecific.Text = ""
            If IsNum Then
                Me.udSpecific.Focus()
                If Convert.ToDouble(Me.cbxChannel.get_VarValue()) > 1000 Then
                    sVal = Convert.ToDouble(Me.cbxChannel.get_VarValue()) / 1000
                Else
                    sVal = Me.cbxChannel.get_VarValue()
                End If
                ' For example, a value of 6000 becomes 6 and is then clamped. If 6 is below
                ' Minimum, Minimum is shown.
                If sVal > Me.udSpecific.Maximum Then
                    Me.udSpecific.Value = Me.udSpecific.Maximum
                ElseIf sVal < Me.udSpecific.Minimum Then
                    Me.udSpecific.Value = Me.udSpecific.Minimum
                Else
                    Me.udSpecific.Value = sVal
                End If

            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any text change from a sender clears all error marks on the page that is current at that
    ''' moment.
    ''' </summary>
    Private Sub myTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.CleanErrors(Me.WizardControl.CurrentPage)

    End Sub


End Class
