/*
 * Performance-monitoring manager for a directly reached CPE device, plus two small holders. One
 * holder pairs a device address and parameter text with a first-time flag; the other pairs that
 * argument with a success result. The manager keeps rows in major-data lists and uses the standard
 * title provider. It offers counter, network and air monitoring when the device supports a second
 * LAN with two Ethernet ports, and remote monitoring otherwise.
 */
namespace WmuxDALImpl
{
    using System.Collections.Generic;
    using WmuxDALIntefaces;

    internal class UpdatesArgument
    {
        internal UpdatesArgument(string address, string parameters, bool firstTime)
        {
            Address = address;
            FirstTime = firstTime;
            Parameters = parameters;
        }

        internal string Parameters { get; private set; }

        internal string Address { get; private set; }

        internal bool FirstTime { get; private set; }
    }

    internal class UpdatesResult
    {
        internal UpdatesResult(bool result, UpdatesArgument argument)
        {
            Result = result;
            Argument = argument;
        }

        internal bool Result { get; private set; }

        internal UpdatesArgument Argument { get; private set; }
    }

    internal class CpeDirectPerfMonitorManager : PerfMonitorManagerBase
    {
        public CpeDirectPerfMonitorManager(IDevice device)
            : base(device)
        {
            RawData = new CMajorPerfDataList();
            CurrenDatatList = new CMajorPerfDataList();
        }
        
        public override IPmTitleProvider GetTitleProvider()
        {
            return new CPmTitleProvider();
        }

        protected override void CreateAvailablePmOptions()
        {
            AvailablePmOptions = new List<PerfMonSite>();
            // Both conditions are needed for the three local sites. Any other device gets only
            // OnRemote, so the list is never empty.
            if (_device.Support.Lan2Supported && _device.Ethernet.NumberOfPorts == 2)
            {
                AvailablePmOptions.Add(PerfMonSite.OnCounter);
                AvailablePmOptions.Add(PerfMonSite.OnNetwork);
                AvailablePmOptions.Add(PerfMonSite.OnAir);
            }
            else
            {
                AvailablePmOptions.Add(PerfMonSite.OnRemote);
            }
        }

        public override void Init()
        {
            // Picks the first option, OnCounter or OnRemote, and sets it before base.Init runs.
            // AvailablePmOptions must already be filled, or this indexing throws.
            MonitorSite = AvailablePmOptions[0];
            base.Init();
        }
    }
}
