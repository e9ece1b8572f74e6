/*
 * Defines the SecuredSwuOtp stage, reading OduAdmOneTimePassword at index "0" across a device mask
 * that adds Gsu, Isu and the upload and software-upgrade types to the BTS and CPE types. It passes
 * the same numeric fourth argument as the bridge table queries rather than 1L.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class SecuredSwuOtpQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Returns early so that a second fill does not call Dictionary.Add with a key that
            // already exists.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SecuredSwuOtp))
            {
                return;
            }

            var initialIndex = new List<string> { "0" };

            var attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.SecuredSwuOtp,
                                  MibAttributes.OduAdmOneTimePassword,
                                  initialIndex,
                                  17592186044416L,
                                  MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsPtpRemote | MibDeviceTypes.BtsSector | MibDeviceTypes.CpeRemoteSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpePtpRemote | MibDeviceTypes.CpeDirectSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu | MibDeviceTypes.BtsUpload | MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu)
            };

            _attributes = GetFilteredAttributes(attributes);
            // The stage is added only when GetFilteredAttributes keeps the one-time-password
            // attribute.
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.SecuredSwuOtp, _attributes);
            }
        }
    }
}
