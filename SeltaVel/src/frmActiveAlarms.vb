' Shows the active alarm table of one of two sites in a list view, reloads it on demand, and
' writes it to a tab-delimited text file. The constructor records the chosen community and calls
' InitForm, which attaches state-machine and table-response handlers before asking the alarms
' model for the table asynchronously. Responses arrive on other threads, so TableResponse,
' BLNoTableResponse and the two transition handlers re-post themselves with BeginInvoke before
' they update the list and enable or disable toolbar buttons and menu items. Window bounds and
' column widths are read from the registry during construction, applied again in Load, and written
' back on Closing before the handlers are removed.
Option Compare Text
Option Strict On
Option Explicit On

Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.GlobalResource
Imports WmuxCommonCS.GlobalMethods
Imports WmuxCommonCS.HelpUtility
Imports WmuxCommonCS.SNMPProcess
Imports WmuxCommonCS.ErrorLogger
Imports BraveRo.UIMethods
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Link
Imports WmuxMVCInterfaces

Public Class frmActiveAlarms
	Inherits BraveRo.FormEx

#Region " Constants "
	Private Const MINUS_DELIMETER As String = " - "
	''' <summary>
	''' ReadOnly rather than Const because Convert.ToChar is a call; the tab character widens to a
	''' one-character String, which separates fields in saved reports.
	''' </summary>
	Private ReadOnly TAB_SEPERATOR As String = Convert.ToChar(9)
	Private Const REPORT_FILE_EXTENSION As String = "txt"
	''' <summary>
	''' With AddExtension set, a name typed without an extension gets ".txt" from
	''' REPORT_FILE_EXTENSION.
	''' </summary>
	Private Const REPORT_FILTER As String = "Text (Tab delimited) (*.txt)|*.txt|" & _
											"All files (*.*)|*.*"
#End Region

#Region " Type Definitions "
	''' <summary>
	''' Severity codes from the fourth column of each alarm row. Each code is a distinct power of
	''' two, but getSeverityColor matches only exact values, so a combined code such as 3 falls to
	''' its Else branch.
	''' </summary>
	Private Enum eAlarmSeverity
		eAASeverityEvent = 1
		eAASeverityNormal = 2
		eAASeverityWarning = 4
		eAASeverityMinor = 8
		eAASeverityMajor = 16
		eAASeverityCritical = 32
	End Enum
	''' <summary>
	''' Matches the signature of both transition handlers so they can re-post themselves to the UI
	''' thread through BeginInvoke.
	''' </summary>
	Private Delegate Sub SynchDelegate(ByVal sender As Object, ByVal e As TransitionCompletedEventArgs)
#End Region

#Region " Constants "
	'Registry - active alarms window
	Private Const REG_FORM_SUB_DIR As String = "\ActiveAlarms"
	''' <summary>
	''' Value names under the REG_FORM_SUB_DIR key; loadFormSettings reads each of them and
	''' saveFormSettings writes each of them.
	''' </summary>
	Private Const REG_FORM_WINDOW_STATE As String = "AA_Window_State"
	Private Const REG_FORM_TOP As String = "AA_Form_Top"
	Private Const REG_FORM_LEFT As String = "AA_Form_Left"
	Private Const REG_FORM_WIDTH As String = "AA_Form_Width"
	Private Const REG_FORM_HEIGHT As String = "AA_Form_Height"
	Private Const REG_COL_DATE_TIME_WIDTH As String = "AA_Col_Date_Time"
	Private Const REG_COL_DESCRIPTION_WIDTH As String = "AA_Col_Description"
	Private Const REG_COL_INTERFACE_WIDTH As String = "AA_Col_Interface"

	'Default position and dimension
	Private Const DEFUALT_FORM_WINDOW_STATE As Integer = 0
	''' <summary>
	''' Fallback bounds used when registry values are absent or rejected; restoreFormSizeDefaults
	''' also reapplies the width, height and column widths from here.
	''' </summary>
	Private Const DEFUALT_FORM_TOP As Integer = 234
	Private Const DEFUALT_FORM_LEFT As Integer = 308
	Private Const DEFUALT_FORM_WIDTH As Integer = 664
	Private Const DEFUALT_FORM_HEIGHT As Integer = 517
	Private Const DEFUALT_COL_DATE_TIME_WIDTH As Integer = 151
	Private Const DEFUALT_COL_DESCRIPTION_WIDTH As Integer = 305
	Private Const DEFUALT_COL_INTERFACE_WIDTH As Integer = 196
#End Region

#Region " Data Members "
	''' <summary>
	''' Community whose table is queried, changed by the site menu clicks; m_originalCommunityType
	''' keeps the constructor value and only sets the initial menu check marks.
	''' </summary>
	Private m_communityType As eCommunityType
	Private m_originalCommunityType As eCommunityType
	''' <summary>
	''' Site names shown in the menus; they start as the shared constants and are replaced by
	''' non-empty constructor arguments.
	''' </summary>
	Private m_localSiteName As String = LOCAL_SITE_NAME
	Private m_remoteSiteName As String = REMOTE_SITE_NAME

	'Registry - real height of form
	Private m_realFormHeight As Integer = DEFUALT_FORM_HEIGHT
	''' <summary>
	''' Computed in loadFormSettings and applied again in the Load handler. When Top or Left is
	''' missing from the registry, these keep their defaults and Load centers the form instead.
	''' </summary>
	Private m_realFormWidth As Integer = DEFUALT_FORM_WIDTH
	Private m_realFormTop As Integer = DEFUALT_FORM_TOP
	Private m_realFormLeft As Integer = DEFUALT_FORM_LEFT

	'Save dialog
	Private m_initialSaveDirectory As String = ""

	'Actual location's names
	Private m_actualLocalSiteName As String = LOCAL_SITE_NAME
	''' <summary>
	''' Latest known name of each site, refreshed by setSitesNames when the link comes up;
	''' saveAATableToFile builds its default file name from these.
	''' </summary>
	Private m_actualRemoteSiteName As String = REMOTE_SITE_NAME

	'Flag to tell when registry values exist or not
	Private m_registryValuesMissing As Boolean = False

	''' <summary>
	''' Source of the asynchronous table query and of interface descriptions; created in the
	''' constructor before InitForm sends the first query through it.
	''' </summary>
	Private m_ActiveAlarmModel As IActiveAlarmsModel
#End Region

#Region " Ctor "
	''' <summary>
	''' Site names that are Nothing or empty keep the default constants. Every exception is logged
	''' rather than thrown, so a failure in one step skips the steps after it.
	''' </summary>
	Public Sub New(ByVal p_localSiteName As String, ByVal p_remoteSiteName As String, ByVal p_communityType As eCommunityType)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		Try
			InitializeComponent()
			ApplyCultureToForm(Me)

			' Tooltips come from the shared resource strings, after ApplyCultureToForm has
			' localized the rest of the form.
			tbbSave.ToolTipText = genTxt_SaveToFile
			tbbRefresh.ToolTipText = genTxt_btnRefresh
			tbbLocations.ToolTipText = frmActiveAlarmsTxtSelectTooltip
			tbbClose.ToolTipText = genTxt_tbtnClose

			'Determine local title
			Dim newTitle As String = ""
			' The title suffix follows the requested community: the local name for site 1, the
			' remote name for site 2, and none for any other value. Example: site 2 with remote
			' name "North" gives frmActiveAlarmsTitle & " - North".
			If p_communityType = eCommunityType.eCommPublicSite1 Then
				newTitle = p_localSiteName
			ElseIf p_communityType = eCommunityType.eCommPublicSite2 Then
				newTitle = p_remoteSiteName
			End If

			'Initialize window title 
			If Not newTitle Is Nothing AndAlso Not newTitle.Equals(String.Empty) Then
				Me.Text = frmActiveAlarmsTitle & MINUS_DELIMETER & newTitle
			Else
				Me.Text = frmActiveAlarmsTitle
			End If

			'Get site names
			If Not p_localSiteName Is Nothing AndAlso Not p_localSiteName.Equals(String.Empty) Then
				m_localSiteName = p_localSiteName
			End If
			If Not p_remoteSiteName Is Nothing AndAlso Not p_remoteSiteName.Equals(String.Empty) Then
				m_remoteSiteName = p_remoteSiteName
			End If

			'Determine which community to query
			m_communityType = p_communityType
			m_originalCommunityType = p_communityType

			' Must exist before InitForm, which sends the first query through it.
			m_ActiveAlarmModel = New CActiveAlarmsModel

			'Begin sending queries
			InitForm()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Init Form "
	''' <summary>
	''' 	Initializes the active alarms form
	''' </summary>
	''' <remarks>
	''' 	Inializes the form and sends the initial SNMP query to retrieve the 
	''' 	active alarms table
	''' </remarks>
	Private Sub InitForm()
		' Handlers are attached before the query is sent, so a fast response cannot be raised
		' before TableResponse listens. The Save controls stay disabled until TableResponse fills
		' the list.
		Try
			InitToolbarImageList()

			Me.Cursor = Cursors.WaitCursor

			'Add necessary handlers
			addHandlers()

			'Disable saving until table response received
			mnuSave.Enabled = False
			tbbSave.Enabled = False

			'Get active alarms
			m_ActiveAlarmModel.GetActiveAlarmsTableAsynch(m_communityType)

			'Initialize Locations Dropdown
			mnuLocalSite.MenuTextPrefix = "&1 "			'Hardcoded for now...
			' Each menu caption is an accelerator prefix plus the site name; the menu-bar entries
			' and the context-menu entries get the same text.
			mnuLocalSite.MenuTextPostfix = m_localSiteName
			mnuLocalSiteMenu.MenuTextPrefix = "&1 "				'Hardcoded for now...
			mnuLocalSiteMenu.MenuTextPostfix = m_localSiteName
			mnuRemoteSite.MenuTextPrefix = "&2 "				'Hardcoded for now...
			mnuRemoteSite.MenuTextPostfix = m_remoteSiteName
			mnuRemoteSiteMenu.MenuTextPrefix = "&2 "			'Hardcoded for now...
			mnuRemoteSiteMenu.MenuTextPostfix = m_remoteSiteName

			m_actualLocalSiteName = m_localSiteName
			m_actualRemoteSiteName = m_remoteSiteName

			' Check marks reflect the community the form opened with; any other community leaves
			' them as designed. Later toggling is done by the site click handlers.
			If m_originalCommunityType = eCommunityType.eCommPublicSite1 Then
				mnuLocalSite.Checked = True
				mnuRemoteSite.Checked = False
				mnuLocalSiteMenu.Checked = True
				mnuRemoteSiteMenu.Checked = False

			ElseIf m_originalCommunityType = eCommunityType.eCommPublicSite2 Then
				mnuRemoteSite.Checked = True
				mnuLocalSite.Checked = False
				mnuRemoteSiteMenu.Checked = True
				mnuLocalSiteMenu.Checked = False
			End If

			'Disable refresh if state is not connected
			If Not Link.BasicDataObj Is Nothing Then
				If Not Link.LinkType = eProjectType.ePrjType_GSS Then
					LinkStatusUpdated(Link.BasicDataObj.LinkStatus)
				Else
					LinkStatusUpdated(eLinkStatus.eLinkStatus_Disconnecting)
				End If
			End If

			'Set save directory
			m_initialSaveDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

			'Load previous form's settings
			loadFormSettings()
		Catch ex As Exception
			'Log error
			addToLog(ex.StackTrace, ex.Message)
		Finally
			' Reached on success or failure; the wait cursor covers only the synchronous setup,
			' not the wait for the table.
			Me.Cursor = Cursors.Arrow
		End Try
	End Sub
#End Region

#Region " Handle Device Manager State Change "
	'Handles state change 
	Private Sub LinkStatusUpdated( _
	  ByVal p_status As eLinkStatus)
		' Maps a link status onto toolbar and menu availability; a status not listed in any case
		' leaves every control unchanged.
		Try
			'determine which link status ...
			Select Case p_status

				' Connected or querying: everything is enabled, and the site captions are
				' refreshed from the link's reflectors.
				Case eLinkStatus.eLinkStatus_MonitoringQuerySent, _
						eLinkStatus.eLinkStatus_MonitoringConnected, _
						eLinkStatus.eLinkStatus_ControlQuerySent, _
						eLinkStatus.eLinkStatus_ControlConnected, _
						eLinkStatus.eLinkStatus_VerboseQuerySent, _
						eLinkStatus.eLinkStatus_VerboseConnected
					Try
						'Disable only remote site 
						tbbRefresh.Enabled = True
						tbbLocations.Enabled = True
						mnuRefresh.Enabled = True
						mnuSites.Enabled = True
						mnuLocalSite.Enabled = True
						mnuRemoteSite.Enabled = True
						mnuLocalSiteMenu.Enabled = True
						mnuRemoteSiteMenu.Enabled = True

						'set sites names
						setSitesNames(Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name)
					Catch ex As Exception
						addToLog(ex.StackTrace, ex.Message)
					End Try

				Case eLinkStatus.eLinkStatus_Disconnected
					Try
						'Disable all menus
						tbbRefresh.Enabled = False
						tbbLocations.Enabled = False
						mnuRefresh.Enabled = False
						mnuSites.Enabled = False
						mnuLocalSite.Enabled = False
						mnuRemoteSite.Enabled = False
						mnuLocalSiteMenu.Enabled = False
						mnuRemoteSiteMenu.Enabled = False
					Catch ex As Exception
						addToLog(ex.StackTrace, ex.Message)
					End Try

				' Link not fully up: the local site stays selectable and the remote site is
				' disabled. Refresh is allowed only while the local site is checked; if neither
				' site is checked, refresh keeps its current state.
				Case eLinkStatus.eLinkStatus_Discovery, _
						eLinkStatus.eLinkStatus_AttemptReconnect, _
						eLinkStatus.eLinkStatus_AttemptReconnect2, _
						eLinkStatus.eLinkStatus_Reconnect2Idle, _
						eLinkStatus.eLinkStatus_ErrorOccurredAttemptingConnection, _
						eLinkStatus.eLinkStatus_ConnectInterrupted, _
						eLinkStatus.eLinkStatus_Initializing, _
						eLinkStatus.eLinkStatus_DeviceMissing
					Try
						'Mon refresh but not control & verbose
						If mnuLocalSite.Checked Then
							tbbRefresh.Enabled = True
							mnuRefresh.Enabled = True
						ElseIf mnuRemoteSite.Checked Then
							tbbRefresh.Enabled = False
							mnuRefresh.Enabled = False
						End If

						tbbLocations.Enabled = True
						mnuSites.Enabled = True
						mnuLocalSite.Enabled = True
						mnuRemoteSite.Enabled = False				'Connection is bad...
						mnuLocalSiteMenu.Enabled = True
						mnuRemoteSiteMenu.Enabled = False				'Connection is bad...
					Catch ex As Exception
						addToLog(ex.StackTrace, ex.Message)
					End Try
			End Select
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Handle Table Response "
	'Handles table received from Link Controller
	Private Sub TableResponse(ByVal sender As Object, ByVal e As ResponseTableEventArgs(Of Dictionary(Of Integer, SNMPVariables)))
		' The adapter raises this for its table queries, so any stage other than the active-alarms
		' table is ignored before any UI work.
		Try
			If e.QueryStage <> eQueryStages.eQueryStage_ActiveAlarmsTable Then
				Exit Sub
			End If

			'Check if we are working with our thread
			If Me.InvokeRequired = True Then
				'Copy the table before passing it to the UI thread
				Dim table As New Dictionary(Of Integer, SNMPVariables)(e.MessageData.Count)
				' The new dictionary holds the same entries, so the UI pass no longer depends on
				' the raising thread's dictionary instance.
				For Each key As Integer In e.MessageData.Keys
					table.Add(key, e.MessageData.Item(key))
				Next
				e.MessageData = table

				'Cross thread call
				Me.BeginInvoke(New EventHandler(Of ResponseTableEventArgs(Of Dictionary(Of Integer, SNMPVariables)))(AddressOf TableResponse), sender, e)
				Exit Sub
			End If

			'Get rid of old table
			clearActiveAlarmsTable()

			'Fill in table
			Dim newItem As ListViewItem
			Dim newSubItem As ListViewItem.ListViewSubItem
			' An empty or missing table leaves the list cleared and Save disabled but re-enables
			' refresh; the visibility of the list and the no-items label is not changed here.
			If e.MessageData Is Nothing OrElse e.MessageData.Count = 0 Then
				'Enable refresh option since there was no table so user may have the chance to refresh and get a table...
				tbbRefresh.Enabled = True
				mnuRefresh.Enabled = True
				Exit Sub
			End If

			'Add row by row to the table
			For Each row As SNMPVariables In e.MessageData.Values
				newItem = New ListViewItem
				newItem.UseItemStyleForSubItems = True

				' The reboot time is chosen by the community stamped on the response, while the
				' interface lookup below uses the community currently selected in the form.
				Dim rebootTime As Date
				If e.Community = eCommunityType.eCommPublicSite1 Then
					rebootTime = Link.LocalSiteReflector.RebootTime
				Else
					rebootTime = Link.RemoteSiteReflector.RebootTime
				End If

				'Date
				newItem.Text = GetDateTimeStrNew(row(0).Value, rebootTime)

				'Description
				newSubItem = New ListViewItem.ListViewSubItem
				newSubItem.Text = row(1).Value
				newSubItem = newItem.SubItems.Add(newSubItem)

				'Interface
				newSubItem = New ListViewItem.ListViewSubItem
				' Column 2 holds an interface identifier, which the model turns into readable text
				' for the selected community.
				newSubItem.Text = m_ActiveAlarmModel.GetInterfaceDescription(row(2).Value, m_communityType)
				newSubItem = newItem.SubItems.Add(newSubItem)

				'Define item's color
				newItem.ForeColor = getSeverityColor(row(3).Value)

				'Add new item to table
				newItem = lstActiveAlarms.Items.Add(newItem)
			Next

			'Make sure list view is visible and label is invisible
			lstActiveAlarms.Visible = True
			lblNoItems.Visible = False

			'Enable save option
			mnuSave.Enabled = True
			tbbSave.Enabled = True

			'Enable refresh
			tbbRefresh.Enabled = True
			mnuRefresh.Enabled = True
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Handle No Table Response "
	'Handles in case of no response
	Private Sub BLNoTableResponse( _
	  ByVal sender As Object, _
	  ByVal e As NoResponseEventArgs)
		' Marshalled before the stage check, whereas TableResponse filters by stage first.
		If Me.InvokeRequired = True Then
			'Cross thread call
			Me.BeginInvoke(New EventHandler(Of NoResponseEventArgs)(AddressOf BLNoTableResponse), sender, e)
			Exit Sub
		End If

		' A missing reply to the alarms query swaps the list for the no-items label and disables
		' Save. Only the toolbar refresh button is re-enabled; the Refresh menu item keeps its
		' state.
		If e.QueryStage = eQueryStages.eQueryStage_ActiveAlarmsTable Then
			'Set visibility on
			lstActiveAlarms.Visible = False
			lblNoItems.Visible = True

			'Disable save option
			mnuSave.Enabled = False
			tbbSave.Enabled = False

			'Enable refresh
			tbbRefresh.Enabled = True

			Exit Sub
		End If
	End Sub
#End Region

#Region " Get Severity Color "
	'Returns the color in accordance with the given severity value
	Private Function getSeverityColor(ByVal p_severityValue As String) As Color
		' Empty or non-numeric text yields black, and any numeric value not listed maps to the
		' Info color. Examples: "16" gives the Major color, "5" the Info color, "" black. A
		' Nothing argument throws on Equals, and the Catch returns black.
		Try
			Dim returnColor As Color = Color.Black
			Dim tempSeverity As Integer = 0
			If Not p_severityValue.Equals(String.Empty) AndAlso _
			  IsNumeric(p_severityValue) = True Then
				' Numeric text that is not a whole number within Integer range makes
				' Convert.ToInt32 throw, and the Catch returns black.
				tempSeverity = Convert.ToInt32(p_severityValue)
				Select Case tempSeverity
					Case eAlarmSeverity.eAASeverityEvent
						returnColor = ColorBySeverity(eTrapType.eTrapType_Info)
					Case eAlarmSeverity.eAASeverityNormal
						returnColor = ColorBySeverity(eTrapType.eTrapType_Normal)
					Case eAlarmSeverity.eAASeverityWarning
						returnColor = ColorBySeverity(eTrapType.eTrapType_Warning)
					Case eAlarmSeverity.eAASeverityMinor
						returnColor = ColorBySeverity(eTrapType.eTrapType_Minor)
					Case eAlarmSeverity.eAASeverityMajor
						returnColor = ColorBySeverity(eTrapType.eTrapType_Major)
					Case eAlarmSeverity.eAASeverityCritical
						returnColor = ColorBySeverity(eTrapType.eTrapType_Critical)
					Case Else
						returnColor = ColorBySeverity(eTrapType.eTrapType_Info)
				End Select
			End If
			Return returnColor
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
			Return Color.Black
		End Try
	End Function
#End Region

#Region " Save the Table to File "
	'Saves the table to file
	Private Sub saveAATableToFile()
		' Builds a default file name from the checked site, shows the save dialog, then writes the
		' header line and one tab-separated line per row. Cancelling the dialog writes nothing.
		Try
			Dim sw As System.IO.StreamWriter

			'Get the report header
			Dim reportHeader As String = ""
			Dim reportRow As String = ""

			'Create a strings in which to save the rows and the header
			Dim dateRow As Integer
			Dim dateCol As Integer

			Dim tempItem As ListViewItem
			Dim tempSubItem As ListViewItem.ListViewSubItem
			Dim tempColumn As ColumnHeader

			Dim tab As String = "" & TAB_SEPERATOR

			'Get title
			Dim newTitle As String = ""
			Dim currTitle As String = ""
			' If neither site is checked, the title ends with the bare delimiter, as in
			' frmActiveAlarmsTitle & " - ".
			If mnuLocalSite.Checked Then
				currTitle = m_actualLocalSiteName
			ElseIf mnuRemoteSite.Checked Then
				currTitle = m_actualRemoteSiteName
			End If

			'Initialize window title 
			newTitle = frmActiveAlarmsTitle & MINUS_DELIMETER & currTitle

			'Initialize save dialogue essentials
			dlgSave.Title = frmActiveAlarmsMsg_SaveReport
			dlgSave.CheckFileExists = False
			dlgSave.Filter = REPORT_FILTER
			' The title may contain characters not allowed in file names; SanitizeFilename is
			' given "_" to put in their place.
			dlgSave.FileName = SanitizeFilename(newTitle, "_")
			dlgSave.DefaultExt = REPORT_FILE_EXTENSION
			dlgSave.AddExtension = True
			dlgSave.InitialDirectory = m_initialSaveDirectory
			dlgSave.RestoreDirectory = True

			'Present to user the save dialogue
			If dlgSave.ShowDialog() = DialogResult.OK Then
				'Delete file's previous contents
				If IO.File.Exists(dlgSave.FileName) = True Then
					IO.File.Delete(dlgSave.FileName)
				End If

				'Update the initial save directory to be this current directory
				If Not dlgSave.FileName Is Nothing Then
					' The chosen folder becomes InitialDirectory for the next save during this
					' form's life; it is not stored in the registry.
					Dim directory As String = System.IO.Path.GetDirectoryName(dlgSave.FileName)
					If Not directory Is Nothing AndAlso Not directory.Equals(String.Empty) Then
						m_initialSaveDirectory = directory
					End If
				End If

				sw = New System.IO.StreamWriter(dlgSave.FileName)

				'Print header to the stream
				reportHeader = ""
				' Header fields are joined with tabs, with no tab after the last one. A column
				' with no text still adds its separator, so the fields stay aligned. Example:
				' Date, Description and Interface give Date, tab, Description, tab, Interface.
				For dateCol = 0 To lstActiveAlarms.Columns.Count - 1
					tempColumn = lstActiveAlarms.Columns.Item(dateCol)

					If Not tempColumn Is Nothing AndAlso Not tempColumn.Text Is Nothing Then
						If dateCol = lstActiveAlarms.Columns.Count - 1 Then
							'Don't add tab
							reportHeader &= tempColumn.Text
						Else
							'Add tab
							reportHeader = reportHeader & tempColumn.Text & tab
						End If
					Else
						If dateCol <> lstActiveAlarms.Columns.Count - 1 Then
							reportHeader &= tab
						End If
					End If
				Next
				sw.WriteLine(reportHeader)

				'Run through items in table - print them immediatly to the stream
				For dateRow = 0 To lstActiveAlarms.Items.Count - 1
					tempItem = lstActiveAlarms.Items.Item(dateRow)
					reportRow = ""
					For dateCol = 0 To tempItem.SubItems.Count - 1
						tempSubItem = tempItem.SubItems.Item(dateCol)
						If Not tempSubItem Is Nothing AndAlso Not tempSubItem.Text Is Nothing Then
							If dateCol = tempItem.SubItems.Count - 1 Then
								'Don't add tab
								reportRow &= tempSubItem.Text
							Else
								'Add tab
								reportRow = reportRow & tempSubItem.Text & tab
							End If
						Else
							If dateCol <> tempItem.SubItems.Count - 1 Then
								reportRow &= tab
							End If
						End If
					Next
					sw.WriteLine(reportRow)
				Next

				' Closing the writer flushes the buffered lines to the file.
				sw.Close()
				IO.Directory.SetCurrentDirectory("C:\")
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Close the form "
	'Close resources
	Public Sub closeForm()
		' Detaches the state, table and menu Click handlers and empties the list. ListView.Clear
		' removes the columns as well as the items.
		Try
			'Remove handlers
			removeHandlers()

			'Get rid of table
			If Not lstActiveAlarms.Items Is Nothing AndAlso _
			  lstActiveAlarms.Items.Count > 0 Then
				lstActiveAlarms.Clear()
			End If

			'Release vars
			m_localSiteName = Nothing
			m_remoteSiteName = Nothing

			'Release Registry vars
			m_realFormHeight = Nothing

			'Release Save dialogue vars
			m_initialSaveDirectory = Nothing

			'Release names vars
			m_actualLocalSiteName = Nothing
			m_actualRemoteSiteName = Nothing
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Refresh Active Alarms Table "
	'Updates the active alarms table
	Private Sub refreshActiveAlarmsTable()
		' The list is cleared first, so stale rows are not shown while the new query is pending.
		' The wait cursor lasts only until the asynchronous request has been sent.
		Try
			'Get rid of old table
			clearActiveAlarmsTable()

			Me.Cursor = Cursors.WaitCursor

			'Send request for new table via the link controller
			m_ActiveAlarmModel.GetActiveAlarmsTableAsynch(m_communityType)
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		Finally
			Me.Cursor = Cursors.Arrow
		End Try
	End Sub
#End Region

#Region " Clear the Active Alarms Table "
	'Clears the active alarms table
	Private Sub clearActiveAlarmsTable()
		Try
			' Only the rows are removed and the columns stay, unlike the ListView.Clear used when
			' closing.
			If Not lstActiveAlarms Is Nothing AndAlso _
			  Not lstActiveAlarms.Items Is Nothing Then
				lstActiveAlarms.Items.Clear()
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Init toolbar images"
	''' <summary>
	''' Initializes the toolbar's images
	''' </summary>
	''' <remarks>
	''' This toolbar is not bounded to the other toolbar objects in the MDI, therefore 
	''' it iniitalizes its images in a direct manner
	''' </remarks>
	Private Sub InitToolbarImageList()
		' The indices refer to the order of images in ImageListToolBar, so reordering that list
		' means changing these numbers.
		Try
			'The imagelist is bounded to the toolbar by setting the tb.ImageList
			tbMain.ImageList = ImageListToolBar

			'Set toolbar buttons index to the correct image
			tbbSave.ImageIndex = 0
			tbbRefresh.ImageIndex = 1
			tbbClose.ImageIndex = 2
			tbbLocations.ImageIndex = 3
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Load and Save form settings "
	''' <summary>
	''' 	Loads previous form's settings
	''' </summary>
	''' <remarks>
	''' 	Restores all of the previous form's inputs
	''' </remarks>
	Private Sub loadFormSettings()
		' Each value starts at its default and is replaced only by a registry value that exists
		' and is numeric. The window state must also lie between 0 and 2, and the width and height
		' must not be negative. A missing Top or Left sets m_registryValuesMissing, which skips
		' applying the position here and makes Load center the form.
		Try

			Dim tempWindowState As Integer = DEFUALT_FORM_WINDOW_STATE
			Dim tempTop As String = DEFUALT_FORM_TOP.ToString
			Dim tempLeft As String = DEFUALT_FORM_LEFT.ToString
			Dim tempWidth As String = DEFUALT_FORM_WIDTH.ToString
			Dim tempHeight As String = DEFUALT_FORM_HEIGHT.ToString
			Dim tempDateTimeWidth As String = DEFUALT_COL_DATE_TIME_WIDTH.ToString
			Dim tempDescrWidth As String = DEFUALT_COL_DESCRIPTION_WIDTH.ToString
			Dim tempInterfaceWidth As String = DEFUALT_COL_INTERFACE_WIDTH.ToString

			'Temporary string
			Dim tempString As String = ""

			'Get Window State
			If GetRegistryValues(REG_FORM_WINDOW_STATE, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True AndAlso _
			  Convert.ToInt32(tempString) >= 0 AndAlso _
			  Convert.ToInt32(tempString) <= 2 Then
				' 0, 1 and 2 are the FormWindowState values Normal, Minimized and Maximized; any
				' other stored number keeps the default 0.
				tempWindowState = Convert.ToInt32(tempString)
			End If

			'Get Top
			If GetRegistryValues(REG_FORM_TOP, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True Then
				tempTop = tempString
			Else
				m_registryValuesMissing = True
			End If

			'Get Left
			If GetRegistryValues(REG_FORM_LEFT, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True Then
				tempLeft = tempString
			Else
				m_registryValuesMissing = True
			End If

			'Get Width
			If GetRegistryValues(REG_FORM_WIDTH, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True AndAlso _
			  Convert.ToInt32(tempString) >= 0 Then
				tempWidth = tempString
			End If

			'Get Height
			If GetRegistryValues(REG_FORM_HEIGHT, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True AndAlso _
			  Convert.ToInt32(tempString) >= 0 Then
				tempHeight = tempString
			End If

			'Get Column's Widths
			If GetRegistryValues(REG_COL_DATE_TIME_WIDTH, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True Then
				tempDateTimeWidth = tempString
			Else
				' A missing date-time width is computed from the list font rather than taken from
				' the constant, so a long date format still fits.
				tempDateTimeWidth = getInitialDateTimeColumnWidth.ToString
			End If

			If GetRegistryValues(REG_COL_DESCRIPTION_WIDTH, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True Then
				tempDescrWidth = tempString
			End If

			If GetRegistryValues(REG_COL_INTERFACE_WIDTH, tempString, REG_FORM_SUB_DIR) = True AndAlso _
			  Not tempString Is Nothing AndAlso IsNumeric(tempString) = True Then
				tempInterfaceWidth = tempString
			End If

			'Set the form's windows state (only if it is not maximized)
			Me.WindowState = CType(tempWindowState, FormWindowState)
			If Me.WindowState <> FormWindowState.Maximized Then
				'Set Position and Dimensions
				If m_registryValuesMissing = False Then
					Me.Top = Convert.ToInt32(tempTop)
					Me.Left = Convert.ToInt32(tempLeft)
				End If
				Me.Width = Convert.ToInt32(tempWidth)
				Me.Height = Convert.ToInt32(tempHeight)
			End If

			'Set real form's height
			m_realFormHeight = Convert.ToInt32(tempHeight)
			m_realFormWidth = Convert.ToInt32(tempWidth)
			m_realFormTop = Convert.ToInt32(tempTop)
			m_realFormLeft = Convert.ToInt32(tempLeft)

			'Set column's widths
			Me.clmDateTime.Width = Convert.ToInt32(tempDateTimeWidth)
			Me.clmAlarmDescription.Width = Convert.ToInt32(tempDescrWidth)
			Me.clmInterface.Width = Convert.ToInt32(tempInterfaceWidth)
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Sets the form's inputs in the registry
	''' </summary>
	''' <remarks></remarks>
	Private Sub saveFormSettings()
		' Reads the live form and column sizes and writes them as strings; loadFormSettings does
		' the range checks when they are read back.
		Try
			Dim tempWindowState As Integer = DEFUALT_FORM_WINDOW_STATE
			Dim tempTop As String = ""
			Dim tempLeft As String = ""
			Dim tempWidth As String = ""
			Dim tempHeight As String = ""
			Dim tempDateTimeWidth As String = DEFUALT_COL_DATE_TIME_WIDTH.ToString
			Dim tempDescrWidth As String = DEFUALT_COL_DESCRIPTION_WIDTH.ToString
			Dim tempInterfaceWidth As String = DEFUALT_COL_INTERFACE_WIDTH.ToString

			tempWindowState = CType(Me.WindowState, Integer)
			tempTop = Me.Top.ToString
			tempLeft = Me.Left.ToString
			tempWidth = Me.Width.ToString
			tempHeight = Me.Height.ToString
			tempDateTimeWidth = Me.clmDateTime.Width.ToString
			tempDescrWidth = Me.clmAlarmDescription.Width.ToString
			tempInterfaceWidth = Me.clmInterface.Width.ToString

			SetRegistryValues(REG_FORM_WINDOW_STATE, tempWindowState.ToString, REG_FORM_SUB_DIR)

			'Do not save top, left, width, and height is the window is maximized
			If Me.WindowState <> FormWindowState.Maximized Then
				SetRegistryValues(REG_FORM_TOP, tempTop, REG_FORM_SUB_DIR)
				SetRegistryValues(REG_FORM_LEFT, tempLeft, REG_FORM_SUB_DIR)
				SetRegistryValues(REG_FORM_WIDTH, tempWidth, REG_FORM_SUB_DIR)
				SetRegistryValues(REG_FORM_HEIGHT, tempHeight, REG_FORM_SUB_DIR)
			End If

			SetRegistryValues(REG_COL_DATE_TIME_WIDTH, tempDateTimeWidth, REG_FORM_SUB_DIR)
			SetRegistryValues(REG_COL_DESCRIPTION_WIDTH, tempDescrWidth, REG_FORM_SUB_DIR)
			SetRegistryValues(REG_COL_INTERFACE_WIDTH, tempInterfaceWidth, REG_FORM_SUB_DIR)
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Restore Defaults "
	''' <summary>
	''' Restores form's size defaults
	''' </summary>
	''' <remarks>
	''' Restores original width, height and location
	''' </remarks>
	Private Sub restoreFormSizeDefaults()
		' The window state is forced to Normal so the default size and the centering take effect;
		' the new sizes reach the registry only when the form closes.
		Try
			'First set size then set location according to screen center (width x height)
			Me.Width = DEFUALT_FORM_WIDTH
			Me.Height = DEFUALT_FORM_HEIGHT
			Me.clmDateTime.Width = DEFUALT_COL_DATE_TIME_WIDTH
			' Replaces the value set just above: getInitialDateTimeColumnWidth returns the larger
			' of the current width, now 151, and the font-based estimate.
			Me.clmDateTime.Width = getInitialDateTimeColumnWidth()
			Me.clmAlarmDescription.Width = DEFUALT_COL_DESCRIPTION_WIDTH
			Me.clmInterface.Width = DEFUALT_COL_INTERFACE_WIDTH

			'Center form
			Me.StartPosition = FormStartPosition.CenterScreen
			Me.WindowState = FormWindowState.Normal
			Me.CenterToScreen()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Set Sites Names "
	''' <summary>
	''' Each name is applied only when non-empty, so a missing reflector name keeps the previous
	''' menu caption and report title.
	''' </summary>
	Private Sub setSitesNames(ByVal p_localSiteName As String, ByVal p_remoteSiteName As String)
		Try
			If Not p_localSiteName Is Nothing AndAlso Not p_localSiteName.Equals(String.Empty) Then
				mnuLocalSite.MenuTextPrefix = "&1 "			'Hardcoded for now...
				mnuLocalSite.MenuTextPostfix = p_localSiteName
				mnuLocalSiteMenu.MenuTextPrefix = "&1 "				'Hardcoded for now...
				mnuLocalSiteMenu.MenuTextPostfix = p_localSiteName
				m_actualLocalSiteName = p_localSiteName
			End If
			If Not p_remoteSiteName Is Nothing AndAlso Not p_remoteSiteName.Equals(String.Empty) Then
				mnuRemoteSite.MenuTextPrefix = "&2 "				'Hardcoded for now...
				mnuRemoteSite.MenuTextPostfix = p_remoteSiteName
				mnuRemoteSiteMenu.MenuTextPrefix = "&2 "			'Hardcoded for now...
				mnuRemoteSiteMenu.MenuTextPostfix = p_remoteSiteName
				m_actualRemoteSiteName = p_remoteSiteName
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " Get Initial DateTime Column Width "
	''' <summary>
	''' Multiplies the character count of the latest possible DateTime, formatted in the current
	''' culture, by the font size in points, and never returns less than the current column width.
	''' Example: a 22-character string with an 8.25 pt font gives CInt(181.5) = 182. Returns -1 only
	''' after logging an exception.
	''' </summary>
	Private Function getInitialDateTimeColumnWidth() As Integer
		Try
			Dim tempColWidth As Integer = 0
			Dim currentColWidth As Integer = 0

			currentColWidth = Me.clmDateTime.Width
			Dim tempDate As DateTime = New DateTime(9999, 12, 31, 23, 59, 59)
			tempColWidth = CInt(tempDate.ToString.Length * Me.lstActiveAlarms.Font.SizeInPoints)
			If tempColWidth > currentColWidth Then
				currentColWidth = tempColWidth
			End If
			tempDate = Nothing

			Return currentColWidth
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
			Return -1
		End Try

	End Function
#End Region

#Region " Check if remote target is accessible "
	''' <summary>
	''' True only for the same connected or querying statuses that enable everything in
	''' LinkStatusUpdated; false when there is no basic data object.
	''' </summary>
	Private Function isRemoteTargetAccessible() As Boolean
		Try
			Dim isOK As Boolean = False
			'Find link status
			If Not Link.BasicDataObj Is Nothing Then
				Select Case Link.BasicDataObj.LinkStatus
					Case eLinkStatus.eLinkStatus_MonitoringQuerySent, _
						  eLinkStatus.eLinkStatus_MonitoringConnected, _
						  eLinkStatus.eLinkStatus_ControlQuerySent, _
						  eLinkStatus.eLinkStatus_ControlConnected, _
						  eLinkStatus.eLinkStatus_VerboseQuerySent, _
						  eLinkStatus.eLinkStatus_VerboseConnected

						isOK = True
					Case Else
						isOK = False
				End Select
			End If
			Return isOK
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
			Return False
		End Try
	End Function
#End Region

#Region " Init Help Menu "
	''' <summary>
	''' The "&lt;NoFile&gt;" marker hides only the application help item, while a help path that
	''' does not exist hides the whole Help menu.
	''' </summary>
	Private Sub InitHelpMenu()
		Try
			If HelpPath = "<NoFile>" Then
				mnuAppHelp.Visible = False
			ElseIf System.IO.File.Exists(HelpPath) Then
				mnuAppHelp.Visible = True
				mnuHelp.Visible = True
				mnuAppHelp.Text = SeltaVelName & " " & genTxt_mnuHelp & "..."
			Else
				mnuAppHelp.Visible = False
				mnuHelp.Visible = False
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " GUI event handlers "
	''' <summary>
	''' Form's toolbar events handler
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub tbMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbMain.ButtonClick
		' Refresh disables both refresh controls until a reply arrives; TableResponse re-enables
		' both, BLNoTableResponse only the toolbar button.
		Try
			If e.Button Is tbbSave Then
				saveAATableToFile()
			ElseIf e.Button Is tbbRefresh Then
				'Disable toolbar and menu refresh options
				tbbRefresh.Enabled = False
				mnuRefresh.Enabled = False
				refreshActiveAlarmsTable()
			ElseIf e.Button Is tbbClose Then
				Me.Close()
			ElseIf e.Button Is tbbLocations Then
				' The drop-down opens just below the Locations button, placed by the button's
				' rectangle in toolbar coordinates.
				ctxLocations.Show(tbMain, New Point(tbbLocations.Rectangle.Left, tbbLocations.Rectangle.Bottom))
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try

	End Sub

	Private Sub mnuSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSave.Click
		Try
			saveAATableToFile()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClose.Click
		Try
			Me.Close()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Handles both the menu-bar and the context-menu entry; the title uses the live reflector name
	''' rather than the cached m_actualLocalSiteName.
	''' </summary>
	Private Sub mnuLocalSite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLocalSite.Click, mnuLocalSiteMenu.Click
		Try
			m_communityType = eCommunityType.eCommPublicSite1
			Me.Text = frmActiveAlarmsTitle & MINUS_DELIMETER & Link.LocalSiteReflector.Name
			mnuLocalSite.Checked = True
			mnuRemoteSite.Checked = False
			mnuLocalSiteMenu.Checked = True
			mnuRemoteSiteMenu.Checked = False

			'Refresh table as soon as location is changed
			refreshActiveAlarmsTable()

			'Enable refresh option
			tbbRefresh.Enabled = True
			mnuRefresh.Enabled = True

		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Same steps as the local-site handler for site 2, except that the refresh controls are left
	''' as they are.
	''' </summary>
	Private Sub mnuRemoteSite_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemoteSite.Click, mnuRemoteSiteMenu.Click
		Try
			m_communityType = eCommunityType.eCommPublicSite2
			Me.Text = frmActiveAlarmsTitle & MINUS_DELIMETER & Link.RemoteSiteReflector.Name
			mnuLocalSite.Checked = False
			mnuRemoteSite.Checked = True
			mnuLocalSiteMenu.Checked = False
			mnuRemoteSiteMenu.Checked = True


			'Refresh table as soon as location is changed
			refreshActiveAlarmsTable()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRefresh.Click
		Try
			refreshActiveAlarmsTable()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub mnuRestoreFormDefaults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRestoreFormDefaults.Click
		Try
			restoreFormSizeDefaults()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Settings are saved first, while the list still has its columns; closeForm then detaches the
	''' handlers and clears the list.
	''' </summary>
	Private Sub frmActiveAlarms_Closing( _
	  ByVal sender As Object, _
	  ByVal e As System.ComponentModel.CancelEventArgs) _
	  Handles MyBase.Closing
		Try
			saveFormSettings()
			closeForm()
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Load runs after the constructor, so these bounds from loadFormSettings are set once more
	''' when the form is first shown. If position values were missing, the form is centered instead.
	''' </summary>
	Private Sub frmActiveAlarms_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			'Update size only when form is OPENING - not re-loading!!!
			Me.Height = m_realFormHeight
			Me.Width = m_realFormWidth
			Me.Top = m_realFormTop
			Me.Left = m_realFormLeft

			'Avoid screen flickering
			If m_registryValuesMissing = True AndAlso Me.WindowState <> FormWindowState.Maximized Then
				Me.WindowState = FormWindowState.Normal
				Me.StartPosition = FormStartPosition.CenterScreen
				Me.CenterToScreen()
			End If

			InitHelpMenu()

		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	Private Sub mnuAppHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAppHelp.Click
		Try
			ShowContextHelp(Me, False)
		Catch ex As Exception
			' A failure to open help is shown to the user together with the help path instead of
			' being logged.
			MessageBox.Show(Me, frmMDIMsg_CannotOpenFile & Environment.NewLine & HelpPath, SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub
#End Region

#Region " Add Handlers "
	''' <summary>
	''' MCU and PCU projects listen to the link manager's state machine and GSS projects to the
	''' device manager's; other project types get no state events. The table and no-response
	''' handlers are attached for every project type.
	''' </summary>
	Private Sub addHandlers()
		Try
			'Add state changed event 
			If LinkType = eProjectType.eProjType_MCU _
			  OrElse LinkType = eProjectType.eProjType_PCU Then
				AddHandler LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
			End If
			If LinkType = eProjectType.ePrjType_GSS Then
				AddHandler DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
			End If

			'Add table asynch response events
			AddHandler BLCLAdapter.TableAsynchResponse, AddressOf TableResponse
			AddHandler BLCLAdapter.BLNoResponse, AddressOf BLNoTableResponse
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' A p_releaseMenus of False, used by the transition handlers, keeps the menu Click handlers so
	''' the menus still work after a disconnect. If the relevant manager is Nothing, the method
	''' returns before detaching the menu and table handlers.
	''' </summary>
	Private Sub removeHandlers(Optional ByVal p_releaseMenus As Boolean = True)
		Try
			'Remove state change handlers
			If LinkType = eProjectType.eProjType_MCU _
			  OrElse LinkType = eProjectType.eProjType_PCU Then
				If LinkManager Is Nothing Then
					Exit Sub
				End If
				RemoveHandler LinkManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompleted
			End If
			If LinkType = eProjectType.ePrjType_GSS Then
				If DeviceManager Is Nothing Then
					Exit Sub
				End If
				RemoveHandler DeviceManager.BLStateMachine.TransitionCompleted, AddressOf TransitionCompletedGSS
			End If


			If p_releaseMenus AndAlso Not mnuSave Is Nothing Then
				RemoveHandler mnuSave.Click, AddressOf mnuSave_Click
			End If
			If p_releaseMenus AndAlso Not mnuClose Is Nothing Then
				RemoveHandler mnuClose.Click, AddressOf mnuClose_Click
			End If
			If p_releaseMenus AndAlso Not mnuRefresh Is Nothing Then
				RemoveHandler mnuRefresh.Click, AddressOf mnuRefresh_Click
			End If
			If p_releaseMenus AndAlso Not mnuRestoreFormDefaults Is Nothing Then
				RemoveHandler mnuRestoreFormDefaults.Click, AddressOf mnuRestoreFormDefaults_Click
			End If
			If p_releaseMenus AndAlso Not mnuLocalSite Is Nothing Then
				RemoveHandler mnuLocalSite.Click, AddressOf mnuLocalSite_Click
			End If
			If p_releaseMenus AndAlso Not mnuRemoteSite Is Nothing Then
				RemoveHandler mnuRemoteSite.Click, AddressOf mnuRemoteSite_Click
			End If

			'Remove table asynch response events
			RemoveHandler BLCLAdapter.TableAsynchResponse, AddressOf TableResponse
			RemoveHandler BLCLAdapter.BLNoResponse, AddressOf BLNoTableResponse
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Disposes six menu items, each only if it is set.
	''' </summary>
	Private Sub killMenuItems()
		Try
			If Not mnuSave Is Nothing Then
				mnuSave.Dispose()
			End If
			If Not mnuClose Is Nothing Then
				mnuClose.Dispose()
			End If
			If Not mnuRefresh Is Nothing Then
				mnuRefresh.Dispose()
			End If
			If Not mnuRestoreFormDefaults Is Nothing Then
				mnuRestoreFormDefaults.Dispose()
			End If
			If Not mnuLocalSite Is Nothing Then
				mnuLocalSite.Dispose()
			End If
			If Not mnuRemoteSite Is Nothing Then
				mnuRemoteSite.Dispose()
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " State Change Handler "
	Private Sub TransitionCompleted( _
		ByVal sender As Object, _
		ByVal e As TransitionCompletedEventArgs)
		Try
			Dim eventID As WmuxBusinessLogic.CBLStateMachine.EventID
			' The event carries a raw identifier, which is cast to the link state machine's
			' EventID before comparing.
			eventID = CType(e.EventID, WmuxBusinessLogic.CBLStateMachine.EventID)

			' On disconnect the state and table handlers are removed on the raising thread, before
			' marshalling, so no further table or state events reach this form; its menu items keep
			' theirs. The UI-thread pass repeats the removal.
			If eventID = WmuxBusinessLogic.CBLStateMachine.EventID.EIDConnectionOff Then
				removeHandlers(False)
			End If

			If Me.InvokeRequired = True Then
				'reccursively call back this function from UI thread
				Me.BeginInvoke(New SynchDelegate(AddressOf TransitionCompleted), sender, e)
				Exit Sub
			End If

			' EIDLinkOff matches the degraded-link case of LinkStatusUpdated, and EIDLinkOn
			' matches its connected case; any other event changes nothing.
			Select Case eventID
				Case WmuxBusinessLogic.CBLStateMachine.EventID.EIDLinkOff
					'Disable only remote site 
					If mnuLocalSite.Checked Then
						tbbRefresh.Enabled = True
						mnuRefresh.Enabled = True
					ElseIf mnuRemoteSite.Checked Then
						tbbRefresh.Enabled = False
						mnuRefresh.Enabled = False
					End If
					tbbLocations.Enabled = True
					mnuSites.Enabled = True
					mnuLocalSite.Enabled = True
					mnuRemoteSite.Enabled = False				'Connection is bad...
					mnuLocalSiteMenu.Enabled = True
					mnuRemoteSiteMenu.Enabled = False				'Connection is bad...

				Case WmuxBusinessLogic.CBLStateMachine.EventID.EIDLinkOn
					tbbRefresh.Enabled = True
					tbbLocations.Enabled = True
					mnuRefresh.Enabled = True
					mnuSites.Enabled = True
					mnuLocalSite.Enabled = True
					mnuRemoteSite.Enabled = True
					mnuLocalSiteMenu.Enabled = True
					mnuRemoteSiteMenu.Enabled = True

					'set site names
					setSitesNames(Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name)

				Case WmuxBusinessLogic.CBLStateMachine.EventID.EIDConnectionOff
					'Disable all 
					tbbRefresh.Enabled = False
					tbbLocations.Enabled = False
					mnuRefresh.Enabled = False
					mnuSites.Enabled = False
					mnuLocalSite.Enabled = False
					mnuRemoteSite.Enabled = False
					mnuLocalSiteMenu.Enabled = False
					mnuRemoteSiteMenu.Enabled = False
			End Select
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region

#Region " GSS - State Change Handler "
	''' <summary>
	''' Only ConnectionOff has an effect: it detaches the state and table handlers on the raising
	''' thread, as in TransitionCompleted, and then disables every refresh and site control on the
	''' UI thread.
	''' </summary>
	Private Sub TransitionCompletedGSS( _
	  ByVal sender As Object, _
	  ByVal e As TransitionCompletedEventArgs)
		Try
			Dim eventID As WmuxBusinessLogic.CGSSStateMachine.EventID
			eventID = CType(e.EventID, WmuxBusinessLogic.CGSSStateMachine.EventID)

			If eventID = WmuxBusinessLogic.CGSSStateMachine.EventID.ConnectionOff Then
				removeHandlers(False)
			End If

			'Test if the call is requested from the GUI context
			If Me.InvokeRequired = True Then
				'reccursively call back this function from UI thread
				Me.BeginInvoke(New SynchDelegate(AddressOf TransitionCompletedGSS), sender, e)
				Exit Sub
			End If

			'this callback happens only in 'Disconnect'
			If eventID = WmuxBusinessLogic.CGSSStateMachine.EventID.ConnectionOff Then
				tbbRefresh.Enabled = False
				tbbLocations.Enabled = False
				mnuRefresh.Enabled = False
				mnuSites.Enabled = False
				mnuLocalSite.Enabled = False
				mnuRemoteSite.Enabled = False
				mnuLocalSiteMenu.Enabled = False
				mnuRemoteSiteMenu.Enabled = False
			End If
		Catch ex As Exception
			addToLog(ex.StackTrace, ex.Message)
		End Try
	End Sub
#End Region
End Class
