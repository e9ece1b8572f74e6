/*
 * Bindable, cloneable threshold set whose RSL, TSL, BBER, capacity and traffic values are all
 * strings, so a numeric comparison needs parsing first.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IThresholds : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>, IClonable<IThresholds>
    {
        String RslThresh_1 { get; set; }
        String RslThresh_2 { get; set; }
        String TslThresh { get; set; }
        String BberThresh { get; set; }
        String CapacityThresh { get; set; }
        String TrafficThresh { get; set; }
    }
}
