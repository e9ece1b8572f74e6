/*
 * A data contract for a backup. The device band id and the feature list are serialized under the
 * contract name with an empty namespace, while the list of types stays outside the contract and is
 * never written.
 */
using System;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Json;
using System.Collections.Generic;
using System.Xml.Serialization;

using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "BackupConfiguration", Namespace = "")]
    public class BackupConfiguration : IBackupConfiguration
    {
        public BackupConfiguration()
        {
            Features = new List<IFeature>();
            SerializationKnowTypes = new List<Type>();
        }

        [DataMember]
        public string DeviceBandId
        {
            get;
            set;
        }

        [DataMember]
        public List<IFeature> Features
        {
            get;
            private set;
        }

        public List<Type> SerializationKnowTypes
        {
            get;
            private set;
        }
    }
}
