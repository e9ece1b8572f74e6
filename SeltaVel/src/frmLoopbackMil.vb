' The form shows and sets the TDM loopback mode of each trunk on the local and remote ends of the
' link over SNMP. The constructor sizes the form to the trunk count, labels the trunks E1 or T1
' and reads the current settings for the local end and then the remote end through
' LoadLinkParameters and UpdateView. It may also lock one trunk-1 selector while TDM backup is
' active. On OK, ValidateTrunk checks each local/remote pair, and only if every pair passes does
' SetParams send the local and then the remote settings; LBStateToInternal and LBInternalToState
' translate between SNMP values 1, 3 and 4 and the selector enum.
Option Compare Text

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo

Public Class frmLoopbackMil

    ''' <summary>
    ''' Set to True only in the Load handler, so any selection-change events raised during
    ''' construction, such as while LoadLinkParameters fills the selectors, do not run the
    ''' error-clearing code.
    ''' </summary>
    Private m_bLoaded As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            Call UIMethods.ApplyCultureToForm(Me)

            ' Add any initialization after the InitializeComponent() call.

            If (Link.LinkManager.MaximalService <= 0) Then
                ' A MaximalService of zero or less disposes the form and skips all further setup,
                ' so no SNMP reads are made.
                Me.Dispose(True)
                Exit Sub
            End If

            ' Each trunk below four hides one more panel and takes one panel height off the base
            ' height of 300; for example, two trunks with a 40-pixel panel give 300 - 40 * 2 =
            ' 220. A count of -1 or 0 disposes the form, and any other value leaves the designer
            ' height and panels unchanged.
            Select Case Link.BasicDataObj.CurrentTrunksNbr
                Case -1, 0
                    Me.Dispose(True)

                Case 1
                    pnlFirst.Visible = True
                    Height = 300 - pnlFirst.Height * 3

                Case 2
                    pnlFirst.Visible = True
                    pnlSecond.Visible = True
                    Height = 300 - pnlFirst.Height * 2

                Case 3
                    pnlFirst.Visible = True
                    pnlSecond.Visible = True
                    pnlThird.Visible = True
                    Height = 300 - pnlFirst.Height

                Case 4
                    pnlFirst.Visible = True
                    pnlSecond.Visible = True
                    pnlThird.Visible = True
                    pnlFourth.Visible = True
                    Height = 300
            End Select

            ' Fills the local and remote headers from the site reflector names, passing the
            ' tooltip and the default name constant to SetSiteName.
            GlobalMethods.SetSiteName(Link.LocalSiteReflector.Name, lblLocal, ToolTip1, GlobalConsts.LOCAL_SITE_NAME)
            GlobalMethods.SetSiteName(Link.RemoteSiteReflector.Name, lblRemote, ToolTip1, GlobalConsts.REMOTE_SITE_NAME)

            ' Trunk types other than E1 and T1 keep the label text set in the designer.
            Select Case Link.LocalSiteReflector.IDUObj.TrunksType
                Case GlobalConsts.eTrunksType.E1
                    lblFirst.Text = "1st E1"
                    lblSecond.Text = "2nd E1"
                    lblThird.Text = "3rd E1"
                    lblFourth.Text = "4th E1"

                Case GlobalConsts.eTrunksType.T1
                    lblFirst.Text = "1st T1"
                    lblSecond.Text = "2nd T1"
                    lblThird.Text = "3rd T1"
                    lblFourth.Text = "4th T1"

            End Select
            ' The current loopback state is loaded before the TDM backup check, so a selector
            ' disabled below still shows the value read from the unit.
            LoadLinkParameters()
            ' The check needs cascade support on both ends, TDM backup support, and a trunk-1
            ' backup mode that is not independent. The side whose trunk-1 selector is locked
            ' depends on which end is master and on the mode. With the local end as master, Line
            ' mode locks the local selector and any other mode locks the remote one; with the
            ' remote end as master, this is reversed.
            If Link.LocalProductId.CascadedSupported AndAlso Link.RemoteProductId.CascadedSupported Then
                If TDMBackupSupported Then
                    If Link.LocalMonitor.TDMBackupState(1).TDMBackupLinkMode <> CTDMBackupState.eTDMBackupLinks.eIndependent Then
                        If (Link.LocalSiteReflector.MasterCommunityType = GlobalConsts.eCommunityType.LOCAL_COMMUNITY) Then
                            If (Link.LocalMonitor.TDMBackupState(1).TDMBackupLinkMode = CTDMBackupState.eTDMBackupLinks.eLine) Then
                                Me.lbLTrunk1.Enabled = False
                            Else
                                Me.lbRTrunk1.Enabled = False
                            End If
                        Else
                            If (Link.LocalMonitor.TDMBackupState(1).TDMBackupLinkMode = CTDMBackupState.eTDMBackupLinks.eLine) Then
                                Me.lbRTrunk1.Enabled = False
                            Else
                                Me.lbLTrunk1.Enabled = False
                            End If
                        End If
                        lblNotification.Visible = True
                        Me.lblNotification.Text = GlobalResource.frmLoopbackMilMsg_ConfigUnavailable
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure here is only logged, so the form can still open with some panels, labels
            ' or values not set.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one "name|index|value" entry per trunk for the chosen end, with a zero-based index
    ''' and the SNMP value from LBInternalToState. For example, trunk 2 set to eLBInt gives
    ''' "winlink1000IduTdmLoopbackConfig|1|3". The list is sent through SetDataAsynch, so the method
    ''' returns without waiting for the device to reply.
    ''' </summary>
    Private Function SetParams(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType) As Boolean
        Dim Variables As New List(Of String)
        Dim SNMPComm As SSNMPCommunication

        Try
            Select Case Community
                Case GlobalConsts.eCommunityType.LOCAL_COMMUNITY
                    For i As Integer = 1 To WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr
                        Select Case i
                            Case 1
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbLTrunk1.Loopback)))
                            Case 2
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbLTrunk2.Loopback)))
                            Case 3
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbLTrunk3.Loopback)))
                            Case 4
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbLTrunk4.Loopback)))

                        End Select
                    Next

                Case GlobalConsts.eCommunityType.REMOTE_COMMUNITY

                    For i As Integer = 1 To WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr
                        Select Case i
                            Case 1
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbRTrunk1.Loopback)))
                            Case 2
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbRTrunk2.Loopback)))
                            Case 3
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbRTrunk3.Loopback)))
                            Case 4
                                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i - 1) & "|" & CStr(LBInternalToState(lbRTrunk4.Loopback)))

                        End Select
                    Next

            End Select

            ' The request carries the community, the query stage and the business-logic type along
            ' with the variable list, and the adapter receives all of them in one object.
            SNMPComm = New SSNMPCommunication
            SNMPComm.Variables = Variables
            SNMPComm.CommunityType = Community
            SNMPComm.QueryStage = GlobalConsts.eQueryStages.WrapperCurrentLock
            SNMPComm.BLType = GlobalConsts.eBusinessLogicTypes.CLEAR_LOOPBACK
            WmuxBusinessLogic.Link.BLCLAdapter.SetDataAsynch(SNMPComm)

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Picks the four local or remote selectors, then sets each one from the returned variables.
    ''' The target selector is chosen by the last character of the variable ID, not by its position
    ''' in the list, so an ID ending in "2" sets the third selector whatever order the results come
    ''' in.
    ''' </summary>
    Private Sub UpdateView(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal Variables As SNMPVariables)
        Dim lbFirst As WmLoopbackSelect = Nothing

        Dim lb As WmLoopbackSelect = Nothing
        Dim lbThird As WmLoopbackSelect = Nothing
        Dim lbFourth As WmLoopbackSelect = Nothing

        Try
            Select Case Community
                Case GlobalConsts.eCommunityType.LOCAL_COMMUNITY
                    lbFirst = lbLTrunk1
                    lb = lbLTrunk2
                    lbThird = lbLTrunk3
                    lbFourth = lbLTrunk4

                Case GlobalConsts.eCommunityType.REMOTE_COMMUNITY
                    lbFirst = lbRTrunk1
                    lb = lbRTrunk2
                    lbThird = lbRTrunk3
                    lbFourth = lbRTrunk4

            End Select

            ' Reads exactly CurrentTrunksNbr items. If fewer are returned, Item throws and the
            ' exception is logged, leaving the remaining selectors unchanged.
            For i As Integer = 0 To WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr - 1
                If (Variables.Item(i).Name = "winlink1000IduTdmLoopbackConfig") Then
                    ' Only IDs whose last character is 0 to 3 match. Any other ID is ignored, and
                    ' its selector is left unchanged.
                    Select Case Variables.Item(i).ID.Substring(Variables.Item(i).ID.Length - 1)
                        Case "0"
                            lbFirst.Loopback = LBStateToInternal(Convert.ToInt32(Variables.Item(i).Value))
                        Case "1"
                            lb.Loopback = LBStateToInternal(Convert.ToInt32(Variables.Item(i).Value))
                        Case "2"
                            lbThird.Loopback = LBStateToInternal(Convert.ToInt32(Variables.Item(i).Value))
                        Case "3"
                            lbFourth.Loopback = LBStateToInternal(Convert.ToInt32(Variables.Item(i).Value))

                    End Select
                End If
            Next i


        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the SNMP values 1, 3 and 4 to None, Internal and External. Any other value matches no
    ''' case, so the function returns the enum's zero value.
    ''' </summary>
    Private Function LBStateToInternal(ByVal value As Integer) As WmLoopbackSelect.eLoopback

        Try
            Select Case value
                Case 1
                    Return WmLoopbackSelect.eLoopback.eLBNone
                Case 3
                    Return WmLoopbackSelect.eLoopback.eLBInt
                Case 4
                    Return WmLoopbackSelect.eLoopback.eLBExt
            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function ' LBStateToInternal


    ''' <summary>
    ''' Inverse of LBStateToInternal, mapping None, Internal and External to 1, 3 and 4. Any other
    ''' enum value returns 0.
    ''' </summary>
    Private Function LBInternalToState(ByVal value As WmLoopbackSelect.eLoopback) As Integer

        Try
            Select Case value
                Case WmLoopbackSelect.eLoopback.eLBNone
                    Return 1
                Case WmLoopbackSelect.eLoopback.eLBInt
                    Return 3
                Case WmLoopbackSelect.eLoopback.eLBExt
                    Return 4

            End Select

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function ' LBInternalToState


    ''' <summary>
    ''' Requests "name|index" entries with no value part for indexes 0 through CurrentTrunksNbr - 1,
    ''' using the same list for both ends. The remote end is queried only when the local read
    ''' reports SUCCESS, so a failed local read leaves both sets of selectors at their designer
    ''' state.
    ''' </summary>
    Private Function LoadLinkParameters() As Boolean

        Try
            Dim Variables As New Generic.List(Of String)
            Dim Vars As SNMPVariables = Nothing

            For i As Integer = 0 To CInt((WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr - 1))
                Variables.Add("winlink1000IduTdmLoopbackConfig|" & CStr(i))
            Next

            If (WmuxBusinessLogic.Link.BLCLAdapter.GetData(Variables, GlobalConsts.eCommunityType.LOCAL_COMMUNITY, GlobalConsts.eBusinessLogicTypes.UNDEFINED, Vars) = GlobalConsts.ErrorStatusSNMP.SUCCESS) Then
                UpdateView(GlobalConsts.eCommunityType.LOCAL_COMMUNITY, Vars)
                ' Empties the result collection before it is passed to the remote query, so
                ' UpdateView reads only remote entries.
                Vars.Clear()
                If (WmuxBusinessLogic.Link.BLCLAdapter.GetData(Variables, GlobalConsts.eCommunityType.REMOTE_COMMUNITY, GlobalConsts.eBusinessLogicTypes.UNDEFINED, Vars) = GlobalConsts.ErrorStatusSNMP.SUCCESS) Then
                    UpdateView(GlobalConsts.eCommunityType.REMOTE_COMMUNITY, Vars)
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Accepts a trunk's local/remote pair when both ends are Internal or when at least one end is
    ''' None. For example, local External with remote None passes, while local Internal with remote
    ''' External fails, as does External on both ends. A trunk number outside 1 to 4 reaches the
    ''' final Return False.
    ''' </summary>
    Private Function ValidateTrunk(ByVal Trunk As Integer) As Boolean

        Try

            Select Case Trunk
                Case 1
                    If ((lbLTrunk1.Loopback = WmLoopbackSelect.eLoopback.eLBInt) And (lbRTrunk1.Loopback = WmLoopbackSelect.eLoopback.eLBInt)) Then
                        Return True
                    ElseIf (lbLTrunk1.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Or (lbRTrunk1.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Then
                        Return True
                    End If

                Case 2
                    If ((lbLTrunk2.Loopback = WmLoopbackSelect.eLoopback.eLBInt) And (lbRTrunk2.Loopback = WmLoopbackSelect.eLoopback.eLBInt)) Then
                        Return True
                    ElseIf (lbLTrunk2.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Or (lbRTrunk2.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Then
                        Return True
                    End If

                Case 3
                    If ((lbLTrunk3.Loopback = WmLoopbackSelect.eLoopback.eLBInt) And (lbRTrunk3.Loopback = WmLoopbackSelect.eLoopback.eLBInt)) Then
                        Return True
                    ElseIf (lbLTrunk3.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Or (lbRTrunk3.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Then
                        Return True
                    End If

                Case 4
                    If ((lbLTrunk4.Loopback = WmLoopbackSelect.eLoopback.eLBInt) And (lbRTrunk4.Loopback = WmLoopbackSelect.eLoopback.eLBInt)) Then
                        Return True
                    ElseIf (lbLTrunk4.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Or (lbRTrunk4.Loopback = WmLoopbackSelect.eLoopback.eLBNone) Then
                        Return True
                    End If
            End Select

            Return False

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try


    End Function


    ''' <summary>
    ''' Stops at the first trunk that fails validation and marks its label with the error provider.
    ''' In that case the form stays open and nothing is sent to either end. When all trunks pass,
    ''' both ends are written and the form closes.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Try
            Dim strError As String

            strError = GlobalResource.frmLoopbackMilMsg_CheckSelection

            ' Trunks are checked from 1 upward, so only the lowest-numbered failing trunk gets an
            ' error mark on each click.
            For i As Integer = 1 To WmuxBusinessLogic.Link.BasicDataObj.CurrentTrunksNbr
                If Not (ValidateTrunk(i)) Then
                    Select Case i
                        Case 1
                            epLBack.SetError(lblFirst, strError)
                        Case 2
                            epLBack.SetError(lblSecond, strError)
                        Case 3
                            epLBack.SetError(lblThird, strError)
                        Case 4
                            epLBack.SetError(lblFourth, strError)
                    End Select
                    Exit Sub
                End If
            Next
            ' Local settings are queued before remote ones. Both calls are asynchronous, so the
            ' form closes right after queuing them.
            SetParams(GlobalConsts.eCommunityType.LOCAL_COMMUNITY)
            SetParams(GlobalConsts.eCommunityType.REMOTE_COMMUNITY)
            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Closes the form without sending anything, so the device settings stay as they were read.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the form as loaded, which turns on error clearing in the selector change handler.
    ''' </summary>
    Private Sub frmLoopbackMil_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_bLoaded = True
    End Sub


    ''' <summary>
    ''' A shared handler for all eight selectors. After load, any change clears the error marks from
    ''' all four trunk labels, not only the one whose selector changed.
    ''' </summary>
    Private Sub lbLTrunk_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
     lbLTrunk1.SelectedIndexChanged, _
     lbLTrunk2.SelectedIndexChanged, _
     lbLTrunk3.SelectedIndexChanged, _
     lbLTrunk4.SelectedIndexChanged, _
     lbRTrunk1.SelectedIndexChanged, _
     lbRTrunk2.SelectedIndexChanged, _
     lbRTrunk3.SelectedIndexChanged, _
     lbRTrunk4.SelectedIndexChanged

        Try
            If (m_bLoaded) Then
                epLBack.SetError(lblFirst, "")
                epLBack.SetError(lblSecond, "")
                epLBack.SetError(lblThird, "")
                epLBack.SetError(lblFourth, "")
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True only when the features common to both agent versions include TDMBackup and both IDUs
    ''' are of type IpTDMCombo. The AndAlso chain checks the monitor, the trunk-1 backup state and
    ''' both IDU objects for Nothing before reading them, so its order must be kept. Any exception
    ''' is logged and returns False.
    ''' </summary>
    Private ReadOnly Property TDMBackupSupported() As Boolean
        Get
            Dim FeaturesObj As CProductID.Features

            Try
                If (Link.LocalProductId.CommonSupportedFeatures(Link.LocalProductId.AgentVersion, Link.RemoteProductId.AgentVersion, FeaturesObj)) Then
                    If (FeaturesObj.TDMBackup = True) Then

                        If Link.LocalMonitor IsNot Nothing AndAlso Link.LocalMonitor.TDMBackupState(1) IsNot Nothing AndAlso Link.LocalSiteReflector.IDUObj IsNot Nothing AndAlso Link.LocalSiteReflector.IDUObj.Type = BLConsts.eIDUType.IpTDMCombo AndAlso Link.RemoteSiteReflector.IDUObj IsNot Nothing AndAlso Link.RemoteSiteReflector.IDUObj.Type = BLConsts.eIDUType.IpTDMCombo Then
                            Return True
                        End If
                    End If
                End If

                Return False
            Catch ex As Exception
                ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Return False
            End Try
        End Get
    End Property

End Class
