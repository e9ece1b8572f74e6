using System;

namespace WmuxCommonCS
{
    /// <summary>
    /// Carries one scheduled device action; only the action is fixed at construction, and Data and
    /// Id can be set later.
    /// </summary>
    public class SchedulerData
    {
        public SchedulerData( BLConsts.eMpScheduleActions actionName)
        {
            ActionName = actionName;
        }
        public BLConsts.eMpScheduleActions ActionName { get; private set; }
        public object Data { get; set; }
        public string Id { get; set; }
    }

    /// <summary>
    /// Composite key for window instances. 
    /// For now it will contain:
    /// - Window type (full name including namespace)
    /// - Cpe Identifier (in case a window instance will be created for each cpe)
    /// </summary>
    public struct WindowKey
    {
        /// <summary>
        /// wndType must be non-null because its FullName is read.
        /// </summary>
        public WindowKey(Type wndType, string cpeId, string identifier = null)
            : this()
        {
            WindowType = wndType.FullName;
            DeviceId = cpeId;
            // A null identifier is stored as empty. HaveSameProps does the same to its id, so null
            // and "" match each other.
            Identifier = identifier ?? string.Empty;
            // A default(WindowKey) leaves this false, and ToString then returns an empty string.
            IsKey = true;
        }
        // string comparison fastest way
        public bool HaveSameProps(Type inType, string deviceId, string id)
        {
            if (id == null)
            {
                id = string.Empty;
            }
            // For the "SWU" identifier the device id is not compared, so one such window matches
            // any device.
            if (id.Equals("SWU"))
            {
                return WindowType.Equals(inType.FullName) && Identifier.Equals(id);
            }
            return WindowType.Equals(inType.FullName) && DeviceId.Equals(deviceId) && Identifier.Equals(id);
        }
        // window type full name
		public string WindowType { get; private set; }
        // ideal cpeId i.e set as string.Empty
        public string DeviceId { get; private set; }
        // used when we need to open more than 1 instance of window of the same type and same device
        public string Identifier { get; set; }
		// just to check if its key
        public bool IsKey { get; private set; }

		public override string ToString()
        {
            if (IsKey)
            {
                return string.Format("Type: {0}, CpeId: {1}, identifier: {2}", WindowType, DeviceId, Identifier);
            }
            return string.Empty;
        }
    }
}
