Imports WmuxWizard
Namespace Global.WmuxWizard
Partial Class LinkWizd2000
    Inherits System.Windows.Forms.Form


    Private Sub New()
        Loaded = False
        m_Operation = WmuxCommonCS.GlobalConsts.eOperation.Configuration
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
        OPERATING_TEXT = WmuxCommonCS.GlobalResource.LinkWizTxt_lblOperatingChannel
        INSTALLATION_TEXT = WmuxCommonCS.GlobalResource.LinkWizTxt_lblInstallationChannel
        ES_PASSWORD = System.Convert.ToChar(9679)
        TTL_LINK_CONFIGURATION = WmuxCommonCS.GlobalResource.frmMDITxt_Configure & " " & WmuxCommonCS.GlobalResource.LinkWzdMsg_Wizard
        TTL_LINK_INSTALLATION = WmuxCommonCS.GlobalResource.frmMDITxt_Install & " " & WmuxCommonCS.GlobalResource.LinkWzdMsg_Wizard
        ST_TRANSMITTING = WmuxCommonCS.GlobalResource.LinkWzdMsg_Transmitting
        ST_PROBING = WmuxCommonCS.GlobalResource.LinkWzdMsg_Probing
        ST_SCANNING = WmuxCommonCS.GlobalResource.LinkWzdMsg_Scanning
        ST_RESYNCH = WmuxCommonCS.GlobalResource.LinkWzdMsg_Resynchronizing
        ST_LINKDOWN = WmuxCommonCS.GlobalResource.LinkWzdMsg_LinkDown
        ST_LINKACTIVE = WmuxCommonCS.GlobalResource.LinkWzdMsg_LinkActive
        GHz = WmuxCommonCS.GlobalResource.genTxtGHzUnits & "..."
        cancelClosing = False

        InitializeComponent()
        BraveRo.UIMethods.ApplyCultureToForm(Me)
        Me.WizardControl.BackText = "&" & WmuxCommonCS.GlobalResource.wizardTxtBack
        Me.WizardControl.NextText = "&" & WmuxCommonCS.GlobalResource.wizardTxtNext
        Me.WizardControl.CancelText = "&" & WmuxCommonCS.GlobalResource.genTxt_btnCancel
        Me.WizardControl.DoneText = "&" & WmuxCommonCS.GlobalResource.wizardTxtDone
        Me.WizardControl.FinishText = "&" & WmuxCommonCS.GlobalResource.wizardTxtFinish
        Me.WizardControl.FinishCloseText = WmuxCommonCS.GlobalResource.wizardTxtCloseWizard
        Me.WizardControl.WelcomeHeadingText = String.Format(WmuxCommonCS.GlobalResource.wizardTxtWelcome, "<data>")
        Me.WizardControl.FinishHeadingText = String.Format(WmuxCommonCS.GlobalResource.wizardTxtCompleteing, "<data>")
        Me.WizardControl.FinishSuccessText = String.Format(WmuxCommonCS.GlobalResource.wizardTxtCompleteingSuccess, "<data>")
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
            If WmuxBusinessLogic.Link.FrequencyManager IsNot Nothing Then
                AddHandler WmuxBusinessLogic.Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                AddHandler WmuxBusinessLogic.Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                AddHandler WmuxBusinessLogic.Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If
            AddHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            If XPander1 IsNot Nothing Then
                AddHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                AddHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If
            AddHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged
            If WmuxBusinessLogic.Link.MasterSiteReflector IsNot Nothing Then
                AddHandler WmuxBusinessLogic.Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                AddHandler WmuxBusinessLogic.Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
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
            If WmuxBusinessLogic.Link.FrequencyManager IsNot Nothing Then
                RemoveHandler WmuxBusinessLogic.Link.FrequencyManager.RadarDetectionOn, AddressOf m_pfrequencyManager_radarDetectionOn
                RemoveHandler WmuxBusinessLogic.Link.FrequencyManager.MismatchDetected, AddressOf m_pfrequencyManager_radarDetectionOff
                RemoveHandler WmuxBusinessLogic.Link.FrequencyManager.RadarDetectionOff, AddressOf m_pfrequencyManager_radarDetectionOff
            End If
            If cmbCBWValues IsNot Nothing Then
                RemoveHandler cmbCBWValues.SelectedIndexChanged, AddressOf cmbCBWValues_SelectedIndexChanged
            End If
            If XPander1 IsNot Nothing Then
                RemoveHandler XPander1.XPanderExpanded, AddressOf XPander1_XPanderExpanded
                RemoveHandler XPander1.XPanderCollapsed, AddressOf XPander1_XPanderCollapsed
            End If
            RemoveHandler nudInstallFreq.ValueChanged, AddressOf nudInstallFreq_ValueChanged
            If WmuxBusinessLogic.Link.MasterSiteReflector IsNot Nothing Then
                RemoveHandler WmuxBusinessLogic.Link.MasterSiteReflector.DataUpdated, AddressOf ODUReflector_DataUpdated
                RemoveHandler WmuxBusinessLogic.Link.MasterSiteReflector.FailedGetData, AddressOf ODUReflector_FailedGetData
            End If
        Catch ex As Exception
            WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message)
        End Try
    End Sub

#Region "Wizard componenet and Page Declaration"

#End Region






End Class
End Namespace
