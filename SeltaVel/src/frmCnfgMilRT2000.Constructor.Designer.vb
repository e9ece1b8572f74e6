Option Compare Text

Partial Class frmCnfgMilRT2000
    Inherits System.Windows.Forms.Form

    Private AgingMin As Integer = 1
    Private m_WaitingTime As Integer = HSS_POLL_TIMER_INTERVAL
    Private m_Resync As Boolean = False
    Private m_Reset As Boolean = False
    Private m_showPB As Boolean = False
    Private m_isCanceled As Boolean = False
    Private m_IP_Params_Changed_Version_No_Reset As Boolean = False
    Private m_needToRefreshData As Boolean = False
    Private m_refreshFailedWasNotified As Boolean = False
    Private m_encryptedMACAddress As String = ""
    Private m_blockApply As Boolean = False
    Private m_moveToInstallModeCausedResynch As Boolean = False
    Private m_frequencySearchCounter As Integer = 0
    Private m_unitOperatingState As WmuxCommonCS.GlobalConsts.eUnitOperationStates = CType(-1, WmuxCommonCS.GlobalConsts.eUnitOperationStates)
    Private m_hssTabPage As System.Windows.Forms.TabPage = tpNotSupported
    Private m_MIROriginalValue As Decimal = 256D
    Private m_MIRValuesLoaded As Boolean = False
    Private m_incompatibleIstallCBWmessage As String = String.Empty
    Private m_isFccProductInitialized As Boolean = False
    Private m_needHotStandbyRefresh As Boolean = False
    Private m_Loaded As Boolean = False
    Private m_community As WmuxCommonCS.GlobalConsts.eCommunityType = CType(101, WmuxCommonCS.GlobalConsts.eCommunityType)
    Private m_VLANInitiated As Boolean = False
    Private m_BackupRestoreStatus As String = String.Empty
    Private m_BackupRestoreIcon As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.None
    Private m_vlanIdCurrent As Integer = 0

    Public Sub New(ByVal p_communityType As WmuxCommonCS.GlobalConsts.eCommunityType, ByVal p_isSWUOpen As Boolean, ByVal trapViewer As BraveRo.Interfaces.ICtlTrapsViewer)
        Try
            InitializeComponent()
            BraveRo.UIMethods.ApplyCultureToForm(Me)
            m_settings = Caliburn.Micro.IoC.Get(Of WmuxDALIntefaces.IRuntimeSettings)()
            m_ctlTrapsViewer = trapViewer
            Information.SetToolTip(lvwListeners, WmuxCommonCS.GlobalResource.frmSiteTxtTrapTableTooltip)
            Information.SetToolTip(grpHSSRFPStatus, WmuxCommonCS.GlobalResource.frmSiteTxtRfpStatusTooltip)
            Information.SetToolTip(cmbEAIInput3Mode, WmuxCommonCS.GlobalResource.frmSiteTxtEaModeThirdInputTooltip)
            Information.SetToolTip(cmbEAIInput4Mode, WmuxCommonCS.GlobalResource.frmSiteTxtEaModeFourthInputTooltip)
            Information.SetToolTip(lblEAI3CurrentStatus, WmuxCommonCS.GlobalResource.frmSiteTxtEaStatusThirdInputTooltip)
            Information.SetToolTip(lblEAI4CurrentStatus, WmuxCommonCS.GlobalResource.frmSiteTxtEaStatusFourthInputTooltip)
            Information.SetToolTip(cmbEAIInput1Mode, WmuxCommonCS.GlobalResource.frmSiteTxtEaModeFirstInputTooltip)
            Information.SetToolTip(cmbEAIInput2Mode, WmuxCommonCS.GlobalResource.frmSiteTxtEaModeSecondInputTooltip)
            Information.SetToolTip(lblEAI1CurrentStatus, WmuxCommonCS.GlobalResource.frmSiteTxtEaStatusFirstInputTooltip)
            Information.SetToolTip(lblEAI2CurrentStatus, WmuxCommonCS.GlobalResource.frmSiteTxtEaStatusSecondInputTooltip)
            mnuBtnBuzzerAuto.Text = WmuxCommonCS.GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerAuto
            mnuBtnBuzzerOn.Text = WmuxCommonCS.GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerOn
            mnuBtnBuzzerOff.Text = WmuxCommonCS.GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerOff
            cmnuRestoreFull.Text = WmuxCommonCS.GlobalResource.genMenuFullRestore
            cmnuRestoreConfig.Text = WmuxCommonCS.GlobalResource.genMenuConfigurationRestore
            grpVLAN.Text = grpVLAN.Text.PadLeft(9 + grpVLAN.Text.Length)
            InitBuzzerTags()
            InitTabPageName()
            Dim nodes As System.Windows.Forms.TreeNodeCollection = tvwNavigation.Nodes
            InitTreeViewNodesTexts(nodes)
            m_community = p_communityType
            SetEntries()
            m_encryptedMACAddress = ""
            m_blockApply = False
            If tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = WmuxCommonCS.GlobalResource.frmOptionsTxt_TP2 Then
                tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
                tvwNavigation.Select()
                Dim nodeCount As Integer = tvwNavigation.GetNodeCount(True)
                tvwNavigation.Height = tvwNavigation.ItemHeight * nodeCount
            End If
            tvwNavigation.ExpandAll()
            m_Regional = New BraveRo.CRegional(WmuxCommonCS.GlobalConsts.SeltaVelName, WmuxCommonCS.GlobalConsts.WmuxCompany)
            m_unitOperatingState = determineUnitOperationMode()
            m_isSWUOpen = p_isSWUOpen
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Friend WithEvents iNavegation As System.Windows.Forms.ImageList
    Friend WithEvents ilActions As System.Windows.Forms.ImageList

    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAppHelp As System.Windows.Forms.MenuItem
    Friend WithEvents pnlInventory As System.Windows.Forms.Panel
    Friend WithEvents ctxRestore As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuRestoreFull As WmuxCommonCS.CMenuItem
    Friend WithEvents cmnuRestoreConfig As WmuxCommonCS.CMenuItem
    Friend WithEvents grpIDUDetectionMode As System.Windows.Forms.GroupBox
    Private WithEvents chbIDUDetectionEnabled As WmuxCommonCS.CCheckBox
    Friend WithEvents mnuRestoreFull As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRestoreConfig As System.Windows.Forms.MenuItem
    Friend WithEvents grpLicenseKey As System.Windows.Forms.GroupBox
    Friend WithEvents txtLicenseKey As System.Windows.Forms.TextBox
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents pnlLicenseKey As WmuxCommonCS.PanelEx
    Friend WithEvents pnlIDUDetectionMode As WmuxCommonCS.PanelEx
    Friend WithEvents tpAdvServices As System.Windows.Forms.TabPage
    Friend WithEvents grpHotStandby As System.Windows.Forms.GroupBox
    Friend WithEvents ctlHotStanby As BraveRo.ctlHotStanbyConfig
    Friend WithEvents lblpbRetrievingData As System.Windows.Forms.Label
    Friend WithEvents pbRetrievingData As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlHssStates As System.Windows.Forms.Panel
    Friend WithEvents pnlConfigOperStates As System.Windows.Forms.Panel
    Friend WithEvents cbxHSSOperStates As WmuxCommonCS.CComboBox
    Friend WithEvents lblSiteOperState As System.Windows.Forms.Label
    Friend WithEvents lblOperState As System.Windows.Forms.Label
    Friend WithEvents chkHSSEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents btnVLANConfiguration As System.Windows.Forms.Button
    Friend WithEvents pnlSystemSite As WmuxCommonCS.PanelEx
    Friend WithEvents lblSysName As System.Windows.Forms.Label
    Friend WithEvents txtSysName As WmuxCommonCS.CTextBox
    Friend WithEvents lblSysDescription As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblObjectID As System.Windows.Forms.Label
    Friend WithEvents lblSysObjectID As System.Windows.Forms.Label
    Friend WithEvents lblSysContact As System.Windows.Forms.Label
    Friend WithEvents txtSysContact As WmuxCommonCS.CTextBox
    Friend WithEvents lblUpTime As System.Windows.Forms.Label
    Friend WithEvents lblSysUpTime As System.Windows.Forms.Label
    Friend WithEvents lblSysLocation As System.Windows.Forms.Label
    Friend WithEvents txtSysLocation As WmuxCommonCS.CTextBox
    Friend WithEvents pnlAntennaSite2000 As WmuxCommonCS.PanelEx
    Friend WithEvents ctlTxPowerAntenna As BraveRo.ctlAntennaGain2000
End Class
