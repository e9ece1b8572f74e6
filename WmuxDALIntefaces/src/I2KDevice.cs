/*
 * Describes a 2K device as read-only views of its support flags, product, channel manager, QoS,
 * HSS, asymmetry, RSS, throughput and rate data; ISupport2K and IQoS add no members of their own.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface ISupport2K : ISupport
    {
    }

    public interface I2KProduct : IProduct, IClonable<I2KProduct>
    {
    }

    public interface IQoS
    {
    }

    public interface I2KDevice: IDeviceBase
    {
        ISupport2K Support { get; }

        I2KProduct Product { get; }

        IChannelManager ChannelManager { get; }

        IQoS QoS { get; }

        string Rate { get; }

        IHssData HssData { get; }

        IAsymmetric AsymmetricConfig { get; }

        int WorkingMode { get; }

        IRss RssData { get; }

        IThroughput Throughput { get; }

        int Range { get; }

        IInfoRate InfoRate { get; }
    }
}
