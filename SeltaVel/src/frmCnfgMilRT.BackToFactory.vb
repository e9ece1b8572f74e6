' Handles the factory-restore command for the site being configured, along with menu teardown,
' event wiring, channel filtering and HSS state queries on this form. A click first shows a
' registered MessageBoxEx, and its save-response checkbox picks the restore type and the wait
' time. If the user confirms and CanContinueInLocalMode passes, BackToFactory sends one SNMP set
' through Link.BLCLAdapter. A progress form then covers a timed wait, the ODU reset and the
' closing of this form. addHandlers always calls removeHandlers first, and both read shared link
' state (Link, m_ODUReflectionObjRef, m_productID, m_community). Option Compare Text makes the =
' and <> string tests in this file case-insensitive, but not the String.Equals, IndexOf or
' String.Compare calls.
Option Compare Text

Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo
Imports WmuxWizard
Imports WmuxDALIntefaces
Imports Caliburn.Micro

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

    'This function removes the menus controls from the forms
    Private Sub removeMenus()
        ' Empties the main menu bottom-up: each head item's submenu items are removed and
        ' disposed, then the head item itself. Finally the MainMenu is disposed and detached from
        ' the form.
        Try
            If Not Menu Is Nothing AndAlso Not Menu.MenuItems Is Nothing Then
                ' NOTE: this is a case where wrong implementation of methods cause a CLR crash and terminate the application!!!!
                ' Dispose changes the MenuItems collection (self-remove), so a For loop over the items crashes.
                ' Therefore the first item is always taken until no items are left.
                Do While Menu.MenuItems.Count > 0

                    ' Index 0 is used every time because each Remove shrinks the collection. The
                    ' outer loop ends when Count reaches 0.
                    Dim mniHeadMenuItem As MenuItem = Menu.MenuItems(0)
                    ' Loop until all Sub-Menuitems are handled
                    While mniHeadMenuItem.MenuItems.Count > 0
                        If Not mniHeadMenuItem Is Nothing Then
                            Dim mnuCurrentItem As MenuItem = mniHeadMenuItem.MenuItems(0)
                            If Not mnuCurrentItem Is Nothing Then
                                ' Remove the event handler from the item
                                If Not mnuCurrentItem.Text = "-" Then
                                    ' Separator items ("-") are skipped, since menuSelected is
                                    ' only unhooked from real commands.
                                    RemoveHandler mnuCurrentItem.Click, AddressOf menuSelected
                                End If

                                ' Remove the item from the parent menu
                                mniHeadMenuItem.MenuItems.Remove(mnuCurrentItem)

                                ' Dispose the menu item
                                mnuCurrentItem.Dispose()
                            End If
                        End If
                    End While

                    ' Remove the item from the main menu
                    Menu.MenuItems.Remove(mniHeadMenuItem)

                    ' Remove the handler from the head menu item
                    RemoveHandler mniHeadMenuItem.Click, AddressOf menuSelected

                    ' Dispose of the head menu item
                    mniHeadMenuItem.Dispose()

                Loop
                ' This is reached only after every head item has been removed, so disposing the
                ' MainMenu releases an empty menu.
                Menu.Dispose()
                ' remove the menu from the form
                Menu = Nothing
            End If
        Catch ex As Exception
            ' An exception stops the teardown where it happened. Items not yet handled stay
            ' attached, and Menu is not set to Nothing.
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Backs the to Factory.
    ''' Displays the "Back to Factory settings" window.
    ''' Including:
    ''' 1. Create message box.
    ''' 2. Add Yes/No buttons.
    ''' 3. Add Save Response.
    ''' </summary>
    Private Sub btnBackToFactory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBackToFactory.Click
        ' Stays Nothing unless the user answers Yes and passes the serial check, which is why
        ' Finally tests it before closing.
        Dim UpdatingFrm As ProgressFrm = Nothing
        ' Starts as None, so Finally closes the form only when the answer is still Yes at that
        ' point.
        Dim dlgRes As DialogResult = DialogResult.None
        Dim DialogImageType As Integer
        ' Number of seconds to wait after a successful command before resetting the ODU: 20 when
        ' the save-response box is ticked, 5 otherwise.
        Dim lTreatAsCancel As Integer = 0

        Try
            Dim msgBox As MessageBoxEx = Nothing
            ' This inner Try lets Finally clean up on every path, including the Exit Sub after a
            ' failed serial check. It closes the progress form and unregisters the message box.
            Try
                ' The message box is registered under LanmeraBTF for this click only. It is
                ' unregistered in Finally.
                msgBox = MessageBoxExManager.CreateMessageBox(LanmeraBTF)
                '*******************************************
                ' Add Buttons (the basic buttons available in Messagebox class in .net)
                msgBox.AddButtons(MessageBoxButtons.YesNo)

                ' Set the Caption
                msgBox.Caption = SeltaVelName

                ' Both branches use the same icon. The TFP link states only add one more warning
                ' line to the text.
                Select Case Link.BasicDataObj.LinkStatus
                    Case eLinkStatus.LinkTFP, eLinkStatus.LinkTFPInstall
                        ' Set the Icon when in TFP
                        msgBox.Icon = UIConsts.MessageBoxExIcon.Warning
                        ' Set the Text (the message itself)
                        msgBox.Text = LanmeraBTF_RESTORE_Q1 & Environment.NewLine & _
                                                                LanmeraBTF_WARNING2 & Environment.NewLine & Environment.NewLine & LanmeraBTF_RESET
                    Case Else
                        ' Set the Icon
                        msgBox.Icon = UIConsts.MessageBoxExIcon.Warning
                        ' Set the Text (the message itself)
                        msgBox.Text = LanmeraBTF_RESTORE_Q1 & Environment.NewLine & Environment.NewLine & LanmeraBTF_RESET
                End Select

                ' The checkbox is used as a one-time choice and not kept: Finally resets the saved
                ' response, so the next click asks again.
                msgBox.SaveResponseText = LanmeraBTF_IP_ZERO

                ' Enable the Save Response Functionality
                msgBox.AllowSaveResponse = True

                ' Display the message to the instance and retrieve the response
                dlgRes = msgBox.Show(Me)


                ' Ticked gives type 1 and a 20-second wait. Unticked gives type 2 and a 5-second
                ' wait. The type is passed unchanged to BackToFactory as the SNMP value.
                If msgBox.SaveResponse Then
                    DialogImageType = 1
                Else
                    DialogImageType = 2
                End If

                'DialogImageType - 1 - using IP 0.0.0.0
                'DialogImageType - 2 - using IP 255.255.255.255
                If DialogImageType = 1 Then
                    lTreatAsCancel = 20
                Else
                    lTreatAsCancel = 5
                End If

                ' Any answer other than Yes skips the command and leaves this form open.
                If dlgRes = DialogResult.Yes Then
                    ' In local mode (IP 255.255.255.255) the serial number must be verified
                    If CanContinueInLocalMode() = False Then
                        ' Setting No before Exit Sub keeps Finally from closing the form after a
                        ' failed verification.
                        dlgRes = DialogResult.No
                        Exit Sub
                    End If

                    ' Moves the form off screen instead of closing it, so it stays alive while the
                    ' progress form runs on top.
                    Me.Left = -20000

                    UpdatingFrm = New ProgressFrm(LanmeraBTF_START, 30)
                    Dim startTime As DateTime = DateTime.Now

                    ' TopMost keeps the progress form in front while the main form is off screen
                    ' and DoEvents is pumping messages.
                    CType(UpdatingFrm, Form).TopMost = True
                    UpdatingFrm.Show()
                    ' BackToFactory returns False on an SNMP error or on an exception, which leads
                    ' to the Else branch below.
                    If (BackToFactory(DialogImageType) = True) Then
                        ' Subtracts the start time's seconds-of-minute value from now and reads
                        ' the seconds part of the result. Example: start at hh:mm:15 and now
                        ' hh:mm:20, so AddSeconds(-15) gives second 5, which ends a 5-second wait.
                        ' DoEvents keeps both forms repainting while the loop spins.
                        Do While (DateTime.Now.AddSeconds(-startTime.Second).Second < lTreatAsCancel)
                            Application.DoEvents()
                        Loop

                        ' The ODU reset is issued only after the wait, once the restore command
                        ' has been accepted.
                        m_ODUReflectionObjRef.ResetOdu()

                        UpdatingFrm.Message = Lanmera_RESET_SITE

                        startTime = DateTime.Now

                        Try
                            ' Exceptions in this short final display are swallowed, so dlgRes
                            ' stays Yes and Finally still closes the form.
                            UpdatingFrm.convergeProgress(2)
                            While (DateTime.Now.AddSeconds(-startTime.Second).Second < 2)

                                Application.DoEvents()
                            End While
                        Catch ex As Exception

                        End Try

                    Else
                        ' On failure the message goes to the traps viewer and the progress form,
                        ' and is shown for about 2 seconds. dlgRes is still Yes, so this path also
                        ' closes the form in Finally.
                        m_ctlTrapsViewer.AddLine(LanmeraBTF & LanmeraBTF_WAIT_NOT_FINISHED, eTrapType.eInfoMsg)
                        Try
                            UpdatingFrm.Message = LanmeraBTF & LanmeraBTF_WAIT_NOT_FINISHED

                            startTime = DateTime.Now
                            UpdatingFrm.convergeProgress(1)
                            While (DateTime.Now.AddSeconds(-startTime.Second).Second < 2)

                                Application.DoEvents()
                            End While
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Catch ex As Exception
                ' Logged here, and Finally still runs, so the progress form and message box
                ' registration are always cleaned up.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Finally
                ' The nested Try keeps a failure while closing the progress form from skipping the
                ' reset and removal of the message box registration.
                Try
                    Try
                        If Not UpdatingFrm Is Nothing Then
                            UpdatingFrm.Close()
                            UpdatingFrm.Dispose()
                            UpdatingFrm = Nothing
                        End If
                    Catch ex As Exception
                    End Try
                    msgBox = Nothing
                    ' reset the saved response for this message box (otherwis it gets deleted):
                    MessageBoxExManager.ResetSavedResponse(LanmeraBTF)
                    ' Remove the instance from the manager
                    MessageBoxExManager.DeleteMessageBox(LanmeraBTF)
                Catch ex As Exception
                End Try

                ' Closing with DialogResult.Ignore gives the caller a value separate from OK and
                ' Cancel after a confirmed restore, whether the SNMP set succeeded or not.
                If dlgRes = DialogResult.Yes Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
                    Me.Close()
                End If
            End Try
        Catch ex As Exception
            ' Catches anything the cleanup in Finally throws, such as closing this form.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True unless the runtime settings hold the all-ones address and serial verification
    ''' fails. An exception is logged and the function ends without a Return, so it yields False.
    ''' </summary>
    Private Function CanContinueInLocalMode() As Boolean

        Dim frmSerial As frmSerialVerification = Nothing

        Try
            ' IRuntimeSettings is resolved from the Caliburn.Micro IoC container on each call.
            Dim runSettings = IoC.Get(Of IRuntimeSettings)()
            ' String.Equals is an exact comparison and is not affected by Option Compare Text.
            If runSettings.IpAddress.Equals("255.255.255.255") Then

                ' The form is shown modally with the ODU's serial number. The result is read from
                ' IsSerialValid after it closes.
                frmSerial = New frmSerialVerification(m_ODUReflectionObjRef.ODUObj.ODUSerialNumber)

                frmSerial.ShowDialog()

                If frmSerial.IsSerialValid = True Then
                    Return True


                Else
                    ' No need to update MessageBox
                    Return False
                End If
            Else

                Return True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' Finally runs after the Return statements too, so the verification form is disposed
            ' on every path.
            If Not frmSerial Is Nothing Then
                frmSerial.Dispose()
                frmSerial = Nothing
            End If
        End Try


    End Function
    ''' <summary>
    ''' Backs to factory.
    ''' Decides between factory settings restore to INU or ODU,
    ''' and sets the NMS variable accordingly.
    ''' </summary>
    ''' <returns></returns>
    Private Function BackToFactory(ByVal val As Integer) As Boolean

        ' Builds a one-variable SNMP set and returns True only when the adapter reports
        ' SNMP_NO_ERROR. An exception is logged, and the function then returns the default False.
        Try
            Dim variables As New List(Of String)
            Dim siteName As String

            ' If the community is local
            If Community = eCommunityType.LOCAL_COMMUNITY Then
                ' The community selects the local or remote site, and its name is used only in the
                ' traps-viewer line.
                siteName = Link.LocalSiteReflector.Name
            Else
                siteName = Link.RemoteSiteReflector.Name
            End If

            m_ctlTrapsViewer.AddLine(LanmeraBTF_STARTED + siteName, eTrapType.eInfoMsg)

            ' Variables are pipe-separated as name|0|value. Example: val 2 gives
            ' "winlink1000OduAdmBackToFactorySettingsCmd|0|2".
            variables.Add("winlink1000OduAdmBackToFactorySettingsCmd|0|" & val)

            Dim query As New SSNMPCommunication
            ' Marks the query with eBusinessLogicTypes.DO_NOT_LOG.
            query.BLType = eBusinessLogicTypes.DO_NOT_LOG
            query.Variables = variables
            query.CommunityType = Community

            ' The query stage identifies this request as the back-to-factory command.
            query.QueryStage = eQueryStages.QE_CMD_BACK_TO_FACTORY_SETTING

            If Link.BLCLAdapter.SetData(query) <> ErrorStatusSNMP.SNMP_NO_ERROR Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Returns the input array itself unless the product supports disabled frequencies and the
    ''' manager reports at least one enabled channel. Otherwise it builds a compacted copy that
    ''' keeps order. Numeric entries on disabled channels are dropped; empty or non-numeric entries
    ''' are kept.
    ''' </summary>
    Private Function removeDisabledFrequencies(ByVal p_frequencies() As String) As String()

        Try

            Dim i As Integer = 0
            Dim freq As String
            Dim newIndex As Integer = 0
            Dim arrSize As Integer
            Dim resultFrequencies() As String

            ' The default aliases the input array, so every path that skips filtering returns the
            ' caller's own array.
            resultFrequencies = p_frequencies

            ' Need to remove disabled frequencies only if:
            '     1. The product supports disabled frequencies
            '     2. The Frequency Manager has already been initialized (i.e. the frequency list
            '        has already been received from the module)

            If Not m_productID Is Nothing AndAlso m_productID.DisabledFrequenciesSupported = True Then
                If Not Link.FrequencyManager Is Nothing AndAlso Link.FrequencyManager.get_NumOfEnabledChannels(m_community) > 0 Then
                    If Not p_frequencies Is Nothing AndAlso p_frequencies.Length > 0 Then
                        ' Allocates a new array of the same length and fills it from the front
                        ' using newIndex.
                        ReDim resultFrequencies(p_frequencies.GetUpperBound(0))
                        For i = 0 To p_frequencies.GetUpperBound(0)
                            freq = p_frequencies.GetValue(i)
                            ' Remove the frequency if it is disabled in the frequency list
                            If Not freq Is Nothing AndAlso Not freq.Equals("") AndAlso GlobalMethods.IsNumeric(freq) Then
                                If Link.FrequencyManager.isChannelEnabled(freq, m_community) Then
                                    resultFrequencies.SetValue(freq, newIndex)
                                    newIndex = newIndex + 1
                                End If
                            Else
                                ' Do not change anything in the frequency list if the frequency
                                ' is invalid (empty or not numeric)
                                resultFrequencies.SetValue(freq, newIndex)
                                newIndex = newIndex + 1
                            End If
                        Next
                        ' Example: {"5100","5110","x"} with 5110 disabled gives newIndex 2 and
                        ' arrSize 1. The ReDim then trims the upper bound from 2 to 1, giving
                        ' {"5100","x"}. If every entry is dropped, the upper bound becomes -1,
                        ' which is an empty array.
                        arrSize = p_frequencies.Length - newIndex
                        ' Resize the result array to the actual number of enabled channels only
                        If arrSize > 0 Then
                            ReDim Preserve resultFrequencies(resultFrequencies.GetUpperBound(0) - arrSize)
                        End If
                    End If
                Else
                    ' No need to remove frequencies: the frequency list has not yet been received
                    resultFrequencies = p_frequencies
                End If
            End If

            Return resultFrequencies

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On any exception the caller gets back its original, unfiltered array.
            Return p_frequencies

        End Try

    End Function
    ''' <summary>
    ''' Handles the specific Frequency re selection.
    ''' </summary>
    Private Sub handleSpecificFreqReselection()

        ' Steps udSpecific with UpButton or DownButton until it lands on an enabled channel. The
        ' step follows the direction of the user's last change. m_frequencySearchCounter allows at
        ' most 100 steps without a reset and returns to 0 once an enabled value or an unchanged
        ' value is found.
        Try

            Dim enabledChannels As Integer = 0
            Dim initialIncrementState As Boolean = False
            Dim currentValue As String
            Dim compareResult As Integer

            ' Handle unsupported frequencies in the Specific Freq. NumericUpDown control
            If Not Link.FrequencyManager Is Nothing AndAlso Not m_productID Is Nothing AndAlso _
            m_productID.DisabledFrequenciesSupported = True AndAlso m_frequencySearchCounter < 100 Then
                m_frequencySearchCounter += 1
                ' Check if there is at least one valid enabled frequency
                If CentralFrequencySupported = True Then
                    ' When central frequency is supported, the enabled-channel count depends on
                    ' the bandwidth index chosen in cmbCBWValues.
                    enabledChannels = Link.FrequencyManager.Get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text))
                Else
                    enabledChannels = Link.FrequencyManager.get_NumOfEnabledChannels(m_community)
                End If

                If enabledChannels > 0 Then
                    Dim initialMinValue As String = udSpecific.Minimum.ToString()
                    Dim initialMaxValue As String = udSpecific.Maximum.ToString()
                    ' A Static local: it is initialised from the control only on the first call
                    ' and then keeps the previous value between calls.
                    Static prevValue2 As String = udSpecific.Value.ToString()

                    currentValue = udSpecific.Value.ToString()
                    ' A string comparison, not a numeric one. Example: prev "5100" and current
                    ' "5110" gives a negative result, which means the value went up, so the search
                    ' keeps going up.
                    compareResult = String.Compare(prevValue2, currentValue)

                    prevValue2 = currentValue
                    If compareResult > 0 Then
                        initialIncrementState = False
                    ElseIf compareResult = 0 Then
                        'Manually set
                        m_frequencySearchCounter = 0
                        ' An unchanged value means the user set it directly, so the search stops
                        ' and the counter resets.
                        Exit Sub
                    Else
                        initialIncrementState = True
                    End If

                    Dim frequencyEnabled As Boolean = False
                    If CentralFrequencySupported = True Then
                        frequencyEnabled = Link.FrequencyManager.IsChannelEnabled(currentValue, GetCBWIndex(cmbCBWValues.Text), Community)
                    Else
                        frequencyEnabled = Link.FrequencyManager.isChannelEnabled(currentValue, Community)
                    End If

                    If frequencyEnabled = False Then
                        ' At Minimum the search always goes up, and at Maximum always down, so it
                        ' turns around at an edge instead of sticking there.
                        If currentValue.Equals(initialMinValue) Then
                            udSpecific.UpButton()
                        ElseIf currentValue.Equals(initialMaxValue) Then
                            udSpecific.DownButton()
                        ElseIf initialIncrementState Then
                            udSpecific.UpButton()

                        ElseIf Not initialIncrementState Then
                            udSpecific.DownButton()
                        End If
                    Else
                        ' An enabled value ends the search and resets the counter for the next
                        ' change.
                        m_frequencySearchCounter = 0
                    End If

                End If

            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Adds the handlers.
    ''' </summary>
    Private Sub addHandlers()

        ' Calls removeHandlers first so repeated calls never subscribe the same delegate twice.
        Try
            ' make sure we do not add twice
            removeHandlers()

            AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted

            ' connect the ODU reflector handler
            If Not m_ODUReflectionObjRef Is Nothing Then
                AddHandler m_ODUReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler m_ODUReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            'Add handler for m_ctlBRSConfig Changed Event
            If m_ctlBRSConfig IsNot Nothing Then
                AddHandler m_ctlBRSConfig.Changed, AddressOf m_ctlBRSConfig_Changed
            End If


            If ctlHotStanby IsNot Nothing Then
                'Add handler for ctlHotStanby_Changed
                AddHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_Changed
            End If

            ' add handler to continue the process once the reponnse to the grid-2,19,34 etch. comes back:
            ' handle changes for IDU ("boootp" query), and if its time to pass control to the IDU query quantum:
            If Not Link.BLCLAdapter Is Nothing Then
                ' Subscribes this form to the adapter's AsynchResponseUI event.
                AddHandler Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Each event source is checked for Nothing before its handler is detached. addHandlers relies
    ''' on this method before it attaches anything.
    ''' </summary>
    Private Sub removeHandlers()

        Try

            If Not Link.LinkManager Is Nothing Then
                RemoveHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If

            ' disconnect the ODU reflector handler:
            If Not m_ODUReflectionObjRef Is Nothing Then
                RemoveHandler m_ODUReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler m_ODUReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            'Remove handler for m_ctlBRSConfig Changed Event
            If m_ctlBRSConfig IsNot Nothing Then
                RemoveHandler m_ctlBRSConfig.Changed, AddressOf m_ctlBRSConfig_Changed
            End If

            If ctlHotStanby IsNot Nothing Then
                'Remove handler for ctlHotStanby_Changed
                RemoveHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_Changed
            End If

            ' This also detaches HSSRFPStatus.ChangeSelected, which addHandlers does not attach,
            ' so calling this method clears that subscription too.
            If HSSRFPStatus IsNot Nothing Then
                RemoveHandler HSSRFPStatus.ChangeSelected, AddressOf HSSRFPChanged
            End If

            ' remove handler to continue the process once the reponnse to the grid-2,19,34 etch. comes back:
            ' handle changes for IDU ("boootp" query), and if its time to pass control to the IDU query quantum:
            If Not Link.BLCLAdapter Is Nothing Then
                RemoveHandler Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub
#Region "Delete_Menu"

    ''' <summary>
    ''' Deletes the Menu item.
    ''' </summary>
    ''' <param name="mniDeleteThis">The menu item to delete.</param>
    Public Sub DeleteMenuItem(ByRef mniDeleteThis As MenuItem)
        ' Removes the item, then recurses upward while the removed item was the only child of a
        ' MenuItem parent. The first ancestor with siblings, or whose parent is not a MenuItem, is
        ' removed too. Example: File>Sub>Item, with Sub holding only Item, removes Item and then
        ' Sub. Items are removed but not disposed.
        Try
            ' Can delete the parent MenuItem also
            If mniDeleteThis.Parent.MenuItems.Count = 1 And TypeOf mniDeleteThis.Parent Is MenuItem Then
                ' The parent is captured before the removal and then deleted in turn.
                Dim ParentMenuIT As MenuItem = mniDeleteThis.Parent
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
                DeleteMenuItem(ParentMenuIT)
            Else
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try
    End Sub

#End Region

#Region "Utilities"
    ''' <summary>
    ''' Determines whether the ODU is indoor.
    ''' </summary>
    Private Function IsIndoor(ByVal Community As eCommunityType) As Boolean
        ' The site comes from the m_community field. It returns True when "AIND" appears, with a
        ' case-sensitive IndexOf, in the product inventory name, the ODU name or the IDU name. A
        ' missing object gives False, and so does an exception after it is logged.
        Try
            Dim CurrentODUObj As CODUReflectionObj = Nothing
            ' Any community other than local or remote leaves CurrentODUObj as Nothing, so the
            ' function returns False.
            Select Case m_community
                Case eCommunityType.LOCAL_COMMUNITY
                    CurrentODUObj = Link.LocalSiteReflector
                Case eCommunityType.REMOTE_COMMUNITY
                    CurrentODUObj = Link.RemoteSiteReflector
            End Select

            If m_productID Is Nothing OrElse CurrentODUObj Is Nothing OrElse CurrentODUObj.ODUObj Is Nothing OrElse CurrentODUObj.IDUObj Is Nothing Then
                Return False
            End If

            If Not m_productID.InventoryName.IndexOf("AIND") = -1 OrElse Not CurrentODUObj.ODUObj.Name.IndexOf("AIND") = -1 OrElse Not CurrentODUObj.IDUObj.Name.IndexOf("AIND") = -1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Checks the application state- when limited- disable the desired control.
    ''' </summary>
    Private Sub CheckApplicationState()
        ' In the eLimited state this shows the limited-state warning and then disables the
        ' air-interface and hub-sync tabs, backup/restore and several configuration groups.
        ' Nothing is re-enabled here.
        Try
            If Not Link.LimitedStatesManager Is Nothing Then
                Dim currentLimitedState As CLimitedStatesManager.eApplicationStates = Link.LimitedStatesManager.CheckLimitedState()
                If currentLimitedState = CLimitedStatesManager.eApplicationStates.eLimited Then
                    Dim messageId As String = Link.LimitedStatesManager.GetLimitedStateMessage(CLimitedStatesManager.eActions.eOpenConfigSite, _
                                                                                               eSites.Both)
                    ' With VB string equality, a Nothing messageId also equals "", so both empty
                    ' and missing messages skip the dialog.
                    If Not messageId = "" AndAlso Not messageId Is Nothing Then
                        ' The {Local} and {Remote} placeholders are replaced with the current site
                        ' names.
                        messageId = messageId.Replace("{Local}", Link.LocalSiteReflector.Name)
                        messageId = messageId.Replace("{Remote}", Link.RemoteSiteReflector.Name)
                        MessageBox.Show(messageId, SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    handleInstallModeVisibility()
                    ' Only tabs still present in tabsSite are disabled.
                    If Me.tabsSite.TabPages.Contains(tpAirInterface) Then
                        tpAirInterface.Enabled = False
                    End If

                    If Me.tabsSite.TabPages.Contains(tpHubSiteSync) Then
                        tpHubSiteSync.Enabled = False
                    End If

                    grpAdvancedOperations.Enabled = False
                    tbbtnRestore.Enabled = False
                    tbbtnBackup.Enabled = False
                    mnuFileRestore.Enabled = False
                    mnuFileBackup.Enabled = False

                    grpVLAN.Enabled = False
                    grpLinkPassword.Enabled = False
                    grpLinkLock.Enabled = False
                    grpMIR.Enabled = False
                    grpHotStandby.Enabled = False
                    grpEAI.Enabled = False
                    grpIDUDetectionMode.Enabled = False

                    grpLicenseKey.Enabled = False

                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Determines the unit operation mode.
    ''' </summary>
    ''' <returns>eUnitOperationStates.</returns>
    Private Function determineUnitOperationMode() As eUnitOperationStates
        ' Returns -1 cast to the enum when the reflector or product is missing, when HSS is
        ' unsupported, or on an exception. SISO is split into master and slave by comparing this
        ' form's community with the reflector's master community. Other modes are returned as they
        ' are.
        Try
            Dim mode As eUnitOperationStates = -1
            Dim masterCommunityType As eCommunityType

            If Not m_ODUReflectionObjRef Is Nothing AndAlso Not m_productID Is Nothing AndAlso m_productID.HSSSupported = True Then

                masterCommunityType = m_ODUReflectionObjRef.MasterCommunityType

                Select Case m_ODUReflectionObjRef.OperationMode
                    Case eUnitOperationStates.SISO
                        ' Example: master community LOCAL and m_community LOCAL gives SIS0_MST,
                        ' while REMOTE gives SIS0_SLV.
                        If m_community = masterCommunityType Then
                            mode = eUnitOperationStates.SIS0_MST
                        Else
                            mode = eUnitOperationStates.SIS0_SLV
                        End If
                    Case Else
                        mode = m_ODUReflectionObjRef.OperationMode
                End Select

            End If

            Return mode

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -1

        End Try

    End Function

    Private ReadOnly Property HSSSupported() As Boolean
        Get
            Dim returnValue As Boolean = False

            ' False when no product has been identified.
            If (Not m_productID Is Nothing) Then

                If m_productID.HSSSupported = True Then
                    returnValue = True

                End If

            End If

            Return returnValue

        End Get

    End Property


    Private ReadOnly Property HSS2Supported() As Boolean
        Get
            Dim returnValue As Boolean = False

            If (Not m_productID Is Nothing) Then

                ' Needs both product support for HSSP2 and an HSS state that is currently
                ' available.
                If m_productID.HSSP2Supported = True AndAlso HSSActive = True Then
                    returnValue = True

                End If

            End If

            Return returnValue

        End Get

    End Property

    Private ReadOnly Property HSSActive() As Boolean
        Get
            ' Returns True when no LinkManager exists. Otherwise it needs a reflector whose
            ' HSSState exists and is not NOT_AVAILABLE.
            If Link.LinkManager Is Nothing Then Return True
            Dim isHSSAvailable As Boolean = False
            If Not Me.m_ODUReflectionObjRef Is Nothing AndAlso Not Me.m_ODUReflectionObjRef.HSSState Is Nothing AndAlso Me.m_ODUReflectionObjRef.HSSState.CurrentOperatingState <> WmuxCommonCS.GlobalConsts.eHSSOperatingStates.NOT_AVAILABLE Then
                isHSSAvailable = True
            End If

            Return isHSSAvailable
        End Get
    End Property

    Private ReadOnly Property HSSDirty() As Boolean
        Get
            Dim res As Boolean = False

            ' Whenever the link is available, HSS is never reported dirty.
            If (Link.LinkManager.LinkAvailable) Then
                Return False
            End If

            ' When checked, dirty means the operating-state combo has changed. When unchecked,
            ' dirty means m_isHSSEnabled is still True, so the checkbox and the field disagree.
            If Me.chkHSSEnabled.Checked Then

                If Me.cbxHSSOperStates.IsDirty Then
                    res = True

                End If

            Else
                If Me.m_isHSSEnabled Then
                    res = True

                End If

            End If

            Return res
        End Get
    End Property

    Private ReadOnly Property HSSRFPDirty() As Boolean
        Get
            If Me.chkHSSEnabled.Checked Then
                If CType(Me.cbxHSSOperStates.SelectedValue, eHSSOperatingStates) = eHSSOperatingStates.RFP Then
                    ' AndAlso binds tighter than OrElse, so this is IsDirty OrElse (state not RFP
                    ' AndAlso RFP currently enabled AndAlso HSSDirty). Example: with a clean
                    ' table, the current state RFP makes the result False.
                    Return HSSRFPStatus.IsDirty OrElse Not (Me.m_ODUReflectionObjRef.HSSState.CurrentOperatingState = WmuxCommonCS.GlobalConsts.eHSSOperatingStates.RFP) AndAlso HSSRFPStatus.IsRFPCurrentEnabled AndAlso HSSDirty

                End If

            End If

            Return False

        End Get
    End Property

#End Region


    Private Sub chkHSSEnabled_EnabledChanged(sender As Object, e As EventArgs) Handles chkHSSEnabled.EnabledChanged
        ' The RFP table follows the checkbox's Enabled state only when HSS2 is supported.
        ' Otherwise the table is left alone.
        If chkHSSEnabled.Enabled = True Then
            If HSS2Supported Then
                HSSRFPStatus.EnableRFPTable = True
            End If
        Else
            If HSS2Supported Then
                HSSRFPStatus.EnableRFPTable = False
            End If
        End If
    End Sub

    Private Sub chkHSSEnabled_CheckedChanged()

        Try
            ' Enables the operating-state panel, then shows either the editable combo or the
            ' read-only label. The combo and the RFP table are loaded only when the reflector has
            ' an HSSState.
            Me.pnlConfigOperStates.Enabled = Me.chkHSSEnabled.Checked

            If Me.chkHSSEnabled.Checked Then
                Me.lblSiteOperState.Visible = False
                Me.cbxHSSOperStates.Visible = True

                If Not Me.m_ODUReflectionObjRef Is Nothing AndAlso Not Me.m_ODUReflectionObjRef.HSSState Is Nothing Then
                    Me.InitOperStateValue()
                    LoadHSSRFPTable()
                End If

            Else
                ' When unchecked, the label shows the fixed HSS_OPER_STATE_DISPLAY_INU text and
                ' Hide_HSS2 is called with True.
                Me.cbxHSSOperStates.Visible = False
                Me.lblSiteOperState.Visible = True
                lblSiteOperState.Text = HSS_OPER_STATE_DISPLAY_INU
                Hide_HSS2(True)

            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)

        End Try

    End Sub

End Class
