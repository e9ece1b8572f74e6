/*
 * CPE data layer that exposes the direct-sector CPE, records user events and samples monitor
 * output as string pairs.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface ICpeDataLayer : IUserDataLayer, IDisposable
    {     
        ICpeDirectSector CpeDirect { get; }

        void AddUserEventToOutput(string data);

        Dictionary<string, string> OutputMonitorSample();
    }
}
