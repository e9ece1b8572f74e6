Imports BraveRo
Imports WmuxCommonCS
Imports System.Windows.Forms
Imports System.Collections.Generic

Partial Public Class frmMDI
    Inherits WmuxCommonCS.UserControlEx

    Friend WithEvents mnuResetLocalRT As WmuxCommonCS.CMenuStripItem
    Friend WithEvents mnuResetRemoteRT As WmuxCommonCS.CMenuStripItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBudgetCalculator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuickInstall As System.Windows.Forms.ToolBarButton
    Private components As System.ComponentModel.IContainer
    Friend WithEvents sbMain As WmuxCommonCS.StatusBarEx
    Private WithEvents MainToolb As System.Windows.Forms.ToolBar
    Friend WithEvents Configure As System.Windows.Forms.ToolBarButton
    Friend WithEvents Install As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Zero As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Logoff As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ConnectionMode As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Mode As System.Windows.Forms.StatusBarPanel
    Friend WithEvents IP As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Family As System.Windows.Forms.StatusBarPanel
    Friend WithEvents XPanderList As XPExplorerBar.TaskPane
    Friend WithEvents XPDetails As XPExplorerBar.Expando
    Friend WithEvents xpRTLocal As XPExplorerBar.Expando
    Friend WithEvents xpRTRemote As XPExplorerBar.Expando
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter4 As System.Windows.Forms.Splitter
    Friend WithEvents LoggerPanel As System.Windows.Forms.GroupBox
    Friend WithEvents spltToolbar As System.Windows.Forms.Splitter
    Friend WithEvents lblXPCaption As System.Windows.Forms.Label
    Friend WithEvents lblLinkDetailsTemp As System.Windows.Forms.Label
    Friend WithEvents lblDSSIDVal As System.Windows.Forms.Label
    Friend WithEvents lblDRateVal As System.Windows.Forms.Label
    Friend WithEvents lblDFrequencyVal As System.Windows.Forms.Label
    Friend WithEvents lblDServicesVal As System.Windows.Forms.Label
    Friend WithEvents lblDRate As System.Windows.Forms.Label
    Friend WithEvents lblDFrequency As System.Windows.Forms.Label
    Friend WithEvents lblDServices As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblTittlestatus As System.Windows.Forms.Label
    Friend WithEvents lblDSSID As System.Windows.Forms.Label
    Friend WithEvents lblStatusMsgLocal As System.Windows.Forms.Label
    Friend WithEvents lblStatusMsgRemote As System.Windows.Forms.Label
    Friend WithEvents DFS As System.Windows.Forms.StatusBarPanel
    Friend WithEvents LinkStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents lblCBWValue As System.Windows.Forms.Label
    Friend WithEvents lblCBWDescription As System.Windows.Forms.Label
    Friend WithEvents Spring As System.Windows.Forms.StatusBarPanel

    Private icoGray As System.Drawing.Icon = My.Resources.gray2
    Private icoGreen As System.Drawing.Icon = My.Resources.up2
    Private icoRed As System.Drawing.Icon = My.Resources.down2
    Private icoDFS As System.Drawing.Icon = My.Resources.AirMux16
    Private icoLPDefault As System.Drawing.Icon = My.Resources.LockOpen
    Private icoLPDefined As System.Drawing.Icon = My.Resources.Lock
    Private icoLPMismatch As System.Drawing.Icon = My.Resources.LockProblem
    Private icoRescueAlarmLow As System.Drawing.Icon = My.Resources.RescueAlarm_Low
    Public icoTDMBackupEnabled As System.Drawing.Icon = My.Resources.BackupEnabled
    Public icoTDMBackupDisabled As System.Drawing.Icon = My.Resources.BackupDisabled
    Private icoLinkLock As System.Drawing.Icon = My.Resources.LinkLock
    Private icoLinkEncryptedLock As System.Drawing.Icon = My.Resources.LinkEncryptedLock
    Private icoLinkMismatchLock As System.Drawing.Icon = My.Resources.LinkMismatchLock
    Private m_readOnlyMode As Boolean = False
    Private m_localAlarmsFound As Boolean = False
    Private m_remoteAlarmsFound As Boolean = False
    Private m_ActiveAlarmsDialogIsOpened As Boolean = False
    Private m_wasODUReflectionManagerInitialized As Boolean = False
    Private m_isCheckDone As Boolean = True
    Private m_OpenDialogs As CDialogsHandle
    Private m_currentLinkStatus As WmuxCommonCS.GlobalConsts.eLinkStatus = CType(-1, WmuxCommonCS.GlobalConsts.eLinkStatus)
    Private m_msgFilter As BraveRo.MessageFilter = New BraveRo.MessageFilter()
    Private m_statusesArrayLocal(4) As String
    Private m_statusesArrayRemote(4) As String
    Private m_quickLaunchMode As Boolean = False
    Private m_frmUpdates As BraveRo.frmUpdates = Nothing
    Private _mainTitleAdditionStr As String = ""
    Private _mainIconStr As String = "old|Not_Connected.ico"

    Friend WithEvents SiteLocalConfigureBtn As System.Windows.Forms.ToolBarButton
    Friend WithEvents SiteRemoteConfigureBtn As System.Windows.Forms.ToolBarButton
    Friend WithEvents GetLinkInfoBtn As System.Windows.Forms.ToolBarButton

    Public Sub New()
        Try
            MyBase.Visible = False
            InitializeComponent()
            MainToolb.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
            MainToolb.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Configure, Install, QuickInstall, Sep5, SiteLocalConfigureBtn, SiteRemoteConfigureBtn, Sep6, GetLinkInfoBtn, Sep2, Zero, Sep3, Logoff, tbSepHelp, tbtnHelp})
            MainToolb.ButtonSize = New System.Drawing.Size(60, 40)
            MainToolb.DropDownArrows = True
            MainToolb.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            MainToolb.ImageList = ImageList1
            MainToolb.Location = New System.Drawing.Point(0, 0)
            MainToolb.Name = "MainToolb"
            MainToolb.ShowToolTips = True
            MainToolb.Size = New System.Drawing.Size(992, 45)
            MainToolb.TabIndex = 3
            m_OpenDialogs = New CDialogsHandle()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(Disposing)
            GlobalMethods.SetRegistryValues("MainHandleId", "0")
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub
End Class
