using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Interface for CPE with remote settings.
    /// </summary>
    public interface ICpeRemote : ICpe, IRemoteDevice, IRemoteStateDriven, IMobilityDevice
    {
        /// <summary>
        /// Evaluates what resouces shoult be available for remote from the given availableResources
        /// </summary>
        /// <param name="availableResources"></param>
        /// <param name="callback"></param>
        void GetResourcesPerCpe(INumOfResources availableResources, ResultCallback<IList<ITimeSlot>> callback);

        /// <summary>
        /// Utilization element of this remote within the HSU.
        /// </summary>
        IHsuUtilizationElement UtilizationElement { get; }

        /// <summary>
        /// Description of qos configuration for the remote.
        /// </summary>
        IQosCpeData Qos { get; }

        /// <summary>
        /// Returns the service category id.
        /// </summary>
        int ServiceCategoryId { get; }

        /// <summary>
        /// Resets the allowable channels.
        /// </summary>
        void ResetAllowableChannels();

        /// <summary>
        /// Returns the service category of the remote.
        /// </summary>
        IServiceCategory CurrentServiceCategory { get; }

        /// <summary>
        /// HsuResource of the Cpe.
        /// </summary>
        IHsuResource HsuResources { get; }

        /// <summary>
        /// Returns the hsu resource type of this cpe.
        /// </summary>
        BLConsts.HsuResourceTypes HsuResourceType { get; }

        /// <summary>
        /// Returns the delay sensitivity of this cpe.
        /// </summary>
        BLConsts.HsuDelaySensitivities DelaySensitivity { get; }

    }
}
