/*
 * Turns a feature bitmask, read through m_pODUReflectionObj, into per-feature flags by ANDing it
 * with CSupportedFeatures2000 bits. setSupportedFeatures works on the device-wide SupportedMask
 * and stores each result in a field or auto-property of this object. SiteSupportedFeatures works
 * on the bitmask for a given version and writes into a caller's CProductID.Features, leaving this
 * object alone. resetAllSupportedFeatures clears the base flags and then this class's own; without
 * it, a skipped update leaves earlier values in place. Three of the read-only properties are fixed
 * at false, and exceptions in these steps are logged through ErrorLogger and not rethrown.
 */
using System;
using WmuxCommonCS;
using WmuxMVCInterfaces;


namespace WmuxBusinessLogic
{
    /// <summary>
    /// Adds six flags of its own, held in the fields below, and several auto-properties to the base
    /// feature set; all of them are filled by the same mask-and-test pattern.
    /// </summary>
    public class CProductID2000 : CProductID
    {
        /// <summary>
        /// Set only after base.Dispose returns, so a base disposer that throws leaves it false and
        /// a later Dispose call tries again.
        /// </summary>
        private bool m_disposed = false;// Track whether Dispose has been called.

        #region member fields
        /// <summary>
        /// Each of these six fields starts false and changes only in setSupportedFeatures, which
        /// sets it from the mask, and in resetAllSupportedFeatures, which sets it back to false;
        /// each is read through the matching override property below.
        /// </summary>
        private bool m_SpectrumSupported = false;
        private bool m_AtddSupported = false;
        private bool m_DiversitySupported = false;
        private bool m_FrameFillSupported = false;
        private bool m_Cbw40Supported = false;
        private bool m_QoSSupported = false;
        #endregion

        #region Constructor/ Dispose

        /// <summary>
        /// Implement IDisposable.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Once one call has succeeded, further Dispose calls do nothing.
                if (m_disposed == false)
                {
                    base.Dispose(disposing); // call base class disposer
                    m_disposed = true; //set flag to disposed
                }
            }
            catch (System.Exception ex)
            {
                // Errors from the base disposer are logged here and not rethrown, so the caller
                // gets no sign that disposal failed.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        #endregion

        #region CProductID SW features

        /// <summary>
        /// Set supported features
        /// </summary>
        protected override void setSupportedFeatures()
        {
            // Both guards below return before any flag is touched, so a missing reflection object
            // or a missing SupportedFeaturesObj leaves every flag at its previous value.
            try
            {
                //this in reflection
                if (m_pODUReflectionObj == null || m_pODUReflectionObj.SupportedFeaturesObj == null)
                {
                    return;
                }
                // The mask is a long, and each enum bit is converted with Convert.ToInt32
                // before the AND, so an enum value outside the Int32 range would throw and stop
                // the rest of the assignments.
                long reflectionValue = m_pODUReflectionObj.SupportedFeaturesObj.SupportedMask;

                // A zero mask, and also a negative one with the sign bit set, skips every
                // assignment, so flags are not cleared here; clearing is left to
                // resetAllSupportedFeatures. Each line below ANDs the mask with one enum bit, and
                // Convert.ToBoolean turns any nonzero result into true. For example, mask 6 with
                // bit 4 gives 4 and so true, while mask 6 with bit 8 gives 0 and so false.
                if (reflectionValue > 0)
                {
                    // Many flags below are fed by the same enum bit, eBase2000Supported here, so
                    // flags sharing a bit always come out equal after this method, and changing
                    // that one enum member moves all of them together.
                    m_AgingSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_CommunitySupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_CEMSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_linkPasswordSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_EAISupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_TTCSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_TMCCSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_AASupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_PMSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_DateTimeClockSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_EnhancedTxPowerSupported =  Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_CEMFailModeSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_rescueApplicationSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_CBWSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_BackToFactorySupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_LinkDistanceSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_DisabledFrequenciesSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_IDUE2E1_AL_Supported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_ARASupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_ForwardsCompatibilitySupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_TDMBackupSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eNotSupported));
                    // HSS, HSSP2, new RFP, Spectrum, OPO, diversity and frame fill all read
                    // eSpectrumSupported, so a single bit in the mask turns all seven on or off
                    // together.
                    m_HSSSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_MIRSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_BRSSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_IPConfigureSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_HSSP2Supported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_TDMJBSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_VLANSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    // LinkLock, CentralFrequency and IDUDetectionMode share eTDM2000Supported and
                    // therefore always match.
                    m_LinkLockSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTDM2000Supported));
                    m_AntennaGainSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_TdmTypeSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_CentralFrequencySupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTDM2000Supported));
                    m_IDUDetectionModeSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTDM2000Supported));
                    // HistoryEvents, ComboProducts and Sfp further down share eSfpSupported.
                    m_HistoryEventsSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSfpSupported));
                    m_ComboProductsSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSfpSupported));
                    m_serialNumberSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                    m_newRfpSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_SpectrumSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_OPOSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    // Atdd and ComboFreqBandId share eAtddSupported.
                    m_AtddSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eAtddSupported));
                    m_DiversitySupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_FrameFillSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    m_ComboFreqBandIdSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eAtddSupported));                
                    m_AccUasSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eAccUasSupported));
                    m_chatSupported= Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eNotSupported));
                    m_Cbw40Supported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eCbw40Supported));
                    m_SfpSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSfpSupported));
                    // m_QoSSupported and m_RingSupported read the same bit, so after this method
                    // they always hold the same value.
                    m_QoSSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eRingProtectionSupported));
                    m_RingSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eRingProtectionSupported));
                    m_TelnetSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTelnetSupported));
                    // Enchance5MHzSupported has a private setter, so only this class can assign
                    // it.
                    Enchance5MHzSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eEnchance5MHz));
                    m_gbeSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eGbeSupported));
                    // These overrides have protected setters, so the values written here are the
                    // same ones a subclass can overwrite.
                    LineInterfaceSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTdmLineInterface));                
                    PortConnectionsSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.ePortConnection));
                    OduSyncLossSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSyncLossThreshold));
                    HssOverTheEthernetSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eHssOverTheEthernet));
                    SnmpV3Supported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBackUpRestoreRestriction));
                    DisableRadarMitigationSupported = Convert.ToBoolean(reflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eFalseRadarMitigationDisable));
                    
                }
            }
            catch (System.Exception ex)
            {
                // An exception thrown part-way through is logged here and the method ends. Flags
                // assigned before it hold new values while the rest keep their old ones, which
                // leaves a mixed set.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Fills Res from get_SupportedBitmask(Version) rather than from SupportedMask, and never
        /// changes this object's own flags. A Version of 0 or below returns false without writing
        /// Res. A positive Version returns true even when the bitmask is 0 or negative and nothing
        /// was written; for example, Version 3 with bitmask 0 gives true and leaves Res unchanged.
        /// Members of Res not listed below keep the caller's values.
        /// </summary>
        public override bool SiteSupportedFeatures(int Version, ref CProductID.Features Res)
        {
            try
            {
                // The version number is passed straight to get_SupportedBitmask; positivity is the
                // only check made on it.
                if (Version > 0)
                {
                    //this in reflection
                    int ReflectionValue = m_pODUReflectionObj.SupportedFeaturesObj.get_SupportedBitmask(Version);
                    // Same AND-and-test pattern as setSupportedFeatures, but on an int mask, so
                    // both operands of each AND are int.
                    if (ReflectionValue > 0)
                    {
                        // This list of bit choices is separate from the one in
                        // setSupportedFeatures, so editing a mapping there does not change the one
                        // used here.
                        Res.Aging = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.Community = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.CEM = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.linkPassword = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.EAI = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.TTC = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.TMCC = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.AA = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.PM = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.DateTimeClock = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.EnhancedTxPower = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.CEMFailMode = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.rescueApplication = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.CBW = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.BackToFactory = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.LinkDistance = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.DisabledFrequencies = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.IDUE2E1_AL = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.ARA = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.ForwardsCompatibility = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        // HSS reads eSpectrumSupported and TDMBackup reads eNotSupported, the same
                        // bits that setSupportedFeatures uses for m_HSSSupported and
                        // m_TDMBackupSupported.
                        Res.HSS = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                        Res.TDMBackup = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eNotSupported));
                        Res.BRS = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.IPConfigParams = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.HSSP2 = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.TDMJB = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.VLAN = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        Res.LinkLock = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eTDM2000Supported));
                        Res.AntennaGain = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eBase2000Supported));
                        // SFP and ComboProducts share eSfpSupported, and OPO and Spectrum below
                        // share eSpectrumSupported, so each pair always matches in Res.
                        Res.SFP = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSfpSupported));
                        Res.ComboProducts = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSfpSupported));
                        Res.OPO = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                        Res.Spectrum = Convert.ToBoolean(ReflectionValue & Convert.ToInt32(CSupportedFeatures2000.eSupportedFeatures.eSpectrumSupported));
                    }
                    // Reached for any positive Version that runs without an exception, whether or
                    // not Res was written.
                    return true;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // A null m_pODUReflectionObj or SupportedFeaturesObj also ends up here. Members
                // already written stay changed in the caller's Res because it is passed by ref, so
                // false means Res may be only partly filled.
                return false;
            }
            // Reached only when Version is 0 or negative.
            return false;
        }

        /// <summary>
        /// Clears the base flags first and then the ones listed here, so setSupportedFeatures can
        /// refill the object from a clean state.
        /// </summary>
        protected override void resetAllSupportedFeatures()
        {
            base.resetAllSupportedFeatures();
            m_SpectrumSupported = false;
            m_AtddSupported = false;
            m_DiversitySupported = false;
            m_FrameFillSupported = false;
            m_Cbw40Supported = false;
            m_QoSSupported = false;

            Enchance5MHzSupported = false;
            m_gbeSupported = false;
            LineInterfaceSupported = false;            
            PortConnectionsSupported = false;
            OduSyncLossSupported = false;
            HssOverTheEthernetSupported = false;
            SnmpV3Supported = false;
        }

        /// <summary>
        /// These three report false whatever the mask holds, so no bit in SupportedMask can turn
        /// them on for this class.
        /// </summary>
        public override bool IsVSAccessProduct
        {
            get {  return false; }
        }
        public override bool VSAccessSupported
        {
            get { return false; }
        }

        public override bool CascadedSupported
        {
            get { return false; }
        }
        /// <summary>
        /// The getters from here on return the value last stored by setSupportedFeatures or
        /// resetAllSupportedFeatures, and false before either has run.
        /// </summary>
        public override bool SpectrumSupported
        {
            get { return m_SpectrumSupported; }
        }
        public override bool AtddSupported
        {
            get { return m_AtddSupported; }
        }
        public override bool DiversitySupported
        {
            get { return m_DiversitySupported; }
        }
        public override bool FrameFillSupported
        {
            get { return m_FrameFillSupported; }
        }
        public override bool Cbw40Supported
        {
            get { return m_Cbw40Supported; }
        }

        public override bool QoSSupported
        {
            get { return m_QoSSupported; }                    
        }

        /// <summary>
        /// Private setter, so only this class changes it; it is set from the eEnchance5MHz bit.
        /// </summary>
        public bool Enchance5MHzSupported
        {
            get;
            private set;
        }

        /// <summary>
        /// These overrides of base properties have protected setters, so subclasses can assign them
        /// as well.
        /// </summary>
        public override bool PortConnectionsSupported
        {
            get;
            protected set;
        }

        public override bool LineInterfaceSupported
        {
            get;
            protected set;
        }

        /// <summary>
        /// Neither setSupportedFeatures nor resetAllSupportedFeatures assigns this property, so it
        /// stays false until internal code sets it.
        /// </summary>
        internal bool OduGbeSupported
        {
            get;
            set;
        }

        public override bool OduSyncLossSupported
        {
            get;
            protected set;
        }

        public override bool HssOverTheEthernetSupported
        {
            get;
            protected set;
        }

        /// <summary>
        /// Set from the mask in setSupportedFeatures; the protected setter lets subclasses change
        /// it too.
        /// </summary>
        public bool SnmpV3Supported
        {
            get;
            protected set;
        }

        /// <summary>
        /// Assigned from the eFalseRadarMitigationDisable bit in setSupportedFeatures.
        /// </summary>
        public bool DisableRadarMitigationSupported
        {
            get;
            protected set;
        }
        #endregion
    }
}
