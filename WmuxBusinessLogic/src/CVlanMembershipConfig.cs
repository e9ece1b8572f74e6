/*
 * Holds VLAN membership for 24 configurations plus three untagged-traffic slots, filled from
 * device strings by the Fill methods. The constructor creates the 24 CPortMembership entries and
 * the three-slot lists once. The Fill methods then overwrite them in place by position, so their
 * input must fit those sizes. A parse or index failure is logged, and the positions already
 * written keep their new values.
 */
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALCommon;
using System;

namespace WmuxBusinessLogic
{
    public class CVlanMembershipConfig : IVlanMembershipConfig
    {
        private const int NUMBER_OF_CONFIGURATIONS = 24;
        /// <summary>
        /// Bit values within the per-configuration digit read by FillPortCodes.
        /// </summary>
        private const int LAN1_PORT_BIT_MASK = 0x1;
        private const int LAN2_PORT_BIT_MASK = 0x2;
        private const int SFP_PORT_BIT_MASK = 0x4;

        private List<IPortMembership> _portMembership;

        public CVlanMembershipConfig() { InitInternalData(); }
        public int NumOfConfigurations { get { return NUMBER_OF_CONFIGURATIONS; } }
        public List<IPortMembership> MembershipPorts { get { return _portMembership; } }
        public List<eIduVlanUntaggedHandle> UntaggedHandle { get; set; }
        public List<int> TagVlanId { get; set; }
        public List<int> TagPriotity { get; set; }

        /// <summary>
        /// Reads each configuration's VLAN id from consecutive three-character hex groups. For
        /// example, "00A064" sets configuration 0 to 10 and configuration 1 to 100. A short final
        /// group or more than 24 groups throws, and that is logged after the earlier ids are
        /// stored.
        /// </summary>
        public void FillVlanIds(string vlan)
        {
            try
            {
                var index = 0;
                List<char> vlanList = vlan.ToList();
                for (int i = 0; i < vlanList.Count; i += 3)
                {
                    var str = new[] { vlanList[i], vlanList[i + 1], vlanList[i + 2] };

                    _portMembership[index].VlanId = Convert.ToInt32(new string(str), 16);
                    index++;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public void FillPortCodes(string str)
        {
            try
            {
                int counter = 0;
                // Each character is one decimal digit per configuration, read as a bitmask. For
                // example, '5' (binary 101) sets Lan1 and Sfp and clears Lan2. A non-digit stops
                // the fill at that position.
                str.ToArray().ForEach(a =>
                {
                    var res = int.Parse(a.ToString());
                    MembershipPorts[counter].Lan1 = (res & LAN1_PORT_BIT_MASK) > 0;
                    MembershipPorts[counter].Lan2 = (res & LAN2_PORT_BIT_MASK) > 0;
                    MembershipPorts[counter].Sfp = (res & SFP_PORT_BIT_MASK) > 0;

                    counter++;
                });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public void FillUntaggedParams(string str)
        {
            try
            {
                int counter = 0;
                // Each '|' token packs VLAN id and priority as id*10+priority, so "1005" gives
                // VLAN 100, priority 5. Only three tokens fit the lists.
                str.Split('|').ForEach(a =>
                {
                    var untaggedParams = int.Parse(a);
                    TagPriotity[counter] = untaggedParams % 10;
                    TagVlanId[counter] = untaggedParams / 10;
                    counter++;
                });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public void FillUntagedHandle(string str)
        {
            try
            {
                int counter = 0;
                // A null UntaggedHandle skips the fill silently. Each token is cast directly to
                // eIduVlanUntaggedHandle, so numbers outside the enum are stored as they are.
                if (UntaggedHandle != null)
                {
                    str.Split('|').ForEach(a =>
                    {
                        UntaggedHandle[counter] = (eIduVlanUntaggedHandle)(int.Parse(a));
                        counter++;
                    });
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void InitInternalData()
        {
            _portMembership = new List<IPortMembership>();

            for (int i = 0; i < NUMBER_OF_CONFIGURATIONS; i++)
            {
                _portMembership.Add(new CPortMembership());
            }

            // Every untagged slot starts at VLAN 0, priority 0 and LeaveUnmodified.
            const eIduVlanUntaggedHandle defaultHandle = eIduVlanUntaggedHandle.LeaveUnmodified;
            TagVlanId = new List<int> { 0, 0, 0 };
            TagPriotity = new List<int> { 0, 0, 0 };
            UntaggedHandle = new List<eIduVlanUntaggedHandle> { defaultHandle, defaultHandle, defaultHandle };
        }
    }

    class CPortMembership : IPortMembership, IEquatable<IPortMembership>
    {
        public int VlanId { get; set; }
        public bool Lan1 { get; set; }
        public bool Lan2 { get; set; }
        public bool Sfp { get; set; }

        /// <summary>
        /// Field-by-field equality over the VLAN id and the three port flags, which are the values
        /// the Fill methods write.
        /// </summary>
        public bool Equals(IPortMembership other)
        {
            return (VlanId == other.VlanId && 
                    Lan1 == other.Lan1 && 
                    Lan2 == other.Lan2 && 
                    Sfp == other.Sfp);
        }
    }
}
