using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Inventory values for the IDU. The trunk counts can be zero, and zero has meaning for
    /// callers.
    /// </summary>
    public struct SIDUInventoryData
    {
        /// <summary>
        /// A string that reflects product type (W70 etc.)
        /// </summary>
        public string ProductType;
        /// <summary>
        /// A string that reflects IDU HW Revision (Unit Revision)
        /// </summary>
        public string IDUHWRevision;
        /// <summary>
        /// A string that reflects IDU Software Revision
        /// </summary>
        public string IDUSWRevision;
        /// <summary>
        /// A string that reflects IDU Serial Number
        /// </summary>
        public string IDUSerialNumber;
        /// <summary>
        /// A string that reflects IDU TrunkType in a StringFormat (Standard,JTT,E1 etc)
        /// </summary>
        public GlobalConsts.eTrunksType TDMType;
        /// <summary>
        /// A string that reflects number of Mounted trunks (important for zero)
        /// </summary>
        public int MountedTrunksNumber;
        /// <summary>
        /// A string that reflects Number of Licensed trunks (important for zero)
        /// </summary>
        public int LicensedTrunksNumber;
    }
}
