/*
 * Declares a writable, cloneable model of IGMP settings: snooping mode, robustness variable, a
 * total count across CPEs and a VLAN id.
 */
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IIgmp : IModel, System.ComponentModel.INotifyPropertyChanged,IHaveId<int>, IClonable<IIgmp>
    {
         BLConsts.IGMPSnoopingMode SnoopingEnable { get; set; }
         int RobustnessVariable { get; set; }
         int TotalIgmpOfCpes { get; set; }
         int VlanId { get; set; }
    }
}
