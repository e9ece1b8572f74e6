namespace WmuxCommonCS {
    public partial class GlobalResource {
        
        public static string genMsg_WmuxLSInstallSUComp {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInstallSUComp", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSInstallWKey {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInstallWKey", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSProbing {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSProbing", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSScanning {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSScanning", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSTransmitting {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSTransmitting", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxNotIdentified {
            get {
                return ResourceManager.GetString("genMsg_WmuxNotIdentified", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxNotResponding {
            get {
                return ResourceManager.GetString("genMsg_WmuxNotResponding", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxPasswordNotMatch {
            get {
                return ResourceManager.GetString("genMsg_WmuxPasswordNotMatch", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxPaswordOld {
            get {
                return ResourceManager.GetString("genMsg_WmuxPaswordOld", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxRadiusOnly {
            get {
                return ResourceManager.GetString("genMsg_WmuxRadiusOnly", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxRestrictedCompatibility {
            get {
                return ResourceManager.GetString("genMsg_WmuxRestrictedCompatibility", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxRUSure {
            get {
                return ResourceManager.GetString("genMsg_WmuxRUSure", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxSoftwareUpgrade {
            get {
                return ResourceManager.GetString("genMsg_WmuxSoftwareUpgrade", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxUnableToCommunicate {
            get {
                return ResourceManager.GetString("genMsg_WmuxUnableToCommunicate", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxVersionsIncompatibility {
            get {
                return ResourceManager.GetString("genMsg_WmuxVersionsIncompatibility", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxWzdCancelConfigurationLink {
            get {
                return ResourceManager.GetString("genMsg_WmuxWzdCancelConfigurationLink", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxWzdCancelInstallation {
            get {
                return ResourceManager.GetString("genMsg_WmuxWzdCancelInstallation", resourceCulture);
            }
        }
        
        public static string genMsgBackUpFailed {
            get {
                return ResourceManager.GetString("genMsgBackUpFailed", resourceCulture);
            }
        }
        
        public static string genMsgBackUpSWU {
            get {
                return ResourceManager.GetString("genMsgBackUpSWU", resourceCulture);
            }
        }
        
        public static string genMsgChannelNotActive {
            get {
                return ResourceManager.GetString("genMsgChannelNotActive", resourceCulture);
            }
        }
        
        public static string genMsgClickToReselect {
            get {
                return ResourceManager.GetString("genMsgClickToReselect", resourceCulture);
            }
        }
        
        public static string genMsgCompatibilityProblems {
            get {
                return ResourceManager.GetString("genMsgCompatibilityProblems", resourceCulture);
            }
        }
        
        public static string genMsgConfirmOverride {
            get {
                return ResourceManager.GetString("genMsgConfirmOverride", resourceCulture);
            }
        }
        
        public static string genMsgInstallChannelNotMarked {
            get {
                return ResourceManager.GetString("genMsgInstallChannelNotMarked", resourceCulture);
            }
        }
        
        public static string genMsgLinkConfigMismatch {
            get {
                return ResourceManager.GetString("genMsgLinkConfigMismatch", resourceCulture);
            }
        }
        
        public static string genMsgLinkConfigProhibited {
            get {
                return ResourceManager.GetString("genMsgLinkConfigProhibited", resourceCulture);
            }
        }
        
        public static string genMsgLinkDisconnectionDetected {
            get {
                return ResourceManager.GetString("genMsgLinkDisconnectionDetected", resourceCulture);
            }
        }
        
        public static string genMsgLinkInstallProhibited {
            get {
                return ResourceManager.GetString("genMsgLinkInstallProhibited", resourceCulture);
            }
        }
        
        public static string genMsgLinkQalityAffect {
            get {
                return ResourceManager.GetString("genMsgLinkQalityAffect", resourceCulture);
            }
        }
        
        public static string genMsgLinkResyncResult {
            get {
                return ResourceManager.GetString("genMsgLinkResyncResult", resourceCulture);
            }
        }
        
        public static string genMsgMarkChannelInList {
            get {
                return ResourceManager.GetString("genMsgMarkChannelInList", resourceCulture);
            }
        }
        
        public static string genMsgNetworkIdTooltip {
            get {
                return ResourceManager.GetString("genMsgNetworkIdTooltip", resourceCulture);
            }
        }
        
        public static string genMsgOperChannelNotMarked {
            get {
                return ResourceManager.GetString("genMsgOperChannelNotMarked", resourceCulture);
            }
        }
        
        public static string genMsgQuickInstallError {
            get {
                return ResourceManager.GetString("genMsgQuickInstallError", resourceCulture);
            }
        }
        
        public static string genMsgQuickInstallResponse {
            get {
                return ResourceManager.GetString("genMsgQuickInstallResponse", resourceCulture);
            }
        }
        
        public static string genMsgQuickInstallTitle {
            get {
                return ResourceManager.GetString("genMsgQuickInstallTitle", resourceCulture);
            }
        }
        
        public static string genMsgQuickInstallToActiveText {
            get {
                return ResourceManager.GetString("genMsgQuickInstallToActiveText", resourceCulture);
            }
        }
        
        public static string genMsgRefreshFailed {
            get {
                return ResourceManager.GetString("genMsgRefreshFailed", resourceCulture);
            }
        }
        
        public static string genMsgReinstall {
            get {
                return ResourceManager.GetString("genMsgReinstall", resourceCulture);
            }
        }
        
        public static string genMsgResetConfirmation {
            get {
                return ResourceManager.GetString("genMsgResetConfirmation", resourceCulture);
            }
        }
        
        public static string genMsgRestoreFailed {
            get {
                return ResourceManager.GetString("genMsgRestoreFailed", resourceCulture);
            }
        }
        
        public static string genMsgTdmCountersResponse {
            get {
                return ResourceManager.GetString("genMsgTdmCountersResponse", resourceCulture);
            }
        }
        
        public static string genMsgTdmCountersText {
            get {
                return ResourceManager.GetString("genMsgTdmCountersText", resourceCulture);
            }
        }
        
        public static string genMsgTdmCountersTitle {
            get {
                return ResourceManager.GetString("genMsgTdmCountersTitle", resourceCulture);
            }
        }
        
        public static string genMsgWmuxConfigResynchWarning {
            get {
                return ResourceManager.GetString("genMsgWmuxConfigResynchWarning", resourceCulture);
            }
        }
        
        public static string genMsgWmuxETSIWarningChannel {
            get {
                return ResourceManager.GetString("genMsgWmuxETSIWarningChannel", resourceCulture);
            }
        }
        
        public static string genMsgWmuxGeneralFailure {
            get {
                return ResourceManager.GetString("genMsgWmuxGeneralFailure", resourceCulture);
            }
        }
        
        public static string genMsgWmuxInstallResynchWarning {
            get {
                return ResourceManager.GetString("genMsgWmuxInstallResynchWarning", resourceCulture);
            }
        }
        
        public static string genMsgWmuxLinkDisconnection {
            get {
                return ResourceManager.GetString("genMsgWmuxLinkDisconnection", resourceCulture);
            }
        }
        
        public static string genMsgWmuxNTPDateTimeFailed {
            get {
                return ResourceManager.GetString("genMsgWmuxNTPDateTimeFailed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxNTPDateTimeSucceed {
            get {
                return ResourceManager.GetString("genMsgWmuxNTPDateTimeSucceed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxNTPServerFailed {
            get {
                return ResourceManager.GetString("genMsgWmuxNTPServerFailed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxNTPServerSucceed {
            get {
                return ResourceManager.GetString("genMsgWmuxNTPServerSucceed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxOneChannelWarning {
            get {
                return ResourceManager.GetString("genMsgWmuxOneChannelWarning", resourceCulture);
            }
        }
        
        public static string genMsgWmuxResynchChannel {
            get {
                return ResourceManager.GetString("genMsgWmuxResynchChannel", resourceCulture);
            }
        }
        
        public static string genMsgWmuxTrapDestinationFailed {
            get {
                return ResourceManager.GetString("genMsgWmuxTrapDestinationFailed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxTrapDestinationSucceed {
            get {
                return ResourceManager.GetString("genMsgWmuxTrapDestinationSucceed", resourceCulture);
            }
        }
        
        public static string genMsgWmuxTwoChannelsWarning {
            get {
                return ResourceManager.GetString("genMsgWmuxTwoChannelsWarning", resourceCulture);
            }
        }
        
        public static string genReadOnlyCommunity {
            get {
                return ResourceManager.GetString("genReadOnlyCommunity", resourceCulture);
            }
        }
        
        public static string genReadWriteCommunity {
            get {
                return ResourceManager.GetString("genReadWriteCommunity", resourceCulture);
            }
        }
        
        public static string genResetSite {
            get {
                return ResourceManager.GetString("genResetSite", resourceCulture);
            }
        }
        
        public static string genTrapCommunity {
            get {
                return ResourceManager.GetString("genTrapCommunity", resourceCulture);
            }
        }
        
        public static string genTrapDestination {
            get {
                return ResourceManager.GetString("genTrapDestination", resourceCulture);
            }
        }
        
        public static string genTxt_Apply {
            get {
                return ResourceManager.GetString("genTxt_Apply", resourceCulture);
            }
        }
        
        public static string genTxt_btnAbort {
            get {
                return ResourceManager.GetString("genTxt_btnAbort", resourceCulture);
            }
        }
        
        public static string genTxt_btnBrowse {
            get {
                return ResourceManager.GetString("genTxt_btnBrowse", resourceCulture);
            }
        }
        
        public static string genTxt_btnCancel {
            get {
                return ResourceManager.GetString("genTxt_btnCancel", resourceCulture);
            }
        }
        
        public static string genTxt_btnIgnore {
            get {
                return ResourceManager.GetString("genTxt_btnIgnore", resourceCulture);
            }
        }
        
        public static string genTxt_btnOk {
            get {
                return ResourceManager.GetString("genTxt_btnOk", resourceCulture);
            }
        }
        
        public static string genTxt_btnRefresh {
            get {
                return ResourceManager.GetString("genTxt_btnRefresh", resourceCulture);
            }
        }
        
        public static string genTxt_btnRetry {
            get {
                return ResourceManager.GetString("genTxt_btnRetry", resourceCulture);
            }
        }
        
        public static string genTxt_btnSelectAll {
            get {
                return ResourceManager.GetString("genTxt_btnSelectAll", resourceCulture);
            }
        }
        
        public static string genTxt_btnSite {
            get {
                return ResourceManager.GetString("genTxt_btnSite", resourceCulture);
            }
        }
        
        public static string genTxt_Configure1 {
            get {
                return ResourceManager.GetString("genTxt_Configure1", resourceCulture);
            }
        }
        
        public static string genTxt_Configure2 {
            get {
                return ResourceManager.GetString("genTxt_Configure2", resourceCulture);
            }
        }
        
        public static string genTxt_dBiUnits {
            get {
                return ResourceManager.GetString("genTxt_dBiUnits", resourceCulture);
            }
        }
        
        public static string genTxt_dBmUnits {
            get {
                return ResourceManager.GetString("genTxt_dBmUnits", resourceCulture);
            }
        }
        
        public static string genTxt_dBUnits {
            get {
                return ResourceManager.GetString("genTxt_dBUnits", resourceCulture);
            }
        }
        
        public static string genTxt_Default {
            get {
                return ResourceManager.GetString("genTxt_Default", resourceCulture);
            }
        }
        
        public static string genTxt_E1 {
            get {
                return ResourceManager.GetString("genTxt_E1", resourceCulture);
            }
        }
        
        public static string genTxt_FeatureNotSupported {
            get {
                return ResourceManager.GetString("genTxt_FeatureNotSupported", resourceCulture);
            }
        }
        
        public static string genTxt_Index {
            get {
                return ResourceManager.GetString("genTxt_Index", resourceCulture);
            }
        }
        
        public static string genTxt_lblFile {
            get {
                return ResourceManager.GetString("genTxt_lblFile", resourceCulture);
            }
        }
        
        public static string genTxt_LinkID {
            get {
                return ResourceManager.GetString("genTxt_LinkID", resourceCulture);
            }
        }
        
        public static string genTxt_LocalSite {
            get {
                return ResourceManager.GetString("genTxt_LocalSite", resourceCulture);
            }
        }
        
        public static string genTxt_mnuClose {
            get {
                return ResourceManager.GetString("genTxt_mnuClose", resourceCulture);
            }
        }
        
        public static string genTxt_mnuConfiguration {
            get {
                return ResourceManager.GetString("genTxt_mnuConfiguration", resourceCulture);
            }
        }
        
        public static string genTxt_mnuFile {
            get {
                return ResourceManager.GetString("genTxt_mnuFile", resourceCulture);
            }
        }
        
        public static string genTxt_mnuHelp {
            get {
                return ResourceManager.GetString("genTxt_mnuHelp", resourceCulture);
            }
        }
        
        public static string genTxt_mnuRefresh {
            get {
                return ResourceManager.GetString("genTxt_mnuRefresh", resourceCulture);
            }
        }
        
        public static string genTxt_mnuRestoreFormDefaults {
            get {
                return ResourceManager.GetString("genTxt_mnuRestoreFormDefaults", resourceCulture);
            }
        }
        
        public static string genTxt_mnuSave {
            get {
                return ResourceManager.GetString("genTxt_mnuSave", resourceCulture);
            }
        }
        
        public static string genTxt_mnuSites {
            get {
                return ResourceManager.GetString("genTxt_mnuSites", resourceCulture);
            }
        }
        
        public static string genTxt_mnuView {
            get {
                return ResourceManager.GetString("genTxt_mnuView", resourceCulture);
            }
        }
        
        public static string genTxt_MoreInfo {
            get {
                return ResourceManager.GetString("genTxt_MoreInfo", resourceCulture);
            }
        }
        
        public static string genTxt_No {
            get {
                return ResourceManager.GetString("genTxt_No", resourceCulture);
            }
        }
        
        public static string genTxt_RemoteSite {
            get {
                return ResourceManager.GetString("genTxt_RemoteSite", resourceCulture);
            }
        }
        
        public static string genTxt_SaveToFile {
            get {
                return ResourceManager.GetString("genTxt_SaveToFile", resourceCulture);
            }
        }
        
        public static string genTxt_T1 {
            get {
                return ResourceManager.GetString("genTxt_T1", resourceCulture);
            }
        }
        
        public static string genTxt_tbtnClose {
            get {
                return ResourceManager.GetString("genTxt_tbtnClose", resourceCulture);
            }
        }
        
        public static string genTxt_tbtnRefresh {
            get {
                return ResourceManager.GetString("genTxt_tbtnRefresh", resourceCulture);
            }
        }
        
        public static string genTxt_tbtnSave {
            get {
                return ResourceManager.GetString("genTxt_tbtnSave", resourceCulture);
            }
        }
        
        public static string genTxt_TdmPorts {
            get {
                return ResourceManager.GetString("genTxt_TdmPorts", resourceCulture);
            }
        }
        
        public static string genTxt_tlsBtnConfigure {
            get {
                return ResourceManager.GetString("genTxt_tlsBtnConfigure", resourceCulture);
            }
        }
        
        public static string genTxt_tlsBtnDeselectAll {
            get {
                return ResourceManager.GetString("genTxt_tlsBtnDeselectAll", resourceCulture);
            }
        }
        
        public static string genTxt_tlsBtnSelectMax {
            get {
                return ResourceManager.GetString("genTxt_tlsBtnSelectMax", resourceCulture);
            }
        }
        
        public static string genTxt_Yes {
            get {
                return ResourceManager.GetString("genTxt_Yes", resourceCulture);
            }
        }
        
        public static string genTxtAlarm {
            get {
                return ResourceManager.GetString("genTxtAlarm", resourceCulture);
            }
        }
        
        public static string genTxtAntennaConType {
            get {
                return ResourceManager.GetString("genTxtAntennaConType", resourceCulture);
            }
        }
        
        public static string genTxtAntennaType {
            get {
                return ResourceManager.GetString("genTxtAntennaType", resourceCulture);
            }
        }
        
        public static string genTxtBoth {
            get {
                return ResourceManager.GetString("genTxtBoth", resourceCulture);
            }
        }
        
        public static string genTxtClear {
            get {
                return ResourceManager.GetString("genTxtClear", resourceCulture);
            }
        }
        
        public static string genTxtContinue {
            get {
                return ResourceManager.GetString("genTxtContinue", resourceCulture);
            }
        }
        
        public static string genTxtDisabled {
            get {
                return ResourceManager.GetString("genTxtDisabled", resourceCulture);
            }
        }
        
        public static string genTxtEnabled {
            get {
                return ResourceManager.GetString("genTxtEnabled", resourceCulture);
            }
        }
        
        public static string genTxtError {
            get {
                return ResourceManager.GetString("genTxtError", resourceCulture);
            }
        }
        
        public static string genTxtGHzUnits {
            get {
                return ResourceManager.GetString("genTxtGHzUnits", resourceCulture);
            }
        }
        
        public static string genTxtMHzUnits {
            get {
                return ResourceManager.GetString("genTxtMHzUnits", resourceCulture);
            }
        }
        
        public static string genTxtNetworkId {
            get {
                return ResourceManager.GetString("genTxtNetworkId", resourceCulture);
            }
        }
        
        public static string genTxtNone {
            get {
                return ResourceManager.GetString("genTxtNone", resourceCulture);
            }
        }
        
        public static string genTxtNotSupported {
            get {
                return ResourceManager.GetString("genTxtNotSupported", resourceCulture);
            }
        }
        
        public static string genTxtOverTheAir {
            get {
                return ResourceManager.GetString("genTxtOverTheAir", resourceCulture);
            }
        }
        
        public static string genTxtReadOnly {
            get {
                return ResourceManager.GetString("genTxtReadOnly", resourceCulture);
            }
        }
        
        public static string genTxtResponseText {
            get {
                return ResourceManager.GetString("genTxtResponseText", resourceCulture);
            }
        }
        
        public static string genTxtSectorId {
            get {
                return ResourceManager.GetString("genTxtSectorId", resourceCulture);
            }
        }
        
        public static string genTxtSwitch {
            get {
                return ResourceManager.GetString("genTxtSwitch", resourceCulture);
            }
        }
        
        public static string genTxtTrunks {
            get {
                return ResourceManager.GetString("genTxtTrunks", resourceCulture);
            }
        }
        
        public static string genTxtTxPower {
            get {
                return ResourceManager.GetString("genTxtTxPower", resourceCulture);
            }
        }
        
        public static string genTxtUnknown {
            get {
                return ResourceManager.GetString("genTxtUnknown", resourceCulture);
            }
        }
        
        public static string getNTPServerOffset {
            get {
                return ResourceManager.GetString("getNTPServerOffset", resourceCulture);
            }
        }
        
        public static string GpsAndEthText {
            get {
                return ResourceManager.GetString("GpsAndEthText", resourceCulture);
            }
        }
        
        public static string GpsStateFaulty {
            get {
                return ResourceManager.GetString("GpsStateFaulty", resourceCulture);
            }
        }
        
        public static string GpsStateFixed {
            get {
                return ResourceManager.GetString("GpsStateFixed", resourceCulture);
            }
        }
        
        public static string GpsStateNotSynchronized {
            get {
                return ResourceManager.GetString("GpsStateNotSynchronized", resourceCulture);
            }
        }
        
        public static string GpsStateShortCircuit {
            get {
                return ResourceManager.GetString("GpsStateShortCircuit", resourceCulture);
            }
        }
        
        public static string GpsStateSynchronized {
            get {
                return ResourceManager.GetString("GpsStateSynchronized", resourceCulture);
            }
        }
        
        public static string GpsStateSynchronizedBeidu {
            get {
                return ResourceManager.GetString("GpsStateSynchronizedBeidu", resourceCulture);
            }
        }
        
        public static string GpsStateSynchronizedGlonass {
            get {
                return ResourceManager.GetString("GpsStateSynchronizedGlonass", resourceCulture);
            }
        }
        
        public static string GpsSyncPageTitle {
            get {
                return ResourceManager.GetString("GpsSyncPageTitle", resourceCulture);
            }
        }
        
        public static string GpsText {
            get {
                return ResourceManager.GetString("GpsText", resourceCulture);
            }
        }
        
        public static string GSSDecimalDegrees {
            get {
                return ResourceManager.GetString("GSSDecimalDegrees", resourceCulture);
            }
        }
        
        public static string GSSDegreesMinutesSeconds {
            get {
                return ResourceManager.GetString("GSSDegreesMinutesSeconds", resourceCulture);
            }
        }
        
        public static string GSSGenerating {
            get {
                return ResourceManager.GetString("GSSGenerating", resourceCulture);
            }
        }
        
        public static string GSSLatitude {
            get {
                return ResourceManager.GetString("GSSLatitude", resourceCulture);
            }
        }
        
        public static string GSSLongitude {
            get {
                return ResourceManager.GetString("GSSLongitude", resourceCulture);
            }
        }
        
        public static string GSSMSLAltitude {
            get {
                return ResourceManager.GetString("GSSMSLAltitude", resourceCulture);
            }
        }
        
        public static string GSSNotGenerating {
            get {
                return ResourceManager.GetString("GSSNotGenerating", resourceCulture);
            }
        }
        
        public static string GSSNumberSatellitesUsed {
            get {
                return ResourceManager.GetString("GSSNumberSatellitesUsed", resourceCulture);
            }
        }
        
        public static string gssPhaseNotSelected {
            get {
                return ResourceManager.GetString("gssPhaseNotSelected", resourceCulture);
            }
        }
        
        public static string gssRcColumnName {
            get {
                return ResourceManager.GetString("gssRcColumnName", resourceCulture);
            }
        }
        
        public static string gssRcPolarityCommonError {
            get {
                return ResourceManager.GetString("gssRcPolarityCommonError", resourceCulture);
            }
        }
        
        public static string gssRcRfpCommonError {
            get {
                return ResourceManager.GetString("gssRcRfpCommonError", resourceCulture);
            }
        }
        
        public static string gssRcSelected {
            get {
                return ResourceManager.GetString("gssRcSelected", resourceCulture);
            }
        }
        
        public static string GSSTime {
            get {
                return ResourceManager.GetString("GSSTime", resourceCulture);
            }
        }
        
        public static string GSSTxPhaseNormal {
            get {
                return ResourceManager.GetString("GSSTxPhaseNormal", resourceCulture);
            }
        }
        
        public static string GSSTxPhaseShifted {
            get {
                return ResourceManager.GetString("GSSTxPhaseShifted", resourceCulture);
            }
        }
        
        public static string HbsAgingTimeTxt {
            get {
                return ResourceManager.GetString("HbsAgingTimeTxt", resourceCulture);
            }
        }
        
        public static string HbsMacAddress {
            get {
                return ResourceManager.GetString("HbsMacAddress", resourceCulture);
            }
        }
        
        public static string HbsName {
            get {
                return ResourceManager.GetString("HbsName", resourceCulture);
            }
        }
        
        public static string HBSNotMobilitySupported {
            get {
                return ResourceManager.GetString("HBSNotMobilitySupported", resourceCulture);
            }
        }
        
        public static string HbsSerialNumber {
            get {
                return ResourceManager.GetString("HbsSerialNumber", resourceCulture);
            }
        }
        
        public static string HighPower {
            get {
                return ResourceManager.GetString("HighPower", resourceCulture);
            }
        }
        
        public static string HoursTimeType {
            get {
                return ResourceManager.GetString("HoursTimeType", resourceCulture);
            }
        }
        
        public static string HssAtddNotCompatible {
            get {
                return ResourceManager.GetString("HssAtddNotCompatible", resourceCulture);
            }
        }
        
        public static string HssDomainIdLenthError {
            get {
                return ResourceManager.GetString("HssDomainIdLenthError", resourceCulture);
            }
        }
        
        public static string HssEthernet {
            get {
                return ResourceManager.GetString("HssEthernet", resourceCulture);
            }
        }
        
        public static string HssEthSyncStatStartSynch {
            get {
                return ResourceManager.GetString("HssEthSyncStatStartSynch", resourceCulture);
            }
        }
        
        public static string HssEthSyncStatSynchronized {
            get {
                return ResourceManager.GetString("HssEthSyncStatSynchronized", resourceCulture);
            }
        }
        
        public static string HssEthSyncStatSynchronizedOne {
            get {
                return ResourceManager.GetString("HssEthSyncStatSynchronizedOne", resourceCulture);
            }
        }
        
        public static string HssEthSyncStatSynchronizedTwo {
            get {
                return ResourceManager.GetString("HssEthSyncStatSynchronizedTwo", resourceCulture);
            }
        }
        
        public static string HssFeatureTitle {
            get {
                return ResourceManager.GetString("HssFeatureTitle", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeFccNote {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeFccNote", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeFccNoteOneChannel {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeFccNoteOneChannel", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeForHscDetectedSite {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeForHscDetectedSite", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeForHscDetectedWizard {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeForHscDetectedWizard", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeForHscDetectedWizardFirstOption {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeForHscDetectedWizardFirstOption", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeForHscNotDetected {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeForHscNotDetected", resourceCulture);
            }
        }
        
        public static string hssMsgCbwChangeForHsm {
            get {
                return ResourceManager.GetString("hssMsgCbwChangeForHsm", resourceCulture);
            }
        }
        
        public static string hssMsgCbwRfpIncompatible {
            get {
                return ResourceManager.GetString("hssMsgCbwRfpIncompatible", resourceCulture);
            }
        }
        
        public static string HssOverEthernet {
            get {
                return ResourceManager.GetString("HssOverEthernet", resourceCulture);
            }
        }
        
        public static string HssSerial {
            get {
                return ResourceManager.GetString("HssSerial", resourceCulture);
            }
        }
        
        public static string HssSerialAndEthernet {
            get {
                return ResourceManager.GetString("HssSerialAndEthernet", resourceCulture);
            }
        }
        
        public static string hssTxtBest {
            get {
                return ResourceManager.GetString("hssTxtBest", resourceCulture);
            }
        }
        
        public static string hssTxtDetected {
            get {
                return ResourceManager.GetString("hssTxtDetected", resourceCulture);
            }
        }
        
        public static string hssTxtFit {
            get {
                return ResourceManager.GetString("hssTxtFit", resourceCulture);
            }
        }
        
        public static string hssTxtGenerating {
            get {
                return ResourceManager.GetString("hssTxtGenerating", resourceCulture);
            }
        }
        
        public static string hssTxtGeneratingAndDetected {
            get {
                return ResourceManager.GetString("hssTxtGeneratingAndDetected", resourceCulture);
            }
        }
        
        public static string hssTxtGeneratingAndImproper {
            get {
                return ResourceManager.GetString("hssTxtGeneratingAndImproper", resourceCulture);
            }
        }
        
        public static string hssTxtGss {
            get {
                return ResourceManager.GetString("hssTxtGss", resourceCulture);
            }
        }
        
        public static string hssTxtGsu {
            get {
                return ResourceManager.GetString("hssTxtGsu", resourceCulture);
            }
        }
        
        public static string hssTxtHsc {
            get {
                return ResourceManager.GetString("hssTxtHsc", resourceCulture);
            }
        }
        
        public static string hssTxtHscCt {
            get {
                return ResourceManager.GetString("hssTxtHscCt", resourceCulture);
            }
        }
        
        public static string hssTxtHscDt {
            get {
                return ResourceManager.GetString("hssTxtHscDt", resourceCulture);
            }
        }
        
        public static string hssTxtHSM {
            get {
                return ResourceManager.GetString("hssTxtHSM", resourceCulture);
            }
        }
        
        public static string hssTxtImproper {
            get {
                return ResourceManager.GetString("hssTxtImproper", resourceCulture);
            }
        }
        
        public static string hssTxtInu {
            get {
                return ResourceManager.GetString("hssTxtInu", resourceCulture);
            }
        }
        
        public static string hssTxtIsu {
            get {
                return ResourceManager.GetString("hssTxtIsu", resourceCulture);
            }
        }
        
        public static string hssTxtMultipleSource {
            get {
                return ResourceManager.GetString("hssTxtMultipleSource", resourceCulture);
            }
        }
        
        public static string hssTxtNotDetected {
            get {
                return ResourceManager.GetString("hssTxtNotDetected", resourceCulture);
            }
        }
        
        public static string hssTxtNotSychronized {
            get {
                return ResourceManager.GetString("hssTxtNotSychronized", resourceCulture);
            }
        }
        
        public static string hssTxtSychronized {
            get {
                return ResourceManager.GetString("hssTxtSychronized", resourceCulture);
            }
        }
        
        public static string HsuConnectionTableError {
            get {
                return ResourceManager.GetString("HsuConnectionTableError", resourceCulture);
            }
        }
        
        public static string HsuConnectionTableTitle {
            get {
                return ResourceManager.GetString("HsuConnectionTableTitle", resourceCulture);
            }
        }
        
        public static string HsuConnectionTableTooltipManagement {
            get {
                return ResourceManager.GetString("HsuConnectionTableTooltipManagement", resourceCulture);
            }
        }
        
        public static string HsuConnectionTableTooltipUser {
            get {
                return ResourceManager.GetString("HsuConnectionTableTooltipUser", resourceCulture);
            }
        }
        
        public static string HsuConnectionTableWarning {
            get {
                return ResourceManager.GetString("HsuConnectionTableWarning", resourceCulture);
            }
        }
        
        public static string HsuForRegisterNotFound {
            get {
                return ResourceManager.GetString("HsuForRegisterNotFound", resourceCulture);
            }
        }
        
        public static string HsuMacAddress {
            get {
                return ResourceManager.GetString("HsuMacAddress", resourceCulture);
            }
        }
        
        public static string HsuName {
            get {
                return ResourceManager.GetString("HsuName", resourceCulture);
            }
        }
        
        public static string HsuResourcesAligned {
            get {
                return ResourceManager.GetString("HsuResourcesAligned", resourceCulture);
            }
        }
        
        public static string Hsus1588tcNoSupportNames {
            get {
                return ResourceManager.GetString("Hsus1588tcNoSupportNames", resourceCulture);
            }
        }
        
        public static string HsuSerialNumber {
            get {
                return ResourceManager.GetString("HsuSerialNumber", resourceCulture);
            }
        }
        
        public static string HsusSynceNoSupportNames {
            get {
                return ResourceManager.GetString("HsusSynceNoSupportNames", resourceCulture);
            }
        }
        
        public static string i3009ResetingCard {
            get {
                return ResourceManager.GetString("i3009ResetingCard", resourceCulture);
            }
        }
        
        public static string i3010ResetDone {
            get {
                return ResourceManager.GetString("i3010ResetDone", resourceCulture);
            }
        }
    }
}
