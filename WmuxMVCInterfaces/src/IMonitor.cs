//The file IMonitor.cs define the interface of Monitor object

namespace WmuxMVCInterfaces
{
    using System;
    using System.Data;
    using System.Threading;
    using WmuxCommonCS;

    //This interface defines the properties and methods of the Monitor Object

    public interface IMonitor
    {
        /// <summary>
        /// Period is the polling interval used between StartMonitor and StopMonitor.
        /// </summary>
        int     Period { get; set; }          //Properties
        void UpdateStatus();               //Methods
        void StopMonitor();
        void StartMonitor();
        void Clear();
        /// <summary>
        /// Clear resets local values, while ClearRemote clears the counters on the remote unit.
        /// </summary>
        void ClearRemote();
        void Dispose();

        void ClearCounters();

        /// <summary>
        /// Detaches the monitor controls from their host before Dispose.
        /// </summary>
        void RemoveMonitorControls();
        void UpdateGSSStatus();
    }
}
