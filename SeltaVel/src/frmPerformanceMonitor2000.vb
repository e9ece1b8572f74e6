' Shows a performance-monitoring window in which the user picks a site (local or remote), a
' service (air, an Ethernet port or a TDM trunk) and an interval, and then asks the m_PMManager
' model to fill the list view asynchronously. The model's link-status events decide which sites
' and actions are enabled, and they call CriteriaSupported to load the services that site
' supports. Selection changes flow through RefreshCriteria into myCriteria. An upload then stamps
' community and interval through Query2Criteria before calling GetPMPacketsAsynch, and the
' SucceedPM and Failed events are posted back to the UI thread with BeginInvoke. Window geometry
' is read from the registry key "\PM\" in the constructor and written back on closing, and Option
' Compare Text makes every string comparison here case-insensitive, including the port-label match
' in RefreshCriteria.
Option Compare Text

Imports WmuxCommonCS

Public Class frmPerformanceMonitor2000
    Inherits BraveRo.FormEx
    ''' <summary>
    ''' These delegates mirror the signatures of the three model event handlers so that each handler
    ''' can post itself back onto the UI thread with BeginInvoke.
    ''' </summary>
    Private Delegate Sub SynchUpdatedLink(ByVal LinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus, ByVal p_forceUpdate As Boolean)
    Private Delegate Sub SynchPMManager_DataResponse(ByVal p_succeed As Boolean)
    Private Delegate Sub SynchPMManager_Failed(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal queryStage As WmuxCommonCS.GlobalConsts.eQueryStages)

    ''' <summary>
    ''' Starts at My Documents and is replaced by the folder of the last saved report, so the next
    ''' save dialog opens there; the value lives only as long as this form instance.
    ''' </summary>
    Private m_Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    ''' <summary>
    ''' Created in Load as either the Ext model or the base model. Its UpdatedInterfacesTableEvent,
    ''' SucceedPM and Failed events drive most of the form's enabling and disabling.
    ''' </summary>
    Private WithEvents m_PMManager As WmuxBusinessLogic.CPerformanceMonitorModel2000
    ''' <summary>
    ''' Holds the current query selection. RefreshCriteria writes service, Ethernet port and trunk,
    ''' Query2Criteria writes community and interval just before a query, and IsDirty is set on
    ''' change and cleared by PMManager_DataResponse.
    ''' </summary>
    Private myCriteria As WmuxBusinessLogic.PMCriteriaBase = New WmuxBusinessLogic.PMCriteria2000
    ''' <summary>
    ''' Is non-Nothing only while the thresholds dialog is open; m_PMManager_Failed checks it so a
    ''' local failure does not pop a message box or close the form under that dialog.
    ''' </summary>
    Private PMTrheshold As frmThresholds2000

    Private StatusBarEvent As StatusBarDrawItemEventHandler
    Private spbQuery As WmuxCommonCS.StatusBarProgressPanel

    ''' <summary>
    ''' Holds the last link status applied to the UI, so repeated identical status events are
    ''' skipped. m_PMManager_Failed resets it to Undefined so the next status event is applied
    ''' again.
    ''' </summary>
    Private PreviousStatus As WmuxCommonCS.GlobalConsts.eLinkStatus = 0
    ''' <summary>
    ''' Is filled by m_PMManager.SupportedCriteria; its Services and EthPort members are read as bit
    ''' flags with BitCompare.
    ''' </summary>
    Private SupportedCriteria As WmuxBusinessLogic.PMCriteriaBase = New WmuxBusinessLogic.PMCriteria2000
    ''' <summary>
    ''' Is created empty in Load, filled by the model's SupportedCriteria call and bound as the
    ''' DataSource of cbxTDM.
    ''' </summary>
    Private m_trunksList As List(Of WmuxBusinessLogic.PMTrunk) = Nothing
    ''' <summary>
    ''' Is set once the local-not-responding message path has run, so that message and the close are
    ''' not repeated. It is cleared when a link-up status arrives.
    ''' </summary>
    Private m_LinkDisconnection As Boolean = False
    ''' <summary>
    ''' Is loaded from the registry by GetPersistency or reset by DefaultValues, then applied as the
    ''' splitter distance; it stays 0 when no registry value exists.
    ''' </summary>
    Private m_PaneWidth As Integer
    Private m_strBuilder As System.Text.StringBuilder
    ''' <summary>
    ''' These labels serve both as cbxEthernet items and as the keys that RefreshCriteria matches
    ''' against cbxEthernet.Text, so the text added and the text matched must stay identical,
    ''' leading space included.
    ''' </summary>
    Private Const ETH_PORT_ONE As String = " #1"
    Private Const ETH_PORT_TWO As String = " #2"
    ''' <summary>
    ''' Is ReadOnly but assigned in the constructor, because its text comes from the localized
    ''' resources.
    ''' </summary>
    Private ReadOnly SFP_PORT As String
    Private ReadOnly ODU_PORT As String
    Private Const REPORT_FILE_EXTENSION As String = "csv"
    ''' <summary>
    ''' Is shared by every instance of this form and guards against stacking modal boxes.
    ''' MessageBox.Show keeps pumping messages, so another posted event can run while a box is still
    ''' open.
    ''' </summary>
    Private Shared m_DuringMessage As Boolean = False
#Region " Ctor "


    ''' <summary>
    ''' Builds the controls, applies the culture and resolves the two resource-based port labels.
    ''' The form then stays disabled with a wait cursor until a status or data event calls
    ''' EnableForm(True), and the saved geometry is restored before the form is shown.
    ''' </summary>
    Sub New(ByRef p_initFaled As Boolean)
        InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)

        SFP_PORT = " " & GlobalResource.frmPerformanceMonitorMsg_SFP
        ODU_PORT = " " & GlobalResource.frmCnfgMilRTTxt_lblPort3

        EnableForm(False)
        ' Runs before Load so that size, position and m_PaneWidth are already in place when Load
        ' applies the splitter distance.
        GetPersistency()
        InitHelpMenu()
    End Sub
#End Region

    ''' <summary>
    ''' The site radio buttons keep the full site name in Tag and show a text truncated to fit with
    ''' the full name as a tooltip. A button is left alone while its Tag is Nothing or still equals
    ''' the literal placeholder text. Runs again after the splitter moves, because the buttons'
    ''' width changes.
    ''' </summary>
    Private Sub SetSiteNames()
        Try
            Dim ctrl As System.Windows.Forms.Control
            If rbtSiteLocal.Tag IsNot Nothing AndAlso CStr(rbtSiteLocal.Tag) <> "genTxt_LocalSite" Then
                ctrl = rbtSiteLocal
                SetText(ctrl, CStr(rbtSiteLocal.Tag))
                ttTooltip.SetToolTip(rbtSiteLocal, CStr(rbtSiteLocal.Tag))
            End If
            If rbtSiteRemote.Tag IsNot Nothing AndAlso CStr(rbtSiteRemote.Tag) <> "genTxt_RemoteSite" Then
                ctrl = rbtSiteRemote
                SetText(ctrl, CStr(rbtSiteRemote.Tag))
                ttTooltip.SetToolTip(rbtSiteRemote, CStr(rbtSiteRemote.Tag))
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If the control is at least as wide as the text plus one "W", the text is set unchanged.
    ''' Otherwise characters are cut from the end until the text plus "...W" fits, and then "..." is
    ''' appended. Example: a 100 px control, 120 px of text and 20 px for "...W" trims the text to
    ''' at most 80 px.
    ''' </summary>
    Private Sub SetText(ByRef myTextBox As Control, ByVal Text As String)
        ' This Graphics comes from the form and is used only for measuring; it is disposed in
        ' Finally whatever path is taken.
        Dim g As Drawing.Graphics = Me.CreateGraphics()
        Dim myText As System.Text.StringBuilder = New System.Text.StringBuilder(Text)
        Try
            Dim LControlWidth As Single = myTextBox.Width
            Dim LTextLength As Single = g.MeasureString(Text, myTextBox.Font).Width
            Dim LAverageCharLength As Single = g.MeasureString("W", myTextBox.Font).Width
            If (LControlWidth >= (LTextLength + LAverageCharLength)) Then
                myTextBox.Text = Text
                Exit Sub
            End If
            Dim LThreeDotsLength As Single = g.MeasureString("...W", myTextBox.Font).Width
            ' If even an empty string plus "...W" is wider than the control, Remove is called with
            ' index -1 and throws, and the Catch then shows the full text.
            While myTextBox.Width < (g.MeasureString(myText.ToString, myTextBox.Font).Width + LThreeDotsLength)
                myText.Remove(myText.Length - 1, 1)
            End While
            myText.Append("...")
            myTextBox.Text = myText.ToString
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            myTextBox.Text = Text
        Finally
            g.Dispose()
            g = Nothing
            myText = Nothing
        End Try

    End Sub

#Region "Private functions"

    ''' <summary>
    ''' Builds a text that describes the current criteria: a service part from myCriteria, then the
    ''' site name, then the interval. With bIncludeDesc the group-box captions are inserted as
    ''' labels. The upload path calls it with False and stores the result in sbpReport, which
    ''' Save2File later sanitizes into the default file name. Returns an empty string if an
    ''' exception is caught.
    ''' </summary>
    Private Function MyCaption(Optional ByVal bIncludeDesc As Boolean = True) As String
        Dim Caption As System.Text.StringBuilder = New System.Text.StringBuilder
        Try
            '----------------
            '  Handle Services
            '----------------
            Select Case myCriteria.Services
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvAir
                    Caption.Append(GlobalResource.frmPerformanceMonitorMsg_AirPM)
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet
                    Caption.Append(GlobalResource.frmPerformanceMonitorMsg_EthPM)
                    ' Appends a port suffix only for the four known EthPort values; any other
                    ' value adds nothing after the Ethernet label.
                    Select Case myCriteria.EthPort
                        Case WmuxBusinessLogic.CPMModelBase.eEthPorts.thpOdu
                            Caption.Append(" - " & GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 & ODU_PORT)
                        Case WmuxBusinessLogic.CPMModelBase.eEthPorts.thpFirst
                            Caption.Append(" - " & GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 & ETH_PORT_ONE)
                        Case WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSecond
                            Caption.Append(" - " & GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 & ETH_PORT_TWO)
                        Case WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSfp
                            Caption.Append(" - " & GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 & SFP_PORT)
                    End Select
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvTDM
                    Caption.Append(GlobalResource.frmPerformanceMonitorMsg_TdmPM)
                    ' A PMTrunk is built from the stored Trunks plus 200 only to get its
                    ' DisplayValue for the caption.
                    Dim objTrunk As WmuxBusinessLogic.PMTrunk = New WmuxBusinessLogic.PMTrunk(DirectCast(myCriteria, WmuxBusinessLogic.PMCriteria2000).Trunks + 200)
                    Caption.Append(" - " & GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 & objTrunk.DisplayValue)
            End Select
            '----------------
            '  Handle Sites & Services
            '----------------
            If bIncludeDesc Then Caption.Append(" " & xpSite.Text & ": ")
            ' Uses the Tag, which holds the full site name, not the possibly truncated Text of the
            ' radio button.
            If (rbtSiteLocal.Checked) Then
                Caption.Append(" - " & CStr(rbtSiteLocal.Tag))
            Else
                Caption.Append(" - " & CStr(rbtSiteRemote.Tag))
            End If
            If bIncludeDesc Then Caption.Append(" - " & xpService.Text & ": ")
            '-----------------
            '   Handle Interval
            '-----------------
            If bIncludeDesc Then Caption.Append(" " & xpInterval.Text & ": ")
            ' If no interval radio button is checked, no interval part is appended.
            If (rbtInterval15.Checked) Then
                Caption.Append(" - " & rbtInterval15.Text & " Report")
            ElseIf (rbtIntervalDay.Checked) Then
                Caption.Append(" - " & rbtIntervalDay.Text & " Report")
            ElseIf (rbtIntervalCurr.Checked) Then
                Caption.Append(" - " & rbtIntervalCurr.Text & " Report")
            End If
            Return Caption.ToString
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return String.Empty
        Finally
            Caption = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets up the save dialog, and on OK writes the model's data with a separator chosen by the
    ''' filter. It returns True when the dialog is cancelled and also when an inner write error was
    ''' only logged. It returns False only when an exception escapes the outer block.
    ''' </summary>
    Private Function Save2File() As Boolean
        Try
            CommonDialog.Title = GlobalResource.frmPerformanceMonitorMsg_SavePM
            CommonDialog.CheckFileExists = False
            CommonDialog.DefaultExt = REPORT_FILE_EXTENSION
            CommonDialog.AddExtension = True
            CommonDialog.Filter = "CSV (Comma delimited) (*.csv)|*.csv|" & _
                    "Text (Tab delimited) (*.txt)|*.txt"
            ' The default file name is the current report caption with characters not allowed in
            ' file names replaced by "_".
            CommonDialog.FileName = WmuxCommonCS.GlobalMethods.SanitizeFilename(sbpReport.Text, "_")
            Try
                ' Falls back to My Documents when the remembered folder no longer exists or cannot
                ' be checked.
                If System.IO.Directory.Exists(m_Folder) Then
                    CommonDialog.InitialDirectory = m_Folder
                Else
                    CommonDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                End If
            Catch ex As Exception
                CommonDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            End Try
            If CommonDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim myReportString As System.Text.StringBuilder = New System.Text.StringBuilder
                Try
                    ' The folder is remembered before the write, so the next dialog opens there
                    ' even if writing fails.
                    m_Folder = System.IO.Path.GetDirectoryName(CommonDialog.FileName)
                    ' Any existing file is deleted first and then recreated, so the report
                    ' replaces the old contents rather than appending to them.
                    If System.IO.File.Exists(CommonDialog.FileName) Then
                        System.IO.File.Delete(CommonDialog.FileName)
                    End If
                    Dim objReportWriter As System.IO.StreamWriter = System.IO.File.CreateText(CommonDialog.FileName)
                    Dim iSeparator As String
                    ' FilterIndex is 1-based: 1 is the CSV entry and uses a comma, and any other
                    ' entry uses a tab.
                    If CommonDialog.FilterIndex = 1 Then
                        iSeparator = ","
                    Else
                        iSeparator = vbTab
                    End If
                    m_PMManager.AppendAllData(myReportString, iSeparator)
                    objReportWriter.Write(myReportString.ToString)
                    objReportWriter.Close()
                    System.IO.Directory.SetCurrentDirectory("C:\")
                Catch ex As Exception
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Finally
                    myReportString.Remove(0, myReportString.Length)
                    myReportString = Nothing
                End Try
            End If
            Return True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks the model to fill SupportedCriteria and m_trunksList for the given community. With bUI
    ''' True, the supported services are shown and their selectors filled, and myCriteria is then
    ''' resynced. Unsupported services are always hidden. Returns False only when an exception is
    ''' caught, which is the only case in which Load disposes the form.
    ''' </summary>
    Private Function CriteriaSupported(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal bUI As Boolean) As Boolean
        Try
            ' With bUI True the block runs even when the model query returned False, using
            ' whatever SupportedCriteria and m_trunksList held from earlier.
            If m_PMManager.SupportedCriteria(SupportedCriteria, m_trunksList, Community) OrElse bUI Then
                Dim bAirSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.Services), WmuxBusinessLogic.CPMModelBase.eService.SrvAir)
                Dim bEthSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.Services), WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet)
                Dim bTdmSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.Services), WmuxBusinessLogic.CPMModelBase.eService.SrvTDM)

                If bAirSupported Then
                    If bUI Then
                        ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvAir, True)
                        ' Checking the Air radio button raises rbtnInteface_CheckedChanged, which
                        ' runs RefreshCriteria, so Air becomes the selected service on every UI
                        ' refresh where it is supported.
                        rbtnAir.Checked = True
                    End If
                Else
                    ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvAir, False)
                End If

                If bEthSupported Then
                    ' The local names do not follow the flags they test: bEthOduSupported tests
                    ' thpFirst and adds ETH_PORT_ONE, and bEthIduSupported tests thpSecond and
                    ' adds ETH_PORT_TWO.
                    Dim bEthOduSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.EthPort), WmuxBusinessLogic.CPMModelBase.eEthPorts.thpFirst)
                    Dim bEthIduSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.EthPort), WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSecond)
                    Dim bSFPSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.EthPort), WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSfp)
                    Dim bODUSupported As Boolean = WmuxCommonCS.GlobalMethods.BitCompare(CInt(SupportedCriteria.EthPort), WmuxBusinessLogic.CPMModelBase.eEthPorts.thpOdu)

                    If bUI Then
                        ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet, True)
                        ' Clearing and refilling the combo raises SelectedIndexChanged, which also
                        ' calls RefreshCriteria.
                        cbxEthernet.Items.Clear()
                        If bODUSupported Then
                            cbxEthernet.Items.Add(ODU_PORT)
                        End If
                        If bEthOduSupported Then
                            cbxEthernet.Items.Add(ETH_PORT_ONE)
                        End If
                        If bEthIduSupported Then
                            cbxEthernet.Items.Add(ETH_PORT_TWO)
                        End If
                        If bSFPSupported Then
                            cbxEthernet.Items.Add(SFP_PORT)
                        End If
                        ' The first available port is selected. With no supported ports the combo
                        ' stays empty, and RefreshCriteria then leaves EthPort unchanged.
                        If cbxEthernet.Items.Count > 0 Then cbxEthernet.SelectedIndex = 0
                    End If
                Else
                    ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet, False)
                End If

                If bTdmSupported Then
                    If bUI Then
                        ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvTDM, True)
                        ' DisplayMember and ValueMember are set before DataSource, and both
                        ' strings must match PMTrunk property names exactly, spelling included.
                        cbxTDM.DisplayMember = "DisplayValue"
                        cbxTDM.ValueMember = "IntefaceIndex"
                        cbxTDM.DataSource = m_trunksList
                        If cbxTDM.Items.Count > 0 Then cbxTDM.SelectedIndex = 0
                    End If
                Else
                    ShowInterface(WmuxBusinessLogic.CPMModelBase.eService.SrvTDM, False)
                End If
                ' This final refresh makes myCriteria match the radio and combo selections made
                ' above.
                If bUI Then RefreshCriteria()
            End If
            'display Location names
            SetSiteNames()
            Return True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Local site maps to READ_COMM and remote to GOLD_COMMUNITY. The interval comes from whichever
    ''' interval radio button is checked. Returns True only when one of the three is checked, though
    ''' the community is written in every case.
    ''' </summary>
    Private Function Query2Criteria() As Boolean
        Try
            Dim bValidCriteria As Boolean = False
            With myCriteria
                .Community = WmuxCommonCS.GlobalConsts.eCommunityType.GOLD_COMMUNITY
                If rbtSiteLocal.Checked Then
                    .Community = WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM
                End If
                If rbtInterval15.Checked Then
                    bValidCriteria = True
                    .Interval = WmuxBusinessLogic.CPMModelBase.eIntervalType.it15Minutes
                ElseIf rbtIntervalCurr.Checked Then
                    bValidCriteria = True
                    .Interval = WmuxBusinessLogic.CPMModelBase.eIntervalType.itCurrent
                ElseIf rbtIntervalDay.Checked Then
                    bValidCriteria = True
                    .Interval = WmuxBusinessLogic.CPMModelBase.eIntervalType.itDay
                End If
            End With
            Return bValidCriteria
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets the window to a 700 by 520 client area, a normal state, centered, with a pane width
    ''' of 215 or 230 depending on the screen font. It then resets column widths and writes
    ''' everything back to the registry at once rather than waiting for FormClosing.
    ''' </summary>
    Private Function DefaultValues() As Boolean
        Try
            '---------------------
            ' Change frm size
            '---------------------
            If Me.ClientSize.Height <> 520 OrElse Me.ClientSize.Width <> 700 Then Me.ClientSize = New System.Drawing.Size(700, 520)
            '---------------------
            ' Restore Pane width
            '---------------------
            If Not WmuxCommonCS.GlobalMethods.IsScreenFontSmall Then
                ' When the screen font is not small the pane width is 215; when it is small the
                ' width is 230.
                If m_PaneWidth <> 215 Then
                    m_PaneWidth = 215
                End If
            ElseIf m_PaneWidth <> 230 Then
                m_PaneWidth = 230
            End If

            splContainer.SplitterDistance = m_PaneWidth
            '---------------------
            ' Restore Window State
            '---------------------
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            '---------------------
            ' Center screen
            '---------------------
            Me.CenterToScreen()
            '---------------------
            ' Restore Columns Width
            '---------------------
            For i As Integer = 0 To LvwPM.Columns.Count - 1
                Select Case i
                    Case 0
                        ' A width within 2 px of the default is left alone. Example: column 2 at
                        ' 61 px is kept, but at 63 px it is reset to 60.
                        If Math.Abs((LvwPM.Columns(0).Width - 40)) > 2 Then
                            LvwPM.Columns(0).Width = 40
                        End If
                    Case 1
                        If Math.Abs((LvwPM.Columns(1).Width - 120)) > 2 Then
                            LvwPM.Columns(1).Width = 120
                        End If
                    Case Else
                        If Math.Abs((LvwPM.Columns(i).Width - 60)) > 2 Then
                            LvwPM.Columns(i).Width = 60
                        End If
                End Select
            Next i
            SetPersistency()
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Snapshots myCriteria with CopyTo, applies the service, port and trunk selections, then
    ''' compares five fields with the snapshot and sets IsDirty if any differ. It never clears
    ''' IsDirty; only PMManager_DataResponse does that.
    ''' </summary>
    Private Sub RefreshCriteria()
        Dim lastCriteria As WmuxBusinessLogic.PMCriteriaBase = New WmuxBusinessLogic.PMCriteria2000
        Try
            myCriteria.CopyTo(lastCriteria)
            If rbtnAir.Checked Then
                myCriteria.Services = WmuxBusinessLogic.CPMModelBase.eService.SrvAir
            ElseIf rbtnEthernet.Checked Then
                myCriteria.Services = WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet
                ' Matching uses the combo text and is case-insensitive under Option Compare Text.
                ' Text that matches none of the labels leaves EthPort as it was.
                Select Case cbxEthernet.Text
                    Case ODU_PORT
                        myCriteria.EthPort = WmuxBusinessLogic.CPMModelBase.eEthPorts.thpOdu
                    Case ETH_PORT_ONE
                        myCriteria.EthPort = WmuxBusinessLogic.CPMModelBase.eEthPorts.thpFirst
                    Case ETH_PORT_TWO
                        myCriteria.EthPort = WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSecond
                    Case SFP_PORT
                        myCriteria.EthPort = WmuxBusinessLogic.CPMModelBase.eEthPorts.thpSfp
                End Select
            ElseIf rbtnTDM.Checked Then
                myCriteria.Services = WmuxBusinessLogic.CPMModelBase.eService.SrvTDM
                ' With no trunk selected, SelectedItem is Nothing and reading TrunkIndex2000
                ' throws. The exception is logged after Services has already been set to TDM, and
                ' the dirty check is skipped.
                DirectCast(myCriteria, WmuxBusinessLogic.PMCriteria2000).Trunks = DirectCast(cbxTDM.SelectedItem, WmuxBusinessLogic.PMTrunk).TrunkIndex2000
            End If
            ' Or rather than OrElse evaluates every comparison. Trunks is compared with Equals,
            ' while the other fields use <>.
            If lastCriteria.Services <> myCriteria.Services _
                Or lastCriteria.Interval <> myCriteria.Interval _
                Or lastCriteria.Community <> myCriteria.Community _
                Or Not DirectCast(lastCriteria, WmuxBusinessLogic.PMCriteria2000).Trunks.Equals(DirectCast(myCriteria, WmuxBusinessLogic.PMCriteria2000).Trunks) _
                Or lastCriteria.EthPort <> myCriteria.EthPort Then
                myCriteria.IsDirty = True
            End If

        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Air has only a radio button; Ethernet and TDM also toggle their selector combos with it.
    ''' </summary>
    Private Sub ShowInterface(ByVal p_interface As WmuxBusinessLogic.CPMModelBase.eService, ByVal p_show As Boolean)
        Try
            Select Case p_interface
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvAir
                    rbtnAir.Visible = p_show
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvEthernet
                    rbtnEthernet.Visible = p_show
                    cbxEthernet.Visible = p_show
                Case WmuxBusinessLogic.CPMModelBase.eService.SrvTDM
                    rbtnTDM.Visible = p_show
                    cbxTDM.Visible = p_show
            End Select
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The "&lt;NoFile&gt;" marker hides only the application help item and leaves mnuHelp as it
    ''' is. An existing help file shows both items and sets the text; otherwise both are hidden.
    ''' </summary>
    Private Sub InitHelpMenu()
        Try
            If WmuxCommonCS.HelpUtility.HelpPath = "<NoFile>" Then
                mnuAppHelp.Visible = False
            ElseIf System.IO.File.Exists(WmuxCommonCS.HelpUtility.HelpPath) Then
                mnuAppHelp.Visible = True
                mnuHelp.Visible = True
                mnuAppHelp.Text = WmuxCommonCS.GlobalConsts.SeltaVelName & " " & WmuxCommonCS.GlobalResource.genTxt_mnuHelp & "..."
            Else
                'No help file exist.
                mnuAppHelp.Visible = False
                mnuHelp.Visible = False
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Is reached through menustrip_ItemClicked. If the help cannot be opened, the error box names
    ''' the help path that was tried.
    ''' </summary>
    Private Sub mnuAppHelp_Click()
        Try
            WmuxCommonCS.HelpUtility.ShowContextHelp(Me, False)
        Catch ex As Exception
            MessageBox.Show(Me, GlobalResource.frmMDIMsg_CannotOpenFile & System.Environment.NewLine & WmuxCommonCS.HelpUtility.HelpPath, _
                            WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region " PM Controller events "

    ''' <summary>
    ''' Forwards to the two-argument handler with p_forceUpdate False, so an unchanged status is
    ''' ignored.
    ''' </summary>
    Private Sub PMManager_UpdatedInterfacesTable(ByRef LinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus)
        PMManager_UpdatedInterfacesTable(LinkStatus, False)
    End Sub

    ''' <summary>
    ''' Applies a link status to the UI, grouped three ways. With the link up, both sites are
    ''' enabled. With the link down or searching, only the local site is enabled and selected. With
    ''' Undefined or a bad secondary, site selection and actions are disabled. Work runs only when
    ''' the status changed or p_forceUpdate is set, and a status outside all groups still refreshes
    ''' names and enables the form.
    ''' </summary>
    Private Sub PMManager_UpdatedInterfacesTable(ByVal LinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus, ByVal p_forceUpdate As Boolean) Handles m_PMManager.UpdatedInterfacesTableEvent
        Try
            Dim l_LocalName As String = WmuxBusinessLogic.Link.LocalSiteReflector.Name
            Dim l_RemoteName As String = WmuxBusinessLogic.Link.RemoteSiteReflector.Name
            If Me.InvokeRequired Then
                ' BeginInvoke posts the call and returns at once; the posted call reads the site
                ' names again on the UI thread.
                BeginInvoke(New SynchUpdatedLink(AddressOf PMManager_UpdatedInterfacesTable), LinkStatus, p_forceUpdate)
            Else
                ' Example: two Status_Link_is_up events in a row update the UI once; the second
                ' does nothing unless it is forced.
                If PreviousStatus <> LinkStatus OrElse p_forceUpdate Then
                    Select Case LinkStatus
                        Case WmuxCommonCS.GlobalConsts.eLinkStatus.Status_Slave_mode, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_Slave_mode_outgoing, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_Link_is_up, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_Link_is_up_NO_RTT, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_software_upgrade_in_prgs, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_software_upgrade_in_prgs_no_RTT
                            pnlQuery.Enabled = True
                            m_LinkDisconnection = False
                            rbtSiteLocal.Enabled = True
                            ' Supported criteria are reloaded for the checked site before the Tags
                            ' are updated, and SetSiteNames then shows the new Tags at the end.
                            If rbtSiteLocal.Checked Then CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM, True)
                            If l_LocalName <> "" And l_LocalName <> WmuxCommonCS.GlobalConsts.WmuxNotResponding Then
                                rbtSiteLocal.Tag = l_LocalName
                            Else
                                ' The local Tag keeps a previously known name when the new name is
                                ' unusable, while the remote Tag falls back to the resource text.
                                If CStr(rbtSiteLocal.Tag) = "" Then
                                    rbtSiteLocal.Tag = GlobalResource.genTxt_LocalSite
                                End If
                            End If
                            rbtSiteRemote.Enabled = True
                            If rbtSiteRemote.Checked Then CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.GOLD_COMMUNITY, True)
                            If l_RemoteName <> "" And l_RemoteName <> WmuxCommonCS.GlobalConsts.WmuxNotResponding Then
                                rbtSiteRemote.Tag = l_RemoteName
                            Else
                                rbtSiteRemote.Tag = GlobalResource.genTxt_RemoteSite
                            End If
                            mnuFileUpload.Enabled = True
                            tbbUpload.Enabled = True
                            tbbThreshold.Enabled = True
                            mnuConfigurationThreshold.Enabled = True
                        Case WmuxCommonCS.GlobalConsts.eLinkStatus.Status_Searching_for_link, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_master_has_no_slave, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_link_is_down, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_link_is_down_outgoing, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_link_is_down_IBS_down, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_link_is_down_incoming, _
                                WmuxCommonCS.GlobalConsts.eLinkStatus.Status_link_is_down_software_upgrade_in_progress
                            pnlQuery.Enabled = True
                            rbtSiteLocal.Enabled = True
                            If rbtSiteLocal.Checked Then
                                CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM, True)
                            Else
                                ' Setting Checked raises rbtSite_CheckedChanged, which calls
                                ' CriteriaSupported for READ_COMM, so both branches end with the
                                ' local criteria loaded.
                                rbtSiteLocal.Checked = True
                            End If
                            If l_LocalName <> "" And l_LocalName <> WmuxCommonCS.GlobalConsts.WmuxNotResponding Then
                                rbtSiteLocal.Tag = l_LocalName
                            Else
                                If CStr(rbtSiteLocal.Tag) = "" Then
                                    rbtSiteLocal.Tag = GlobalResource.genTxt_LocalSite
                                End If
                            End If
                            rbtSiteRemote.Enabled = False
                            If l_RemoteName <> "" And l_RemoteName <> WmuxCommonCS.GlobalConsts.WmuxNotResponding Then
                                rbtSiteRemote.Tag = l_RemoteName
                            Else
                                rbtSiteRemote.Tag = GlobalResource.genTxt_RemoteSite
                            End If
                            mnuFileUpload.Enabled = True
                            tbbUpload.Enabled = True
                            tbbThreshold.Enabled = True
                            mnuConfigurationThreshold.Enabled = True
                        Case WmuxCommonCS.GlobalConsts.eLinkStatus.Undefined, _
                            WmuxCommonCS.GlobalConsts.eLinkStatus.Status_master_secondary_bad, _
                            WmuxCommonCS.GlobalConsts.eLinkStatus.Status_slave_secondary_bad
                            pnlQuery.Enabled = False
                            rbtSiteLocal.Enabled = False
                            rbtSiteRemote.Enabled = False
                            mnuFileUpload.Enabled = False
                            tbbUpload.Enabled = False
                            tbbThreshold.Enabled = False
                            mnuConfigurationThreshold.Enabled = False
                    End Select
                    ' Refreshes the truncated names from the new Tags. EnableForm(True) then
                    ' restores the cursor and enables the menu, the toolbar and pnlQuery.
                    SetSiteNames()
                    EnableForm(True)
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        Finally
            ' A call that re-posted itself to the UI thread leaves PreviousStatus to that call.
            If Not InvokeRequired Then PreviousStatus = LinkStatus
        End Try
    End Sub

    ''' <summary>
    ''' Posts itself to the UI thread and then re-enables the form, the save and clear actions, and
    ''' clears IsDirty. A partial failure shows a warning unless another box is already open.
    ''' </summary>
    Private Sub PMManager_DataResponse(ByVal p_succeed As Boolean) Handles m_PMManager.SucceedPM
        Try
            If Me.InvokeRequired Then
                BeginInvoke(New SynchPMManager_DataResponse(AddressOf PMManager_DataResponse), p_succeed)
            Else
                EnableForm(True)
                mnuFileSave.Enabled = True
                tbbSave.Enabled = True
                mnuFileClear.Enabled = True
                tbbClear.Enabled = True
                myCriteria.IsDirty = False
                If Not p_succeed AndAlso Not m_DuringMessage Then
                    ' The flag is held for the duration of the modal box, so the Failed handler
                    ' skips its own message if it runs meanwhile.
                    m_DuringMessage = True
                    MessageBox.Show(Me, GlobalResource.frmPMFailedToRetrieveSomeData, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    m_DuringMessage = False
                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses a wait cursor while disabled. Only the three containers are toggled here; save and
    ''' clear are enabled separately by the data response.
    ''' </summary>
    Private Sub EnableForm(ByVal p_enable As Boolean)
        If p_enable Then
            Cursor = Cursors.Default
        Else
            Cursor = Cursors.WaitCursor
        End If
        menustrip.Enabled = p_enable
        toolstrip.Enabled = p_enable
        pnlQuery.Enabled = p_enable
    End Sub

    ''' <summary>
    ''' A READ_COMM failure means the local unit is unreachable: PreviousStatus is reset so the next
    ''' status event reapplies, and the query panel and actions are disabled. The first such
    ''' failure, with no thresholds dialog and no other box open, shows an error and closes the
    ''' form. Any other community disables the remote site and warns unless the failure came from
    ''' the criteria-return stage.
    ''' </summary>
    Private Sub m_PMManager_Failed(ByVal Community As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal queryStage As WmuxCommonCS.GlobalConsts.eQueryStages) Handles m_PMManager.Failed
        Try
            If InvokeRequired Then
                BeginInvoke(New SynchPMManager_Failed(AddressOf m_PMManager_Failed), Community, queryStage)
            Else
                If Community = WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM Then
                    '------------------------------------------------------
                    '  Disable form
                    '------------------------------------------------------
                    PreviousStatus = WmuxCommonCS.GlobalConsts.eLinkStatus.Undefined
                    If rbtSiteLocal.Checked Then
                        mnuFileUpload.Enabled = False
                        tbbUpload.Enabled = False
                        tbbThreshold.Enabled = False
                        mnuConfigurationThreshold.Enabled = False
                    End If
                    pnlQuery.Enabled = False

                    ' m_LinkDisconnection is set even when m_DuringMessage suppresses the box. In
                    ' that case the form stays open, and no message appears until a link-up status
                    ' clears the flag.
                    If Not m_LinkDisconnection AndAlso PMTrheshold Is Nothing Then 'avoid showing MessageBox
                        m_LinkDisconnection = True
                        If Not m_DuringMessage Then
                            m_DuringMessage = True
                            Windows.Forms.MessageBox.Show(Me, GlobalResource.frmPerformanceMonitorMsg_LocalNotResponding, _
                                Me.Text, Windows.Forms.MessageBoxButtons.OK, _
                                Windows.Forms.MessageBoxIcon.Error)
                            m_DuringMessage = False
                            Me.Close()
                        End If
                    End If
                Else
                    '------------------------------------------------------
                    '  Disable remote site.
                    '------------------------------------------------------
                    rbtSiteRemote.Enabled = False
                    ' When the remote Tag is empty, the radio button's Text is reset to the
                    ' generic remote-site text, not its Tag.
                    If CStr(rbtSiteRemote.Tag) = "" Then
                        rbtSiteRemote.Text = GlobalResource.genTxt_RemoteSite
                    End If
                    If queryStage <> WmuxCommonCS.GlobalConsts.eQueryStages.QUERY_RETURN_CRITERIA AndAlso Not m_DuringMessage Then
                        m_DuringMessage = True
                        Windows.Forms.MessageBox.Show(Me, GlobalResource.frmPerformanceMonitorMsg_ProblemRemoteInterfaces, _
                                Me.Text, Windows.Forms.MessageBoxButtons.OK, _
                                Windows.Forms.MessageBoxIcon.Exclamation)
                        m_DuringMessage = False
                    End If

                End If
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
#End Region

#Region " Form Events "

    ''' <summary>
    ''' Sets up the toolbar tooltips and an owner-drawn status panel with a progress bar, then
    ''' creates the model and makes an initial non-UI support check. Checking the local site
    ''' afterwards raises rbtSite_CheckedChanged, which loads the local criteria into the UI. The
    ''' pane width from GetPersistency is applied last.
    ''' </summary>
    Private Sub frmPerformanceMonitor2000_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '###################################################################################################
        ''Set up the ToolTip text
        tbbUpload.ToolTipText = GlobalResource.pmTxtgetDataTooltip
        tbbSave.ToolTipText = GlobalResource.genTxt_SaveToFile
        tbbClear.ToolTipText = GlobalResource.genTxtClear
        tbbThreshold.ToolTipText = GlobalResource.pmTxtEditThresholdsTooltip
        tbbPane.ToolTipText = GlobalResource.pmTxtEditSelectionPaneTooltip
        tbbClose.ToolTipText = GlobalResource.genTxt_tbtnClose

        'StatusBar item for MainMenu
        spbQuery = New WmuxCommonCS.StatusBarProgressPanel
        ' An OwnerDraw panel is painted only through the status bar's DrawItem event, so that
        ' event is routed to the panel's own ParentDrawItemHandler.
        spbQuery.Style = StatusBarPanelStyle.OwnerDraw
        StatusBarEvent = New StatusBarDrawItemEventHandler(AddressOf spbQuery.ParentDrawItemHandler)
        AddHandler statusbar.DrawItem, StatusBarEvent
        statusbar.Panels.Add(spbQuery)
        spbQuery.ProgressBar.Visible = False

        '###################################################################################################
        Try
            ' The Ext model is used only when both ring objects exist and both report Supported;
            ' the list view, progress bar and form are handed to the model.
            If EthActiveSecondsSupported Then
                m_PMManager = New WmuxBusinessLogic.CPerformanceMonitorModel2000Ext(LvwPM, spbQuery.ProgressBar, Me)
            Else
                m_PMManager = New WmuxBusinessLogic.CPerformanceMonitorModel2000(LvwPM, spbQuery.ProgressBar, Me)
            End If
            m_trunksList = New List(Of WmuxBusinessLogic.PMTrunk)
            ' bUI False only queries the model and hides unsupported services; the Dispose path
            ' runs only if CriteriaSupported caught an exception.
            If Not CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM, False) Then
                Dispose()
                Exit Sub
            End If

            ttTooltip.SetToolTip(lblReport, lblReport.Text)
            LvwPM.SmallImageList = ilIntegrity
            'Set previous used checking state
            rbtSiteLocal.Checked = True
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
        splContainer.SplitterDistance = m_PaneWidth
        SetSiteNames()
    End Sub

    ''' <summary>
    ''' Also runs when the form closes itself after a local failure, so geometry is saved on that
    ''' path as well.
    ''' </summary>
    Private Sub frmPerformanceMonitor2000_FormClosing(ByVal sender As System.Object, _
                                               ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-------------------------
        ' Save persistency criteria
        '-------------------------
        SetPersistency()
    End Sub

    ''' <summary>
    ''' Saves the model's persistency table, the window state, the bounds unless the window is
    ''' maximized, and the pane width. Example: closing while maximized writes only windowstate and
    ''' Pane, so the last normal size and position survive for the next restore. An exception stops
    ''' the remaining writes and is logged.
    ''' </summary>
    Private Sub SetPersistency()
        Try
            m_PMManager.SetPersistencyTable()
            '-------------------------
            ' Save Window State
            '-------------------------
            WmuxCommonCS.GlobalMethods.SetRegistryValues("windowstate", CStr(CInt(WindowState)), "\PM\")
            '-------------------------
            ' Save Form Size & Position
            '-------------------------
            If (WindowState <> FormWindowState.Maximized) Then
                WmuxCommonCS.GlobalMethods.SetRegistryValues("width", CStr(Width), "\PM\")
                WmuxCommonCS.GlobalMethods.SetRegistryValues("height", CStr(Height), "\PM\")
                WmuxCommonCS.GlobalMethods.SetRegistryValues("left", CStr(Left), "\PM\")
                WmuxCommonCS.GlobalMethods.SetRegistryValues("top", CStr(Top), "\PM\")
            End If
            WmuxCommonCS.GlobalMethods.SetRegistryValues("Pane", CStr(splContainer.SplitterDistance), "\PM\")
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each registry value is optional: a missing left value falls back to CenterScreen, and a
    ''' maximized state skips the bounds. A value that fails to convert stops the remaining reads,
    ''' and the exception is logged.
    ''' </summary>
    Private Sub GetPersistency()
        Try
            Dim l_windowstate, l_width, l_height, l_left, l_top As String
            l_windowstate = String.Empty
            l_width = String.Empty
            l_height = String.Empty
            l_left = String.Empty
            l_top = String.Empty
            '-------------------------
            ' Restore Window State
            '-------------------------
            If WmuxCommonCS.GlobalMethods.GetRegistryValues("windowstate", l_windowstate, "\PM\") Then
                ' The window state is restored first because the Maximized check below depends on
                ' it.
                Me.WindowState = CType(CInt(l_windowstate), FormWindowState)
            End If
            '-------------------------
            ' Restore Form Size & Position
            '-------------------------
            If (Me.WindowState <> FormWindowState.Maximized) Then
                If WmuxCommonCS.GlobalMethods.GetRegistryValues("width", l_width, "\PM\") Then
                    Me.Width = Convert.ToInt32(l_width)
                End If
                If WmuxCommonCS.GlobalMethods.GetRegistryValues("height", l_height, "\PM\") Then
                    Me.Height = Convert.ToInt32(l_height)
                End If
                If WmuxCommonCS.GlobalMethods.GetRegistryValues("left", l_left, "\PM\") Then
                    Me.Left = Convert.ToInt32(l_left)
                Else
                    Me.StartPosition = FormStartPosition.CenterScreen
                End If
                If WmuxCommonCS.GlobalMethods.GetRegistryValues("top", l_top, "\PM\") Then
                    Me.Top = Convert.ToInt32(l_top)
                End If
            End If

            Dim sPaneWidth As String = String.Empty
            If WmuxCommonCS.GlobalMethods.GetRegistryValues("Pane", sPaneWidth, "\PM\") Then
                m_PaneWidth = CInt(sPaneWidth)
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons raise CheckedChanged on a switch, one unchecking and one checking, so
    ''' CriteriaSupported runs twice and each time chooses the community from the current Checked
    ''' state.
    ''' </summary>
    Private Sub rbtSite_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtSiteLocal.CheckedChanged, rbtSiteRemote.CheckedChanged
        Try
            If rbtSiteLocal.Checked Then
                CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM, True)
            Else
                CriteriaSupported(WmuxCommonCS.GlobalConsts.eCommunityType.GOLD_COMMUNITY, True)
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Is shared by the service radio buttons and both combos. After myCriteria is resynced, only
    ''' the combo of the selected service is enabled.
    ''' </summary>
    Private Sub rbtnInteface_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnAir.CheckedChanged, rbtnEthernet.CheckedChanged, cbxEthernet.SelectedIndexChanged, rbtnTDM.CheckedChanged, cbxTDM.SelectedIndexChanged
        RefreshCriteria()
        cbxEthernet.Enabled = rbtnEthernet.Checked
        cbxTDM.Enabled = rbtnTDM.Checked
    End Sub

    ''' <summary>
    ''' Is also called directly by menustrip_ItemClicked with synthetic arguments, so the menu items
    ''' and the toolbar buttons share one code path.
    ''' </summary>
    Private Sub toolstrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolstrip.ItemClicked
        Try
            Dim btn As ToolStripButton = e.ClickedItem
            If btn Is tbbClear Then
                ' Save and clear stay disabled until the next successful data response enables
                ' them again.
                LvwPM.Items.Clear()
                mnuFileSave.Enabled = False
                tbbSave.Enabled = False
                mnuFileClear.Enabled = False
                tbbClear.Enabled = False
            ElseIf btn Is tbbUpload Then
                Try
                    EnableForm(False)
                    Dim tmpCriteriaBase As WmuxBusinessLogic.PMCriteriaBase
                    ' For the current interval, uploads are spaced at least one second apart by
                    ' spinning on the UI thread. sStartTime is a Static local, set when this line
                    ' first runs, so the first current upload also waits a full second. Example: a
                    ' second upload 0.3 s after the first spins for about 0.7 s.
                    If myCriteria.Interval = WmuxBusinessLogic.CPMModelBase.eIntervalType.itCurrent Then
                        Static sStartTime As DateTime = System.DateTime.Now
                        Dim sCurTime As DateTime
                        Dim tsDiff As System.TimeSpan
                        Do
                            sCurTime = System.DateTime.Now
                            tsDiff = sCurTime.Subtract(sStartTime)
                        Loop Until tsDiff.TotalSeconds >= 1
                        sStartTime = System.DateTime.Now
                    End If
                    tmpCriteriaBase = New WmuxBusinessLogic.PMCriteria2000
                    myCriteria.CopyTo(tmpCriteriaBase)
                    ' The caption is built from the radio buttons directly, so computing it before
                    ' Query2Criteria does not change it.
                    sbpReport.Text = MyCaption(False)
                    ' Community and interval are written into myCriteria just before the
                    ' asynchronous call that uses them.
                    Query2Criteria()
                    statusbar.Panels.Item(1).Text = ""
                    ' Returns at once. The form stays disabled until SucceedPM or Failed arrives,
                    ' and it is PMManager_DataResponse that calls EnableForm(True) again.
                    m_PMManager.GetPMPacketsAsynch(myCriteria)
                Catch ex As Exception
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                End Try
            ElseIf btn Is tbbPane Then
                mnuViewPane.Checked = Not tbbPane.Checked
                splContainer.Panel1Collapsed = tbbPane.Checked
            ElseIf btn Is tbbThreshold Then
                Try
                    ' The dialog receives the model, the community of the checked site and that
                    ' site's displayed, possibly truncated, Text.
                    Dim p_comm As WmuxCommonCS.GlobalConsts.eCommunityType = WmuxCommonCS.GlobalConsts.eCommunityType.GOLD_COMMUNITY
                    Dim l_locname As String = rbtSiteRemote.Text
                    If rbtSiteLocal.Checked Then
                        p_comm = WmuxCommonCS.GlobalConsts.eCommunityType.READ_COMM
                        l_locname = rbtSiteLocal.Text
                    End If

                    ' The field is set for the whole modal session, which is how
                    ' m_PMManager_Failed knows the dialog is open.
                    PMTrheshold = New frmThresholds2000(m_PMManager, p_comm, l_locname)
                    PMTrheshold.ShowDialog()
                    PMTrheshold.Dispose()
                    PMTrheshold = Nothing
                Catch ex As Exception
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                Finally
                    ' If ShowDialog or Dispose threw, the dialog is disposed here and the field
                    ' cleared, so later failures are reported again.
                    If PMTrheshold IsNot Nothing Then
                        PMTrheshold.Dispose()
                        PMTrheshold = Nothing
                    End If
                End Try

            ElseIf btn Is tbbClose Then
                Me.Close()
            ElseIf btn Is tbbSave Then
                Try
                    Save2File()
                Catch ex As Exception
                    WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
                End Try
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Most menu items replay the matching toolbar button through toolstrip_ItemClicked. Defaults,
    ''' pane toggling and help are handled here directly.
    ''' </summary>
    Private Sub menustrip_ItemClicked(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles mnuFileClear.Click, mnuViewDefaults.Click, mnuFileUpload.Click, mnuFileSave.Click, _
                mnuConfigurationThreshold.Click, mnuViewPane.Click, mnuFileClose.Click, mnuAppHelp.Click
        Try
            Dim mnu As ToolStripMenuItem = sender
            If mnu Is mnuFileClear Then
                Me.toolstrip_ItemClicked(Me, New ToolStripItemClickedEventArgs(tbbClear))
            ElseIf mnu Is mnuViewDefaults Then
                DefaultValues()
            ElseIf mnu Is mnuFileUpload Then
                Me.toolstrip_ItemClicked(Me, New ToolStripItemClickedEventArgs(tbbUpload))
            ElseIf mnu Is mnuFileSave Then
                Me.toolstrip_ItemClicked(Me, New ToolStripItemClickedEventArgs(tbbSave))
            ElseIf mnu Is mnuConfigurationThreshold Then
                Me.toolstrip_ItemClicked(Me, New ToolStripItemClickedEventArgs(tbbThreshold))
            ElseIf mnu Is mnuViewPane Then
                mnuViewPane.Checked = Not mnuViewPane.Checked
                tbbPane.Checked = mnuViewPane.Checked
                splContainer.Panel1Collapsed = Not tbbPane.Checked
            ElseIf mnu Is mnuFileClose Then
                Me.toolstrip_ItemClicked(Me, New ToolStripItemClickedEventArgs(tbbClose))
            ElseIf mnu Is mnuAppHelp Then
                mnuAppHelp_Click()
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Status panel 1 shows the second column of the first selected row, and the same handler runs
    ''' when the list gains focus.
    ''' </summary>
    Private Sub LvwPM_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwPM.SelectedIndexChanged, LvwPM.GotFocus
        Try
            If LvwPM.SelectedItems.Count > 0 Then
                statusbar.Panels.Item(1).Text = LvwPM.SelectedItems.Item(0).SubItems(1).Text
            Else
                statusbar.Panels.Item(1).Text = ""
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the status text when the list loses focus, which pairs with the GotFocus handling
    ''' above.
    ''' </summary>
    Private Sub LvwPM_Focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles LvwPM.LostFocus
        Try
            statusbar.Panels.Item(1).Text = ""
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The pane width changed, so the site names are truncated again to the new button width.
    ''' </summary>
    Private Sub splContainer_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles splContainer.SplitterMoved
        SetSiteNames()
    End Sub


#End Region

    ''' <summary>
    ''' Returns False when either ring object is Nothing; otherwise both must report Supported for
    ''' the Ext model to be chosen in Load.
    ''' </summary>
    Private ReadOnly Property EthActiveSecondsSupported() As Boolean
        Get
            If WmuxBusinessLogic.Link.MasterSiteReflector.RingObj Is Nothing OrElse WmuxBusinessLogic.Link.SlaveSiteReflector.RingObj Is Nothing Then
                Return False
            Else
                Return WmuxBusinessLogic.Link.MasterSiteReflector.RingObj.Supported And WmuxBusinessLogic.Link.SlaveSiteReflector.RingObj.Supported
            End If
        End Get
    End Property

End Class
