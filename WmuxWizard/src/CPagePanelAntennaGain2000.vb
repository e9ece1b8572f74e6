' Shows the antenna type, antenna gain, current and total transmit power and EIRP for the local
' and remote sites of a link in a list view, using column 2 for the local site and column 3 for
' the remote site. It also shows the diversity/MIMO transmit mode radio buttons and a link antenna
' status icon. InitPageData must run before UpdateTxPower or InitTxPowerAntennaList, because those
' write into list rows by index and InitPageData creates the rows. The config buttons open a modal
' frmAntenna2000 dialog for one site; a confirmed change rebuilds the page and raises
' ChangeConfiguration. ValidatePageData marks the page dirty from the radio-button state and from
' any transmit mode mismatch found between the two sites.
Imports System.Resources
Imports WmuxCommonCS
Imports WmuxCommonCS.UIVariables
Imports WmuxBusinessLogic
Imports BraveRo

Partial Public Class CPagePanelAntennaGain2000
    Inherits BraveRo.CPagePanel
    Implements WmuxCommonCS.IContextHelp


    ''' <summary>
    ''' Only stored and returned through AntennaGainSupported; nothing else in this class reads it.
    ''' </summary>
    Dim m_isSupported As Boolean = False 'Antenna Gain Supported.
    Dim m_resyncOn As Boolean = False
    Dim m_AntennaTypeInstallCounter As Integer = 0
    Dim m_configCounter As Integer = 0
    Dim m_progressBarUnit As Integer = 1
    Dim m_txPowerCounter As Integer = 0
    ''' <summary>
    ''' Set at the end of InitPageData's first successful run and never cleared, so the radio-button
    ''' handler ignores the CheckedChanged events raised while the page is first being filled.
    ''' </summary>
    Dim m_isLoaded As Boolean = False
    ''' <summary>
    ''' True when the two sites report different or unknown transmit modes; set by
    ''' GetCurrentAntennaTxMode and reset at the start of each InitAntennaTxModeAndStatus.
    ''' </summary>
    Dim m_AntennaTxModeMismatchDetected As Boolean = False

    Friend Const UPDATE_TIMEOUT As Integer = 4
    Friend Const UPDATE_START_TIME As Integer = 2

    ''' <summary>
    ''' Set before the dialog is shown modally and cleared when it closes, so
    ''' CloseAntennaConfigurationDialog can tell whether m_frmAntenna is live.
    ''' </summary>
    Dim m_frmAntennaIsOpened As Boolean = False 'Enhanced display antenna configuration is opened.
    Dim m_frmAntenna As frmAntenna2000

    ''' <summary>
    ''' The hook object is kept as the sub-wizard manager; btnConfig_Click later passes its
    ''' Operation to the antenna dialog.
    ''' </summary>
    Public Sub New(ByRef hook As Object)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because the controls it localizes must already exist.
        UIMethods.ApplyCultureToForm(Me)
        m_pSubWizardMgr = hook

        ' Add any initialization after the InitializeComponent() call.
        m_disposed = False
    End Sub
    Friend Sub UpdateInitial(ByVal p_community As GlobalConsts.eCommunityType)
        Try
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Called on each resync tick: it refreshes the status text only when it changes and moves the
    ''' progress bar as an endless loop.
    ''' </summary>
    Friend Sub ResyncTimerTick(ByVal p_message As String)
        Try
            'Antenna type status.
            If Not Me.lblAntennaTypeStatus.Text.Equals(p_message) Then
                Me.lblAntennaTypeStatus.Text = p_message
            End If

            'Antenna type status.
            If Me.pbAntennaTypeStatus.Value >= Me.pbAntennaTypeStatus.Maximum Then
                Me.pbAntennaTypeStatus.Value = 0
            Else
                Me.pbAntennaTypeStatus.Value += m_progressBarUnit
            End If
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the open antenna dialog from outside; its ShowDialog call in btnConfig_Click then
    ''' returns, and that method reads the results and disposes the form.
    ''' </summary>
    Friend Sub CloseAntennaConfigurationDialog()
        Try
            If Me.m_frmAntennaIsOpened Then
                If Not (Me.m_frmAntenna Is Nothing) Then
                    ' The flag is cleared before Close so the dialog is treated as closed even if
                    ' Close throws.
                    m_frmAntennaIsOpened = False
                    m_frmAntenna.Close()
                End If
            End If
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the list rows only once, then on every call refills both site columns, places the
    ''' buttons and status controls below the list, and resets the transmit-mode controls; returns
    ''' False if any step throws.
    ''' </summary>
    Public Overrides Function InitPageData() As Boolean
        'Initializes common values.
        Try

            MyBase.InitPageData()
            Dim ifInitPPV As Boolean = False

            ' Rows are created only while the list is empty, so a repeat call from btnConfig_Click
            ' keeps the layout and just rewrites the values.
            If Me.txpowerAntennaFieldsList.Items.Count = 0 Then
                ' Each row has four cells: an empty column 0, the category label in column 1, and
                ' empty cells that InitTxPowerAntennaList fills for the local site (2) and the
                ' remote site (3).
                Dim rowCategories As String() = New String() {"", WmuxCommonCS.GlobalResource.genTxtAntennaType, "", ""}
                Dim txPowerAntennaTypeListViewItem As New ListViewItem(rowCategories)
                rowCategories = New String() {"", WmuxCommonCS.GlobalResource.ctlAntennaGainTxt_lblAntennaGain + " " + WmuxCommonCS.GlobalResource.genTxt_dBiUnits, "", ""}
                Dim txPowerAntennaGainListViewItem As New ListViewItem(rowCategories)
                rowCategories = New String() {"", WmuxCommonCS.GlobalResource.ctlAntennaGain2000Txt_lblCurTxPower + " " + WmuxCommonCS.GlobalResource.genTxt_dBmUnits, "", ""}
                Dim txPowerAntennaCurrentTxPowerListViewItem As New ListViewItem(rowCategories)
                rowCategories = New String() {"", WmuxCommonCS.GlobalResource.ctlAntennaGain2000Txt_lblTotalTxPower + " " + WmuxCommonCS.GlobalResource.genTxt_dBmUnits, "", ""}
                Dim txPowerAntennaTotalTxPowerListViewItem As New ListViewItem(rowCategories)
                rowCategories = New String() {"", WmuxCommonCS.GlobalResource.ctlAntennaGainTxt_lblEIRP + " " + WmuxCommonCS.GlobalResource.genTxt_dBmUnits, "", ""}
                Dim txPowerEIPRListViewItem As New ListViewItem(rowCategories)

                txPowerAntennaTypeListViewItem.UseItemStyleForSubItems = False
                txPowerAntennaGainListViewItem.UseItemStyleForSubItems = False
                txPowerAntennaCurrentTxPowerListViewItem.UseItemStyleForSubItems = False
                txPowerAntennaTotalTxPowerListViewItem.UseItemStyleForSubItems = False
                txPowerEIPRListViewItem.UseItemStyleForSubItems = False

                Me.txpowerAntennaFieldsList.Items.Clear()
                ' The local product's antenna gain option picks the layout: five rows (type, gain,
                ' current power, total power, EIRP) or three rows (type, current power, total
                ' power). Every later index into Items depends on this choice.
                If Link.LocalProductId.AntennaGainActive Then
                    Me.txpowerAntennaFieldsList.Items.AddRange(New ListViewItem() {txPowerAntennaTypeListViewItem, _
                                                                  txPowerAntennaGainListViewItem, _
                                                                  txPowerAntennaCurrentTxPowerListViewItem, _
                                                                  txPowerAntennaTotalTxPowerListViewItem, _
                                                                  txPowerEIPRListViewItem})
                Else
                    Me.txpowerAntennaFieldsList.Items.AddRange(New ListViewItem() {txPowerAntennaTypeListViewItem, _
                                              txPowerAntennaCurrentTxPowerListViewItem, _
                                              txPowerAntennaTotalTxPowerListViewItem})

                End If

                Me.txpowerAntennaFieldsList.LockColumnSize = True
                ' Sizes the list to the row count plus 1.6 extra row heights; with 17-pixel rows
                ' and five rows that is 17 × 6.6 = 112.2, stored as 112.
                Me.txpowerAntennaFieldsList.Height = _
                    CInt(Me.txpowerAntennaFieldsList.Items(0).Bounds.Height * (Me.txpowerAntennaFieldsList.Items.Count + 1.6))
            End If
            Me.txpowerAntennaFieldsList.killFlicking()
            ' Both calls index the rows built above, so they must follow the row creation.
            InitTxPowerAntennaList(GlobalConsts.eCommunityType.Local)
            InitTxPowerAntennaList(GlobalConsts.eCommunityType.Remote)
            ' The buttons and the progress bar sit 5 pixels below the resized list, and the status
            ' label sits 2 pixels below the bar; InitAntennaTxModeAndStatus then places the
            ' transmit mode groups relative to that label.
            Me.btnConfigLocal.Top = Me.txpowerAntennaFieldsList.Location.Y + txpowerAntennaFieldsList.Height + 5
            Me.btnConfigRemote.Top = Me.txpowerAntennaFieldsList.Location.Y + txpowerAntennaFieldsList.Height + 5
            Me.pbAntennaTypeStatus.Top = Me.txpowerAntennaFieldsList.Location.Y + txpowerAntennaFieldsList.Height + 5
            Me.lblAntennaTypeStatus.Top = Me.pbAntennaTypeStatus.Location.Y + pbAntennaTypeStatus.Height + 2

            ' Runs after the list values are set, and may set Checked on the radio buttons; on a
            ' repeat load that fires the CheckedChanged handler, and the handler's icon is then
            ' replaced by the one this call draws from site status.
            InitAntennaTxModeAndStatus()

            Me.ToolTip1.SetToolTip(Me.btnConfigLocal, GlobalResource.antennaMsgBtnConfig)
            Me.ToolTip1.SetToolTip(Me.btnConfigRemote, GlobalResource.antennaMsgBtnConfig)
            ' Reached only when every step above succeeded.
            m_isLoaded = True
            Return True
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The column header texts set here are also added to the antenna dialog title in
    ''' btnConfig_Click.
    ''' </summary>
    Friend Sub SetSiteNames(ByVal p_localName As String, ByVal p_remoteName As String)
        Try
            Me.txpowerAntennaFieldsList.Columns(2).Text = p_localName
            Me.txpowerAntennaFieldsList.Columns(3).Text = p_remoteName
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one site's column. Any community other than Local or Remote leaves the reflector as
    ''' Nothing, so the access that follows throws, and the method logs the error and returns False.
    ''' </summary>
    Private Function InitTxPowerAntennaList(ByVal p_community As GlobalConsts.eCommunityType) As Boolean
        Try
            'Link capacity.
            'Initializes the antenna type list view.
            Dim odAntennaParams As CAntennaParamsObj = Nothing
            Dim columnIdx As Integer
            Dim odRefObj As CODUReflectionObj = Nothing
            Select Case p_community
                Case GlobalConsts.eCommunityType.Local
                    odRefObj = Link.LocalSiteReflector
                    columnIdx = 2
                Case GlobalConsts.eCommunityType.Remote
                    odRefObj = Link.RemoteSiteReflector
                    columnIdx = 3
            End Select
            ' The antenna parameters come from the selected site's reflector, and the power values
            ' come from the reflector itself.
            odAntennaParams = odRefObj.AntennaParamsObj


            Me.txpowerAntennaFieldsList.Items(0).SubItems(columnIdx).Text = odAntennaParams.AntennaType.ToString()
            'Sets the antenna type label.

            If Link.LocalProductId.AntennaGainActive Then
                ' The antenna gain is divided by 10 before display, so a stored 280 shows as 28.
                Me.txpowerAntennaFieldsList.Items(1).SubItems(columnIdx).Text = (odAntennaParams.AntennaGain / 10).ToString()
                Me.txpowerAntennaFieldsList.Items(2).SubItems(columnIdx).Text = odRefObj.TxPowerCurrentValue.ToString()
                Me.txpowerAntennaFieldsList.Items(3).SubItems(columnIdx).Text = odRefObj.TotalTxPower.ToString()
                ' EIRP = total power + gain/10 − feeder loss/10, rounded to one decimal; for
                ' example, 20 + 280/10 − 15/10 = 46.5.
                Me.txpowerAntennaFieldsList.Items(4).SubItems(columnIdx).Text = Math.Round(odRefObj.TotalTxPower + odAntennaParams.AntennaGain / 10 - odAntennaParams.FeederLoss / 10, 1).ToString
            Else
                Me.txpowerAntennaFieldsList.Items(1).SubItems(columnIdx).Text = odRefObj.TxPowerCurrentValue.ToString()
                Me.txpowerAntennaFieldsList.Items(2).SubItems(columnIdx).Text = odRefObj.TotalTxPower.ToString()
            End If
            Return True
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Refreshes both site columns from the reflectors and writes a cell only when its text
    ''' differs. The row indexes follow the same local-product layout as InitPageData. The gain row
    ''' is not rewritten here.
    ''' </summary>
    Public Sub UpdateTxPower()
        Try
            Dim odAntennaParams As CAntennaParamsObj = Nothing
            'Local OD
            Dim localODRefObj As CODUReflectionObj = Nothing
            Dim remoteODRefObj As CODUReflectionObj = Nothing

            localODRefObj = Link.LocalSiteReflector
            odAntennaParams = localODRefObj.AntennaParamsObj

            ' Antenna type always occupies row 0, whichever layout is used.
            If Not Me.txpowerAntennaFieldsList.Items(0).SubItems(2).Text = odAntennaParams.AntennaType.ToString() Then
                Me.txpowerAntennaFieldsList.Items(0).SubItems(2).Text = odAntennaParams.AntennaType.ToString()
            End If
            ' In the five-row layout, current power is row 2 and total power is row 3; in the
            ' three-row layout, they move up to rows 1 and 2.
            If Link.LocalProductId.AntennaGainActive Then

                If Not Me.txpowerAntennaFieldsList.Items(2).SubItems(2).Text = localODRefObj.TxPowerCurrentValue.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(2).SubItems(2).Text = localODRefObj.TxPowerCurrentValue.ToString()
                End If
                ' The EIRP row is recalculated only when the total power text changes. A gain or
                ' feeder-loss change that comes with an unchanged total leaves the old EIRP shown
                ' until InitPageData runs again.
                If Not Me.txpowerAntennaFieldsList.Items(3).SubItems(2).Text = localODRefObj.TotalTxPower.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(3).SubItems(2).Text = localODRefObj.TotalTxPower.ToString()
                    Me.txpowerAntennaFieldsList.Items(4).SubItems(2).Text = Math.Round(localODRefObj.TotalTxPower + odAntennaParams.AntennaGain / 10 - odAntennaParams.FeederLoss / 10, 1).ToString
                End If
            Else
                If Not Me.txpowerAntennaFieldsList.Items(1).SubItems(2).Text = localODRefObj.TxPowerCurrentValue.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(1).SubItems(2).Text = localODRefObj.TxPowerCurrentValue.ToString()
                End If
                If Not Me.txpowerAntennaFieldsList.Items(2).SubItems(2).Text = localODRefObj.TotalTxPower.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(2).SubItems(2).Text = localODRefObj.TotalTxPower.ToString()
                End If
            End If


            'Remote OD.
            remoteODRefObj = Link.RemoteSiteReflector
            odAntennaParams = remoteODRefObj.AntennaParamsObj

            If Not Me.txpowerAntennaFieldsList.Items(0).SubItems(3).Text = odAntennaParams.AntennaType.ToString() Then
                Me.txpowerAntennaFieldsList.Items(0).SubItems(3).Text = odAntennaParams.AntennaType.ToString()
            End If


            'The list rows are laid out by the local site's antenna gain option.
            If Link.LocalProductId.AntennaGainActive Then
                If Not Me.txpowerAntennaFieldsList.Items(2).SubItems(3).Text = remoteODRefObj.TxPowerCurrentValue.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(2).SubItems(3).Text = remoteODRefObj.TxPowerCurrentValue.ToString()
                End If
                If Not Me.txpowerAntennaFieldsList.Items(3).SubItems(3).Text = remoteODRefObj.TotalTxPower.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(3).SubItems(3).Text = remoteODRefObj.TotalTxPower.ToString()
                    Me.txpowerAntennaFieldsList.Items(4).SubItems(3).Text = Math.Round(remoteODRefObj.TotalTxPower + odAntennaParams.AntennaGain / 10 - odAntennaParams.FeederLoss / 10, 1).ToString
                End If
            Else
                If Not Me.txpowerAntennaFieldsList.Items(1).SubItems(3).Text = remoteODRefObj.TxPowerCurrentValue.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(1).SubItems(3).Text = remoteODRefObj.TxPowerCurrentValue.ToString()
                End If
                If Not Me.txpowerAntennaFieldsList.Items(2).SubItems(3).Text = remoteODRefObj.TotalTxPower.ToString() Then
                    Me.txpowerAntennaFieldsList.Items(2).SubItems(3).Text = remoteODRefObj.TotalTxPower.ToString()
                End If
            End If

        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Initializes antenna tx mode and status.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitAntennaTxModeAndStatus()
        Try
            Dim antennaTxMode As GlobalConsts.eAntennaTxMode = GlobalConsts.eAntennaTxMode.Unknown
            ' Cleared here so that only the GetCurrentAntennaTxMode call below can set it for this
            ' load.
            m_AntennaTxModeMismatchDetected = False
            ' When either site lacks diversity support, the groups keep their existing visibility
            ' and position, and the radio buttons are neither set nor rebaselined.
            If Me.DiversitySupported Then
                Me.grpAntTxMode.Top = Me.lblAntennaTypeStatus.Location.Y + Me.lblAntennaTypeStatus.Height + 5
                Me.grpAntStatus.Top = Me.lblAntennaTypeStatus.Location.Y + Me.lblAntennaTypeStatus.Height + 5
                ' The transmit mode choice is shown only when both sites report eSystemAntennaII;
                ' the status group below is shown in every case.
                If Link.LocalSiteReflector.AntennaParamsObj.AntennaType = GlobalConsts.eAntennaType.eSystemAntennaII AndAlso _
                  Link.RemoteSiteReflector.AntennaParamsObj.AntennaType = GlobalConsts.eAntennaType.eSystemAntennaII Then
                    Me.grpAntTxMode.Visible = True
                Else
                    Me.grpAntTxMode.Visible = False
                End If

                ' A mismatch returns Diversity and checks that button. If the call throws, it
                ' returns Unknown and the Select leaves both buttons as they were.
                antennaTxMode = GetCurrentAntennaTxMode()
                Select Case antennaTxMode
                    Case GlobalConsts.eAntennaTxMode.Diversity
                        Me.rbtnDiversity.Checked = True
                    Case GlobalConsts.eAntennaTxMode.Mimo
                        Me.rbtnMimo.Checked = True
                End Select

                ' Rebaselines each radio button so that IsDirty, and therefore AntennaTxModeDirty,
                ' compares against the state just loaded.
                Me.rbtnDiversity.UpdateInitialValue(Me.rbtnDiversity.Checked)
                Me.rbtnMimo.UpdateInitialValue(Me.rbtnMimo.Checked)

                Me.grpAntStatus.Visible = True
                ' Passing False draws the icon from the devices' reported configuration status
                ' rather than from the radio buttons.
                UpdateAntennaConfigStatusIcon(False)

            End If

        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the visibility rule of InitAntennaTxModeAndStatus for when antenna types change,
    ''' without touching the radio buttons, their baselines or the mismatch flag.
    ''' </summary>
    Friend Sub UpdateAntennaTxModeStatus()
        Try
            If Me.DiversitySupported Then
                If Link.LocalSiteReflector.AntennaParamsObj.AntennaType = GlobalConsts.eAntennaType.eSystemAntennaII AndAlso _
                   Link.RemoteSiteReflector.AntennaParamsObj.AntennaType = GlobalConsts.eAntennaType.eSystemAntennaII Then
                    Me.grpAntTxMode.Visible = True
                Else
                    Me.grpAntTxMode.Visible = False
                End If
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses which status image UpdateAntennaConfigStatusIcon shows.
    ''' </summary>
    Private Enum eAntannaIcon
        eSingleSingle
        eSingleDual
        eDualSingle
        eMimo
        eDiversity

    End Enum
    ''' <summary>
    ''' Maps the pair of site configuration statuses to an icon. Only these pairs are matched:
    ''' SingleToSingle/SingleToSingle, SingleToSingle/SingleToDual, DualToSingle/SingleToSingle,
    ''' DualToSingle/SingleToDual and TwoSM/TwoSM.
    ''' </summary>
    Private Function GetAntennaConfigStatus() As eAntannaIcon
        ' eDiversity is the fallback, so an Unknown status, an unmatched pair such as TwoSM with
        ' SingleToSingle, or an exception all give the diversity icon.
        Dim antannaIcon As eAntannaIcon = eAntannaIcon.eDiversity
        Try
            'Displays on front panel.
            'It's an icon for header on the front panel indicating one of the following statuses:
            'SINGLE TO SINGLE. SINGLE TO DUAL. DUAL TO SINGLE. DIVERSITY. TWO SM.

            Dim localAntennaConfigStatus As GlobalConsts.eAntennaConfigStatus = _
                Link.LocalSiteReflector.AntennaParamsObj.AntennaConfigStatus
            Dim remoteAntennaConfigStatus As GlobalConsts.eAntennaConfigStatus = _
                Link.RemoteSiteReflector.AntennaParamsObj.AntennaConfigStatus
            ' If either side is Unknown, the Select is skipped and the fallback is kept.
            If Not localAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.Unknown AndAlso _
                Not remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.Unknown Then
                Select Case localAntennaConfigStatus
                    Case GlobalConsts.eAntennaConfigStatus.SingleToSingle
                        If remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.SingleToSingle Then
                            'SINGLE TO SINGLE.
                            antannaIcon = eAntannaIcon.eSingleSingle

                        ElseIf remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.SingleToDual Then
                            'SINGLE TO DUAL.
                            antannaIcon = eAntannaIcon.eSingleDual

                        End If
                    Case GlobalConsts.eAntennaConfigStatus.DualToSingle
                        If remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.SingleToSingle Then
                            'DUAL TO SINGLE
                            antannaIcon = eAntannaIcon.eDualSingle

                        ElseIf remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.SingleToDual Then
                            'Diversity Link.
                            antannaIcon = eAntannaIcon.eDiversity

                        End If
                    Case GlobalConsts.eAntennaConfigStatus.TwoSM
                        If remoteAntennaConfigStatus = GlobalConsts.eAntennaConfigStatus.TwoSM Then
                            'MIMO (2SM).
                            antannaIcon = eAntannaIcon.eMimo

                        End If
                End Select
            End If
            Return antannaIcon
        Catch ex As Exception

            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return antannaIcon
        End Try
    End Function
    ''' <summary>
    ''' With p_userChanged set, the icon follows the radio buttons (Diversity when that button is
    ''' checked, otherwise MIMO); without it, the icon follows the reported site statuses.
    ''' </summary>
    Friend Sub UpdateAntennaConfigStatusIcon(ByVal p_userChanged As Boolean)
        Try
            'Displays on front panel.
            'It's an icon for header on the front panel indicating one of the following statuses:
            'SINGLE TO SINGLE. SINGLE TO DUAL. DUAL TO SINGLE. DIVERSITY. TWO SM.

            Dim antannaIcon As eAntannaIcon = eAntannaIcon.eDiversity
            If p_userChanged Then
                If Me.rbtnDiversity.Checked Then
                    antannaIcon = eAntannaIcon.eDiversity
                Else
                    antannaIcon = eAntannaIcon.eMimo
                End If
            Else
                antannaIcon = GetAntennaConfigStatus()
            End If
            Select Case antannaIcon
                Case eAntannaIcon.eDiversity
                    pbxStatus.Image = My.Resources.diversity
                Case eAntannaIcon.eMimo
                    pbxStatus.Image = My.Resources.mimo


                Case eAntannaIcon.eSingleSingle
                    pbxStatus.Image = My.Resources.singletosingle
                Case eAntannaIcon.eSingleDual
                    pbxStatus.Image = My.Resources.singletodual
                Case eAntannaIcon.eDualSingle
                    pbxStatus.Image = My.Resources.dualtosingle
                ' Only the five enum values above can reach this Select, so this branch is a
                ' fallback that also shows the diversity image.
                Case Else
                    'Diversity.
                    pbxStatus.Image = My.Resources.diversity
            End Select
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Gives the shared transmit mode when both sites agree on a known mode, and Diversity
    ''' otherwise.
    ''' </summary>
    Private Function GetCurrentAntennaTxMode() As GlobalConsts.eAntennaTxMode
        Dim antennaTxMode As GlobalConsts.eAntennaTxMode = GlobalConsts.eAntennaTxMode.Unknown
        Try
            'Read userconfig value to decide diversity or mimo.
            If Link.LocalSiteReflector.AntennaParamsObj.AntennaTxMode = Link.RemoteSiteReflector.AntennaParamsObj.AntennaTxMode AndAlso _
                Link.LocalSiteReflector.AntennaParamsObj.AntennaTxMode <> GlobalConsts.eAntennaTxMode.Unknown Then
                antennaTxMode = Link.LocalSiteReflector.AntennaParamsObj.AntennaTxMode
            Else
                ' Local Mimo with remote Diversity, or both Unknown, lands here. Setting the
                ' mismatch flag makes ValidatePageData report the page as dirty even when the user
                ' has not touched the buttons.
                antennaTxMode = GlobalConsts.eAntennaTxMode.Diversity
                m_AntennaTxModeMismatchDetected = True
            End If
            Return antennaTxMode

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return antennaTxMode
        End Try


    End Function

    ''' <summary>
    ''' Makes the current radio-button choice the new baseline, so AntennaTxModeDirty turns False
    ''' until the user changes it again.
    ''' </summary>
    Friend Sub UpdateAntennaTxModeInitialValue()
        Me.rbtnDiversity.UpdateInitialValue(Me.rbtnDiversity.Checked)
        Me.rbtnMimo.UpdateInitialValue(Me.rbtnMimo.Checked)
    End Sub

    ''' <summary>
    ''' Only computes m_isDirty and returns True; it returns False only when an exception is logged.
    ''' </summary>
    Public Overrides Function ValidatePageData() As Boolean
        Try
            If Me.DiversitySupported Then
                ' The page counts as changed when the user moved the radio buttons or when the two
                ' sites disagreed on transmit mode at load.
                m_isDirty = (Me.AntennaTxModeDirty OrElse Me.AntennaTxModeMismatchDetected)
            Else
                m_isDirty = False
            End If
            Return True
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The argument is the dialog's AntennaTypeDirty flag, and the event is raised only when the
    ''' antenna type or the transmit power changed.
    ''' </summary>
    Friend Event ChangeConfiguration(ByVal p_resync As Boolean)
    ''' <summary>
    ''' One handler serves both buttons: the sender picks the site, its column header text for the
    ''' title, and that site's antenna gain options.
    ''' </summary>
    Private Sub btnConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigRemote.Click, btnConfigLocal.Click
        Try
            Dim changed As Boolean = False
            Dim antennaTypeDirty As Boolean = False
            Dim txpowerDirty As Boolean = False

            m_frmAntenna = New frmAntenna2000()
            ' Set before ShowDialog so that CloseAntennaConfigurationDialog can close the modal
            ' dialog while it is open.
            m_frmAntennaIsOpened = True
            If sender Is btnConfigLocal Then
                m_frmAntenna.Text += " - " + Me.txpowerAntennaFieldsList.Columns(2).Text
                'AntennaGainEx option.
                m_frmAntenna.Init(GlobalConsts.eCommunityType.Local, Link.LocalProductId.AntennaGainActive, Link.LocalProductId.AntennaGainExternal, m_pSubWizardMgr.Operation)
            ElseIf sender Is btnConfigRemote Then
                m_frmAntenna.Text += " - " + Me.txpowerAntennaFieldsList.Columns(3).Text
                'AntennaGainEx option.
                m_frmAntenna.Init(GlobalConsts.eCommunityType.Remote, Link.RemoteProductId.AntennaGainActive, Link.RemoteProductId.AntennaGainExternal, m_pSubWizardMgr.Operation)
            End If


            ' Blocks until the dialog closes, either from the user or from
            ' CloseAntennaConfigurationDialog.
            m_frmAntenna.ShowDialog(Me)

            ' A change counts only if the dialog reports one and was not cancelled; the dirty
            ' flags are read before Dispose because the form is gone afterwards.
            changed = (m_frmAntenna.Changed) And Not (m_frmAntenna.DialogResult = Windows.Forms.DialogResult.Cancel)
            antennaTypeDirty = m_frmAntenna.AntennaTypeDirty
            txpowerDirty = m_frmAntenna.TxPowerDirty
            m_frmAntenna.Dispose()
            m_frmAntenna = Nothing
            m_frmAntennaIsOpened = False
            ' Re-running InitPageData keeps the existing rows, rewrites both columns from the
            ' reflectors, and rebaselines the transmit mode buttons.
            If changed Then
                'Link capacity.
                'Resynchronizes values.
                InitPageData()
                If antennaTypeDirty OrElse txpowerDirty Then
                    RaiseEvent ChangeConfiguration(antennaTypeDirty)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            ' The flag is reset on failure so that a later close request does not act on a stale
            ' dialog.
            m_frmAntennaIsOpened = False
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons and redraws the icon from the user's choice, but only after the
    ''' first full load.
    ''' </summary>
    Private Sub rbntAntennaTxMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnDiversity.CheckedChanged, rbtnMimo.CheckedChanged
        Try
            If m_isLoaded Then
                UpdateAntennaConfigStatusIcon(True)
            End If

        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend Property AntennaGainSupported() As Boolean
        Get
            Return m_isSupported
        End Get
        Set(ByVal Value As Boolean)
            m_isSupported = Value
        End Set
    End Property

    Friend Property InstallCounter() As Integer
        Get
            Return Me.m_AntennaTypeInstallCounter
        End Get
        Set(ByVal Value As Integer)
            Me.m_AntennaTypeInstallCounter = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only: True disables both config buttons and the transmit mode group, and False enables
    ''' them.
    ''' </summary>
    Friend WriteOnly Property ReadOnlyMode() As Boolean
        Set(ByVal Value As Boolean)
            Me.btnConfigLocal.Enabled = Not Value
            Me.btnConfigRemote.Enabled = Not Value
            Me.grpAntTxMode.Enabled = Not Value
        End Set
    End Property

    Friend Property ConfigCounter() As Integer
        Get
            Return Me.m_configCounter
        End Get
        Set(ByVal Value As Integer)
            Me.m_configCounter = Value
        End Set
    End Property

    Friend Property TxPowerCounter() As Integer
        Get
            Return Me.m_txPowerCounter
        End Get
        Set(ByVal Value As Integer)
            Me.m_txPowerCounter = Value
        End Set
    End Property
    Friend Property ResyncOn() As Boolean
        Get
            Return Me.m_resyncOn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_resyncOn = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when both the local and remote products support diversity; this gates the transmit
    ''' mode controls and the dirty check.
    ''' </summary>
    Friend ReadOnly Property DiversitySupported() As Boolean
        Get
            'If both sites support diversity.
            If Link.LocalProductId.DiversitySupported AndAlso _
                Link.RemoteProductId.DiversitySupported Then
                Return True
            Else
                Return False
            End If

        End Get
    End Property

    ''' <summary>
    ''' Exposes the flag that GetCurrentAntennaTxMode sets, so it can be read or cleared from
    ''' outside.
    ''' </summary>
    Friend Property AntennaTxModeMismatchDetected() As Boolean
        Get
            Return m_AntennaTxModeMismatchDetected
        End Get
        Set(ByVal value As Boolean)
            m_AntennaTxModeMismatchDetected = value
        End Set
    End Property
    ''' <summary>
    ''' True when either radio button differs from the baseline last set by UpdateInitialValue.
    ''' </summary>
    Friend ReadOnly Property AntennaTxModeDirty() As Boolean
        Get
            If Me.rbtnDiversity.IsDirty OrElse Me.rbtnMimo.IsDirty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gives Unknown when neither button is checked, for example when diversity is unsupported and
    ''' the buttons were never set.
    ''' </summary>
    Friend ReadOnly Property AntennaTxModeDesired() As GlobalConsts.eAntennaTxMode
        Get
            If Me.rbtnDiversity.Checked Then
                Return GlobalConsts.eAntennaTxMode.Diversity
            ElseIf Me.rbtnMimo.Checked Then
                Return GlobalConsts.eAntennaTxMode.Mimo
            Else
                Return GlobalConsts.eAntennaTxMode.Unknown
            End If
        End Get
    End Property

    ''' <summary>
    ''' The help ID is the control's Name.
    ''' </summary>
    Public ReadOnly Property ContextHelpID() As String Implements WmuxCommonCS.IContextHelp.ContextHelpID
        Get
            Return Me.Name
        End Get

    End Property
End Class
