/*
 * Model holding the configured false-radar type, which defaults to NoRadar, and the list of last
 * detected radars.
 */
namespace WmuxBusinessLogic
{
    using System.Collections.Generic;

    using LogoFX.Data;

    using WmuxDALIntefaces;

    public class CFalseRadarData : Model, IFalseRadarData
    {
        public eFalseRadarType RadarsConfiguration { get; set; }

        public List<IRadarDetectedInfo> LastDetectedRadars { get; private set; }

        public CFalseRadarData()
        {
            RadarsConfiguration = eFalseRadarType.NoRadar;
            LastDetectedRadars = new List<IRadarDetectedInfo>();
        }

        public IFalseRadarData Clone()
        {
            // The clone gets the same list instance, not a copy, so changes to either object's
            // list show in both.
            return new CFalseRadarData() { RadarsConfiguration = RadarsConfiguration, LastDetectedRadars = LastDetectedRadars};
        }
    }
}
