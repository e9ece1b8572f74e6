/*
 * Derives a product's feature flags from a bitmask held by
 * m_pODUReflectionObj.SupportedFeaturesObj, testing each flag against one CSupportedFeatures1000
 * enum bit. setSupportedFeatures fills the inherited m_...Supported fields from the current mask,
 * while SiteSupportedFeatures fills a caller's Features object from the mask that
 * get_SupportedBitmask returns for a given version. Refresh runs the base refresh and then decides
 * from m_ProductID whether this is a VS access product; IsVSAccessProduct combines that with the
 * VS access bit. resetAllSupportedFeatures clears the two flags this class adds, and a set of
 * overridden properties report fixed false values. Errors in disposal and feature setup are logged
 * through ErrorLogger rather than thrown.
 */
using System;
using WmuxCommonCS;
namespace WmuxBusinessLogic
{
    public class CProductID1000 : CProductID
    {
        /// <summary>
        /// Set once base.Dispose has completed, so later Dispose calls skip it.
        /// </summary>
        bool m_disposed = false;
        /// <summary>
        /// Set by CheckVSAccessProduct from the product ID text, not from the feature mask;
        /// resetAllSupportedFeatures leaves it alone.
        /// </summary>
        bool m_isVSAccessProduct = false;
        /// <summary>
        /// Filled from the VS access bit in setSupportedFeatures and cleared in
        /// resetAllSupportedFeatures; it also gates IsVSAccessProduct.
        /// </summary>
        bool m_vsAccessSupported = false;
        /// <summary>
        /// Taken from the same VS access bit as m_vsAccessSupported in setSupportedFeatures, so
        /// that method sets both to the same value.
        /// </summary>
        bool m_cascadedSupported = false;
        /// <summary>
        /// Adds nothing to the base construction; the flags declared here start false.
        /// </summary>
        public CProductID1000():base()
        {
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                // If base.Dispose throws, m_disposed stays false, so a later call tries the base
                // disposal again; the exception is logged and not rethrown.
                if (!m_disposed)
                {
                    base.Dispose(disposing);
                    m_disposed = true;
                }
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        void CheckVSAccessProduct()
        {
            // A null or empty ID returns early, leaving m_isVSAccessProduct at whatever it held
            // before, which is false on a new instance.
            if (String.IsNullOrEmpty(m_ProductID))
                return;

            // Case-sensitive search for "VS" anywhere in the ID, so an ID containing "vs" in lower
            // case leaves the flag false.
            if (m_ProductID.IndexOf("VS") != -1)
                m_isVSAccessProduct = true;
            else
                m_isVSAccessProduct = false;
        }

        protected override void setSupportedFeatures()
        {
        	try
        	{
        		// Without the reflection object or its features object the method does nothing and
        		// every flag keeps its prior value.
        		if ((m_pODUReflectionObj != null) && (m_pODUReflectionObj.SupportedFeaturesObj != null))
        		{
        			long supportedBitmask = m_pODUReflectionObj.SupportedFeaturesObj.SupportedMask;
        			// A mask of zero or less also leaves every flag untouched; only a positive
        			// mask is decoded.
        			if (supportedBitmask > 0)
        			{
        				// Each flag is the AND of the mask with one enum bit, with the int bit
        				// widened to long, and Convert.ToBoolean turns any non-zero result into
        				// true. With a mask of 6, a bit of 2 gives 2 and true, while a bit of 1
        				// gives 0 and false. This line and the next eighteen all test the
        				// eARASupported bit, so they come out equal.
        				m_AgingSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_CommunitySupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_CEMSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_linkPasswordSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_EAISupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_TTCSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_TMCCSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_AASupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_PMSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_DateTimeClockSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_EnhancedTxPowerSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_CEMFailModeSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_rescueApplicationSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_CBWSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_BackToFactorySupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_LinkDistanceSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_DisabledFrequenciesSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_IDUE2E1_AL_Supported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_ARASupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
        				m_ForwardsCompatibilitySupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eForwardsCompatibilitySupported));
        				m_TDMBackupSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eTDMBackupSupported));
        				m_HSSSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eHSSSupported));
        				m_MIRSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eMIRSupported));
        				m_BRSSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));				
        				m_IPConfigureSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIPConfigureSupported));
        				// Shares the IP configure bit with the line above; the two lines after it
        				// share the BRS bit with m_BRSSupported.
        				m_HSSP2Supported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIPConfigureSupported));
        				m_TDMJBSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));
        				m_VLANSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));
        				m_LinkLockSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eLinkLockSupported));
        				m_AntennaGainSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eAntennaGainSupported));
        				m_TdmTypeSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eTDMTypeSupported));
        				m_CentralFrequencySupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eCentralFrequencySupported));
        				// Reads the TDM type bit, so it matches m_TdmTypeSupported; the next two
        				// lines and m_SfpSupported below test the IDU detection mode bit.
        				m_IDUDetectionModeSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eTDMTypeSupported));
        				m_OPOSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIduDetectionModeSupported));
        				m_HistoryEventsSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIduDetectionModeSupported));
        				// The VS access bit drives this flag and the next two, so
        				// VSAccessSupported and CascadedSupported report the same value after this
        				// method runs.
        				m_vsAccessSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eVSAccessSupported));
        				m_ComboProductsSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eVSAccessSupported));
        				m_cascadedSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eVSAccessSupported));
                        // This line and the next both take the new RFP bit.
                        m_serialNumberSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eNewRfpSupported));
                        m_newRfpSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eNewRfpSupported));
        				m_ComboFreqBandIdSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eComboFreqBandIdSupported));
                        // These two flags are set from the eNotSupported member, so they follow
                        // whatever bit that member holds, like any other flag here.
                        m_AccUasSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eNotSupported));
                        m_chatSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eNotSupported));
        				m_SfpSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIduDetectionModeSupported));
                        // Ring and telnet support share the ring protection bit.
                        m_RingSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eRingProtectionSupported));
        				m_TelnetSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eRingProtectionSupported));
                        m_gbeSupported = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eGbeSupported));
        			}
        		}
        	}
            catch (Exception e)
            {
                // Any exception is logged and swallowed; flags assigned before it keep their new
                // values and the rest keep their old ones.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Fills Res from the mask for the given version instead of the device's current mask, and
        /// reports whether a lookup was made.
        /// </summary>
        public override bool SiteSupportedFeatures(int Version, ref Features Res)
        {
            //Version - 0x1171 -> sw: 1.17 , hw: 1.02 
            try
            {
                // A version of zero or less skips the lookup and falls through to the final return
                // false, leaving Res unchanged.
                if (Version > 0)
                {

                    // m_pODUReflectionObj and its features object are not null-checked here; a
                    // missing one throws, is caught below and gives false.
                    int supportedBitmask = m_pODUReflectionObj.SupportedFeaturesObj.get_SupportedBitmask(Version);
                    // A mask of zero or less leaves Res unchanged, yet the method still returns
                    // true.
                    if (supportedBitmask > 0)
                    {
                        // Uses the same bit mapping as setSupportedFeatures: this line through ARA
                        // all test the ARA bit. Only the members listed here are written; any
                        // other Features member keeps the caller's value.
                        Res.Aging = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.Community = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.CEM = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.linkPassword = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.EAI = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.TTC = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.TMCC = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.AA = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.PM = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.DateTimeClock = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.EnhancedTxPower = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.CEMFailMode = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.rescueApplication = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.CBW = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.BackToFactory = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.LinkDistance = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.DisabledFrequencies = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.IDUE2E1_AL = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.ARA = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eARASupported));
                        Res.ForwardsCompatibility = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eForwardsCompatibilitySupported));
                        Res.HSS = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eHSSSupported));
                        Res.TDMBackup = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eTDMBackupSupported));
                        Res.BRS = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));
                        Res.IPConfigParams = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIPConfigureSupported));
                        Res.HSSP2 = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIPConfigureSupported));
                        Res.TDMJB = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));
                        Res.VLAN = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eBRSSupported));
                        Res.LinkLock = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eLinkLockSupported));
                        Res.AntennaGain = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eAntennaGainSupported));
                        Res.SFP = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIduDetectionModeSupported));
                        Res.OPO = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eIduDetectionModeSupported));
                        Res.ComboProducts = Convert.ToBoolean(supportedBitmask & Convert.ToInt32(CSupportedFeatures1000.eSupportedFeatures.eVSAccessSupported));
                        
                    }

                    return true;
                }
            }
            catch (Exception e)
            {
                // Prefixes the method name to the stack trace; Res may already be partly filled
                // when this runs.
                ErrorLogger.addToLog("CProductID1000 - SiteSupportedFeatures() Error: " + e.StackTrace, e.Message);
                return false;
            }
            return false;
        }

        protected override void resetAllSupportedFeatures()
        {
            // The base reset runs first, then the two flags held only by this class are cleared;
            // m_isVSAccessProduct stays as set from the product ID.
            base.resetAllSupportedFeatures();
            m_vsAccessSupported = false;
            m_cascadedSupported = false;
        }

        public override void Refresh()
        {
            base.Refresh();
            // Runs after base.Refresh, so the check reads m_ProductID as it stands once the base
            // refresh returns.
            CheckVSAccessProduct();
        }

        public override bool IsVSAccessProduct
        {
            // True only when the ID contains "VS" and the mask carried the VS access bit; a
            // matching ID alone is not enough.
            get { return m_isVSAccessProduct && m_vsAccessSupported; }
        }

        public override bool VSAccessSupported
        {
            get { return m_vsAccessSupported; }
        }

        public override bool CascadedSupported
        {
            get { return m_cascadedSupported; }
        }

        /// <summary>
        /// This property and the ones below are fixed at false for this product, whatever the mask
        /// holds.
        /// </summary>
        public override bool SpectrumSupported
        {
            get { return false; }
        }
        public override bool AtddSupported
        {
            get { return false; }
        }
        public override bool DiversitySupported
        {
            get { return false; }
        }
        public override bool FrameFillSupported
        {
            get { return false; }
        }
        public override bool Cbw40Supported
        {
            get { return false; }
        }

        public override bool QoSSupported
        {
            get { return false; }
        }

        public override bool PortConnectionsSupported
        {
            get { return false; }
            // The setter discards its value, so any assignment through it is ignored and the
            // getter stays false.
            protected set { }
        }

        public override bool LineInterfaceSupported
        {
            get { return false; }
            // Same as above: the assignment is ignored and the getter stays false.
            protected set { }
        }

        public override bool OduSyncLossSupported
        {
            get { return false; }
            // Same as above: the assignment is ignored and the getter stays false.
            protected set { }
        }

        public override bool HssOverTheEthernetSupported
        {
            get { return false; }
            // Same as above: the assignment is ignored and the getter stays false.
            protected set { }
        }
    }
}
