' Holds the fields, constants, events and designer controls of the LinkWiz form, a Windows Forms
' wizard built from WizardControl pages that configure a radio link. Device settings are named by
' attribute strings such as "winlink1000OduAirDesiredRate", and some carry an index after a "|"
' delimiter. Layout constants set where the TDM clock lists, the master clock group and the
' progress bars are placed. Controls declared WithEvents can be wired through Handles clauses,
' while the few declared plainly need AddHandler. The methods of the class share all of these
' members, and the Sleep helper blocks the calling thread.
Imports System
Imports System.Runtime.InteropServices
Imports System.Threading
Imports WizardControl

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports WmuxCommonCS.GlobalConsts
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports BraveRo
Imports WmuxCommonCS.IPAddress

Partial Public Class LinkWiz
    Inherits System.Windows.Forms.Form

    'Timer counter for link evaluation use
    Private m_BLCLAdapter As ICommunicationAdapter

    Private Community As WmuxCommonCS.GlobalConsts.eCommunityType
    Private Low As Integer
    Private High As Integer
    Private Increment As Integer
    Private m_bChangingRate As Boolean
    Private lblEthernetBW As String
    Private m_mainProgressBar As ProgressFrm
    Private m_pProductID As CProductID
    Private m_progressBar As BraveRo.ProgressFrm
    Friend m_wizardValidateArgs As WizardControl.WizardPageValidateEventArgs    'message parameter, updated by pages validation events
    Private m_msgTitle As String                    'error message box caption
    Private m_userSelectedChannel As Double          'For resync. dialog usage to store the user selceted channel
    Private m_frmLinkPassword As frmLinkPassword

    'TTC elements:
    Private m_TTCDesiredState As eTTCDesiredStates ' The last selected desired state
    Private m_TTCActualState As eTTCActualStates 'The current state the radio is in at any given moment

    'ARA control variable
    Private m_possibleServicesTable As Hashtable
    Private m_Info As WmuxCommonCS.Info
    'CBW HW detection flag
    Private m_ARATDMEvaluationCounter As Integer
    Private m_pMasterEthTDM As CMonitorReflectionObj
    Private m_availableServices() As CARAServiceWrapper
    Private m_retrieveDataTimer As System.Windows.Forms.Timer
    Private m_Regional As CRegional
    Private m_ssidIconInfo As CLabelNotify
    Private m_frmRingConfiguration As frmRingConfiguration

    Private Const OPEN_SERVICE_WAITING_DURATION As Integer = 8

    'Rate tool tips
    Friend ReadOnly RATE_EVALUATION_PREFIX_STR As String
    ''' <summary>
    ''' Being ReadOnly with no initializer, this and the prefix above can be assigned only in a
    ''' constructor of this class; until then they are Nothing.
    ''' </summary>
    Friend ReadOnly RATE_EVALUATION_POSTFIX_STR As String

    ''' <summary>
    ''' A Const, so its value is fixed at compile time, unlike the two ReadOnly strings above that
    ''' are set at construction.
    ''' </summary>
    Friend Const RATE_EVALUATION_ADAPTIVE_POSTFIX_STR As String = ")"

    Friend Const RATE_EVALUATION_TIMEOUT As Integer = 10

    Private Const CHK_AUTO_TOP_POSITION_NO_CBW As Integer = 52
    ''' <summary>
    ''' The two top positions differ by 20, so the check box sits 20 units lower in the layout that
    ''' has a CBW row.
    ''' </summary>
    Private Const CHK_AUTO_TOP_POSITION_WITH_CBW As Integer = 72

    'TAKE CARE - all the following LF constants are sized for 1366X768
    
    'TTC Column width ratio
    Private Const TTC_OPTION_COL_RATIO As Double = 0.05
    Private Const TTC_LOCAL_COL_RATIO As Double = 0.47
    ''' <summary>
    ''' The three ratios add up to 0.99 of the list width; for a list 600 pixels wide the columns
    ''' get 30, 282 and 282 pixels.
    ''' </summary>
    Private Const TTC_REMOTE_COL_RATIO As Double = 0.47

    'TTC MIB attribute and States:
    Private Const TTC_DESIRED_STATE_ATTR As String = "winlink1000IduTdmTxClockDesiredState|0"
    ''' <summary>
    ''' Like the rate tooltip strings, these four state texts are ReadOnly without initializers, so
    ''' only a constructor can set them.
    ''' </summary>
    Private ReadOnly TTC_STATE_TRANSPARENT As String
    Private ReadOnly TTC_STATE_INTERNAL As String
    Private ReadOnly TTC_STATE_LOOP_TIMED As String
    Private ReadOnly TTC_STATE_RECOVERED As String

    ''' <summary>
    ''' Splitting "winlink1000IduTdmTxClockDesiredState|0" on this character gives the attribute
    ''' name and the index "0"; the TMCC attribute string has the same shape.
    ''' </summary>
    Private Const ATTR_DELIMETER As String = "|"

    'TTC tooltip duration:
    Private Const TTC_TOOLTIP_DURATION As Integer = 30000

    Private Const TTC_LIST_HEIGHT_OFFSET As Integer = 20
    Private Const TTC_PANEL_HEIGHT_OFFSET As Integer = 2
    ''' <summary>
    ''' These three offsets are for the normal layout; the LF set below uses 2 instead of 3 for the
    ''' list items.
    ''' </summary>
    Private Const TTC_LIST_ITEMS_HEIGHT_OFFSET As Integer = 3
    Private Const TTC_FONT_NAME As String = "Tahoma"
    ''' <summary>
    ''' 8.25 is the usual Windows Forms default size for Tahoma, and 7 is the smaller alternative.
    ''' </summary>
    Private Const TTC_FONT_NORMAL_SIZE As Single = 8.25
    Private Const TTC_FONT_SMALL_SIZE As Single = 7
    'End of TTC constants decleration

    Private Const TTC_LF_LIST_HEIGHT_OFFSET As Integer = 20
    Private Const TTC_LF_PANEL_HEIGHT_OFFSET As Integer = 2
    Private Const TTC_LF_LIST_ITEMS_HEIGHT_OFFSET As Integer = 2
    ''' <summary>
    ''' Per the note above, these LF offsets are sized for a 1366x768 screen.
    ''' </summary>
    Private Const TMCC_LF_GROUP_HEIGHT_OFFSET As Integer = 3

    'TMCC MIB attribute
    Private Const TMCC_DESIRED_STATE_ATTR As String = "winlink1000IduTdmMasterClockDesired|0"

    ''' <summary>
    ''' A 31-bit mask fits in the non-sign bits of a 32-bit Integer, so every mask value from 0 to
    ''' 2147483647 stays positive.
    ''' </summary>
    Private Const TMCC_BITMASK_LENGTH As Integer = 31
    Private Const TMCC_TOP As Integer = 20
    Private Const TMCC_LEFT As Integer = 20
    Private Const TMCC_BIT_ON As Integer = 1

    ''' <summary>
    ''' Holds the same "|" character as ATTR_DELIMETER, so both constants split text the same way.
    ''' </summary>
    Private Const LINE_DELIMETER As String = "|"

    ' RATES
    Private Const ATTR_DESIRED_RATE_INDEX As String = "winlink1000OduAirDesiredRateIdx"
    Private Const ATTR_DESIRED_RATE As String = "winlink1000OduAirDesiredRate"

    ''' <summary>
    ''' Rate values are kept as strings, so comparisons with them are textual: "12" matches but
    ''' "12.0" does not.
    ''' </summary>
    Private Const RATE_VALUE_12Mbps As String = "12"
    Private Const RATE_VALUE_18Mbps As String = "18"
    Private Const RATE_VALUE_36Mbps As String = "36"
    Private Const RATE_VALUE_48Mbps As String = "48"

    Private Const RATE_BASE_INDEX As Integer = 0

    Private Const MAX_NUM_OF_ITERATIONS As Integer = 30

    Private Const SUBTREE_TIMEOUT As Integer = 900
    Private Const SUBTREE_MAX_PROCESSING_TIME_MSEC As Integer = 3000

    ''' <summary>
    ''' Dividing a bit count by one million gives megabits; 12345678 bits becomes 12.345678, which
    ''' the "0.00" bandwidth format shows as 12.35.
    ''' </summary>
    Private Const BITS_NUM_IN_MBITS As Double = 1000000

    'Ethernet Bandwidth format
    Private Const ETHERNET_BANDWIDTH_FORMAT_STYLE As String = "0.00"

    'Possible services table header
    Private Const POSSIBLE_SERVICES_RATE_INDEX As Integer = 0
    Private Const POSSIBLE_SERVICES_REMAINING_RATE_INDEX As Integer = 1
    ''' <summary>
    ''' Column positions in a row of the possible services table: rate at 0, remaining rate at 1,
    ''' trunk cost at 2.
    ''' </summary>
    Private Const POSSIBLE_SERVICES_TRUNK_COST_INDEX As Integer = 2

    'Services query result table header
    Private Const QUERY_RESULT_VAR_NAME_INDEX As Integer = 0
    Private Const QUERY_RESULT_VAR_VALUE_INDEX As Integer = 1
    Private Const QUERY_RESULT_VAR_VALUE_OID As Integer = 2
    ''' <summary>
    ''' The minimum size is one more than the highest index above, so a result row with fewer than 3
    ''' entries has no OID column.
    ''' </summary>
    Private Const QUERY_RESULT_MIN_SIZE As Integer = 3

    ''' <summary>
    ''' Dot separator between the numeric components of an SNMP object identifier.
    ''' </summary>
    Private Const OID_DELIMETER As String = "."

    'Swap Channel attributes
    Private Const ATTR_INSTALL_CHANNEL As String = "winlink1000OduAirFreq"
    ''' <summary>
    ''' The installation channel and the operating channel are read from two separate attributes, so
    ''' they can differ.
    ''' </summary>
    Private Const ATTR_OPERATING_CHANNEL As String = "winlink1000OduAirCurrentFreq"

    'Current wizard mode
    Private Const ATTR_SRV_MODE As String = "winlink1000OduSrvMode"

    'CBW+Rate evaluate attributes
    Private Const ATTR_CURRENT_RATE_VALUE As String = "winlink1000OduAirCurrentRate"
    Private Const INSTALL_MODE_RATE_VALUE As String = "6"
    ''' <summary>
    ''' String forms of the install rate; the index "1" matches the Integer INSTALL_RATE_INDEX
    ''' below.
    ''' </summary>
    Private Const INSTALL_MODE_RATE_INDEX As String = "1"

    Private Const INSTALL_RATE_INDEX As Integer = 1
    Private Const OPERATIONAL_RATE_INDEX As Integer = 2

    Private Const COLON_STR As String = ":"

    ''' <summary>
    ''' Uses -1 for a missing page, the same value that .NET IndexOf methods return when nothing is
    ''' found.
    ''' </summary>
    Private Const WIZARD_PAGE_INDEX_NOT_FOUND As Integer = -1

    'CBW constants
    Private Const CBW_5GHZ As Integer = 5
    Private Const CBW_10GHZ As Integer = 10
    Private Const CBW_20GHZ As Integer = 20

    'TDM Quality indications
    Private Const TDM_EVALUATION_TIMER_INTERVAL As Integer = 1000

    Private Const ARA_SERVICES_DISPLAY_MEMBER As String = "DisplayValue"
    ''' <summary>
    ''' Data binding looks these names up as properties of the bound items, so they must match
    ''' property names exactly. A renamed property breaks the binding with no compile-time error.
    ''' </summary>
    Private Const ARA_SERVICES_VALUE_MEMBER As String = "ServiceIndex"

    Friend Const COUNTERS_OFFSET As Long = 100

    Friend Const ACTIVE_MIN_WAIT_TIME As Integer = 3
    Friend Const ACTIVE_SERVICE_MIN_WAIT_TIME As Integer = 1

    Private Const MINIMUM_SEC_CYCLE As Long = 30

    Friend Const INSTALL_MIN_WAIT_TIME As Integer = 12
    ''' <summary>
    ''' Install mode waits longer than active mode: 12 against 3 for the link, 5 against 1 for
    ''' services.
    ''' </summary>
    Friend Const INSTALL_SERVICE_MIN_WAIT_TIME As Integer = 5

    Friend Const RESYNCH_GOOD_RESULT As Integer = 0
    ''' <summary>
    ''' Result codes: 0 means a good resync, -2 a timeout.
    ''' </summary>
    Friend Const RESYNCH_TIMEOUT_RESULT As Integer = -2

    Private Const RESYNCH_TIMEOUT As Integer = 3000

    Private Const TIME_1000MSEC As Integer = 1000
    Friend Const PB_UNIT_ONE As Integer = 1
    Private Const PB_UNIT_TEN As Integer = 10
    Private Const PROGRESS_BAR_TOP_POSITION_Y As Integer = 97
    Private Const PROGRESS_BAR_DOWN_POSITION_Y As Integer = 95
    Private Const PROGRESS_BAR_LABEL_TOP_POSITION_Y As Integer = 112
    ''' <summary>
    ''' In both layouts the label sits 15 units below its progress bar: 112 against 97, and 110
    ''' against 95.
    ''' </summary>
    Private Const PROGRESS_BAR_LABEL_DOWN_POSITION_Y As Integer = 110
    Private Const INT_ZERO As Integer = 0
    Private Const INT_ONE As Integer = 1
    Private Const INT_TWO As Integer = 2
    Private Const INT_THREE As Integer = 3
    Private Const INT_FOUR As Integer = 4
    Private Const INT_FIVE As Integer = 5
    Private Const INT_SIX As Integer = 6
    Private Const INT_EIGHT As Integer = 8
    Private Const INT_NINE As Integer = 9
    Private Const INT_TEN As Integer = 10
    Private Const INT_TWELVE As Integer = 12

    Public Event LoadHSSSettings As LoadHSSSettingsEventHandler
    ''' <summary>
    ''' RaiseEvent on either event does nothing when no handler has been added.
    ''' </summary>
    Public Event LoadServices As LoadServicesEventHandler

    ''' <summary>
    ''' Blocks the calling thread for the given milliseconds; on the form's UI thread no painting or
    ''' input is handled meanwhile. Zero only gives up the rest of the time slice, -1 waits forever,
    ''' and other negative values throw ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Sleep(ByVal dwMilliseconds As Integer)
        ' The framework's sleep in place of kernel32 Sleep, so that it also runs under Mono.
        System.Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' WithEvents wizard pages, so page events can be handled through Handles clauses.
    ''' </summary>
    Friend WithEvents wpMCServices As WizardControl.WizardPage
    Friend WithEvents wpMCTdmParameters As WizardControl.WizardPage
    Friend WithEvents pnlInventory As PanelEx
    Friend WithEvents txtRemoteLocation As CTextBox
    Friend WithEvents txtLocalLocation As CTextBox
    Friend WithEvents txtLinkName As CTextBox
    Friend WithEvents lblpbRetrievingData As System.Windows.Forms.Label
    Friend WithEvents pbRetrievingData As System.Windows.Forms.ProgressBar
    Friend WithEvents lblNotification As WmuxCommonCS.CLabelNotify
    Friend WithEvents lblNotSupported As WmuxCommonCS.CLabelNotify

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbRingProtection As System.Windows.Forms.TabPage
    Friend WithEvents pnlSystem As PanelEx
    Friend WithEvents pnlChannels As PanelEx
    ''' <summary>
    ''' Declared without WithEvents, so events of this combo box and of cbxTMCCDesiredState cannot
    ''' appear in Handles clauses and need AddHandler.
    ''' </summary>
    Friend cbxChannel As WmuxSnmpMng.ComboBoxSNMP
    Friend cbxTMCCDesiredState As WmuxSnmpMng.ComboBoxSNMP
    Friend WithEvents pnlCBWIcon As System.Windows.Forms.Panel
    Friend WithEvents lblCBWName As System.Windows.Forms.Label
    Friend WithEvents picDFS As System.Windows.Forms.PictureBox
    Friend WithEvents lblOperatingChannel As System.Windows.Forms.Label
    Friend WithEvents lblInstallationChannel As System.Windows.Forms.Label
    Friend WithEvents grpAutoMode As System.Windows.Forms.GroupBox

    Friend WithEvents btnClearAll As CButton
    Friend WithEvents btnSelectAll As CButton

    Friend WithEvents lblLinkStatus As System.Windows.Forms.Label
    Friend WithEvents pbReselectChannel As System.Windows.Forms.ProgressBar
    Friend WithEvents btnReselectChannel As WmuxCommonCS.CButton
    ''' <summary>
    ''' Holds the channel list whose rows go under the clmChannel column.
    ''' </summary>
    Friend WithEvents lstAvailableChannels As WmuxChannelListView
    Friend WithEvents clmChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlInstallFreq As System.Windows.Forms.Panel
    Friend WithEvents nudInstallFreq As CNumericUpDown
    Friend WithEvents lblInstallFreq As System.Windows.Forms.Label

    Friend WithEvents cmbCBWValues As WmuxCommonCS.CComboBox
    Friend WithEvents chkAutoChannelSelection As WmuxCommonCS.CCheckBox

    Friend WithEvents udDFSSpecific As WmuxSnmpMng.UpDownSNMP
    ''' <summary>
    ''' DFS counterparts of the plain channel combo box and up-down control.
    ''' </summary>
    Friend WithEvents cbxDFSChannels As WmuxSnmpMng.ComboBoxSNMP

    Friend WithEvents pnlTdmJitterBuffer As PanelEx
    Friend WithEvents lblJBWarning As CLabelNotify
    Friend WithEvents grpJBLocalSite As GroupBox
    Friend WithEvents btnJBDefaultLocal As Button
    Friend WithEvents nudJBSizeLocal As CNumericUpDown
    Friend WithEvents lblJBSizeLocal As Label
    Friend WithEvents grpJBRemoteSite As GroupBox
    Friend WithEvents btnJBDefaultRemote As Button
    Friend WithEvents nudJBSizeRemote As CNumericUpDown
    ''' <summary>
    ''' The remote site group mirrors the local one: its own default button, size box and label.
    ''' </summary>
    Friend WithEvents lblJBSizeRemote As Label
    Friend txtSSID As WmuxCommonCS.CTextBox
    Friend udSpecific As WmuxSnmpMng.UpDownSNMP
    Friend txtLinkPassword As TextBox
    Friend rbtLineCode3 As WmuxSnmpMng.RadioButtonSNMP
    Friend lblTMCCActualState As WmuxCommonCS.CLabelNotify
    ''' <summary>
    ''' These SNMP-bound controls, like txtSSID and txtLinkPassword above, are declared without
    ''' WithEvents.
    ''' </summary>
    Friend rbtLineCode1 As WmuxSnmpMng.RadioButtonSNMP

    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblRemoteLocation As System.Windows.Forms.Label
    Friend WithEvents lblLinkName As System.Windows.Forms.Label
    Friend WithEvents lblLocalLocation As System.Windows.Forms.Label
    Friend WithEvents lblSSID As System.Windows.Forms.Label
    Friend WithEvents wpAntennaGain As WizardControl.WizardPage
    Friend WithEvents wpSystem As WizardControl.WizardPage
    ''' <summary>
    ''' Shows an error icon beside a control when the wizard pages are validated.
    ''' </summary>
    Friend WithEvents epWizard As System.Windows.Forms.ErrorProvider
    Friend WithEvents XPander1 As XPanderControl.XPander
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pbData As System.Windows.Forms.ProgressBar
    Friend WithEvents lblEvaluate As System.Windows.Forms.Label
    Friend WithEvents pnlLineCode As System.Windows.Forms.Panel
    Friend WithEvents lblLC As System.Windows.Forms.Label
    Friend WithEvents rbtLineCode2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtFinishedLabels As System.Windows.Forms.Label
    Friend WithEvents txtFinishedFields As System.Windows.Forms.Label
    Friend WithEvents wpDFSChannels As WizardControl.WizardPage
    ''' <summary>
    ''' A Windows Forms timer, so its Tick handler runs on the UI thread and a long handler stalls
    ''' the form.
    ''' </summary>
    Friend WithEvents tmrReselectChannel As System.Windows.Forms.Timer
    Friend WithEvents btnChangeLinkPassword As System.Windows.Forms.Button
    Friend WithEvents lblLinkPassword As System.Windows.Forms.Label
    Friend WithEvents wpTDMParameters As WizardControl.WizardPage

    Friend WithEvents pnlTDMClock As System.Windows.Forms.Panel
    Friend WithEvents pnlOther As System.Windows.Forms.Panel
    Friend WithEvents grpTDMClock As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio-style list view for the TDM transmit clock choices, sized with the TTC column ratios.
    ''' </summary>
    Friend WithEvents lstTTC As BraveRo.CListViewRadio
    Friend WithEvents grpLineCode As System.Windows.Forms.GroupBox
    Friend WithEvents rbtLineCode4 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' A second tooltip component that is separate from ToolTip1, so its delay settings can be set
    ''' without changing the other tooltips.
    ''' </summary>
    Friend WithEvents toolTipTTC As System.Windows.Forms.ToolTip

    Friend WithEvents pnlTMCC As System.Windows.Forms.Panel
    Friend WithEvents grpMasterClock As System.Windows.Forms.GroupBox
    Friend WithEvents lblTMCCActualTitle As System.Windows.Forms.Label
    Friend WithEvents lblTMCCDesiredTitle As System.Windows.Forms.Label

    Friend WithEvents grpARA As System.Windows.Forms.GroupBox
    Friend WithEvents lblARATDMEvaluation As System.Windows.Forms.Label
    Friend WithEvents wpARAServices As WizardControl.WizardPage

    ''' <summary>
    ''' Also a UI-thread timer; TDM_EVALUATION_TIMER_INTERVAL of 1000 equals one second if it is set
    ''' as the Interval.
    ''' </summary>
    Friend WithEvents tmrTDMEvaluation As System.Windows.Forms.Timer
    Friend WithEvents TDMViewARA As LinkQualityCtrl
    ''' <summary>
    ''' Declared without WithEvents, so a click handler for this button has to be attached with
    ''' AddHandler.
    ''' </summary>
    Friend btnARATDMEvaluate As System.Windows.Forms.Button

#End Region

    Friend WithEvents lblRingNotSupported As WmuxCommonCS.CLabelNotify
    Friend WithEvents btnRingConfig As System.Windows.Forms.Button
    Friend WithEvents pbRing As System.Windows.Forms.PictureBox
    Friend WithEvents lblRingConfiguration As System.Windows.Forms.Label
    ''' <summary>
    ''' Ring protection controls, placed outside the designer region.
    ''' </summary>
    Friend WithEvents pnlRing As WmuxCommonCS.PanelEx
End Class
