' Handles the configuration form's return-to-factory flow, along with helpers for frequency
' filtering, event wiring, menu teardown, unit queries and optional page setup. The button handler
' asks for confirmation, checks local-mode access through CanContinueInLocalMode, and sends the
' command through BackToFactory. It then waits with busy loops that pump Windows messages while a
' progress form is shown, and asks the ODU reflector to reset. Frequency helpers consult
' Link.FrequencyManager for the current community, so disabled channels are dropped from lists or
' stepped over in the specific-frequency control. Most methods catch every exception, log it
' through ErrorLogger and fall back to a default result, so callers get False, UNKNOWN or the
' input list instead of an error.
Option Compare Text

Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic
Imports BraveRo
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.Win32
Imports WmuxWizard
Imports Caliburn.Micro
Imports WmuxDALIntefaces

''' <summary>
''' Implements the MIL 2000 configuration form
''' </summary>
''' <remarks></remarks>
Partial Public Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

#Region "Members"

    'Reference to ProductID object. We keep here reference to product info
    ' for this site (radio properties)

    'Handle case when there are no channels in channel list for specified community and
    'system try to check next specific frequency radio button

    ' Holds control for System Monitor (HSS module)
#End Region

    ''' <summary>
    ''' Handles UI clicking event on Return to Factory button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBackToFactory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackToFactory.Click
        ' Declared outside the inner Try so the Finally block can close the progress form and read
        ' the user's reply, even when an exception or Exit Sub leaves early.
        Dim frmProgress As ProgressFrm = Nothing
        Dim reply As DialogResult = DialogResult.None
        Dim revertResponse As Integer
        Dim initialDelay As Integer = 0
        Try
            Dim wmuxBtfMsgBox As MessageBoxEx
            Try
                Dim startTime As Date
                Dim currTime As Date

                ' The message box is registered under the WmuxBTF key, and the Finally block
                ' resets and deletes it under the same key, so each click starts with a fresh box
                ' and no remembered answer.
                wmuxBtfMsgBox = MessageBoxExManager.CreateMessageBox(WmuxCommonCS.GlobalConsts.WmuxBTF)
                wmuxBtfMsgBox.AddButtons(MessageBoxButtons.YesNo)

                wmuxBtfMsgBox.Caption = WmuxCommonCS.GlobalConsts.SeltaVelName

                ' When the link is enabled or pending enablement, an extra warning line sits
                ' between the question and the reset notice; otherwise the text is just the
                ' question and the reset notice.
                Select Case WmuxBusinessLogic.Link.BasicDataObj.LinkStatus
                    Case eLinkStatus.ENABLED, eLinkStatus.PENDING_ENABLED
                        wmuxBtfMsgBox.Icon = UIConsts.MessageBoxExIcon.Warning
                        wmuxBtfMsgBox.Text = WmuxCommonCS.GlobalConsts.WmuxBTF_RESTORE_Q1 & System.Environment.NewLine & WmuxCommonCS.GlobalConsts.WmuxBTF_WARNING2 & System.Environment.NewLine & System.Environment.NewLine & WmuxCommonCS.GlobalConsts.WmuxBTF_RESET
                    Case Else
                        wmuxBtfMsgBox.Icon = UIConsts.MessageBoxExIcon.Warning
                        wmuxBtfMsgBox.Text = WmuxCommonCS.GlobalConsts.WmuxBTF_RESTORE_Q1 & System.Environment.NewLine & System.Environment.NewLine & WmuxCommonCS.GlobalConsts.WmuxBTF_RESET
                End Select

                ' The save-response checkbox is used as an option rather than a remembered answer:
                ' its checked state picks the command value sent to the unit.
                wmuxBtfMsgBox.SaveResponseText = WmuxCommonCS.GlobalConsts.WmuxBTF_IP_ZERO
                wmuxBtfMsgBox.AllowSaveResponse = True

                reply = wmuxBtfMsgBox.Show(Me)
                ' A ticked checkbox gives value 1, and a clear one gives value 2; BackToFactory
                ' passes this value on unchanged in the SNMP variable.
                If wmuxBtfMsgBox.SaveResponse Then
                    revertResponse = 1
                Else
                    revertResponse = 2
                End If

                ' Value 1 waits 20 seconds before the ODU reset and value 2 waits 5 seconds, both
                ' measured by the first wait loop below.
                If revertResponse = 1 Then
                    initialDelay = 20
                Else
                    initialDelay = 5
                End If

                If reply = DialogResult.Yes Then

                    ' The reply is forced to No before leaving so the Finally block does not close
                    ' the form; Exit Sub still runs the Finally cleanup.
                    If Not CanContinueInLocalMode() Then
                        reply = DialogResult.No
                        Exit Sub
                    End If

                    ' Moves this form far off screen, so only the topmost progress form stays
                    ' visible during the reset, and the form never has to be hidden or closed
                    ' mid-operation.
                    Left = -20000

                    frmProgress = New ProgressFrm(WmuxCommonCS.GlobalConsts.WmuxBTF_START, 30)
                    startTime = System.DateTime.Now
                    frmProgress.TopMost = True
                    frmProgress.Show()

                    ' On success it waits, resets the ODU, then shows a short converging progress;
                    ' on failure it logs an info trap and shows the not-finished message on the
                    ' progress form instead.
                    If BackToFactory(revertResponse) Then
                        Do
                            currTime = System.DateTime.Now
                            ' Elapsed time is computed modulo 60 by subtracting only the start's
                            ' seconds field. For example, a start at 10:00:58 and a current time
                            ' of 10:01:03 become 10:00:05, giving Second 5, which meets the
                            ' 5-second delay. This stays correct only for delays under 60 seconds.
                            currTime = currTime.AddSeconds(-startTime.Second)
                            If currTime.Second >= initialDelay Then Exit Do
                            ' DoEvents keeps the UI thread painting the progress form and handling
                            ' input during the busy wait.
                            Windows.Forms.Application.DoEvents()
                        Loop

                        ' The ODU reset is sent only after the initial delay has passed, so the
                        ' unit has time to take the return-to-factory command first.
                        m_ODUReflectionObjRef.ResetOdu()

                        frmProgress.Message = WmuxCommonCS.GlobalConsts.Wmux_RESET_SITE

                        startTime = System.DateTime.Now
                        Try
                            ' The empty catch lets a failure in the progress animation or wait
                            ' pass silently, so the Finally cleanup and form close still happen.
                            frmProgress.convergeProgress(2)
                            Do
                                currTime = System.DateTime.Now
                                currTime = currTime.AddSeconds(-startTime.Second)
                                If currTime.Second >= 2 Then Exit Do
                                Windows.Forms.Application.DoEvents()
                            Loop
                        Catch ex As Exception

                        End Try
                    Else
                        ' A failed SetData is reported as "not finished" in both the traps viewer
                        ' and the progress form, and the form still closes afterwards because the
                        ' reply is Yes.
                        m_ctlTrapsViewer.AddLine(WmuxCommonCS.GlobalConsts.WmuxBTF & WmuxCommonCS.GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED, eTrapType.INFO)
                        Try
                            frmProgress.Message = WmuxCommonCS.GlobalConsts.WmuxBTF & WmuxCommonCS.GlobalConsts.WmuxBTF_WAIT_NOT_FINISHED
                            startTime = System.DateTime.Now
                            frmProgress.convergeProgress(1)
                            Do
                                currTime = System.DateTime.Now
                                currTime = currTime.AddSeconds(-startTime.Second)
                                If currTime.Second >= 2 Then Exit Do
                                Windows.Forms.Application.DoEvents()
                            Loop
                        Catch ex As Exception

                        End Try
                    End If
                End If
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Finally
                ' Each cleanup step has its own catch, so a failing progress form Close or Dispose
                ' cannot stop the message box from being reset and removed.
                Try
                    Try
                        If Not frmProgress Is Nothing Then
                            frmProgress.Close()
                            frmProgress.Dispose()
                            frmProgress = Nothing
                        End If
                    Catch ex As Exception

                    End Try
                    wmuxBtfMsgBox = Nothing
                    MessageBoxExManager.ResetSavedResponse(WmuxCommonCS.GlobalConsts.WmuxBTF)
                    MessageBoxExManager.DeleteMessageBox(WmuxCommonCS.GlobalConsts.WmuxBTF)
                Catch ex As Exception

                End Try
                ' The form closes only after a confirmed request, whether or not the command
                ' succeeded. DialogResult.Ignore tells the caller it closed through this path.
                If reply = DialogResult.Yes Then
                    Me.DialogResult = DialogResult.Ignore ' Close form
                    Me.Close()
                End If
            End Try
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ask the user if he wants to continue to Back To Factory in local mode if he has
    ''' the default IP (i.e. 255.255.255.255). Otherwise return true without asking the user.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanContinueInLocalMode() As Boolean
        ' Defaults to False, so an exception while reading settings or showing the dialog blocks
        ' the operation.
        Dim retVal As Boolean
        Dim verificationform As frmSerialVerification = Nothing

        Try
            If IoC.[Get](Of IRuntimeSettings)().IpAddress.Equals("255.255.255.255") Then
                verificationform = New frmSerialVerification(m_ODUReflectionObjRef.ODUObj.ODUSerialNumber)
                verificationform.ShowDialog()
                ' The result depends only on the dialog's IsSerialValid after it closes, so
                ' cancelling the dialog counts as a failed check.
                If verificationform.IsSerialValid Then
                    retVal = True
                Else
                    retVal = False
                End If
            Else
                retVal = True
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            If Not verificationform Is Nothing Then
                verificationform.Dispose()
                verificationform = Nothing
            End If
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Processes "Return to factory" command
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BackToFactory(ByVal val As Integer) As Boolean
        ' Stays False if anything throws, so the caller treats an exception the same as a failed
        ' SNMP set.
        Dim retVal As Boolean
        Try
            Dim varsSite As New List(Of String)
            Dim deviceName As String

            ' Send traps to console or output
            If Me.Community = eCommunityType.LOCAL Then
                deviceName = Link.LocalSiteReflector.Name
            Else
                deviceName = Link.RemoteSiteReflector.Name
            End If

            m_ctlTrapsViewer.AddLine(WmuxCommonCS.GlobalConsts.WmuxBTF_STARTED & deviceName, eTrapType.INFO)

            ' A single variable string joins the command name, 0 and the value chosen by the
            ' caller (1 or 2 from the checkbox).
            varsSite.Add("winlink1000OduAdmBackToFactorySettingsCmd|0|" & val)

            ' QueryStage SET_BTF tags the request so it can be told apart from other SNMP sets
            ' going through the same adapter.
            Dim submitQueue = New SSNMPCommunication With {
                    .BLType = WmuxCommonCS.GlobalConsts.eBusinessLogicTypes.UNKNOWN,
                    .Variables = varsSite,
                    .CommunityType = Me.Community,
                    .QueryStage = eQueryStages.SET_BTF
                    }

            ' Success means SetData returned NO_ERROR; any other status gives False, and no retry
            ' is attempted here.
            If Link.BLCLAdapter.SetData(submitQueue) = WmuxCommonCS.GlobalConsts.ErrorStatusSNMP.NO_ERROR Then
                retVal = True
            Else
                retVal = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Method handles removing frequencies which are disabled.
    ''' We support table of disabled channels and control should support it.
    ''' </summary>
    ''' <param name="p_frequencies"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function removeDisabledFrequencies(ByVal p_frequencies() As String) As String()
        Dim retFrequencyList() As String
        Try
            Dim freqIndex As Integer
            Dim actualFreqIndex As Integer = 0
            Dim actualFreq As String
            Dim ind As Integer
            ' The input array is the default result, so null input, empty input and every skipped
            ' branch return the caller's array itself.
            retFrequencyList = p_frequencies

            If (Not m_productID Is Nothing) AndAlso m_productID.DisabledFrequenciesSupported Then
                ' Filtering happens only when the product supports disabled frequencies and at
                ' least one channel is enabled for the community; with zero enabled channels the
                ' full list is kept.
                If (Not Link.FrequencyManager Is Nothing) AndAlso Link.FrequencyManager.get_NumOfEnabledChannels(m_community) > 0 Then
                    If Not p_frequencies Is Nothing AndAlso p_frequencies.Length > 0 Then
                        ' A new array of the same length is allocated, so the input array is never
                        ' changed. Kept entries are packed to the front in their original order.
                        ReDim retFrequencyList(p_frequencies.GetUpperBound(0))
                        For freqIndex = 0 To p_frequencies.GetUpperBound(0)
                            actualFreq = p_frequencies.GetValue(freqIndex)
                            ' Null, empty and non-numeric entries are always kept, and only
                            ' numeric entries are checked against the enabled-channel table.
                            If Not actualFreq Is Nothing AndAlso Not actualFreq.Equals("") AndAlso IsNumeric(actualFreq) Then
                                If Link.FrequencyManager.isChannelEnabled(actualFreq, m_community) Then
                                    retFrequencyList.SetValue(actualFreq, actualFreqIndex)
                                    actualFreqIndex += 1
                                End If
                            Else
                                retFrequencyList.SetValue(actualFreq, actualFreqIndex)
                                actualFreqIndex += 1
                            End If
                        Next
                        ' Shrinks the array by the number of dropped entries. For example, input
                        ' {"5740","5745","x"} with 5745 disabled gives actualFreqIndex 2 and ind
                        ' 1, so the upper bound goes from 2 to 1, leaving {"5740","x"}.
                        ind = p_frequencies.Length - actualFreqIndex
                        If ind > 0 Then
                            ReDim Preserve retFrequencyList(retFrequencyList.GetUpperBound(0) - ind)
                        End If
                    End If
                Else
                    retFrequencyList = p_frequencies
                End If
            Else
                retFrequencyList = p_frequencies
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' On any exception the caller gets the unfiltered input back rather than a partly
            ' filled array.
            retFrequencyList = p_frequencies
        End Try


        Return retFrequencyList
    End Function

    ''' <summary>
    ''' Method handles case when user in unit preference select specific frequency or read unit
    ''' configuration and first entry available is not in DFS enabled table.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub handleSpecificFreqReselection()
        Dim upDirection As Boolean
        Dim config As Integer = 0
        Dim channelEnabled As Boolean = False
        Try
            If (Not Link.FrequencyManager Is Nothing) AndAlso (Not m_productID Is Nothing) AndAlso m_productID.DisabledFrequenciesSupported Then
                ' The counter caps consecutive step attempts at 100. It returns to zero when an
                ' enabled channel is reached or the value has not changed, which stops endless
                ' stepping when no nearby channel is enabled.
                If (m_frequencySearchCounter < 100) Then
                    m_frequencySearchCounter = m_frequencySearchCounter + 1
                    If Me.CentralFrequencySupported Then
                        ' With central frequency support, the enabled-channel count and check
                        ' depend on the channel bandwidth picked in cmbCBWValues; otherwise they
                        ' use the community alone.
                        config = Link.FrequencyManager.get_NumOfEnabledChannels(m_community, GetCBWIndex(cmbCBWValues.Text))
                    Else
                        config = Link.FrequencyManager.get_NumOfEnabledChannels(m_community)
                    End If

                    If config > 0 Then
                        Dim strCurrent, strMin, strMax As String
                        Dim ret As Integer = 0
                        strMin = udSpecific.Minimum.ToString
                        strMax = udSpecific.Maximum.ToString

                        ' Static keeps strPrevious across calls. It is set once, from the
                        ' control's value at the first call that reaches this line, and is updated
                        ' on every later pass.
                        Static strPrevious As String = udSpecific.Value.ToString

                        strCurrent = udSpecific.Value.ToString
                        ' Direction comes from String.Compare of the two value strings: previous
                        ' greater than current means the user moved down, and equal strings mean
                        ' nothing changed, so the search ends.
                        ret = String.Compare(strPrevious, strCurrent)
                        strPrevious = strCurrent

                        If ret > 0 Then 'Direction is down
                            upDirection = False
                        ElseIf ret = 0 Then
                            m_frequencySearchCounter = 0
                            Exit Sub
                        Else                   'Direction is up
                            upDirection = True
                        End If

                        If Me.CentralFrequencySupported Then
                            channelEnabled = Link.FrequencyManager.IsChannelEnabled(strCurrent, GetCBWIndex(cmbCBWValues.Text), Community)
                        Else
                            channelEnabled = Link.FrequencyManager.isChannelEnabled(strCurrent, Me.Community)
                        End If

                        ' A disabled value is stepped over: at the minimum it always goes up, at
                        ' the maximum always down, and otherwise it continues in the direction the
                        ' user was moving.
                        If channelEnabled = False Then
                            If strCurrent.Equals(strMin) Then
                                udSpecific.UpButton()
                            ElseIf strCurrent.Equals(strMax) Then
                                udSpecific.DownButton()
                            ElseIf upDirection Then
                                udSpecific.UpButton()
                            ElseIf Not upDirection Then
                                udSpecific.DownButton()
                            End If
                        Else
                            m_frequencySearchCounter = 0
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Add necessary handlers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub addHandlers()
        Try
            ' Detaching first makes repeated calls safe, since without it each call would attach a
            ' duplicate handler and events would fire more than once.
            removeHandlers()

            ' LinkManager is used here without a null check, unlike in removeHandlers; an
            ' exception stops the remaining handlers from attaching and is only logged.
            AddHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted


            ' Reflector, BRS and hot-standby handlers attach only when those objects exist. The
            ' BRS control exists only after loadHRSettings has created it for high-resolution
            ' products.
            If Not m_ODUReflectionObjRef Is Nothing Then
                AddHandler m_ODUReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler m_ODUReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            If Not m_ctlBRSConfig Is Nothing Then
                AddHandler m_ctlBRSConfig.Changed, AddressOf m_ctlBRSConfig_Changed
            End If

            If Not ctlHotStanby Is Nothing Then
                AddHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_Changed
            End If

            If Not Link.BLCLAdapter Is Nothing Then
                AddHandler Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remove added handlers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub removeHandlers()
        Try
            ' Each detach is guarded by its own null check, so the method can run before the
            ' objects exist, for instance on the first addHandlers call.
            If Not Link.LinkManager Is Nothing Then
                RemoveHandler Link.LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
            End If

            If Not m_ODUReflectionObjRef Is Nothing Then
                RemoveHandler m_ODUReflectionObjRef.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler m_ODUReflectionObjRef.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If

            If Not Link.BLCLAdapter Is Nothing Then
                RemoveHandler Link.BLCLAdapter.AsynchResponseUI, AddressOf AsynchResponseUIArrived
            End If

            If Not m_ctlBRSConfig Is Nothing Then
                RemoveHandler m_ctlBRSConfig.Changed, AddressOf m_ctlBRSConfig_Changed
            End If


            If Not ctlHotStanby Is Nothing Then
                RemoveHandler ctlHotStanby.Changed, AddressOf ctlHotStanby_Changed
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Delete MenuItem from Menu
    ''' </summary>
    ''' <param name="mniDeleteThis"></param>
    ''' <remarks></remarks>
    Public Sub DeleteMenuItem(ByRef mniDeleteThis As MenuItem)
        Try
            ' If the item is the only child of a parent MenuItem, the parent is removed too,
            ' recursively, climbing until an ancestor still has other items or the parent is not a
            ' MenuItem.
            If mniDeleteThis.Parent.MenuItems.Count = 1 And TypeOf mniDeleteThis.Parent Is MenuItem Then
                Dim oParentMenuItem As MenuItem = CType(mniDeleteThis.Parent, MenuItem)
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
                Me.DeleteMenuItem(oParentMenuItem)
            Else
                mniDeleteThis.Parent.MenuItems.Remove(mniDeleteThis)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remove added menus
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub removeMenus()
        Try
            Dim mnu As MenuItem
            Dim submnu As MenuItem

            If Not Me.Menu Is Nothing Then

                If Not Me.Menu.MenuItems Is Nothing Then

                    ' Always takes item 0 because removal shifts the rest down; the loop ends when
                    ' the collection is empty.
                    Do While Me.Menu.MenuItems.Count > 0
                        mnu = Me.Menu.MenuItems.Item(0)

                        Do While mnu.MenuItems.Count > 0
                            If Not mnu Is Nothing Then
                                submnu = mnu.MenuItems.Item(0)
                                If Not submnu Is Nothing Then
                                    ' Separator items ("-") are skipped when detaching handlers.
                                    ' Every submenu item is still removed from its parent and
                                    ' disposed.
                                    If Not submnu.Text = "-" Then
                                        RemoveHandler submnu.Click, AddressOf menuSelected
                                    End If
                                    mnu.MenuItems.Remove(submnu)
                                    submnu.Dispose()
                                End If
                            End If
                        Loop
                        Me.Menu.MenuItems.Remove(mnu)
                        RemoveHandler mnu.Click, AddressOf menuSelected
                        mnu.Dispose()
                    Loop
                    ' After all items are gone, the main menu is disposed and cleared, so a second
                    ' call finds Nothing and does nothing.
                    Me.Menu.Dispose()
                    Me.Menu = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns whether community unit is indoor unit
    ''' </summary>
    ''' <returns>True - Indoor ; False - outdoor</returns>
    ''' <remarks></remarks>
    Private Function IsIndoor(ByVal Community As eCommunityType) As Boolean
        Dim retValue As Boolean

        Try
            Dim objReflection As CODUReflectionObj = Nothing

            'Read ODU object reflection
            Select Case Me.m_community
                Case eCommunityType.LOCAL
                    objReflection = Link.LocalSiteReflector
                Case eCommunityType.REMOTE
                    objReflection = Link.RemoteSiteReflector
            End Select

            If m_productID Is Nothing OrElse objReflection Is Nothing OrElse objReflection.ODUObj Is Nothing OrElse objReflection.IDUObj Is Nothing Then
                Return False
            End If

            ' Indoor means "AIND" appears in the product inventory name, the ODU name or the IDU
            ' name. IndexOf here is case-sensitive, since Option Compare Text does not affect it.
            If m_productID.InventoryName.IndexOf("AIND") <> -1 OrElse _
                  objReflection.ODUObj.Name.IndexOf("AIND") <> -1 OrElse _
                  objReflection.IDUObj.Name.IndexOf("AIND") <> -1 Then
                retValue = True
            Else
                retValue = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

        Return retValue
    End Function


    ''' <summary>
    ''' Method returns operation mode from reflection object.
    ''' We manipulate here with return value. If OAM is master based on selected community
    ''' routine must return either master OAM or slave OAM.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function determineUnitOperationMode() As eUnitOperationStates
        Dim retValue As eUnitOperationStates
        Try
            Dim masterCommunity As eCommunityType
            Dim mode As eUnitOperationStates
            retValue = eUnitOperationStates.UNKNOWN
            ' MasterCommunityType tells which side is master when the reflector reports the
            ' combined master-slave state.
            masterCommunity = m_ODUReflectionObjRef.MasterCommunityType

            'We know that there is just one community enabled.
            mode = m_ODUReflectionObjRef.OperationMode

            ' Only MASTER_SLAVE is split by community: the form's community gets MASTER if it
            ' matches the master community, otherwise SLAVE. Every other mode is returned as
            ' reported.
            If mode = eUnitOperationStates.MASTER_SLAVE Then
                If m_community = masterCommunity Then
                    retValue = eUnitOperationStates.MASTER
                Else
                    retValue = eUnitOperationStates.SLAVE
                End If
            Else
                retValue = mode
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            retValue = WmuxCommonCS.GlobalConsts.eUnitOperationStates.UNKNOWN
        End Try

        Return retValue
    End Function


    ''' <summary>
    ''' Depending on status on IDU change available of HSS.
    ''' </summary>
    Private Sub UpdateHssPage()
        Try
            ' Swaps between the HSS tab and the not-supported tab only when the selected tab
            ' disagrees with HSSActive; m_hssTabPage records which of the two is in use.
            If Not hssSiteTabItemControl.HSSActive AndAlso ReferenceEquals(tabsSite.SelectedTab, tpHubSiteSync) Then
                tabsSite.SelectedTab = tpNotSupported
                m_hssTabPage = tpNotSupported
            ElseIf hssSiteTabItemControl.HSSActive AndAlso ReferenceEquals(tabsSite.SelectedTab, tpNotSupported) Then
                tabsSite.SelectedTab = tpHubSiteSync
                m_hssTabPage = tpHubSiteSync
                hssSiteTabItemControl.UpdateHssStateCombo()
            End If

            ' When HSS is available, the HSS tab is recorded and monitor controls are refreshed,
            ' even if the tab switch above did not happen.
            If hssSiteTabItemControl.IsHssAvailable Then
                m_hssTabPage = tpHubSiteSync
                hssSiteTabItemControl.UpdateMonitorControls()
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub SetFalseRadarMitigationTabVisibility()
        Try
            ' The false-radar node is removed unless the feature is enabled and the user is ADMIN;
            ' once removed, this method does not add it back.
            If Not falseRadarTabItemControl.IsFalseRadarEnabled OrElse Not Me.UserType = eUserType.ADMIN Then
                Me.RemoveNode(WmuxCommonCS.GlobalResource.ShortFalseRadarTitle)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    Private Sub loadMIRSettings()
        Try

            ' The MIR checkbox, up-down control and panel are shown or hidden together; values
            ' load only when shown, capped by getMIRCieling.
            If Not m_productID Is Nothing AndAlso m_productID.MIRSupported Then
                cbxMIR.Visible = True
                udSpecificMIR.Visible = True
                pnlMIR.Visible = True
                loadMIRValues(Me.getMIRCieling)
            Else
                cbxMIR.Visible = False
                udSpecificMIR.Visible = False
                pnlMIR.Visible = False
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    Private Sub loadHRSettings()
        Try
            ' High-resolution products swap the standard frequency group for a BRS configuration
            ' control placed at the same child index, so the panel keeps its docking order.
            If Not m_productID Is Nothing AndAlso m_productID.IsHighResolution Then
                Dim idx As Integer = 0
                m_ctlBRSConfig = New ctlBRSConfig
                m_ctlBRSConfig.ForeColor = System.Drawing.SystemColors.WindowText
                m_ctlBRSConfig.Dock = DockStyle.Fill
                m_ctlBRSConfig.Visible = True
                m_ctlBRSConfig.GroupText = WmuxCommonCS.GlobalResource.frmCnfgMilRTMsg_FreqParams

                'Find BRS control in parent control
                idx = pnlAirInterface.Controls.GetChildIndex(grpFrequency, False)

                'Add control
                pnlAirInterface.Controls.Add(m_ctlBRSConfig)

                'Initialize data
                InitHRData()

                'Remove old controls
                pnlAirInterface.Controls.Remove(grpFrequency)
                ' grpFrequency is disposed after it is taken out of the panel, so it cannot be
                ' reused or added back later.
                grpFrequency.Dispose()

                'Set control at position 
                pnlAirInterface.Controls.SetChildIndex(m_ctlBRSConfig, idx)
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

End Class
