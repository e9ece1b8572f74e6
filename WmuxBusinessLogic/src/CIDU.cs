/*
 * Base for IDU inventory models. It holds name, revisions, trunk counts, trunk type, IDU type and
 * serial number, all exposed read-only. InitData here copies the common inventory fields. Derived
 * classes call it first and then parse the product type into type, trunk number, trunk type,
 * serial and the load flags.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public abstract class CIDU
    {
        protected int m_mountedTrunksNumber;
        protected int m_licensedTrunksNumber;

        private String m_Name = String.Empty;
        private String m_IDUHWRevision = String.Empty;
        private String m_IDUSWRevision = String.Empty;

        /// <summary>
        /// Stays -1 until a product type supplies a numeric trunk count. Derived classes also set
        /// it back to -1 when that field is missing or not numeric.
        /// </summary>
        protected Int32 m_TrunksNumber = -1;
        protected GlobalConsts.eTrunksType m_TrunksType = GlobalConsts.eTrunksType.TDM_UNKNOWN;
        protected BLConsts.eIDUType m_type = BLConsts.eIDUType.IDU_UNKWN;
        protected String m_IDUSerialNumber = String.Empty;
       
        /// <summary>
        /// Starts unloaded and absent. A derived InitData sets both flags true only after it has
        /// parsed the product type.
        /// </summary>
        public CIDU() 
        {
            IsLoaded = false;
            IsExist = false;
        }

        /// <summary>
        /// Counts of -1 in the inventory data are skipped, so the previous value stays in place.
        /// </summary>
        internal virtual void InitData(SIDUInventoryData p_data)
        {
            m_Name = p_data.ProductType;
            m_IDUHWRevision = p_data.IDUHWRevision;
            m_IDUSWRevision = p_data.IDUSWRevision;
            if(p_data.MountedTrunksNumber != -1)
                m_mountedTrunksNumber = p_data.MountedTrunksNumber;
            if (p_data.LicensedTrunksNumber != -1)
                m_licensedTrunksNumber = p_data.LicensedTrunksNumber;
        }

        /// <summary>
        /// Only an IDU_MC unit takes the trunk type from here. Other types keep the value set
        /// during InitData.
        /// </summary>
        internal void UpdateTrunksType(GlobalConsts.eTrunksType p_type)
        {
            if(m_type == BLConsts.eIDUType.IDU_MC)
                m_TrunksType = p_type;
        }


        public string Name
        {
            get
            {
                return m_Name;
            }
        }

        public Int32 TrunksNbr
        {
            get
            {
                return m_TrunksNumber;
            }
        }



        public GlobalConsts.eTrunksType TrunksType
        {
            get
            {
                return m_TrunksType;
            }
        }

        /// <summary>
        /// TDM_NONE and TDM_UNKNOWN share the wmuxTDMNone text; any other trunk type returns null.
        /// </summary>
        public String TrunksTypeDesc
        {
            get
            {
                switch (m_TrunksType)
                {
                    case GlobalConsts.eTrunksType.TDM_E1:
                        return "E1";
                    case GlobalConsts.eTrunksType.TDM_T1:
                        return "T1";
                    case GlobalConsts.eTrunksType.TDM_NONE:
                    case GlobalConsts.eTrunksType.TDM_UNKNOWN:
                        return GlobalConsts.wmuxTDMNone;
                    default:
                        return null;
                }
            }
        }

       public string IDUHWRevision
        {
            get
            {
                return m_IDUHWRevision;
            }
        }

       public string IDUSWRevision
        {
            get
            {
                return m_IDUSWRevision;
            }
        }

       public BLConsts.eIDUType Type
        {
            get
            {
                return m_type;
            }
        }

       public Boolean IsLoaded { get; protected set; }

       public Boolean IsExist { get; internal set; }

       public int MountedTrunksNbr 
       {
           get { return m_mountedTrunksNumber; }
       }

       public int LicensedTrunksNbr
       {
           get { return m_licensedTrunksNumber; }
       }

       public string IDUSerialNumber
       {
           get { return m_IDUSerialNumber; }
       }
    } // End of class CIDU
}
