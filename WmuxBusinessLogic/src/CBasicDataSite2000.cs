/*
 * Specializes the basic per-site data object for one site type. Construction turns on the global
 * CBW-supported flag, and each UpdateData call first lets the base class handle the incoming
 * details, then passes site, rate and mode values to their wrappers. Trunk, Ethernet and RFD
 * values are handled only for the master community, where the displayed trunk count comes from the
 * active-trunks mask. CurrentTrunksNbr and IsServiceUpdateNeed read those wrappers, while
 * CurrentRateObj and CurrentTrunks throw for this site type.
 */
using System;
using WmuxCommonCS;
using WmuxDALImpl;
using static WmuxBusinessLogic.Link;

namespace WmuxBusinessLogic
{
    public class CBasicDataSite2000 : CBasicDataObj, IDisposable
    {
        public CBasicDataSite2000(bool p_isLocal)
            : base(p_isLocal)
        {
            // This is a process-wide setting, so creating any instance changes what other code
            // reading GlobalConsts.CBWSupported sees.
            GlobalConsts.CBWSupported = true;
        }

        /// <summary>
        /// destructor will be here for during debug step don't remove it
        /// </summary>
        ~CBasicDataSite2000()
        {
            try
            {
                Dispose();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private bool m_disposed = false;

        #region Implementation of IDisposable

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Holds nothing to release; it only records disposal, and the finalizer reaches it through
        /// Dispose().
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (!m_disposed)
                {
                    m_disposed = true;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion Implementation of IDisposable

        internal override void UpdateData(GlobalConsts.eLinkStatus p_eLinkStatus,
                                          SBasicDataDetails p_details,
                                          GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                base.UpdateData(p_eLinkStatus, p_details, p_communityType);

                BasicValueWrapper.IsValueChanged(m_SiteNameObj, p_details.SiteName);
                BasicValueWrapper.IsValueChanged(m_CurrentRateIndexObj, p_details.CurrentRateIndex);
                BasicValueWrapper.IsValueChanged(m_RFDObj, p_details.RFD);
                BasicValueWrapper.IsValueChanged(m_LinkLockObj, p_details.LinkLock);
                BasicValueWrapper.IsValueChanged(m_OperationModeObj, p_details.OperationMode);

                // The rate shown is the alternative rate text of the local site's current rate,
                // not a value taken from p_details.
                m_LinkDetails.CurrentRate = LocalSiteReflector.CurrentRate.AlternativeRateValue;

                // For any other community type the trunk, Ethernet and RFD state is left
                // untouched.
                if (p_communityType == LinkManager.MasterCommunityType)
                {
                    // The trunk count is taken from the incoming active-trunks mask, as
                    // CurrentTrunksNbr counts it once the wrappers below are updated. When the
                    // incoming details report Ethernet off, -1 is passed instead, so the display
                    // shows no trunk count.
                    if (p_details.EthernetActive)
                        m_LinkDetails.Trunks = GlobalMethods.getServicesDisplayValue(GlobalMethods.bitmaskToTrueCount(p_details.ActiveTrunks), p_details.TrunksType);
                    else
                        m_LinkDetails.Trunks = GlobalMethods.getServicesDisplayValue(-1, p_details.TrunksType);

                    // Read after the RFD wrapper has been passed p_details.RFD above, and
                    // published process-wide.
                    GlobalConsts.RFD = m_RFDObj.AttrValue;

                    BasicValueWrapper.IsValueChanged(m_AvailableTrunksObj, p_details.AvailableTrunks);
                    BasicValueWrapper.IsValueChanged(m_ActiveTrunksObj, p_details.ActiveTrunks);
                    BasicValueWrapper.IsValueChanged(m_EthernetActive, p_details.EthernetActive);
                    BasicValueWrapper.IsValueChanged(m_AvailableTrunksT1Obj, p_details.AvailableTrunksT1);
                    BasicValueWrapper.IsValueChanged(m_EthernetAvailableObj, p_details.EthernetAvailable);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        internal override void ResetData()
        {
            try
            {
                base.ResetData();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private ValueWrapperInt m_TotalTxPowerValueObj = new ValueWrapperInt(-1, true);

        public override int CurrentTrunksNbr
        {
            get
            {
                // -1 means Ethernet is inactive, matching the -1 that UpdateData passes for
                // display in that case.
                if (!m_EthernetActive.AttrValue)
                    return -1;

                return GlobalMethods.bitmaskToTrueCount(m_ActiveTrunksObj.AttrValue);
            }
        }

        internal override Boolean IsServiceUpdateNeed
        {
            get
            {
                try
                {
                    // A change in Ethernet availability, RFD or site name alone does not make this
                    // true.
                    Boolean isUpdateNeeded = m_ActiveTrunksObj.IsChanged ||
                                            IsLinkStatusChanged || m_AvailableTrunksObj.IsChanged ||
                                            m_AvailableTrunksT1Obj.IsChanged ||
                                            m_EthernetActive.IsChanged;

                    return isUpdateNeeded;
                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    return false;
                }
            }
        }

        internal override WmuxDALImpl.ValueWrapperInt CurrentRateObj
        {
            // Every read of this member, and of CurrentTrunks below, throws, so callers must not
            // use them for this site type.
            get { throw new Exception("The method or operation is not implemented in WL2000."); }
        }

        public override GlobalConsts.Trunks CurrentTrunks
        {
            get { throw new Exception("The method or operation is not implemented in WL2000."); }
        }
    }
}
