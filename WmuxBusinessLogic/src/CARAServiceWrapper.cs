/*
 * Holds one TDM service option of a link (availability, rate-index range, unavailability reason,
 * display text) and converts between service indices, trunk counts and service values for E1 and
 * T1. Two static tables list the bitmask indices in trunk-count order, with position 0 being
 * Ethernet only, so getServicesIndex reads a table by count and GetServicesNumByIndex searches it
 * for the count. GetServicesValueByIndex builds on both to turn a T1 index into the E1 index with
 * the same count. The constructor fills an instance from raw numbers and, through
 * buildDisplayValue, also computes its display text and service value; setServicesData and
 * UpdateServiceValue set or replace service data afterwards.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CARAServiceWrapper
    {
        /// <summary>
        /// Position n holds the E1 index carrying n trunks plus Ethernet, so the list position is
        /// the trunk count, 0 to 16. GetServicesNumByIndex finds positions with BinarySearch, which
        /// only gives correct positions while the entries stay in ascending enum-value order.
        /// </summary>
        private static readonly List<GlobalConsts.eTDMBitmask> m_E1Indices = new List<GlobalConsts.eTDMBitmask>(
           new GlobalConsts.eTDMBitmask[] {    GlobalConsts.eTDMBitmask.eEthernetOnly
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusOneIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTwoIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusThreeIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFourIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFiveIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSixIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSevenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusEightIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusNineIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusElevenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTwelveIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusThirteenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFourteenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFifteenIQ
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSixteenIQ});

        /// <summary>
        /// T1 counterpart of m_E1Indices, with the same count-to-position layout and the same
        /// ordering requirement; position 0 is the shared Ethernet-only index.
        /// </summary>
        private static readonly List<GlobalConsts.eTDMBitmask> m_T1Indices = new List<GlobalConsts.eTDMBitmask>(
                new GlobalConsts.eTDMBitmask[] {    GlobalConsts.eTDMBitmask.eEthernetOnly
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusOneIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTwoIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusThreeIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFourIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFiveIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSixIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSevenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusEightIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusNineIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusElevenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusTwelveIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusThirteenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFourteenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusFifteenIQ_T1
                                              ,GlobalConsts.eTDMBitmask.eEthernetPlusSixteenIQ_T1});

        /// <summary>
        /// Reason codes for an unavailable service. The extra members are aliases: each takes the
        /// value of an earlier member, so an alias and its original compare equal and a cast number
        /// cannot tell them apart.
        /// </summary>
        public enum eTDMUnavailableReasons
        {
            eTDMURNotDefined = GlobalConsts.INIT_VALUE,
            eTDMURNotApplicable = 1,
            eTDMURInsufficientThroughput = 2,
            eTDMURNotSupportedIDUHW = 3,
            eTDMURInconsistentLinkParams = 4,
            eTDMURImproperExtPulseType = 5,
            eTDMURIncompatibleSWVersion = 6,
            eTDMURAsymmetricTDD = 7,
            // The names 026's services pages give these reasons.
            eHSS = eTDMURImproperExtPulseType, eHSCUnconfigured = eTDMURImproperExtPulseType,
            RFUnprefferedStateInSideALpc = eTDMURImproperExtPulseType,
            Throughput = eTDMURInsufficientThroughput, eThroughput = eTDMURInsufficientThroughput,
            eThroughputRestrictions = eTDMURInsufficientThroughput,
            AtddMismatch = eTDMURAsymmetricTDD,
        }

        private bool m_isAvailble;
        private int m_serviceIndex = GlobalConsts.INIT_VALUE;
        private int m_minRateIndex = GlobalConsts.INIT_VALUE;
        private int m_maxRateIndex = GlobalConsts.INIT_VALUE;
        private string m_displayValue;
        /// <summary>
        /// Starts as not applicable; the constructor replaces it with whatever number it is given.
        /// </summary>
        private CARAServiceWrapper.eTDMUnavailableReasons m_TDMUReason = CARAServiceWrapper.eTDMUnavailableReasons.eTDMURNotApplicable;
        /// <summary>
        /// Stays at GlobalConsts.INIT_VALUE until setServicesData is called.
        /// </summary>
        private int m_servicesNumber = GlobalConsts.INIT_VALUE;
        /// <summary>
        /// Set by buildDisplayValue during construction when the description is E1 or T1, and
        /// replaceable by UpdateServiceValue; otherwise it stays 0.
        /// </summary>
        private int m_servicesValue;
        private GlobalConsts.eTrunksType m_servicesType;
        private string m_servicesTypeDisplay;

        private const int INITAL_VALUE = GlobalConsts.INIT_VALUE;
        /// <summary>
        /// The raw availability number that counts as available; every other number means
        /// unavailable.
        /// </summary>
        public const int SERVICE_AVAILABLE_VALUE = 2;
        public const int SERVICE_AVAILABLE_REASON = 1;

        /// <summary>
        /// Any exception is logged and swallowed, so a failure leaves the remaining fields at their
        /// initial values instead of reaching the caller.
        /// </summary>
        public CARAServiceWrapper(int p_serviceIndex, int p_isAvailbleNum, int p_minRateIndex, int p_maxRateIndex, String p_trunkTypeDesc, int p_TDMUReason)
        {
            try
            {
                m_serviceIndex = p_serviceIndex;
                m_isAvailble = p_isAvailbleNum == SERVICE_AVAILABLE_VALUE ? true : false;
                m_minRateIndex = p_minRateIndex;
                m_maxRateIndex = p_maxRateIndex;

                // buildDisplayValue also stores m_servicesValue as a side effect, so this call is
                // what fills ServicesValue for a new instance.
                m_displayValue = buildDisplayValue(p_serviceIndex, p_trunkTypeDesc);
                // An enum cast accepts any integer, so a number outside the listed reasons is
                // stored as it is, without error.
                m_TDMUReason = (eTDMUnavailableReasons)p_TDMUReason;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public int ServiceIndex
        {
            get { return m_serviceIndex; }
        }

        public bool IsAvailable
        {
            get { return m_isAvailble; }
        }

        public int MinRateIndex
        {
            get { return m_minRateIndex; }
        }

        public int MaxRateIndex
        {
            get { return m_maxRateIndex; }
        }

        public String DisplayValue
        {
            get { return m_displayValue; }
        }

        public eTDMUnavailableReasons TDMUReason
        {
            get { return m_TDMUReason; }
        }

        public int ServicesNumber
        {
            get { return m_servicesNumber; }
        }

        public int ServicesValue
        {
            get { return m_servicesValue; }
        }

        public GlobalConsts.eTrunksType ServicesType
        {
            get { return m_servicesType; }
        }

        public string ServicesTypeDisplay
        {
            get { return m_servicesTypeDisplay; }
        }

        /// <summary>
        /// Returns the label for the index and, when the description is exactly "E1" or "T1"
        /// (case-sensitive), sets m_servicesValue as well. A null description gives an empty string
        /// and leaves the value untouched; an exception gives null.
        /// </summary>
        private String buildDisplayValue(int p_serviceIndex, String p_trunkTypeDesc)
        {
            try
            {
                String displayStr = string.Empty;
                if (p_trunkTypeDesc != null)
                {
                    if (p_trunkTypeDesc.Equals("E1"))
                    {
                        // E1: the value is the index itself.
                        m_servicesValue = GetServicesValueByIndex((GlobalConsts.eTDMBitmask)p_serviceIndex, GlobalConsts.eTrunksType.eE1Trunks);
                    }
                    else if (p_trunkTypeDesc.Equals("T1"))
                    {
                        // T1: the index becomes the E1 index with the same trunk count, e.g.
                        // eEthernetPlusTwoIQ_T1 sits at position 2 of m_T1Indices, so the value
                        // becomes m_E1Indices[2], eEthernetPlusTwoIQ.
                        m_servicesValue = GetServicesValueByIndex((GlobalConsts.eTDMBitmask)p_serviceIndex, GlobalConsts.eTrunksType.eT1Trunks);
                    }

                    // Only None, Ethernet-only and one to four trunks get labels; any other index
                    // leaves the empty string. For eEthernetPlusThreeIQ_T1 with "T1" the text is
                    // "3xT1" followed by GlobalConsts.WmuxTDMPlusEthernet. The switch also runs
                    // for descriptions other than E1 or T1 and puts that description into the
                    // label.
                    switch (p_serviceIndex)
                    {
                        case (int)GlobalConsts.eTDMBitmask.eNone:
                            displayStr = GlobalConsts.WmuxNone;
                            break;
                        case (int)GlobalConsts.eTDMBitmask.eEthernetOnly:
                            displayStr = GlobalResource.genMsg_WmuxEthernetOnly;
                            break;
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusOneIQ:
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusOneIQ_T1:
                            displayStr = String.Format("{0}x{1}{2}", 1, p_trunkTypeDesc, GlobalConsts.WmuxTDMPlusEthernet);
                            break;
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusTwoIQ:
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusTwoIQ_T1:
                            displayStr = String.Format("{0}x{1}{2}", 2, p_trunkTypeDesc, GlobalConsts.WmuxTDMPlusEthernet);
                            break;
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusThreeIQ:
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusThreeIQ_T1:
                            displayStr = String.Format("{0}x{1}{2}", 3, p_trunkTypeDesc, GlobalConsts.WmuxTDMPlusEthernet);
                            break;
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusFourIQ:
                        case (int)GlobalConsts.eTDMBitmask.eEthernetPlusFourIQ_T1:
                            displayStr = String.Format("{0}x{1}{2}", 4, p_trunkTypeDesc, GlobalConsts.WmuxTDMPlusEthernet);
                            break;
                    }// end - switch
                }
                return displayStr;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        } // end - buildDisplayValue

        /// <summary>
        /// Stores the caller's count and type; the display text is set only for E1 or T1, and any
        /// other type keeps the previous text.
        /// </summary>
        internal void setServicesData(int p_servicesNum, GlobalConsts.eTrunksType p_servicesType)
        {
            m_servicesNumber = p_servicesNum;
            m_servicesType = p_servicesType;

            if (p_servicesType == GlobalConsts.eTrunksType.eE1Trunks)
            {
                m_servicesTypeDisplay = "E1";
            }
            else if (p_servicesType == GlobalConsts.eTrunksType.eT1Trunks)
            {
                m_servicesTypeDisplay = "T1";
            }
        }

        /// <summary>
        /// Replaces the value that buildDisplayValue computed during construction.
        /// </summary>
        internal void UpdateServiceValue(int p_serviceValue)
        {
            m_servicesValue = p_serviceValue;
        }

        //return a Trunks Index according to the number of Trunks
        public static int getServicesIndex(int p_servicesNum, GlobalConsts.eTrunksType p_TDMType)
        {
            try
            {
                int serviceIdx = 0;

                // A count of zero or less returns 0 without a lookup; for E1 or T1 the count is
                // the table position, e.g. 3 gives eEthernetPlusThreeIQ for E1. A count above 16
                // throws out of range, and the catch turns that into GlobalConsts.INIT_VALUE.
                if (p_servicesNum > 0)
                {
                    if (p_TDMType == GlobalConsts.eTrunksType.eE1Trunks)
                    {
                        serviceIdx = (int)m_E1Indices[p_servicesNum];
                    }
                    else if (p_TDMType == GlobalConsts.eTrunksType.eT1Trunks)
                    {
                        serviceIdx = (int)m_T1Indices[p_servicesNum];
                    }
                    else
                    {
                        serviceIdx = 0;
                    }
                }
                return serviceIdx;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return GlobalConsts.INIT_VALUE;
            }
        } // end - getServicesIndex

        // returns the number of E1/T1 according to the Index
        public static int GetServicesNumByIndex(GlobalConsts.eTDMBitmask p_serviceIndex, GlobalConsts.eTrunksType p_TDMType)
        {
            try
            {
                int servicesNumber = 0;
                // Returns the table position of the index, which is its trunk count; eEthernetOnly
                // gives 0. When the index is not in the table, BinarySearch returns a negative
                // number (the complement of the insertion point), and that number is returned as
                // it is.
                if (p_serviceIndex >= 0)
                {
                    if (p_TDMType == GlobalConsts.eTrunksType.eE1Trunks)
                    {
                        servicesNumber = m_E1Indices.BinarySearch(p_serviceIndex);
                    }
                    else if (p_TDMType == GlobalConsts.eTrunksType.eT1Trunks)
                    {
                        servicesNumber = m_T1Indices.BinarySearch(p_serviceIndex);
                    }
                    else
                    {
                        // Trunk types other than E1 and T1 give GlobalConsts.INIT_VALUE; a
                        // negative index skips all of this and gives 0.
                        servicesNumber = GlobalConsts.INIT_VALUE;
                    }
                }
                return servicesNumber;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return GlobalConsts.INIT_VALUE;
            }
        } // end - GetServicesNumByIndex

        //convert the real value for the E1 and T1 according to received index
        public static int GetServicesValueByIndex(GlobalConsts.eTDMBitmask p_serviceIndex, GlobalConsts.eTrunksType p_TDMType)
        {
            int serviceValue = 0;

            try
            {
                // A negative index or an unknown trunk type leaves the value at 0; after a logged
                // exception the method returns whatever was set so far.
                if (p_serviceIndex >= 0)
                {
                    if (p_TDMType == GlobalConsts.eTrunksType.eE1Trunks)
                    {
                        serviceValue = (int)p_serviceIndex;
                    }
                    else if (p_TDMType == GlobalConsts.eTrunksType.eT1Trunks)
                    {
                        // If the T1 index is not found, servicesNum is negative and
                        // getServicesIndex returns 0. A count of 0 (Ethernet only) also returns 0
                        // without reading the table, so neither case gives the eEthernetOnly
                        // index.
                        int servicesNum = GetServicesNumByIndex(p_serviceIndex, p_TDMType);
                        serviceValue = getServicesIndex(servicesNum, GlobalConsts.eTrunksType.eE1Trunks);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return serviceValue;
        }
    }
}
