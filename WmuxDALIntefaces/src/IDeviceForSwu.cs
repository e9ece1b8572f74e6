using System;
using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Represents a Device object which must override the basic IDevice interface functionality 
    /// in order to support the different user interface screens
    /// </summary>
    public interface IDeviceForSwu : IRestorable, IDisposable, IModel
    {
        /// <summary>
        /// Indication for the progress status of the business logic command done.
        /// </summary>
        int Progress { get; set; }

        /// <summary>
        /// Indication of the validity of the ip address.
        /// </summary>
        bool IsValid { get; }

        /// <summary>
        /// Indication for the device for in process of some command or business logic.
        /// </summary>
        bool IsInProcess { get; set; }

        /// <summary>
        /// The ip address which is different from the ip address in IDevice interface
        /// since the object has to comunicate with the target without entering the session.
        /// </summary>
        string IpAddress { get; set; }

        /// <summary>
        /// The IP address of the manager.
        /// If the manager is not defined, will be the same as SiteIP.
        /// </summary>
        string ManagerIp { get; set; }

        /// <summary>
        /// The original ip address, that was defined when object was created.
        /// </summary>
        string OriginalIp { get; set; }

        /// <summary>
        /// The original community, that was defined when object was created.
        /// </summary>
        string OriginalCommunity { get; set; }

        /// <summary>
        /// The device identification.
        /// </summary>
        string SiteName { get; }

        /// <summary>
        /// The device's name (008 SwuDeviceBase, a LogoFX model); VxWorksRestoreDataSwu shows it.
        /// </summary>
        string Name { get; }

        /// <summary>
        /// The site location.
        /// </summary>
        string SiteLocation { get; }

        /// <summary>
        /// The device release.
        /// </summary>
        string Release { get; }

        /// <summary>
        /// The MAC address.
        /// </summary>
        string MacAddress { get; }

        /// <summary>
        /// The status of the Software Upgrade process.
        /// </summary>
        SwuStatus Status { get; set; }

        /// <summary>
        /// Description of the Software Upgrade process status.
        /// </summary>
        string DescriptionStatus { get; set; }

        /// <summary>
        /// The capabilities.
        /// </summary>
        Dictionary<SwFeature, ISwFeatureLogic> SwCapabilitiesFeatures { get; }

        /// <summary>
        /// Project type of the device being upgraded.
        /// </summary>
        GlobalConsts.eProjectType ProjectType { get; }

        /// <summary>
        /// Flag indicating whether downloaded object is supposed to be upgraded.
        /// </summary>
        bool IsFlaggedToUpgrade { get; set; }

        /// <summary>
        /// Whether the indirect mode is supported for ULC.
        /// </summary>
        bool UlcInDirectSupported { get; }

        /// <summary>
        /// Whether indirect upgrade is supported.
        /// </summary>
        bool InDirectSupported { get; }

        /// <summary>
        /// Whether the device can be reset in two steps.
        /// </summary>
        bool TwoStepResetSupported { get; }

        /// <summary>
        /// How the ODU is set during the upgrade.
        /// </summary>
        GlobalConsts.eOduSetModes OduSetMode { get; }

        /// <summary>
        /// Initialize the object with common information which is the same for all the objects.
        /// </summary>
        void Init();

        /// <summary>
        /// Like Init, but uses a set of software capabilities given by the caller.
        /// </summary>
        void InitWithCapabililites(Dictionary<SwFeature, ISwFeatureLogic> swCapabilitiesFeatures);

        /// <summary>
        /// One of the connect options in the KPI upgrade which closes all the communicating ports and does not
        /// set any trap filtres in order to receive KPI upgrade traps on the preconfigured port 25000.
        /// </summary>
        void InitForKpi();

        /// <summary>
        /// Indicates that the file was uploaded.
        /// Object has to set the status of the business logics.
        /// </summary>
        void FileUploaded(string fileName);

        /// <summary>
        /// Marks that the device must be reset.
        /// </summary>
        void SetReset();

        /// <summary>
        /// Sets the progress of the upgrade back to its start.
        /// </summary>
        void RestartProgress();

        /// <summary>
        /// Recomputes the status for the given project type.
        /// </summary>
        void UpdateStatus(GlobalConsts.eProjectType projectType);

        IProductDataMp Product { get; }

        /// <summary>
        /// Raised once initialization is complete.
        /// </summary>
        event Action<IDeviceForSwu> FinishInitialization;

        /// <summary>
        /// Raised once the device has been initialized for periodic logging.
        /// </summary>
        event Action<IDeviceForSwu> FinishInitForPeriodicLogging;

        /// <summary>
        /// Raised when the KPI upgrade process ends.
        /// </summary>
        event Action<IDeviceForSwu> FinishKpiProcess;

        /// <summary>
        /// Raised when the process stops because of a connectivity problem.
        /// </summary>
        event Action<IDeviceForSwu> FinishDueToConnectivityProblem;

    }
}
