/*
 * Parses an IDU 1000 product type, split on underscores, into IDU type, trunk count and trunk
 * type. This runs after the base class has copied the common inventory fields. A lone
 * GlobalConsts.Unknown token marks a missing unit and zeroes its counts.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CIDU1000 : CIDU
    {      
        public CIDU1000()  
        {
        }
        

        internal override void InitData(SIDUInventoryData p_data)
        {
            base.InitData(p_data);
            try
            {
                String[] str_data = p_data.ProductType.Split(new char[] { '_' });
              
                // The inventory TDM type is taken first. A fourth product-type field overrides it
                // for every type except IDU_MC.
                if (p_data.TDMType != GlobalConsts.eTrunksType.TDM_UNKNOWN)
                {
                    m_TrunksType = p_data.TDMType;
                }
               
                // Marks the unit as absent: trunk counts become 0, the serial shows "--" and both
                // flags are cleared. This overrides counts the base InitData may have copied.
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

                // With only one field, nothing is parsed and the load flags stay unchanged. With
                // exactly two fields, the trunk count is marked as not fetched yet.
                if (str_data.GetUpperBound(0) > 0)
                {
                    // The second field picks the IDU type, with MC and EMC both mapping to IDU_MC.
                    // For example, fields X, E, 4, E1 give IDU_E, 4 trunks and TDM_E1.
                    switch (str_data[1])
                    {
                        case "E":
                            m_type = BLConsts.eIDUType.IDU_E;
                            break;
                        case "D":
                            m_type = BLConsts.eIDUType.IDU_D;
                            break;
                        case "C":
                            m_type = BLConsts.eIDUType.IDU_C; 
                            break;
                        case "R":
                            m_type = BLConsts.eIDUType.IDU_R;
                            break;
                        case "MC":
                        case "EMC":
                            m_type = BLConsts.eIDUType.IDU_MC;
                            break;
                        default:
                            m_type = BLConsts.eIDUType.IDU_UNKWN;
                            break;
                    }

                    if (str_data.Length > 2 && GlobalMethods.IsNumeric(str_data[2]))
                        m_TrunksNumber = Int32.Parse(str_data[2]);
                    else
                        m_TrunksNumber = -1; // Means number of Trunks that were not fetched yet.

                    // IDU_MC units skip this field, so their trunk type comes only from the
                    // inventory TDM type or UpdateTrunksType.
                    if (str_data.Length > 3 && m_type != BLConsts.eIDUType.IDU_MC)
                    {
                        switch (str_data[3])
                        {
                            case "E1":
                                m_TrunksType = GlobalConsts.eTrunksType.TDM_E1;
                                break;
                            case "T1":
                                m_TrunksType = GlobalConsts.eTrunksType.TDM_T1;
                                break;
                            default:
                                m_TrunksType = GlobalConsts.eTrunksType.TDM_UNKNOWN;
                                break;
                        }
                    }

                    m_IDUSerialNumber = p_data.IDUSerialNumber;
                    IsLoaded = true;
                    IsExist = true;
                }
            }
            catch (Exception ex)
            {
                // A failure here is logged, and whatever was assigned before it is kept.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
