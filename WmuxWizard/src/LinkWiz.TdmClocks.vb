Imports WmuxDALIntefaces
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalVariables
Imports WmuxCommonCS.GlobalMethods
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxMVCInterfaces
Imports WmuxDALCommon
Imports WmuxCommonCS
Imports BraveRo
Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

#Region "Module's members"

#Region "Communication SNMP"
#End Region

#Region "Community Type"
#End Region

#Region "TTC parameters"

    ' A flag that checks whether the user tried to change
    ' manually the TTC actual/desired state.

    ' TTC actual states

#End Region

#Region "TMCC parameters"

    ' TMCC available states
    ' TMCC desired state

    ' Length of TMCC desired state bit mask
#End Region

#End Region

#Region "Controls"
#End Region

#Region "Methods"

#Region "TTC methods"

    ''' <summary>
    ''' buildTTCListItems builds the list items of TTC state.
    ''' </summary>
    ''' <returns>True upon success, Flase otherwise</returns>
    ''' <remarks></remarks>
    Private Function buildTTCListItems() As Boolean
        Try

            Dim actualStateIndex As Integer
            Dim listItem As ListViewItem
            Dim localString As String = ""
            Dim remoteString As String = ""
            Dim subItem As ListViewItem.ListViewSubItem
            Dim ret As Boolean = False

            ' Get TDM TTC Available States
            Dim TTCAvailableStates As Integer = getTTCAvailableStates()

            ' Clear all the states.
            If TTCAvailableStates = 0 Then

                ' No rows are added. The Tag records "0" and the caller gets False.
                lstTTC.Tag = Convert.ToString(0)

                ' Failure
                ret = False

                ' If it's transparent only
            ElseIf TTCAvailableStates = 2 Then
                ' Create a new ListItem object

                listItem = New ListViewItem()
                listItem.Text = ""
                listItem.StateImageIndex = 0

                ' Create actual state subitem
                subItem = New ListViewItem.ListViewSubItem(listItem, TTC_STATE_TRANSPARENT)
                subItem = listItem.SubItems.Add(subItem)

                ' Create actual state subitem
                subItem = listItem.SubItems.Add(subItem)

                ' Rows are tagged with eTTCActualStates values. searchTTCItemState reads them as
                ' Integer and getMappedTxClockState reads them as desired-state numbers.
                listItem.Tag = eTTCActualStates.eTTCActualStateTransparent

                ' Add the item to the list
                listItem = lstTTC.Items.Add(listItem)

                ' Tag keeps, as text, the availability value of the layout that was built.
                lstTTC.Tag = Convert.ToString(2)

                ' Success
                ret = True

                ' If extended TCC
            ElseIf TTCAvailableStates = 62 Then

                ' Build all the states list
                For actualStateIndex = 0 To 4

                    ' Rows 1 to 4 pair each side with its mirror. Whichever side is loop timed or
                    ' internal, the other side is recovered.
                    listItem = New ListViewItem()
                    listItem.StateImageIndex = 0

                    ' Set the string
                    Select Case actualStateIndex
                        Case 0
                            localString = TTC_STATE_TRANSPARENT
                            remoteString = TTC_STATE_TRANSPARENT

                            listItem.Tag = eTTCActualStates.eTTCActualStateTransparent

                        Case 1
                            localString = TTC_STATE_LOOP_TIMED
                            remoteString = TTC_STATE_RECOVERED

                            listItem.Tag = eTTCActualStates.eTTCActualStateLocalLT

                        Case 2
                            localString = TTC_STATE_RECOVERED
                            remoteString = TTC_STATE_LOOP_TIMED

                            listItem.Tag = eTTCActualStates.eTTCActualStateRemoteLT

                        Case 3
                            localString = TTC_STATE_INTERNAL
                            remoteString = TTC_STATE_RECOVERED

                            listItem.Tag = eTTCActualStates.eTTCActualStateLocalInternal

                        Case 4
                            localString = TTC_STATE_RECOVERED
                            remoteString = TTC_STATE_INTERNAL

                            listItem.Tag = eTTCActualStates.eTTCActualStateRemoteInternal

                    End Select

                    ' Create actual state subitem
                    subItem = New ListViewItem.ListViewSubItem(listItem, localString)
                    subItem = listItem.SubItems.Add(subItem)

                    ' Create actual state subitem
                    subItem = New ListViewItem.ListViewSubItem(listItem, remoteString)
                    subItem = listItem.SubItems.Add(subItem)

                    ' Add the item to the list
                    listItem = lstTTC.Items.Add(listItem)

                Next

                lstTTC.Tag = Convert.ToString(62)

                ' Success
                ret = True
            Else
                ' Unrecognised availability values add no rows and leave the list's Tag as it was.
                ret = False
            End If

            Return ret

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' translateTTCActualState translates TTC actual state to TTC state according to TTC desired state
    ''' </summary>
    ''' <param name="p_actualState"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function translateTTCActualState(ByVal p_actualState As Integer) As Integer

        Try
            Dim ttcState As Integer
            Dim stateIndex As Integer = -1

            Dim itemChecked As Boolean = False

            ' Try to search the actual state
            stateIndex = searchTTCItemState(p_actualState)

            If stateIndex > -1 Then
                itemChecked = True

            Else
                itemChecked = False
            End If

            ' Try to search the current desired state.
            If Not itemChecked Then
                ' The desired state is searched only when the actual state has no row.
                ttcState = m_TTCDesiredState
                stateIndex = searchTTCItemState(ttcState)
            End If

            ' Gives the row index of the actual state, else the row of m_TTCDesiredState, else -1.
            ' The catch returns -2 instead.
            Return stateIndex

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -2
        End Try

    End Function

    ''' <summary>
    ''' searchTTCItemState searches for item in the listTTC list according to p_state
    ''' </summary>
    ''' <param name="p_state">TTC state</param>
    ''' <returns>index if found otherwise -1</returns>
    ''' <remarks></remarks>
    Private Function searchTTCItemState(ByVal p_state As Integer) As Integer
        Try

            Dim stateIndex As Integer = -1

            Dim itemIndex As Integer
            Dim item As ListViewItem

            Dim itemActualState As Integer

            For itemIndex = 0 To lstTTC.Items.Count - 1

                item = lstTTC.Items(itemIndex)
                ' Tags are read as Integer, and a row tagged -1 is never matched.
                itemActualState = CType(item.Tag, Integer)

                If Not itemActualState = -1 Then

                    ' If actual state found then check the item
                    If itemActualState = p_state Then
                        ' A match also sets m_TTCItemManuallyChecked and moves
                        ' lstTTC.CurrentState, so this search changes the selection and the flag
                        ' even when nobody clicked.
                        m_TTCItemManuallyChecked = True

                        ' Set focused  
                        lstTTC.CurrentState = itemIndex

                        stateIndex = itemIndex
                        Exit For
                    End If

                End If

            Next

            Return stateIndex

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return -2
        End Try

    End Function

    ''' <summary>
    ''' getOppositeTTCActualState in master-slave systems, in remote site
    ''' we need to reverse the actual state of the TTC.
    ''' </summary>
    ''' <param name="p_TTCState">TTC state</param>
    ''' <returns>The state.</returns>
    ''' <remarks></remarks>
    Private Function getOppositeTTCActualState(ByVal p_TTCState As eTTCActualStates) As eTTCActualStates
        Try
            ' Local and remote are swapped. Applying the swap twice returns the input.
            Select Case p_TTCState
                Case eTTCActualStates.eTTCActualStateTransparent
                    Return eTTCActualStates.eTTCActualStateTransparent

                Case eTTCActualStates.eTTCActualStateLocalLT
                    Return eTTCActualStates.eTTCActualStateRemoteLT

                Case eTTCActualStates.eTTCActualStateRemoteLT
                    Return eTTCActualStates.eTTCActualStateLocalLT

                Case eTTCActualStates.eTTCActualStateLocalInternal
                    Return eTTCActualStates.eTTCActualStateRemoteInternal

                Case eTTCActualStates.eTTCActualStateRemoteInternal
                    Return eTTCActualStates.eTTCActualStateLocalInternal

                ' Unknown values, such as not available, pass through unchanged. The desired-state
                ' version turns them into transparent instead.
                Case Else
                    Return p_TTCState

            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eTTCActualStates.eTTCActualStateTransparent
        End Try

    End Function

    ''' <summary>
    ''' getOppositeTTCDesiredState in master-slave systems, in remote site
    ''' we need to reverse the desired state of the TTC.
    ''' </summary>
    ''' <param name="p_TTCState">TTC state</param>
    ''' <returns>The state.</returns>
    ''' <remarks></remarks>
    Private Function getOppositeTTCDesiredState(ByVal p_TTCState As eTTCDesiredStates) As eTTCDesiredStates
        Try
            Select Case p_TTCState
                Case eTTCDesiredStates.eTTCDesiredStateTransparent
                    Return eTTCDesiredStates.eTTCDesiredStateTransparent

                Case eTTCDesiredStates.eTTCDesiredStateLocalLT
                    Return eTTCDesiredStates.eTTCDesiredStateRemoteLT

                Case eTTCDesiredStates.eTTCDesiredStateRemoteLT
                    Return eTTCDesiredStates.eTTCDesiredStateLocalLT

                Case eTTCDesiredStates.eTTCDesiredStateLocalInternal
                    Return eTTCDesiredStates.eTTCDesiredStateRemoteInternal

                Case eTTCDesiredStates.eTTCDesiredStateRemoteInternal
                    Return eTTCDesiredStates.eTTCDesiredStateLocalInternal

                ' Unknown values collapse to transparent, so the result is always one of the five
                ' listed states.
                Case Else
                    Return eTTCDesiredStates.eTTCDesiredStateTransparent

            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eTTCDesiredStates.eTTCDesiredStateTransparent
        End Try

    End Function

    ''' <summary>
    ''' setTxClock configures TTC tx clock in the CO.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function setTxClock() As Boolean
        Try

            Dim variable As String
            Dim ret As Boolean = False
            Dim vars As Generic.List(Of String) = New List(Of String)
            Dim ttcState As eTTCDesiredStates
            ttcState = getMappedTxClockState()

            variable = "winlink1000IduTdmTxClockDesiredState" & "|0|" & _
                Convert.ToString(ttcState)
            ' Entries have the form name|0|value, and SynchSet passes them on unchanged in
            ' Variables.
            vars.Add(variable)
            ret = SynchSet(vars, Community)
            Return ret

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' getMappedTxClockState get the compatible Txclock selected value
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getMappedTxClockState() As eTTCDesiredStates
        Try
            ' CurrentState indexes lstTTC.Items. An out-of-range index throws, and the catch below
            ' handles it.
            Dim item As ListViewItem = lstTTC.Items(lstTTC.CurrentState)
            ' The row Tag holds an eTTCActualStates value but is converted by number into
            ' eTTCDesiredStates. Each row's actual-state number must therefore equal the matching
            ' desired-state number, otherwise the row is written as transparent.
            Dim ttcState As String = CType(item.Tag, String)
            Dim TxClockState As eTTCDesiredStates = convertTTCStrToDesiredState(ttcState)

            If Community = eCommunityType.eMasterCom Then
                Return TxClockState
            ElseIf Community = eCommunityType.eSlaveCom Then
                Dim newTxClockState As eTTCDesiredStates = getOppositeTTCDesiredState(TxClockState)
                Return newTxClockState
            End If
            ' When Community is neither master nor slave, or an exception was caught, the function
            ' ends without a Return and yields the enum's zero value.
            Exit Function
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' convertTTCStrToDesiredState
    ''' </summary>
    ''' <param name="p_state"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function convertTTCStrToDesiredState(ByVal p_state As String) As eTTCDesiredStates
        Try

            Dim TTCDS As eTTCDesiredStates
            TTCDS = eTTCDesiredStates.eTTCDesiredStateTransparent

            If Not p_state Is Nothing AndAlso _
               Not p_state.Equals("") AndAlso _
               IsNumeric(p_state) Then
                ' IsNumeric also accepts text such as "1.5", which Convert.ToInt32 rejects with an
                ' exception. The catch then returns transparent too, so every unusable input ends
                ' as transparent.
                Select Case Convert.ToInt32(p_state)

                    Case eTTCDesiredStates.eTTCDesiredStateTransparent
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateTransparent

                    Case eTTCDesiredStates.eTTCDesiredStateLocalLT
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateLocalLT

                    Case eTTCDesiredStates.eTTCDesiredStateRemoteLT
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateRemoteLT

                    Case eTTCDesiredStates.eTTCDesiredStateLocalInternal
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateLocalInternal

                    Case eTTCDesiredStates.eTTCDesiredStateRemoteInternal
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateRemoteInternal

                    Case Else
                        TTCDS = eTTCDesiredStates.eTTCDesiredStateTransparent

                End Select
            End If

            Return TTCDS

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eTTCDesiredStates.eTTCDesiredStateTransparent
        End Try

    End Function

    ''' <summary>
    ''' getTTCAvailableStates gets TTC available states from the TDM object
    ''' </summary>
    ''' <returns>TTC available state</returns>
    ''' <remarks></remarks>
    Private Function getTTCAvailableStates() As Integer
        Try
            Dim tempValue As Integer
            tempValue = MasterSiteReflector.TdmParamsData.TxClockAvailable

            ' Nothing equals 0 for an Integer, so a missing value stays 0 and buildTTCListItems
            ' adds no rows.
            If tempValue = Nothing Then
                tempValue = 0
            End If

            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' getTTCActualState gets TTC actual state from the TDM object
    ''' </summary>
    ''' <returns>TTC actual state</returns>
    ''' <remarks></remarks>
    Private Function getTTCActualState() As eTTCActualStates
        Try

            Dim tempValue As eTTCActualStates
            tempValue = CType(MasterSiteReflector.TdmParamsData.TxClockActual, eTTCActualStates)

            ' in master-slave systems, in local site
            ' we need to reverse the actual state of the TTC.
            If LocalSiteReflector.MasterCommunityType = eCommunityType.eRemoteSiteCommunityType Then
                ' Reading swaps the state on a slave site, and getMappedTxClockState swaps again
                ' when writing with the slave community. Both swaps are their own inverse, so when
                ' the two community checks agree an unchanged row writes back what the device
                ' reported.
                tempValue = getOppositeTTCActualState(tempValue)

            End If

            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eTTCActualStates.eTTCActualStateNotAvailable
        End Try

    End Function

    ''' <summary>
    ''' getTTCDesiredState gets TTC desired state from the TDM object
    ''' </summary>
    ''' <returns>TTC desired state</returns>
    ''' <remarks></remarks>
    Private Function getTTCDesiredState() As eTTCDesiredStates
        Try

            Dim tempValue As eTTCDesiredStates
            tempValue = CType(MasterSiteReflector.TdmParamsData.TxClockDesired, eTTCDesiredStates)

            ' in master-slave systems, in local site
            ' we need to reverse the desired state of the TTC.
            If LocalSiteReflector.MasterCommunityType = eCommunityType.eRemoteSiteCommunityType Then
                tempValue = getOppositeTTCDesiredState(tempValue)

            End If

            ' Success
            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return eTTCDesiredStates.eTTCDesiredStateTransparent
        End Try

    End Function

#End Region

    ''' <summary>
    ''' setServiceParams configures services params in the CO.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function setServiceParams() As Boolean
        Try

            Dim success As Boolean = False
            Dim ARAServicesID As String
            Dim ARAServicesValue As Integer

            ' When ARASupported is False, ARAServicesValue stays 0 and the ID stays empty.
            ARAServicesID = String.Empty

            ' if the user choose services, get the service id ARAServicesID and its value
            If ARASupported Then
                ARAServicesID = cbxARAServices.Text
                ARAServicesValue = getARAServicesSelectedValue()
            End If

            ' if we're not in no domain state
            If Not ARAServicesID Is Nothing AndAlso _
                Not ARAServicesID.Equals("") AndAlso _
                                Not ARAServicesID.Equals(WmuxNone) Then

                ' set services number
                SlaveSiteReflector.DesiredTrunks = ARAServicesValue
                ' Both units receive the same trunk count, with the slave written first.
                MasterSiteReflector.DesiredTrunks = ARAServicesValue

                ' set channel activate state
                success = SlaveSiteReflector.setObjData()

                ' And does not short-circuit, so the master is written even when the slave write
                ' failed. success is True only if both writes succeeded.
                success = success And MasterSiteReflector.setObjData()
            ElseIf ARAServicesID.Equals(WmuxNone) Then

                ' With WmuxNone no trunk count is written, but the flow still goes on to
                ' moveToNormalMode.
                success = True
            End If

            ' InterruptServices runs whatever moveToNormalMode returns. When the writes failed,
            ' nothing is moved and only the failure notification runs.
            If success Then
                ' we need to move IDU to normal state
                success = moveToNormalMode(ARAServicesValue)

                ' interrupt any services ABN will show ABN relating services
                Me.InterruptServices()
            Else
                Me.OperationFailedNotification()
            End If

            Return success

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' SynchSet configures CO system data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SynchSet(ByRef p_variables As Generic.List(Of String), ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Try

            ' Nothing is sent without an adapter or with an empty list. Both cases report False,
            ' the same as a device error.
            If m_BLCLAdapter Is Nothing Then
                Return False
            End If
            If p_variables Is Nothing OrElse p_variables.Count <= 0 Then
                Return False
            End If
            ' create command args
            Dim bluCmdArgs As New SSNMPCommunication()
            bluCmdArgs.BLType = -1
            bluCmdArgs.Variables = p_variables
            ' All entries go out in one SetData call, and only eNoError counts as success.
            bluCmdArgs.CommunityType = p_community
            Dim returnValue As GlobalConsts.ErrorStatusSNMP
            ' send command and get response
            returnValue = m_BLCLAdapter.SetData(bluCmdArgs)
            ' positive acknowledgment
            Return (returnValue = GlobalConsts.ErrorStatusSNMP.eNoError)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

#Region "TMCC Methods"
    ''' <summary>
    ''' isTDMParamsNeedToBeSet checks if there is a need to set the TDM parameters.
    ''' </summary>
    ''' <returns>True if any of the TDM parameters changed, False otherwise.</returns>
    ''' <remarks></remarks>
    Private Function isTDMParamsNeedToBeSet() As Boolean
        Try
            Dim ret As Boolean
            Dim retVal As Boolean
            ret = False
            ' Besides dirty controls, a set is also needed when the stored actual and desired TTC
            ' states differ by number, even if the user changed nothing.
            retVal = False
            ' Check if ARA Services combo box has been changed
            If ARASupported Then
                retVal = cbxARAServices.IsDirty
            End If
            ' Check if Trunk Jitter buffer config  has been changed
            If TDMJBSupported AndAlso (nudJBSizeLocal.IsDirty OrElse nudJBSizeRemote.IsDirty) Then
                retVal = True
            End If
            ' Check if line code or TTC desired state has been changed
            If retVal OrElse rbtLineCode3.IsDirty OrElse lstTTC.IsDirty OrElse _
                                        (Convert.ToInt32(m_TTCActualState) <> Convert.ToInt32(m_TTCDesiredState)) OrElse _
                                        cbxTMCCDesiredState.IsDirty Then
                ret = True
            End If
            Return ret
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' buildTMCCView builds TMCC combobox view for GBM device according to available states
    ''' </summary>
    ''' <returns>True in case of success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function buildTMCCView() As Boolean

        Try

            Dim ret As Boolean = False
            Dim actualStateStr As String = ""
            Dim actualState As eTMCCActualStates = eTMCCActualStates.eTMCCActualStateNotAvailable
            Dim ret2 As Integer
            Dim desiredStateIDX As Integer
            Dim Avilable As Integer
            ' Get the actual state
            ret2 = getTMCCActualState()
            ' Get the desired state
            desiredStateIDX = getTMCCDesiredState()

            ' Get TDM TMCC Available States
            Avilable = getTMCCAvailableStates()

            ' Set the TMCC actual state
            actualState = CType(ret2, eTMCCActualStates)
            ' Device values outside eTMCCActualStates are shown as not available, so
            ' getTMCCActualStateStr only sees defined values.
            If Not [Enum].IsDefined(GetType(eTMCCActualStates), actualState) Then
                actualState = eTMCCActualStates.eTMCCActualStateNotAvailable
            End If
            ' Only this exact combination switches to the single-label layout. The combo is not
            ' built there and the desired state is not shown.
            If (Avilable = 1 AndAlso actualState = eTMCCActualStates.eTMCCActualStateMultiClock) Then
                Return buildTMCCView2000()
            Else
                ' TMCC state label update
                actualStateStr = getTMCCActualStateStr(actualState)
                ret = buildTMCCComboItemsList(Avilable, desiredStateIDX)
                ' Look 'n' Feel
                lblTMCCActualState.Font = New Font(TTC_FONT_NAME, TTC_FONT_NORMAL_SIZE, FontStyle.Regular, GraphicsUnit.Point, 0)

                'Set the label after the list was updated and after that we update the CheckChange() operation
                If Not actualStateStr Is Nothing AndAlso _
                                    Not actualStateStr.Equals("") Then
                    lblTMCCActualState.Text = actualStateStr
                Else

                    ' Set TMCC actual state label
                    lblTMCCActualState.Text = TMCC_STATE_NOT_AVAILABLE
                End If
                lblTMCCActualState.NotificatinIcon = eNotifyIcon.eNoIcon

                ' Success
                Return ret
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try

    End Function

    Private Function buildTMCCView2000() As Boolean
        Try
            cbxTMCCDesiredState.Visible = False
            lblTMCCActualTitle.Visible = False
            lblTMCCDesiredTitle.Visible = False
            ' The += widens the label again on every call, so this layout must be applied at most
            ' once per form.
            lblTMCCActualState.Width += cbxTMCCDesiredState.Width
            lblTMCCActualState.TextAlign = ContentAlignment.MiddleLeft
            lblTMCCActualState.Text = TMCC_STATE_MULTI_CLOCK
            lblTMCCActualState.NotificatinIcon = eNotifyIcon.eDanger
            lblTMCCActualState.BorderStyle = BorderStyle.None
            lblTMCCActualState.Top = 20
            lblTMCCActualState.Left = 20
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' getTMCCActualState gets TMCC actual state from the TDM object
    ''' </summary>
    ''' <returns>TMCC actual state as sent from the CO, if fail then 1 is returned which
    ''' represent not-available value.</returns>
    ''' <remarks></remarks>
    Private Function getTMCCActualState() As Integer
        Try

            Dim tempValue As Integer
            tempValue = MasterSiteReflector.TdmParamsData.MasterClockActual

            ' 0 (also what Nothing means for an Integer) becomes 1, the same value the catch
            ' returns.
            If tempValue = Nothing OrElse _
                tempValue = 0 Then
                tempValue = 1
            End If

            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' getTMCCDesiredState gets TMCC desired state from the TDM object
    ''' </summary>
    ''' <returns>TMCC desired state as sent from the CO, if fail then 2 is returned which
    ''' represents automatic.</returns>
    ''' <remarks></remarks>
    Private Function getTMCCDesiredState() As Integer
        Try
            Dim tempValue As Integer
            tempValue = MasterSiteReflector.TdmParamsData.MasterClockDesired

            ' 0 (also what Nothing means for an Integer) becomes 2, the same value the catch
            ' returns.
            If tempValue = Nothing OrElse _
                tempValue = 0 Then
                tempValue = 2
            End If

            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' getTMCCAvailableStates gets TMCC available states from the TDM object
    ''' </summary>
    ''' <returns>TMCC available states as sent from the CO, if fail then 2 is returned which
    ''' represents automatic available only.</returns>
    ''' <remarks></remarks>
    Private Function getTMCCAvailableStates() As Integer
        Try

            Dim tempValue As Integer
            tempValue = MasterSiteReflector.TdmParamsData.MasterClockAvailable

            ' A reported 0 (also the value Nothing has for an Integer) becomes 2. Bit 1 alone maps
            ' to actualMaxNumber 2, which buildTMCCComboItemsList shows as automatic.
            If tempValue = Nothing OrElse _
                tempValue = 0 Then
                tempValue = 2
            End If

            Return tempValue

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return 2
        End Try
    End Function

    ''' <summary>
    ''' buildTMCCComboItemsList builds TMCC combobox list items according to available states
    ''' </summary>
    ''' <param name="p_availableStates">availble states</param>
    ''' <param name="p_desiredState">desired state as sent from the CO</param>
    ''' <returns>True if success, False otherwise</returns>
    ''' <remarks></remarks>
    Private Function buildTMCCComboItemsList(ByVal p_availableStates As Integer, _
                                                         ByVal p_desiredState As Integer _
                                                          ) As Boolean
        Try

            Dim maxNumber As Integer
            Dim actualMaxNumber As Integer = 0
            Dim typeListIndex As Integer
            Dim itemIndex As Integer
            Dim positionBitMaskIndex As Integer = 0
            Dim ret As Boolean = False
            Dim ARAServicesID As String = ""
            Dim ARAServicesValue As Integer
            Dim tempvalue As Integer = 0
            Dim NumOfSelectedTrunks As Integer = 0
            ' Get the number of selected radio buttons
            NumOfSelectedTrunks = getNumberOfSelectedTrunks()
            ' Returns before the combo is cleared, so with no selected trunks it keeps its
            ' previous items.
            If NumOfSelectedTrunks <= 0 Then Return ret

            If Not IsNumeric(p_availableStates) Then Return ret

            ' if a service is selected in the combobox, get it's id ARAServicesID
            If ARASupported Then

                ARAServicesValue = getARAServicesSelectedValue()

                ARAServicesID = ARAServicesValue.ToString()
            End If

            If ARAServicesID Is Nothing Then
                Return ret
            End If

            ' calculate TMCC max status
            maxNumber = Convert.ToInt32(p_availableStates)

            ' clean combobox item list
            If Not cbxTMCCDesiredState.Items Is Nothing AndAlso _
                    cbxTMCCDesiredState.Items.Count > 0 Then
                cbxTMCCDesiredState.Items.Clear()

            End If

            ' convert from max number to bitmask index
            For positionBitMaskIndex = 0 To TMCC_BITMASK_LENGTH

                ' look for bit 1 in max number
                tempvalue = Math.Floor(maxNumber / (2 ^ (32 - positionBitMaskIndex - 1)))

                ' if bit = 1
                If tempvalue = 1 Then

                    ' convert from mask index to max number         
                    actualMaxNumber = 32 - positionBitMaskIndex

                    ' decrement max number value
                    maxNumber = CInt(maxNumber - 2 ^ (32 - positionBitMaskIndex - 1))

                    ' insert new combobox data according to actual max number
                    Select Case actualMaxNumber

                            ' automatic (1)
                        Case 2
                            ' Bits are scanned from 31 down to 0, and actualMaxNumber is the bit
                            ' position plus one. So bit 1 is automatic, bit 2 is trunk one, and so
                            ' on up to bit 5 for trunk four. Each match is inserted at index 0, so
                            ' the lowest bit ends up first. Example: 30 (bits 1 to 4) with three
                            ' selected trunks gives automatic, trunk one, trunk two, trunk three.
                            ' With one selected trunk it gives only automatic and trunk one.
                            cbxTMCCDesiredState.Items.Insert(0, TMCC_STATE_AUTOMATIC)

                            ' trunk one (2)
                        Case 3
                            cbxTMCCDesiredState.Items.Insert(0, TMCC_STATE_TRUNK_ONE)

                            ' trunk two (3)
                        Case 4
                            ' Trunk entries beyond the number of selected trunks are left out even
                            ' when the device offers them.
                            If NumOfSelectedTrunks > 1 Then
                                cbxTMCCDesiredState.Items.Insert(0, TMCC_STATE_TRUNK_TWO)

                            End If

                            ' trunk three (4)
                        Case 5
                            If NumOfSelectedTrunks > 2 Then
                                cbxTMCCDesiredState.Items.Insert(0, TMCC_STATE_TRUNK_THREE)

                            End If

                            ' trunk four (5)
                        Case 6
                            If NumOfSelectedTrunks > 3 Then
                                cbxTMCCDesiredState.Items.Insert(0, TMCC_STATE_TRUNK_FOUR)
                            End If

                    End Select
                End If

            Next

            'select the value in the combo
            If Not cbxTMCCDesiredState.Items Is Nothing AndAlso _
                 cbxTMCCDesiredState.Items.Count > 0 Then

                ' True only when at least one entry was added.
                ret = True
            End If

            ' Runs even when the combo ended up empty.
            selectTMCCDesiredState(p_desiredState)

            ' Success
            Return ret

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' setTMCCDesiredState configures TMCC desired state in the CO.
    ''' </summary>
    ''' <returns>True if success, otherwise False</returns>
    ''' <remarks></remarks>
    Private Function setTMCCDesiredState() As Boolean
        Try

            Dim ret As Boolean = False
            Dim variable As String
            Dim valueStr As String = ""
            Dim vars As Generic.List(Of String) = New List(Of String)

            ' TMCC combobox
            valueStr = cbxTMCCDesiredState.Text
            valueStr = Convert.ToString(convertTMCCDisplayStrToDesiredState(valueStr))

            variable = "winlink1000IduTdmMasterClockDesired" & "|0|" & _
                        valueStr
            vars.Add(variable)

            ' Written with the same community as the TTC state but, unlike setTxClock, with no
            ' master/slave swap.
            ret = SynchSet(vars, Community)

            ' Success
            Return ret

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

#End Region

#End Region 'Methods

End Class
