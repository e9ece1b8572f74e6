using System;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// A CPE device that has an antenna and whose data can be restored.
    /// </summary>
    public interface ICpe : IDevice, IHaveAntenna, IRestorable
    {
        /// <summary>The application the unit runs (an HSU: UbrCpe).</summary>
        eDeviceApplicationId ApplicationId { get; }

        /// <summary>
        /// Raised when loss of synchronization is detected.
        /// </summary>
        event Action SynchlostDetected;

        /// <summary>
        /// A detailes object with the allocation of the resources.
        /// </summary>
        INumOfResources NumOfResources { get; }

        /// <summary>
        /// The id of the CPE in the BTS.
        /// Note:
        /// CpeId is less then 5 for DHCP SemiPersistent peers.
        /// </summary>
        int CpeId { get; }

        /// <summary>
        /// The link state of the CPE
        /// </summary>
        BLConsts.eCpeStates LinkState { get; }

        /// <summary>
        /// The working modes supported by the CPE.
        /// </summary>
        CpeWorkingModes WorkingMode { get; }

        /// <summary>
        /// Rss of the CPE
        /// </summary>
        IRss RssData { get; }

        /// <summary>
        /// Throughput of the CPE.
        /// </summary>
        IThroughput Throughput { get; }

        /// <summary>
        /// Range of the CPE
        /// </summary>
        int Range { get; }

        /// <summary>
        /// ATPC parameters.
        /// </summary>
        IAtpcHsu Atpc { get; }



        /// <summary>
        /// Which extended image mode the CPE supports.
        /// </summary>
        GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; }


        /// <summary>
        /// Updates a cookie value stored for the CPE under the given key.
        /// </summary>
        void UpdateCookieValue(GlobalConsts.eGeneralCookie5K key, object value);

        /// <summary>
        /// MotionGuard number.(Version 3.5.5 and above)
        /// </summary>
        int MgNumber { get; }
    }

    /// <summary>The application a unit runs (ICpe.ApplicationId).</summary>
    public enum eDeviceApplicationId { Unknown = 0, UbrBts = 1, UbrCpe = 2 }
}
