namespace WmuxCommonCS {
    public partial class GlobalResource {
        
        public static string EHssDiscoveryOptionsAll {
            get {
                return ResourceManager.GetString("EHssDiscoveryOptionsAll", resourceCulture);
            }
        }
        
        public static string EHssDiscoveryOptionsAllThisDomain {
            get {
                return ResourceManager.GetString("EHssDiscoveryOptionsAllThisDomain", resourceCulture);
            }
        }
        
        public static string EHssDiscoveryOptionsMasters {
            get {
                return ResourceManager.GetString("EHssDiscoveryOptionsMasters", resourceCulture);
            }
        }
        
        public static string EHssDiscoveryOptionsMastersThisDomain {
            get {
                return ResourceManager.GetString("EHssDiscoveryOptionsMastersThisDomain", resourceCulture);
            }
        }
        
        public static string EHssDiscoveryTitle {
            get {
                return ResourceManager.GetString("EHssDiscoveryTitle", resourceCulture);
            }
        }
        
        public static string EhssNotWorkWithVlanProvider {
            get {
                return ResourceManager.GetString("EhssNotWorkWithVlanProvider", resourceCulture);
            }
        }
        
        public static string EHssProtocolConfigTitle {
            get {
                return ResourceManager.GetString("EHssProtocolConfigTitle", resourceCulture);
            }
        }
        
        public static string EhssVlanNotWorkWithVlan {
            get {
                return ResourceManager.GetString("EhssVlanNotWorkWithVlan", resourceCulture);
            }
        }
        
        public static string EightCharPasswordMinSize {
            get {
                return ResourceManager.GetString("EightCharPasswordMinSize", resourceCulture);
            }
        }
        
        public static string EirpFCCErrorMessage {
            get {
                return ResourceManager.GetString("EirpFCCErrorMessage", resourceCulture);
            }
        }
        
        public static string EnabledForInstallerOnly {
            get {
                return ResourceManager.GetString("EnabledForInstallerOnly", resourceCulture);
            }
        }
        
        public static string EnableRemoteTrapGeneration {
            get {
                return ResourceManager.GetString("EnableRemoteTrapGeneration", resourceCulture);
            }
        }
        
        public static string EncryptionDisabled {
            get {
                return ResourceManager.GetString("EncryptionDisabled", resourceCulture);
            }
        }
        
        public static string EncryptionDisabledTooltip {
            get {
                return ResourceManager.GetString("EncryptionDisabledTooltip", resourceCulture);
            }
        }
        
        public static string EnterSnmpUserNameAndPassword {
            get {
                return ResourceManager.GetString("EnterSnmpUserNameAndPassword", resourceCulture);
            }
        }
        
        public static string erCreateBlCtrlFailed {
            get {
                return ResourceManager.GetString("erCreateBlCtrlFailed", resourceCulture);
            }
        }
        
        public static string errMsg100 {
            get {
                return ResourceManager.GetString("errMsg100", resourceCulture);
            }
        }
        
        public static string errMsg101 {
            get {
                return ResourceManager.GetString("errMsg101", resourceCulture);
            }
        }
        
        public static string errMsg102 {
            get {
                return ResourceManager.GetString("errMsg102", resourceCulture);
            }
        }
        
        public static string errMsg103 {
            get {
                return ResourceManager.GetString("errMsg103", resourceCulture);
            }
        }
        
        public static string errMsg104 {
            get {
                return ResourceManager.GetString("errMsg104", resourceCulture);
            }
        }
        
        public static string errMsg105 {
            get {
                return ResourceManager.GetString("errMsg105", resourceCulture);
            }
        }
        
        public static string errMsg106 {
            get {
                return ResourceManager.GetString("errMsg106", resourceCulture);
            }
        }
        
        public static string errMsg107 {
            get {
                return ResourceManager.GetString("errMsg107", resourceCulture);
            }
        }
        
        public static string errMsg108 {
            get {
                return ResourceManager.GetString("errMsg108", resourceCulture);
            }
        }
        
        public static string errMsg109 {
            get {
                return ResourceManager.GetString("errMsg109", resourceCulture);
            }
        }
        
        public static string errMsg110 {
            get {
                return ResourceManager.GetString("errMsg110", resourceCulture);
            }
        }
        
        public static string errMsg111 {
            get {
                return ResourceManager.GetString("errMsg111", resourceCulture);
            }
        }
        
        public static string errMsg112 {
            get {
                return ResourceManager.GetString("errMsg112", resourceCulture);
            }
        }
        
        public static string errMsg113 {
            get {
                return ResourceManager.GetString("errMsg113", resourceCulture);
            }
        }
        
        public static string errMsg114 {
            get {
                return ResourceManager.GetString("errMsg114", resourceCulture);
            }
        }
        
        public static string errMsg115 {
            get {
                return ResourceManager.GetString("errMsg115", resourceCulture);
            }
        }
        
        public static string errMsg116 {
            get {
                return ResourceManager.GetString("errMsg116", resourceCulture);
            }
        }
        
        public static string errMsg117 {
            get {
                return ResourceManager.GetString("errMsg117", resourceCulture);
            }
        }
        
        public static string errMsg118 {
            get {
                return ResourceManager.GetString("errMsg118", resourceCulture);
            }
        }
        
        public static string errMsg119 {
            get {
                return ResourceManager.GetString("errMsg119", resourceCulture);
            }
        }
        
        public static string errMsg120 {
            get {
                return ResourceManager.GetString("errMsg120", resourceCulture);
            }
        }
        
        public static string errMsg121 {
            get {
                return ResourceManager.GetString("errMsg121", resourceCulture);
            }
        }
        
        public static string ERROR_3001_InvalidOEM {
            get {
                return ResourceManager.GetString("ERROR_3001_InvalidOEM", resourceCulture);
            }
        }
        
        public static string ERROR_3002_NoConnection {
            get {
                return ResourceManager.GetString("ERROR_3002_NoConnection", resourceCulture);
            }
        }
        
        public static string ERROR_3003_NoFTPConnection {
            get {
                return ResourceManager.GetString("ERROR_3003_NoFTPConnection", resourceCulture);
            }
        }
        
        public static string ERROR_3004_PackageSWUCorrupted {
            get {
                return ResourceManager.GetString("ERROR_3004_PackageSWUCorrupted", resourceCulture);
            }
        }
        
        public static string ERROR_3005_UploadSWUFailed {
            get {
                return ResourceManager.GetString("ERROR_3005_UploadSWUFailed", resourceCulture);
            }
        }
        
        public static string ERROR_3006_FailedResetCard {
            get {
                return ResourceManager.GetString("ERROR_3006_FailedResetCard", resourceCulture);
            }
        }
        
        public static string ERROR_3007_GenerationFilesFailed {
            get {
                return ResourceManager.GetString("ERROR_3007_GenerationFilesFailed", resourceCulture);
            }
        }
        
        public static string ERROR_3008_InvalidXMLSettingsFile {
            get {
                return ResourceManager.GetString("ERROR_3008_InvalidXMLSettingsFile", resourceCulture);
            }
        }
        
        public static string ERROR_3012_MaximumNumberAchieved {
            get {
                return ResourceManager.GetString("ERROR_3012_MaximumNumberAchieved", resourceCulture);
            }
        }
        
        public static string ERROR_3013_CannotCloseSWUForm {
            get {
                return ResourceManager.GetString("ERROR_3013_CannotCloseSWUForm", resourceCulture);
            }
        }
        
        public static string ERROR_3020_NoLinkName {
            get {
                return ResourceManager.GetString("ERROR_3020_NoLinkName", resourceCulture);
            }
        }
        
        public static string ERROR_3021_ErrorOccured {
            get {
                return ResourceManager.GetString("ERROR_3021_ErrorOccured", resourceCulture);
            }
        }
        
        public static string ERROR_3022_FinishedWithError {
            get {
                return ResourceManager.GetString("ERROR_3022_FinishedWithError", resourceCulture);
            }
        }
        
        public static string ERROR_3023_NoSWUPackageFound {
            get {
                return ResourceManager.GetString("ERROR_3023_NoSWUPackageFound", resourceCulture);
            }
        }
        
        public static string ERROR_3024_PackageSWUIncompatibleVersion {
            get {
                return ResourceManager.GetString("ERROR_3024_PackageSWUIncompatibleVersion", resourceCulture);
            }
        }
        
        public static string ERROR_3025_MissingODUFiles {
            get {
                return ResourceManager.GetString("ERROR_3025_MissingODUFiles", resourceCulture);
            }
        }
        
        public static string ERROR_3026_FailedDownloadConfigFiles {
            get {
                return ResourceManager.GetString("ERROR_3026_FailedDownloadConfigFiles", resourceCulture);
            }
        }
        
        public static string ERROR_3027_WarningOccured {
            get {
                return ResourceManager.GetString("ERROR_3027_WarningOccured", resourceCulture);
            }
        }
        
        public static string ERROR_3030_WriteCommunityIncorrect {
            get {
                return ResourceManager.GetString("ERROR_3030_WriteCommunityIncorrect", resourceCulture);
            }
        }
        
        public static string ERROR_3031_AuthorizationError {
            get {
                return ResourceManager.GetString("ERROR_3031_AuthorizationError", resourceCulture);
            }
        }
        
        public static string ERROR_3032_SnmpV3ReadOnly {
            get {
                return ResourceManager.GetString("ERROR_3032_SnmpV3ReadOnly", resourceCulture);
            }
        }
        
        public static string evalTxtFinishedEval {
            get {
                return ResourceManager.GetString("evalTxtFinishedEval", resourceCulture);
            }
        }
        
        public static string ExternalAntenna {
            get {
                return ResourceManager.GetString("ExternalAntenna", resourceCulture);
            }
        }
        
        public static string ExtraAllocationMessage {
            get {
                return ResourceManager.GetString("ExtraAllocationMessage", resourceCulture);
            }
        }
        
        public static string FalseRadarFixedTitle {
            get {
                return ResourceManager.GetString("FalseRadarFixedTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarFixedTitleAlone {
            get {
                return ResourceManager.GetString("FalseRadarFixedTitleAlone", resourceCulture);
            }
        }
        
        public static string FalseRadarLongTitleAlone {
            get {
                return ResourceManager.GetString("FalseRadarLongTitleAlone", resourceCulture);
            }
        }
        
        public static string FalseRadarStaggeredTitle {
            get {
                return ResourceManager.GetString("FalseRadarStaggeredTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarTitle {
            get {
                return ResourceManager.GetString("FalseRadarTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarTypeTitle {
            get {
                return ResourceManager.GetString("FalseRadarTypeTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarVariableTitle {
            get {
                return ResourceManager.GetString("FalseRadarVariableTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarVariableTitleAlone {
            get {
                return ResourceManager.GetString("FalseRadarVariableTitleAlone", resourceCulture);
            }
        }
        
        public static string FalseRadarZeroPulseWidthTitle {
            get {
                return ResourceManager.GetString("FalseRadarZeroPulseWidthTitle", resourceCulture);
            }
        }
        
        public static string FalseRadarZeroPulseWidthTitleAlone {
            get {
                return ResourceManager.GetString("FalseRadarZeroPulseWidthTitleAlone", resourceCulture);
            }
        }
        
        public static string FaultManagement {
            get {
                return ResourceManager.GetString("FaultManagement", resourceCulture);
            }
        }
        
        public static string featureNotSupported {
            get {
                return ResourceManager.GetString("featureNotSupported", resourceCulture);
            }
        }
        
        public static string FilteringAndDhcpRelayConfigurationConflict {
            get {
                return ResourceManager.GetString("FilteringAndDhcpRelayConfigurationConflict", resourceCulture);
            }
        }
        
        public static string FilteringConfigurationConflict {
            get {
                return ResourceManager.GetString("FilteringConfigurationConflict", resourceCulture);
            }
        }
        
        public static string FinishedSuccessfully {
            get {
                return ResourceManager.GetString("FinishedSuccessfully", resourceCulture);
            }
        }
        
        public static string FinishedWithErrors {
            get {
                return ResourceManager.GetString("FinishedWithErrors", resourceCulture);
            }
        }
        
        public static string FloodProtection {
            get {
                return ResourceManager.GetString("FloodProtection", resourceCulture);
            }
        }
        
        public static string ForgotCommunityAlternativeInstructionsNew {
            get {
                return ResourceManager.GetString("ForgotCommunityAlternativeInstructionsNew", resourceCulture);
            }
        }

        public static string ForgotCommunityAlternativeInstructionsOld {
            get {
                return ResourceManager.GetString("ForgotCommunityAlternativeInstructionsOld", resourceCulture);
            }
        }
        
        public static string ForgotPasswordAlternativeInstructions {
            get {
                return ResourceManager.GetString("ForgotPasswordAlternativeInstructions", resourceCulture);
            }
        }
        
        public static string ForgottenPasswordStringEmpty {
            get {
                return ResourceManager.GetString("ForgottenPasswordStringEmpty", resourceCulture);
            }
        }
        
        public static string FrequencyTitle {
            get {
                return ResourceManager.GetString("FrequencyTitle", resourceCulture);
            }
        }
        
        public static string frmAboutMsg_About {
            get {
                return ResourceManager.GetString("frmAboutMsg_About", resourceCulture);
            }
        }
        
        public static string frmAboutMsg_CannotOpenLink {
            get {
                return ResourceManager.GetString("frmAboutMsg_CannotOpenLink", resourceCulture);
            }
        }
        
        public static string frmAboutTitle {
            get {
                return ResourceManager.GetString("frmAboutTitle", resourceCulture);
            }
        }
        
        public static string frmAboutTxt_lblBuild {
            get {
                return ResourceManager.GetString("frmAboutTxt_lblBuild", resourceCulture);
            }
        }
        
        public static string frmAboutTxt_lblVersion {
            get {
                return ResourceManager.GetString("frmAboutTxt_lblVersion", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsMsg_SaveReport {
            get {
                return ResourceManager.GetString("frmActiveAlarmsMsg_SaveReport", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTitle {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTitle", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxt_clmAlarmDescription {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxt_clmAlarmDescription", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxt_clmDateTime {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxt_clmDateTime", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxt_clmInterface {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxt_clmInterface", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxt_lblNoItems {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxt_lblNoItems", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxt_tbtnLocations {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxt_tbtnLocations", resourceCulture);
            }
        }
        
        public static string frmActiveAlarmsTxtSelectTooltip {
            get {
                return ResourceManager.GetString("frmActiveAlarmsTxtSelectTooltip", resourceCulture);
            }
        }
        
        public static string frmAlternativeCommunityMsg_DataLabel {
            get {
                return ResourceManager.GetString("frmAlternativeCommunityMsg_DataLabel", resourceCulture);
            }
        }
        
        public static string frmAlternativeCommunityTitle {
            get {
                return ResourceManager.GetString("frmAlternativeCommunityTitle", resourceCulture);
            }
        }
        
        public static string frmAlternativeCommunityTxt_lblCurrentRW {
            get {
                return ResourceManager.GetString("frmAlternativeCommunityTxt_lblCurrentRW", resourceCulture);
            }
        }
        
        public static string frmAlternativeLinkPasswordMsg_PasswordLabel {
            get {
                return ResourceManager.GetString("frmAlternativeLinkPasswordMsg_PasswordLabel", resourceCulture);
            }
        }
        
        public static string frmAlternativeLinkPasswordTitle {
            get {
                return ResourceManager.GetString("frmAlternativeLinkPasswordTitle", resourceCulture);
            }
        }
        
        public static string frmAlternativeLinkPasswordTxt_lblCurrentRW {
            get {
                return ResourceManager.GetString("frmAlternativeLinkPasswordTxt_lblCurrentRW", resourceCulture);
            }
        }
        
        public static string frmAntenna2000Msg_ChangeParams {
            get {
                return ResourceManager.GetString("frmAntenna2000Msg_ChangeParams", resourceCulture);
            }
        }
        
        public static string frmAntenna2000Msg_SetFailed {
            get {
                return ResourceManager.GetString("frmAntenna2000Msg_SetFailed", resourceCulture);
            }
        }
        
        public static string frmAntenna2000Title {
            get {
                return ResourceManager.GetString("frmAntenna2000Title", resourceCulture);
            }
        }
        
        public static string frmAntennaGainMsg_SetFailed {
            get {
                return ResourceManager.GetString("frmAntennaGainMsg_SetFailed", resourceCulture);
            }
        }
        
        public static string frmAntennaGainTitle {
            get {
                return ResourceManager.GetString("frmAntennaGainTitle", resourceCulture);
            }
        }
        
        public static string frmAvailableChannelsTitle {
            get {
                return ResourceManager.GetString("frmAvailableChannelsTitle", resourceCulture);
            }
        }
        
        public static string frmCBWAlertTxt_lblMessage {
            get {
                return ResourceManager.GetString("frmCBWAlertTxt_lblMessage", resourceCulture);
            }
        }
        
        public static string frmCBWAlertTxt_lblNote {
            get {
                return ResourceManager.GetString("frmCBWAlertTxt_lblNote", resourceCulture);
            }
        }
        
        public static string frmCBWAlertTxt_lblQuestion {
            get {
                return ResourceManager.GetString("frmCBWAlertTxt_lblQuestion", resourceCulture);
            }
        }
        
        public static string frmClockTitle {
            get {
                return ResourceManager.GetString("frmClockTitle", resourceCulture);
            }
        }
        
        public static string frmClockTxt_chkUsePCTime {
            get {
                return ResourceManager.GetString("frmClockTxt_chkUsePCTime", resourceCulture);
            }
        }
        
        public static string frmClockTxt_lblDT {
            get {
                return ResourceManager.GetString("frmClockTxt_lblDT", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRT2000Msg_tpTxPower {
            get {
                return ResourceManager.GetString("frmCnfgMilRT2000Msg_tpTxPower", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ActivatingProduct {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ActivatingProduct", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_AdvanceTitle {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_AdvanceTitle", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BackupCompleted {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BackupCompleted", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BackupTimeout {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BackupTimeout", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BuzzerAuto {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BuzzerAuto", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BuzzerMuted {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BuzzerMuted", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BuzzerOff {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BuzzerOff", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_BuzzerOn {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_BuzzerOn", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ChangesNotApplied {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ChangesNotApplied", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ChangesTakeEffect {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ChangesTakeEffect", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ChangingConfiguration {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ChangingConfiguration", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ClearEntry {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ClearEntry", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ConfirmSetting {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ConfirmSetting", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_DTRange {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_DTRange", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_EnableConfiguration {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_EnableConfiguration", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_EnterInstall {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_EnterInstall", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_EnterInstallAt {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_EnterInstallAt", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FillTheField {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FillTheField", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FillValidRFP {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FillValidRFP", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FreqNotAvailable {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FreqNotAvailable", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FreqParams {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FreqParams", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FreqRange {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FreqRange", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_FrequencyChanged {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FrequencyChanged", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_GSSHeading {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_GSSHeading", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_HSSHeading {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_HSSHeading", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_IfRestore {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_IfRestore", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_IncompatibleExtImageMode {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_IncompatibleExtImageMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_InstallerRequired {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_InstallerRequired", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_INVALID_OP_MODE_FOR_HSS {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_INVALID_OP_MODE_FOR_HSS", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_InvalidCBW {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_InvalidCBW", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_InvalidOffset {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_InvalidOffset", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ItemNotSelected {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ItemNotSelected", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_LinkIdMinLength {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_LinkIdMinLength", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_LoadFailed {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_LoadFailed", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_MovingToInstall {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_MovingToInstall", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_OduModeRange {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_OduModeRange", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_PleaseNote {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_PleaseNote", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_ResetAuto {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_ResetAuto", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreCompleted {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreCompleted", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreFailed {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreFailed", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreFileCorrupted {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreFileCorrupted", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreFileNotBelong {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreFileNotBelong", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreFileNotMatchOduMode {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreFileNotMatchOduMode", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestoreTimeout {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestoreTimeout", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_Restoring {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_Restoring", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RestrictedOperation {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RestrictedOperation", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RetrievingData {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RetrievingData", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_RfpStatus {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_RfpStatus", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_SelectLinkId {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_SelectLinkId", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_SetBuzzerFailed {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_SetBuzzerFailed", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_SetLinkLockFailed {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_SetLinkLockFailed", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_SiteActivation {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_SiteActivation", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_TrapDestExists {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_TrapDestExists", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_TX_POWER_ERR_MESSAGE_PREFIX {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_TX_POWER_ERR_MESSAGE_PREFIX", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_UseWizard {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_UseWizard", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_VlanIdRange {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_VlanIdRange", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_VlanPriorityRange {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_VlanPriorityRange", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTMsg_WrongCharacter {
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_WrongCharacter", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTitle {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTitle", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_btnActivate {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_btnActivate", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_btnAntennaGain {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_btnAntennaGain", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_btnBackToFactory {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_btnBackToFactory", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_btnEdit {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_btnEdit", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_chkLinkLock {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_chkLinkLock", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_ColumnHeader1 {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_ColumnHeader1", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_ColumnHeader2 {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_ColumnHeader2", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_ColumnHeader3 {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_ColumnHeader3", resourceCulture);
            }
        }
        
        public static string frmCnfgMilRTTxt_ColumnHeader4 {
            get {
                return ResourceManager.GetString("frmCnfgMilRTTxt_ColumnHeader4", resourceCulture);
            }
        }
    }
}
