/*
 * Extends IDevice with a mobility type and level in two forms, plain and InCpe. It also adds an
 * air rate and a mobility flag.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IMobilityDevice : IDevice
    {
        BLConsts.MobilityTypes MobilityType { get; }
        BLConsts.MobilityLevels MobilityLevel { get; }
        BLConsts.MobilityTypes MobilityTypeInCpe { get; }
        BLConsts.MobilityLevels MobilityLevelInCpe { get; }
        int AirRate { get; }
        bool IsMobilityDevice { get; }
    }
}
