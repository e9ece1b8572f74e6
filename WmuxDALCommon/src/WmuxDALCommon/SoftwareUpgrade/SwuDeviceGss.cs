/*
 * Represents a Gss-type unit in the software-upgrade flow, reusing the SNMP-based base behavior
 * and registering no queries of its own. IsAccessible keeps its own backing field and raises a
 * change notification on every set.
 */
using System.Linq.Expressions;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceGss : SwuSnmpBasedDeviceBase
    {
        private bool _isAccessable;

        /// <summary>
        /// Can be accessed and replaced JUST BY DB INSTANCE.
        /// </summary>
        public override bool IsAccessible
        {
            get { return _isAccessable; }
            protected set
            {
                _isAccessable = value;
                NotifyOfPropertyChange(() => IsAccessible);
            }
        }

        /// <summary>
        /// Takes sessionId before community, unlike the base constructor, and passes the arguments
        /// through in the base's order.
        /// </summary>
        public SwuDeviceGss(IBLService snmpService, string ipAddress, string sessionId, string community,
            string snmpUserName, string snmpPassword, eCommunityType communityType)
            : base (snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            m_projectType = eProjectType.Gss;
        }

        protected override void FillQueriesWithAttributes()
        {
        }
    }
}
