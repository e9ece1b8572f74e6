/*
 * Adds a mobility type, restore data and an extended image mode to the residential HSU upgrade
 * device.
 */
using static WmuxCommonCS.BLConsts;
using LogoFX.Data;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ISwuDeviceCpe : ISwuResidentialHsu
    {
        /// <summary>
        /// MobilityType is also declared on ISwuResidentialHsu. Redeclaring it here hides the
        /// inherited member for references typed as ISwuDeviceCpe, while one public property in an
        /// implementing class satisfies both.
        /// </summary>
        MobilityTypes MobilityType { get; }
        //new restoration members
        IVxWorksRestorable DeviceDataForRestore { get; }

        WmuxCommonCS.GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; }

        
    }
}
