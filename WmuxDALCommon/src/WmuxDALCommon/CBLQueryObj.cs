/*
 * Describes a business-logic query by its stage and by whether it is single or multi. From these
 * it derives the Key that BLQueue uses to drop duplicate pending queries, so two queries with the
 * same stage and cardinality count as the same.
 */
using WmuxCommonCS;

namespace WmuxDALCommon
{
    public class CBLQueryObj
    {
        #region enumeration
        private enum eQueryStates
        {
            eSingle = 0, 
            eMulti = 1
        }
        #endregion

        #region private members
        private GlobalConsts.eQueryStages m_type;
        private bool m_isSingle;
        #endregion

        #region protected members
        protected string m_key;
        #endregion

        #region properties
        public GlobalConsts.eQueryStages QueryType
        {
            get { return m_type; }
        }

        public bool IsSingle
        {
            get { return m_isSingle; }
        }

        internal string Key
        {
            get { return m_key; }
        }
        #endregion

        #region c'tor
        /// <summary>
        /// The Key is the stage name followed by eSingle or eMulti, so a single query of stage X
        /// gets "XeSingle".
        /// </summary>
        public CBLQueryObj(GlobalConsts.eQueryStages p_queryType, bool p_isSingle)
        {
            m_type = p_queryType;
            m_isSingle = p_isSingle;
            if (m_isSingle)
            {
                m_key = p_queryType.ToString() + eQueryStates.eSingle.ToString();
            }
            else
            {
                m_key = p_queryType.ToString() + eQueryStates.eMulti.ToString();
            }
        }
        #endregion
    }
}
