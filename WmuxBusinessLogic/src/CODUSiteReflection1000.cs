/*
 * Models one side (local or remote) of a WL1000 radio link, as a reflection object whose data
 * comes from a CODUReflectionManager and is queried by the local flag passed to the constructor.
 * UpdateObjData copies capacity direction and TDM parameters from the manager into fields, which
 * the getters later return, while IduGbeSupported and the available-rate list are read live from
 * the manager on each call. Antenna-gain and band-plan flags live in one dot-separated general
 * cookie string: InitCookieAttribute pads it with zero fields, GetFromGeneralCookie reads a field
 * by position, and SetToGeneralCookie builds a new string that the caller stores back through
 * GeneralCookie.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Site reflection for the 1000 family, taking its link data from the ODU reflection manager
    /// given to the constructor and selecting the local or remote side with the flag passed to the
    /// base class.
    /// </summary>
    public class CODUSiteReflection1000 : CODUReflectionObj
    {
        #region Fields
        /// <summary>
        /// Guards Dispose so the base disposal runs once.
        /// </summary>
        private bool m_disposed = false;
        /// <summary>
        /// Raw enum value of the capacity direction, refreshed only by UpdateObjData; writes
        /// through the property do not change it.
        /// </summary>
        private int m_capacityDirection;
        /// <summary>
        /// TDM parameters last copied from the manager in UpdateObjData; TdmParamsData returns this
        /// held value.
        /// </summary>
        private BLConsts.STdmParameters1000 m_tdmParamsData;
        #endregion Fields

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        public CODUSiteReflection1000(CODUReflectionManager p_ODUReflectionManager, bool p_isLocal) : base(p_ODUReflectionManager, p_isLocal)
        {
            
        }

        #endregion Constructor

        #region Methods

        /// <summary>
        /// Dispose
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // The flag is set only after base.Dispose returns, so if base disposal throws, the
                // exception is logged and a later call will try again.
                if (!m_disposed)
                {
                    base.Dispose(disposing);
                    m_disposed = true;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Gets/Sets if antenna gain accepted
        /// </summary>
        public override bool IsAntennaGainAccepted
        {
            get
            {
                // The antenna-gain flag is the third dot-separated field of the general cookie; an
                // empty or non-numeric result falls through to false.
                string generalCookieValue = GetFromGeneralCookie(CReflectionObj.eGeneralCookies.eGCAntennaGainAccepted);
                if (GlobalMethods.IsNumeric(generalCookieValue) && (Convert.ToInt32(generalCookieValue) != 0))
                {
                    return true;
                }
                return false;
            }
            set
            {
                // Receives the rebuilt cookie from SetToGeneralCookie; GeneralCookie is assigned
                // only when that call reports success, so a cookie with too few fields leaves the
                // stored value untouched.
                string newCookie = string.Empty;
                string strValue = "0";
                if (value == true)
                {
                    strValue = "1";
                }

                if (SetToGeneralCookie(strValue, CReflectionObj.eGeneralCookies.eGCAntennaGainAccepted, ref newCookie))
                {
                    GeneralCookie = newCookie;
                }
            }
        }

        /// <summary>
        /// Sets the selected wi support state
        /// </summary>
        public override GlobalConsts.eWISupportState WiSupportState
        {
            set
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }

        /// <summary>
        /// Gets the Port Connections Configuration
        /// </summary>
        public override BLConsts.ePortConnectionType PortConnectionsConfiguration
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");   
            }
            set
            { 
                throw new NotImplementedException("The method or operation is not implemented in WL1000."); 
            }
        }

        /// <summary>
        /// Gets CRC Parameters Object
        /// </summary>
        public override CrcDataHolder CrcData
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");          
            }
        }

        /// <summary>
        /// Gets/Sets the Capacity Direction: Capacity Percent or Capacity Rate
        /// </summary>
        public override BLConsts.eCapacityDirection CapacityDirection
        {
            get
            {
                // Reflects the value from the last UpdateObjData, not a value just written through
                // the setter.
                return (BLConsts.eCapacityDirection)m_capacityDirection;
            }
            set
            {
                // The new value is queued as a dirty attribute rather than stored in
                // m_capacityDirection, so a read straight after a set still returns the previous
                // direction until data is refreshed.
                addDirtyAttribute(BLConsts.eObjFields.eCapacityDirection, (int)value);
            }
        }

        /// <summary>
        /// Gets S1000 Tdm Parameters structure
        /// </summary>
        public override BLConsts.STdmParameters1000 TdmParamsData
        {
            get
            {
                // Holds whatever UpdateObjData last fetched; before the first update it is the
                // field's default value.
                return m_tdmParamsData;
            }
        }

        /// <summary>
        /// Gets if single stream
        /// </summary>
        public override bool IsSingleStream
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }

        /// <summary>
        /// Gets Total Tx Power
        /// </summary>
        public override int TotalTxPower
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }


        /// <summary>
        /// Gets Total Spectrum Analysis object
        /// </summary>
        public override CSpectrumAnalysis SpectrumAnalysis
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }
        /// <summary>
        /// Sets Spectrum Operation State
        /// </summary>
        public override CSpectrumAnalysis.eSpectrumOperStates SpectrumOperationState
        {
            set
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }

        /// <summary>
        /// Gets ATDD master object
        /// </summary>
        public override WmuxDALCommon.CAtddMasterObj AtddMasterObj
        {
            get 
            {
                throw new Exception("The method or operation is not implemented in WL1000."); 
            }
        }

        /// <summary>
        /// Sets ATDD desired master
        /// </summary>
        public override int AtddDesiredMaster
        {
            set 
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000."); 
            }
        }
        /// <summary>
        /// Sets Antenna Type
        /// </summary>
        public override GlobalConsts.eAntennaType AntennaType
        {
            set 
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000."); 
            }
        }

        /// <summary>
        /// Sets Antenna Connection Type
        /// </summary>
        public override GlobalConsts.eAntennaConnectionType AntennaConnectionType
        {
            set 
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000."); 
            }
        }

        /// <summary>
        /// Sets Antenna Tx Mode
        /// </summary>
        public override GlobalConsts.eAntennaTxMode AntennaTxMode
        {
            set 
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000."); 
            }
        }

        /// <summary>
        /// Gets/Sets Frame Fill Mode
        /// </summary>
        public override GlobalConsts.eFrameFillMode FrameFillMode
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
            set
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }
        
        public override WmuxMVCInterfaces.IQoSDataModel QoSDataModel
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }

        public override bool IduGbeSupported
        {
            get
            {
                // Asked of the manager on every read rather than cached in UpdateObjData, so it
                // follows the manager's current state.
                return ((CODUReflectionManager)m_ODUManager).GetIduGbeSupported(m_isLocal);
            }
        }

        public override COduPortVlanConfig OduVlanconfigurations
        {
            // Callers must handle a null result; this class keeps no ODU VLAN configuration.
            get { return null; }
        }

        public override IVlanMembershipConfig VlanMembershipConfig
        {
            // Also null; no VLAN membership configuration is kept here.
            get { return null; }
        }

        public override int SyncLossThreshold
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
            set
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }

        public override List<int> PreferedChannelsList
        {
            get
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
            set
            {
                throw new NotImplementedException("The method or operation is not implemented in WL1000.");
            }
        }


        /// <summary>
        /// Builds the Rate Object
        /// </summary>
        protected override CCBWRateWrapper BuildRateObj(int p_rateIndex)
        {
            try
            {
                // Availability defaults to false, so a negative index, a missing rate list or an
                // index not found in the list all produce an unavailable rate.
                CCBWRateWrapper theRateObj = null;
                bool isAvailable = false;

                // get rate index information
                ArrayList AvailableRates = ((CODUReflectionManager)m_ODUManager).get_AvailableRates(m_isLocal);
                // For a positive index the manager's available-rate list decides, using the first
                // entry whose RateIndex matches; for example, an index of 3 matching an entry with
                // IsAvailable false yields an unavailable wrapper.
                if (p_rateIndex > 0)
                {
                    if (AvailableRates != null)
                    {
                        foreach (CCBWRateWrapper tmpRateObj in AvailableRates)
                        {
                            if (tmpRateObj.RateIndex == p_rateIndex)
                            {
                                isAvailable = tmpRateObj.IsAvailable;
                                break;
                            }
                        }
                    }
                }
                else if (p_rateIndex == 0)
                {
                    // Index 0 is treated as always available without consulting the rate list.
                    isAvailable = true;
                }

                // The wrapper is built for the current channel bandwidth, and the rate index is
                // passed as both its third-from-last and last argument.
                theRateObj = new CCBWRateWrapper1000(m_currentChannelBandwidthValue, p_rateIndex, isAvailable, p_rateIndex);
                return theRateObj;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                // Callers receive null when building the wrapper fails, after the error has been
                // logged.
                return null;
            }
        }

        public override int GetRateIndexByValue(double p_rateValue)
        {
            try
            {
                // Maps a rate value to its index for the current channel bandwidth; -1 is returned
                // only when the lookup throws.
                return CCBWRateWrapper1000.GetRateIndexByValue(m_currentChannelBandwidthValue, p_rateValue);

            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return -1;
            }
        }

        protected override string GetFromGeneralCookie(CReflectionObj.eGeneralCookies p_feature)
        {
            try
            {
                // With no cookie yet, every feature reads as empty, and InitCookieAttribute is not
                // called on this path.
                if (m_generalCookie == null)
                {
                    return string.Empty;
                }
                if (p_feature == CReflectionObj.eGeneralCookies.eGCBRS)
                {
                    // The band-plan (BRS) value is the second dot-separated field; a missing or
                    // non-numeric field reads as the eBPNone band plan rather than as empty.
                    string[] array = m_generalCookie.Split('.');
                    if (!array.Equals(string.Empty) && (array.Length > 1) && GlobalMethods.IsNumeric(array[1]))
                    {
                        return array[1];
                    }
                    return ((int)CBRSObj.eBandPalns.eBPNone).ToString();
                }
                else if (p_feature == CReflectionObj.eGeneralCookies.eGCAntennaGainAccepted)
                {
                    // Antenna gain uses the third field, so a cookie such as "0.2.1" yields "1"
                    // here and "2" for the BRS branch.
                    string[] array = m_generalCookie.Split('.');
                    if (!array.Equals(string.Empty) && (array.Length > 2) && GlobalMethods.IsNumeric(array[2]))
                    {
                        return array[2];
                    }
                    return string.Empty;
                }
                // Features other than these two have no position in this cookie layout and read as
                // empty.
                return string.Empty;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return string.Empty;
            }
        }

        protected override bool SetToGeneralCookie(string p_value, CReflectionObj.eGeneralCookies p_feature, ref string p_generalCookie)
        {
            try
            {
                // Ensures the cookie has several fields before it is split, so a null or dot-free
                // cookie is replaced with all zeros and the positional writes below can succeed.
                InitCookieAttribute();
                if (p_feature == CReflectionObj.eGeneralCookies.eGCBRS)
                {
                    string[] array = m_generalCookie.Split('.');
                    // Only numeric values are written, and only when the field exists; otherwise
                    // false is returned and nothing is produced in p_generalCookie.
                    if (GlobalMethods.IsNumeric(p_value) && (array.Length > 1))
                    {
                        array[1] = p_value;
                        // The rebuilt string is handed back through p_generalCookie rather than
                        // stored here; the caller decides whether to assign it.
                        p_generalCookie = string.Join(".", array);
                        return true;
                    }
                    return false;
                }
                else if (p_feature == CReflectionObj.eGeneralCookies.eGCAntennaGainAccepted)
                {
                    string[] array = m_generalCookie.Split('.');
                    if (GlobalMethods.IsNumeric(p_value) && (array.Length > 2))
                    {
                        array[2] = p_value;
                        p_generalCookie = string.Join(".", array);
                        return true;
                    }
                    return false;
                }
                return false;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        protected override void InitCookieAttribute()
        {
            try
            {
                // The number of eGeneralCookies values sets how many zero fields are appended when
                // the cookie is rebuilt.
                Array eSatCookiesArr = Enum.GetValues(typeof(CReflectionObj.eGeneralCookies));
                string singleZeroLength = "0";
                if (m_generalCookie == null)
                {
                    m_generalCookie = string.Empty;
                }
                string[] array = m_generalCookie.Split('.');
                if (array.Equals(string.Empty) || (array.Length == 1))
                {
                    for (int i = 0; i < eSatCookiesArr.Length; ++i)
                    {
                        singleZeroLength += ".0";
                    }
                    m_generalCookie = singleZeroLength;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Updates the object data from the ODU manager
        /// </summary>
        protected override bool UpdateObjData(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (m_ODUManager != null)
                {
                    // Both link values are copied from the manager before the base update runs, so
                    // the fields reflect the same query as the rest of the object's data.
                    m_capacityDirection = ((CODUReflectionManager)m_ODUManager).get_CapacityDirection(m_isLocal);
                    m_tdmParamsData = ((CODUReflectionManager)m_ODUManager).TdmParamsData;

                    base.UpdateObjData(p_queryStage);
                }
                // True is returned even when there is no manager and nothing was updated; false
                // means an exception was logged.
                return true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        protected override void ReleaseReadonly()
        {
            // Overrides the base step with nothing, so calling it on this class has no effect.
            return;
        }

        public override StringBuilder CollectSpectrumData(string p_separator)
        {
            throw new Exception("The method or operation is not implemented in WL1000.");
        }
        #endregion Methods
    }
}
