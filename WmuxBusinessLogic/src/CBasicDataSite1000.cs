/*
 * Extends the shared link data with rate, site name, RFD, lock, operation mode and the trunk and
 * Ethernet service state of one link side. UpdateData runs the base update first and then the
 * per-link fields. Only for a Site1000 or unknown project type with the master community does it
 * publish the RFD to GlobalConsts, refresh the trunk wrappers, derive the current trunks mask and
 * rebuild the trunks display text. Trunk counts come from the mask as log2(mask + 1), rounded.
 */
using System;
using WmuxCommonCS;
using WmuxDALImpl;


namespace WmuxBusinessLogic
{
    #region class CBasicDataSite1000
    /// <summary>
    /// This class represents Site1000 Data
    /// </summary>
    public class CBasicDataSite1000 : CBasicDataObj, IDisposable
    {
        #region MEMBER VARIABLES

        private bool m_disposed;
        /// <summary>
        /// Trunk mask derived from the last master update; NOT_DEFINED when Ethernet is inactive or
        /// after ResetData.
        /// </summary>
        private GlobalConsts.Trunks m_currentTrunks = GlobalConsts.Trunks.NOT_DEFINED;

        

        #endregion MEMBER VARIABLES

        public CBasicDataSite1000(bool p_isLocal)
            : base(p_isLocal)
        {
        }


        #region IDisposable Members

        /// <summary>
        /// Disposes the resources associated with the Object.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// Disposes the Object and releases its resources.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                // Only sets the disposed flag; later calls find it set and change nothing.
                if (!(this.m_disposed))
                {
                    this.m_disposed = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion IDisposable Members

        private void UpdateCurrentServices(int p_currentTrunks, bool p_ethernetActive)
        {
            try
            {
                // An inactive Ethernet overrides any trunk value, so the mask becomes NOT_DEFINED
                // even when trunks are reported; otherwise the raw number becomes the mask, with
                // NoTrunks handled on its own branch.
                if (!p_ethernetActive)
                {
                    m_currentTrunks = GlobalConsts.Trunks.NOT_DEFINED;
                }
                else if ((p_currentTrunks == (int)GlobalConsts.Trunks.NoTrunks) && p_ethernetActive)
                {
                    m_currentTrunks = GlobalConsts.Trunks.NoTrunks;
                }
                else
                {
                    m_currentTrunks = (GlobalConsts.Trunks)p_currentTrunks;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Counts trunks by treating the mask as a run of low bits: 7 (three bits set) gives
        /// log2(8) = 3. The result is rounded to the nearest integer, so a non-contiguous mask such
        /// as 5 gives log2(6) ≈ 2.58, i.e. 3. NOT_DEFINED gives 0.
        /// </summary>
        public static int NbrOfTrunks(GlobalConsts.Trunks p_currentTrunks)
        {
            try
            {
                if (p_currentTrunks == GlobalConsts.Trunks.NOT_DEFINED)
                {
                    return 0;
                }
                else
                {
                    return Convert.ToInt32((Math.Log(Convert.ToInt32(p_currentTrunks) + 1, 2)));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return 0;
        }

        //Function Updates Data for Site1000
        internal override void UpdateData(GlobalConsts.eLinkStatus p_eLinkStatus, SBasicDataDetails p_details, GlobalConsts.eCommunityType p_communityType)
        {
            try
            {
                base.UpdateData(p_eLinkStatus, p_details, p_communityType);

                BasicValueWrapper.IsValueChanged(m_CurrentRateObj, p_details.CurrentRate);
                m_LinkDetails.CurrentRate = m_CurrentRateObj.AttrValue.ToString();

                BasicValueWrapper.IsValueChanged(m_SiteNameObj, p_details.SiteName);

                BasicValueWrapper.IsValueChanged(m_CurrentRateIndexObj, p_details.CurrentRateIndex);

                BasicValueWrapper.IsValueChanged(m_RFDObj, p_details.RFD);

                BasicValueWrapper.IsValueChanged(m_LinkLockObj, p_details.LinkLock);

                BasicValueWrapper.IsValueChanged(m_OperationModeObj, p_details.OperationMode);

                // The trunk and Ethernet fields are refreshed only for a Site1000 or unknown
                // project type and only from the master community's data; otherwise they keep
                // their previous values.
                if ((Link.LinkType == GlobalConsts.eProjectType.eSite1000) || (Link.LinkType == GlobalConsts.eProjectType.eUnknown))
                { 
                if (p_communityType == Link.LinkManager.MasterCommunityType)
                {
                    //Update the Global RFD
                        GlobalConsts.RFD = m_RFDObj.AttrValue;

                    BasicValueWrapper.IsValueChanged(m_AvailableTrunksObj, p_details.AvailableTrunks);

                    BasicValueWrapper.IsValueChanged(m_ActiveTrunksObj, p_details.ActiveTrunks);

                    BasicValueWrapper.IsValueChanged(m_EthernetActive, p_details.EthernetActive);

                    BasicValueWrapper.IsValueChanged(m_AvailableTrunksT1Obj, p_details.AvailableTrunksT1);

                    // After this, the current mask is derived from the raw details rather than
                    // these wrappers, and it is set before the display text because that text
                    // reads CurrentTrunksNbr.
                    BasicValueWrapper.IsValueChanged(m_EthernetAvailableObj, p_details.EthernetAvailable);

                    //update current services according to current trunks
                    UpdateCurrentServices(p_details.ActiveTrunks, p_details.EthernetActive);

                    //Update the display variable
                    m_LinkDetails.Trunks = GlobalMethods.getServicesDisplayValue(CurrentTrunksNbr, p_details.TrunksType);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        } // end - UpdateData


        internal override void ResetData()
        {
            try
            {
                // Also clears the derived mask, so a reset link reports no current services until
                // the next master update.
                base.ResetData();
                m_currentTrunks = GlobalConsts.Trunks.NOT_DEFINED;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        } // end - ResetData

        internal override bool IsServiceUpdateNeed
        {
            get
            {
                try
                {
                    // True when any trunk or Ethernet-active wrapper reports a change, or when the
                    // last status check flagged a transition; changes to Ethernet availability,
                    // rate or RFD alone do not set it.
                    bool changed = m_ActiveTrunksObj.IsChanged || IsLinkStatusChanged || 
                                    m_AvailableTrunksObj.IsChanged || m_AvailableTrunksT1Obj.IsChanged || m_EthernetActive.IsChanged;
                    return changed;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        } // end - IsServiceUpdateNeed

        internal override ValueWrapperInt CurrentRateObj
        {
            get { return m_CurrentRateObj; }
        }

        public override int CurrentTrunksNbr
        {
            get
            {
                try
                {
                    // Unlike NbrOfTrunks, these two masks return the enum's own integer value
                    // instead of 0; other masks use the same rounded log2(mask + 1) count.
                    if (m_currentTrunks == GlobalConsts.Trunks.NoTrunks || m_currentTrunks == GlobalConsts.Trunks.NOT_DEFINED)
                    {
                        return (int)m_currentTrunks;
                    }
                    else
                    {
                        return Convert.ToInt32((Math.Log(Convert.ToInt32(m_currentTrunks) + 1, 2)));
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
                return 0;
            }
        }

        public override GlobalConsts.Trunks CurrentTrunks
        {
            get { return m_currentTrunks; }
        }
    }// end - class CBasicDataSite1000
    #endregion class CBasicDataSite1000
}
