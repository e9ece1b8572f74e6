/*
 * Holds one network configuration as plain strings: an address, default gateway, subnet mask and
 * trap destination. The constructor or UpdateData sets those four together, UpdateOppositeIP sets
 * the opposite address on its own, and the desired address has a public setter. The TrapHosts list
 * can be assigned only from inside the assembly and is emptied when the object is disposed
 * explicitly. No value is parsed or validated, so each getter returns the string exactly as last
 * stored, which may be null.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CIPParamsObj : IDisposable
    {
        /// <summary>
        /// Set by the first Dispose call, so later calls, including the finalizer's, do nothing
        /// further.
        /// </summary>
        private bool m_disposed = false;
        private string m_sIP;
        private string m_sDefaultGateway;
        private string m_sSubnetmask;
        private string m_sTrapDestination;
        private string m_sOppositeIP;
        private string m_sDesiredIP;
        /// <summary>
        /// Stays null until the internal TrapHosts setter assigns a list; Dispose checks for null
        /// before clearing it.
        /// </summary>
        private List<TrapHosts> m_trapHosts;

        #region Constructor
        /// <summary>
        /// Stores the four values as given; the opposite and desired addresses and the trap host
        /// list start out null.
        /// </summary>
        public CIPParamsObj(string p_ipAddress, string p_defaultGateway, string p_subnetMask, string p_trapDestination)
        {
            try
            {
                this.m_sIP = p_ipAddress;
                this.m_sDefaultGateway = p_defaultGateway;
                this.m_sSubnetmask = p_subnetMask;
                this.m_sTrapDestination = p_trapDestination;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }
        #endregion

        #region IDisposable Members
        /// <summary>
        /// Suppressing finalization after a full dispose keeps the finalizer from running the
        /// cleanup a second time.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only an explicit Dispose (disposing true) clears the trap host list; the finalizer path
        /// just marks the object disposed, following the usual rule that finalizers leave other
        /// managed objects alone.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (m_disposed == false)
                {
                    if (disposing)
                    {
                        if (m_trapHosts != null && m_trapHosts.Count > 0)
                        {
                            // Clear empties the list in place, so a caller still holding the list
                            // from the TrapHosts getter sees it empty too.
                            m_trapHosts.Clear();
                        }
                    }
                    m_disposed = true;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        #endregion

        #region Destructor
        ~CIPParamsObj()
        {
            try
            {
                this.Dispose(false);
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Replaces all four values at once; the opposite address, desired address and trap host
        /// list are left untouched.
        /// </summary>
        public void UpdateData(string p_ipAddress, string p_defaultGateway, string p_subnetMask, string p_trapDestination)
        {
            try
            {
                this.m_sIP = p_ipAddress;
                this.m_sDefaultGateway = p_defaultGateway;
                this.m_sSubnetmask = p_subnetMask;
                this.m_sTrapDestination = p_trapDestination;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        public void UpdateOppositeIP(string p_oppositeIP)
        {
            try
            {
                this.m_sOppositeIP = p_oppositeIP;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        #endregion

        #region Properties

        public string IPAddress
        {
            get
            {
                return this.m_sIP;
            }
        }

        public string DefaultGateway
        {
            get
            {
                return this.m_sDefaultGateway;
            }
        }

        public string SubnetMask
        {
            get
            {
                return this.m_sSubnetmask;
            }
        }

        public string TrapDestination
        {
            get
            {
                return this.m_sTrapDestination;
            }
        }

        public string OppositeIP
        {
            get
            {
                return this.m_sOppositeIP;
            }
        }

        public string DesiredIPAddress
        {
            get
            {
                return this.m_sDesiredIP;
            }
            set
            {
                this.m_sDesiredIP = value;
            }
        }

        public List<TrapHosts> TrapHosts
        {
            get { return m_trapHosts; }
            // Only code in this assembly can swap the list, but outside code can still change the
            // contents of the list it gets back.
            internal set { m_trapHosts = value; }
        }
        #endregion

    }
}
