/*
 * Describes a device as a restore target. IRestorable is an empty marker, and IVxWorksRestorable
 * supplies the name, project type, system object ID, SSH protocol, locality, addressing, hardware,
 * radio and software revisions, capacity and licence values, product ID, version numbers and
 * extended image mode. It also offers a data request whose answer comes back through a callback.
 */
using LogoFX.Async;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Interfaces.SwuAPI;

namespace WmuxDALIntefaces.Interfaces
{
    /// <summary>
    /// A device (or its saved data) that a configuration restore can target. Callers only pass
    /// it on or cast it; IVxWorksRestorable carries the data.
    /// </summary>
    public interface IRestorable
    {
    }

    public interface IVxWorksRestorable : IRestorable
    {
        string RestorableDeviceName { get; }
        GlobalConsts.eProjectType RestorableProjectType { get; }
        string RestorableSysObjectId { get; }
        GlobalConsts.SshProtocol RestorableSshProtocol { get; }
        bool RestorableIsLocal { get; }
        ISupportMp RestorableSupport { get; }
        /// <summary>
        /// IPv4 and IPv6 addresses are both exposed together with RestorableIpStack, which states
        /// which stack the device uses.
        /// </summary>
        string RestorableIpAddress { get; }
        string RestorableIPv6Address { get; }
        GlobalConsts.IpStack RestorableIpStack { get; }
        /// <summary>
        /// The method returns void: its IUIResponse result comes through the LogoFX ResultCallback,
        /// not as a return value. mibIndex is 0 when omitted.
        /// </summary>
        void RestorableGetDataRequest(eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex = 0);
        string EthMacAddress { get; }
        string RadioRevision { get; }
        string RestorableHwRevision { get; }
        /// <summary>
        /// Capacity and the two licence flags are strings, not numbers or booleans, so callers must
        /// parse them before comparing.
        /// </summary>
        string RestorableAggregateCapacity { get; }
        string RestorableSwVersion { get; }
        string RestorableTcLicenseEnabled { get; }
        string RestorableSynceLicenseEnabled { get; }
        string RestorableProductId { get; }
        /// <summary>
        /// Major and minor versions are separate ints, unlike the string RestorableSwVersion.
        /// </summary>
        int RestorableMajorVersion { get; }
        int RestorableMinorVersion { get; }
        GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; }
    }
}
