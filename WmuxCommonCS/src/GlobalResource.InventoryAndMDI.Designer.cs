namespace WmuxCommonCS {
    public partial class GlobalResource {
        
        public static string frmInventoryMsg_IPAddressList {
            get {
                return ResourceManager.GetString("frmInventoryMsg_IPAddressList", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_LinkInfo {
            get {
                return ResourceManager.GetString("frmInventoryMsg_LinkInfo", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_LinkInfoTitle {
            get {
                return ResourceManager.GetString("frmInventoryMsg_LinkInfoTitle", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_LongDate {
            get {
                return ResourceManager.GetString("frmInventoryMsg_LongDate", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_MachineName {
            get {
                return ResourceManager.GetString("frmInventoryMsg_MachineName", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Manufacturer {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Manufacturer", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Master {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Master", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_MaxWorkingSet {
            get {
                return ResourceManager.GetString("frmInventoryMsg_MaxWorkingSet", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_MinWorkingSet {
            get {
                return ResourceManager.GetString("frmInventoryMsg_MinWorkingSet", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_MIR {
            get {
                return ResourceManager.GetString("frmInventoryMsg_MIR", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Model {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Model", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_NA {
            get {
                return ResourceManager.GetString("frmInventoryMsg_NA", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_NMSInfo {
            get {
                return ResourceManager.GetString("frmInventoryMsg_NMSInfo", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_NumSeparator {
            get {
                return ResourceManager.GetString("frmInventoryMsg_NumSeparator", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_OPOParams {
            get {
                return ResourceManager.GetString("frmInventoryMsg_OPOParams", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_OPOStatus {
            get {
                return ResourceManager.GetString("frmInventoryMsg_OPOStatus", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_OsName {
            get {
                return ResourceManager.GetString("frmInventoryMsg_OsName", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_OSVersion {
            get {
                return ResourceManager.GetString("frmInventoryMsg_OSVersion", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Path {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Path", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_PCInformation {
            get {
                return ResourceManager.GetString("frmInventoryMsg_PCInformation", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_PeakVirtualMemorySize {
            get {
                return ResourceManager.GetString("frmInventoryMsg_PeakVirtualMemorySize", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_PM {
            get {
                return ResourceManager.GetString("frmInventoryMsg_PM", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ProcessCompleted {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ProcessCompleted", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ProcessDetails {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ProcessDetails", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Processing {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Processing", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ProcessInterrupted {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ProcessInterrupted", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Product {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Product", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ProductName {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ProductName", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ProductType {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ProductType", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Rate {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Rate", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_References {
            get {
                return ResourceManager.GetString("frmInventoryMsg_References", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Rfp {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Rfp", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_SaveLinkInfo {
            get {
                return ResourceManager.GetString("frmInventoryMsg_SaveLinkInfo", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_SelectNewFile {
            get {
                return ResourceManager.GetString("frmInventoryMsg_SelectNewFile", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ServicePack {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ServicePack", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ShortDate {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ShortDate", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_ShortTime {
            get {
                return ResourceManager.GetString("frmInventoryMsg_ShortTime", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Size {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Size", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_SizeXms {
            get {
                return ResourceManager.GetString("frmInventoryMsg_SizeXms", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Start {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Start", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Steps {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Steps", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Stop {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Stop", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_SysData {
            get {
                return ResourceManager.GetString("frmInventoryMsg_SysData", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_SystemType {
            get {
                return ResourceManager.GetString("frmInventoryMsg_SystemType", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_TdmJitterParams {
            get {
                return ResourceManager.GetString("frmInventoryMsg_TdmJitterParams", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_TotalPhysicalMemory {
            get {
                return ResourceManager.GetString("frmInventoryMsg_TotalPhysicalMemory", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_TxPowerParams {
            get {
                return ResourceManager.GetString("frmInventoryMsg_TxPowerParams", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_UsedFiles {
            get {
                return ResourceManager.GetString("frmInventoryMsg_UsedFiles", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_UserDomainName {
            get {
                return ResourceManager.GetString("frmInventoryMsg_UserDomainName", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_UserName {
            get {
                return ResourceManager.GetString("frmInventoryMsg_UserName", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_Version {
            get {
                return ResourceManager.GetString("frmInventoryMsg_Version", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_VirtualMemorySize {
            get {
                return ResourceManager.GetString("frmInventoryMsg_VirtualMemorySize", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_VlanParams {
            get {
                return ResourceManager.GetString("frmInventoryMsg_VlanParams", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_WorkingSet {
            get {
                return ResourceManager.GetString("frmInventoryMsg_WorkingSet", resourceCulture);
            }
        }
        
        public static string frmInventoryMsg_WorkstationInfo {
            get {
                return ResourceManager.GetString("frmInventoryMsg_WorkstationInfo", resourceCulture);
            }
        }
        
        public static string frmInventoryTitle {
            get {
                return ResourceManager.GetString("frmInventoryTitle", resourceCulture);
            }
        }
        
        public static string frmInventoryTxt_grpPath {
            get {
                return ResourceManager.GetString("frmInventoryTxt_grpPath", resourceCulture);
            }
        }
        
        public static string frmInventoryTxt_lblPath {
            get {
                return ResourceManager.GetString("frmInventoryTxt_lblPath", resourceCulture);
            }
        }
        
        public static string frmInventoryTxt_mnuSave {
            get {
                return ResourceManager.GetString("frmInventoryTxt_mnuSave", resourceCulture);
            }
        }
        
        public static string frmInventoryTxt_mnuStop {
            get {
                return ResourceManager.GetString("frmInventoryTxt_mnuStop", resourceCulture);
            }
        }
        
        public static string frmInventoryTxt_mnuUpload {
            get {
                return ResourceManager.GetString("frmInventoryTxt_mnuUpload", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordOldPswTooltip {
            get {
                return ResourceManager.GetString("frmLinkPasswordOldPswTooltip", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTitle {
            get {
                return ResourceManager.GetString("frmLinkPasswordTitle", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTxt_btnForgottenPassword {
            get {
                return ResourceManager.GetString("frmLinkPasswordTxt_btnForgottenPassword", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTxt_chkMaskChars {
            get {
                return ResourceManager.GetString("frmLinkPasswordTxt_chkMaskChars", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTxt_lblCurrentLP {
            get {
                return ResourceManager.GetString("frmLinkPasswordTxt_lblCurrentLP", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTxt_lblRWConfirm {
            get {
                return ResourceManager.GetString("frmLinkPasswordTxt_lblRWConfirm", resourceCulture);
            }
        }
        
        public static string frmLinkPasswordTxt_lblRWNew {
            get {
                return ResourceManager.GetString("frmLinkPasswordTxt_lblRWNew", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_CannotBind {
            get {
                return ResourceManager.GetString("frmLoggerMsg_CannotBind", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_CannotWriteEventsLog {
            get {
                return ResourceManager.GetString("frmLoggerMsg_CannotWriteEventsLog", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_Internal {
            get {
                return ResourceManager.GetString("frmLoggerMsg_Internal", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_InternalTrapCatcherFailed {
            get {
                return ResourceManager.GetString("frmLoggerMsg_InternalTrapCatcherFailed", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_MaxFileSize {
            get {
                return ResourceManager.GetString("frmLoggerMsg_MaxFileSize", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_Message {
            get {
                return ResourceManager.GetString("frmLoggerMsg_Message", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_NoSpace {
            get {
                return ResourceManager.GetString("frmLoggerMsg_NoSpace", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_ODURemote {
            get {
                return ResourceManager.GetString("frmLoggerMsg_ODURemote", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_SaveEventsLog {
            get {
                return ResourceManager.GetString("frmLoggerMsg_SaveEventsLog", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_SnmpTrapServiceFailed {
            get {
                return ResourceManager.GetString("frmLoggerMsg_SnmpTrapServiceFailed", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_TrapSource {
            get {
                return ResourceManager.GetString("frmLoggerMsg_TrapSource", resourceCulture);
            }
        }
        
        public static string frmLoggerMsg_WindowsError {
            get {
                return ResourceManager.GetString("frmLoggerMsg_WindowsError", resourceCulture);
            }
        }
        
        public static string frmLoggerTxt_mnuClear {
            get {
                return ResourceManager.GetString("frmLoggerTxt_mnuClear", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_BadFormat {
            get {
                return ResourceManager.GetString("frmLoginMsg_BadFormat", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_CantCreateFile {
            get {
                return ResourceManager.GetString("frmLoginMsg_CantCreateFile", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_ClosedDialog {
            get {
                return ResourceManager.GetString("frmLoginMsg_ClosedDialog", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_CorruptFile {
            get {
                return ResourceManager.GetString("frmLoginMsg_CorruptFile", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_EightCharsMinSize {
            get {
                return ResourceManager.GetString("frmLoginMsg_EightCharsMinSize", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_EnterConfirmPassword {
            get {
                return ResourceManager.GetString("frmLoginMsg_EnterConfirmPassword", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_EnterPassword {
            get {
                return ResourceManager.GetString("frmLoginMsg_EnterPassword", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_InvalidChars {
            get {
                return ResourceManager.GetString("frmLoginMsg_InvalidChars", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_InvalidIp {
            get {
                return ResourceManager.GetString("frmLoginMsg_InvalidIp", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_NoHostDefined {
            get {
                return ResourceManager.GetString("frmLoginMsg_NoHostDefined", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_NoHostDefinedDHCP {
            get {
                return ResourceManager.GetString("frmLoginMsg_NoHostDefinedDHCP", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_OpenedDialog {
            get {
                return ResourceManager.GetString("frmLoginMsg_OpenedDialog", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_PasswordMinSize {
            get {
                return ResourceManager.GetString("frmLoginMsg_PasswordMinSize", resourceCulture);
            }
        }
        
        public static string frmLoginMsg_UseLocal {
            get {
                return ResourceManager.GetString("frmLoginMsg_UseLocal", resourceCulture);
            }
        }
        
        public static string frmLoginTitle {
            get {
                return ResourceManager.GetString("frmLoginTitle", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_btnOptions {
            get {
                return ResourceManager.GetString("frmLoginTxt_btnOptions", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_grbProxy {
            get {
                return ResourceManager.GetString("frmLoginTxt_grbProxy", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblIP {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblIP", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblPassword {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblPassword", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblRO {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblRO", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblRW {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblRW", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblUser {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblUser", resourceCulture);
            }
        }
        
        public static string frmLoginTxt_lblUserName {
            get {
                return ResourceManager.GetString("frmLoginTxt_lblUserName", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Msg_FailedUpdate {
            get {
                return ResourceManager.GetString("frmLoopback2000Msg_FailedUpdate", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Msg_InvalidConfiguration {
            get {
                return ResourceManager.GetString("frmLoopback2000Msg_InvalidConfiguration", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Title {
            get {
                return ResourceManager.GetString("frmLoopback2000Title", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_grpLoopback {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_grpLoopback", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_mnuConfigure {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_mnuConfigure", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_mnuDeselectAll {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_mnuDeselectAll", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_mnuLine {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_mnuLine", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_mnuReverse {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_mnuReverse", resourceCulture);
            }
        }
        
        public static string frmLoopback2000Txt_mnuSelectMax {
            get {
                return ResourceManager.GetString("frmLoopback2000Txt_mnuSelectMax", resourceCulture);
            }
        }
        
        public static string frmLoopbackMenuConfigureLocal {
            get {
                return ResourceManager.GetString("frmLoopbackMenuConfigureLocal", resourceCulture);
            }
        }
        
        public static string frmLoopbackMenuConfigureRemote {
            get {
                return ResourceManager.GetString("frmLoopbackMenuConfigureRemote", resourceCulture);
            }
        }
        
        public static string frmLoopbackMenuDeselectAllRemote {
            get {
                return ResourceManager.GetString("frmLoopbackMenuDeselectAllRemote", resourceCulture);
            }
        }
        
        public static string frmLoopbackMenuSelectAllLocal {
            get {
                return ResourceManager.GetString("frmLoopbackMenuSelectAllLocal", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilMsg_CheckSelection {
            get {
                return ResourceManager.GetString("frmLoopbackMilMsg_CheckSelection", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilMsg_ConfigUnavailable {
            get {
                return ResourceManager.GetString("frmLoopbackMilMsg_ConfigUnavailable", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilTxt_lblFirst {
            get {
                return ResourceManager.GetString("frmLoopbackMilTxt_lblFirst", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilTxt_lblFourth {
            get {
                return ResourceManager.GetString("frmLoopbackMilTxt_lblFourth", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilTxt_lblSecond {
            get {
                return ResourceManager.GetString("frmLoopbackMilTxt_lblSecond", resourceCulture);
            }
        }
        
        public static string frmLoopbackMilTxt_lblThird {
            get {
                return ResourceManager.GetString("frmLoopbackMilTxt_lblThird", resourceCulture);
            }
        }
        
        public static string frmMainMsg_CONNECT_VIA_Proxy_INFO {
            get {
                return ResourceManager.GetString("frmMainMsg_CONNECT_VIA_Proxy_INFO", resourceCulture);
            }
        }
        
        public static string frmMainMsg_CONNECT_VIA_Proxy_INFO_single {
            get {
                return ResourceManager.GetString("frmMainMsg_CONNECT_VIA_Proxy_INFO_single", resourceCulture);
            }
        }
        
        public static string frmMainMsg_ExitToolStripMenuItem {
            get {
                return ResourceManager.GetString("frmMainMsg_ExitToolStripMenuItem", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_About {
            get {
                return ResourceManager.GetString("frmMDIMsg_About", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_CannotOpenFile {
            get {
                return ResourceManager.GetString("frmMDIMsg_CannotOpenFile", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ChangeBandNotSupported {
            get {
                return ResourceManager.GetString("frmMDIMsg_ChangeBandNotSupported", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_CloseSWUwindow {
            get {
                return ResourceManager.GetString("frmMDIMsg_CloseSWUwindow", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ConnectedTo {
            get {
                return ResourceManager.GetString("frmMDIMsg_ConnectedTo", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ConnectionMode {
            get {
                return ResourceManager.GetString("frmMDIMsg_ConnectionMode", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_Details {
            get {
                return ResourceManager.GetString("frmMDIMsg_Details", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_HistoryNotSupported {
            get {
                return ResourceManager.GetString("frmMDIMsg_HistoryNotSupported", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_InstallationDisabled {
            get {
                return ResourceManager.GetString("frmMDIMsg_InstallationDisabled", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_Link {
            get {
                return ResourceManager.GetString("frmMDIMsg_Link", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_LinkConfigurationMismatch {
            get {
                return ResourceManager.GetString("frmMDIMsg_LinkConfigurationMismatch", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_Loading {
            get {
                return ResourceManager.GetString("frmMDIMsg_Loading", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ReadOnlyActivated {
            get {
                return ResourceManager.GetString("frmMDIMsg_ReadOnlyActivated", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ReadOnlyDeactivated {
            get {
                return ResourceManager.GetString("frmMDIMsg_ReadOnlyDeactivated", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SectorWillBeReset {
            get {
                return ResourceManager.GetString("frmMDIMsg_SectorWillBeReset", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SECURITY_ENCRYPTED_AND_LOCKED_LINK {
            get {
                return ResourceManager.GetString("frmMDIMsg_SECURITY_ENCRYPTED_AND_LOCKED_LINK", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SECURITY_ENCRYPTED_LINK {
            get {
                return ResourceManager.GetString("frmMDIMsg_SECURITY_ENCRYPTED_LINK", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SECURITY_LINK_LOCKED_AND_PASSWORD_MISMATCH {
            get {
                return ResourceManager.GetString("frmMDIMsg_SECURITY_LINK_LOCKED_AND_PASSWORD_MISMATCH", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH {
            get {
                return ResourceManager.GetString("frmMDIMsg_SECURITY_LINK_PASSWORD_MISMATCH", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SECURITY_LOCKED_LINK {
            get {
                return ResourceManager.GetString("frmMDIMsg_SECURITY_LOCKED_LINK", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_siteLowCase {
            get {
                return ResourceManager.GetString("frmMDIMsg_siteLowCase", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SiteWillbeReset {
            get {
                return ResourceManager.GetString("frmMDIMsg_SiteWillbeReset", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SpectrumNotSupported {
            get {
                return ResourceManager.GetString("frmMDIMsg_SpectrumNotSupported", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SWU_IN_PROCESS {
            get {
                return ResourceManager.GetString("frmMDIMsg_SWU_IN_PROCESS", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_SWU_IN_PROCESS_FTP_DONE {
            get {
                return ResourceManager.GetString("frmMDIMsg_SWU_IN_PROCESS_FTP_DONE", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_ViaRNMS {
            get {
                return ResourceManager.GetString("frmMDIMsg_ViaRNMS", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_WantLogOff {
            get {
                return ResourceManager.GetString("frmMDIMsg_WantLogOff", resourceCulture);
            }
        }
        
        public static string frmMDIMsg_WantToExit {
            get {
                return ResourceManager.GetString("frmMDIMsg_WantToExit", resourceCulture);
            }
        }
        
        public static string frmMDITxt_Closer {
            get {
                return ResourceManager.GetString("frmMDITxt_Closer", resourceCulture);
            }
        }
        
        public static string frmMDITxt_Configure {
            get {
                return ResourceManager.GetString("frmMDITxt_Configure", resourceCulture);
            }
        }
        
        public static string frmMDITxt_ConnectionMode {
            get {
                return ResourceManager.GetString("frmMDITxt_ConnectionMode", resourceCulture);
            }
        }
        
        public static string frmMDITxt_GetLinkInfoBtn {
            get {
                return ResourceManager.GetString("frmMDITxt_GetLinkInfoBtn", resourceCulture);
            }
        }
        
        public static string frmMDITxt_Install {
            get {
                return ResourceManager.GetString("frmMDITxt_Install", resourceCulture);
            }
        }
        
        public static string frmMDITxt_lblCBWDescription {
            get {
                return ResourceManager.GetString("frmMDITxt_lblCBWDescription", resourceCulture);
            }
        }
        
        public static string frmMDITxt_lblDFrequency {
            get {
                return ResourceManager.GetString("frmMDITxt_lblDFrequency", resourceCulture);
            }
        }
        
        public static string frmMDITxt_LoggerPanel {
            get {
                return ResourceManager.GetString("frmMDITxt_LoggerPanel", resourceCulture);
            }
        }
        
        public static string frmMDITxt_Logoff {
            get {
                return ResourceManager.GetString("frmMDITxt_Logoff", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuAbout {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuAbout", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuBtnQuickActive {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuBtnQuickActive", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuBtnQuickInstall {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuBtnQuickInstall", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuBudgetCalculator {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuBudgetCalculator", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuCfgLink {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuCfgLink", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuCfgRtLocal {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuCfgRtLocal", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuCfgRtLocalRemote {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuCfgRtLocalRemote", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuClearCounters {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuClearCounters", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuComboConfiguration {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuComboConfiguration", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuEstimateEthernet {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuEstimateEthernet", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuHelpInfo {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuHelpInfo", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuHistoryEvents {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuHistoryEvents", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuInstall {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuInstall", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuLoopback {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuLoopback", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuPassword {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuPassword", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuPreferences {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuPreferences", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuReset {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuReset", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuSoftwareUpgrade {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuSoftwareUpgrade", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuSpectrumView {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuSpectrumView", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuTest {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuTest", resourceCulture);
            }
        }
        
        public static string frmMDITxt_mnuTools {
            get {
                return ResourceManager.GetString("frmMDITxt_mnuTools", resourceCulture);
            }
        }
    }
}
