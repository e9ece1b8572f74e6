/*
 * Holds a false-radar setting, which starts as GENERIC, and a list of detected radars, which
 * starts empty.
 */
using System.Collections.Generic;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    public class FalseRadarData : Model, IFalseRadarData
    {
        public FalseRadarData()
            : base()
        {
            RadarsConfiguration = eFalseRadarType.GENERIC;
            LastDetectedRadars = new List<IRadarDetectedInfo>();
        }

        public eFalseRadarType RadarsConfiguration { get; set; }

        public List<IRadarDetectedInfo> LastDetectedRadars { get; private set; }

        /// <summary>
        /// The copy gets the same list instance as the original, so items added through either one
        /// show in both.
        /// </summary>
        public IFalseRadarData Clone()
        {
            return new FalseRadarData
            {
                RadarsConfiguration = RadarsConfiguration,
                LastDetectedRadars = LastDetectedRadars
            };
        }
    }
}
