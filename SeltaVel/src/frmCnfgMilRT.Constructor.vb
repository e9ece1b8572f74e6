' Builds and tears down a configuration form. The constructor first resets its state fields to
' starting values, then creates the designer controls, applies culture, tooltips and menu
' captions, and fills the navigation tree. Only after that does it store the passed community type
' and software-upgrade flag and work out the unit's operating state. Any exception in construction
' or disposal is logged and swallowed, so a failed constructor still returns a form whose later
' fields keep their starting values.
Option Compare Text

Imports WmuxBusinessLogic.Common
Imports WmuxDALIntefaces.Synchronization
Imports WmuxCommonCS
Imports WmuxCommonCS.GlobalConsts
Imports WmuxBusinessLogic.PortStatus
Imports BraveRo
Imports BraveRo.UIMethods
Imports WmuxBusinessLogic
Imports WmuxBusinessLogic.Installation
Imports WmuxBusinessLogic.AuxPort
Imports WmuxBusinessLogic.RadioFrequencyChannel
Imports WmuxDALIntefaces
Imports BraveRo.Interfaces
Imports WmuxBusinessLogic.TDD
Imports WmuxSnmpMng
Imports WmuxDALCommon
Imports WmuxBusinessLogic.Ethernet
Imports WmuxMVCInterfaces
Imports Caliburn.Micro
Imports BrireNor.WinForm.Interfaces
Imports WmuxDALCommon.SiteDB
Imports WmuxDALCommon.DataUtils
Imports WmuxDALIntefaces.Storage
Imports WmuxBusinessLogic.BackupRestore
Imports WmuxMVCInterfaces.Common
Imports BrireNor.WinForm

Partial Public Class frmCnfgMilRT : Inherits Form


#Region " Component Constructor/Destructor"

    Public Sub New(ByVal p_communityType As GlobalConsts.eCommunityType, ByVal p_isSWUOpen As Boolean, ByVal trapViewer As ICtlTrapsViewer)
        AgingMin = 1
        m_WaitingTime = HSS_POLL_TIMER_INTERVAL
        m_Resync = False
        m_Reset = False
        m_showPB = False
        m_isCanceled = False
        m_IP_Params_Changed_Version_No_Reset = False
        m_needToRefreshData = False
        m_refreshFailedWasNotified = False
        m_encryptedMACAddress = ""
        m_blockApply = False
        m_moveToInstallModeCausedResynch = False
        m_frequencySearchCounter = 0
        ' Minus one cast to the enum serves as a starting state until determineUnitOperationMode
        ' replaces it near the end of the constructor.
        m_unitOperatingState = CType(-1, GlobalConsts.eUnitOperationStates)
        m_isHSSEnabled = False
        m_isHSSInit = False
        ' The D suffix makes this a Decimal literal, 64.
        m_MIROriginalValue = 64D
        m_MIRValuesLoaded = False
        m_hssTabPage = tpNotSupported
        m_incompatibleIstallCBWmessage = String.Empty
        m_isFccProductInitialized = False
        m_needHotStandbyRefresh = False
        m_Loaded = False
        ' This preset value is overwritten by the constructor argument once the controls exist.
        m_community = CType(101, GlobalConsts.eCommunityType)
        m_VLANInitiated = False
        m_AntennaManualChange = True
        m_BackupRestoreStatus = String.Empty
        m_BackupRestoreIcon = MessageBoxIcon.None
        m_vlanIdCurrent = 0
        ' If any step below throws, the rest is skipped and only a log entry remains; for example,
        ' m_isSWUOpen would keep its default of False.
        Try
            InitializeComponent()
            UIMethods.ApplyCultureToForm(Me)
            m_settings = IoC.Get(Of WmuxDALIntefaces.IRuntimeSettings)()
            m_ctlTrapsViewer = trapViewer
            Information.SetToolTip(lvwListeners, GlobalResource.frmSiteTxtTrapTableTooltip)
            Information.SetToolTip(grpHSSRFPStatus, GlobalResource.frmSiteTxtRfpStatusTooltip)
            Information.SetToolTip(cmbEAIInput3Mode, GlobalResource.frmSiteTxtEaModeThirdInputTooltip)
            Information.SetToolTip(cmbEAIInput4Mode, GlobalResource.frmSiteTxtEaModeFourthInputTooltip)
            Information.SetToolTip(lblEAI3CurrentStatus, GlobalResource.frmSiteTxtEaStatusThirdInputTooltip)
            Information.SetToolTip(lblEAI4CurrentStatus, GlobalResource.frmSiteTxtEaStatusFourthInputTooltip)
            Information.SetToolTip(cmbEAIInput1Mode, GlobalResource.frmSiteTxtEaModeFirstInputTooltip)
            Information.SetToolTip(cmbEAIInput2Mode, GlobalResource.frmSiteTxtEaModeSecondInputTooltip)
            Information.SetToolTip(lblEAI1CurrentStatus, GlobalResource.frmSiteTxtEaStatusFirstInputTooltip)
            Information.SetToolTip(lblEAI2CurrentStatus, GlobalResource.frmSiteTxtEaStatusSecondInputTooltip)
            mnuBtnBuzzerAuto.Text = GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerAuto
            mnuBtnBuzzerOn.Text = GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerOn
            mnuBtnBuzzerOff.Text = GlobalResource.frmCnfgMilRTTxt_mnuActionsBuzzerOff
            cmnuRestoreFull.Text = GlobalResource.genMenuFullRestore
            cmnuRestoreConfig.Text = GlobalResource.genMenuConfigurationRestore
            ' PadLeft to a width of nine more than the current length prepends exactly nine
            ' spaces, so a four-character caption becomes thirteen characters.
            grpVLAN.Text = grpVLAN.Text.PadLeft(9 + grpVLAN.Text.Length)
            InitBuzzerTags()
            InitTabPageName()
            InitTreeViewNodesTexts(tvwNavigation.Nodes)
            m_community = p_communityType
            ' m_community is assigned just before this call, so anything SetEntries reads from it
            ' sees the passed community type.
            SetEntries()
            m_encryptedMACAddress = ""
            m_blockApply = False
            ' Only when the last root node carries this caption is the tree resized to fit every
            ' node.
            If tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).Text = GlobalResource.frmOptionsTxt_TP2 Then
                tvwNavigation.Nodes(tvwNavigation.Nodes.Count - 1).LastNode.EnsureVisible()
                tvwNavigation.Select()
                ' Passing True counts all descendant nodes, not just roots; with an ItemHeight of
                ' 16 and 12 nodes in total, the height becomes 192 pixels.
                Dim nodeCount As Integer = tvwNavigation.GetNodeCount(True)
                tvwNavigation.Height = tvwNavigation.ItemHeight * nodeCount
            End If
            tvwNavigation.ExpandAll()
            m_Regional = New CRegional(GlobalConsts.SeltaVelName, GlobalConsts.WmuxCompany)
            m_unitOperatingState = determineUnitOperationMode()
            m_isSWUOpen = p_isSWUOpen
        Catch ex As Exception
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Work happens only when disposing is True: the designer components and the base form are
    ''' released. When disposing is False, the base Dispose is never reached.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Finalize()
                If components IsNot Nothing Then
                    components.Dispose()
                End If
                MyBase.Dispose(True)
            End If
        Catch ex As Exception
            ' Disposal errors are logged rather than rethrown, so a caller closing the form sees
            ' no exception.
            ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region " Windows Form Designer Component"

#End Region

#End Region


End Class
