using System;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Date and time settings of a device, including the NTP server and a time offset.
    /// </summary>
    public interface IDateTime : IModel, IClonable<IDateTime>
    {
        // To set and/or get NTP server ip address
        string IpNtpServer { get; set; }

        // To set and Get Offset time
        int Offset { get; set; }

        /// <summary>
        /// Current date and time as read from the device.
        /// </summary>
        DateTime RealDateTime { get; }

      
    }

}
