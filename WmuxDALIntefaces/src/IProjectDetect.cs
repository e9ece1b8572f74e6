/*
 * Declares disposable project detection. Its results are exposed as MAC addresses (plain and
 * encrypted), the local ODU address, sub-project, connection type, set mode and local connection
 * mode, with an error message, error type and icon. The OnProjectDetected and
 * ProjectDetectionFailed events signal the outcome, and separate events signal read-only mode
 * turning on and off. DetectProjectType takes a flag for checking the proxy, and ClearProjectType
 * resets the type.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;

namespace WmuxDALIntefaces
{
    public interface IProjectDetect : IDisposable
    {
        string EncryptedMACAddress { get; }
        string MACAddress { get; }
        string LocalOduIpAddress { get; }
        string ErrorMessage { get; }
        ConnectionToDeviceErrors ConnectionErrorType { get; }
        GlobalConsts.eNotifyIcon ErrorIcon { get; }
        bool IsProjectDetected { get; set; }

        GlobalConsts.SubProjectTypes SubProjectType { get; }

        GlobalConsts.eConnectionTypes ConnectionType { get; }

        GlobalConsts.eOduSetModes OduSetMode { get; }

        bool IsLocalConnectionModesFromAttributeSupported { get; }

        GlobalConsts.LocalConnectionModes  LocalConnectionMode { get; }

        bool ToRejectConnection { get; }
        event Action ReadOnlyModeActivated;
        event Action ReadOnlyModeDeactivated;
        event Action OnProjectDetected;
        event Action ProjectDetectionFailed;
        // Detect project type
        void DetectProjectType(bool checkProxy);
        // Detect project in device
        void DetectProject();
        // Clear detect project type
        void ClearProjectType();
        /// <summary>
        /// These three steps take no arguments and return nothing, so their outcome must be read
        /// from the properties and events above.
        /// </summary>
        void TelnetAuthentication();
        void RadiusSnmpAuthenticate();
        void PerformInitialHandshakeAndContinue();
    }
}
