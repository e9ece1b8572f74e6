namespace WmuxCommonCS {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    public partial class GlobalResource {
        
        public static string SNMPV3ReadOnlyInLocalMode {
            get {
                return ResourceManager.GetString("SNMPV3ReadOnlyInLocalMode", resourceCulture);
            }
        }
        
        public static string SoftwareDowngradeWarning {
            get {
                return ResourceManager.GetString("SoftwareDowngradeWarning", resourceCulture);
            }
        }
        
        public static string SpectrumCpePointToPointWarning {
            get {
                return ResourceManager.GetString("SpectrumCpePointToPointWarning", resourceCulture);
            }
        }
        
        public static string SpectrumHsuDirectConnectionWarning {
            get {
                return ResourceManager.GetString("SpectrumHsuDirectConnectionWarning", resourceCulture);
            }
        }
        
        public static string SpectrumMaxInterferenceNotification {
            get {
                return ResourceManager.GetString("SpectrumMaxInterferenceNotification", resourceCulture);
            }
        }
        
        public static string SpectrumMaxInterferenceTitle {
            get {
                return ResourceManager.GetString("SpectrumMaxInterferenceTitle", resourceCulture);
            }
        }
        
        public static string SpectrumNoHsuSelectedError {
            get {
                return ResourceManager.GetString("SpectrumNoHsuSelectedError", resourceCulture);
            }
        }
        
        public static string SpectrumSectorOutOfRangeWarning {
            get {
                return ResourceManager.GetString("SpectrumSectorOutOfRangeWarning", resourceCulture);
            }
        }
        
        public static string SpectrumSectorStopServiceWarning {
            get {
                return ResourceManager.GetString("SpectrumSectorStopServiceWarning", resourceCulture);
            }
        }
        
        public static string SpectrumSingleDevicesStopServiceWarning {
            get {
                return ResourceManager.GetString("SpectrumSingleDevicesStopServiceWarning", resourceCulture);
            }
        }
        
        public static string spectrumTimeoutRange {
            get {
                return ResourceManager.GetString("spectrumTimeoutRange", resourceCulture);
            }
        }
        
        public static string standbyStatus {
            get {
                return ResourceManager.GetString("standbyStatus", resourceCulture);
            }
        }
        
        public static string String1 {
            get {
                return ResourceManager.GetString("String1", resourceCulture);
            }
        }
        
        public static string SureWantToDeregister {
            get {
                return ResourceManager.GetString("SureWantToDeregister", resourceCulture);
            }
        }
        
        public static string SureWantToDeregisterAlignmentWillBeRequired {
            get {
                return ResourceManager.GetString("SureWantToDeregisterAlignmentWillBeRequired", resourceCulture);
            }
        }
        
        public static string SwitchToMultipleHsuMode {
            get {
                return ResourceManager.GetString("SwitchToMultipleHsuMode", resourceCulture);
            }
        }
        
        public static string SwitchToMultipleHsuModeNotEnabled {
            get {
                return ResourceManager.GetString("SwitchToMultipleHsuModeNotEnabled", resourceCulture);
            }
        }
        
        public static string SwitchToSingleHsuMode {
            get {
                return ResourceManager.GetString("SwitchToSingleHsuMode", resourceCulture);
            }
        }
        
        public static string SwitchToSingleHsuModeNotEnabled {
            get {
                return ResourceManager.GetString("SwitchToSingleHsuModeNotEnabled", resourceCulture);
            }
        }
        
        public static string SwuAndBackupTimeout {
            get {
                return ResourceManager.GetString("SwuAndBackupTimeout", resourceCulture);
            }
        }
        
        public static string swuBtnAddFromFile {
            get {
                return ResourceManager.GetString("swuBtnAddFromFile", resourceCulture);
            }
        }
        
        public static string swuBtnAddSingleSite {
            get {
                return ResourceManager.GetString("swuBtnAddSingleSite", resourceCulture);
            }
        }
        
        public static string swuBtnAddSite {
            get {
                return ResourceManager.GetString("swuBtnAddSite", resourceCulture);
            }
        }
        
        public static string swuBtnStart {
            get {
                return ResourceManager.GetString("swuBtnStart", resourceCulture);
            }
        }
        
        public static string swuBtnStartLater {
            get {
                return ResourceManager.GetString("swuBtnStartLater", resourceCulture);
            }
        }
        
        public static string swuBtnStop {
            get {
                return ResourceManager.GetString("swuBtnStop", resourceCulture);
            }
        }
        
        public static string swuBtnUpgradePackage {
            get {
                return ResourceManager.GetString("swuBtnUpgradePackage", resourceCulture);
            }
        }
        
        public static string swuBtnUpgradePackageTooltip {
            get {
                return ResourceManager.GetString("swuBtnUpgradePackageTooltip", resourceCulture);
            }
        }
        
        public static string swuDelayedClosing {
            get {
                return ResourceManager.GetString("swuDelayedClosing", resourceCulture);
            }
        }
        
        public static string swuDelayedDtValidationError {
            get {
                return ResourceManager.GetString("swuDelayedDtValidationError", resourceCulture);
            }
        }
        
        public static string swuDelayedName {
            get {
                return ResourceManager.GetString("swuDelayedName", resourceCulture);
            }
        }
        
        public static string swuDelayedStartWithError {
            get {
                return ResourceManager.GetString("swuDelayedStartWithError", resourceCulture);
            }
        }
        
        public static string swuDelayedTitle {
            get {
                return ResourceManager.GetString("swuDelayedTitle", resourceCulture);
            }
        }
        
        public static string swuDeviceReadonly {
            get {
                return ResourceManager.GetString("swuDeviceReadonly", resourceCulture);
            }
        }
        
        public static string swuDeviceReadonlyBeforeReset {
            get {
                return ResourceManager.GetString("swuDeviceReadonlyBeforeReset", resourceCulture);
            }
        }
        
        public static string SwuFailedToCompressConfig {
            get {
                return ResourceManager.GetString("SwuFailedToCompressConfig", resourceCulture);
            }
        }
        
        public static string SwuFailedToGenerateConfigDescription {
            get {
                return ResourceManager.GetString("SwuFailedToGenerateConfigDescription", resourceCulture);
            }
        }
        
        public static string SwuFailedToProcessConfiguration {
            get {
                return ResourceManager.GetString("SwuFailedToProcessConfiguration", resourceCulture);
            }
        }
        
        public static string swuFileDialogFilter {
            get {
                return ResourceManager.GetString("swuFileDialogFilter", resourceCulture);
            }
        }
        
        public static string swuMnuAddSingleSite {
            get {
                return ResourceManager.GetString("swuMnuAddSingleSite", resourceCulture);
            }
        }
        
        public static string swuMnuAddSiteFormFile {
            get {
                return ResourceManager.GetString("swuMnuAddSiteFormFile", resourceCulture);
            }
        }
        
        public static string swuMnuClearSites {
            get {
                return ResourceManager.GetString("swuMnuClearSites", resourceCulture);
            }
        }
        
        public static string swuMnuOpenPackage {
            get {
                return ResourceManager.GetString("swuMnuOpenPackage", resourceCulture);
            }
        }
        
        public static string swuMnuSaveConfiguration {
            get {
                return ResourceManager.GetString("swuMnuSaveConfiguration", resourceCulture);
            }
        }
        
        public static string swuMnuStart {
            get {
                return ResourceManager.GetString("swuMnuStart", resourceCulture);
            }
        }
        
        public static string swuMnuStop {
            get {
                return ResourceManager.GetString("swuMnuStop", resourceCulture);
            }
        }
        
        public static string swuReadOnlyWarning {
            get {
                return ResourceManager.GetString("swuReadOnlyWarning", resourceCulture);
            }
        }
        
        public static string SwuSameBackupFilesMessage {
            get {
                return ResourceManager.GetString("SwuSameBackupFilesMessage", resourceCulture);
            }
        }
        
        public static string swuSaveIPsConfirmation {
            get {
                return ResourceManager.GetString("swuSaveIPsConfirmation", resourceCulture);
            }
        }
        
        public static string swuTxtAddGridMnu {
            get {
                return ResourceManager.GetString("swuTxtAddGridMnu", resourceCulture);
            }
        }
        
        public static string swuTxtAirConnection {
            get {
                return ResourceManager.GetString("swuTxtAirConnection", resourceCulture);
            }
        }
        
        public static string swuTxtAvailableRelease {
            get {
                return ResourceManager.GetString("swuTxtAvailableRelease", resourceCulture);
            }
        }
        
        public static string swuTxtBackupDevice {
            get {
                return ResourceManager.GetString("swuTxtBackupDevice", resourceCulture);
            }
        }
        
        public static string swuTxtBackupDirTooltip {
            get {
                return ResourceManager.GetString("swuTxtBackupDirTooltip", resourceCulture);
            }
        }
        
        public static string swuTxtBackupFolder {
            get {
                return ResourceManager.GetString("swuTxtBackupFolder", resourceCulture);
            }
        }
        
        public static string swuTxtCurrentReleaseColumn {
            get {
                return ResourceManager.GetString("swuTxtCurrentReleaseColumn", resourceCulture);
            }
        }
        
        public static string swuTxtCurrentReleaseColumnTooltip {
            get {
                return ResourceManager.GetString("swuTxtCurrentReleaseColumnTooltip", resourceCulture);
            }
        }
        
        public static string swuTxtDirectConnection {
            get {
                return ResourceManager.GetString("swuTxtDirectConnection", resourceCulture);
            }
        }
        
        public static string swuTxtFilterSwuFiles {
            get {
                return ResourceManager.GetString("swuTxtFilterSwuFiles", resourceCulture);
            }
        }
        
        public static string swuTxtInvalidIp {
            get {
                return ResourceManager.GetString("swuTxtInvalidIp", resourceCulture);
            }
        }
        
        public static string swuTxtInvalidReadOnlyCommunity {
            get {
                return ResourceManager.GetString("swuTxtInvalidReadOnlyCommunity", resourceCulture);
            }
        }
        
        public static string swuTxtInvalidReadWriteCommunity {
            get {
                return ResourceManager.GetString("swuTxtInvalidReadWriteCommunity", resourceCulture);
            }
        }
        
        public static string swuTxtLinkNameColumnTooltip {
            get {
                return ResourceManager.GetString("swuTxtLinkNameColumnTooltip", resourceCulture);
            }
        }
        
        public static string swuTxtMenuChangeCommunity {
            get {
                return ResourceManager.GetString("swuTxtMenuChangeCommunity", resourceCulture);
            }
        }
        
        public static string swuTxtNOResetDevice {
            get {
                return ResourceManager.GetString("swuTxtNOResetDevice", resourceCulture);
            }
        }
        
        public static string swuTxtProgressColumn {
            get {
                return ResourceManager.GetString("swuTxtProgressColumn", resourceCulture);
            }
        }
        
        public static string swuTxtReadOnlyLabel {
            get {
                return ResourceManager.GetString("swuTxtReadOnlyLabel", resourceCulture);
            }
        }
        
        public static string swuTxtReadWriteLabel {
            get {
                return ResourceManager.GetString("swuTxtReadWriteLabel", resourceCulture);
            }
        }
        
        public static string swuTxtRemoveFromListMnu {
            get {
                return ResourceManager.GetString("swuTxtRemoveFromListMnu", resourceCulture);
            }
        }
        
        public static string swuTxtRemoveGridMnu {
            get {
                return ResourceManager.GetString("swuTxtRemoveGridMnu", resourceCulture);
            }
        }
        
        public static string swuTxtResetDetails {
            get {
                return ResourceManager.GetString("swuTxtResetDetails", resourceCulture);
            }
        }
        
        public static string swuTxtResetDevice {
            get {
                return ResourceManager.GetString("swuTxtResetDevice", resourceCulture);
            }
        }
        
        public static string swuTxtResetDeviceAfterAll {
            get {
                return ResourceManager.GetString("swuTxtResetDeviceAfterAll", resourceCulture);
            }
        }
        
        public static string swuTxtSiteFormTitle {
            get {
                return ResourceManager.GetString("swuTxtSiteFormTitle", resourceCulture);
            }
        }
        
        public static string swuTxtSiteFormTitleChange {
            get {
                return ResourceManager.GetString("swuTxtSiteFormTitleChange", resourceCulture);
            }
        }
        
        public static string swuTxtSwu {
            get {
                return ResourceManager.GetString("swuTxtSwu", resourceCulture);
            }
        }
        
        public static string swuTxtSwuDetails {
            get {
                return ResourceManager.GetString("swuTxtSwuDetails", resourceCulture);
            }
        }
        
        public static string swuTxtSwuTitle {
            get {
                return ResourceManager.GetString("swuTxtSwuTitle", resourceCulture);
            }
        }
        
        public static string SwuUpgardingDevice {
            get {
                return ResourceManager.GetString("SwuUpgardingDevice", resourceCulture);
            }
        }
        
        public static string swuUpgrading {
            get {
                return ResourceManager.GetString("swuUpgrading", resourceCulture);
            }
        }
        
        public static string swVersionMismatch {
            get {
                return ResourceManager.GetString("swVersionMismatch", resourceCulture);
            }
        }
        
        public static string SyncServiceBlockedEhssSelected {
            get {
                return ResourceManager.GetString("SyncServiceBlockedEhssSelected", resourceCulture);
            }
        }
        
        public static string SyncServicePageTitle {
            get {
                return ResourceManager.GetString("SyncServicePageTitle", resourceCulture);
            }
        }
        
        public static string SystemBackupRestoreConfiguration {
            get {
                return ResourceManager.GetString("SystemBackupRestoreConfiguration", resourceCulture);
            }
        }
        
        public static string SystemBusyTryAgain {
            get {
                return ResourceManager.GetString("SystemBusyTryAgain", resourceCulture);
            }
        }
        
        public static string SystemFeatureTitle {
            get {
                return ResourceManager.GetString("SystemFeatureTitle", resourceCulture);
            }
        }
        
        public static string SystemInfoTitle {
            get {
                return ResourceManager.GetString("SystemInfoTitle", resourceCulture);
            }
        }
        
        public static string tdmBackActiveBackup {
            get {
                return ResourceManager.GetString("tdmBackActiveBackup", resourceCulture);
            }
        }
        
        public static string tdmBackActiveMain {
            get {
                return ResourceManager.GetString("tdmBackActiveMain", resourceCulture);
            }
        }
        
        public static string tdmBackActiveNone {
            get {
                return ResourceManager.GetString("tdmBackActiveNone", resourceCulture);
            }
        }
        
        public static string tdmBackAirBackup {
            get {
                return ResourceManager.GetString("tdmBackAirBackup", resourceCulture);
            }
        }
        
        public static string tdmBackAirMain {
            get {
                return ResourceManager.GetString("tdmBackAirMain", resourceCulture);
            }
        }
        
        public static string tdmBackDisabled {
            get {
                return ResourceManager.GetString("tdmBackDisabled", resourceCulture);
            }
        }
        
        public static string tdmBackEnabled {
            get {
                return ResourceManager.GetString("tdmBackEnabled", resourceCulture);
            }
        }
        
        public static string tdmBackExtBackup {
            get {
                return ResourceManager.GetString("tdmBackExtBackup", resourceCulture);
            }
        }
        
        public static string tdmBackExtMain {
            get {
                return ResourceManager.GetString("tdmBackExtMain", resourceCulture);
            }
        }
        
        public static string TdmLineBalanced {
            get {
                return ResourceManager.GetString("TdmLineBalanced", resourceCulture);
            }
        }
        
        public static string TdmLineCodeAndImpedance {
            get {
                return ResourceManager.GetString("TdmLineCodeAndImpedance", resourceCulture);
            }
        }
        
        public static string TdmLineImpedanceNonStandart110 {
            get {
                return ResourceManager.GetString("TdmLineImpedanceNonStandart110", resourceCulture);
            }
        }
        
        public static string TdmLineImpedanceStandart {
            get {
                return ResourceManager.GetString("TdmLineImpedanceStandart", resourceCulture);
            }
        }
        
        public static string TdmLineInterface {
            get {
                return ResourceManager.GetString("TdmLineInterface", resourceCulture);
            }
        }
        
        public static string TdmLineUnbalanced {
            get {
                return ResourceManager.GetString("TdmLineUnbalanced", resourceCulture);
            }
        }
        
        public static string telnetProtocol {
            get {
                return ResourceManager.GetString("telnetProtocol", resourceCulture);
            }
        }
        
        public static string ThresholdForScanning {
            get {
                return ResourceManager.GetString("ThresholdForScanning", resourceCulture);
            }
        }
        
        public static string ToolTipBuzzerModeAdvancedAuto {
            get {
                return ResourceManager.GetString("ToolTipBuzzerModeAdvancedAuto", resourceCulture);
            }
        }
        
        public static string TransmissionPhase {
            get {
                return ResourceManager.GetString("TransmissionPhase", resourceCulture);
            }
        }
        
        public static string transportationStateFailure {
            get {
                return ResourceManager.GetString("transportationStateFailure", resourceCulture);
            }
        }
        
        public static string TxAntennaFeatureTitle {
            get {
                return ResourceManager.GetString("TxAntennaFeatureTitle", resourceCulture);
            }
        }
        
        public static string TxPhaseBlockedAsymmetricRatioSelected {
            get {
                return ResourceManager.GetString("TxPhaseBlockedAsymmetricRatioSelected", resourceCulture);
            }
        }
        
        public static string txPowerMsgNeedReconfigure {
            get {
                return ResourceManager.GetString("txPowerMsgNeedReconfigure", resourceCulture);
            }
        }
        
        public static string TxRatioBlockedShiftedPhaseSelected {
            get {
                return ResourceManager.GetString("TxRatioBlockedShiftedPhaseSelected", resourceCulture);
            }
        }
        
        public static string TxRatioGhssBlockedWiMaxEnabled {
            get {
                return ResourceManager.GetString("TxRatioGhssBlockedWiMaxEnabled", resourceCulture);
            }
        }
        
        public static string UCBPMinimalContentionSlotLength {
            get {
                return ResourceManager.GetString("UCBPMinimalContentionSlotLength", resourceCulture);
            }
        }
        
        public static string UCBPSharingPercentageText {
            get {
                return ResourceManager.GetString("UCBPSharingPercentageText", resourceCulture);
            }
        }
        
        public static string UlcWISupportStateHttp {
            get {
                return ResourceManager.GetString("UlcWISupportStateHttp", resourceCulture);
            }
        }
        
        public static string UlcWISupportStateHttps {
            get {
                return ResourceManager.GetString("UlcWISupportStateHttps", resourceCulture);
            }
        }
        
        public static string UlcWISupportStateHttpsAndHttp {
            get {
                return ResourceManager.GetString("UlcWISupportStateHttpsAndHttp", resourceCulture);
            }
        }
        
        public static string UnableToSaveConfigFile {
            get {
                return ResourceManager.GetString("UnableToSaveConfigFile", resourceCulture);
            }
        }
        
        public static string UnableToSaveFile {
            get {
                return ResourceManager.GetString("UnableToSaveFile", resourceCulture);
            }
        }
        
        public static string unicodeMsgContent {
            get {
                return ResourceManager.GetString("unicodeMsgContent", resourceCulture);
            }
        }
        
        public static string unicodeMsgSuggest {
            get {
                return ResourceManager.GetString("unicodeMsgSuggest", resourceCulture);
            }
        }
        
        public static string unicodeMsgTitle {
            get {
                return ResourceManager.GetString("unicodeMsgTitle", resourceCulture);
            }
        }
        
        public static string unicodeMsgTooltip {
            get {
                return ResourceManager.GetString("unicodeMsgTooltip", resourceCulture);
            }
        }
        
        public static string UnicodeRecommendation {
            get {
                return ResourceManager.GetString("UnicodeRecommendation", resourceCulture);
            }
        }
        
        public static string UnsupportedUlcDevice {
            get {
                return ResourceManager.GetString("UnsupportedUlcDevice", resourceCulture);
            }
        }
        
        public static string UnsupportedVersion {
            get {
                return ResourceManager.GetString("UnsupportedVersion", resourceCulture);
            }
        }
        
        public static string UnsupportedVersionMessage {
            get {
                return ResourceManager.GetString("UnsupportedVersionMessage", resourceCulture);
            }
        }
        
        public static string updateMobilityServiceParameters {
            get {
                return ResourceManager.GetString("updateMobilityServiceParameters", resourceCulture);
            }
        }
        
        public static string updateQosForMobility {
            get {
                return ResourceManager.GetString("updateQosForMobility", resourceCulture);
            }
        }
        
        public static string updateVlanForMobility {
            get {
                return ResourceManager.GetString("updateVlanForMobility", resourceCulture);
            }
        }
        
        public static string upgradeMobilitySettings {
            get {
                return ResourceManager.GetString("upgradeMobilitySettings", resourceCulture);
            }
        }
        
        public static string UpLinkTitle {
            get {
                return ResourceManager.GetString("UpLinkTitle", resourceCulture);
            }
        }
        
        public static string UploadErrorConnectivityProblem {
            get {
                return ResourceManager.GetString("UploadErrorConnectivityProblem", resourceCulture);
            }
        }
        
        public static string UploadErrorHbsInActive {
            get {
                return ResourceManager.GetString("UploadErrorHbsInActive", resourceCulture);
            }
        }
        
        public static string UploadErrorMoreThanMaxNumOfHsus {
            get {
                return ResourceManager.GetString("UploadErrorMoreThanMaxNumOfHsus", resourceCulture);
            }
        }
        
        public static string UploadErrorNotEnoughTS {
            get {
                return ResourceManager.GetString("UploadErrorNotEnoughTS", resourceCulture);
            }
        }
        
        public static string UploadErrorNotHbs {
            get {
                return ResourceManager.GetString("UploadErrorNotHbs", resourceCulture);
            }
        }
        
        public static string UploadErrorNoValidDevices {
            get {
                return ResourceManager.GetString("UploadErrorNoValidDevices", resourceCulture);
            }
        }
        
        public static string UploadFailed {
            get {
                return ResourceManager.GetString("UploadFailed", resourceCulture);
            }
        }
        
        public static string UploadMobilitySettingsWindowTitle {
            get {
                return ResourceManager.GetString("UploadMobilitySettingsWindowTitle", resourceCulture);
            }
        }
        
        public static string VlanConfigTitle {
            get {
                return ResourceManager.GetString("VlanConfigTitle", resourceCulture);
            }
        }
        
        public static string VlanConfigTitleOdu {
            get {
                return ResourceManager.GetString("VlanConfigTitleOdu", resourceCulture);
            }
        }
        
        public static string VLANConfigurationIsDirty {
            get {
                return ResourceManager.GetString("VLANConfigurationIsDirty", resourceCulture);
            }
        }
        
        public static string VlanConfigurationTimeoutNotification {
            get {
                return ResourceManager.GetString("VlanConfigurationTimeoutNotification", resourceCulture);
            }
        }
        
        public static string VLANEgressMode {
            get {
                return ResourceManager.GetString("VLANEgressMode", resourceCulture);
            }
        }
        
        public static string VLANFilter {
            get {
                return ResourceManager.GetString("VLANFilter", resourceCulture);
            }
        }
        
        public static string VLANFilterAndNotUntag {
            get {
                return ResourceManager.GetString("VLANFilterAndNotUntag", resourceCulture);
            }
        }
        
        public static string VLANFilteredIsDirty {
            get {
                return ResourceManager.GetString("VLANFilteredIsDirty", resourceCulture);
            }
        }
        
        public static string VLANGetOperationFailed {
            get {
                return ResourceManager.GetString("VLANGetOperationFailed", resourceCulture);
            }
        }
        
        public static string VlanIdErrorTooltip {
            get {
                return ResourceManager.GetString("VlanIdErrorTooltip", resourceCulture);
            }
        }
        
        public static string VLANIdMandatory {
            get {
                return ResourceManager.GetString("VLANIdMandatory", resourceCulture);
            }
        }
        
        public static string VLANIdOneIsMandatory {
            get {
                return ResourceManager.GetString("VLANIdOneIsMandatory", resourceCulture);
            }
        }
        
        public static string VlanIndirectConnectionWarning {
            get {
                return ResourceManager.GetString("VlanIndirectConnectionWarning", resourceCulture);
            }
        }
        
        public static string VLANIngressMode {
            get {
                return ResourceManager.GetString("VLANIngressMode", resourceCulture);
            }
        }
        
        public static string VLANIngressProviderInvalid {
            get {
                return ResourceManager.GetString("VLANIngressProviderInvalid", resourceCulture);
            }
        }
        
        public static string VLANLAN1Label {
            get {
                return ResourceManager.GetString("VLANLAN1Label", resourceCulture);
            }
        }
        
        public static string VLANLAN2Label {
            get {
                return ResourceManager.GetString("VLANLAN2Label", resourceCulture);
            }
        }
        
        public static string VLANManagementConfigured {
            get {
                return ResourceManager.GetString("VLANManagementConfigured", resourceCulture);
            }
        }
        
        public static string VlanManagementTitle {
            get {
                return ResourceManager.GetString("VlanManagementTitle", resourceCulture);
            }
        }
        
        public static string VlanMembershipDiscardAction {
            get {
                return ResourceManager.GetString("VlanMembershipDiscardAction", resourceCulture);
            }
        }
        
        public static string VlanMembershipTagAction {
            get {
                return ResourceManager.GetString("VlanMembershipTagAction", resourceCulture);
            }
        }
        
        public static string VlanMembershipUnmodifyedAction {
            get {
                return ResourceManager.GetString("VlanMembershipUnmodifyedAction", resourceCulture);
            }
        }
        
        public static string vlanMsgInvalidIdValue {
            get {
                return ResourceManager.GetString("vlanMsgInvalidIdValue", resourceCulture);
            }
        }
        
        public static string vlanMsgInvalidPriorityValue {
            get {
                return ResourceManager.GetString("vlanMsgInvalidPriorityValue", resourceCulture);
            }
        }
        
        public static string VlanNotWorkWithEhss {
            get {
                return ResourceManager.GetString("VlanNotWorkWithEhss", resourceCulture);
            }
        }
        
        public static string VlanPriorityErrorTooltip {
            get {
                return ResourceManager.GetString("VlanPriorityErrorTooltip", resourceCulture);
            }
        }
        
        public static string VLANPriorityMandatory {
            get {
                return ResourceManager.GetString("VLANPriorityMandatory", resourceCulture);
            }
        }
        
        public static string VLANProviderAndNotTransparent {
            get {
                return ResourceManager.GetString("VLANProviderAndNotTransparent", resourceCulture);
            }
        }
        
        public static string VLANProviderIdMandatory {
            get {
                return ResourceManager.GetString("VLANProviderIdMandatory", resourceCulture);
            }
        }
        
        public static string VLANProviderparameters {
            get {
                return ResourceManager.GetString("VLANProviderparameters", resourceCulture);
            }
        }
        
        public static string VLANProviderParamsInfo {
            get {
                return ResourceManager.GetString("VLANProviderParamsInfo", resourceCulture);
            }
        }
        
        public static string VLANProviderPriorityMandatory {
            get {
                return ResourceManager.GetString("VLANProviderPriorityMandatory", resourceCulture);
            }
        }
        
        public static string VLANProviderTagging {
            get {
                return ResourceManager.GetString("VLANProviderTagging", resourceCulture);
            }
        }
        
        public static string VLANProviderTaggingWithoutFilter {
            get {
                return ResourceManager.GetString("VLANProviderTaggingWithoutFilter", resourceCulture);
            }
        }
        
        public static string VLANSetOperationFailed {
            get {
                return ResourceManager.GetString("VLANSetOperationFailed", resourceCulture);
            }
        }
        
        public static string VLANSetOperationSucceed {
            get {
                return ResourceManager.GetString("VLANSetOperationSucceed", resourceCulture);
            }
        }
        
        public static string VLANSFPLabel {
            get {
                return ResourceManager.GetString("VLANSFPLabel", resourceCulture);
            }
        }
        
        public static string VLANTagIngress {
            get {
                return ResourceManager.GetString("VLANTagIngress", resourceCulture);
            }
        }
        
        public static string VLANTransparent {
            get {
                return ResourceManager.GetString("VLANTransparent", resourceCulture);
            }
        }
        
        public static string VLANUnTagAllEgress {
            get {
                return ResourceManager.GetString("VLANUnTagAllEgress", resourceCulture);
            }
        }
        
        public static string VLANUnTagAllowedVIDs {
            get {
                return ResourceManager.GetString("VLANUnTagAllowedVIDs", resourceCulture);
            }
        }
        
        public static string VLANUnTagFilteredVIDs {
            get {
                return ResourceManager.GetString("VLANUnTagFilteredVIDs", resourceCulture);
            }
        }
        
        public static string VLANUnTagSelectedVIDs {
            get {
                return ResourceManager.GetString("VLANUnTagSelectedVIDs", resourceCulture);
            }
        }
        
        public static string VLANWhenSelected {
            get {
                return ResourceManager.GetString("VLANWhenSelected", resourceCulture);
            }
        }
        
        public static string VxWorks2LinuxWarning {
            get {
                return ResourceManager.GetString("VxWorks2LinuxWarning", resourceCulture);
            }
        }
        
        public static string Warning_EnableDbaReduceTimeslots {
            get {
                return ResourceManager.GetString("Warning_EnableDbaReduceTimeslots", resourceCulture);
            }
        }
        
        public static string Warning_MobilityInSwUpgrade {
            get {
                return ResourceManager.GetString("Warning_MobilityInSwUpgrade", resourceCulture);
            }
        }
        
        public static string WarningBeforeRecovery {
            get {
                return ResourceManager.GetString("WarningBeforeRecovery", resourceCulture);
            }
        }
        
        public static string webInterface {
            get {
                return ResourceManager.GetString("webInterface", resourceCulture);
            }
        }
        
        public static string webProtocol {
            get {
                return ResourceManager.GetString("webProtocol", resourceCulture);
            }
        }
        
        public static string WeeklyTimeType {
            get {
                return ResourceManager.GetString("WeeklyTimeType", resourceCulture);
            }
        }
        
        public static string WifiEnabledWarning {
            get {
                return ResourceManager.GetString("WifiEnabledWarning", resourceCulture);
            }
        }
        
        public static string WifiPageTitle {
            get {
                return ResourceManager.GetString("WifiPageTitle", resourceCulture);
            }
        }
        
        public static string WiMaxCoexistanceTitle {
            get {
                return ResourceManager.GetString("WiMaxCoexistanceTitle", resourceCulture);
            }
        }
        
        public static string WimaxDStandard {
            get {
                return ResourceManager.GetString("WimaxDStandard", resourceCulture);
            }
        }
        
        public static string WimaxEStandard {
            get {
                return ResourceManager.GetString("WimaxEStandard", resourceCulture);
            }
        }
        
        public static string WimaxWithChangeBandNote {
            get {
                return ResourceManager.GetString("WimaxWithChangeBandNote", resourceCulture);
            }
        }
        
        public static string WindowCannotBeClosedWhileRestoreProcess {
            get {
                return ResourceManager.GetString("WindowCannotBeClosedWhileRestoreProcess", resourceCulture);
            }
        }
        
        public static string WindowInProcessCanNotClose {
            get {
                return ResourceManager.GetString("WindowInProcessCanNotClose", resourceCulture);
            }
        }
        
        public static string WindowNameRegister {
            get {
                return ResourceManager.GetString("WindowNameRegister", resourceCulture);
            }
        }
        
        public static string WindowNameUpdate {
            get {
                return ResourceManager.GetString("WindowNameUpdate", resourceCulture);
            }
        }
        
        public static string WINTouch {
            get {
                return ResourceManager.GetString("WINTouch", resourceCulture);
            }
        }
        
        public static string wizardTxtActivated {
            get {
                return ResourceManager.GetString("wizardTxtActivated", resourceCulture);
            }
        }
        
        public static string wizardTxtBack {
            get {
                return ResourceManager.GetString("wizardTxtBack", resourceCulture);
            }
        }
        
        public static string wizardTxtCloseWizard {
            get {
                return ResourceManager.GetString("wizardTxtCloseWizard", resourceCulture);
            }
        }
        
        public static string wizardTxtCompleteing {
            get {
                return ResourceManager.GetString("wizardTxtCompleteing", resourceCulture);
            }
        }
        
        public static string wizardTxtCompleteingSuccess {
            get {
                return ResourceManager.GetString("wizardTxtCompleteingSuccess", resourceCulture);
            }
        }
        
        public static string wizardTxtDone {
            get {
                return ResourceManager.GetString("wizardTxtDone", resourceCulture);
            }
        }
        
        public static string wizardTxtFinish {
            get {
                return ResourceManager.GetString("wizardTxtFinish", resourceCulture);
            }
        }
        
        public static string wizardTxtNext {
            get {
                return ResourceManager.GetString("wizardTxtNext", resourceCulture);
            }
        }
        
        public static string wizardTxtWelcome {
            get {
                return ResourceManager.GetString("wizardTxtWelcome", resourceCulture);
            }
        }
        
        public static string WrongAlternativePassword {
            get {
                return ResourceManager.GetString("WrongAlternativePassword", resourceCulture);
            }
        }
    }
}
