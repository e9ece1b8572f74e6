using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALCommon.SoftwareUpgrade
{
    /// <summary>
    /// Placeholder for a unit with no usable link; it has no SNMP service and no queries.
    /// </summary>
    public class SwuDeviceDefault : SwuSnmpBasedDeviceBase
    {
        // because IsAccessible should be always false - save performance and set isAccessible = false once
        public SwuDeviceDefault(string ipAddress, string community, string snmpUserName, string snmpPassword, string sessionId,
            eCommunityType communityType)
            : base(null, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            SiteName = GlobalResource.ERROR_3020_NoLinkName;
            // Marking it initialized means no values are read for this unit.
            IsInitialized = true; // we not ready to update values for this device
        }

        // overriden to always be false
        public override bool IsAccessible
        {
            get
            {
                return false;
            }

            // can't set to true for this device type
            protected set
            {
                ErrorLogger.addToLog(string.Format("ERROR::IsAccessible - Attempting to set value {0}",value), System.Environment.StackTrace, LogLevel.ERROR);
            }
        }

        protected override void FillQueriesWithAttributes()
        {
        }

        public override bool IsValid
        {
            get { return false; }
        }
    }
}
