/*
 * Holds IGMP snooping settings, with a copy constructor behind Clone. Only SnoopingEnable and
 * RobustnessVariable carry DataMember, so a DataContract serializer writes just those two, and
 * TotalIgmpOfCpes and VlanId are not serialized.
 */
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using GlobalConsts = WmuxCommonCS.BLConsts;

namespace WmuxDALImpl
{
    [DataContract(Name = "Igmp", Namespace = "")]
    [KnownType(typeof(GlobalConsts.IGMPSnoopingMode))]
    public class Igmp : Model, IIgmp
    {
        private GlobalConsts.IGMPSnoopingMode _snoopingEnable;
        private int _totalIgmpOfCpes;

        /// <summary>
        /// Setting this raises a change notification even when the value is unchanged.
        /// RobustnessVariable and VlanId raise no notification at all.
        /// </summary>
        [DataMember]
        public GlobalConsts.IGMPSnoopingMode SnoopingEnable
        {
            get { return _snoopingEnable; }
            set
            {
                _snoopingEnable = value;
                NotifyOfPropertyChange(() => SnoopingEnable);
            } 
        }

        [DataMember]
        public int RobustnessVariable { get; set; }

        public int TotalIgmpOfCpes { 
            get { return _totalIgmpOfCpes; } 
            set 
            { 
                _totalIgmpOfCpes = value;
                NotifyOfPropertyChange(() => TotalIgmpOfCpes);
            } 
        }

        public int VlanId { get; set; }

        public Igmp(){}

        /// <summary>
        /// Copies all four values. Setting SnoopingEnable and TotalIgmpOfCpes raises notifications
        /// on the new object as it is built.
        /// </summary>
        public Igmp(Igmp igmp)
        {
            SnoopingEnable = igmp.SnoopingEnable;
            RobustnessVariable = igmp.RobustnessVariable;
            TotalIgmpOfCpes = igmp.TotalIgmpOfCpes;
            VlanId = igmp.VlanId;
        }

        public virtual IIgmp Clone()
        {
            return new Igmp(this);
        }
    }
}
