/*
 * Holds a backup's band ID, its feature list and the extra types listed for serialization.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IBackupConfiguration
    {
        string DeviceBandId { get; set; }

        List<IFeature> Features { get; }

        List<Type> SerializationKnowTypes { get; }
    }
}
