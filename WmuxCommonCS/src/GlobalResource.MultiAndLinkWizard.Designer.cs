namespace WmuxCommonCS {
    
    
    public partial class GlobalResource {
        
        public static string i3011ResetCompleted {
            get {
                return ResourceManager.GetString("i3011ResetCompleted", resourceCulture);
            }
        }
        
        public static string i3014StartSWU {
            get {
                return ResourceManager.GetString("i3014StartSWU", resourceCulture);
            }
        }
        
        public static string i3016GeneratingConfigFiles {
            get {
                return ResourceManager.GetString("i3016GeneratingConfigFiles", resourceCulture);
            }
        }
        
        public static string i3017CompletedSWU {
            get {
                return ResourceManager.GetString("i3017CompletedSWU", resourceCulture);
            }
        }
        
        public static string i3018UploadFilesToTarget {
            get {
                return ResourceManager.GetString("i3018UploadFilesToTarget", resourceCulture);
            }
        }
        
        public static string i3019CompletedUpload {
            get {
                return ResourceManager.GetString("i3019CompletedUpload", resourceCulture);
            }
        }
        
        public static string iduCrcErrorsOduPort {
            get {
                return ResourceManager.GetString("iduCrcErrorsOduPort", resourceCulture);
            }
        }
        
        public static string IduVlanMembershipModeName {
            get {
                return ResourceManager.GetString("IduVlanMembershipModeName", resourceCulture);
            }
        }
        
        public static string IduVlanNormalModeName {
            get {
                return ResourceManager.GetString("IduVlanNormalModeName", resourceCulture);
            }
        }
        
        public static string IGMPPageTitle {
            get {
                return ResourceManager.GetString("IGMPPageTitle", resourceCulture);
            }
        }
        
        public static string IGMPSnoopingIsEnabledError {
            get {
                return ResourceManager.GetString("IGMPSnoopingIsEnabledError", resourceCulture);
            }
        }
        
        public static string Incompatible {
            get {
                return ResourceManager.GetString("Incompatible", resourceCulture);
            }
        }
        
        public static string IndirectBaseIpV6NotSupported {
            get {
                return ResourceManager.GetString("IndirectBaseIpV6NotSupported", resourceCulture);
            }
        }
        
        public static string IndirectNotSupported {
            get {
                return ResourceManager.GetString("IndirectNotSupported", resourceCulture);
            }
        }
        
        public static string IndirectNotSupportedUnregisteredHSU {
            get {
                return ResourceManager.GetString("IndirectNotSupportedUnregisteredHSU", resourceCulture);
            }
        }
        
        public static string infoMsgWmuxInfoFileIsCorrupted {
            get {
                return ResourceManager.GetString("infoMsgWmuxInfoFileIsCorrupted", resourceCulture);
            }
        }
        
        public static string infoMsgWmuxInfoFileIsMissing {
            get {
                return ResourceManager.GetString("infoMsgWmuxInfoFileIsMissing", resourceCulture);
            }
        }
        
        public static string InitialConfigurationWarning {
            get {
                return ResourceManager.GetString("InitialConfigurationWarning", resourceCulture);
            }
        }
        
        public static string InProgressStr {
            get {
                return ResourceManager.GetString("InProgressStr", resourceCulture);
            }
        }
        
        public static string InstallAndCommission {
            get {
                return ResourceManager.GetString("InstallAndCommission", resourceCulture);
            }
        }
        
        public static string IntegartedAntenna {
            get {
                return ResourceManager.GetString("IntegartedAntenna", resourceCulture);
            }
        }
        
        public static string Invalid8021XAndFilteringConfiguration {
            get {
                return ResourceManager.GetString("Invalid8021XAndFilteringConfiguration", resourceCulture);
            }
        }
        
        public static string InvalidArgumentFromWeb {
            get {
                return ResourceManager.GetString("InvalidArgumentFromWeb", resourceCulture);
            }
        }
        
        public static string InvalidDevice {
            get {
                return ResourceManager.GetString("InvalidDevice", resourceCulture);
            }
        }
        
        public static string ipEnterGateway {
            get {
                return ResourceManager.GetString("ipEnterGateway", resourceCulture);
            }
        }
        
        public static string ipEnterIp {
            get {
                return ResourceManager.GetString("ipEnterIp", resourceCulture);
            }
        }
        
        public static string ipEnterSubnet {
            get {
                return ResourceManager.GetString("ipEnterSubnet", resourceCulture);
            }
        }
        
        public static string ipIdentical {
            get {
                return ResourceManager.GetString("ipIdentical", resourceCulture);
            }
        }
        
        public static string ipInvalidRnmsIp {
            get {
                return ResourceManager.GetString("ipInvalidRnmsIp", resourceCulture);
            }
        }
        
        public static string ipInvalidSubnetCont {
            get {
                return ResourceManager.GetString("ipInvalidSubnetCont", resourceCulture);
            }
        }
        
        public static string ipInvalidSubnetOnes {
            get {
                return ResourceManager.GetString("ipInvalidSubnetOnes", resourceCulture);
            }
        }
        
        public static string ipInvalidSubnetZero {
            get {
                return ResourceManager.GetString("ipInvalidSubnetZero", resourceCulture);
            }
        }
        
        public static string IpManagementTitle {
            get {
                return ResourceManager.GetString("IpManagementTitle", resourceCulture);
            }
        }
        
        public static string IPv4Caption {
            get {
                return ResourceManager.GetString("IPv4Caption", resourceCulture);
            }
        }
        
        public static string IPv4IPv6Caption {
            get {
                return ResourceManager.GetString("IPv4IPv6Caption", resourceCulture);
            }
        }
        
        public static string IPv6Caption {
            get {
                return ResourceManager.GetString("IPv6Caption", resourceCulture);
            }
        }
        
        public static string IPv6FormatsToolTipInfo {
            get {
                return ResourceManager.GetString("IPv6FormatsToolTipInfo", resourceCulture);
            }
        }
        
        public static string IsBusyTextInProccess {
            get {
                return ResourceManager.GetString("IsBusyTextInProccess", resourceCulture);
            }
        }
        
        public static string LabelUntaggedFrameText {
            get {
                return ResourceManager.GetString("LabelUntaggedFrameText", resourceCulture);
            }
        }
        
        public static string LicenseActivation {
            get {
                return ResourceManager.GetString("LicenseActivation", resourceCulture);
            }
        }
        
        public static string LicenseKeyAdditionalBandsExplanation {
            get {
                return ResourceManager.GetString("LicenseKeyAdditionalBandsExplanation", resourceCulture);
            }
        }
        
        public static string LicenseKeyFileNotFoundErrorMsg {
            get {
                return ResourceManager.GetString("LicenseKeyFileNotFoundErrorMsg", resourceCulture);
            }
        }
        
        public static string LicenseKeyFileTooLongErrorMsg {
            get {
                return ResourceManager.GetString("LicenseKeyFileTooLongErrorMsg", resourceCulture);
            }
        }
        
        public static string LicenseKeySerialListIsEmptyErrorMsg {
            get {
                return ResourceManager.GetString("LicenseKeySerialListIsEmptyErrorMsg", resourceCulture);
            }
        }
        
        public static string linkIdMsgShouldUnique {
            get {
                return ResourceManager.GetString("linkIdMsgShouldUnique", resourceCulture);
            }
        }
        
        public static string linkIdTxtSetUnique {
            get {
                return ResourceManager.GetString("linkIdTxtSetUnique", resourceCulture);
            }
        }
        
        public static string LinkPasswordWhenModeSecured {
            get {
                return ResourceManager.GetString("LinkPasswordWhenModeSecured", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxAskBeforeLinkPasswordChange {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxAskBeforeLinkPasswordChange", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxAskBeforeLinkPasswordModification {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxAskBeforeLinkPasswordModification", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxAskBeforeReSynch {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxAskBeforeReSynch", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxCurrentLinkPasswordEmpty {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxCurrentLinkPasswordEmpty", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordHasInvalidChars {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordHasInvalidChars", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordModificationFailed {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordModificationFailed", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordModificationSucceed {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordModificationSucceed", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordsMismatch {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordsMismatch", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordTooLong {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordTooLong", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkPasswordTooShort {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkPasswordTooShort", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxLinkReconnection {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxLinkReconnection", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxNewLinkPasswordEmpty {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxNewLinkPasswordEmpty", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxSetToDefaultLinkPasswordError {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxSetToDefaultLinkPasswordError", resourceCulture);
            }
        }
        
        public static string linkpswMsgWmuxWrongLinkPassword {
            get {
                return ResourceManager.GetString("linkpswMsgWmuxWrongLinkPassword", resourceCulture);
            }
        }
        
        public static string LinkQualityCtrlMsg_Evaluating {
            get {
                return ResourceManager.GetString("LinkQualityCtrlMsg_Evaluating", resourceCulture);
            }
        }
        
        public static string LinkSuspendTimeText {
            get {
                return ResourceManager.GetString("LinkSuspendTimeText", resourceCulture);
            }
        }
        
        public static string LinkSuspendTitle {
            get {
                return ResourceManager.GetString("LinkSuspendTitle", resourceCulture);
            }
        }
        
        public static string LinkSuspendWarningMsg {
            get {
                return ResourceManager.GetString("LinkSuspendWarningMsg", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_btnChangeLinkPassword {
            get {
                return ResourceManager.GetString("LinkWizTxt_btnChangeLinkPassword", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_btnReselectChannel {
            get {
                return ResourceManager.GetString("LinkWizTxt_btnReselectChannel", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_chkAutoChannelSelection {
            get {
                return ResourceManager.GetString("LinkWizTxt_chkAutoChannelSelection", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_grpAutoMode {
            get {
                return ResourceManager.GetString("LinkWizTxt_grpAutoMode", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblChannel {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblChannel", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblInstallationChannel {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblInstallationChannel", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblLinkName {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblLinkName", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblLinkPassword {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblLinkPassword", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblOperatingChannel {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblOperatingChannel", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblTMCCActualTitle {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblTMCCActualTitle", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_lblTMCCDesiredTitle {
            get {
                return ResourceManager.GetString("LinkWizTxt_lblTMCCDesiredTitle", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_TdmViewAraTitle {
            get {
                return ResourceManager.GetString("LinkWizTxt_TdmViewAraTitle", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpAntennaGainDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpAntennaGainDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpAntennaGainHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpAntennaGainHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpARAServicesDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpARAServicesDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpBRSDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpBRSDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpBRSHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpBRSHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpDFSChannelsHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpDFSChannelsHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpHSSDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpHSSDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpHSSHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpHSSHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpMCServicesDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpMCServicesDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpMCTdmParametersDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpMCTdmParametersDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpMCTdmParametersHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpMCTdmParametersHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpSystemDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpSystemDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpSystemHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpSystemHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpTDMBackupDescription {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpTDMBackupDescription", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_wpTDMBackupHeading {
            get {
                return ResourceManager.GetString("LinkWizTxt_wpTDMBackupHeading", resourceCulture);
            }
        }
        
        public static string LinkWizTxt_Xpander1 {
            get {
                return ResourceManager.GetString("LinkWizTxt_Xpander1", resourceCulture);
            }
        }
        
        public static string LinkWzd2000Txt_TdmViewAmaTitle {
            get {
                return ResourceManager.GetString("LinkWzd2000Txt_TdmViewAmaTitle", resourceCulture);
            }
        }
        
        public static string LinkWzd2000Txt_wpAntennaGainDescription {
            get {
                return ResourceManager.GetString("LinkWzd2000Txt_wpAntennaGainDescription", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_ActivatingService {
            get {
                return ResourceManager.GetString("LinkWzdMsg_ActivatingService", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Automatic {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Automatic", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_BadValue {
            get {
                return ResourceManager.GetString("LinkWzdMsg_BadValue", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_EvaluatingRate {
            get {
                return ResourceManager.GetString("LinkWzdMsg_EvaluatingRate", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Evaluation {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Evaluation", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedChangeParameters {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedChangeParameters", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedEvaluate {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedEvaluate", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedLoadTxClock {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedLoadTxClock", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedToRetrieve {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedToRetrieve", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedUpdateServices {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedUpdateServices", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_FailedUpdateTdmParams {
            get {
                return ResourceManager.GetString("LinkWzdMsg_FailedUpdateTdmParams", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_IndependentClocksSupported {
            get {
                return ResourceManager.GetString("LinkWzdMsg_IndependentClocksSupported", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_InstallationNotFinished {
            get {
                return ResourceManager.GetString("LinkWzdMsg_InstallationNotFinished", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_InstallFreqNotAvailable {
            get {
                return ResourceManager.GetString("LinkWzdMsg_InstallFreqNotAvailable", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_LinkActive {
            get {
                return ResourceManager.GetString("LinkWzdMsg_LinkActive", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_LinkDisconnection {
            get {
                return ResourceManager.GetString("LinkWzdMsg_LinkDisconnection", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_LinkDown {
            get {
                return ResourceManager.GetString("LinkWzdMsg_LinkDown", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_LinkNameMinLength {
            get {
                return ResourceManager.GetString("LinkWzdMsg_LinkNameMinLength", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_LoopTimed {
            get {
                return ResourceManager.GetString("LinkWzdMsg_LoopTimed", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_NotAvailable {
            get {
                return ResourceManager.GetString("LinkWzdMsg_NotAvailable", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Probing {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Probing", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Recovered {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Recovered", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_ReinstallRequired {
            get {
                return ResourceManager.GetString("LinkWzdMsg_ReinstallRequired", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Resynchronizing {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Resynchronizing", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Scanning {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Scanning", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Transmitting {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Transmitting", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Transparent {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Transparent", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_TTC_HELP_INTERNAL {
            get {
                return ResourceManager.GetString("LinkWzdMsg_TTC_HELP_INTERNAL", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_TTC_HELP_LOOP_TIMED {
            get {
                return ResourceManager.GetString("LinkWzdMsg_TTC_HELP_LOOP_TIMED", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_TTC_HELP_TRANSPARENT {
            get {
                return ResourceManager.GetString("LinkWzdMsg_TTC_HELP_TRANSPARENT", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Welcome {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Welcome", resourceCulture);
            }
        }
        
        public static string LinkWzdMsg_Wizard {
            get {
                return ResourceManager.GetString("LinkWzdMsg_Wizard", resourceCulture);
            }
        }
        
        public static string LocalConnectionReadWritePermission {
            get {
                return ResourceManager.GetString("LocalConnectionReadWritePermission", resourceCulture);
            }
        }
        
        public static string LowPower {
            get {
                return ResourceManager.GetString("LowPower", resourceCulture);
            }
        }
        
        public static string MainScreenViewModel_ShowOutputFolderDialog_MBS_CM_output_folder {
            get {
                return ResourceManager.GetString("MainScreenViewModel_ShowOutputFolderDialog_MBS_CM_output_folder", resourceCulture);
            }
        }
        
        public static string MaxDistanceRange {
            get {
                return ResourceManager.GetString("MaxDistanceRange", resourceCulture);
            }
        }
        
        public static string MediumPower {
            get {
                return ResourceManager.GetString("MediumPower", resourceCulture);
            }
        }
        
        public static string MimoModeLimitationText {
            get {
                return ResourceManager.GetString("MimoModeLimitationText", resourceCulture);
            }
        }
        
        public static string MinOneChannelNumberSelectionMsg {
            get {
                return ResourceManager.GetString("MinOneChannelNumberSelectionMsg", resourceCulture);
            }
        }
        
        public static string MinTwoChannelNumberSelectionMsg {
            get {
                return ResourceManager.GetString("MinTwoChannelNumberSelectionMsg", resourceCulture);
            }
        }
        
        public static string mirMsgBounds {
            get {
                return ResourceManager.GetString("mirMsgBounds", resourceCulture);
            }
        }
        
        public static string mirMsgGeneralError {
            get {
                return ResourceManager.GetString("mirMsgGeneralError", resourceCulture);
            }
        }
        
        public static string MirTitle {
            get {
                return ResourceManager.GetString("MirTitle", resourceCulture);
            }
        }
        
        public static string MirTitle5K {
            get {
                return ResourceManager.GetString("MirTitle5K", resourceCulture);
            }
        }
        
        public static string mirTxtNotLimitedValue {
            get {
                return ResourceManager.GetString("mirTxtNotLimitedValue", resourceCulture);
            }
        }
        
        public static string MobilityAndNomadicNotSupported {
            get {
                return ResourceManager.GetString("MobilityAndNomadicNotSupported", resourceCulture);
            }
        }
        
        public static string MobilityPageName {
            get {
                return ResourceManager.GetString("MobilityPageName", resourceCulture);
            }
        }
        
        public static string MobilitySettingFileNotCompatiable {
            get {
                return ResourceManager.GetString("MobilitySettingFileNotCompatiable", resourceCulture);
            }
        }
        
        public static string MobilitySettingNotCompatiable {
            get {
                return ResourceManager.GetString("MobilitySettingNotCompatiable", resourceCulture);
            }
        }
        
        public static string MobilitySettings {
            get {
                return ResourceManager.GetString("MobilitySettings", resourceCulture);
            }
        }
        
        public static string modApplicationMsg_CmdLineOptions {
            get {
                return ResourceManager.GetString("modApplicationMsg_CmdLineOptions", resourceCulture);
            }
        }
        
        public static string modApplicationMsg_StandAloneApp {
            get {
                return ResourceManager.GetString("modApplicationMsg_StandAloneApp", resourceCulture);
            }
        }
        
        public static string MonthlyTimeType {
            get {
                return ResourceManager.GetString("MonthlyTimeType", resourceCulture);
            }
        }
        
        public static string multiGeneralMsg {
            get {
                return ResourceManager.GetString("multiGeneralMsg", resourceCulture);
            }
        }
        
        public static string multiMsg100 {
            get {
                return ResourceManager.GetString("multiMsg100", resourceCulture);
            }
        }
        
        public static string multiMsg101 {
            get {
                return ResourceManager.GetString("multiMsg101", resourceCulture);
            }
        }
        
        public static string multiMsg102 {
            get {
                return ResourceManager.GetString("multiMsg102", resourceCulture);
            }
        }
        
        public static string multiMsg103 {
            get {
                return ResourceManager.GetString("multiMsg103", resourceCulture);
            }
        }
        
        public static string multiMsg104 {
            get {
                return ResourceManager.GetString("multiMsg104", resourceCulture);
            }
        }
        
        public static string multiMsg105 {
            get {
                return ResourceManager.GetString("multiMsg105", resourceCulture);
            }
        }
        
        public static string multiMsg106 {
            get {
                return ResourceManager.GetString("multiMsg106", resourceCulture);
            }
        }
        
        public static string multiMsg107 {
            get {
                return ResourceManager.GetString("multiMsg107", resourceCulture);
            }
        }
        
        public static string multiMsg108 {
            get {
                return ResourceManager.GetString("multiMsg108", resourceCulture);
            }
        }
        
        public static string multiMsg109 {
            get {
                return ResourceManager.GetString("multiMsg109", resourceCulture);
            }
        }
        
        public static string multiMsg150 {
            get {
                return ResourceManager.GetString("multiMsg150", resourceCulture);
            }
        }
        
        public static string multiMsg151 {
            get {
                return ResourceManager.GetString("multiMsg151", resourceCulture);
            }
        }
        
        public static string multiMsg152 {
            get {
                return ResourceManager.GetString("multiMsg152", resourceCulture);
            }
        }
        
        public static string multiMsg153 {
            get {
                return ResourceManager.GetString("multiMsg153", resourceCulture);
            }
        }
        
        public static string multiMsg154 {
            get {
                return ResourceManager.GetString("multiMsg154", resourceCulture);
            }
        }
        
        public static string multiMsg155 {
            get {
                return ResourceManager.GetString("multiMsg155", resourceCulture);
            }
        }
        
        public static string multiMsg156 {
            get {
                return ResourceManager.GetString("multiMsg156", resourceCulture);
            }
        }
        
        public static string multiMsg157 {
            get {
                return ResourceManager.GetString("multiMsg157", resourceCulture);
            }
        }
        
        public static string multiMsg158 {
            get {
                return ResourceManager.GetString("multiMsg158", resourceCulture);
            }
        }
        
        public static string multiMsg159 {
            get {
                return ResourceManager.GetString("multiMsg159", resourceCulture);
            }
        }
        
        public static string multiMsg160 {
            get {
                return ResourceManager.GetString("multiMsg160", resourceCulture);
            }
        }
        
        public static string multiMsg161 {
            get {
                return ResourceManager.GetString("multiMsg161", resourceCulture);
            }
        }
        
        public static string multiMsg162 {
            get {
                return ResourceManager.GetString("multiMsg162", resourceCulture);
            }
        }
        
        public static string multiMsg163 {
            get {
                return ResourceManager.GetString("multiMsg163", resourceCulture);
            }
        }
        
        public static string multiMsg164 {
            get {
                return ResourceManager.GetString("multiMsg164", resourceCulture);
            }
        }
        
        public static string multiMsg165 {
            get {
                return ResourceManager.GetString("multiMsg165", resourceCulture);
            }
        }
        
        public static string multiMsg166 {
            get {
                return ResourceManager.GetString("multiMsg166", resourceCulture);
            }
        }
        
        public static string multiMsg167 {
            get {
                return ResourceManager.GetString("multiMsg167", resourceCulture);
            }
        }
        
        public static string multiMsg168 {
            get {
                return ResourceManager.GetString("multiMsg168", resourceCulture);
            }
        }
        
        public static string multiMsg169 {
            get {
                return ResourceManager.GetString("multiMsg169", resourceCulture);
            }
        }
        
        public static string multiMsg170 {
            get {
                return ResourceManager.GetString("multiMsg170", resourceCulture);
            }
        }
        
        public static string multiMsg171 {
            get {
                return ResourceManager.GetString("multiMsg171", resourceCulture);
            }
        }
        
        public static string multiMsg172 {
            get {
                return ResourceManager.GetString("multiMsg172", resourceCulture);
            }
        }
        
        public static string multiMsg173 {
            get {
                return ResourceManager.GetString("multiMsg173", resourceCulture);
            }
        }
        
        public static string multiMsg174 {
            get {
                return ResourceManager.GetString("multiMsg174", resourceCulture);
            }
        }
        
        public static string multiMsg175 {
            get {
                return ResourceManager.GetString("multiMsg175", resourceCulture);
            }
        }
        
        public static string multiMsg176 {
            get {
                return ResourceManager.GetString("multiMsg176", resourceCulture);
            }
        }
        
        public static string multiMsg177 {
            get {
                return ResourceManager.GetString("multiMsg177", resourceCulture);
            }
        }
        
        public static string multiMsg178 {
            get {
                return ResourceManager.GetString("multiMsg178", resourceCulture);
            }
        }
        
        public static string multiMsg179 {
            get {
                return ResourceManager.GetString("multiMsg179", resourceCulture);
            }
        }
        
        public static string multiMsg180 {
            get {
                return ResourceManager.GetString("multiMsg180", resourceCulture);
            }
        }
        
        public static string multiMsg181 {
            get {
                return ResourceManager.GetString("multiMsg181", resourceCulture);
            }
        }
        
        public static string multiMsg184 {
            get {
                return ResourceManager.GetString("multiMsg184", resourceCulture);
            }
        }
        
        public static string multiMsg185 {
            get {
                return ResourceManager.GetString("multiMsg185", resourceCulture);
            }
        }
        
        public static string multiMsg186 {
            get {
                return ResourceManager.GetString("multiMsg186", resourceCulture);
            }
        }
        
        public static string multiMsg187 {
            get {
                return ResourceManager.GetString("multiMsg187", resourceCulture);
            }
        }
        
        public static string multiMsg188 {
            get {
                return ResourceManager.GetString("multiMsg188", resourceCulture);
            }
        }
        
        public static string multiMsg189 {
            get {
                return ResourceManager.GetString("multiMsg189", resourceCulture);
            }
        }
        
        public static string multiMsg190 {
            get {
                return ResourceManager.GetString("multiMsg190", resourceCulture);
            }
        }
        
        public static string multiMsg191 {
            get {
                return ResourceManager.GetString("multiMsg191", resourceCulture);
            }
        }
        
        public static string multiMsg192 {
            get {
                return ResourceManager.GetString("multiMsg192", resourceCulture);
            }
        }
        
        public static string multiMsg193 {
            get {
                return ResourceManager.GetString("multiMsg193", resourceCulture);
            }
        }
        
        public static string multiMsg194 {
            get {
                return ResourceManager.GetString("multiMsg194", resourceCulture);
            }
        }
        
        public static string multiMsg195 {
            get {
                return ResourceManager.GetString("multiMsg195", resourceCulture);
            }
        }
        
        public static string multiMsg196 {
            get {
                return ResourceManager.GetString("multiMsg196", resourceCulture);
            }
        }
    }
}
