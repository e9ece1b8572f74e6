/*
 * Serializable QoS priority entry holding a queue type, a name, and VLAN and DiffServ priorities;
 * the constructor starts both priorities at -1.
 */
using System;
using System.Runtime.Serialization;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    [DataContract(Name = "QosPriority", Namespace = "")]
    public class QosPriority : IQosPriority
    {
        [DataMember]
        public GlobalConsts.eQoSQueues Type { get; set; }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public int VlanPriority { get; set; }

        [DataMember]
        public int DiffServPriotrity { get; set; }

        public bool Equals(IQosPriority other)
        {
            // Name is left out of the comparison, so two entries that differ only in name count as
            // equal.
            return this.Type == other.Type && this.VlanPriority == other.VlanPriority && this.DiffServPriotrity == other.DiffServPriotrity;
        }

        public QosPriority(GlobalConsts.eQoSQueues type, string name)
        {
            this.Type = type;
            this.Name = name;
            this.VlanPriority = -1;
            this.DiffServPriotrity = -1;
        }
    }
}
