/*
 * Holds the link data shared by the link-side classes, keeping each raw attribute in a value
 * wrapper and a formatted copy in the LinkDetails struct for display. UpdateData first normalises
 * the incoming link status and records whether it crossed a transition that calls for a service
 * refresh. It then copies the name, SSID, frequency and CBW into the wrappers and the details.
 * CBasicDataSite1000 calls the base UpdateData and ResetData before its own steps, and it reads
 * IsLinkStatusChanged, which is set anew on every UpdateData call, when deciding
 * IsServiceUpdateNeed.
 */
using System;
using WmuxDALImpl;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class represents the basic data of a link
    /// </summary>
    #region class CBasicDataObj
    abstract public class CBasicDataObj
    {
        #region struct LinkDetails
        /// <summary>
        /// Display-ready strings for one link plus its status; because it is a struct, Details
        /// returns a snapshot copy that later updates do not change.
        /// </summary>
        public struct LinkDetails
        {
            public String LinkName;
            public String SSID;
            public String Freq;
            public String CurrentRate;
            public String Trunks;
            public GlobalConsts.eLinkStatus LinkStatus;

            /// <summary>
            /// Writes every field into the caller's struct through the ref parameter, since
            /// assigning to a by-value struct copy would be lost.
            /// </summary>
            public void CopyTo(ref LinkDetails Details)
            {
                Details.LinkName = LinkName;
                Details.SSID = SSID;
                Details.Freq = Freq;
                Details.CurrentRate = CurrentRate;
                Details.Trunks = Trunks;
                Details.LinkStatus = LinkStatus;
            }

            /// <summary>
            /// Resets the strings to empty rather than null, so they compare equal to other cleared
            /// details.
            /// </summary>
            public void Clear()
            {
                LinkName = "";
                SSID = "";
                Freq = "";
                CurrentRate = "";
                Trunks = "";
                LinkStatus = GlobalConsts.eLinkStatus.eUnknown;
            }
            //Comparing between 2 link Details Data, Return True if Equals
            public bool CompareTo(LinkDetails Details)
            {
                // Fields are checked in order and the first difference gives false; string !=
                // compares by value and is case-sensitive, and null equals only null.
                bool returnResult = true;
                if (Details.LinkName != LinkName)
                {
                    returnResult = false;
                }
                else if (Details.SSID != SSID)
                {
                    returnResult = false;
                }
                else if (Details.Freq != Freq)
                {
                    returnResult = false;
                }
                else if (Details.CurrentRate != CurrentRate)
                {
                    returnResult = false;
                }
                else if (Details.Trunks != Trunks)
                {
                    returnResult = false;
                }
                else if (Details.LinkStatus != LinkStatus)
                {
                    returnResult = false;
                }
                return returnResult;
            }
        } // end - LinkDetails
        #endregion

        #region MEMBER VARIABLES

        protected bool m_isLocal;
        /// <summary>
        /// Mutable struct field updated in place by UpdateData; Details hands out copies of it.
        /// </summary>
        protected LinkDetails m_LinkDetails;

        /// <summary>
        /// Each wrapper holds the latest raw value; BasicValueWrapper.IsValueChanged is called with
        /// each new value, and the wrappers' IsChanged flags are what IsServiceUpdateNeed later
        /// reads.
        /// </summary>
        protected ValueWrapperStr m_LinkNameObj = new ValueWrapperStr(String.Empty, true);
        protected ValueWrapperStr m_SSIDObj = new ValueWrapperStr(String.Empty, true);
        protected ValueWrapperInt m_CurrentRateObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_CurrentFrequencyObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperStr m_SiteNameObj = new ValueWrapperStr(String.Empty, true);
        protected ValueWrapperInt m_CurrentRateIndexObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_AvailableTrunksObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_ActiveTrunksObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperBool m_EthernetActive = new ValueWrapperBool(false, true);
        protected ValueWrapperInt m_RFDObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_LinkLockObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_AvailableTrunksT1Obj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_CBWObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_OperationModeObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);
        protected ValueWrapperInt m_EthernetAvailableObj = new ValueWrapperInt(GlobalConsts.INIT_VALUE, true);


        /// <summary>
        /// Normalised status from the previous UpdateData call, which OduAirSesState compares
        /// against; it is written only in that method's finally block.
        /// </summary>
        private GlobalConsts.eLinkStatus m_eLinkStatus = GlobalConsts.eLinkStatus.eUnknown;
        #endregion MEMBER VARIABLES

        public CBasicDataObj(bool p_isLocal)
        {
            m_isLocal = p_isLocal;
        }

        abstract internal ValueWrapperInt CurrentRateObj { get;}

        #region PROPERTIES

        public GlobalConsts.eLinkStatus LinkStatus
        {
            get { return m_eLinkStatus; }
        }

        internal ValueWrapperStr LinkNameObj
        {
            get { return m_LinkNameObj; }
        }

        internal ValueWrapperStr SSIDObj
        {
            get { return m_SSIDObj; }
        }

        internal ValueWrapperInt CurrentFrequencyObj
        {
            get { return m_CurrentFrequencyObj; }
        }

        public LinkDetails Details
        {
            get { return m_LinkDetails; }
        }

        internal ValueWrapperStr SiteNameObj
        {
            get { return m_SiteNameObj; }
        }

        internal ValueWrapperInt CurrentRateIndexObj
        {
            get { return m_CurrentRateIndexObj; }
        }
        internal ValueWrapperInt AvailableTrunksObj
        {
            get { return m_AvailableTrunksObj; }
        }

        internal ValueWrapperInt ActiveTrunksObj
        {
            get { return m_ActiveTrunksObj; }
        }

        abstract public int CurrentTrunksNbr { get; }

        abstract public GlobalConsts.Trunks CurrentTrunks { get; }

        internal ValueWrapperInt RFDObj
        {
            get { return m_RFDObj; }
        }

        internal ValueWrapperInt LinkLockObj
        {
            get { return m_LinkLockObj; }
        }

        internal ValueWrapperBool EthernetActive
        {
            get { return m_EthernetActive; }
        }

        internal ValueWrapperInt AvailableTrunksT1Obj
        {
            get { return m_AvailableTrunksT1Obj; }
        }

        public ValueWrapperInt CBWObj
        {
            get { return m_CBWObj; }
        }

        internal ValueWrapperInt OperationModeObj
        {
            get { return m_OperationModeObj; }
        }

        internal ValueWrapperInt EthernetAvailableObj
        {
            get { return m_EthernetAvailableObj; }
        }

        abstract internal bool IsServiceUpdateNeed{ get; }

        #endregion PROPERTIES

        /// <summary>
        /// Result of the most recent status transition check, recomputed on every UpdateData call,
        /// so it reflects only the last call.
        /// </summary>
        bool m_bIsLinkStatusChanged;
        protected bool IsLinkStatusChanged
        {
            get { return m_bIsLinkStatusChanged; }
        }

        //The function updates the Data for Site1000
        internal virtual void UpdateData(GlobalConsts.eLinkStatus p_eLinkStatus, SBasicDataDetails p_details, GlobalConsts.eCommunityType p_communityType)
        {
            // An exception at any step is logged and the remaining steps are skipped; for example,
            // a failing frequency conversion leaves CBW not updated.
            try
            {
                // get the connection state & return for ODU/AIR optimization
                m_bIsLinkStatusChanged = OduAirSesState(p_eLinkStatus);
                // Reads m_eLinkStatus after OduAirSesState has replaced it, so the details carry
                // the normalised status (any unlisted status becomes eDisconnected), not the raw
                // argument.
                m_LinkDetails.LinkStatus = m_eLinkStatus;

                // The returned flag is ignored here; the details are read back from the wrapper's
                // AttrValue.
                BasicValueWrapper.IsValueChanged(m_LinkNameObj, p_details.LinkName);
                m_LinkDetails.LinkName = m_LinkNameObj.AttrValue;

                BasicValueWrapper.IsValueChanged(m_SSIDObj, p_details.SSID);
                // The details get the cleaned SSID, while the wrapper keeps the raw one.
                m_LinkDetails.SSID = ValidateSSID(m_SSIDObj.AttrValue);

                BasicValueWrapper.IsValueChanged(m_CurrentFrequencyObj, p_details.CurrentFrequency);

                // The raw frequency is divided by 1000 and shown with three decimals, e.g. 2412500
                // becomes 2412.5 and then "2412.500". The round trip through ToString and
                // double.Parse uses the current culture both ways.
                m_LinkDetails.Freq = (System.Convert.ToDouble(m_CurrentFrequencyObj.AttrValue) / 1000).ToString();
                m_LinkDetails.Freq = string.Format("{0:0.000}", double.Parse(m_LinkDetails.Freq));

                BasicValueWrapper.IsValueChanged(m_CBWObj, p_details.CBW);

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        } // end - UpdateData 



        /// <summary>
        /// Clears only the trunk text, site name, CBW and the trunk and Ethernet wrappers; the
        /// name, SSID, frequency and status are kept. The values are assigned to AttrValue directly
        /// instead of going through IsValueChanged.
        /// </summary>
        internal virtual void ResetData()
        {
            try
            {
                m_LinkDetails.Trunks = String.Empty;
                m_SiteNameObj.AttrValue = String.Empty;
                m_CBWObj.AttrValue = GlobalConsts.INIT_VALUE;
                m_ActiveTrunksObj.AttrValue = GlobalConsts.INIT_VALUE;
                m_EthernetAvailableObj.AttrValue = GlobalConsts.INIT_VALUE;
                m_EthernetActive.AttrValue = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        } // end - ResetData

        //The function verify if Status connection Changed (Connected/Disconnected) - for Optimization acquisition of ODU/AIR
        private bool OduAirSesState(GlobalConsts.eLinkStatus p_linkStatus)
        {
            bool linkStatusChanged;
            // Starts as eDisconnected, so the finally block stores eDisconnected if anything fails
            // before the switch assigns a value.
            GlobalConsts.eLinkStatus linkStatusToCompare = GlobalConsts.eLinkStatus.eDisconnected;
            try
            {
                // Every listed status passes through unchanged; eDisconnected and any value not
                // listed collapse to eDisconnected.
                switch (p_linkStatus)
                {
                    case GlobalConsts.eLinkStatus.eUnknown:
                    case GlobalConsts.eLinkStatus.eConnected:
                    case GlobalConsts.eLinkStatus.eConnecting:
                    case GlobalConsts.eLinkStatus.eDemoMode:
                    case GlobalConsts.eLinkStatus.eDeviceNotFound:
                    case GlobalConsts.eLinkStatus.eDisconnecting:
                    case GlobalConsts.eLinkStatus.eLinkBad:
                    case GlobalConsts.eLinkStatus.eLinkDown:
                    case GlobalConsts.eLinkStatus.eNotAssociated:
                    case GlobalConsts.eLinkStatus.eResetting:
                    case GlobalConsts.eLinkStatus.eSlaveNotFound:
                    case GlobalConsts.eLinkStatus.eStarting:
                    case GlobalConsts.eLinkStatus.eStopping:
                    case GlobalConsts.eLinkStatus.eStopped:
                    case GlobalConsts.eLinkStatus.eConnectingWR:
                    case GlobalConsts.eLinkStatus.eConnectingWR_Checking:
                    // the 2000 link's states (CODUReflectionManager reads them back from LinkStatus)
                    case GlobalConsts.eLinkStatus.eRadioActive:
                    case GlobalConsts.eLinkStatus.eRadioHW:
                    case GlobalConsts.eLinkStatus.eEthLink:
                    case GlobalConsts.eLinkStatus.eQAM:
                    case GlobalConsts.eLinkStatus.eLinkError:
                    case GlobalConsts.eLinkStatus.eEthLinkError:
                    // the older line's installation states (LinkWiz and frmMDI's quick install read them back)
                    case GlobalConsts.eLinkStatus.TrunkConfigured:
                    case GlobalConsts.eLinkStatus.RemoteTrunkConfigured:
                    case GlobalConsts.eLinkStatus.Installed:
                    case GlobalConsts.eLinkStatus.RemoteInstalled:
                    case GlobalConsts.eLinkStatus.InstallMode:
                        linkStatusToCompare = p_linkStatus;
                        break;
                    case GlobalConsts.eLinkStatus.eDisconnected:
                    default:
                        linkStatusToCompare = GlobalConsts.eLinkStatus.eDisconnected;
                        break;

                }// end - switch


                // True on any move into or out of eConnected, or into eConnectingWR_Checking from
                // another status. For example, eConnecting then eConnected gives true; eLinkDown
                // then eStopped gives false; eConnected twice gives false.
                linkStatusChanged = ServiceConditionChanged(m_eLinkStatus, linkStatusToCompare) || checkSpecialLinkStateTransition(m_eLinkStatus, linkStatusToCompare);
                return linkStatusChanged;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            finally
            {
                // Runs even when an exception is caught, so the stored previous status always
                // moves to the value compared in this call.
                m_eLinkStatus = linkStatusToCompare;
            }
        } // end - OduAirSesState

        //Checks if the changed Status is by Site1000/Ethernet Services (does not include Status Wireless)
        private bool ServiceConditionChanged(GlobalConsts.eLinkStatus p_oldStatus, GlobalConsts.eLinkStatus p_newStatus)
        {
            // The single | evaluates both sides; with two plain comparisons this gives the same
            // result as ||.
            if ((p_oldStatus != p_newStatus) && ((p_oldStatus == GlobalConsts.eLinkStatus.eConnected) | (p_newStatus == GlobalConsts.eLinkStatus.eConnected)))
            {
                return true;
            }
            return false;
        } // end - ServiceConditionChanged()

        /// <summary>
        /// Use this to add a special S1K status transition checks - which the function will handle.
        /// </summary>
        private bool checkSpecialLinkStateTransition(GlobalConsts.eLinkStatus p_oldStatus, GlobalConsts.eLinkStatus p_newStatus)
        {
            try
            {
                // Entering eConnectingWR_Checking counts as a change even though eConnected is not
                // involved; staying in it does not.
                if ((p_oldStatus != p_newStatus) && ((p_newStatus == GlobalConsts.eLinkStatus.eConnectingWR_Checking)))
                {
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return false;
        }

        /// <summary>
        /// If the marker string appears anywhere, the first eight characters are dropped wherever
        /// the marker sits; otherwise the SSID is returned unchanged. A null SSID throws on Length
        /// and comes back as an empty string.
        /// </summary>
        private String ValidateSSID(String p_sValue)
        {
            try
            {
                long len = p_sValue.Length;
                //Constant present a Slave. remove configuration 'Selucre' - Site1K bug.
                if (p_sValue.IndexOf("SELUCREH") != -1)
                {
                    // Length 8 or less leaves nothing after the eight dropped characters; for
                    // example, length 20 gives the last 12 characters.
                    if (len <= 8)
                    {
                        return String.Empty;
                    }
                    else if (len > 32)
                    {
                        // For lengths 33 to 40 this still returns everything after the first eight
                        // characters; from length 41 the 32-character cap applies, e.g. length 50
                        // gives characters 8 to 39.
                        return p_sValue.Substring(8, (int)Math.Min(32, len - 8));
                    }
                    else
                    {
                        return p_sValue.Substring(8);
                    }
                }
                else
                {
                    return p_sValue;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return String.Empty;
            }
        } // end - ValidateSSID


    }// end - class CBasicDataObj

    #endregion class CBasicDataObj
}
