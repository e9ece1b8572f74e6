using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Interface for CPE, that works with direct sector.
    /// </summary>
    public interface ICpeDirect : ICpe, ILocalDevice
    {
        /// <summary>
        /// The name of itself.
        /// Example:
        /// Qwert123-->Sector-->Qwert432
        /// Qwert123 will have its link name set to Qwert432, (and vice versa for Qwert432);
        /// </summary>
        string LinkName { get; }

        /// <summary>
        /// Location of the remote CPE.
        /// </summary>
        string LocationRemote { get; }

        /// <summary>
        /// Name of the remote CPE.
        /// </summary>
        string NameRemote { get; }

        /// <summary>
        /// Ip Configurations of the remote CPE.
        /// </summary>
        IIpParams IpParamsRemote { get; }

        /// <summary>
        /// Asymmetric parameters.
        /// </summary>
        IAsymmetric AsymmetricConfig { get; }
    }

    /// <summary>
    /// Direct-sector CPE, with the remote side's rate and a confirmation step for installation.
    /// </summary>
    public interface ICpeDirectSector : ICpeDirect
    {
        /// <summary>
        /// True when the installation must be confirmed before it takes effect.
        /// </summary>
        bool InstallationConfirmRequired { get; }

        /// <summary>
        /// Tx/Rx rate on the remote side.
        /// </summary>
        ITxRxRate TxRxRateRemote { get; }
       
    }

    /// <summary>
    /// Interface for CPE, that works with PTP link;
    /// </summary>
    public interface ICpePtp : ICpe,ILocalDevice, IRemoteDevice, IRemoteStateDriven
    {
        /// <summary>
        /// Description of qos configuration for ptp remote.
        /// </summary>
        IQosCpeData Qos { get; }
    }
}
