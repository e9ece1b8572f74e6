/*
 * Contract for uploading a device configuration: back it up into an IBackupConfiguration, write it
 * to a backup file or read it back, and restore it to a device. Results come back through LogoFX
 * callbacks, not return values.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LogoFX.Async;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Provider of Configuration Upload functionality.
    /// </summary>
    public interface IConfigurationUploadProvider
    {
        List<IFeature> Features { get; }

        ObservableCollection<string> Messages { get; }

        /// <summary>
        /// The backup is handed to the callback, so callers must not expect it when this method
        /// returns.
        /// </summary>
        void Backup(IDevice device, ResultCallback<IBackupConfiguration> callback);

        void Restore(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback callback);

        void NewRestore(IDevice device, IBackupConfiguration backupConfiguration, ResultCallback action);

        string SerializeBackupFile(IBackupConfiguration backupConfiguration);

        IBackupConfiguration DeserializeBackupFile(string backupConfigurationFileName);

        /// <summary>
        /// Checks one feature against an agent version number and returns the outcome as a bool.
        /// </summary>
        bool ValidateFeatureVersion(IFeature feature, int agentVersion);

        void InitMessages();

        void ResetDevice(IDevice device);

    }
}
