/*
 * Serves as the base for objects that mirror one side of a link. It keeps the device manager and
 * the side flag, and derives the community types from that flag. Pending writes are collected as
 * CObjItem entries: subclasses queue values with addDirtyAttribute, then call setObjData, which
 * hands the whole list to the manager with the community type and empties it. Dispose runs once
 * and drops both the manager and the list.
 */
using System;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using System.Collections;
using static WmuxCommonCS.BLConsts;

namespace WmuxBusinessLogic
{
    public abstract class CReflectionObj : IDisposable
    {
        /// <summary>
        /// Values are positions in the dot-separated general cookie; position 0 has no name here.
        /// </summary>
        protected enum eGeneralCookies
        {
            eGCBRS = 1,
            eGCAntennaGainAccepted,
        }

        // Flag: Has Dispose already been called?
        private bool m_disposed = false;

        #region Members

        protected CDeviceManagerBase m_ODUManager;
        protected Boolean m_isLocal;
        protected GlobalConsts.eCommunityType m_communityType;
        protected GlobalConsts.eCommunityType m_oppositeCommunityType;

        /// <summary>
        /// Pending writes in the order they were queued. Two entries for the same field are both
        /// kept and both sent.
        /// </summary>
        private ArrayList m_dirtyAttributes;

        protected const int MIB_DEFAULT_INDEX = 0;
        protected const char POINT_DELIMETER_CHAR = '.';

        #endregion

        #region comman

        public Boolean IsDirtyAttributes
        {
            get { return (m_dirtyAttributes.Count > 0); }
        }

        /// <summary>
        /// p_isLocal sets the community type to eLocalMember, with eRemoteMember as the opposite;
        /// false gives the reverse. Exceptions are logged, not thrown.
        /// </summary>
        public CReflectionObj(CDeviceManagerBase p_ODUReflectionManager, bool p_isLocal)
        {
            try
            {
                m_ODUManager = p_ODUReflectionManager;
                m_isLocal = p_isLocal;
                m_dirtyAttributes = new ArrayList();
                setCommunityType(m_isLocal);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Standard dispose pattern: Dispose(true) releases through kill, then finalization is
        /// skipped.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            try
            {
                // Check to see if Dispose has already been called.
                if (!m_disposed)
                {
                    // If disposing equals true, dispose all managed 
                    // and unmanaged resources.
                    if (disposing)
                    {
                        kill();
                    }
                    m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        protected abstract bool UpdateObjData(GlobalConsts.eQueryStages p_queryStage);

        /// <summary>
        /// Queues at MIB index 0.
        /// </summary>
        protected void addDirtyAttribute(eObjFields p_objField, object p_value)
        {
            try
            {

                addDirtyAttribute(p_objField, p_value, MIB_DEFAULT_INDEX);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A null value is dropped without error. Otherwise a CObjItem records the field's number,
        /// the value's runtime type, the value and the MIB index as text; index 0 becomes "0". The
        /// list is recreated if it was released.
        /// </summary>
        protected void addDirtyAttribute(eObjFields p_objField, object p_value, int p_MIBIndex)
        {
            try
            {

                eObjFields objFieldEnum = 0;//needs to init variable
                CObjItem objItem = null;

                if (p_value == null)
                {
                    return;
                }
                if (m_dirtyAttributes == null)
                {
                    m_dirtyAttributes = new ArrayList();
                }

                objFieldEnum = p_objField;

                objItem = new CObjItem(Convert.ToInt32(objFieldEnum), p_value.GetType(), p_value, p_MIBIndex.ToString());
                m_dirtyAttributes.Add(objItem);

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void removeDirtyAttributes()
        {
            try
            {
                if (m_dirtyAttributes != null)
                {
                    m_dirtyAttributes.Clear();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void setCommunityType(bool p_isLocal)
        {
            try
            {
                if (p_isLocal)
                {
                    m_communityType = GlobalConsts.eCommunityType.eLocalMember;
                }
                else
                {
                    m_communityType = GlobalConsts.eCommunityType.eRemoteMember;
                }

                m_oppositeCommunityType = getOppositeCommunityType(m_communityType);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Nulling the manager makes later setObjData calls return false without sending.
        /// </summary>
        private void freeResources()
        {
            try
            {
                m_ODUManager = null;
                if (m_dirtyAttributes != null)
                {
                    removeDirtyAttributes();
                    m_dirtyAttributes = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// clears all memory locations used by this instance
        /// </summary>
        private void kill()
        {
            try
            {
                freeResources();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
     
        /// <summary>
        /// Sends all pending attributes in one call and clears them afterwards, whether or not the
        /// manager reports success. With nothing pending, it returns true. It returns false when
        /// the manager or the list is gone, or when an exception occurs.
        /// </summary>
        public bool setObjData()
        {
            try
            {
                bool b_result = false;
                if (m_ODUManager != null && m_dirtyAttributes != null)
                {
                    if (m_dirtyAttributes.Count > 0)
                    {
                        b_result = m_ODUManager.SetObjData(ref m_dirtyAttributes, m_communityType);
                        removeDirtyAttributes();
                    }
                    else
                    {
                        b_result = true;// nothing changed
                    }
                }
                return (b_result);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return (false);
            }
        }

        /// <param name="p_originCommunityType">Community type of the actual ODU used</param>
        public GlobalConsts.eCommunityType getOppositeCommunityType(GlobalConsts.eCommunityType p_originCommunityType)
        {
            try
            {
                // Local and remote swap with each other; any other value maps to eUndefined.
                switch (p_originCommunityType)
                {
                    case GlobalConsts.eCommunityType.eLocalMember:
                        return GlobalConsts.eCommunityType.eRemoteMember;

                    case GlobalConsts.eCommunityType.eRemoteMember:
                        return GlobalConsts.eCommunityType.eLocalMember;

                    default:
                        return GlobalConsts.eCommunityType.eUndefined;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return GlobalConsts.eCommunityType.eUndefined;
            }
        }

        #endregion
    }
}
