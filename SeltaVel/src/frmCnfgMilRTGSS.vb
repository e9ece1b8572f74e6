' Holds the designer half of a partial Windows Forms class: the form's controls, its private state
' fields and constants, and its Dispose override. Disposal work runs only when disposing is True:
' it releases the components container and then the base form, and any exception is sent to
' ErrorLogger.
Imports System.ComponentModel
Imports WmuxBusinessLogic
Imports WmuxCommonCS
Imports WmuxDALIntefaces
Imports BraveRo
Imports BraveRo.Interfaces

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCnfgMilRTGSS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Finalize()
                ' The container stays Nothing when no designer component needed one, so it is
                ' disposed only if it was created.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
                MyBase.Dispose(disposing)
            End If
        Catch ex As Exception
            ' A failure during disposal is logged with its stack trace and message and is not
            ' rethrown.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents btnChangeCommunity As System.Windows.Forms.Button
    Friend WithEvents btnClearNTP As Button
    Friend WithEvents udDTOffset As CNumericUpDown
    Friend WithEvents Line1 As WmuxCommonCS.Line
    Friend WithEvents txtDTNTP As ctlIPAddress
    Friend WithEvents iNavegation As ImageList
    Friend WithEvents ilActions As ImageList
    Friend WithEvents ctlATDD As ctlTxRatioConfig
    Friend WithEvents pnlAtddControlGss As PanelEx
    Friend WithEvents grPhase As GroupBoxEx
    Friend WithEvents rdbShiftedPhase As CRadioButton
    Friend WithEvents rdbNormalPhase As CRadioButton
    Friend WithEvents pnlProtocolSite As PanelEx
    Friend WithEvents chkTelnetProtocol As CCheckBox
    Friend WithEvents chkSnmpProtocol As CheckBox

    Private Low As Integer
    Private High As Integer
    Private m_Ini As INIClass
    Private m_variables As List(Of String)
    Private m_currentTxRatio As Integer
    Private m_productID As CProductID
    Private Increment As Integer
    Private m_ClockFrm As frmClock
    Private arrDTCList As List(Of String)
    Private m_GSSReflectionObjRef As CGSSReflection
    Private m_Regional As CRegional
    Private m_backupWorker As BackgroundWorker
    Private m_isSWUOpen As Boolean
    Private m_retrieveDataTimer As System.Windows.Forms.Timer
    Private m_ctlTrapsViewer As ICtlTrapsViewer
    Private m_settings As IRuntimeSettings

    Private Const LOAD_PARAMS_TIMEOUT As Integer = 3000
    Private Const IP_PARAMS_CHANGE_TIMEOUT As Integer = 30000
    ''' <summary>
    ''' Numeric format with three fixed decimals, so 5.8 is shown as "5.800".
    ''' </summary>
    Private Const CHANNEL_FORMAT_STRING As String = "0.000"
    ''' <summary>
    ''' Separator character between lines packed into a single string.
    ''' </summary>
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
    ''' Win32 Sleep blocks the calling thread for the given milliseconds, so calling it on the UI
    ''' thread freezes the form for that time.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

End Class
