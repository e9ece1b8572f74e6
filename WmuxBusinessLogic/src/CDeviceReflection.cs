/*
 * Keeps a cached picture of one device, taken from the ODU manager for the side chosen by
 * m_isLocal, and queues changes to it as dirty attributes. The constructor builds the HSS alert
 * lookup table and then subscribes to three manager events. Each event is filtered by
 * m_communityType: Updated re-reads the cached fields and raises DataUpdated, FailedGetData is
 * forwarded unchanged, and ReleaseReadonlyEvent calls the subclass's ReleaseReadonly. Setters
 * stage values through addDirtyAttribute instead of changing the cached fields, so getters show
 * the new values only after the next refresh. getHSSAlertMessages asks checkForHSSConditions for a
 * list of conditions, turns each one into a "current_desired[_condition]" key, and collects the
 * alerts found under those keys in the table.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Net;
using WmuxDALCommon;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Subclasses provide the link objects, the indoor unit object, the general cookie codec and
    /// ReleaseReadonly; this class provides the shared cache, the event wiring and the HSS alert
    /// lookup.
    /// </summary>
    public abstract class CDeviceReflection : CReflectionObj 
    {
        #region Members
            // Hold dispose stage
            private bool m_disposed = false;

            // Read community name
            protected string m_readCommunity;
            
            // Product ID
            protected string m_productID;            
            
            // General cookie
            protected string m_generalCookie;

            // VLAN configuration
            protected int m_currentVLANId;                 // 1..4094.
            /// <summary>
            /// The current VLAN id and priority are written only by UpdateObjData, and VLANIdValue
            /// and VLANPriorityValue return these, not the desired values.
            /// </summary>
            protected int m_currentVLANPriority;           // 0..7.
            /// <summary>
            /// The desired VLAN values are set by the property setters and passed straight to
            /// addDirtyAttribute; no code in this class reads them back.
            /// </summary>
            protected int m_desiredVLANId;                 // 1..4094.
            /// <summary>
            /// The ranges in these trailing comments are not checked by the setters, which pass any
            /// int on unchanged.
            /// </summary>
            protected int m_desiredVLANPriority;           // 0..7.

            // Product name
            protected string m_productName;

            // System object id
            protected string m_sysObejctId;

            // HSS Alert State machine
            private Hashtable m_HSSAlertsStatesMachine = null;

            // Telnet On
            protected bool m_telnetOn;

            // Reboot Time
            protected DateTime m_rebootTime;

            #region Constants
                protected const int TYPE_INTEGER = 1;
                protected const int ELEMENT_NOT_FOUND_INDEX = -1;                
                protected const int RATE_INITIAL_VALUE = -1;
                /// <summary>
                /// Joins enum names into HSS table keys, for example operStateUnplugged plus "_"
                /// plus operStateOpen gives "operStateUnplugged_operStateOpen".
                /// </summary>
                protected const string HSS_KEY_DELIMETER = "_";
                protected const string GENERAL_COOKIE_EMPTY = "0";
            #endregion
        #endregion

        #region Abstract Members
            /// <summary>
            /// Gets Link configuration related attributes
            /// </summary>
            public abstract CAtddMasterObj AtddMasterObj{ get;}

            /// <summary>
            /// Atdd desired master local/remote
            /// </summary>
            public abstract int AtddDesiredMaster{ set;}
        #endregion

        #region Public Methods
            /// <summary>
            /// DataUpdated is raised by UpdateObjData after the cached fields are re-read, and by
            /// subclasses through RaiseDataUpdated; handlers get the query stage that triggered the
            /// refresh.
            /// </summary>
            public delegate void DataUpdatedEventHandler(GlobalConsts.eQueryStages p_queryStage);
            public event DataUpdatedEventHandler DataUpdated = null;

            /// <summary>
            /// Raised only for manager failures whose community type matches this object, or
            /// directly by subclasses through RaiseFailedGetData.
            /// </summary>
            public event Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages> FailedGetData = null;

            // Release readonly
            protected abstract void ReleaseReadonly();

            ///<summary>
            ///ctor
            ///<summary>
            public CDeviceReflection(CDeviceManagerBase p_DeviceReflectionManager, bool p_isLocal): base(p_DeviceReflectionManager, p_isLocal)
            {
                // Init HSS State machine
                InitHSSAlertsStatesMachine();

                // The HSS table is built before subscribing, so it is in place before any manager
                // handler can run. Once subscribed, the manager's events hold a reference to this
                // object until Dispose calls removeHandlers.
                addHandlers();
            }
            
            // Add event handlers for device manager events
            private void addHandlers()
            {
                // A failure while subscribing is logged and swallowed, so construction still
                // completes, possibly with no handlers attached.
                try
                {
                    // With no manager, no handlers are attached and this object is never refreshed
                    // by events.
                    if (null != m_ODUManager)
                    {
                        // All three handlers compare the event's community type with
                        // m_communityType before acting.
                        m_ODUManager.Updated += ODUManager_Updated;
                        m_ODUManager.FailedGetData += ODUManager_FailedGetData;
                        m_ODUManager.ReleaseReadonlyEvent += m_ODUManager_ReleaseReadonly;
                    }
                }
                catch(Exception exc)
                {
                    // Only the stack trace and message are logged; the exception does not reach
                    // the constructor's caller.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }

            // Remove event handlers for device manager events
            private void removeHandlers()
            {
                // Mirrors addHandlers so that a disposed object stops reacting to manager events.
                try
                {
                    if (null != m_ODUManager)
                    {
                        // Each removal must match the handler method passed in addHandlers, or the
                        // old subscription stays in place.
                        m_ODUManager.Updated -= ODUManager_Updated;
                        m_ODUManager.FailedGetData -= ODUManager_FailedGetData;
                        m_ODUManager.ReleaseReadonlyEvent -= m_ODUManager_ReleaseReadonly;
                    }
                }
                catch(Exception exc)
                {
                    // Errors are logged and Dispose carries on with the HSS table and base
                    // cleanup.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }
                
            /// <summary>
            /// Dispose objects.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                // The whole dispose sequence is wrapped, so no exception escapes to the caller.
                try
                {
                    // m_disposed turns a second Dispose call into a no-op.
                    if (!m_disposed)
                    {
                        // On the finalizer path (disposing false) the handlers and the table are
                        // left alone and only base.Dispose runs.
                        if (disposing)
                        {
                            // Free other managed objects that implement IDisposable only
                            removeHandlers();

                            // Once the table is nulled, getHSSAlertMessages returns an empty list
                            // and HSSAlertStatesMachineTable returns null.
                            if (null != m_HSSAlertsStatesMachine)
                            {
                                // Clearing before dropping the reference also empties the table
                                // for any caller that kept it from HSSAlertStatesMachineTable.
                                m_HSSAlertsStatesMachine.Clear();
                                m_HSSAlertsStatesMachine = null;
                            }                            
                        }

                        // Release unmanaged resources. If disposing is false, 
                        // only the following code is executed.

                        base.Dispose(disposing);
    
                        // Note that this is not thread safe.
                        // Another thread could start disposing the object
                        // after the managed resources are disposed,
                        // but before the disposed flag is set to true.
                        // If thread safety is necessary, it must be
                        // implemented by the client.
                        m_disposed = true;
                    }
                }
                catch(Exception exc)
                {
                    // If base.Dispose throws, m_disposed stays false, so a later Dispose call runs
                    // the sequence again.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }

            /// <summary>
            /// Reset Device
            /// </summary>
            public bool ResetOdu()
            {
                // Any exception, from staging or from committing, is turned into a false result.
                try
                {
                    // Stages the reset code as a dirty attribute, then calls setObjData, and the
                    // method returns setObjData's boolean result.
                    addDirtyAttribute(BLConsts.eObjFields.ODUReset, (int)GlobalConsts.eODU_Reset.doReset);
                    return setObjData();
                }
                catch(Exception exc)
                {
                    // The exception is logged here and the caller only sees false.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    return false;
                }
            }

            /// <summary>
            /// Returns HSS operational state related alert messages.
            /// Copbared the provided operational state with what registar "sees"
            /// Used for each alert that is conditioned by desired/current HSS operational state
            /// </summary>
            /// <param name="p_desiredHSSOperState">Desired/Current HSS operation state</param>
            /// <param name="p_desiredPulsesType">Desired/Current HSS pulse type</param>
            /// <return></return>
            public List<CAlertObj> getHSSAlertMessages(GlobalConsts.eHSSOperatingStates p_desiredHSSOperState, 
                GlobalConsts.eHSSExtPulseTypes p_desiredPulsesType)
            {
                // Looks up zero or more alerts for the pair (device's current HSS state, given
                // state), refined by each extra condition that checkForHSSConditions reports.
                // Exceptions give an empty list.
                try
                {
                    // Holds the lookup key, which is rebuilt from scratch for every condition.
                    string stateConatainer = string.Empty;
                    CAlertObj alertObj = null;

                    GlobalConsts.eHSSOperatingStates currentHSSOperState = GlobalConsts.eHSSOperatingStates.operStateUndefined; 
                    GlobalConsts.eHSSExtPulsesDetectionStatus currentDetectionStatus = GlobalConsts.eHSSExtPulsesDetectionStatus.m_detectionStatusNoData; 
                    GlobalConsts.eHSSExtPulseTypes currentPulsesType = GlobalConsts.eHSSExtPulseTypes.m_ExtPulseUndefined; 
                    GlobalConsts.eHSSAlertsAdditionalConditions conditionType = GlobalConsts.eHSSAlertsAdditionalConditions.NONE;
                    ArrayList additionalConditions = null;

                    // The 11 is only an initial capacity; the list grows if more alerts match.
                    List<CAlertObj> alertsList = new List<CAlertObj>(11);       

                    // Verify State Machine mapping exists
                    if (null == m_HSSAlertsStatesMachine ||
                        null == HSSState)
                    {
                        // Reached after Dispose has nulled the table. The HSSState getter builds a
                        // disabled default instead of returning null, so with that getter the
                        // second test does not trigger.
                        return alertsList;
                    }

                    // Get States info
                    currentHSSOperState = HSSState.CurrentOperatingState;
                    // Each HSSState read calls the manager again; when the manager holds no state,
                    // each read builds a new default object.
                    currentDetectionStatus = HSSState.ExternalPulsesDetectionStatus;
                    currentPulsesType = HSSState.ExternalPulseType;

                    // Look for additional parameters.
                    additionalConditions = checkForHSSConditions(currentDetectionStatus, p_desiredPulsesType, currentPulsesType);
                    // The list is empty only if checkForHSSConditions caught an exception, and
                    // then no key is tried. Otherwise it ends with DEFAULT, so the plain two-part
                    // key is tried too.
                    if ((null != additionalConditions) && 
                        (0 < additionalConditions.Count))
                    {
                        // To ease verification, when no Aditional conditions are defined set its value to eHSSAlertsAdditionalConditions.DEFAULT
                        for (int i = 0; i <= (additionalConditions.Count - 1)  ; i++)
                        {
                            // Every condition is tried in turn, so one call can return several
                            // alerts, one per matching key.
                            conditionType = (GlobalConsts.eHSSAlertsAdditionalConditions)additionalConditions[i]; 

                            // Example: current operStateUnplugged, desired operStateUnplugged,
                            // condition requestIsSupported gives
                            // "operStateUnplugged_operStateUnplugged_requestIsSupported", which
                            // maps to the dial-not-supported warning.
                            stateConatainer = currentHSSOperState.ToString() + HSS_KEY_DELIMETER + p_desiredHSSOperState.ToString();
                            // Is additiona conditions required
                            if (GlobalConsts.eHSSAlertsAdditionalConditions.DEFAULT != conditionType)
                            {
                                // DEFAULT adds no suffix. Current operStateUnplugged with desired
                                // operStateOpen therefore gives
                                // "operStateUnplugged_operStateOpen", the unplugged warning.
                                stateConatainer += HSS_KEY_DELIMETER + conditionType.ToString();
                            }

                            // Verify state exists
                            alertObj = null;
                            // A missing key leaves alertObj null, and the key is skipped.
                            if (m_HSSAlertsStatesMachine.Contains(stateConatainer) &&                            
                                null != m_HSSAlertsStatesMachine[stateConatainer])
                            {
                                alertObj = (CAlertObj)m_HSSAlertsStatesMachine[stateConatainer];
                            }

                            // Mark current alert if exists
                            if ((null != alertObj) && 
                                (!alertObj.AlertStr.Equals(string.Empty))) 
                            {
                                // Entries whose AlertStr is empty are left out, so a key can exist
                                // in the table and still add nothing.
                                alertsList.Add(alertObj);
                            }
                        }
                    }

                    // Alerts come out in the order of the condition list: detection, desired
                    // pulse, trunk check, then DEFAULT.
                    return alertsList;
                }
                catch(Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    // A failure partway through drops any alerts already collected and returns a
                    // new empty list.
                    return new List<CAlertObj>();
                }
            }

            ///<summary>
            /// Returns HSS operational state related alert messages.
            /// Copbared the provided operation state with what registar "sees"
            /// Used for each alert that is NOT conditioned by desired/current HSS pulsation type!
            ///</summary>
            ///                 
            ///<param name="p_desiredHSSOperState"> - Desired/Current HSS operation state</param>
            ///<return></returns>
                        
            public List<CAlertObj> getHSSAlertMessages(GlobalConsts.eHSSOperatingStates p_desiredHSSOperState)
            {
                try
                {
                    // m_ExtPulseUndefined matches no case in the desired-pulse switch of
                    // checkForHSSConditions. This overload can therefore never produce
                    // requestIsInConflict or requestIsSupported; the detection and trunk
                    // conditions still apply.
                    return getHSSAlertMessages( p_desiredHSSOperState, 
                                                GlobalConsts.eHSSExtPulseTypes.m_ExtPulseUndefined);
                }
                catch(Exception exc)
                {
                    // Errors are logged here and an empty list is returned.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    return new List<CAlertObj>();
                }
            }

            /// <summary>
            /// Refreshes the device attributes from the device manager
            /// </summary>
            /// <param name="p_queryStage">Query stage</param>
            /// <returns>true iff success</returns>
            protected override bool UpdateObjData(GlobalConsts.eQueryStages p_queryStage)
            {
                // Copies a snapshot of device attributes from the manager into the cached fields.
                // Getters return these copies until the next refresh.
                try
                {
                    // With no manager, nothing is read, no event is raised, and the method still
                    // returns true.
                    if (null != m_ODUManager)
                    {
                        // This replaces any cookie value that the GeneralCookie setter stored
                        // locally.
                        m_generalCookie = m_ODUManager.get_GeneralCookie(m_isLocal);
                        m_readCommunity = m_ODUManager.get_ReadCommunity(m_isLocal);
                        m_productID = m_ODUManager.get_ProductID(m_isLocal);
                        // These reads overwrite the current VLAN values but leave the desired ones
                        // untouched.
                        m_currentVLANPriority = m_ODUManager.get_VLANPriority(m_isLocal);
                        m_currentVLANId = m_ODUManager.get_VLANId(m_isLocal);
                        m_productName = m_ODUManager.get_ProductName(m_isLocal);
                        m_telnetOn = m_ODUManager.get_TelnetOn(m_isLocal);
                        m_currentVLANId = m_ODUManager.get_VLANId(m_isLocal);
                        m_sysObejctId = m_ODUManager.get_SysObejctId(m_isLocal);
                        // The reads run one after another, so an exception partway leaves the
                        // earlier fields updated and the later ones stale.
                        m_rebootTime = m_ODUManager.get_RebootTime(m_isLocal);

                        // Raised only after every read has succeeded, so handlers see a complete
                        // snapshot.
                        if (DataUpdated != null)
                        {
                            DataUpdated(p_queryStage);
                        }
                    }
                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    // The caller sees false, and DataUpdated is not raised for this stage.
                    return false;
                }

                // Also reached when m_ODUManager is null, when nothing was refreshed.
                return true;
            }
        #endregion

        #region Properties
            /// <summary>
            /// VLAN Id value.
            /// </summary>
            public int VLANIdValue
            {
                get
                {
                    // Returns the last refreshed id, not a value just assigned through the setter.
                    return m_currentVLANId;
                }
                set
                {
                    // Stores the desired id and stages it; m_currentVLANId changes only when the
                    // device reports the new value on the next refresh.
                    m_desiredVLANId = value;
                    addDirtyAttribute(BLConsts.eObjFields.ODUVlanId,m_desiredVLANId);
                }
            }
            
            /// <summary>
            /// Get the list of available CBandwidth objects
            /// </summary>
            public List<CCBWItemWrapper> AvailableChannelBandwidths
            {
                get
                {
                    // Reads through to the manager on every access rather than using a cached
                    // copy, and does not test m_ODUManager for null.
                    return m_ODUManager.get_AvailableChannelBandwidths(m_isLocal);
                }
            }

            /// <summary>
            /// VLAN Priority value.
            /// </summary>
            public int VLANPriorityValue
            {
                get
                {
                    // Returns the last refreshed priority, not a value just assigned.
                    return m_currentVLANPriority;
                }
                set
                {
                    // Stores the desired priority and stages it under ODUVlanPriority.
                    m_desiredVLANPriority = value;
                    addDirtyAttribute(BLConsts.eObjFields.ODUVlanPriority,m_desiredVLANPriority);
                }
            }

            /// <summary>
            /// Returns read community name
            /// </summary>
            public string ReadCommunity
            {
                get
                {
                    // The value from the most recent UpdateObjData; it is null before the first
                    // refresh.
                    return m_readCommunity;
                }
            }

            ///<summary>
            /// Returns product ID
            ///<summary>
            public string ProductID
            {
                get
                {
                    // The value from the most recent UpdateObjData.
                    return m_productID;
                }
            }

            /// <summary>
            /// Returns supported features object.
            /// </summary>
            public CSupportedFeaturesObj SupportedFeaturesObj
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_SupportedFeaturesObj(m_isLocal);
                }
            }

            ///<summary>
            /// Returns ODU object
            ///<summary>
            public CODU ODUObj
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_ODUObj(m_isLocal);
                }
            }

            ///<summary>
            /// Returns BD device name
            ///<summary>
            public string Name
            {
                get
                {
                    // The site object is fetched twice, once to test it and once to read the name.
                    // A null site object gives an empty string.
                    if (m_ODUManager.get_BasicDataSiteObj(m_isLocal) != null)
                        {
                            return m_ODUManager.get_BasicDataSiteObj(m_isLocal).SiteNameObj.AttrValue;
                        }
                        else
                        {
                            return string.Empty;
                        }
                }
            }

            ///<summary>
            /// Sets device name
            ///<summary>
            public void SetLocationName(string p_name)
            {
                // Only stages the site name; Name keeps returning the manager's value until the
                // manager's data changes.
                addDirtyAttribute(BLConsts.eObjFields.SiteName, p_name);
            }

            ///<summary>
            /// Retunrs device product name
            ///<summary>
            public string ProductName
            {
                get
                {
                    // The value from the most recent UpdateObjData.
                    return m_productName;
                }
            }
            
            /// <summary>
            /// Indicates whether or not device is in readonly mode.
            /// </summary>
            public bool ReadOnly
            {
                get
                {
                    // Read live from the manager, unlike the cached fields above.
                    return m_ODUManager.get_ReadOnly(m_isLocal);
                }
            }

            /// <summary>
            /// Retrieves device History events container
            /// </summary>
            public List<STrap> HistoryEventsList
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_HistoryEvents(m_isLocal);
                }
            }

            /// <summary>
            /// Retrieves device interface table container
            /// </summary>
            public Dictionary<int, string> InterfacesTable
            {
                get
                {
                    // Read live from the manager; keys are ints and values are strings.
                    return m_ODUManager.get_InterfaceTable(m_isLocal);
                }
            }

            /// <summary>
            /// Retrieves device History events count
            /// </summary>
            public int HistoryEventsCounter
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_HistoryEventsCounter(m_isLocal);
                }
            }

            /// <summary>
            /// ODU Mode type - Open\Close 
            /// </summary>
            public GlobalConsts.eOduSetModes OduSetMode
            {
                get
                {
                    // Casting an int to an enum does not validate it, so a manager value outside
                    // eOduSetModes gives an undefined enum value rather than an error.
                    return (GlobalConsts.eOduSetModes)m_ODUManager.get_OduSetMode(m_isLocal);
                }
                set 
                {
                    // Staged as the enum's int value; the getter keeps returning the manager's
                    // value until that changes.
                    addDirtyAttribute(BLConsts.eObjFields.OduSetMode, (int)value);
                }
            }

            /// <summary>
            /// System Object Oid
            /// </summary>
            public string SysObejctId
            {
                get
                {
                    // The value from the most recent UpdateObjData.
                    return m_sysObejctId;
                }
            }

            /// <summary>
            /// Site Configuration related attributes
            /// </summary>
            public CSiteConfiguration SiteConfig
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_SiteConfig(m_isLocal);
                }
            }

            /// <summary>
            /// IP Params related attributes
            /// </summary>
            public CIPParamsObj IPParamsObj
            {
                get
                {
                    // Read live from the manager on each access.
                    return m_ODUManager.get_IPParamsObj(m_isLocal);
                }
            }

            /// <summary>
            /// System Name attriute
            /// </summary>
            public string SysName
            {
                set
                {
                    // Write-only: the value is staged under SNMPsysName and no local copy is kept.
                    addDirtyAttribute(BLConsts.eObjFields.SNMPsysName, value);
                }
            }

            /// <summary>
            /// System Contact attriute
            /// </summary>
            public string SysContact
            {
                set
                {
                    // Write-only: the value is staged under SNMPsysContact and no local copy is
                    // kept.
                    addDirtyAttribute(BLConsts.eObjFields.SNMPsysContact, value);
                }
            }

            /// <summary>
            /// Ntp Server Offset
            /// </summary>
            public int NtpServerOffset
            {
                set
                {
                    // Write-only: the offset is staged unchanged as an int.
                    addDirtyAttribute(BLConsts.eObjFields.NTPServerOffset, value);
                }
            }

            /// <summary>
            /// Ntp Server Ip
            /// </summary>
            public string NtpServerIp
            {
                set
                {
                    // Write-only: the address is staged as the given string, with no format check
                    // here.
                    addDirtyAttribute(BLConsts.eObjFields.NTPServerIP, value);
                }
            }

            /// <summary>
            /// Remote Aging Time
            /// </summary>
            public int AgingTime
            {
                set
                {
                    // Write-only: the value is staged under agingTime.
                    addDirtyAttribute(BLConsts.eObjFields.agingTime, value);
                }
            }

            /// <summary>
            /// Returns HSS operational state holder
            /// </summary>
            public CHSSState HSSState
            {
                get
                {
                    // When the manager has no HSS state, a new CHSSState built from
                    // operStateDisabled is returned on each call. It is not stored anywhere, so
                    // changes made to it are lost.
                    CHSSState HSSState = m_ODUManager.get_HSSState(m_isLocal);
                    if (null == HSSState)
                    {
                        // Return back HSS State only with valid (nonNull) desired operational state
                        return new CHSSState(Convert.ToInt32(GlobalConsts.eHSSOperatingStates.operStateDisabled));
                    }
                    else
                    {
                        return HSSState;
                    }
                }
            }

            /// <summary>
            /// Sets HSS desired operation state
            /// </summary>
            public GlobalConsts.eHSSOperatingStates HSSDesiredOperatingState
            {
                set
                {
                    // Fetched from the manager directly, not through HSSState, so the disabled
                    // default is never used here.
                    CHSSState HSSState = m_ODUManager.get_HSSState(m_isLocal);
                    // With no manager state, the assignment is dropped silently and nothing is
                    // staged.
                    if (null != HSSState)
                    {
                        // Changes the manager's own state object right away, before any commit,
                        // and then stages the same value as an int.
                        HSSState.DesiredOperatingState = value;
                        addDirtyAttribute(BLConsts.eObjFields.HSSDesiredOperatingState, (int)HSSState.DesiredOperatingState);
                    }
                }
            }

            /// <summary>
            /// Sets HSS desired RFP value
            /// </summary>
            public GlobalConsts.eHSSExtPulseTypes HSSDesiredRFPValue
            {
                set
                {
                    // Fetched from the manager directly; a null state drops the assignment without
                    // staging anything.
                    CHSSState HSSState = m_ODUManager.get_HSSState(m_isLocal);
                    if (null != HSSState)
                    {
                        // As with the operating state, the manager's object is changed first and
                        // the value is then staged as an int.
                        HSSState.DesiredRFPValue = value;
                        addDirtyAttribute(BLConsts.eObjFields.HSSDesiredRFPValue, (int)HSSState.DesiredRFPValue);
                    }
                }
            }

            /// <summary>
            /// Indicates that detection procedure should start from scratch regardless of detection counters.
            /// </summary>
            public void SetResetAqusitionSeconds()
            {
                // Staging zero acquisition seconds is what requests the fresh start described
                // above; no other value is written here.
                addDirtyAttribute(BLConsts.eObjFields.HSSAqusitionSeconds, 0);
            }

            /// <summary>
            /// Returns Hash table - key (cuurent step, desired step) maps into alert object
            /// </summary>
            public Hashtable HSSAlertStatesMachineTable
            {
                get
                {
                    // Hands out the internal table itself, not a copy, so callers that add or
                    // remove entries change what getHSSAlertMessages finds. It is null after
                    // Dispose.
                    return m_HSSAlertsStatesMachine;
                }
            }

            /// <summary>
            /// Telnet On
            /// </summary>
            public bool TelnetOn
            {
                get
                {
                    // The value from the most recent UpdateObjData; the setter below does not
                    // change it.
                    return m_telnetOn;
                }
                set
                {
                    int enabledFlag;

                    // The bool is turned into the device's enable or disable code before staging.
                    if(value)
                    {
                        enabledFlag = (int)GlobalConsts.eTelnetHTTPSetValues.ENABLE_TELNET_HTTPS;
                    }
                    else
                    {
                        enabledFlag = (int)GlobalConsts.eTelnetHTTPSetValues.DISABLE_TELNET_HTTPS;
                    }

                    // Only the code is staged; m_telnetOn is updated by the next refresh.
                    addDirtyAttribute(BLConsts.eObjFields.telnetFlag, enabledFlag);
                }
            }

            /// <summary>
            /// Returns Odu reboot time
            /// </summary>
            public DateTime RebootTime
            {
                get
                {
                    return m_rebootTime;
                }
            }

            /// <summary>
            /// Getter/setter  for general cookie
            /// </summary>
            protected String GeneralCookie
            {
                get 
                { 
                    // Returns the local copy, which the setter or the last refresh may have
                    // written.
                    return m_generalCookie; 
                }

                // Unlike the VLAN setters, this one updates the local field at once, so subclasses
                // reading GeneralCookie see the new value before it is committed. The next refresh
                // overwrites it with the manager's value.
                set
                {
                    // Save general cookie locally
                    m_generalCookie = value;
                    
                    // Set general cookie in the MIB
                    addDirtyAttribute(BLConsts.eObjFields.generalCookie, m_generalCookie);
                }
            }

        #endregion

        #region Abstract Methods

            /// <summary>
            /// Returns a part from the generalCookie Container
            /// </summary>
            /// <param name="p_feature">Feature type [see eGeneralCookies]</param>
            /// <returns>Cookie part</returns> 
            protected abstract string GetFromGeneralCookie(CReflectionObj.eGeneralCookies p_feature);

            /// <summary>
            /// Inserts a part to the generalCookie Container
            /// </summary>
            /// <param name="p_value">Value to update</param>
            /// <param name="p_feature">Feature type [see eGeneralCookies]</param>
            /// <param name="p_generalCookie">General cookie [output]</param>
            /// <returns>true iff success</returns> 
            protected abstract bool SetToGeneralCookie(String p_value, CReflectionObj.eGeneralCookies p_feature, ref String p_generalCookie);

            /// <summary>
            /// Init all attribute that sets via general cookie
            /// </summary>
            protected abstract void InitCookieAttribute();

            /// <summary>
            /// Returns the indoor unit object
            /// </summary>
            public abstract CIDU IDUObj { get; }

        #endregion
        
        #region Inner Event Handlers
            ///<summary>
            ///Updated event handler
            ///<summary> 
            private void ODUManager_Updated(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
            {
                // Errors are logged and swallowed, so the manager's event raising is not
                // interrupted.
                try
                {
                    // Updates for other community types are ignored. UpdateObjData's boolean
                    // result is discarded here, since it logs its own failures.
                    if (p_communityType == m_communityType)
                    {
                        UpdateObjData(p_queryStage);
                    }
                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }

            ///<summary>
            ///Failed to get data event handler
            ///<summary>
            private void ODUManager_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
            {
                try
                {
                    // The failure is forwarded with its original arguments, and only when someone
                    // has subscribed.
                    if (p_communityType == m_communityType && FailedGetData != null)
                    {
                        FailedGetData(p_communityType, p_queryStage);
                    }
                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }

            // Release readonly event handler
            void m_ODUManager_ReleaseReadonly(GlobalConsts.eCommunityType p_communityType)
            {
                // Unlike the other two handlers, this one has no try block, so an exception from
                // ReleaseReadonly reaches whatever raised the manager event.
                if (p_communityType == m_communityType)
                {
                    ReleaseReadonly();
                }
            }

        #endregion

        #region Private Methods
            ///<summary>
            /// Raise Updated event
            ///<summary>
            protected void RaiseDataUpdated(GlobalConsts.eQueryStages p_queryStage)
            {
                // Lets subclasses announce a refresh they performed themselves, using the same
                // null test as UpdateObjData.
                if (DataUpdated != null)
                {
                    DataUpdated(p_queryStage);
                }
            }

            /// <summary>
            /// Raise FailedGetData event
            /// </summary>
            /// <param name="p_communityType"></param>
            /// <param name="p_queryStage"></param>
            protected void RaiseFailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
            {
                // Lets subclasses report a failure for any community type, with no m_communityType
                // filter applied here.
                if (null != FailedGetData)
                {
                    FailedGetData(p_communityType, p_queryStage);
                }
            }

            /// <summary>
            /// Checks different conditions and insert it into ArrayList. 
            /// Adds a new condition every time its called.
            /// 
            /// Current conditions:
            /// 1. HSS current pulse detection staus
            /// 2. Desired pulse type
            /// 3. Current pulse type with active trunks
            /// </summary>
            /// <return></return>
            private ArrayList checkForHSSConditions(GlobalConsts.eHSSExtPulsesDetectionStatus p_detectionStatus, 
                                                    GlobalConsts.eHSSExtPulseTypes p_desiredPulsesType, 
                                                    GlobalConsts.eHSSExtPulseTypes p_currentPulsesType)
            {
                // Builds the conditions in a fixed order: at most one from detection status, at
                // most one from the desired pulse type, an optional requestNotSupported, then
                // DEFAULT. Example: status success, desired dial10, active trunks "2", current
                // dial20 gives [detectionPassed, requestIsSupported, requestNotSupported,
                // DEFAULT].
                try
                {
                    GlobalConsts.eHSSAlertsAdditionalConditions conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.DEFAULT;
                    // ArrayList stores each enum value boxed; getHSSAlertMessages casts each one
                    // back.
                    ArrayList conditionsArray = new ArrayList();


                    // Update Q = const connector (Hardware Diagram) is not installed!
                    switch (p_detectionStatus)
                    {
                        // A failed detection and a status of none both count as the connector not
                        // being installed.
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.failed:                      
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.m_detectionStatusNone: 

                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.connectorNotInstalled;
                            conditionsArray.Add(conditionValue);

                            break;

                        // Search and in-progress both ask for a detection reattempt alert.
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.search:
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.inProgess:
                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.reattemptDetectPulses;
                            conditionsArray.Add(conditionValue);
                            
                            break;

                        // Success adds detectionPassed, which the table only pairs with a desired
                        // state of unplugged.
                        case GlobalConsts.eHSSExtPulsesDetectionStatus.success:
                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.detectionPassed;
                            conditionsArray.Add(conditionValue);

                            break;

                        // Any other status, such as no data, adds no detection condition.
                        default:
                            break;                                                       
                    }                             
   
                    switch (p_desiredPulsesType)
                    {
                        // Protocol, voice and combo requests count as conflicting with the device.
                        case GlobalConsts.eHSSExtPulseTypes.m_ExtPulseProtocol:
                        case GlobalConsts.eHSSExtPulseTypes.voice:
                        case GlobalConsts.eHSSExtPulseTypes.m_ExtPulseCombo:

                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.requestIsInConflict;
                            conditionsArray.Add(conditionValue);

                            break;

                        // Dial 10 and dial 20 requests add requestIsSupported, which the table
                        // maps to the dial-not-supported warning for unplugged/unplugged.
                        case GlobalConsts.eHSSExtPulseTypes.dial10:   
                        case GlobalConsts.eHSSExtPulseTypes.dial20:                     

                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.requestIsSupported;
                            conditionsArray.Add(conditionValue);

                            break;

                        // Other desired types, including m_ExtPulseUndefined, add nothing.
                        default:
                            break;
                    }

                    // The trunk count is a string and must be numeric and above zero. A null site
                    // object throws here, and the catch returns an empty list, so
                    // getHSSAlertMessages then returns no alerts at all.
                    if (GlobalMethods.IsNumeric(m_ODUManager.get_BasicDataSiteObj(m_isLocal).ActiveTrunksObj.AttrValue) &&
                        (0 < Convert.ToInt32(m_ODUManager.get_BasicDataSiteObj(m_isLocal).ActiveTrunksObj.AttrValue)))
                    {
                        // Counts as not supported only when the current pulse type is dial 10 or
                        // dial 20 while trunks are active.
                        if ((GlobalConsts.eHSSExtPulseTypes.dial10 == p_currentPulsesType) ||
                            (GlobalConsts.eHSSExtPulseTypes.dial20 == p_currentPulsesType))
                        {
                            conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.requestNotSupported;
                            conditionsArray.Add(conditionValue); 
                        }
                    }

                    // Always add default one
                    conditionValue = GlobalConsts.eHSSAlertsAdditionalConditions.DEFAULT;
                    // Added last, so when nothing throws the caller tries the plain two-part key
                    // after any keys with a condition.
                    conditionsArray.Add(conditionValue); 

                    return conditionsArray;
                }
                catch (Exception exc)
            {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    // An empty list, not null, so the caller's loop is skipped without a null test
                    // failing.
                    return new ArrayList();
            }
            }

            /// <summary>
            /// Init State machine hash table.
            /// 
            /// Alert messages are conditioned by current/desired operational state 
            /// and under certain circumstances also by "external condition" - used for reporting
            ///     *external device isn't connected
            /// 
            /// </summary>
            private void InitHSSAlertsStatesMachine()
            {
                // Fills the table that maps "current_desired" or "current_desired_condition" keys
                // to alert objects. Keys must be unique: Hashtable.Add throws on a duplicate, and
                // the single catch would then leave the remaining entries unadded.
                try
                {
                    string stateConatainer = null;

                    // Allocate container
                    if (null == m_HSSAlertsStatesMachine)
                    {
                        // The first call allocates the table; a later call clears and refills the
                        // same instance, so outside references stay valid.
                        m_HSSAlertsStatesMachine = new Hashtable();
                    }
                    else
                    {
                        m_HSSAlertsStatesMachine.Clear();
                    }

                    // One alert object is created per group and stored under several keys, so
                    // those keys share the same instance.
                    CAlertObj alertObj = null;

                    // Current state "Unplugged" 
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSCurrentStateUnplugged,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.warning);

                    // Current state unplugged with a desired open, loop or initial state gives a
                    // warning under two-part keys, which are reached through the DEFAULT
                    // condition.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() + HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateOpen.ToString();
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() + HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString();
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);   
                                      
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() + HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateInitial.ToString();
                    // These three keys all hold the same warning object.
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);


                    // Desired state "Unplugged" after detection passed
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSCurrentStateOpen,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.message);

                    // Current open, loop or initial with desired unplugged gives a message-level
                    // alert, but only when detection has passed.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() + 
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString()  + 
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.detectionPassed.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.detectionPassed.ToString();  
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.detectionPassed.ToString();  
                    // The three detectionPassed keys share one alert object.
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);
                   
                    // Desired pulse type "dial 10 PPS / 20 PPS"
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSNotSupportedByDeviceOperationDial,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.warning);

                    // Only the unplugged/unplugged pair is keyed for requestIsSupported; dial
                    // requests from other state pairs find no entry.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestIsSupported.ToString();  
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    // Desired pulse type "Voice / Protocol / Combo"
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSNotSupportedByDeviceOperationVoxDataPortCombo,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.warning);

                    // The unplugged/unplugged pair for requestIsInConflict, raised when voice,
                    // protocol or combo is requested.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestIsInConflict.ToString();  
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    // Connector not installed
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertDetectPulseFailed,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.error);

                    // Failed or absent detection gives an error when initial or unplugged is the
                    // current state and open or loop is desired.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() + 
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.connectorNotInstalled.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.connectorNotInstalled.ToString();
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj); 

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() + 
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.connectorNotInstalled.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.connectorNotInstalled.ToString();
                    // These four keys cover initial and unplugged crossed with open and loop, all
                    // sharing one error object.
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj); 

                    // Current pulse type "dial 10 PPS / 20 PPS" while trunks are active
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSRequestDialNotSupored,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.warning);

                    // A dial pulse type with active trunks gives a warning for the same four state
                    // pairs as the connector-not-installed case.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestNotSupported.ToString();
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestNotSupported.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestNotSupported.ToString();
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.requestNotSupported.ToString();
                    // The four requestNotSupported keys share one warning object.
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);                                        

                    // Detection reattempt
                    //--------------------------------
                    alertObj = new CAlertObj(GlobalConsts.eAlertIds.alertHSSDetectInProgressReattempt,
                                                        GlobalConsts.eNodeNames.Hss,
                                                        GlobalConsts.eSeverities.error);

                    // A detection reattempt is keyed only for a desired loop state, with initial,
                    // unplugged or open as the current state.
                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateInitial.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.reattemptDetectPulses.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj); 

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateUnplugged.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.reattemptDetectPulses.ToString(); 
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj); 

                    stateConatainer = GlobalConsts.eHSSOperatingStates.operStateOpen.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSOperatingStates.operStateLoop.ToString() +
                                        HSS_KEY_DELIMETER + GlobalConsts.eHSSAlertsAdditionalConditions.reattemptDetectPulses.ToString(); 
                    // Open is a current state here but not in the connector-not-installed group,
                    // so the two groups cover different pairs.
                    m_HSSAlertsStatesMachine.Add(stateConatainer, alertObj);
                }
                catch(Exception exc)
                {
                    // An exception leaves the table partly filled with the entries added so far,
                    // and it stays in use.
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }
        #endregion
    }   
}
