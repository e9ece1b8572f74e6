' Declares the constants and fields of a partial user control that implements IfrmMDI. It holds
' the hosted monitor panel and updates bar, dialog and wizard instances, a broadcast timer,
' runtime settings, data access and software update interfaces, and two software update callbacks.
Imports System.Threading

Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxCommonCS.CommonGlobalParameters
Imports DalIF = WmuxDALIntefaces
Imports WmuxDALCommon
Imports WmuxBusinessLogic
Imports BraveRo.WinForm


Imports XPExplorerBar
Imports BraveRo
Imports BraveRo.Caliburn
Imports WmuxMVCInterfaces
Imports BrireNor.WinForm
Imports Caliburn.Micro.Logging
Imports BraveRo.Components.TrapViewer
Imports Caliburn.Micro

Partial Public Class frmMDI
    Inherits UserControlEx
    Implements WmuxDALIntefaces.IfrmMDI

#Region "Constants & Members"
    Private Const ALARM_TRAP_ID_INDEX As Integer = 0
    ''' <summary>
    ''' A single space rather than an empty string, so a check against String.Empty will not treat
    ''' this value as empty.
    ''' </summary>
    Private Const EMPTY_LINK_DETAILS_VALUE As String = " "
    ''' <summary>
    ''' The text "0", not the integer zero, so it can only be compared against string values.
    ''' </summary>
    Private Const STRING_NOT_FOUND As String = "0"


#Region "Controls & Panels"

#Region "Controls"

    ''' <summary>
    ''' WithEvents lets methods of this partial class bind to the panel's events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents MonitorPanel As System.Windows.Forms.Panel

    Friend WithEvents ctlMonitor As Global.SeltaVel.ctlMonitor

    Friend WithEvents XpUpdates As XPExplorerBar.Expando

#End Region

#End Region

    Private Const ATTR_CURR_ALARM_TRAP_ID As String = "winlink1000OduAgnCurrAlarmTrapID"
    ''' <summary>
    ''' A count of seconds; an API that expects milliseconds needs it multiplied by 1000, which
    ''' gives 15000.
    ''' </summary>
    Private Const WAIT_PROCESS_IN_SEC As Integer = 15

#End Region

#Region "Designer Generated Code"

    Public ttMain As System.Windows.Forms.ToolTip

#Region "Controls and Panels Definitions"

    'Local XP panel.

#End Region

#End Region

#Region "Class Members"


    ' This member defines and display the Settings Form .
    Private Password As frmPassword
    Private Options As frmOptions
    Private About As BraveRo.frmAbout
    Private CfgMilRT As frmCnfgMilRT
    Private CfgMilRT2000 As frmCnfgMilRT2000
    Private CfgMilRTGSS As frmCnfgMilRTGSS
    Friend WithEvents WizLink As WmuxWizard.LinkWiz
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can touch controls
    ''' without marshalling.
    ''' </summary>
    Friend WithEvents m_TmrBroadcast As System.Windows.Forms.Timer

#Region "Constants"

#End Region

    Private m_eColor As GlobalConsts.eLedColors
    Private m_bIsConfigWasChanged As Boolean

    Private BarMinSize As Integer
    Private m_bMonitorState As Boolean
    Private m_bRtIpChange As Boolean

    'Define new attribute to determine if the Alarm form can be clickable or not.
    Private m_pnlRescue As System.Windows.Forms.StatusBarPanel
    ' private var. for updates manager.
    Private m_wizardManager As WmuxWizard.CWizardMgr
    Private m_wizardManager2000 As WmuxWizard.CWizardMgr2000
    ' Link status Holder.
    Private m_QuickInstall As BraveRo.CQuickInstall
    Private m_progress As BraveRo.ProgressFrm

    Private m_settings As DalIF.IRuntimeSettings
    Private m_dataAccess As DalIF.IDataAccess
    Private m_swuManager As DalIF.ISwuManager
    Private m_ctlTrapsViewer As BraveRo.Components.TrapViewer.ctlTrapsViewer
#End Region

#Region "Properties"

    ''' <summary>
    ''' Takes a list of strings and returns an ISwuManager, the same interface type as m_swuManager.
    ''' </summary>
    Private _OnSwuButtonPressed As Func(Of System.Collections.Generic.List(Of String), DalIF.ISwuManager)
    ''' <summary>
    ''' A callback that takes no arguments and returns nothing.
    ''' </summary>
    Private _OnSwuClosed As System.Action

#End Region

#Region "Members"

#End Region

#Region "Methods"

#End Region

End Class
