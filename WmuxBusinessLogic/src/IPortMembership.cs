/*
 * Holds one VLAN ID with per-port flags for LAN1, LAN2 and SFP, and can be compared for equality.
 */
using System;

namespace WmuxBusinessLogic
{ 
    public interface IPortMembership : IEquatable<IPortMembership>
    {
        int VlanId { get; set; }
        bool Lan1 { get; set; }
        bool Lan2 { get; set; }
        bool Sfp { get; set; }
    }
}
