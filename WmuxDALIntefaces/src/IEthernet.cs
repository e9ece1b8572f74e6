/*
 * Cloneable Ethernet model with support flags, a port count, a settable port list and the Wi-Fi
 * power mode.
 */
using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernet : IModel, IClonable<IEthernet>
    {
        bool GbeOduSupported { get; }

        bool PoeSupported { get; }

        int NumberOfPorts { get; }

        IList<IEthernetPort> Ports { get; set; }

        WiFiPowerModes WiFiPowerMode { get; set; }
    }
}
