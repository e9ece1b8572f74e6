' Declares the state, fixed values and controls of a Windows Forms dialog built around a wizard
' control with several wizard pages, plus one public event and a sleep helper. The instance fields
' hold state that persists between calls, so every method of the class reads and writes the same
' values for the life of the form. The ReadOnly text fields have no initializers and can only be
' assigned in a constructor, so they must be set before any code reads them. The only executable
' code here is Sleep, which passes straight through to the framework's thread sleep.
Partial Public Class LinkWizd2000
    Inherits System.Windows.Forms.Form


#Region "REGION: Enums"

#End Region

#Region "REGION: Members"

    ''' <summary>
    ''' Starts as False, as do all Boolean fields here, until code in the class sets it.
    ''' </summary>
    Private Loaded As Boolean
    Private m_Operation As WmuxCommonCS.GlobalConsts.eOperation
    Private m_BLCLAdapter As WmuxDALIntefaces.ICommunicationAdapter
    Private Community As WmuxCommonCS.GlobalConsts.eCommunityType
    Private Low As Integer
    Private High As Integer
    Private Increment As Integer
    Private m_ManagerName As String
    Private lblEthernetBW As String
    Private m_mainProgressBar As BraveRo.ProgressFrm
    Private m_pProductID As WmuxBusinessLogic.CProductID
    Private m_ACSReSynchOn As Boolean
    Private m_progressBar As BraveRo.ProgressFrm
    Private m_reSynchOccurred As Boolean
    Private m_ratePageOnWait As Boolean
    ''' <summary>
    ''' The three Long counters start at 0 and are wide enough that incrementing them will not reach
    ''' the 32-bit Integer limit in practice.
    ''' </summary>
    Private m_installCounter As Long
    Private m_configCounter As Long
    Private m_activeCounter As Long
    ''' <summary>
    ''' Friend, so this and the other Friend members below can be read and written from anywhere in
    ''' the same assembly, not only from this form.
    ''' </summary>
    Friend m_wizardValidateArgs As WizardControl.WizardPageValidateEventArgs
    Private m_msgTitle As String
    Private m_progressBarUnit As Integer
    Private m_channelsManuallyChanged As Boolean
    Private m_oldReSynchOn As Boolean
    Private m_userSelectedChannel As Double
    Private m_initChannel As String
    Private m_readOnlyMode As Boolean
    Private m_encMACAddress As String
    Private m_linkPasswordDialogIsOpened As Boolean
    Private m_frmLinkPassword As frmLinkPassword
    Private m_Info As WmuxCommonCS.Info
    Private m_hideSummaryDetails As Boolean
    Private m_jumpToSummaryPage As Boolean
    Private m_CBWSetSuccessfully As Boolean
    Private m_ARAInventoryWasBuilt As Boolean
    Private m_pMasterEthTDM As WmuxBusinessLogic.CMonitorReflectionObj
    Private m_messageUp As Boolean
    Private m_wereServicesUpdated As Boolean
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly, but a slow handler stalls the dialog.
    ''' </summary>
    Private m_retrieveDataTimer As System.Windows.Forms.Timer
    Private m_frequencySearchCounter As Integer
    Private m_Regional As BraveRo.CRegional
    Private m_ssidIconInfo As WmuxCommonCS.CLabelNotify
    Private m_isCBWLoaded As Boolean
    Private m_isChannelsLoaded As Boolean
    Private m_incompatibleIstallCBWmessage As String

#End Region

#Region "REGION: Constants"

    Private Const OPEN_SERVICE_WAITING_DURATION As Integer = 8
    ''' <summary>
    ''' The two positions differ by 20 (72 - 52), which is the vertical shift between the layout
    ''' without the CBW row and the layout with it.
    ''' </summary>
    Private Const CHK_AUTO_TOP_POSITION_NO_CBW As Integer = 52
    Private Const CHK_AUTO_TOP_POSITION_WITH_CBW As Integer = 72
    ''' <summary>
    ''' 30000 milliseconds is 30 seconds.
    ''' </summary>
    Private Const TTC_TOOLTIP_DURATION As Integer = 30000                       'milleseconds
    Private Const TTC_LIST_HEIGHT_OFFSET As Integer = 20                        'Tool Tip control (TTC) list height offset
    Private Const TTC_PANEL_HEIGHT_OFFSET As Integer = 2                        'TTC panel used for display QB functionality height offset
    Private Const TTC_LIST_ITEMS_HEIGHT_OFFSET As Integer = 3
    Private Const TTC_FONT_NAME As String = "Tahoma"
    Private Const TTC_FONT_NORMAL_SIZE As Single = 8.25
    Private Const TTC_FONT_SMALL_SIZE As Single = 7
    Private Const TTC_LF_LIST_HEIGHT_OFFSET As Integer = 20                     'Tool Tip control for low functionality state (TTCLF) list height offset
    Private Const TTC_LF_PANEL_HEIGHT_OFFSET As Integer = 2                     'TTCLF panel used for display QB functionality height offset
    Private Const TTC_LF_LIST_ITEMS_HEIGHT_OFFSET As Integer = 2
    Private Const TMCC_LF_GROUP_HEIGHT_OFFSET As Integer = 3

    ''' <summary>
    ''' 31 bits fit in a signed 32-bit Integer without touching the sign bit: bit positions 0 to 30,
    ''' so a full mask is 2147483647.
    ''' </summary>
    Private Const TMCC_BITMASK_LENGTH As Integer = 31                           '31 non hidden bits
    Private Const TMCC_BIT_ON As Integer = 1
    Private Const LINE_DELIMETER As String = "|"
    Private Const MAX_NUM_OF_ITERATIONS As Integer = 30
    Private Const SUBTREE_TIMEOUT As Integer = 900
    Private Const SUBTREE_MAX_PROCESSING_TIME_MSEC As Integer = 3000  ' 3 sec
    ''' <summary>
    ''' Dividing a bit count by this gives megabits; for example 2500000 / 1000000 = 2.5, which the
    ''' "0.00" format below renders as "2.50".
    ''' </summary>
    Private Const BITS_NUM_IN_MBITS As Double = 1000000
    Private Const ETHERNET_BANDWIDTH_FORMAT_STYLE As String = "0.00"

    Private Const POSSIBLE_SERVICES_RATE_INDEX As Integer = 0
    Private Const QUERY_RESULT_VAR_NAME_INDEX As Integer = 0
    Private Const QUERY_RESULT_VAR_VALUE_INDEX As Integer = 1
    Private Const QUERY_RESULT_VAR_VALUE_OID As Integer = 2

    ''' <summary>
    ''' The indexes above are 0, 1 and 2, so a result needs at least three elements before index 2
    ''' can be read without an index-out-of-range error.
    ''' </summary>
    Private Const QUERY_RESULT_MIN_SIZE As Integer = 3

    ' Change the constants below if there is a change in OIDs structure
    Private Const OID_DELIMETER As String = "."

    Private Const ATTR_INSTALL_CHANNEL As String = "winlink1000OduAirFreq"

    Private Const ATTR_OPERATING_CHANNEL As String = "winlink1000OduAirCurrentFreq"

    ''' <summary>
    ''' -1 can never be a valid zero-based index, so it cannot collide with a real page position.
    ''' </summary>
    Private Const WIZARD_PAGE_INDEX_NOT_FOUND As Integer = -1

    Private Const CBW_5GHZ As Integer = 5
    Private Const CBW_10GHZ As Integer = 10
    Private Const CBW_20GHZ As Integer = 20

    ''' <summary>
    ''' These are property names held as strings, so the compiler does not check them; renaming the
    ''' matching property breaks the binding only at run time.
    ''' </summary>
    Private Const ARA_SERVICES_DISPLAY_MEMBER As String = "DisplayValue"
    Private Const ARA_SERVICES_VALUE_MEMBER As String = "ServiceIndex"

    ''' <summary>
    ''' Nothing until a constructor assigns it, because a ReadOnly field with no initializer can
    ''' only be set in the declaration or in a constructor.
    ''' </summary>
    Private ReadOnly OPERATING_TEXT As String
    Private ReadOnly INSTALLATION_TEXT As String

    ''' <summary>
    ''' A Char field that is never assigned holds Chr(0).
    ''' </summary>
    Private ReadOnly ES_PASSWORD As Char

    Private ReadOnly TTL_LINK_CONFIGURATION As String
    Private ReadOnly TTL_LINK_INSTALLATION As String

    Friend ReadOnly ST_TRANSMITTING As String
    Friend ReadOnly ST_PROBING As String
    Friend ReadOnly ST_SCANNING As String
    Friend ReadOnly ST_RESYNCH As String
    Friend ReadOnly ST_LINKDOWN As String
    Friend ReadOnly ST_LINKACTIVE As String

    Private ReadOnly GHz As String

    ''' <summary>
    ''' Friend Const values are compiled into any code that uses them, so changing one affects every
    ''' use in the assembly at once.
    ''' </summary>
    Friend Const COUNTERS_OFFSET As Long = 100
    Friend Const ACTIVE_MIN_WAIT_TIME As Integer = 3
    Friend Const ACTIVE_SERVICE_MIN_WAIT_TIME As Integer = 1
    Private Const MINIMUM_SEC_CYCLE As Long = 30
    Friend Const INSTALL_MIN_WAIT_TIME As Integer = 12
    Friend Const INSTALL_SERVICE_MIN_WAIT_TIME As Integer = 5
    ''' <summary>
    ''' A timeout gives -2 and success gives 0, so a caller can tell the two results apart with a
    ''' plain equality test.
    ''' </summary>
    Friend Const RESYNCH_GOOD_RESULT As Integer = 0
    Friend Const RESYNCH_TIMEOUT_RESULT As Integer = -2
    ''' <summary>
    ''' 3000 milliseconds is three times TIME_1000MSEC.
    ''' </summary>
    Private Const RESYNCH_TIMEOUT As Integer = 3000
    Private Const TIME_1000MSEC As Integer = 1000
    Friend Const PB_UNIT_ONE As Integer = 1
    Private Const PB_UNIT_TEN As Integer = 10
    ''' <summary>
    ''' In both layouts the label sits 15 below its bar (112 - 97 and 110 - 95), and the down layout
    ''' moves both up by 2.
    ''' </summary>
    Private Const PROGRESS_BAR_TOP_POSITION_Y As Integer = 97
    Private Const PROGRESS_BAR_DOWN_POSITION_Y As Integer = 95
    Private Const PROGRESS_BAR_LABEL_TOP_POSITION_Y As Integer = 112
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

#End Region

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' WithEvents lets handler methods attach through Handles clauses, and assigning a new control
    ''' to the field moves those handlers to the new instance automatically.
    ''' </summary>
    Friend WithEvents txtRemoteLocation As WmuxCommonCS.CTextBox
    Friend WithEvents txtLocalLocation As WmuxCommonCS.CTextBox
    Friend WithEvents txtLinkName As WmuxCommonCS.CTextBox
    Friend WithEvents txtSSID As WmuxCommonCS.CTextBox
    Friend WithEvents lblpbRetrievingData As System.Windows.Forms.Label
    Friend WithEvents pbRetrievingData As System.Windows.Forms.ProgressBar

    Friend WithEvents pnlSystem As WmuxCommonCS.PanelEx
    Friend WithEvents pnlChannels As WmuxCommonCS.PanelEx
    Friend WithEvents pnlCBWIcon As System.Windows.Forms.Panel
    Friend WithEvents cmbCBWValues As WmuxCommonCS.CComboBox
    Friend WithEvents lblCBWName As System.Windows.Forms.Label
    Friend WithEvents picDFS As System.Windows.Forms.PictureBox
    Friend WithEvents chkAutoChannelSelection As WmuxCommonCS.CCheckBox
    Friend WithEvents udDFSSpecific As WmuxSnmpMng.UpDownSNMP
    Friend WithEvents cbxDFSChannels As WmuxSnmpMng.ComboBoxSNMP
    Friend WithEvents lblOperatingChannel As System.Windows.Forms.Label
    Friend WithEvents lblInstallationChannel As System.Windows.Forms.Label
    Friend WithEvents grpAutoMode As System.Windows.Forms.GroupBox
    Friend WithEvents btnClearAll As WmuxCommonCS.CButton
    Friend WithEvents btnSelectAll As WmuxCommonCS.CButton
    Friend WithEvents btnPreferedChannels As WmuxCommonCS.CButton

    Friend WithEvents lblLinkStatus As System.Windows.Forms.Label
    Friend WithEvents pbReselectChannel As System.Windows.Forms.ProgressBar
    Friend WithEvents btnReselectChannel As WmuxCommonCS.CButton
    Friend WithEvents lstAvailableChannels As WmuxCommonCS.WmuxChannelListView
    Friend WithEvents clmChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlInstallFreq As System.Windows.Forms.Panel
    Friend WithEvents nudInstallFreq As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblInstallFreq As System.Windows.Forms.Label
    Friend WithEvents pnlCbwRestIcon As System.Windows.Forms.Panel
    ''' <summary>
    ''' Int32 is the same type as Integer, so this constant behaves like the other INT_ constants.
    ''' </summary>
    Private Const INT_TWELVE As Int32 = 12
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared without WithEvents, so no Handles clause can bind to this text box; any event on it
    ''' has to be wired with AddHandler.
    ''' </summary>
    Friend txtLinkPassword As System.Windows.Forms.TextBox

    Friend WithEvents WizardControl As WizardControl.Wizard
    Friend WithEvents lblRemoteLocation As System.Windows.Forms.Label
    Friend WithEvents lblLinkName As System.Windows.Forms.Label
    Friend WithEvents lblLocalLocation As System.Windows.Forms.Label
    Friend WithEvents lblSSID As System.Windows.Forms.Label
    Friend WithEvents wpAntennaGain As WizardControl.WizardPage
    Friend WithEvents wpSystem As WizardControl.WizardPage
    ''' <summary>
    ''' An ErrorProvider shows an icon and message next to any control passed to SetError, and the
    ''' same provider can flag several controls at once.
    ''' </summary>
    Friend WithEvents epWizard As System.Windows.Forms.ErrorProvider
    Friend WithEvents XPander1 As XPanderControl.XPander
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtFinishedLabels As System.Windows.Forms.Label
    Friend WithEvents txtFinishedFields As System.Windows.Forms.Label
    Friend WithEvents wpDFSChannels As WizardControl.WizardPage
    ''' <summary>
    ''' A Windows Forms timer starts disabled and raises Tick only after Start is called or Enabled
    ''' is set to True.
    ''' </summary>
    Friend WithEvents tmrReselectChannel As System.Windows.Forms.Timer
    Friend WithEvents btnChangeLinkPassword As System.Windows.Forms.Button
    Friend WithEvents lblLinkPassword As System.Windows.Forms.Label
    Friend WithEvents wpTDMParameters As WizardControl.WizardPage
    Friend WithEvents grpARA As System.Windows.Forms.GroupBox
    Friend WithEvents lblARATDMEvaluation As System.Windows.Forms.Label
    Friend WithEvents wpARAServices As WizardControl.WizardPage
    Friend WithEvents TDMViewAMA As BraveRo.LinkQualityCtrl
    Friend WithEvents wpHSS As WizardControl.WizardPage
    Friend WithEvents wpTDMBackup As WizardControl.WizardPage
    Friend WithEvents wpBRS As WizardControl.WizardPage
    Friend WithEvents pnlARA As System.Windows.Forms.Panel
    Friend WithEvents pnlServiceIcon As System.Windows.Forms.Panel
    Friend WithEvents lblARALinkDistanceValues As System.Windows.Forms.Label
    Friend WithEvents lblARADistanceTitle As System.Windows.Forms.Label
    Friend WithEvents cbxARARates As WmuxCommonCS.CComboBox
    Friend WithEvents lblARARateTitle As System.Windows.Forms.Label
    Friend WithEvents lblARAServicesTitle As System.Windows.Forms.Label
    Friend WithEvents cbxARAServices As WmuxCommonCS.CComboBox
    Friend WithEvents tpService As System.Windows.Forms.TabPage
    Friend WithEvents grpJBLocalSite As System.Windows.Forms.GroupBox
    Friend WithEvents grpJBRemoteSite As System.Windows.Forms.GroupBox
    Friend WithEvents lblJBWarning As WmuxCommonCS.CLabelNotify
    Friend WithEvents tabCtrlService As System.Windows.Forms.TabControl
    Friend WithEvents tpTDMJitterBuffer As System.Windows.Forms.TabPage
    Friend WithEvents btnJBDefaultLocal As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeLocal As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeLocal As System.Windows.Forms.Label
    Friend WithEvents btnJBDefaultRemote As System.Windows.Forms.Button
    Friend WithEvents nudJBSizeRemote As WmuxCommonCS.CNumericUpDown
    Friend WithEvents lblJBSizeRemote As System.Windows.Forms.Label

#End Region

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached, so raising it is harmless
    ''' if nobody listens.
    ''' </summary>
    Public Event LoadAntennaPage As LoadAntennaPageEventHandler

    Private cancelClosing As Boolean

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds; on the UI thread, no
    ''' painting or input is processed until it returns. Zero gives up the rest of the time slice,
    ''' -1 waits forever, and any other negative value throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Sleep(ByVal dwMilliseconds As Integer)
        ' The framework's sleep in place of kernel32 Sleep, so that it also runs under Mono.
        System.Threading.Thread.Sleep(dwMilliseconds)
    End Sub


End Class
