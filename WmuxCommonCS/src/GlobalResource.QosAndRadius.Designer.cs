namespace WmuxCommonCS {
    public partial class GlobalResource {
        
        public static string multiMsg198 {
            get {
                return ResourceManager.GetString("multiMsg198", resourceCulture);
            }
        }

        public static string multiMsg199 {
            get {
                return ResourceManager.GetString("multiMsg199", resourceCulture);
            }
        }

        public static string multiMsg200 {
            get {
                return ResourceManager.GetString("multiMsg200", resourceCulture);
            }
        }

        public static string MultipleRadiusServersQuestion {
            get {
                return ResourceManager.GetString("MultipleRadiusServersQuestion", resourceCulture);
            }
        }

        public static string NasIdentifierDeviceLocation {
            get {
                return ResourceManager.GetString("NasIdentifierDeviceLocation", resourceCulture);
            }
        }

        public static string NasIdentifierDeviceName {
            get {
                return ResourceManager.GetString("NasIdentifierDeviceName", resourceCulture);
            }
        }

        public static string NewConfiguratiobRestore {
            get {
                return ResourceManager.GetString("NewConfiguratiobRestore", resourceCulture);
            }
        }

        public static string NewInvalidBackupVersion {
            get {
                return ResourceManager.GetString("NewInvalidBackupVersion", resourceCulture);
            }
        }

        public static string NMSToolsDlgTitle {
            get {
                return ResourceManager.GetString("NMSToolsDlgTitle", resourceCulture);
            }
        }

        public static string NoAANotification {
            get {
                return ResourceManager.GetString("NoAANotification", resourceCulture);
            }
        }

        public static string NoBeResourcesAvailable {
            get {
                return ResourceManager.GetString("NoBeResourcesAvailable", resourceCulture);
            }
        }

        public static string NoBeWarning {
            get {
                return ResourceManager.GetString("NoBeWarning", resourceCulture);
            }
        }

        public static string NoCommunicationToHbsError {
            get {
                return ResourceManager.GetString("NoCommunicationToHbsError", resourceCulture);
            }
        }

        public static string NoFiltering {
            get {
                return ResourceManager.GetString("NoFiltering", resourceCulture);
            }
        }

        public static string NomadicPageName {
            get {
                return ResourceManager.GetString("NomadicPageName", resourceCulture);
            }
        }

        public static string NonStandartTpIdWarning {
            get {
                return ResourceManager.GetString("NonStandartTpIdWarning", resourceCulture);
            }
        }

        public static string NoRadiusMultipleUsage {
            get {
                return ResourceManager.GetString("NoRadiusMultipleUsage", resourceCulture);
            }
        }

        public static string NoRestoreData {
            get {
                return ResourceManager.GetString("NoRestoreData", resourceCulture);
            }
        }

        public static string NoRestoreDataToClear {
            get {
                return ResourceManager.GetString("NoRestoreDataToClear", resourceCulture);
            }
        }

        public static string NotReadyForUploadTxt {
            get {
                return ResourceManager.GetString("NotReadyForUploadTxt", resourceCulture);
            }
        }

        public static string NotSupportedPackageText {
            get {
                return ResourceManager.GetString("NotSupportedPackageText", resourceCulture);
            }
        }

        public static string oduCrcErrorsOduPort {
            get {
                return ResourceManager.GetString("oduCrcErrorsOduPort", resourceCulture);
            }
        }

        public static string OduVlanApplyNotificationLable {
            get {
                return ResourceManager.GetString("OduVlanApplyNotificationLable", resourceCulture);
            }
        }

        public static string OduVlanApplyWarning {
            get {
                return ResourceManager.GetString("OduVlanApplyWarning", resourceCulture);
            }
        }

        public static string OduVlanIncompatibleModes {
            get {
                return ResourceManager.GetString("OduVlanIncompatibleModes", resourceCulture);
            }
        }

        public static string OpenChangeSnmpSettings {
            get {
                return ResourceManager.GetString("OpenChangeSnmpSettings", resourceCulture);
            }
        }

        public static string OperationCanceled {
            get {
                return ResourceManager.GetString("OperationCanceled", resourceCulture);
            }
        }

        public static string OperationFailed {
            get {
                return ResourceManager.GetString("OperationFailed", resourceCulture);
            }
        }

        public static string OperationsViewModel_BrowseInputFolderDialog_Spectrum_Scan_Input_File_Folder {
            get {
                return ResourceManager.GetString("OperationsViewModel_BrowseInputFolderDialog_Spectrum_Scan_Input_File_Folder", resourceCulture);
            }
        }

        public static string opoPrimaryActive {
            get {
                return ResourceManager.GetString("opoPrimaryActive", resourceCulture);
            }
        }

        public static string opoPrimaryNotActive {
            get {
                return ResourceManager.GetString("opoPrimaryNotActive", resourceCulture);
            }
        }

        public static string opoSecondaryActive {
            get {
                return ResourceManager.GetString("opoSecondaryActive", resourceCulture);
            }
        }

        public static string opoSecondaryNotActive {
            get {
                return ResourceManager.GetString("opoSecondaryNotActive", resourceCulture);
            }
        }

        public static string Output_bulk_configuration_files_folder {
            get {
                return ResourceManager.GetString("Output_bulk_configuration_files_folder", resourceCulture);
            }
        }

        public static string Output_folder {
            get {
                return ResourceManager.GetString("Output_folder", resourceCulture);
            }
        }

        public static string pathMsgWmuxCommunityStringEmpty {
            get {
                return ResourceManager.GetString("pathMsgWmuxCommunityStringEmpty", resourceCulture);
            }
        }

        public static string PeakTputHeader {
            get {
                return ResourceManager.GetString("PeakTputHeader", resourceCulture);
            }
        }

        public static string PerformanceCounters {
            get {
                return ResourceManager.GetString("PerformanceCounters", resourceCulture);
            }
        }

        public static string PerformReset {
            get {
                return ResourceManager.GetString("PerformReset", resourceCulture);
            }
        }

        public static string pmTxtEditSelectionPaneTooltip {
            get {
                return ResourceManager.GetString("pmTxtEditSelectionPaneTooltip", resourceCulture);
            }
        }

        public static string pmTxtEditThresholdsTooltip {
            get {
                return ResourceManager.GetString("pmTxtEditThresholdsTooltip", resourceCulture);
            }
        }

        public static string pmTxtgetDataTooltip {
            get {
                return ResourceManager.GetString("pmTxtgetDataTooltip", resourceCulture);
            }
        }

        public static string PPPoE {
            get {
                return ResourceManager.GetString("PPPoE", resourceCulture);
            }
        }

        public static string prefTxtWmuxPrefernecesIndirectInfoMsg {
            get {
                return ResourceManager.GetString("prefTxtWmuxPrefernecesIndirectInfoMsg", resourceCulture);
            }
        }

        public static string PreserveIPQuestion {
            get {
                return ResourceManager.GetString("PreserveIPQuestion", resourceCulture);
            }
        }

        public static string PrivacyModeAES128 {
            get {
                return ResourceManager.GetString("PrivacyModeAES128", resourceCulture);
            }
        }

        public static string PrivacyModeDES {
            get {
                return ResourceManager.GetString("PrivacyModeDES", resourceCulture);
            }
        }

        public static string ProcessWillBeAborted {
            get {
                return ResourceManager.GetString("ProcessWillBeAborted", resourceCulture);
            }
        }

        public static string ProgressFrmTitle {
            get {
                return ResourceManager.GetString("ProgressFrmTitle", resourceCulture);
            }
        }

        public static string ProtocolTitle {
            get {
                return ResourceManager.GetString("ProtocolTitle", resourceCulture);
            }
        }

        public static string PtMp_RestoreToOlderRelease_Warning {
            get {
                return ResourceManager.GetString("PtMp_RestoreToOlderRelease_Warning", resourceCulture);
            }
        }

        public static string PtMp_RestoreToSameRelease_Warning {
            get {
                return ResourceManager.GetString("PtMp_RestoreToSameRelease_Warning", resourceCulture);
            }
        }

        public static string PtPHbsName {
            get {
                return ResourceManager.GetString("PtPHbsName", resourceCulture);
            }
        }

        public static string PtPHsuName {
            get {
                return ResourceManager.GetString("PtPHsuName", resourceCulture);
            }
        }

        public static string qosApplyBoth {
            get {
                return ResourceManager.GetString("qosApplyBoth", resourceCulture);
            }
        }

        public static string qosAtLeastOneQueueSelectedError {
            get {
                return ResourceManager.GetString("qosAtLeastOneQueueSelectedError", resourceCulture);
            }
        }

        public static string qosBestEffort {
            get {
                return ResourceManager.GetString("qosBestEffort", resourceCulture);
            }
        }

        public static string qosControlled {
            get {
                return ResourceManager.GetString("qosControlled", resourceCulture);
            }
        }

        public static string QosCpeActiveTooltip {
            get {
                return ResourceManager.GetString("QosCpeActiveTooltip", resourceCulture);
            }
        }

        public static string QosCpeInactiveTooltip {
            get {
                return ResourceManager.GetString("QosCpeInactiveTooltip", resourceCulture);
            }
        }

        public static string QosCpeMirWarning {
            get {
                return ResourceManager.GetString("QosCpeMirWarning", resourceCulture);
            }
        }

        public static string qosDescriptionMsg {
            get {
                return ResourceManager.GetString("qosDescriptionMsg", resourceCulture);
            }
        }

        public static string qosDiffServMode {
            get {
                return ResourceManager.GetString("qosDiffServMode", resourceCulture);
            }
        }

        public static string qosFrmTitle {
            get {
                return ResourceManager.GetString("qosFrmTitle", resourceCulture);
            }
        }

        public static string qosHeaderPriority {
            get {
                return ResourceManager.GetString("qosHeaderPriority", resourceCulture);
            }
        }

        public static string qosImproperTtlwarning {
            get {
                return ResourceManager.GetString("qosImproperTtlwarning", resourceCulture);
            }
        }

        public static string qosImproperTtlwarningForBadTs {
            get {
                return ResourceManager.GetString("qosImproperTtlwarningForBadTs", resourceCulture);
            }
        }

        public static string qosLanAffect {
            get {
                return ResourceManager.GetString("qosLanAffect", resourceCulture);
            }
        }

        public static string QosMirTitle5K {
            get {
                return ResourceManager.GetString("QosMirTitle5K", resourceCulture);
            }
        }

        public static string qosNotAllocatedWeight {
            get {
                return ResourceManager.GetString("qosNotAllocatedWeight", resourceCulture);
            }
        }

        public static string qosNRT {
            get {
                return ResourceManager.GetString("qosNRT", resourceCulture);
            }
        }

        public static string QosOnlyDigitsErrorTooltip {
            get {
                return ResourceManager.GetString("QosOnlyDigitsErrorTooltip", resourceCulture);
            }
        }

        public static string qosPortAffect {
            get {
                return ResourceManager.GetString("qosPortAffect", resourceCulture);
            }
        }

        public static string qosPriorityError {
            get {
                return ResourceManager.GetString("qosPriorityError", resourceCulture);
            }
        }

        public static string QosPriorityErrorTooltip {
            get {
                return ResourceManager.GetString("QosPriorityErrorTooltip", resourceCulture);
            }
        }

        public static string qosPriorityRangeError {
            get {
                return ResourceManager.GetString("qosPriorityRangeError", resourceCulture);
            }
        }

        public static string qosRealTimeQueuesWeightsMsg {
            get {
                return ResourceManager.GetString("qosRealTimeQueuesWeightsMsg", resourceCulture);
            }
        }

        public static string qosRT {
            get {
                return ResourceManager.GetString("qosRT", resourceCulture);
            }
        }

        public static string qosRtWeightError {
            get {
                return ResourceManager.GetString("qosRtWeightError", resourceCulture);
            }
        }

        public static string qosTableHeaderMir {
            get {
                return ResourceManager.GetString("qosTableHeaderMir", resourceCulture);
            }
        }

        public static string qosTableHeaderPriority {
            get {
                return ResourceManager.GetString("qosTableHeaderPriority", resourceCulture);
            }
        }

        public static string qosTableHeaderQueue {
            get {
                return ResourceManager.GetString("qosTableHeaderQueue", resourceCulture);
            }
        }

        public static string qosTableHeaderWeight {
            get {
                return ResourceManager.GetString("qosTableHeaderWeight", resourceCulture);
            }
        }

        public static string qosTabTitle {
            get {
                return ResourceManager.GetString("qosTabTitle", resourceCulture);
            }
        }

        public static string qosTotalQWeightError {
            get {
                return ResourceManager.GetString("qosTotalQWeightError", resourceCulture);
            }
        }

        public static string qosVlanMode {
            get {
                return ResourceManager.GetString("qosVlanMode", resourceCulture);
            }
        }

        public static string qosZeroWeightError {
            get {
                return ResourceManager.GetString("qosZeroWeightError", resourceCulture);
            }
        }

        public static string RadioViewCtrlMsg_Quality {
            get {
                return ResourceManager.GetString("RadioViewCtrlMsg_Quality", resourceCulture);
            }
        }

        public static string RadioViewCtrlMsg_WaitingForData {
            get {
                return ResourceManager.GetString("RadioViewCtrlMsg_WaitingForData", resourceCulture);
            }
        }

        public static string RadioViewCtrlTxt_clhRadioInterface {
            get {
                return ResourceManager.GetString("RadioViewCtrlTxt_clhRadioInterface", resourceCulture);
            }
        }

        public static string Radius8021x {
            get {
                return ResourceManager.GetString("Radius8021x", resourceCulture);
            }
        }

        public static string Radius8021xAccounting {
            get {
                return ResourceManager.GetString("Radius8021xAccounting", resourceCulture);
            }
        }

        public static string RadiusAccounting {
            get {
                return ResourceManager.GetString("RadiusAccounting", resourceCulture);
            }
        }

        public static string RadiusAnd8021XConfigurationConflict {
            get {
                return ResourceManager.GetString("RadiusAnd8021XConfigurationConflict", resourceCulture);
            }
        }

        public static string RadiusAnd8021XConfigurationWarning {
            get {
                return ResourceManager.GetString("RadiusAnd8021XConfigurationWarning", resourceCulture);
            }
        }

        public static string RadiusAndDhcpConfigurationConflict {
            get {
                return ResourceManager.GetString("RadiusAndDhcpConfigurationConflict", resourceCulture);
            }
        }

        public static string RadiusAndDhcpConfigurationWarning {
            get {
                return ResourceManager.GetString("RadiusAndDhcpConfigurationWarning", resourceCulture);
            }
        }

        public static string RadiusAtLeastOneAclShouldBe {
            get {
                return ResourceManager.GetString("RadiusAtLeastOneAclShouldBe", resourceCulture);
            }
        }

        public static string RadiusAuthentication {
            get {
                return ResourceManager.GetString("RadiusAuthentication", resourceCulture);
            }
        }

        public static string RadiusAuthenticationCannotCancel {
            get {
                return ResourceManager.GetString("RadiusAuthenticationCannotCancel", resourceCulture);
            }
        }

        public static string RadiusAuthenticationSnmp {
            get {
                return ResourceManager.GetString("RadiusAuthenticationSnmp", resourceCulture);
            }
        }

        public static string RadiusAuthenticationTelnet {
            get {
                return ResourceManager.GetString("RadiusAuthenticationTelnet", resourceCulture);
            }
        }

        public static string RadiusAuthorization {
            get {
                return ResourceManager.GetString("RadiusAuthorization", resourceCulture);
            }
        }

        public static string radiusDebugResponce {
            get {
                return ResourceManager.GetString("radiusDebugResponce", resourceCulture);
            }
        }

        public static string RadiusLocalPcNote {
            get {
                return ResourceManager.GetString("RadiusLocalPcNote", resourceCulture);
            }
        }

        public static string RadiusNasIdentifierConventionChange {
            get {
                return ResourceManager.GetString("RadiusNasIdentifierConventionChange", resourceCulture);
            }
        }

        public static string RadiusPreventHsuSingleMode {
            get {
                return ResourceManager.GetString("RadiusPreventHsuSingleMode", resourceCulture);
            }
        }

        public static string RadiusServerConfigTitle {
            get {
                return ResourceManager.GetString("RadiusServerConfigTitle", resourceCulture);
            }
        }

        public static string RadiusServersTitle {
            get {
                return ResourceManager.GetString("RadiusServersTitle", resourceCulture);
            }
        }

        public static string RadiusTitle {
            get {
                return ResourceManager.GetString("RadiusTitle", resourceCulture);
            }
        }

        public static string rateTxtAdaptiveVal {
            get {
                return ResourceManager.GetString("rateTxtAdaptiveVal", resourceCulture);
            }
        }

        public static string ReadyForUploadTxt {
            get {
                return ResourceManager.GetString("ReadyForUploadTxt", resourceCulture);
            }
        }

        public static string Recovery_ButtonTooltip {
            get {
                return ResourceManager.GetString("Recovery_ButtonTooltip", resourceCulture);
            }
        }

        public static string Recovery_GeneratingFiles {
            get {
                return ResourceManager.GetString("Recovery_GeneratingFiles", resourceCulture);
            }
        }

        public static string Recovery_UploadingFiles {
            get {
                return ResourceManager.GetString("Recovery_UploadingFiles", resourceCulture);
            }
        }

        public static string RecoveryFailedGeneration {
            get {
                return ResourceManager.GetString("RecoveryFailedGeneration", resourceCulture);
            }
        }

        public static string RecoveryFailedOther {
            get {
                return ResourceManager.GetString("RecoveryFailedOther", resourceCulture);
            }
        }

        public static string RecoveryFailedReset {
            get {
                return ResourceManager.GetString("RecoveryFailedReset", resourceCulture);
            }
        }

        public static string RecoveryFailedUpload {
            get {
                return ResourceManager.GetString("RecoveryFailedUpload", resourceCulture);
            }
        }

        public static string RecoveryInfo {
            get {
                return ResourceManager.GetString("RecoveryInfo", resourceCulture);
            }
        }

        public static string RecoveryInProgressWarning {
            get {
                return ResourceManager.GetString("RecoveryInProgressWarning", resourceCulture);
            }
        }

        public static string RecoverySucceeded {
            get {
                return ResourceManager.GetString("RecoverySucceeded", resourceCulture);
            }
        }

        public static string RecoveryWindowTitle {
            get {
                return ResourceManager.GetString("RecoveryWindowTitle", resourceCulture);
            }
        }

        public static string registrationAntennaTypeDefinition {
            get {
                return ResourceManager.GetString("registrationAntennaTypeDefinition", resourceCulture);
            }
        }

        public static string RegistrationNotEnoughTimeslots {
            get {
                return ResourceManager.GetString("RegistrationNotEnoughTimeslots", resourceCulture);
            }
        }

        public static string registrationOverLimitation {
            get {
                return ResourceManager.GetString("registrationOverLimitation", resourceCulture);
            }
        }

        public static string RemoteIdSourceTitle {
            get {
                return ResourceManager.GetString("RemoteIdSourceTitle", resourceCulture);
            }
        }

        public static string replacementAntennaTypeDefinition {
            get {
                return ResourceManager.GetString("replacementAntennaTypeDefinition", resourceCulture);
            }
        }

        public static string RequiresSoftwareUpgradePtp {
            get {
                return ResourceManager.GetString("RequiresSoftwareUpgradePtp", resourceCulture);
            }
        }

        public static string ResetBeforeSwu {
            get {
                return ResourceManager.GetString("ResetBeforeSwu", resourceCulture);
            }
        }

        public static string ResetSettings {
            get {
                return ResourceManager.GetString("ResetSettings", resourceCulture);
            }
        }

        public static string ResetWarningCommon {
            get {
                return ResourceManager.GetString("ResetWarningCommon", resourceCulture);
            }
        }

        public static string ResourceType {
            get {
                return ResourceManager.GetString("ResourceType", resourceCulture);
            }
        }

        public static string ResourceTypeLegendText {
            get {
                return ResourceManager.GetString("ResourceTypeLegendText", resourceCulture);
            }
        }

        public static string RestartAccountingMechanism {
            get {
                return ResourceManager.GetString("RestartAccountingMechanism", resourceCulture);
            }
        }

        public static string RestoreConfigurationErrorBandIds {
            get {
                return ResourceManager.GetString("RestoreConfigurationErrorBandIds", resourceCulture);
            }
        }

        public static string RestoreConfigurationErrorRestoreToDefaults {
            get {
                return ResourceManager.GetString("RestoreConfigurationErrorRestoreToDefaults", resourceCulture);
            }
        }

        public static string RestoreConfigurationFinished {
            get {
                return ResourceManager.GetString("RestoreConfigurationFinished", resourceCulture);
            }
        }

        public static string RestoreConfigurationWindowName {
            get {
                return ResourceManager.GetString("RestoreConfigurationWindowName", resourceCulture);
            }
        }

        public static string RestoreFailedCouldNotRetrieveData {
            get {
                return ResourceManager.GetString("RestoreFailedCouldNotRetrieveData", resourceCulture);
            }
        }

        public static string RestoreFileCorrupted {
            get {
                return ResourceManager.GetString("RestoreFileCorrupted", resourceCulture);
            }
        }

        public static string RestoreRollbackMsg {
            get {
                return ResourceManager.GetString("RestoreRollbackMsg", resourceCulture);
            }
        }

        public static string RestoringData {
            get {
                return ResourceManager.GetString("RestoringData", resourceCulture);
            }
        }

        public static string resyncHsuAtSameLevel {
            get {
                return ResourceManager.GetString("resyncHsuAtSameLevel", resourceCulture);
            }
        }

        public static string rfpForBothProductTooltip {
            get {
                return ResourceManager.GetString("rfpForBothProductTooltip", resourceCulture);
            }
        }

        public static string rfpForProductTooltip {
            get {
                return ResourceManager.GetString("rfpForProductTooltip", resourceCulture);
            }
        }

        public static string rfpUnsupportedToltip {
            get {
                return ResourceManager.GetString("rfpUnsupportedToltip", resourceCulture);
            }
        }

        public static string Ring_lblMaxAllowedTime {
            get {
                return ResourceManager.GetString("Ring_lblMaxAllowedTime", resourceCulture);
            }
        }

        public static string Ring_lblMinRequiredTime {
            get {
                return ResourceManager.GetString("Ring_lblMinRequiredTime", resourceCulture);
            }
        }

        public static string RingActiveMode {
            get {
                return ResourceManager.GetString("RingActiveMode", resourceCulture);
            }
        }

        public static string RingBridgeAndRingValidationFailure {
            get {
                return ResourceManager.GetString("RingBridgeAndRingValidationFailure", resourceCulture);
            }
        }

        public static string RingFailedToSet {
            get {
                return ResourceManager.GetString("RingFailedToSet", resourceCulture);
            }
        }

        public static string RingFeatureLabel {
            get {
                return ResourceManager.GetString("RingFeatureLabel", resourceCulture);
            }
        }

        public static string RINGGetOperationFailed {
            get {
                return ResourceManager.GetString("RINGGetOperationFailed", resourceCulture);
            }
        }

        public static string RingIconTooltip {
            get {
                return ResourceManager.GetString("RingIconTooltip", resourceCulture);
            }
        }

        public static string RingIdleMode {
            get {
                return ResourceManager.GetString("RingIdleMode", resourceCulture);
            }
        }

        public static string RingLinkModeTooltip {
            get {
                return ResourceManager.GetString("RingLinkModeTooltip", resourceCulture);
            }
        }

        public static string RingMaxTimeForProtectionTooltip {
            get {
                return ResourceManager.GetString("RingMaxTimeForProtectionTooltip", resourceCulture);
            }
        }

        public static string RingMinTimeForRecoveryTooltip {
            get {
                return ResourceManager.GetString("RingMinTimeForRecoveryTooltip", resourceCulture);
            }
        }

        public static string RingMustBeAtLeastOne {
            get {
                return ResourceManager.GetString("RingMustBeAtLeastOne", resourceCulture);
            }
        }

        public static string RingMustBeHubMode {
            get {
                return ResourceManager.GetString("RingMustBeHubMode", resourceCulture);
            }
        }

        public static string RingNotPartOfRing {
            get {
                return ResourceManager.GetString("RingNotPartOfRing", resourceCulture);
            }
        }

        public static string RingRPL {
            get {
                return ResourceManager.GetString("RingRPL", resourceCulture);
            }
        }

        public static string ringTxt {
            get {
                return ResourceManager.GetString("ringTxt", resourceCulture);
            }
        }

        public static string RingVLANIdIsMandatory {
            get {
                return ResourceManager.GetString("RingVLANIdIsMandatory", resourceCulture);
            }
        }

        public static string RingVLANIdTooltip {
            get {
                return ResourceManager.GetString("RingVLANIdTooltip", resourceCulture);
            }
        }

        public static string RollbackFailed {
            get {
                return ResourceManager.GetString("RollbackFailed", resourceCulture);
            }
        }

        public static string RollbackFinished {
            get {
                return ResourceManager.GetString("RollbackFinished", resourceCulture);
            }
        }

        public static string RollbackInProcess {
            get {
                return ResourceManager.GetString("RollbackInProcess", resourceCulture);
            }
        }

        public static string RPlNonRPL {
            get {
                return ResourceManager.GetString("RPlNonRPL", resourceCulture);
            }
        }

        public static string rssMsgRssBalance0 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance0", resourceCulture);
            }
        }

        public static string rssMsgRssBalance1 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance1", resourceCulture);
            }
        }

        public static string rssMsgRssBalance2 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance2", resourceCulture);
            }
        }

        public static string rssMsgRssBalance3 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance3", resourceCulture);
            }
        }

        public static string rssMsgRssBalance4 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance4", resourceCulture);
            }
        }

        public static string rssMsgRssBalance5 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance5", resourceCulture);
            }
        }

        public static string rssMsgRssBalance6 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance6", resourceCulture);
            }
        }

        public static string rssMsgRssBalance7 {
            get {
                return ResourceManager.GetString("rssMsgRssBalance7", resourceCulture);
            }
        }

        public static string SameRadiusServerType {
            get {
                return ResourceManager.GetString("SameRadiusServerType", resourceCulture);
            }
        }

        public static string SameRadiusServerTypeIpPort {
            get {
                return ResourceManager.GetString("SameRadiusServerTypeIpPort", resourceCulture);
            }
        }

        public static string scBackupSelection {
            get {
                return ResourceManager.GetString("scBackupSelection", resourceCulture);
            }
        }

        public static string ScResponseWithError {
            get {
                return ResourceManager.GetString("ScResponseWithError", resourceCulture);
            }
        }

        public static string SectorTxt {
            get {
                return ResourceManager.GetString("SectorTxt", resourceCulture);
            }
        }

        public static string SecuredSyncDeregisterWarning {
            get {
                return ResourceManager.GetString("SecuredSyncDeregisterWarning", resourceCulture);
            }
        }

        public static string SecuredSyncType_NetworkId {
            get {
                return ResourceManager.GetString("SecuredSyncType_NetworkId", resourceCulture);
            }
        }

        public static string SecuredSyncType_Regular {
            get {
                return ResourceManager.GetString("SecuredSyncType_Regular", resourceCulture);
            }
        }

        public static string SecuredSyncTypeTitle {
            get {
                return ResourceManager.GetString("SecuredSyncTypeTitle", resourceCulture);
            }
        }

        public static string SecureModeGlobalMessage {
            get {
                return ResourceManager.GetString("SecureModeGlobalMessage", resourceCulture);
            }
        }

        public static string SecureModeGlobalMessageUlc {
            get {
                return ResourceManager.GetString("SecureModeGlobalMessageUlc", resourceCulture);
            }
        }

        public static string SecureModeHigh {
            get {
                return ResourceManager.GetString("SecureModeHigh", resourceCulture);
            }
        }

        public static string SecureModeHighMessage {
            get {
                return ResourceManager.GetString("SecureModeHighMessage", resourceCulture);
            }
        }

        public static string SecureModeStandard {
            get {
                return ResourceManager.GetString("SecureModeStandard", resourceCulture);
            }
        }

        public static string SecureModeVeryHigh {
            get {
                return ResourceManager.GetString("SecureModeVeryHigh", resourceCulture);
            }
        }

        public static string SecureModeVeryHighMessage {
            get {
                return ResourceManager.GetString("SecureModeVeryHighMessage", resourceCulture);
            }
        }

        public static string SecurityModeExpander {
            get {
                return ResourceManager.GetString("SecurityModeExpander", resourceCulture);
            }
        }

        public static string SecurityNasIdentifierConventionChange {
            get {
                return ResourceManager.GetString("SecurityNasIdentifierConventionChange", resourceCulture);
            }
        }

        public static string Select {
            get {
                return ResourceManager.GetString("Select", resourceCulture);
            }
        }

        public static string ServiceCategoriesTitle {
            get {
                return ResourceManager.GetString("ServiceCategoriesTitle", resourceCulture);
            }
        }

        public static string SetCouldNotBePerformedMsg {
            get {
                return ResourceManager.GetString("SetCouldNotBePerformedMsg", resourceCulture);
            }
        }

        public static string ShortFalseRadarTitle {
            get {
                return ResourceManager.GetString("ShortFalseRadarTitle", resourceCulture);
            }
        }

        public static string ShowBackupOutputFolder {
            get {
                return ResourceManager.GetString("ShowBackupOutputFolder", resourceCulture);
            }
        }

        public static string ShowKpiOutputFolder {
            get {
                return ResourceManager.GetString("ShowKpiOutputFolder", resourceCulture);
            }
        }

        public static string ShowXmlOutputFolder {
            get {
                return ResourceManager.GetString("ShowXmlOutputFolder", resourceCulture);
            }
        }

        public static string SiteConfigurationDialogWillBeClosed {
            get {
                return ResourceManager.GetString("SiteConfigurationDialogWillBeClosed", resourceCulture);
            }
        }

        public static string SiteSurveyor {
            get {
                return ResourceManager.GetString("SiteSurveyor", resourceCulture);
            }
        }

        public static string SiteSurveyorInProcess {
            get {
                return ResourceManager.GetString("SiteSurveyorInProcess", resourceCulture);
            }
        }

        public static string snmpProtocol {
            get {
                return ResourceManager.GetString("snmpProtocol", resourceCulture);
            }
        }

        public static string SnmpSecurityRecommendations1 {
            get {
                return ResourceManager.GetString("SnmpSecurityRecommendations1", resourceCulture);
            }
        }

        public static string SnmpSecurityRecommendations1WithSecure {
            get {
                return ResourceManager.GetString("SnmpSecurityRecommendations1WithSecure", resourceCulture);
            }
        }

        public static string SnmpSecurityRecommendations2 {
            get {
                return ResourceManager.GetString("SnmpSecurityRecommendations2", resourceCulture);
            }
        }

        public static string SnmpSecurityRecommendationsB1 {
            get {
                return ResourceManager.GetString("SnmpSecurityRecommendationsB1", resourceCulture);
            }
        }

        public static string SnmpSecurityRecommendationsB2 {
            get {
                return ResourceManager.GetString("SnmpSecurityRecommendationsB2", resourceCulture);
            }
        }

        public static string snmpUserName_InvalidChars {
            get {
                return ResourceManager.GetString("snmpUserName_InvalidChars", resourceCulture);
            }
        }

        public static string snmpv3PasswordsConflict {
            get {
                return ResourceManager.GetString("snmpv3PasswordsConflict", resourceCulture);
            }
        }

        public static string snmpv3PasswordsConflict5k {
            get {
                return ResourceManager.GetString("snmpv3PasswordsConflict5k", resourceCulture);
            }
        }
    }
}
