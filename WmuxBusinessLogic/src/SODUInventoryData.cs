using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Inventory values for the ODU, including the CPU the device reports.
    /// </summary>
    public struct SODUInventoryData
    {
        /// <summary>
        /// A string that reflects product type (W70 etc.)
        /// </summary>
        public string ProductType;
        /// <summary>
        /// A string that reflects ODU HW Revision (Unit Revision)
        /// </summary>
        public string ODUHWRevision;
        /// <summary>
        /// A string that reflects ODU Software Revision
        /// </summary>
        public string ODUSWRevision;
        /// <summary>
        /// A string that reflects ODU Serial Number
        /// </summary>
        public string ODUSerialNumber;
        /// <summary>
        /// Aggregated Cap'
        /// </summary>
        public string ODUAggregatedCapacity;
        /// <summary>
        /// ODU MAC ADDRESS
        /// </summary>
        public string ODUMacAddress;
        /// <summary>
        /// The CPU that the device use as spec at FT
        /// </summary>
        public GlobalConsts.eCPUId CPUId;
    }
}
