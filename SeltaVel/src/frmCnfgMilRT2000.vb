' Holds the control references, constants and working state of a Windows Forms configuration form,
' with no methods of its own. The WithEvents controls, the UI timer and the background worker are
' the points through which event handlers reach this state.
Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.VisualBasic.CompilerServices

Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports BraveRo
Imports WmuxDALIntefaces
Imports WmuxBusinessLogic
Imports WmuxMVCInterfaces
Imports BraveRo.Interfaces
Imports SeltaVel.Utils
Imports WmuxDALCommon

Imports BrireNor.WinForm.ViewModels
Imports WmuxBusinessLogic.Frequency

Imports BraveRo.Forms
Imports BraveRo.Forms.HSS

Imports WmuxWizard
Imports WmuxDALCommon.Strings

Imports BraveRo.Menu
Imports WmuxSnmpMng
Imports WmuxMVCControlers

<DesignerGenerated()>
Partial Public Class frmCnfgMilRT2000
    Inherits Form

    'Required by the Windows Form Designer

    Friend WithEvents pnlAirInterface As PanelEx
    ''' <summary>
    ''' Because these fields are WithEvents, Handles clauses bind to whichever control is currently
    ''' assigned, and reassigning a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents syncLossThreshold As Button
    Friend WithEvents resetOduCrcErrorsBtn As Button
    Friend WithEvents hssSiteTabItemControl As HssSiteTabItemControl
    Friend WithEvents falseRadarTabItemControl As FalseRadarTabItemControl
    Friend WithEvents rtxtRecomendation As RichTextBox

#Region " Const Declaration "
    ''' <summary>
    ''' Both minimums share one maximum, so any value checked against them spans 1 to 1048575 or 300
    ''' to 1048575.
    ''' </summary>
    Private Const AgingHubMin As Integer = 1
    Private Const AgingBridgeMin As Integer = 300
    Private Const AgingMax As Integer = 1048575
#End Region

#Region " Variable Declaration "

    Private Low As Integer
    Private High As Integer
    Private m_Ini As INIClass
    Private m_variables As List(Of String)
    Private m_productID As CProductID
    Private Increment As Integer

#End Region

#Region " Private Forms "

#End Region

#Region " Document Methods "
    'Date Time Clock
    Private m_ClockFrm As frmClock
    Private arrDTCList As List(Of String)
    Private m_ODUReflectionObjRef As CODUReflectionObj

    Private m_Regional As CRegional
    Private m_ctlBRSConfig As ctlBRSConfig

    ''' <summary>
    ''' DoWork runs on a thread-pool thread, while ProgressChanged and RunWorkerCompleted are raised
    ''' back on the thread that created the form.
    ''' </summary>
    Private m_backupWorker As BackgroundWorker

    Private m_isSWUOpen As Boolean
    ''' <summary>
    ''' A Forms timer raises Tick on the UI thread, so its handler can touch controls without
    ''' Invoke.
    ''' </summary>
    Private m_retrieveDataTimer As System.Windows.Forms.Timer

    Private m_settings As IRuntimeSettings

    Private m_ctlTrapsViewer As ICtlTrapsViewer

    Private Const LOAD_PARAMS_TIMEOUT As Integer = 3000

    Private Const IP_PARAMS_CHANGE_TIMEOUT As Integer = 30000

    ''' <summary>
    ''' Formats a number with exactly three decimals, so 5.8 becomes "5.800".
    ''' </summary>
    Private Const CHANNEL_FORMAT_STRING As String = "0.000"

    Private Const LINE_DELIMETER As String = "|"

    Private Const SERVICES_1000MSEC_DELAY As Integer = 1000
    Private Const NOTIFY_LABEL_SPACE As String = "        "

    Private Const HSS_POLL_TIMER_INTERVAL As Integer = 1500
    Private Const ATTR_IP_CONFIG_PARAMS As String = "winlink1000OduAdmIpParamsCnfg"
    Private Const IP_CONFIG_PARAMS_INDEX_0 As Integer = 0
    Private Const MOVE_TO_INSTALL_TIMEOUT As Integer = 5
    Private Const INIT_DATA_TIMEOUT As Integer = 2
    Private Const ATTR_AGN_REAL_DATETIME As String = "winlink1000OduAgnRealTimeAndDate"

    Private m_swuProgressBar As ProgressFrm
    ''' <summary>
    ''' Parameterless delegates that stay Nothing until assigned; invoking one while it is Nothing
    ''' throws a NullReferenceException.
    ''' </summary>
    Private ValidateRestore As System.Action
    Private BackupAction As System.Action

#End Region

#Region " Class Events "

    Private _backupOn As Boolean
    Private _restoreOn As Boolean

#End Region

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
End Class
