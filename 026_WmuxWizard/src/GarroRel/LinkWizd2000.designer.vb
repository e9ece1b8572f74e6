Imports WmuxWizard
Namespace Global.GarroRel
Partial Class LinkWizd2000
    Inherits System.Windows.Forms.Form

    Friend WithEvents pbReselectChannel As System.Windows.Forms.ProgressBar
    Friend WithEvents btnReselectChannel As LanmeraCommonCS.CButton
    Friend WithEvents lstAvailableChannels As LanmeraCommonCS.LanmeraChannelListView
    Friend WithEvents clmChannel As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlInstallFreq As System.Windows.Forms.Panel
    Friend WithEvents nudInstallFreq As LanmeraCommonCS.CNumericUpDown
    Friend WithEvents lblInstallFreq As System.Windows.Forms.Label
    Friend WithEvents pnlCbwRestIcon As System.Windows.Forms.Panel

    Private Sub New()
        Loaded = False
        m_Operation = LanmeraCommonCS.GlobalConsts.eOperation.Configuration
        m_ManagerName = ""
        m_ACSReSynchOn = False
        m_reSynchOccurred = False
        m_ratePageOnWait = False
        m_installCounter = 0L
        m_configCounter = 0L
        m_activeCounter = 0L
        m_progressBarUnit = 1
        m_channelsManuallyChanged = False
        m_oldReSynchOn = False
        m_initChannel = String.Empty
        m_readOnlyMode = False
        m_encMACAddress = ""
        m_linkPasswordDialogIsOpened = False
        m_hideSummaryDetails = False
        m_jumpToSummaryPage = False
        m_CBWSetSuccessfully = False
        m_ARAInventoryWasBuilt = False
        m_messageUp = False
        m_wereServicesUpdated = False
        m_frequencySearchCounter = 0
        m_isCBWLoaded = False
        m_isChannelsLoaded = False
        m_incompatibleIstallCBWmessage = String.Empty
        OPERATING_TEXT = LanmeraCommonCS.GlobalResource.LinkWizTxt_lblOperatingChannel
        INSTALLATION_TEXT = LanmeraCommonCS.GlobalResource.LinkWizTxt_lblInstallationChannel
        ES_PASSWORD = System.Convert.ToChar(9679)
        TTL_LINK_CONFIGURATION = LanmeraCommonCS.GlobalResource.frmMDITxt_Configure & " " & LanmeraCommonCS.GlobalResource.LinkWzdMsg_Wizard
        TTL_LINK_INSTALLATION = LanmeraCommonCS.GlobalResource.frmMDITxt_Install & " " & LanmeraCommonCS.GlobalResource.LinkWzdMsg_Wizard
        ST_TRANSMITTING = LanmeraCommonCS.GlobalResource.LinkWzdMsg_Transmitting
        ST_PROBING = LanmeraCommonCS.GlobalResource.LinkWzdMsg_Probing
        ST_SCANNING = LanmeraCommonCS.GlobalResource.LinkWzdMsg_Scanning
        ST_RESYNCH = LanmeraCommonCS.GlobalResource.LinkWzdMsg_Resynchronizing
        ST_LINKDOWN = LanmeraCommonCS.GlobalResource.LinkWzdMsg_LinkDown
        ST_LINKACTIVE = LanmeraCommonCS.GlobalResource.LinkWzdMsg_LinkActive
        GHz = LanmeraCommonCS.GlobalResource.genTxtGHzUnits & "..."
        cancelClosing = False

        InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)
        Me.WizardControl.BackText = "&" & LanmeraCommonCS.GlobalResource.wizardTxtBack
        Me.WizardControl.NextText = "&" & LanmeraCommonCS.GlobalResource.wizardTxtNext
        Me.WizardControl.CancelText = "&" & LanmeraCommonCS.GlobalResource.genTxt_btnCancel
        Me.WizardControl.DoneText = "&" & LanmeraCommonCS.GlobalResource.wizardTxtDone
        Me.WizardControl.FinishText = "&" & LanmeraCommonCS.GlobalResource.wizardTxtFinish
        Me.WizardControl.FinishCloseText = LanmeraCommonCS.GlobalResource.wizardTxtCloseWizard
        Me.WizardControl.WelcomeHeadingText = String.Format(LanmeraCommonCS.GlobalResource.wizardTxtWelcome, "<data>")
        Me.WizardControl.FinishHeadingText = String.Format(LanmeraCommonCS.GlobalResource.wizardTxtCompleteing, "<data>")
        Me.WizardControl.FinishSuccessText = String.Format(LanmeraCommonCS.GlobalResource.wizardTxtCompleteingSuccess, "<data>")
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
    End Sub

    Private Sub AddEvents()
        Try
            AddHandler cbxDFSChannels.SelectedIndexChanged, AddressOf cbxDFSChannels_SelectedIndexChanged
            AddHandler cbxDFSChannels.NotFounded, AddressOf cbxDFSChannels_NotFounded
            AddHandler cbxDFSChannels.TextChanged, AddressOf myTextChanged
            AddHandler txtLocalLocation.TextChanged, AddressOf myTextChanged
            AddHandler txtRemoteLocation.TextChanged, AddressOf myTextChanged
            AddHandler txtSSID.TextChanged, AddressOf myTextChanged
            AddHandler txtLinkName.TextChanged, AddressOf myTextChanged
            AddHandler udDFSSpecific.Validating, AddressOf udDFSSpecific_Validating
            AddHandler udDFSSpecific.ValueChanged, AddressOf udDFSSpecific_ValueChanged
            AddHandler udDFSSpecific.EnabledChanged, AddressOf udDFSSpecific_EnabledChanged
            If LanmeraBusinessLogic.Link.FrequencyManager IsNot Nothing Then
                AddHandler LanmeraBusinessLogic.Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                AddHandler LanmeraBusinessLogic.Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                AddHandler LanmeraBusinessLogic.Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If
            AddHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            If XPander1 IsNot Nothing Then
                AddHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                AddHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If
            AddHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged
            If LanmeraBusinessLogic.Link.MasterSiteReflector IsNot Nothing Then
                AddHandler LanmeraBusinessLogic.Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler LanmeraBusinessLogic.Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            LanmeraCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

    Private Sub RemoveEvents()
        Try
            If cbxDFSChannels IsNot Nothing Then
                RemoveHandler cbxDFSChannels.TextChanged, AddressOf myTextChanged
                RemoveHandler cbxDFSChannels.SelectedIndexChanged, AddressOf cbxDFSChannels_SelectedIndexChanged
                RemoveHandler cbxDFSChannels.NotFounded, AddressOf cbxDFSChannels_NotFounded
            End If
            If txtLocalLocation IsNot Nothing Then
                RemoveHandler txtLocalLocation.TextChanged, AddressOf myTextChanged
            End If
            If txtRemoteLocation IsNot Nothing Then
                RemoveHandler txtRemoteLocation.TextChanged, AddressOf myTextChanged
            End If
            If txtSSID IsNot Nothing Then
                RemoveHandler txtSSID.TextChanged, AddressOf myTextChanged
            End If
            If txtLinkName IsNot Nothing Then
                RemoveHandler txtLinkName.TextChanged, AddressOf myTextChanged
            End If
            If udDFSSpecific IsNot Nothing Then
                RemoveHandler udDFSSpecific.Validating, AddressOf udDFSSpecific_Validating
                RemoveHandler udDFSSpecific.ValueChanged, AddressOf udDFSSpecific_ValueChanged
                RemoveHandler udDFSSpecific.EnabledChanged, AddressOf udDFSSpecific_EnabledChanged
            End If
            If LanmeraBusinessLogic.Link.FrequencyManager IsNot Nothing Then
                RemoveHandler LanmeraBusinessLogic.Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                RemoveHandler LanmeraBusinessLogic.Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                RemoveHandler LanmeraBusinessLogic.Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If
            If cmbCBWValues IsNot Nothing Then
                RemoveHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            End If
            If XPander1 IsNot Nothing Then
                RemoveHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                RemoveHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If
            RemoveHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged
            If LanmeraBusinessLogic.Link.MasterSiteReflector IsNot Nothing Then
                RemoveHandler LanmeraBusinessLogic.Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler LanmeraBusinessLogic.Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            LanmeraCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Wizard componenet and Page Declaration"
    Friend WithEvents WizardControl As WizardControl.Wizard
    Friend WithEvents lblRemoteLocation As System.Windows.Forms.Label
    Friend WithEvents lblLinkName As System.Windows.Forms.Label
    Friend WithEvents lblLocalLocation As System.Windows.Forms.Label
    Friend WithEvents lblSSID As System.Windows.Forms.Label
    Friend WithEvents wpAntennaGain As WizardControl.WizardPage
    Friend WithEvents wpSystem As WizardControl.WizardPage

#End Region

    Friend WithEvents epWizard As System.Windows.Forms.ErrorProvider

    Friend WithEvents XPander1 As XPanderControl.XPander
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtFinishedLabels As System.Windows.Forms.Label
    Friend WithEvents txtFinishedFields As System.Windows.Forms.Label
    Friend WithEvents wpDFSChannels As WizardControl.WizardPage

    Friend WithEvents tmrReselectChannel As System.Windows.Forms.Timer
    Friend WithEvents btnChangeLinkPassword As System.Windows.Forms.Button
    Friend WithEvents lblLinkPassword As System.Windows.Forms.Label
    Friend WithEvents wpTDMParameters As WizardControl.WizardPage
    Friend WithEvents grpARA As System.Windows.Forms.GroupBox
    Friend WithEvents lblARATDMEvaluation As System.Windows.Forms.Label
    Friend WithEvents wpARAServices As WizardControl.WizardPage
    Public WithEvents RadioView As RadioViewCtrl

    Friend WithEvents TDMViewAMA As BraveRo.LinkQualityCtrl
    Friend WithEvents wpHSS As WizardControl.WizardPage
    Friend WithEvents wpTDMBackup As WizardControl.WizardPage
    Friend WithEvents wpBRS As WizardControl.WizardPage

    Friend WithEvents pnlARA As System.Windows.Forms.Panel
    Friend WithEvents pnlServiceIcon As System.Windows.Forms.Panel
    Friend WithEvents lblARALinkDistanceValues As System.Windows.Forms.Label
    Friend WithEvents lblARADistanceTitle As System.Windows.Forms.Label
    Friend WithEvents cbxARARates As LanmeraCommonCS.CComboBox
    Friend WithEvents lblARARateTitle As System.Windows.Forms.Label

End Class
End Namespace
