/*
 * Registers the SERVICE_CHANGED_REMOTE_BTS stage with two BtsPtpRemote attributes, CpeNumberOfTs
 * and HsuResourceType, both at instance "1". They are built with the same arguments as their
 * counterparts in InitDeviceRemoteQuery. The method returns early if the key exists and adds only
 * a non-empty filtered result.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class ServiceChangedRemoteBtsQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Skip if attributes for this stage are already exists
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SERVICE_CHANGED_REMOTE_BTS))
            {
                return;
            }

            var instEntry = new List<string> { "1" };
            
            // CpeNumberOfTs again sets SupportedToMask through an object initializer, which runs
            // after its constructor.
            var attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.SERVICE_CHANGED_REMOTE_BTS, MibAttributes.CpeNumberOfTs, instEntry, 1L, MibDeviceTypes.BtsPtpRemote) {SupportedToMask = 2147483648L},
                new CMibAttribute(GlobalConsts.eQueryStages.SERVICE_CHANGED_REMOTE_BTS, MibAttributes.HsuResourceType, instEntry, 2147483648L, MibDeviceTypes.BtsPtpRemote)
            };
            _attributes = GetFilteredAttributes(attributes);

            // Add stage attribute and fill
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.SERVICE_CHANGED_REMOTE_BTS, _attributes);
            }
        }
    }
}
