using System;
using System.Collections.Generic;
using LogoFX.Async;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// One part of the configuration that takes part in backup and restore.
    /// </summary>
    public interface IFeature
    {
        /// <summary>
        /// Gets indication value (is feature selected for backup or restore).
        /// </summary>
        bool IsSelected { get; set; }

        /// <summary>
        /// Whether the feature can be chosen.
        /// </summary>
        bool IsEnabled { get; set; }

        string Status { get; set; }

        /// <summary>
        /// Get erros happens in backup or restore process.
        /// </summary>
        string Errors { get; set; }

        /// <summary>
        /// Return the name structure for key at the backup file.
        /// </summary>
        string Name { get;}

        /// <summary>
        /// Models that hold the data of the feature.
        /// </summary>
        List<IModel> DataHolders { get; }

        /// <summary>
        /// Types the serializer must know to read the backup.
        /// </summary>
        List<Type> SerializationKnowTypes { get; }

        /// <summary>
        /// Checks that the feature can be used with the device.
        /// </summary>
        bool Validate(IDevice device);

        void SetModelData(IDevice device, ResultCallback callback);

        void SetModelEc(IDevice device, ResultCallback callback);

        /// <summary>
        /// Stores the device's data in the feature; data can supply values instead.
        /// </summary>
        void Backup(IDevice device,object data = null);

        /// <summary>
        /// Writes the stored data back to the device.
        /// </summary>
        void Restore(IDevice device,ResultCallback callback);
    }

    /// <summary>
    /// Version info of a 2K feature; this interface does not inherit IFeature.
    /// </summary>
    public interface IFeature2K
    {
        FeatureVersion2K Version { get;}
    }

    public interface IFeature5K :IFeature
    {
        FeatureVersion5K Version { get; }
        List<FeatureVersion5K> VersionHistory { get; }
    }
}
