using System;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// The interface for QosPriority data class
    /// </summary>
    public interface IQosPriority : IEquatable<IQosPriority>
    {
        /// <summary>
        /// A priority entry maps one queue type to a name, a VLAN priority and a DiffServ priority,
        /// and it is compared through IEquatable.
        /// </summary>
        GlobalConsts.eQoSQueues Type { set; get; }
        string Name { set; get; }
        int VlanPriority { set; get; }
        int DiffServPriotrity { set; get; }
    }
}
