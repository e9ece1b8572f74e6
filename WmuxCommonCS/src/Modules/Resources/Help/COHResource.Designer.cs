namespace WmuxCommonCS.Modules.Resources.Help {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class COHResource {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal COHResource() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("WmuxCommonCS.Modules.Resources.Help.COHResource", typeof(COHResource).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string CPagePanelAntennaGain2000 {
            get {
                return ResourceManager.GetString("CPagePanelAntennaGain2000", resourceCulture);
            }
        }
        
        internal static string CPagePanelHSS {
            get {
                return ResourceManager.GetString("CPagePanelHSS", resourceCulture);
            }
        }
        
        internal static string CPagePanelHssEthernet {
            get {
                return ResourceManager.GetString("CPagePanelHssEthernet", resourceCulture);
            }
        }
        
        internal static string CPagePanelTDMParameters {
            get {
                return ResourceManager.GetString("CPagePanelTDMParameters", resourceCulture);
            }
        }
        
        internal static string gbSNMPParams {
            get {
                return ResourceManager.GetString("gbSNMPParams", resourceCulture);
            }
        }
        
        internal static string grLinkMode {
            get {
                return ResourceManager.GetString("grLinkMode", resourceCulture);
            }
        }
        
        internal static string grpAdvanced {
            get {
                return ResourceManager.GetString("grpAdvanced", resourceCulture);
            }
        }
        
        internal static string grpCheckUpdates {
            get {
                return ResourceManager.GetString("grpCheckUpdates", resourceCulture);
            }
        }
        
        internal static string grpConnections {
            get {
                return ResourceManager.GetString("grpConnections", resourceCulture);
            }
        }
        
        internal static string grpGSU {
            get {
                return ResourceManager.GetString("grpGSU", resourceCulture);
            }
        }
        
        internal static string grPhase {
            get {
                return ResourceManager.GetString("grPhase", resourceCulture);
            }
        }
        
        internal static string grpHSSRFPStatus {
            get {
                return ResourceManager.GetString("grpHSSRFPStatus", resourceCulture);
            }
        }
        
        internal static string grpLanguage {
            get {
                return ResourceManager.GetString("grpLanguage", resourceCulture);
            }
        }
        
        internal static string grpRingAdvanced {
            get {
                return ResourceManager.GetString("grpRingAdvanced", resourceCulture);
            }
        }
        
        internal static string grpVlanConfiguration {
            get {
                return ResourceManager.GetString("grpVlanConfiguration", resourceCulture);
            }
        }
        
        internal static string grRingID {
            get {
                return ResourceManager.GetString("grRingID", resourceCulture);
            }
        }
        
        internal static string nonFocus {
            get {
                return ResourceManager.GetString("nonFocus", resourceCulture);
            }
        }
        
        internal static string pnlAdvancedOperations {
            get {
                return ResourceManager.GetString("pnlAdvancedOperations", resourceCulture);
            }
        }
        
        internal static string pnlAir {
            get {
                return ResourceManager.GetString("pnlAir", resourceCulture);
            }
        }
        
        internal static string pnlAir2000 {
            get {
                return ResourceManager.GetString("pnlAir2000", resourceCulture);
            }
        }
        
        internal static string pnlAntennaSite2000 {
            get {
                return ResourceManager.GetString("pnlAntennaSite2000", resourceCulture);
            }
        }
        
        internal static string pnlAtddControl {
            get {
                return ResourceManager.GetString("pnlAtddControl", resourceCulture);
            }
        }
        
        internal static string pnlAtddControlGss {
            get {
                return ResourceManager.GetString("pnlAtddControlGss", resourceCulture);
            }
        }
        
        internal static string pnlChannels {
            get {
                return ResourceManager.GetString("pnlChannels", resourceCulture);
            }
        }
        
        internal static string pnlCommunitySite {
            get {
                return ResourceManager.GetString("pnlCommunitySite", resourceCulture);
            }
        }
        
        internal static string pnlDateTimeSite {
            get {
                return ResourceManager.GetString("pnlDateTimeSite", resourceCulture);
            }
        }
        
        internal static string pnlEAI {
            get {
                return ResourceManager.GetString("pnlEAI", resourceCulture);
            }
        }
        
        internal static string pnlEthServices {
            get {
                return ResourceManager.GetString("pnlEthServices", resourceCulture);
            }
        }
        
        internal static string pnlIDUDetectionMode {
            get {
                return ResourceManager.GetString("pnlIDUDetectionMode", resourceCulture);
            }
        }
        
        internal static string pnlODUMode {
            get {
                return ResourceManager.GetString("pnlODUMode", resourceCulture);
            }
        }
        
        internal static string pnlIpSite {
            get {
                return ResourceManager.GetString("pnlIpSite", resourceCulture);
            }
        }
        
        internal static string pnlLicenseKey {
            get {
                return ResourceManager.GetString("pnlLicenseKey", resourceCulture);
            }
        }
        
        internal static string pnlLineCode {
            get {
                return ResourceManager.GetString("pnlLineCode", resourceCulture);
            }
        }
        
        internal static string pnlLinkLockSite {
            get {
                return ResourceManager.GetString("pnlLinkLockSite", resourceCulture);
            }
        }
        
        internal static string pnlLinkPasswordSite {
            get {
                return ResourceManager.GetString("pnlLinkPasswordSite", resourceCulture);
            }
        }
        
        internal static string pnlMIR {
            get {
                return ResourceManager.GetString("pnlMIR", resourceCulture);
            }
        }
        
        internal static string pnlPrefEvents {
            get {
                return ResourceManager.GetString("pnlPrefEvents", resourceCulture);
            }
        }
        
        internal static string pnlProtocolSite {
            get {
                return ResourceManager.GetString("pnlProtocolSite", resourceCulture);
            }
        }
        
        internal static string pnlQoS {
            get {
                return ResourceManager.GetString("pnlQoS", resourceCulture);
            }
        }
        
        internal static string pnlRing {
            get {
                return ResourceManager.GetString("pnlRing", resourceCulture);
            }
        }
        
        internal static string pnlServiceWiz {
            get {
                return ResourceManager.GetString("pnlServiceWiz", resourceCulture);
            }
        }
        
        internal static string pnlStatus {
            get {
                return ResourceManager.GetString("pnlStatus", resourceCulture);
            }
        }
        
        internal static string pnlSystem {
            get {
                return ResourceManager.GetString("pnlSystem", resourceCulture);
            }
        }
        
        internal static string pnlSystemSite {
            get {
                return ResourceManager.GetString("pnlSystemSite", resourceCulture);
            }
        }
        
        internal static string pnlTdmJitterBuffer {
            get {
                return ResourceManager.GetString("pnlTdmJitterBuffer", resourceCulture);
            }
        }
        
        internal static string pnlTdmViewAMA {
            get {
                return ResourceManager.GetString("pnlTdmViewAMA", resourceCulture);
            }
        }
        
        internal static string pnlTdmViewARA {
            get {
                return ResourceManager.GetString("pnlTdmViewARA", resourceCulture);
            }
        }
        
        internal static string pnlTrapDestination {
            get {
                return ResourceManager.GetString("pnlTrapDestination", resourceCulture);
            }
        }
        
        internal static string pnlTxRatio {
            get {
                return ResourceManager.GetString("pnlTxRatio", resourceCulture);
            }
        }
        
        internal static string pnlTxRatioGss {
            get {
                return ResourceManager.GetString("pnlTxRatioGss", resourceCulture);
            }
        }
        
        internal static string pnlVlanSite {
            get {
                return ResourceManager.GetString("pnlVlanSite", resourceCulture);
            }
        }
        
        internal static string sbMain {
            get {
                return ResourceManager.GetString("sbMain", resourceCulture);
            }
        }
        
        internal static string tblPnlTDMService {
            get {
                return ResourceManager.GetString("tblPnlTDMService", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmActiveAlarms {
            get {
                return ResourceManager.GetString("SeltaVel000frmActiveAlarms", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmCommunity {
            get {
                return ResourceManager.GetString("SeltaVel000frmCommunity", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmHostIP {
            get {
                return ResourceManager.GetString("SeltaVel000frmHostIP", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmLoopback2000 {
            get {
                return ResourceManager.GetString("SeltaVel000frmLoopback2000", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmMDI {
            get {
                return ResourceManager.GetString("SeltaVel000frmMDI", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmPerformanceMonitor1000 {
            get {
                return ResourceManager.GetString("SeltaVel000frmPerformanceMonitor1000", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmPerformanceMonitor2000 {
            get {
                return ResourceManager.GetString("SeltaVel000frmPerformanceMonitor2000", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmThresholds1000 {
            get {
                return ResourceManager.GetString("SeltaVel000frmThresholds1000", resourceCulture);
            }
        }
        
        internal static string SeltaVel000frmThresholds2000 {
            get {
                return ResourceManager.GetString("SeltaVel000frmThresholds2000", resourceCulture);
            }
        }
        
        internal static string BrireNor000WinForm000frmSoftwareUpgradeMain {
            get {
                return ResourceManager.GetString("BrireNor000WinForm000frmSoftwareUpgradeMain", resourceCulture);
            }
        }
        
        internal static string BraveRo000Components000TrapViewer000ctlTrapsViewer {
            get {
                return ResourceManager.GetString("BraveRo000Components000TrapViewer000ctlTrapsViewer", resourceCulture);
            }
        }
        
        internal static string BraveRo000ctlGSSMonitor {
            get {
                return ResourceManager.GetString("BraveRo000ctlGSSMonitor", resourceCulture);
            }
        }
        
        internal static string BraveRo000ctlHotStanbyConfig {
            get {
                return ResourceManager.GetString("BraveRo000ctlHotStanbyConfig", resourceCulture);
            }
        }
        
        internal static string BraveRo000ctlVlanMembershipConfig {
            get {
                return ResourceManager.GetString("BraveRo000ctlVlanMembershipConfig", resourceCulture);
            }
        }
        
        internal static string BraveRo000ctlVlanTagConfig {
            get {
                return ResourceManager.GetString("BraveRo000ctlVlanTagConfig", resourceCulture);
            }
        }
        
        internal static string BraveRo000Forms000HSS000frmHSSConfiguration {
            get {
                return ResourceManager.GetString("BraveRo000Forms000HSS000frmHSSConfiguration", resourceCulture);
            }
        }
        
        internal static string BraveRo000Forms000HSS000HsmMonitorWindow {
            get {
                return ResourceManager.GetString("BraveRo000Forms000HSS000HsmMonitorWindow", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmComboConfig {
            get {
                return ResourceManager.GetString("BraveRo000frmComboConfig", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmGetDiagnostics {
            get {
                return ResourceManager.GetString("BraveRo000frmGetDiagnostics", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmHistoryEvents {
            get {
                return ResourceManager.GetString("BraveRo000frmHistoryEvents", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmOduVlanConfiguration {
            get {
                return ResourceManager.GetString("BraveRo000frmOduVlanConfiguration", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmPortConnection {
            get {
                return ResourceManager.GetString("BraveRo000frmPortConnection", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmPreferredChannels {
            get {
                return ResourceManager.GetString("BraveRo000frmPreferredChannels", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmQosConfig {
            get {
                return ResourceManager.GetString("BraveRo000frmQosConfig", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmSpectrumView {
            get {
                return ResourceManager.GetString("BraveRo000frmSpectrumView", resourceCulture);
            }
        }
        
        internal static string BraveRo000frmVLANConfiguration {
            get {
                return ResourceManager.GetString("BraveRo000frmVLANConfiguration", resourceCulture);
            }
        }
        
        internal static string WmuxWizard000frmAntenna2000 {
            get {
                return ResourceManager.GetString("WmuxWizard000frmAntenna2000", resourceCulture);
            }
        }
        
        internal static string WmuxWizard000frmServicesConfiguration {
            get {
                return ResourceManager.GetString("WmuxWizard000frmServicesConfiguration", resourceCulture);
            }
        }
        
        internal static string WmuxWizard000RadioViewCtrl {
            get {
                return ResourceManager.GetString("WmuxWizard000RadioViewCtrl", resourceCulture);
            }
        }
    }
}
