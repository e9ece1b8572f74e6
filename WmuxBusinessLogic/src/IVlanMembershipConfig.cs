using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /* *
    * This interface contain all of the data that represent VLAN Membership Config for IDU.
    * */
    public interface IVlanMembershipConfig
    {
        /// <summary>
        /// One entry per VLAN, each holding the LAN1, LAN2 and SFP membership flags.
        /// </summary>
        List<IPortMembership> MembershipPorts { get; }
        List<eIduVlanUntaggedHandle> UntaggedHandle { get; set; }
        List<int> TagVlanId { get; set; }

        /// <summary>
        /// The untagged-handle setting and tag values are kept as separate lists.
        /// </summary>
        List<int> TagPriotity { get; set; }

        /// <summary>
        /// These methods fill the lists from the string form of the settings.
        /// </summary>
        void FillVlanIds(string vlan);
        void FillPortCodes(string str);
        void FillUntaggedParams(string str);
    }
}
