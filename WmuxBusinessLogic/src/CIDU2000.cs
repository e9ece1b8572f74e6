/*
 * Parses an IDU 2000 product type much like CIDU1000, with three differences. It only accepts
 * strings whose first field is IDU, only recognises MC and EMC, and always takes the trunk type
 * from the inventory TDM type instead of a fourth field.
 */
using System;
using WmuxCommonCS;
using System.Diagnostics;

namespace WmuxBusinessLogic
{
    public class CIDU2000 : CIDU
    {
        public CIDU2000()  
        {
        }

        internal override void InitData(SIDUInventoryData p_data)
        {
            base.InitData(p_data);
            try
            {
                String[] str_data = p_data.ProductType.Split(new char[] { '_' });
                
                // Set before any check, so even the early returns keep the inventory TDM type,
                // including TDM_UNKNOWN.
                m_TrunksType = p_data.TDMType;
                       
                if (str_data.Length == 1 && str_data[0].Equals(GlobalConsts.Unknown))
                {
                    m_TrunksNumber = 0;
                    m_IDUSerialNumber = "--";
                    m_mountedTrunksNumber = 0;
                    m_licensedTrunksNumber = 0;
                    IsLoaded = false;
                    IsExist = false;
                    return;
                }

                if (str_data.GetUpperBound(0) > 0)
                {
                    // Any other prefix returns here, leaving the type, count, serial and load
                    // flags as they were.
                    if (str_data[0] != "IDU")
                        return;

                    switch (str_data[1])
                    {
                        case "MC":
                        case "EMC":
                            m_type = BLConsts.eIDUType.IDU_MC;
                            break;
                        // Other second fields leave m_type unchanged; on a new instance that is
                        // IDU_UNKWN.
                        default:
                            break;
                    }

                    if (str_data.Length > 2 && GlobalMethods.IsNumeric(str_data[2]))
                        m_TrunksNumber = Int32.Parse(str_data[2]);
                    else
                        m_TrunksNumber = -1; // Means number of Trunks that were not fetched yet.

                    m_IDUSerialNumber = p_data.IDUSerialNumber;
                    IsLoaded = true;
                    IsExist = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
