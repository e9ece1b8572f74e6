/*
 * A bindable model with an int Id exposing its antenna, band list, current band and spectrum data;
 * only Bands can be replaced.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IHaveAntenna :IModel,INotifyPropertyChanged,IHaveId<int>
    {
        IAntenna Antenna { get; }
        List<IBand> Bands { get; set; }
        IBand CurrentBand { get; }
        ISpectrumElement SpectrumData { get; }
    }

}
