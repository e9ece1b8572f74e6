/*
 * Maps an SNMP agent's major and minor version to a feature bitmask. The constructor has the
 * subclass fill a sorted table keyed by major*100+minor. UpdateSupportedFeatures builds that key
 * and caps it at the subclass's last known version for the major, then looks up the mask and
 * updates SupportedMask, FutureAgentVersion, AgentVersion and ReleaseNotSupported. After Dispose
 * the table is gone, so updates that reach the lookup log an error and return false.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    /// <summary>
    /// WMuxsupported features.
    /// </summary>

    public abstract class SupportedFeaturesBase : IDisposable
    {
        #region Members

        private bool m_disposed = false; //flag indicating  dispose occurs
        protected SortedList<int, long> _supportedFeaturesTable;
        /// <summary>
        /// Example: major 4, minor 1 gives agent version 401.
        /// </summary>
        protected const int MAJOR_AGENT_VERSION_MULT = 100;

        #endregion

        /// <summary>
        /// The supported features table.
        /// </summary>

        protected abstract void InitSupportedFeaturesTable();

        protected abstract int GetLastSupportedVersion(int majorAgentVersion);

        /// <summary>
        /// Constructor.
        /// </summary>
        protected SupportedFeaturesBase()
        {
            try
            {
                // The override runs before any subclass constructor body, so it may rely only on
                // fields declared here.
                InitSupportedFeaturesTable();
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        // Update supported features
        internal bool UpdateSupportedFeatures(int major, int minor)
        {
            try
            {
                int realMinorVer = 0;
                int lastSupportedVer = 0;
                long tmpMask = 0;
                bool isSupportedVersion = false;

                ReleaseNotSupported = false;
                // A zero major or minor returns false and leaves every output except
                // ReleaseNotSupported unchanged.
                if (GlobalMethods.IsNumeric(major) && GlobalMethods.IsNumeric(minor)
                    && major != 0 && minor != 0)
                {
                    realMinorVer = minor;

                    AgentVersion = major * MAJOR_AGENT_VERSION_MULT + realMinorVer;

                    //check for the case that new version that logs are received for 
                    // does not exist in the configured agent versions and is higher the last one

                    lastSupportedVer = GetLastSupportedVersion(major);
                    // Example with Savanna: 5.3 gives 503, which exceeds the last known version
                    // 401, so AgentVersion becomes 401 and FutureAgentVersion is set.
                    if (AgentVersion > lastSupportedVer)
                    {
                        AgentVersion = lastSupportedVer;
                        FutureAgentVersion = true;
                    }

                    else
                    {
                        FutureAgentVersion = false;
                    }

                    //all other cases

                    if (_supportedFeaturesTable.ContainsKey(AgentVersion)) //supported feature table includes the orig  index 
                    {
                        tmpMask = Convert.ToInt64(_supportedFeaturesTable[AgentVersion]);

                        // A non-positive mask returns false without setting ReleaseNotSupported.
                        if (tmpMask > 0) // set new mask
                        {
                            SupportedMask = tmpMask;
                            isSupportedVersion = true;
                        }
                    }

                    else // agent version not exists in the suppoted features table
                    {
                        // Reached when the capped version is not a table key.
                        ReleaseNotSupported = true;
                    }
                }
                return isSupportedVersion;
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Keeps the last positive mask found; failed updates do not reset it.
        /// </summary>
        public long SupportedMask { get; private set; }

        internal bool FutureAgentVersion { get; private set; }

        internal int AgentVersion { get; private set; }

        public bool ReleaseNotSupported { get; private set; }

    #region Implementation of IDisposable

        public void Dispose()
        {
            this.Dispose(true);
        }

        /// <summary>
        /// The table is cleared and dropped once; later calls do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        if (_supportedFeaturesTable != null)
                        {
                            _supportedFeaturesTable.Clear();
                            _supportedFeaturesTable = null;
                        }
                    }
                    m_disposed = true;
                }
            }

            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

    #endregion
    }
}
