/*
 * Fixes the inherited BTS upgrade device to the Isu_Bts project type, judges upgrade status
 * against a package's project type, and signals periodic-logging init completion after each
 * inventory update.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

using DEVIDE_STATUS_ENUM = WmuxCommonCS.GlobalConsts.eDeviceStatusEnum;
using SNMP_VALUE_TYPE = WmuxCommonCS.GlobalConsts.eMibValueTypes;
using SWU_STATUS = WmuxDALIntefaces.SwuStatus;
using static WmuxCommonCS.BLConsts;


namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceIsu : SwuDeviceBts
    {
        public SwuDeviceIsu(IBLService snmpService, string ipAddress, string community, string snmpUserName, string snmpPassword, 
            string sessionId = MAIN_DEVICE_ID,
            GlobalConsts.eCommunityType communityType = LOCAL_COMMUNITY)
           : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            m_projectType = GlobalConsts.eProjectType.Isu_Bts;
        }
        public override void UpdateStatus(GlobalConsts.eProjectType projectType)
        {
            // The result is CantUpgradeToDuoRelease when the project types differ and the package
            // is not Gen4, or when Status is already something other than Valid or
            // CantUpgradeToDuoRelease. Otherwise it is Valid; for example, a Gen4 package with a
            // prior Valid status stays Valid.
            Status = (ProjectType != projectType && projectType != GlobalConsts.eProjectType.Gen4) || (Status != SWU_STATUS.CantUpgradeToDuoRelease && Status != SWU_STATUS.Valid) ? Status = SWU_STATUS.CantUpgradeToDuoRelease : Status = SWU_STATUS.Valid;
        }
        protected override void UpdateInventoryValues()
        {
            base.UpdateInventoryValues();
            InvokeFinishInitForPeriodicLogging();
        }
    }
}
