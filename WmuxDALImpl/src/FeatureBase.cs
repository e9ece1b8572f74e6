/*
 * Shared base for configuration features. Each feature holds a list of captured model objects,
 * exposes selection and progress state for binding, and declares the validate, write, backup and
 * restore operations that subclasses implement. FeatureBase5K and FeatureBase2K each add a
 * serialized Version of their own version type.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using LogoFX.Async;
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "Feature", Namespace = "")]
    public abstract class FeatureBase : Model, IFeature
    {
        private string _status;
        private string _errors;

        public abstract string Name
        {
            get;
        }

        /// <summary>
        /// Serialized with the feature; subclasses fill it in Backup and read it back when writing
        /// to a device.
        /// </summary>
        [DataMember]
        public List<IModel> DataHolders { get; protected set; }

        /// <summary>
        /// Not serialized; subclass constructors add the concrete model types their holders may
        /// have.
        /// </summary>
        public List<Type> SerializationKnowTypes { get; protected set; }

        protected FeatureBase()
        {
            DataHolders = new List<IModel>();
            SerializationKnowTypes = new List<Type>();
        }

        public bool IsSelected { get; set; }

        public bool IsEnabled { get; set; }

        public string Status
        {
            get => _status;
            // Each assignment raises a property-changed notification, even when the value is
            // unchanged.
            set
            {
                _status = value;
                OnPropertyChanged(() => Status);
            }
        }

        public string Errors
        {
            get => _errors;
            set
            {
                _errors = value;
                OnPropertyChanged(() => Errors);
            }
        }

        public abstract bool Validate(IDevice device);

        public abstract void SetModelData(IDevice device, ResultCallback callback);
        public abstract void SetModelEc(IDevice device, ResultCallback callback);

        public abstract void Backup(IDevice device, object data = null);

        public abstract void Restore(IDevice device, ResultCallback callback);
    }

    [DataContract(Name = "Feature5k", Namespace = "")]
    public abstract class FeatureBase5K : FeatureBase, IFeature5K
    {
        [DataMember]
        public FeatureVersion5K Version { get; protected set; }

        /// <summary>
        /// Not serialized, unlike Version.
        /// </summary>
        public List<FeatureVersion5K> VersionHistory { get; protected set; }
    }

    [DataContract(Name = "Feature2k", Namespace = "")]
    public abstract class FeatureBase2K : FeatureBase, IFeature2K
    {
        [DataMember]
        public FeatureVersion2K Version { get; protected set; }

    }
}
