/*
 * Holds the inventory details of one ODU, copied in one step by InitData from an SODUInventoryData
 * and then exposed through read-only properties. Until InitData runs, name, serial number,
 * capacity and MAC address read as empty strings, the two revisions read as null and CPUId holds
 * the enum's zero value.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CODU
    {
        /// <summary>
        /// No initializer, so both revision fields stay null rather than empty until InitData sets
        /// them.
        /// </summary>
        string m_ODUHWRevision;
        string m_ODUSWRevision;
        string m_Name = string.Empty;
        string m_ODUSerialNumber = string.Empty;
        string m_ODUAggregatedCapacity = string.Empty;
        string m_ODUMacAddr = string.Empty;
        GlobalConsts.eCPUId m_CPUId;

        public CODU(){}

        /// <summary>
        /// Copies each value in turn; if reading one throws, the error is logged and the fields
        /// already assigned keep their new values while the rest keep their old ones.
        /// </summary>
        internal void InitData(SODUInventoryData p_data)
        {
            try
            {
                m_Name = p_data.ProductType;
                m_ODUHWRevision = p_data.ODUHWRevision;
                m_ODUSWRevision = p_data.ODUSWRevision;
                m_ODUSerialNumber = p_data.ODUSerialNumber;
                m_ODUAggregatedCapacity = p_data.ODUAggregatedCapacity;
                m_ODUMacAddr = p_data.ODUMacAddress;
                m_CPUId = p_data.CPUId;
            }
            catch (Exception exe)
            {
                ErrorLogger.addToLog(exe.StackTrace, exe.Message);
            }
        }

        #region properties

        public string Name
        {
            get
            {
                return m_Name;
            }
        }

        public string ODUHWRevision
        {
            get
            {
                return m_ODUHWRevision;
            }
        }

        public string ODUSWRevision
        {
            get
            {
                return m_ODUSWRevision;
            }
        }

        public string ODUSerialNumber
        {
            get
            {
                return m_ODUSerialNumber;
            }
        }

        public string ODUAggregatedCapacity
        {
            get
            {
                return m_ODUAggregatedCapacity;
            }
        }

        public string ODUMacAddress
        {
            get
            {
                return m_ODUMacAddr;
            }
        }

        public GlobalConsts.eCPUId CPUId
        {
            get 
            { 
                return m_CPUId; 
            }
        }
        #endregion
    }
}
