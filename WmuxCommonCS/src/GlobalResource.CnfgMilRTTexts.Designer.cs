namespace WmuxCommonCS
{
    public partial class GlobalResource
    {    
        public static string frmCnfgMilRTTxt_grpAdvancedOperations
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpAdvancedOperations", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpBridge
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpBridge", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpConnections
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpConnections", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpEAI
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpEAI", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpFrequency
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpFrequency", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpGeneral
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpGeneral", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpHotStandby
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpHotStandby", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpIDUDetectionMode
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpIDUDetectionMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpLicenseKey
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpLicenseKey", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpLinkLock
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpLinkLock", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_grpMIR
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_grpMIR", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblAgingTime
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblAgingTime", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblAvailableChannels
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblAvailableChannels", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblCBWName
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblCBWName", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblChannel
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblChannel", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblCurTxPower
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblCurTxPower", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblDefaultGateway
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblDefaultGateway", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIInput1
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIInput1", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIInput2
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIInput2", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIInput3
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIInput3", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIInput4
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIInput4", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIPorts
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIPorts", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblEAIText
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblEAIText", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblHm
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblHm", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblLinkPassValue
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblLinkPassValue", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblMIRTitle
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblMIRTitle", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblNTPAddress
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblNTPAddress", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblOduHubMode
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblOduHubMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblOffset
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblOffset", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblOperState
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblOperState", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblOpMode
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblOpMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblPort1
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblPort1", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblPort2
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblPort2", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblPort3
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblPort3", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblPortSFP
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblPortSFP", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblRthPL4
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblRthPL4", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSnmpCommunities
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSnmpCommunities", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSSID
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSSID", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSubnetMask
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSubnetMask", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSysContact
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSysContact", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSysDescription
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSysDescription", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSysName
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSysName", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSysObjectID
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSysObjectID", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblSysUpTime
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblSysUpTime", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblTxPower
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblTxPower", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblVLANId
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblVLANId", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_lblVLANPriority
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_lblVLANPriority", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuActionsBuzzer
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuActionsBuzzer", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuActionsBuzzerAuto
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuActionsBuzzerAuto", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuActionsBuzzerOff
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuActionsBuzzerOff", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuActionsBuzzerOn
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuActionsBuzzerOn", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuActionsInstallationMode
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuActionsInstallationMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_mnuFileBackup
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_mnuFileBackup", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_optODUModeBridge
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_optODUModeBridge", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_optODUModeHub
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_optODUModeHub", resourceCulture);
            }
        }

        public static string frmCnfgMilRTTxt_rbtnMaster
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_rbtnMaster", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_rbtnSlave
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_rbtnSlave", resourceCulture);
            }
        }
       
        public static string frmCnfgMilRTTxt_tpAdvEthernet
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpAdvEthernet", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpAdvExtAlarms
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpAdvExtAlarms", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpAdvOperations
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpAdvOperations", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpAdvServices
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpAdvServices", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpInventory
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpInventory", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpManagement
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpManagement", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpNetworkParams
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpNetworkParams", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpSecurity
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpSecurity", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_tpVLAN
        {
            get
            {
                return ResourceManager.GetString("frmCnfgMilRTTxt_tpVLAN", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Msg_FailedRunning
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Msg_FailedRunning", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Msg_PathNotExists
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Msg_PathNotExists", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Txt_btnRun
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Txt_btnRun", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Txt_cLabelNotify
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Txt_cLabelNotify", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Txt_lblComboPath
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Txt_lblComboPath", resourceCulture);
            }
        }
        
        public static string frmComboConfig1800Txt_lblSelectSite
        {
            get
            {
                return ResourceManager.GetString("frmComboConfig1800Txt_lblSelectSite", resourceCulture);
            }
        }
        
        public static string frmComboConfigMsg_ChangingBand
        {
            get
            {
                return ResourceManager.GetString("frmComboConfigMsg_ChangingBand", resourceCulture);
            }
        }
        
        public static string frmComboConfigTitle
        {
            get
            {
                return ResourceManager.GetString("frmComboConfigTitle", resourceCulture);
            }
        }

        public static string frmComboMsg_BASE_LOCAL
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_BASE_LOCAL", resourceCulture);
            }
        }
        
        public static string frmComboMsg_BASE_LOCAL_REMOTE
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_BASE_LOCAL_REMOTE", resourceCulture);
            }
        }
        
        public static string frmComboMsg_E201_SET_BAND_FAILED
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_E201_SET_BAND_FAILED", resourceCulture);
            }
        }
        
        public static string frmComboMsg_E202_CLOSE_WITH_FAILURE
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_E202_CLOSE_WITH_FAILURE", resourceCulture);
            }
        }
        
        public static string frmComboMsg_EXTERNAL_ANTENNA
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_EXTERNAL_ANTENNA", resourceCulture);
            }
        }
        
        public static string frmComboMsg_InactiveMode
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_InactiveMode", resourceCulture);
            }
        }
        
        public static string frmComboMsg_INSTALLATION_ALLOWED
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_INSTALLATION_ALLOWED", resourceCulture);
            }
        }
        
        public static string frmComboMsg_INSTALLATION_NOT_ALLOWED
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_INSTALLATION_NOT_ALLOWED", resourceCulture);
            }
        }
        
        public static string frmComboMsg_LINK_SOURCE
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_LINK_SOURCE", resourceCulture);
            }
        }
        
        public static string frmComboMsg_LOCAL_SOURCE
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_LOCAL_SOURCE", resourceCulture);
            }
        }
        
        public static string frmComboMsg_NO_CHANGES
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_NO_CHANGES", resourceCulture);
            }
        }
        
        public static string frmComboMsg_SSID_LIMITATION
        {
            get
            {
                return ResourceManager.GetString("frmComboMsg_SSID_LIMITATION", resourceCulture);
            }
        }

        public static string frmComboTxt_colheadBandDescription
        {
            get
            {
                return ResourceManager.GetString("frmComboTxt_colheadBandDescription", resourceCulture);
            }
        }
        
        public static string frmComboTxt_colheadInstallFreq
        {
            get
            {
                return ResourceManager.GetString("frmComboTxt_colheadInstallFreq", resourceCulture);
            }
        }

        public static string frmComboTxt_lblInstruction
        {
            get
            {
                return ResourceManager.GetString("frmComboTxt_lblInstruction", resourceCulture);
            }
        }
        
        public static string frmCommunityTitle
        {
            get
            {
                return ResourceManager.GetString("frmCommunityTitle", resourceCulture);
            }
        }
        
        public static string frmCommunityTitleTxt_btnForgottenCommunity
        {
            get
            {
                return ResourceManager.GetString("frmCommunityTitleTxt_btnForgottenCommunity", resourceCulture);
            }
        }
        
        public static string frmCommunityTitleTxt_grpRO
        {
            get
            {
                return ResourceManager.GetString("frmCommunityTitleTxt_grpRO", resourceCulture);
            }
        }
        
        public static string frmCommunityTitleTxt_grpRW
        {
            get
            {
                return ResourceManager.GetString("frmCommunityTitleTxt_grpRW", resourceCulture);
            }
        }
        
        public static string frmCommunityTitleTxt_lblCurrentRW
        {
            get
            {
                return ResourceManager.GetString("frmCommunityTitleTxt_lblCurrentRW", resourceCulture);
            }
        }
        
        public static string frmConfirmPasswordMsg
        {
            get
            {
                return ResourceManager.GetString("frmConfirmPasswordMsg", resourceCulture);
            }
        }
        
        public static string frmGlobalParamsSettingsGRTrapDestinations
        {
            get
            {
                return ResourceManager.GetString("frmGlobalParamsSettingsGRTrapDestinations", resourceCulture);
            }
        }
        
        public static string frmGlobalParamsSettingsTitle
        {
            get
            {
                return ResourceManager.GetString("frmGlobalParamsSettingsTitle", resourceCulture);
            }
        }
        
        public static string frmGSSTitle
        {
            get
            {
                return ResourceManager.GetString("frmGSSTitle", resourceCulture);
            }
        }
        
        public static string frmGSSTxPhase
        {
            get
            {
                return ResourceManager.GetString("frmGSSTxPhase", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTitle
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTitle", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_btnSecurity
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_btnSecurity", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_CableConnection
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_CableConnection", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ConfigAcceptAlert
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ConfigAcceptAlert", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ConfigPageDescription
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ConfigPageDescription", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ConfigPageHeading
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ConfigPageHeading", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_DeviceReset
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_DeviceReset", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_GeneralError
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_GeneralError", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_grpErrors
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_grpErrors", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_grpInstaller
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_grpInstaller", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_HsmNotSelected
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_HsmNotSelected", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_HssNotSupported
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_HssNotSupported", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_HssStateColumn
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_HssStateColumn", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_InvalidPassword
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_InvalidPassword", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_InvalidRwCommunity
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_InvalidRwCommunity", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_lblPassword
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_lblPassword", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_LinkMayDown
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_LinkMayDown", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_LinkWillDown
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_LinkWillDown", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_MultipleHsm
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_MultipleHsm", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_NewerVersion
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_NewerVersion", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_NoCommonRfp
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_NoCommonRfp", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_NotSupportedDevice
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_NotSupportedDevice", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_OverTheAir
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_OverTheAir", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_PermissionsNotification
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_PermissionsNotification", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_PulseColumn
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_PulseColumn", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_Reinstallation
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_Reinstallation", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_RemotePartnerSelected
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_RemotePartnerSelected", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_RfpColumn
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_RfpColumn", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_SelectHsm
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_SelectHsm", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_SelectRfp
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_SelectRfp", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_SiteColumn
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_SiteColumn", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_SumPageHeading
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_SumPageHeading", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_TdmCloseRfp
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_TdmCloseRfp", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_TdmCloseTxRatio
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_TdmCloseTxRatio", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_TdmQualityDown
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_TdmQualityDown", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ValidatingData
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ValidatingData", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ValidPageDescription
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ValidPageDescription", resourceCulture);
            }
        }
        
        public static string frmHCTWizardTxt_ValidPageHeading
        {
            get
            {
                return ResourceManager.GetString("frmHCTWizardTxt_ValidPageHeading", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsMsg_InvalidFile
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsMsg_InvalidFile", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsMsg_SaveReport
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsMsg_SaveReport", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTitle
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTitle", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTxt_colDate
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTxt_colDate", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTxt_colDescription
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTxt_colDescription", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTxt_colIndex
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTxt_colIndex", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTxt_colInterface
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTxt_colInterface", resourceCulture);
            }
        }
        
        public static string frmHistoryEventsTxt_colSeverity
        {
            get
            {
                return ResourceManager.GetString("frmHistoryEventsTxt_colSeverity", resourceCulture);
            }
        }
        
        public static string frmHostIPMsg_IvalidPort
        {
            get
            {
                return ResourceManager.GetString("frmHostIPMsg_IvalidPort", resourceCulture);
            }
        }
        
        public static string frmHostIPMsg_New
        {
            get
            {
                return ResourceManager.GetString("frmHostIPMsg_New", resourceCulture);
            }
        }
        
        public static string frmHostIPTxt_lblPort
        {
            get
            {
                return ResourceManager.GetString("frmHostIPTxt_lblPort", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationMsg_LargeSelectedNumber
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationMsg_LargeSelectedNumber", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationMsg_RfpDepends
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationMsg_RfpDepends", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationTitle
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationTitle", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationTxt_grpHSSRFPStatus
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationTxt_grpHSSRFPStatus", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationTxt_grpHubSiteConfiguration
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationTxt_grpHubSiteConfiguration", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationTxt_lblDesc
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationTxt_lblDesc", resourceCulture);
            }
        }
        
        public static string frmHSSConfigurationTxt_lblHSSChannelBandwidth
        {
            get
            {
                return ResourceManager.GetString("frmHSSConfigurationTxt_lblHSSChannelBandwidth", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Band
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Band", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Canceled
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Canceled", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Company
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Company", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Culture
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Culture", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_CurrentTXPower
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_CurrentTXPower", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Date
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Date", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_DesiredTXPower
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_DesiredTXPower", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Drives
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Drives", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_EventsLog
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_EventsLog", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_FileExists
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_FileExists", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_FilePath
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_FilePath", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_FreeSpace
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_FreeSpace", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Frequency
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_Frequency", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_HssEthernetPulses
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_HssEthernetPulses", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_HssExternalPulses
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_HssExternalPulses", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_HssSerialPulses
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_HssSerialPulses", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_HssStatus
        {
            get
            {
                return ResourceManager.GetString("frmInventoryMsg_HssStatus", resourceCulture);
            }
        }
    }
}
