/*
 * Defines the SoftwareUpgrade_SwuVxWorks2Linux stage with one attribute, ulcSwCommand at index
 * "0", limited to the BtsSwu, CpeSwu, HsuUlc and HbsUlc devices. FillQuery returns if the stage is
 * already present and adds it only when GetFilteredAttributes keeps the attribute.
 */
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class SwuVxWorks2LinuxStatusQuery : TypeQueryBase
    {
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            if (queries.ContainsKey(GlobalConsts.eQueryStages.SoftwareUpgrade_SwuVxWorks2Linux))
            {
                return;
            }

            List<string> initialIndex = new List<string> { "0" };

            List<CMibAttribute> attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.SoftwareUpgrade_SwuVxWorks2Linux,
                                  MibAttributes.ulcSwCommand,
                                  initialIndex,
                                  1L,
                                  MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc)
            };

            // _attributes holds the filtered result whether or not the stage is added.
            _attributes = GetFilteredAttributes(attributes);
            if (_attributes.Count > 0)
            {
                queries.Add(GlobalConsts.eQueryStages.SoftwareUpgrade_SwuVxWorks2Linux, _attributes);
            }
        }
    }
}
