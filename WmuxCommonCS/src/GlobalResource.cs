/*
 * Supplies localized interface text to the rest of the program through static, read-only string
 * properties, each of which looks up one fixed key. Every getter passes its key literal and the
 * shared resourceCulture value to ResourceManager.GetString and returns the result unchanged, so
 * the properties hold no state of their own. Because resourceCulture is read on every access,
 * changing it alters what later reads return, with no reload step. The keys cover spectrum-view
 * menu items, sync-loss threshold and transmit-power dialogs, FTP, backup and restore messages,
 * device, LAN and link status text, and a few sector and wizard strings.
 */
namespace WmuxCommonCS {

    public partial class GlobalResource {
        
        /// <summary>
        /// Spectrum-view menu labels come first. Like every property in this class, this one has
        /// only a getter, so callers can read the text but cannot replace it at run time.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuAntennaB {
            get {
                // The quoted key drives the lookup, not the property name. The two are identical
                // here, so renaming only the property keeps the same text, while editing only the
                // literal would fetch a different entry or none at all.
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuAntennaB", resourceCulture);
            }
        }
        
        /// <summary>
        /// Nothing is cached in this class body. Each read of this property runs a fresh GetString
        /// call, so code that reads it in a loop repeats the lookup on every pass.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuHelpPage {
            get {
                // The getter has no null check and no default value. Whatever GetString yields,
                // null included, reaches the caller exactly as returned.
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuHelpPage", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuRestart {
            get {
                // If ResourceManager is the standard System.Resources type, a key missing from the
                // requested culture falls back to its parent cultures and then to the neutral
                // resources. Only when all of these lack the key is null returned.
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuRestart", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuSaveImage {
            get {
                // This label is fetched with the same resourceCulture as every other menu label. A
                // menu built from these properties therefore stays in one language, unless the
                // culture is changed partway through building it.
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuSaveImage", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuShowAntenna {
            get {
                // With the standard resource manager, key matching is case-sensitive by default. A
                // literal that differed from the entry name only in letter case would miss it.
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowAntenna", resourceCulture);
            }
        }
        
        /// <summary>
        /// Each show option has its own key. Editing one show label in the resource file leaves the
        /// other show-menu labels untouched.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuShowAvg {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowAvg", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuShowCurrentChannel {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowCurrentChannel", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Dfs label is an ordinary lookup like its neighbours; no condition in this getter
        /// decides whether the text applies.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuShowDfs {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowDfs", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuShowMax {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowMax", resourceCulture);
            }
        }
        
        /// <summary>
        /// Points, Site, Max and Avg are four independent lookups. A caller that needs all of them
        /// makes four GetString calls.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuShowPoints {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowPoints", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuShowSite {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuShowSite", resourceCulture);
            }
        }
        
        /// <summary>
        /// Start and stop are separate entries, not one toggled string. A menu item that switches
        /// between them must read the other property rather than alter the returned text.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuStart {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuStart", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuStop {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuStop", resourceCulture);
            }
        }
        
        /// <summary>
        /// Unzoom and UnzoomAll share a prefix but are distinct keys. GetString compares the whole
        /// key, never a prefix, so each one returns only its own entry.
        /// </summary>
        public static string frmSpectrumViewTxt_mnuUnzoom {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuUnzoom", resourceCulture);
            }
        }
        
        public static string frmSpectrumViewTxt_mnuUnzoomAll {
            get {
                return ResourceManager.GetString("frmSpectrumViewTxt_mnuUnzoomAll", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key literal reads Threashold, while the next three keys use Threshold. Each literal
        /// matches only its own resource entry, so aligning the spellings here would require
        /// renaming the resource entries in step.
        /// </summary>
        public static string frmSynclossThreasholdTitle {
            get {
                return ResourceManager.GetString("frmSynclossThreasholdTitle", resourceCulture);
            }
        }
        
        /// <summary>
        /// The caption and the tooltip are kept as separate entries, so each can carry different
        /// text for the same threshold control.
        /// </summary>
        public static string frmSynclossThresholdCaption {
            get {
                return ResourceManager.GetString("frmSynclossThresholdCaption", resourceCulture);
            }
        }
        
        public static string frmSynclossThresholdTooltip {
            get {
                // The returned text is handed over unmodified. No trimming, length limit or
                // formatting is applied here, so any placeholders it contains remain for the
                // caller to fill.
                return ResourceManager.GetString("frmSynclossThresholdTooltip", resourceCulture);
            }
        }
        
        /// <summary>
        /// The sync-loss warning text is fetched on demand. The getter has no knowledge of any
        /// threshold value, and any check against one happens in the calling code.
        /// </summary>
        public static string frmSynclossThresholdWarningMsg {
            get {
                return ResourceManager.GetString("frmSynclossThresholdWarningMsg", resourceCulture);
            }
        }
        
        /// <summary>
        /// The keys containing 2000 form their own group, apart from the plain frmTxPowerStatusTxt
        /// keys further down. Both groups have a grpTxPowerLimits entry.
        /// </summary>
        public static string frmTxPowerStatus2000Title {
            get {
                return ResourceManager.GetString("frmTxPowerStatus2000Title", resourceCulture);
            }
        }
        
        public static string frmTxPowerStatus2000Txt_clmMaxTxPower {
            get {
                return ResourceManager.GetString("frmTxPowerStatus2000Txt_clmMaxTxPower", resourceCulture);
            }
        }
        
        /// <summary>
        /// This limits-group label belongs to the 2000 set. Changing its resource text does not
        /// affect frmTxPowerStatusTxt_grpTxPowerLimits, and the reverse is also true.
        /// </summary>
        public static string frmTxPowerStatus2000Txt_grpTxPowerLimits {
            get {
                return ResourceManager.GetString("frmTxPowerStatus2000Txt_grpTxPowerLimits", resourceCulture);
            }
        }
        
        /// <summary>
        /// The dual-stream and single-stream labels are two separate keys, so each can be localized
        /// independently.
        /// </summary>
        public static string frmTxPowerStatus2000Txt_lblDualStream {
            get {
                return ResourceManager.GetString("frmTxPowerStatus2000Txt_lblDualStream", resourceCulture);
            }
        }
        
        public static string frmTxPowerStatus2000Txt_lblSingleStream {
            get {
                return ResourceManager.GetString("frmTxPowerStatus2000Txt_lblSingleStream", resourceCulture);
            }
        }
        
        /// <summary>
        /// This is the counterpart of the 2000 limits label. It has its own key, so the two
        /// captions can differ per culture.
        /// </summary>
        public static string frmTxPowerStatusTxt_grpTxPowerLimits {
            get {
                return ResourceManager.GetString("frmTxPowerStatusTxt_grpTxPowerLimits", resourceCulture);
            }
        }
        
        /// <summary>
        /// Like the rest, this message is fetched with resourceCulture at the moment of the read.
        /// It is not captured when the class is first used.
        /// </summary>
        public static string frmTxPowerStatusTxt_lblLessMsg {
            get {
                return ResourceManager.GetString("frmTxPowerStatusTxt_lblLessMsg", resourceCulture);
            }
        }
        
        /// <summary>
        /// FtaChangeBandRequired and FtaNotSupportedBand are looked up independently. Nothing here
        /// chooses between them; the caller picks which one to show.
        /// </summary>
        public static string FtaChangeBandRequired {
            get {
                return ResourceManager.GetString("FtaChangeBandRequired", resourceCulture);
            }
        }
        
        public static string FtaNotSupportedBand {
            get {
                return ResourceManager.GetString("FtaNotSupportedBand", resourceCulture);
            }
        }
        
        /// <summary>
        /// Three FTP failure texts follow, each with its own key. This getter only returns text and
        /// has no part in the FTP transfer itself.
        /// </summary>
        public static string FtpDownloadFailed {
            get {
                return ResourceManager.GetString("FtpDownloadFailed", resourceCulture);
            }
        }
        
        public static string FtpFailedPortOrFirewall {
            get {
                return ResourceManager.GetString("FtpFailedPortOrFirewall", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key literal matches the property name character for character, Ureachable included.
        /// The lookup needs that exact sequence, so neither side can be edited alone.
        /// </summary>
        public static string FtpServerFileSystemUreachable {
            get {
                return ResourceManager.GetString("FtpServerFileSystemUreachable", resourceCulture);
            }
        }
        
        /// <summary>
        /// If this text is assigned to a .NET FileDialog.Filter, it must consist of
        /// description|pattern pairs separated by bars. Otherwise setting Filter throws
        /// ArgumentException, and this getter performs no such check.
        /// </summary>
        public static string FullBackupFileFilter {
            get {
                return ResourceManager.GetString("FullBackupFileFilter", resourceCulture);
            }
        }
        
        /// <summary>
        /// Gen4AssuredAllocation, Gen4BestEffort and Gen4UndefinedServiceType are three fixed
        /// labels. Any mapping from a service type value to one of them lives outside this getter.
        /// </summary>
        public static string Gen4AssuredAllocation {
            get {
                return ResourceManager.GetString("Gen4AssuredAllocation", resourceCulture);
            }
        }
        
        public static string Gen4BestEffort {
            get {
                return ResourceManager.GetString("Gen4BestEffort", resourceCulture);
            }
        }
        
        public static string Gen4UndefinedServiceType {
            get {
                return ResourceManager.GetString("Gen4UndefinedServiceType", resourceCulture);
            }
        }
        
        /// <summary>
        /// The three upgrade-compatibility warnings are distinct keys. The plain one, the one shown
        /// before starting, and the one mentioning connectivity can each be worded differently.
        /// </summary>
        public static string Gen4UpgradeCompatibilityWarning {
            get {
                return ResourceManager.GetString("Gen4UpgradeCompatibilityWarning", resourceCulture);
            }
        }
        
        /// <summary>
        /// The key literal ends in Upgarde, matching the property name. The lookup relies on that
        /// exact spelling.
        /// </summary>
        public static string Gen4UpgradeCompatibilityWarningBeforeStartUpgarde {
            get {
                return ResourceManager.GetString("Gen4UpgradeCompatibilityWarningBeforeStartUpgarde", resourceCulture);
            }
        }
        
        public static string Gen4UpgradeCompatibilityWarningWithConnectivity {
            get {
                return ResourceManager.GetString("Gen4UpgradeCompatibilityWarningWithConnectivity", resourceCulture);
            }
        }
        
        /// <summary>
        /// A button label and a menu label for file restore exist as separate keys,
        /// genButtonFileRestore here and genMenuFileRestore below. They can therefore be worded
        /// differently.
        /// </summary>
        public static string genButtonFileRestore {
            get {
                return ResourceManager.GetString("genButtonFileRestore", resourceCulture);
            }
        }
        
        public static string genCommunity {
            get {
                return ResourceManager.GetString("genCommunity", resourceCulture);
            }
        }
        
        /// <summary>
        /// genDateTime returns a resource string, not a formatted date. Any date value the caller
        /// shows is formatted elsewhere, and this text does not change with the clock.
        /// </summary>
        public static string genDateTime {
            get {
                return ResourceManager.GetString("genDateTime", resourceCulture);
            }
        }
        
        public static string genFrequencyLbl {
            get {
                return ResourceManager.GetString("genFrequencyLbl", resourceCulture);
            }
        }
        
        public static string genHelpText {
            get {
                return ResourceManager.GetString("genHelpText", resourceCulture);
            }
        }
        
        /// <summary>
        /// Configuration, file and full restore each have a menu key. They are three lookups with
        /// no shared text between them.
        /// </summary>
        public static string genMenuConfigurationRestore {
            get {
                return ResourceManager.GetString("genMenuConfigurationRestore", resourceCulture);
            }
        }
        
        public static string genMenuFileRestore {
            get {
                return ResourceManager.GetString("genMenuFileRestore", resourceCulture);
            }
        }
        
        public static string genMenuFullRestore {
            get {
                return ResourceManager.GetString("genMenuFullRestore", resourceCulture);
            }
        }
        
        /// <summary>
        /// The ATDD-related messages are fetched one key at a time. The conflict, change and
        /// out-of-limits variants stay separate entries so each can carry its own wording.
        /// </summary>
        public static string genMsg_AntennaAtddChange_Conflict {
            get {
                return ResourceManager.GetString("genMsg_AntennaAtddChange_Conflict", resourceCulture);
            }
        }
        
        /// <summary>
        /// Both ATDD_CHANGED keys, TO_NOT_STDD and TO_STDD, are plain lookups. The getter does not
        /// inspect any mode; the caller selects the property that fits.
        /// </summary>
        public static string genMsg_ATDD_CHANGED_TO_NOT_STDD {
            get {
                return ResourceManager.GetString("genMsg_ATDD_CHANGED_TO_NOT_STDD", resourceCulture);
            }
        }
        
        public static string genMsg_ATDD_CHANGED_TO_STDD {
            get {
                return ResourceManager.GetString("genMsg_ATDD_CHANGED_TO_STDD", resourceCulture);
            }
        }
        
        public static string genMsg_ATDD_DESIRED_ADJUSTMENT {
            get {
                return ResourceManager.GetString("genMsg_ATDD_DESIRED_ADJUSTMENT", resourceCulture);
            }
        }
        
        /// <summary>
        /// The FatddToFatdd and StddToFatdd out-of-limits texts are separate entries. Any limit
        /// values they mention come from the resource text, not from this code.
        /// </summary>
        public static string genMsg_AtddChange_FatddToFatddOutOfLimits {
            get {
                return ResourceManager.GetString("genMsg_AtddChange_FatddToFatddOutOfLimits", resourceCulture);
            }
        }
        
        public static string genMsg_AtddChange_StddToFatddOutOfLimits {
            get {
                return ResourceManager.GetString("genMsg_AtddChange_StddToFatddOutOfLimits", resourceCulture);
            }
        }
        
        public static string genMsg_AutoCaption {
            get {
                return ResourceManager.GetString("genMsg_AutoCaption", resourceCulture);
            }
        }
        
        /// <summary>
        /// BridgeRange and HubRange further down are distinct keys, so the two range messages can
        /// be localized apart.
        /// </summary>
        public static string genMsg_BridgeRange {
            get {
                return ResourceManager.GetString("genMsg_BridgeRange", resourceCulture);
            }
        }
        
        /// <summary>
        /// The four Brs-notation messages differ in key only. ChangeTo20MHzAtBrsNotation and
        /// ChangeToBrsNotation20MHz are separate entries despite their similar names.
        /// </summary>
        public static string genMsg_ChangeTo20MHzAtBrsNotation {
            get {
                return ResourceManager.GetString("genMsg_ChangeTo20MHzAtBrsNotation", resourceCulture);
            }
        }
        
        public static string genMsg_ChangeToBrsNotation {
            get {
                return ResourceManager.GetString("genMsg_ChangeToBrsNotation", resourceCulture);
            }
        }
        
        public static string genMsg_ChangeToBrsNotation20MHz {
            get {
                return ResourceManager.GetString("genMsg_ChangeToBrsNotation20MHz", resourceCulture);
            }
        }
        
        public static string genMsg_ChangeToNonBrsNotation {
            get {
                return ResourceManager.GetString("genMsg_ChangeToNonBrsNotation", resourceCulture);
            }
        }
        
        /// <summary>
        /// genMsg_completed, genMsg_inProcess and genMsg_inProcessOnSite are independent lookups.
        /// Switching from an in-process text to the completed one means reading a different
        /// property.
        /// </summary>
        public static string genMsg_completed {
            get {
                return ResourceManager.GetString("genMsg_completed", resourceCulture);
            }
        }
        
        /// <summary>
        /// The four DIVERSITY keys each return their own message. The getter neither knows nor
        /// checks the antenna setup being described.
        /// </summary>
        public static string genMsg_DIVERSITY_CONFIGURATION {
            get {
                return ResourceManager.GetString("genMsg_DIVERSITY_CONFIGURATION", resourceCulture);
            }
        }
        
        public static string genMsg_DIVERSITY_INSTALLATION {
            get {
                return ResourceManager.GetString("genMsg_DIVERSITY_INSTALLATION", resourceCulture);
            }
        }
        
        public static string genMsg_DIVERSITY_TO_DIVERSITY {
            get {
                return ResourceManager.GetString("genMsg_DIVERSITY_TO_DIVERSITY", resourceCulture);
            }
        }
        
        public static string genMsg_DIVERSITY_TO_MIMO {
            get {
                return ResourceManager.GetString("genMsg_DIVERSITY_TO_MIMO", resourceCulture);
            }
        }
        
        /// <summary>
        /// The menu, tooltip, message and set-failed texts for estimated throughput are four keys.
        /// Several of them use the spelling Throuhput, which must stay as written to match their
        /// entries.
        /// </summary>
        public static string genMsg_estimatedThroughputMenu {
            get {
                return ResourceManager.GetString("genMsg_estimatedThroughputMenu", resourceCulture);
            }
        }
        
        public static string genMsg_estimatedThrouhputTooltip {
            get {
                return ResourceManager.GetString("genMsg_estimatedThrouhputTooltip", resourceCulture);
            }
        }
        
        public static string genMsg_estimateThrouhputMessage {
            get {
                return ResourceManager.GetString("genMsg_estimateThrouhputMessage", resourceCulture);
            }
        }
        
        public static string genMsg_estimateThrouhputSetFailed {
            get {
                return ResourceManager.GetString("genMsg_estimateThrouhputSetFailed", resourceCulture);
            }
        }
        
        public static string genMsg_ETBE_Eval {
            get {
                return ResourceManager.GetString("genMsg_ETBE_Eval", resourceCulture);
            }
        }
        
        public static string genMsg_HubRange {
            get {
                return ResourceManager.GetString("genMsg_HubRange", resourceCulture);
            }
        }
        
        /// <summary>
        /// This is another single-key lookup. The result does not depend on whether any detection
        /// is actually enabled, since the getter reads no state apart from resourceCulture.
        /// </summary>
        public static string genMsg_IduDetectionDisabled {
            get {
                return ResourceManager.GetString("genMsg_IduDetectionDisabled", resourceCulture);
            }
        }
        
        public static string genMsg_IF_ADJUST_VALUES {
            get {
                return ResourceManager.GetString("genMsg_IF_ADJUST_VALUES", resourceCulture);
            }
        }
        
        /// <summary>
        /// genMsg_IF_CONTINUE, genMsg_IfProceed and genMsg_IfSurePrefix1 are separate prompts with
        /// different letter case in their keys. Each literal has to match its entry exactly.
        /// </summary>
        public static string genMsg_IF_CONTINUE {
            get {
                return ResourceManager.GetString("genMsg_IF_CONTINUE", resourceCulture);
            }
        }
        
        public static string genMsg_IfProceed {
            get {
                return ResourceManager.GetString("genMsg_IfProceed", resourceCulture);
            }
        }
        
        public static string genMsg_IfSurePrefix1 {
            get {
                return ResourceManager.GetString("genMsg_IfSurePrefix1", resourceCulture);
            }
        }
        
        public static string genMsg_IN_BROADCAST_UNSUPPORTED {
            get {
                return ResourceManager.GetString("genMsg_IN_BROADCAST_UNSUPPORTED", resourceCulture);
            }
        }
        
        public static string genMsg_inProcess {
            get {
                return ResourceManager.GetString("genMsg_inProcess", resourceCulture);
            }
        }
        
        public static string genMsg_inProcessOnSite {
            get {
                return ResourceManager.GetString("genMsg_inProcessOnSite", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Installer, Observer, Operator and ReadOnly captions are four keys. Choosing the
        /// caption for a given access level is left to the caller.
        /// </summary>
        public static string genMsg_InstallerCaption {
            get {
                return ResourceManager.GetString("genMsg_InstallerCaption", resourceCulture);
            }
        }
        
        /// <summary>
        /// The invalid-backup-version and invalid-restore-release messages are fetched the same way
        /// as the rest. No version comparison happens here.
        /// </summary>
        public static string genMsg_InvalidBackupVersion {
            get {
                return ResourceManager.GetString("genMsg_InvalidBackupVersion", resourceCulture);
            }
        }
        
        public static string genMsg_InvalidRestoreRelease {
            get {
                return ResourceManager.GetString("genMsg_InvalidRestoreRelease", resourceCulture);
            }
        }
        
        public static string genMsg_InvalidValue {
            get {
                return ResourceManager.GetString("genMsg_InvalidValue", resourceCulture);
            }
        }
        
        public static string genMsg_LinkStateInactive {
            get {
                return ResourceManager.GetString("genMsg_LinkStateInactive", resourceCulture);
            }
        }
        
        public static string genMsg_LinkStateIncompatibleIDU {
            get {
                return ResourceManager.GetString("genMsg_LinkStateIncompatibleIDU", resourceCulture);
            }
        }
        
        /// <summary>
        /// The local, network and remote preference labels are three separate lookups in uppercase
        /// key form, and each literal must match its entry's case.
        /// </summary>
        public static string genMsg_LOCAL_PREFERENCES {
            get {
                return ResourceManager.GetString("genMsg_LOCAL_PREFERENCES", resourceCulture);
            }
        }
        
        public static string genMsg_MANUAL_STR {
            get {
                return ResourceManager.GetString("genMsg_MANUAL_STR", resourceCulture);
            }
        }
        
        public static string genMsg_NETWORK_PREFERENCES {
            get {
                return ResourceManager.GetString("genMsg_NETWORK_PREFERENCES", resourceCulture);
            }
        }
        
        /// <summary>
        /// NewVersion and NewVersionShort are distinct entries. A shorter form is not derived from
        /// the longer text here; each is stored on its own.
        /// </summary>
        public static string genMsg_NewVersion {
            get {
                return ResourceManager.GetString("genMsg_NewVersion", resourceCulture);
            }
        }
        
        public static string genMsg_NewVersionShort {
            get {
                return ResourceManager.GetString("genMsg_NewVersionShort", resourceCulture);
            }
        }
        
        public static string genMsg_NoAvailableChannels {
            get {
                return ResourceManager.GetString("genMsg_NoAvailableChannels", resourceCulture);
            }
        }
        
        /// <summary>
        /// genMsg_NoServices and genMsg_ServicesPreventConfig are unrelated lookups. Neither getter
        /// counts services; it only returns text.
        /// </summary>
        public static string genMsg_NoServices {
            get {
                return ResourceManager.GetString("genMsg_NoServices", resourceCulture);
            }
        }
        
        public static string genMsg_ObserverCaption {
            get {
                return ResourceManager.GetString("genMsg_ObserverCaption", resourceCulture);
            }
        }
        
        public static string genMsg_OperatorCaption {
            get {
                return ResourceManager.GetString("genMsg_OperatorCaption", resourceCulture);
            }
        }
        
        public static string genMsg_ReadOnlyCaption {
            get {
                return ResourceManager.GetString("genMsg_ReadOnlyCaption", resourceCulture);
            }
        }
        
        public static string genMsg_REMOTE_PREFERENCES {
            get {
                return ResourceManager.GetString("genMsg_REMOTE_PREFERENCES", resourceCulture);
            }
        }
        
        public static string genMsg_ResetSites {
            get {
                return ResourceManager.GetString("genMsg_ResetSites", resourceCulture);
            }
        }
        
        public static string genMsg_RFP_E_TOOLTIP {
            get {
                return ResourceManager.GetString("genMsg_RFP_E_TOOLTIP", resourceCulture);
            }
        }
        
        public static string genMsg_SerialNumberEmpty {
            get {
                return ResourceManager.GetString("genMsg_SerialNumberEmpty", resourceCulture);
            }
        }
        
        public static string genMsg_ServicesPreventConfig {
            get {
                return ResourceManager.GetString("genMsg_ServicesPreventConfig", resourceCulture);
            }
        }
        
        /// <summary>
        /// The set-failed, status-failed and status-succeeded texts are separate keys. A caller
        /// reporting an outcome must choose the matching property itself.
        /// </summary>
        public static string genMsg_SET_FAILED {
            get {
                return ResourceManager.GetString("genMsg_SET_FAILED", resourceCulture);
            }
        }
        
        public static string genMsg_SpectrumAnalysis {
            get {
                return ResourceManager.GetString("genMsg_SpectrumAnalysis", resourceCulture);
            }
        }
        
        public static string genMsg_StatusFailed {
            get {
                return ResourceManager.GetString("genMsg_StatusFailed", resourceCulture);
            }
        }
        
        public static string genMsg_StatusSucceeded {
            get {
                return ResourceManager.GetString("genMsg_StatusSucceeded", resourceCulture);
            }
        }
        
        /// <summary>
        /// The TDM messages that follow are independent entries. The three UNAVAILABLE_DUE keys
        /// each give their own reason text, and none is built from another.
        /// </summary>
        public static string genMsg_TDM_DESIRED_ADJUSTMENT {
            get {
                return ResourceManager.GetString("genMsg_TDM_DESIRED_ADJUSTMENT", resourceCulture);
            }
        }
        
        public static string genMsg_TDM_UNAVAILABLE_DUE_ATDD {
            get {
                return ResourceManager.GetString("genMsg_TDM_UNAVAILABLE_DUE_ATDD", resourceCulture);
            }
        }
        
        public static string genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSC {
            get {
                return ResourceManager.GetString("genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSC", resourceCulture);
            }
        }
        
        public static string genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSM {
            get {
                return ResourceManager.GetString("genMsg_TDM_UNAVAILABLE_DUE_HSS_FOR_HSM", resourceCulture);
            }
        }
        
        public static string genMsg_TDM_UNAVAILABLE_DUE_THROUGHPUT {
            get {
                return ResourceManager.GetString("genMsg_TDM_UNAVAILABLE_DUE_THROUGHPUT", resourceCulture);
            }
        }
        
        public static string genMsg_TdmJBPreventConfig {
            get {
                return ResourceManager.GetString("genMsg_TdmJBPreventConfig", resourceCulture);
            }
        }
        
        /// <summary>
        /// The jitter-buffer warning and the TdmJBPreventConfig message are two keys. This getter
        /// carries no buffer value, so any number shown comes from the resource text.
        /// </summary>
        public static string genMsg_TdmJitterBufferWarning {
            get {
                return ResourceManager.GetString("genMsg_TdmJitterBufferWarning", resourceCulture);
            }
        }
        
        /// <summary>
        /// The numbers in the trap keys are part of the key text only. trap100 sits between trap10
        /// and trap11 because the names sort as strings, and no numeric range is implied.
        /// </summary>
        public static string genMsg_trap10 {
            get {
                return ResourceManager.GetString("genMsg_trap10", resourceCulture);
            }
        }
        
        public static string genMsg_trap100 {
            get {
                return ResourceManager.GetString("genMsg_trap100", resourceCulture);
            }
        }
        
        public static string genMsg_trap11 {
            get {
                return ResourceManager.GetString("genMsg_trap11", resourceCulture);
            }
        }
        
        public static string genMsg_trap12 {
            get {
                return ResourceManager.GetString("genMsg_trap12", resourceCulture);
            }
        }
        
        public static string genMsg_trap30 {
            get {
                return ResourceManager.GetString("genMsg_trap30", resourceCulture);
            }
        }
        
        /// <summary>
        /// trap30, trap31 and trap32 are three entries. A trap number that has no property here has
        /// no text available through this class.
        /// </summary>
        public static string genMsg_trap31 {
            get {
                return ResourceManager.GetString("genMsg_trap31", resourceCulture);
            }
        }
        
        public static string genMsg_trap32 {
            get {
                return ResourceManager.GetString("genMsg_trap32", resourceCulture);
            }
        }
        
        public static string genMsg_trap50 {
            get {
                return ResourceManager.GetString("genMsg_trap50", resourceCulture);
            }
        }
        
        public static string genMsg_trap51 {
            get {
                return ResourceManager.GetString("genMsg_trap51", resourceCulture);
            }
        }
        
        public static string genMsg_UnrecognizedProduct {
            get {
                return ResourceManager.GetString("genMsg_UnrecognizedProduct", resourceCulture);
            }
        }
        
        /// <summary>
        /// The unsupported-due-limited and unsupported-with-proxy texts are separate keys. The
        /// conditions they describe are not checked in this getter.
        /// </summary>
        public static string genMsg_UNSUPPORTED_DUE_LIMITED {
            get {
                return ResourceManager.GetString("genMsg_UNSUPPORTED_DUE_LIMITED", resourceCulture);
            }
        }
        
        public static string genMsg_UNSUPPORTED_WITH_PROXY {
            get {
                return ResourceManager.GetString("genMsg_UNSUPPORTED_WITH_PROXY", resourceCulture);
            }
        }
        
        public static string genMsg_UPGRADE_MNG_RECOMMENDED {
            get {
                return ResourceManager.GetString("genMsg_UPGRADE_MNG_RECOMMENDED", resourceCulture);
            }
        }
        
        /// <summary>
        /// V1Caption and V3Caption are two entries; the names contain no V2 key, so only these two
        /// captions can be read from this class.
        /// </summary>
        public static string genMsg_V1Caption {
            get {
                return ResourceManager.GetString("genMsg_V1Caption", resourceCulture);
            }
        }
        
        public static string genMsg_V3Caption {
            get {
                return ResourceManager.GetString("genMsg_V3Caption", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxAskClearLog {
            get {
                return ResourceManager.GetString("genMsg_WmuxAskClearLog", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBroadcast {
            get {
                return ResourceManager.GetString("genMsg_WmuxBroadcast", resourceCulture);
            }
        }
        
        /// <summary>
        /// The BTF keys share the genMsg_WmuxBTF prefix but are looked up individually. RESET and
        /// RESET_WithQuestion are two separate texts, not one string with a suffix added.
        /// </summary>
        public static string genMsg_WmuxBTF_CAPTION {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_CAPTION", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_IP_ZERO {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_IP_ZERO", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_RESET {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_RESET", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_RESET_WithQuestion {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_RESET_WithQuestion", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_WAIT_NOT_FINISHED {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_WAIT_NOT_FINISHED", resourceCulture);
            }
        }
        
        /// <summary>
        /// WARNING1 to WARNING3 are three numbered entries. Adding a fourth would require both a
        /// new property and a new resource entry.
        /// </summary>
        public static string genMsg_WmuxBTF_WARNING1 {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_WARNING1", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_WARNING2 {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_WARNING2", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxBTF_WARNING3 {
            get {
                return ResourceManager.GetString("genMsg_WmuxBTF_WARNING3", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxCEMChanges {
            get {
                return ResourceManager.GetString("genMsg_WmuxCEMChanges", resourceCulture);
            }
        }
        
        /// <summary>
        /// The connection-available, unreachable and failed texts are fetched on demand. None of
        /// these getters tests any connection.
        /// </summary>
        public static string genMsg_WmuxConnectionAvailable {
            get {
                return ResourceManager.GetString("genMsg_WmuxConnectionAvailable", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxConnectionUnreachable {
            get {
                return ResourceManager.GetString("genMsg_WmuxConnectionUnreachable", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxConnFail {
            get {
                return ResourceManager.GetString("genMsg_WmuxConnFail", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnknown {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnknown", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachable {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachable", resourceCulture);
            }
        }
        
        /// <summary>
        /// Hints1 through Hints8 are eight separate keys. A caller that shows them all reads each
        /// property in turn, and skipping a number skips that hint.
        /// </summary>
        public static string genMsg_WmuxDeviceUnreachableHints1 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints1", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints2 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints2", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints3 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints3", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints4 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints4", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints5 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints5", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints6 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints6", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints7 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints7", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxDeviceUnreachableHints8 {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceUnreachableHints8", resourceCulture);
            }
        }
        
        /// <summary>
        /// This text, like every property here, changes with resourceCulture but stays fixed for
        /// any given culture and resource set.
        /// </summary>
        public static string genMsg_WmuxDeviceW2K {
            get {
                return ResourceManager.GetString("genMsg_WmuxDeviceW2K", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxEthernetOnly {
            get {
                return ResourceManager.GetString("genMsg_WmuxEthernetOnly", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxFail2Save {
            get {
                return ResourceManager.GetString("genMsg_WmuxFail2Save", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxFullCompatibility {
            get {
                return ResourceManager.GetString("genMsg_WmuxFullCompatibility", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInactive {
            get {
                return ResourceManager.GetString("genMsg_WmuxInactive", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxIntervalRange {
            get {
                return ResourceManager.GetString("genMsg_WmuxIntervalRange", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidGateWayAndIp {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidGateWayAndIp", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidPasswordRetry {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidPasswordRetry", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidrangeIP {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidrangeIP", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidRangeOnes {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidRangeOnes", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidSubNetAllOnes {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidSubNetAllOnes", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxInvalidSubNetZeros {
            get {
                return ResourceManager.GetString("genMsg_WmuxInvalidSubNetZeros", resourceCulture);
            }
        }
        
        /// <summary>
        /// The LAN mode labels pair each speed with FD and HD variants, each its own key. A caller
        /// maps a reported mode to one of these properties.
        /// </summary>
        public static string genMsg_WmuxLAN10_FD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN10_FD", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLAN10_HD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN10_HD", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLAN100_FD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN100_FD", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLAN100_HD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN100_HD", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLAN1G_FD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN1G_FD", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLAN1G_HD {
            get {
                return ResourceManager.GetString("genMsg_WmuxLAN1G_HD", resourceCulture);
            }
        }
        
        /// <summary>
        /// AutoDetect and AutoSense are two separate entries, so their wording can differ even
        /// where a caller treats them alike.
        /// </summary>
        public static string genMsg_WmuxLANAutoDetect {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANAutoDetect", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLANAutoSense {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANAutoSense", resourceCulture);
            }
        }
        
        /// <summary>
        /// The three LAN-disabled keys, the plain one and the Data and Poe variants, are
        /// independent. Editing one text leaves the others as they are.
        /// </summary>
        public static string genMsg_WmuxLANDisabled {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANDisabled", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLANDisabledData {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANDisabledData", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLANDisabledPoe {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANDisabledPoe", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLANNoAction {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANNoAction", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLANNotConnected {
            get {
                return ResourceManager.GetString("genMsg_WmuxLANNotConnected", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLinkBudgetCalculator {
            get {
                return ResourceManager.GetString("genMsg_WmuxLinkBudgetCalculator", resourceCulture);
            }
        }
        
        /// <summary>
        /// The LS keys are looked up one by one. Active, Down, Inactive, Install and their
        /// compatibility variants each return their own text.
        /// </summary>
        public static string genMsg_WmuxLSActive {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSActive", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSActiveRestrictedComp {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSActiveRestrictedComp", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSActiveSUComp {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSActiveSUComp", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSBITFailed {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSBITFailed", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSDown {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSDown", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSInactive {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInactive", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSIncompatibleIDU {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSIncompatibleIDU", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSInstall {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInstall", resourceCulture);
            }
        }
        
        /// <summary>
        /// The Install key has NOComp and RestrictedComp forms, and the Active key has
        /// RestrictedComp and SUComp forms. Each is a full key, not a suffix joined at run time.
        /// </summary>
        public static string genMsg_WmuxLSInstallNOComp {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInstallNOComp", resourceCulture);
            }
        }
        
        public static string genMsg_WmuxLSInstallRestrictedComp {
            get {
                return ResourceManager.GetString("genMsg_WmuxLSInstallRestrictedComp", resourceCulture);
            }
        }
        
        /// <summary>File-dialog filter of the configuration backup files (011 frmCnfgMilRTGSS).</summary>
        public static string frmCnfgMilRTMsg_FiltersForBackupFiles {
            // If assigned to a FileDialog.Filter, this text must be made of description|pattern
            // pairs separated by bars. A malformed entry makes the Filter setter throw
            // ArgumentException, because nothing here validates it.
            get {
                return ResourceManager.GetString("frmCnfgMilRTMsg_FiltersForBackupFiles", resourceCulture);
            }
        }
            /// <summary>016: highest MIR (kbps) the sector offers.</summary>
        public static string MaxMirDownLink250 {
            // The value comes back as a string. A caller that needs a number must parse it, and
            // int.Parse would throw FormatException if the resource text were not numeric.
            get {
                return ResourceManager.GetString("MaxMirDownLink250", resourceCulture);
            }
        }
        
        /// <summary>016: highest MIR (kbps) the sector offers.</summary>
        public static string MaxMirDownLink100 {
            // This is a separate key from MaxMirDownLink250. Each of the four MaxMir values can
            // hold a different number for each culture.
            get {
                return ResourceManager.GetString("MaxMirDownLink100", resourceCulture);
            }
        }
        
        /// <summary>016: highest MIR (kbps) the sector offers.</summary>
        public static string MaxMirUpLink250 {
            // If the entry were missing, GetString on the standard resource manager would return
            // null. int.Parse(null) then throws ArgumentNullException, so any parsing caller
            // depends on the entry being present.
            get {
                return ResourceManager.GetString("MaxMirUpLink250", resourceCulture);
            }
        }
        
        /// <summary>016: highest MIR (kbps) the sector offers.</summary>
        public static string MaxMirUpLink100 {
            // This is the last of the four MaxMir keys, read the same way as the others. Its value
            // is used only as text unless a caller converts it.
            get {
                return ResourceManager.GetString("MaxMirUpLink100", resourceCulture);
            }
        }
        
        /// <summary>016: title of the activation wizard ({0}: the unit).</summary>
        public static string wizardTxtHeader {
            // The text comes back with its placeholder unfilled. string.Format with one argument
            // works for {0}, but if the resource text contained {1} the call would throw
            // FormatException.
            get {
                return ResourceManager.GetString("wizardTxtHeader", resourceCulture);
            }
        }
        
}
}
