#Region "References"

Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.Diagnostics.Trace
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports LogoFX.Client.Core
Imports Caliburn.Micro
Imports Microsoft.Win32
Imports Infra.Instrumentation

Imports WmuxCommonCS
Imports WmuxBusinessLogic
Imports BraveRo
Imports BraveRo.Interfaces
Imports WmuxWizard
Imports WmuxDALIntefaces
Imports WmuxSnmpMng
Imports WmuxBusinessLogic.CODUReflectionObj
Imports WmuxBusinessLogic.CStationGetInfoFromRTView
Imports WmuxBusinessLogic.CIDUInventoryReflectionObj
Imports WmuxBusinessLogic.ProductIDReflectionObj
Imports WmuxBusinessLogic.CPacketProcessingReflectionObj
Imports WmuxBusinessLogic.CAdvWiextReflectionObj
Imports WmuxBusinessLogic.CAdvEthtoolReflectionObj
Imports WmuxBusinessLogic.VLANReflectionObj
Imports WmuxBusinessLogic.EAIReflectionObj
Imports WmuxBusinessLogic.HSSReflectionObject
Imports WmuxBusinessLogic.SystemReflectionObject
Imports Infra.Enums
Imports Infra.Exceptions
Imports WmuxBusinessLogic.OduReflectionObjOriginal

#End Region

Partial Public Class frmCnfgMilRT
    Inherits System.Windows.Forms.Form

#Region " Constants "

    ''' <summary>
    ''' The hub minimum of 1 sits far below the bridge minimum of 300, so an aging value from 1 to
    ''' 299 satisfies one limit and fails the other. Both share the AgingMax ceiling.
    ''' </summary>
    Private Const AgingHubMin As Integer = 1
    Private Const AgingBridgeMin As Integer = 300 ' Minimum for aging bridge/hub value
    ''' <summary>
    ''' 1048575 is 2^20 - 1, the largest value that fits in 20 bits.
    ''' </summary>
    Private Const AgingMax As Integer = 1048575   ' Maximum for aging bridge/hub value

#End Region

#Region " Class Data "

    Private Low As Integer
    Private High As Integer
    Private AgingMin As Integer
    Private m_WaitingTime As Integer
    Private m_Ini As INIClass
    Private m_variables As List(Of String)
    Private m_Resync As Boolean     'Indicates if command was sent to systme or not to reset user retensions; on SWU or reset external element directly
    Private m_Reset As Boolean      'Indicates if command was sent to systme to reset external element
    Private m_showPB As Boolean
    Private m_isCanceled As Boolean
    Private m_IP_Params_Changed_Version_No_Reset As Boolean ' Flag that indicates if version wat changed
    Private m_needToRefreshData As Boolean
    Private m_refreshFailedWasNotified As Boolean
    Private m_productID As CProductID
    Private Increment As Integer ' Indicates the number of items to add from from asn1 list
    Private m_encryptedMACAddress As String
    Private m_blockApply As Boolean

    Private m_moveToInstallModeCausedResynch As Boolean

    'UI Changes in Configuration Screen in Mini Master-- 4.1.7
    ' New form - TP Date Time clock 
    Private m_ClockFrm As frmClock

    Private arrDTCList As List(Of String)
    Private m_ODUReflectionObjRef As CODUReflectionObj
    Private m_frequencySearchCounter As Integer
    Private m_Regional As CRegional
    ' 4.2.7
    Private m_unitOperatingState As GlobalConsts.eUnitOperationStates

    Private m_isHSSEnabled As Boolean
    Private m_isHSSInit As Boolean

    Private m_MIROriginalValue As Decimal
    Private m_MIRValuesLoaded As Boolean
    Private m_hssTabPage As TabPage
    Private m_ctlBRSConfig As ctlBRSConfig
    Private m_incompatibleIstallCBWmessage As String

    'Support FCC products
    Private m_isFccProductInitialized As Boolean

    'backup via background worker
    Private m_backupWorker As BackgroundWorker

    'Do not allow to work with 2 SWU together
    Private m_isSWUOpen As Boolean

    Private m_needHotStandbyRefresh As Boolean

    'Retrieving Data timer
    Private m_retrieveDataTimer As System.Windows.Forms.Timer

    'Settings
    Private m_settings As IRuntimeSettings

    'Snmp Traps viewer
    Private m_ctlTrapsViewer As ICtlTrapsViewer

    Private m_Loaded As Boolean
    Private m_community As GlobalConsts.eCommunityType
    Private m_VLANInitiated As Boolean
    Private m_AntennaManualChange As Boolean
    Private m_BackupRestoreStatus As String
    Private m_BackupRestoreIcon As MessageBoxIcon
    Private m_swuProgressBar As ProgressFrm
    Private m_vlanIdCurrent As Integer

    Private Const LOAD_PARAMS_TIMEOUT As Integer = 3000
    Private Const IP_PARAMS_CHANGE_TIMEOUT As Integer = 30000
    ''' <summary>
    ''' The .NET custom format "0.000" always prints three decimals and at least one integer digit,
    ''' rounding anything finer. For example 5745 gives "5745.000", 0.5 gives "0.500" and 1.23456
    ''' gives "1.235".
    ''' </summary>
    Private Const CHANNEL_FORMAT_STRING As String = "0.000"
    Private Const LINE_DELIMETER As String = "|"
    Private Const SERVICES_1000MSEC_DELAY As Integer = 1000
    Private Const NOTIFY_LABEL_SPACE As String = "        "
    Private Const HSS_POLL_TIMER_INTERVAL As Integer = 1500
    Private Const ATTR_AGN_REAL_DATETIME As String = "winlink1000OduAgnRealTimeAndDate"
    Private Const ATTR_IP_CONFIG_PARAMS As String = "winlink1000OduAdmIpParamsCnfg"
    Private Const IP_CONFIG_PARAMS_INDEX_0 As Int32 = 0
    ''' <summary>
    ''' This value is in seconds. A millisecond API such as Sleep or Timer.Interval needs it
    ''' multiplied by 1000, so 5 becomes 5000.
    ''' </summary>
    Private Const MOVE_TO_INSTALL_TIMEOUT As Integer = 5     'Seconds

    ''' <summary>
    ''' Win32 Sleep blocks the calling thread for the whole interval. If it is called on the UI
    ''' thread, the form neither repaints nor handles input until it returns. The parameter is a
    ''' DWORD, so a negative Integer wraps to a huge unsigned wait, and -1 becomes INFINITE
    ''' (0xFFFFFFFF), which never returns.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
#End Region

#Region " Class Properties "

#End Region

#Region "Class Form Controls"

    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader

#End Region

#Region "Enums"

#End Region

#Region "Event Handlers"

#End Region 'Event Handlers

End Class
