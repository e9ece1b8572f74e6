using System;
using System.Collections.Generic;

using WmuxCommonCS;
namespace WmuxDALCommon
{
    /// <summary>
    /// A class which encapsulates bit mask representing supported features based on the SNMP agent version.
    /// The logic was taken from Access Daemon code (and still agent version constants should be fetched from that code)
    /// </summary>
    public abstract class CSupportedFeaturesObj : System.IDisposable
    {
        #region public Methods/Props

        public CSupportedFeaturesObj()
        {
            try
            {
                // This runs from the base constructor, before the derived constructor body, so
                // InitSupportedFeaturesTable must not depend on state that the derived constructor
                // sets.
                InitSupportedFeaturesTable();
            }
            catch (Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }
        /// <summary>
        /// Update the instance of the object with supported feature mask, based on given SNMP agent version.
        /// SNMP agent version contain major/minor attributes.
        /// </summary>
        /// <param name="p_major">Any positive number that starts from 4 and up</param>
        /// <param name="p_minor">Any positive number</param>
        /// <returns>True on success. False if attributes are out of range, no supported features map matches given version or any other exception</returns>
        public bool UpdateSupportedFeatures(int p_major, int p_minor)
        {
            try
            {
                m_major = p_major;
                m_minor = p_minor;

                int p_release = 0;
                int tempLastVersion = 0;
                long supportedFeatures = 0;
                bool p_bOK = false;
                m_releaseNotSupported = false; //initial state is that release is supported

                if (GlobalMethods.IsNumeric(m_major) == true && GlobalMethods.IsNumeric(m_minor) == true)
                {
                    // A zero major or minor returns false, and the mask and flags other than
                    // m_releaseNotSupported are left from the previous call.
                    if (m_major != 0 && m_minor != 0)
                    {
                        p_release = m_minor;
                        // For example, 7.12 becomes 7 * 100 + 12 = 712. A minor of 100 or more
                        // overlaps the next major.
                        m_AgentVersion = m_major * MAJOR_AGENT_VERSION_MULT + p_release;

                        tempLastVersion = GetLastSupportedVersion(m_major);

                        // if agent version is greater then our last released version (future agents) update with max released supported bitmask
                        if (m_AgentVersion > tempLastVersion)
                        {
                            // Future versions are clamped to the last known version of that major
                            // and use its mask.
                            m_AgentVersion = tempLastVersion;
                            m_futureAgentVersion = true;
                        }
                        else
                        {
                            m_futureAgentVersion = false;
                        } //else AgentVersion < (last supported version)

                        if (m_supportedFeaturesTable.ContainsKey(m_AgentVersion))
                        {
                            supportedFeatures = System.Convert.ToInt64(m_supportedFeaturesTable[m_AgentVersion]);
                            // A mask of zero or less returns false and keeps the previous
                            // m_supportedMask.
                            if (supportedFeatures > 0)
                            {
                                m_supportedMask = supportedFeatures;
                                p_bOK = true;
                            }
                        }
                        else
                        {
                            // m_supportedMask keeps whatever it held before when the version has
                            // no entry.
                            m_releaseNotSupported = true;
                        }
                    }
                }
                return p_bOK;
            }
            catch (Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
                return false;
            }
        }

        /// <summary>
        /// Public property to access Mask (private)
        /// </summary>
        public long SupportedMask
        {
            get { return m_supportedMask; }
        }

        /// <summary>
        /// return the maximum supported mask based on the sec version
        /// </summary>
        /// <param name="p_agentVersion"></param>
        /// <returns></returns>
        public int get_SupportedBitmask(int p_agentVersion)
        {
            try
            {
                if (m_supportedFeaturesTable.ContainsKey(p_agentVersion))
                {
                    // A mask above the Int32 range makes Convert.ToInt32 throw; that is logged,
                    // and 0 is returned.
                    return System.Convert.ToInt32(m_supportedFeaturesTable[p_agentVersion]);
                }
            }
            catch (Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
            
            return 0;
        }

        /// <summary>
        /// Returns True if the current HSU running a future release agent version
        /// </summary>
        public bool FutureAgentVersion
        {
            get { return m_futureAgentVersion; }
        }

        public int AgentVersion
        {
            get { return m_AgentVersion; }

        }

        public bool ReleaseNotSupported
        {
            get { return m_releaseNotSupported; }
        }
        #endregion

        #region Disposal

        /// <summary>
        /// Dispose the object and its entire list and behaviors.
        /// Implements Disposable pattern
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Actual implementation of the Disposing of class members
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        // After disposal the table is null, so later version lookups fail into
                        // their catch blocks and return false or 0.
                        if (m_supportedFeaturesTable != null)
                        {
                            m_supportedFeaturesTable.Clear();
                            m_supportedFeaturesTable = null;
                        }
                    }
                    m_disposed = true;
                }
            }
            catch (Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        #endregion

        #region Abstract
        /// <summary>
        /// Fill the members with the correct table bit masks
        /// Should be called by the derived object logic using abstract initialization method
        /// </summary>
        protected abstract void InitSupportedFeaturesTable();
        public abstract int GetLastSupportedVersion(int p_majorSNMPAgentVersion);
        #endregion

        #region Data Members

        //Disposal
        private bool m_disposed;

        //SNMP agent versions are SNMPAgentVersion = m_major * 100 + m_minor e.g. 712 = 7.12.* = Version 7.12
        private int m_major;
        private int m_minor;
        private int m_AgentVersion;

        //flags
        private bool m_futureAgentVersion;
        private bool m_releaseNotSupported;

        //Rate of movment
        protected const int MAJOR_AGENT_VERSION_MULT = 100;

        /// <summary>
        /// Holds Key = Agent version, Value = Bitmask, implementation in derived class
        /// </summary>
        protected SortedList<int, long> m_supportedFeaturesTable;
        
        protected long m_supportedMask;
        
        #endregion
    }
}
