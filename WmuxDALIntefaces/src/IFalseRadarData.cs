/*
 * Cloneable model with a settable radar configuration and the list of last detected radars.
 */
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IFalseRadarData : IModel, IClonable<IFalseRadarData>
    {
        eFalseRadarType RadarsConfiguration { get; set; }
        List<IRadarDetectedInfo> LastDetectedRadars { get; }

    }
}
