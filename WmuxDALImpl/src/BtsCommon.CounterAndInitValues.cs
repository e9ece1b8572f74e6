/*
 * Copies MIB query results into the BTS model objects. Results is keyed by attribute name plus an
 * index suffix, usually "0". UpdateInitValues handles the init stage: it records the band
 * description, decides from the reported support which later queries are activated, and queues the
 * BTS_LINK_CONFIG stage. UpdateCounterValues refreshes recurring values and reads back the band
 * description saved by UpdateInitValues. The smaller helpers parse the RFP string, switch GPS and
 * WiFi queries on or off, map BTS states to events, and fill wizard and resource values.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
  public abstract partial class BtsCommon : CMpDeviceBase, IBts, IHaveAntenna
  {
    /// <summary>
    /// Each block acts only when its key is present and, for numbers, only when the value parses;
    /// otherwise the field keeps its old value. The one exception is IPStackMode, which falls back
    /// to IPv6 when its key is absent. An exception stops all later updates, but fields already
    /// assigned keep their new values.
    /// </summary>
    protected virtual void UpdateCounterValues()
    {
      try
      {
        // Despite its name this is an int, reused below as the raw value for several enum casts.
        int tempStr;
        string sysName;
        IChannelManagerCommon channelManagerCommon;
        // When the key exists, a null or empty value clears Name rather than keeping the old one.
        if (Results.ContainsKey(MibAttributes.SysName + "0"))
        {
          sysName = Results[MibAttributes.SysName + "0"].Value;
          if (!(String.IsNullOrEmpty(sysName)))
            Name = sysName;
          else
            Name = String.Empty;
        }

        string sysLocation;
        if (Results.ContainsKey(MibAttributes.SysLocation + "0"))
        {
          sysLocation = Results[MibAttributes.SysLocation + "0"].Value;
          if (!(String.IsNullOrEmpty(sysLocation)))
            Location = sysLocation;
          else
            Location = String.Empty;
        }

        string sectorid;
        if (Results.ContainsKey(MibAttributes.SectorId + "0"))
        {
          sectorid = Results[MibAttributes.SectorId + "0"].Value;
          // Only null is rejected here, so an empty sector id is accepted and mirrored into
          // m_system.
          if (sectorid != null)
          {
            SectorId = sectorid;
            m_system.SectorId = SectorId;
          }
        }

        int channelBW;
        if (Results.ContainsKey(MibAttributes.ChannelBW + "0") &&
            Int32.TryParse(Results[MibAttributes.ChannelBW + "0"].Value, out channelBW))
        {
          // The raw value is divided by 1000 with integer truncation, so 20000 gives 20 and 7999
          // gives 7.
          var temp = channelBW / 1000;
          // The band description is reset only on a real bandwidth change, to the text
          // UpdateInitValues last read.
          if (temp != m_channelMngr.ChannelBW)
          {
            m_channelMngr.ChannelBW = temp;
            // when the channelBW changes the BandDesciption changes as well
            BandDescription = _originalBandDescription;
          }
        }

        int antennaType;
        if (Results.ContainsKey(MibAttributes.AntennaType + "0") &&
            Int32.TryParse(Results[MibAttributes.AntennaType + "0"].Value, out antennaType))
          m_antenna.AntennaType = (GlobalConsts.eAntennaType)antennaType;

        int frequencyBandID;
        if (Results.ContainsKey(MibAttributes.FrequencyBandID + "0") &&
            Int32.TryParse(Results[MibAttributes.FrequencyBandID + "0"].Value, out frequencyBandID))
          m_antenna.FrequencyBandId = frequencyBandID;

        int rfd;
        if (Results.ContainsKey(MibAttributes.Rfd + "0") &&
            Int32.TryParse(Results[MibAttributes.Rfd + "0"].Value, out rfd))
          m_txRxRate.Rfd = rfd;

        int txPropDesired;
        if (Results.ContainsKey(MibAttributes.TxRatioDesired + "0") &&
            Int32.TryParse(Results[MibAttributes.TxRatioDesired + "0"].Value, out txPropDesired))
          m_asymmetricConfig.DesiredRatio = txPropDesired;

        string ipAddress;
        if (Results.ContainsKey(MibAttributes.IpAddress + "0"))
        {
          ipAddress = Results[MibAttributes.IpAddress + "0"].Value;
          if (!String.IsNullOrEmpty(ipAddress))
            m_ipParams.IPAddress = ipAddress;
        }

        string managerIp;
        if (Results.ContainsKey(MibAttributes.ManagerIp + "0"))
        {
          managerIp = Results[MibAttributes.ManagerIp + "0"].Value;
          if (!String.IsNullOrEmpty(managerIp))
            m_ipParams.ManagerIP = managerIp;
        }

        string subnetMask;
        if (Results.ContainsKey(MibAttributes.SubnetMask + "0"))
        {
          subnetMask = Results[MibAttributes.SubnetMask + "0"].Value;
          if (!String.IsNullOrEmpty(subnetMask))
            m_ipParams.SubnetMask = subnetMask;
        }

        int ipStackMode;
        if (Results.ContainsKey(MibAttributes.IPStackMode + "0"))
        {
          // A present but unparsable value leaves IPStack unchanged; only an absent key selects
          // the IPv6 default.
          if (Int32.TryParse(Results[MibAttributes.IPStackMode + "0"].Value, out ipStackMode))
            m_ipParams.IPStack = (GlobalConsts.IpStack)ipStackMode;
        }
        // default
        else
          m_ipParams.IPStack = GlobalConsts.IpStack.IPv6;

        string ipv6Address;
        if (Results.ContainsKey(MibAttributes.IPv6Address + "0"))
        {
          ipv6Address = Results[MibAttributes.IPv6Address + "0"].Value;
          if (!string.IsNullOrEmpty(ipv6Address))
            // make sure all the of addresses are lower case
            m_ipParams.IPv6Address = ipv6Address.ToLower();

          // This check runs even when the new value was empty, so it also clears an earlier "::"
          // that is still held.
          if (m_ipParams.IPv6Address.Equals("::"))
            m_ipParams.IPv6Address = String.Empty;
        }

        int ipv6SubnetPrefix;
        if (Results.ContainsKey(MibAttributes.IPv6SubnetPrefix + "0") &&
            Int32.TryParse(Results[MibAttributes.IPv6SubnetPrefix + "0"].Value, out ipv6SubnetPrefix))
          m_ipParams.IPv6SubnetPrefix = ipv6SubnetPrefix;

        string trapDestination;
        // Trap attributes use index 1, not "0"; string plus int concatenation appends "1" to the
        // name.
        if (Results.ContainsKey(MibAttributes.TrapDestination + 1))
        {
          trapDestination = Results[MibAttributes.TrapDestination + 1].Value;
          if (!string.IsNullOrEmpty(trapDestination))
            m_ipParams.TrapDestination = trapDestination;
        }

        string trapDestinationIPv6;
        if (Results.ContainsKey(MibAttributes.TrapDestinationIPv6 + 1))
        {
          trapDestinationIPv6 = Results[MibAttributes.TrapDestinationIPv6 + 1].Value;
          // The IPv6 trap destination writes the same field as the IPv4 one and runs after it, so
          // a usable IPv6 value wins when both exist.
          if (!string.IsNullOrEmpty(trapDestinationIPv6) && !trapDestinationIPv6.Equals("::"))
            m_ipParams.TrapDestination = trapDestinationIPv6;
        }

        int hssType;
        // The pulse type is taken only while its SRV_SYNC query is activated.
        if (Results.ContainsKey(MibAttributes.HssPulseType + "0") &&
            _queries[GlobalConsts.eQueryStages.SRV_SYNC][MibAttributes.HssPulseType].Activated &&
            Int32.TryParse(Results[MibAttributes.HssPulseType + "0"].Value, out hssType))
          m_hssData.ExternalPulseType = (GlobalConsts.eHSSExtPulseTypes)hssType;

        int availPgsDl;
        // Downlink and uplink counts come from two attribute pairs: time slots with the flag true,
        // and available resources with the flag false. When both pairs are present, the resource
        // values are applied second.
        if (Results.ContainsKey(MibAttributes.AvailTimeSlots + "0") &&
            Int32.TryParse(Results[MibAttributes.AvailTimeSlots + "0"].Value, out availPgsDl))
          _numberOfResources.UpdateDownLinkResources(availPgsDl, true);

        int availPgsUl;
        if (Results.ContainsKey(MibAttributes.AvailTimeSlotsUp + "0") &&
            Int32.TryParse(Results[MibAttributes.AvailTimeSlotsUp + "0"].Value, out availPgsUl))
          _numberOfResources.UpdateUpLinkResources(availPgsUl, true);

        int numOfResources;
        if (TryExtractIntVal(Results, MibAttributes.HbsAvailableResourcesDl + "0", out numOfResources))
          _numberOfResources.UpdateDownLinkResources(numOfResources, false);

        if (TryExtractIntVal(Results, MibAttributes.HbsAvailableResourcesUl + "0", out numOfResources))
          _numberOfResources.UpdateUpLinkResources(numOfResources, false);

        if (Results.ContainsKey(MibAttributes.AggregateCapacity + "0"))
        {
          string aggregateCapacity = Results[MibAttributes.AggregateCapacity + "0"].Value;
          if (!String.IsNullOrEmpty(aggregateCapacity))
            m_productObj.AggregateCapacity = aggregateCapacity;
        }

        if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out tempStr))
          m_ethernet.WiFiPowerMode = (WiFiPowerModes)tempStr;

        if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out tempStr))
          _syncService.TcState = (BLConsts.SyncSrvStates)tempStr;

        if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out tempStr))
          _syncService.SyncEState = (BLConsts.SyncSrvStates)tempStr;

        string module;
        if (TryExtractStringVal(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out module))
          _syncService.ReferenceClock = module;

        // The as cast yields null for managers that lack IPv6-style common support, and then the
        // ACS state is skipped.
        channelManagerCommon = m_channelMngr as IChannelManagerCommon;
        if (channelManagerCommon != null && TryExtractStringVal(Results, MibAttributes.ChannelAllowabilityStr + "0", out module))
          channelManagerCommon.UpdateAcsState(module);

        if (TryExtractIntVal(Results, MibAttributes.IGMPSnoopingEnable + "0", out tempStr))
          _igmp.SnoopingEnable = (BLConsts.IGMPSnoopingMode)tempStr;

        if (TryExtractIntVal(Results, MibAttributes.HbsAirSecuredSyncType + "0", out tempStr))
          _globalDataBts.SecuritySyncType = (GlobalConsts.SecuritySyncTypes)tempStr;
      }
      catch (Exception e)
      {
        // The stack trace and message are logged, and the rest of this refresh is lost until the
        // next call.
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Order matters here. States are stored before the activation calls that test them, and the
    /// port count is read before the LAN2 check. The next stage is queued only after all values are
    /// set.
    /// </summary>
    protected override void UpdateInitValues()
    {
      try
      {
        string tempStr;
        int tempInt;
        if (Results.ContainsKey(MibAttributes.ProductName + "0"))
        {
          tempStr = Results[MibAttributes.ProductName + "0"].Value;
          if (!String.IsNullOrEmpty(tempStr))
            m_productObj.ProductName = tempStr;
          else
            m_productObj.ProductName = String.Empty;
        }

        if (Results.ContainsKey(MibAttributes.DFSState + "0") &&
            Int32.TryParse(Results[MibAttributes.DFSState + "0"].Value, out tempInt))
          m_globalData.IsDFSOn = (tempInt > 0);

        UpdateMinMaxFreqResolution();

        if (Results.ContainsKey(MibAttributes.ComboBandCurrentDescription + "0"))
        {
          // This value is kept in _originalBandDescription so that UpdateCounterValues can restore
          // it after a channel bandwidth change.
          _originalBandDescription = Results[MibAttributes.ComboBandCurrentDescription + "0"].Value;
          if (!String.IsNullOrEmpty(_originalBandDescription))
            BandDescription = _originalBandDescription;
          else
            BandDescription = String.Empty;
        }

        string comboBand;
        string comFreqId;
        // A new CurrentBand is built only when the combo switch band is reported. Its FreqId stays
        // empty if no frequency band id is present.
        if (TryExtractStringVal(Results, MibAttributes.ComboSwitchBand + "0", out tempStr))
        {
          comboBand = tempStr;
          comFreqId = string.Empty;
          if (TryExtractStringVal(Results, MibAttributes.FrequencyBandID + "0", out tempStr))
            comFreqId = tempStr;

          CurrentBand = new CBand() { BandId = comboBand, FreqId = comFreqId };
        }

        if (TryExtractIntVal(Results, MibAttributes.GpsState + "0", out tempInt))
        {
          _geoInformation.GpsState = (GpsStates)tempInt;
          // All GPS monitor queries are enabled unless the device reports NOT_SUPPORTED.
          ActivateGpsDataMonitor(_geoInformation.GpsState != GpsStates.NOT_SUPPORTED);
        }

        if (TryExtractIntVal(Results, MibAttributes.WiFiPowerMode + "0", out tempInt))
        {
          m_ethernet.WiFiPowerMode = (WiFiPowerModes)tempInt;
          ActivateWiFiAttributes(m_ethernet.WiFiPowerMode != WiFiPowerModes.NotSupported);
        }

        if (TryExtractIntVal(Results, MibAttributes.BsaOperationMode + "0", out tempInt))
        {
          m_globalData.BsaOperationMode = (BsaOperationModes) tempInt;
        }

        if (TryExtractIntVal(Results, MibAttributes.NumberOfEthernetPorts + "0", out tempInt))
          m_ethernet.NumberOfPorts = tempInt;

        // LAN2 VLAN attributes need both the support flag and more than one port. The port count
        // may come from this pass or from an earlier value.
        if (Support.Lan2Supported && m_ethernet.NumberOfPorts > 1)
            AcivateLan2VlanAttributes();

        if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out tempInt))
        {
          _syncService.TcState = (BLConsts.SyncSrvStates)tempInt;
          // These calls only ever enable the sync queries; a NotSupported state leaves their
          // activation as it was.
          if (_syncService.TcState != BLConsts.SyncSrvStates.NotSupported)
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.SRV_SYNC, new List<string> { MibAttributes.SrvSync1588TCEnable }, true);
        }

        if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out tempInt))
        {
          _syncService.SyncEState = (BLConsts.SyncSrvStates)tempInt;
          if (_syncService.SyncEState != BLConsts.SyncSrvStates.NotSupported)
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.SRV_SYNC, new List<string> { MibAttributes.SrvSyncEEnable, MibAttributes.SrvSyncEDesiredReferenceClock }, true);
        }

        // Unlike the counter path, an empty reference clock is accepted here and stored.
        if (TryExtractStringValEmptyAllowed(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out tempStr))
          _syncService.ReferenceClock = tempStr;

        // The service counts as supported when the internal flag is set and at least one of TC or
        // SyncE is not NotSupported. For example, TC NotSupported with SyncE enabled gives true.
        _syncService.IsSupported = (SupportInternal.SyncServiceSupported && !((_syncService.TcState == BLConsts.SyncSrvStates.NotSupported)
                                                                              && (_syncService.SyncEState == BLConsts.SyncSrvStates.NotSupported)));

        // RFP-D support is evaluated only when WiMax is supported.
        if (SupportInternal.WiMaxSupported && TryExtractStringVal(Results, MibAttributes.HssRfpStr + "0", out tempStr))
          RfpDSupported = IsRfpDSupported(tempStr);

        double sysUpTime;
        // The uptime text must parse as a double before CalcSysUpTime turns it into the reboot
        // time.
        if (TryExtractStringVal(Results, MibAttributes.SysUpTime + "0", out tempStr) && Double.TryParse(tempStr, out sysUpTime))
          _rebootTime = GlobalMethods.CalcSysUpTime(sysUpTime);

        // The counter is reset before the link-config stage is queued, so that stage starts from
        // zero.
        _waitingLinkConfigQueriesCount = 0;

        // now proceed with the next stage (140)
        InsertQueryToQueue(GlobalConsts.eQueryStages.BTS_LINK_CONFIG, SessionId);

        GlobalMethods.Log("BTS Init data updated.", false);
      }
      catch (Exception e)
      {
        // If an exception occurs before the queue call, the BTS_LINK_CONFIG stage is not queued.
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    /// <summary>
    /// Returns true only if all four sector 5 entries exist, at mapping indexes 1, 6, 2 and 7, and
    /// each is in an acceptable state. An empty or unparsable string gives false.
    /// </summary>
    protected bool IsRfpDSupported(string strinVal)
    {
      Dictionary<string, GlobalConsts.eRFPState> tempRfp;
      ParseRfpString(strinVal, out tempRfp);

      if (tempRfp == null || tempRfp.Count <= 0)
        return false;

      // Keys use the same "sector_cbw" format as ParseRfpString. Parsing starts at sector 4, so
      // sector 5 is the second comma-separated group.
      string channel7OnSector5 = 5 + "_" + GlobalConsts.CbwIndexMapping[1];
      string channel12onSector5 = 5 + "_" + GlobalConsts.CbwIndexMapping[6];
      string channel8OnSector5 = 5 + "_" + GlobalConsts.CbwIndexMapping[2];
      string channel13onSector5 = 5 + "_" + GlobalConsts.CbwIndexMapping[7];

      return (
        tempRfp.ContainsKey(channel7OnSector5) && RfpDStateIsOk(tempRfp[channel7OnSector5])
        &&
        tempRfp.ContainsKey(channel12onSector5) && RfpDStateIsOk(tempRfp[channel12onSector5])
        &&
        tempRfp.ContainsKey(channel8OnSector5) && RfpDStateIsOk(tempRfp[channel8OnSector5])
        &&
        tempRfp.ContainsKey(channel13onSector5) && RfpDStateIsOk(tempRfp[channel13onSector5]));

    }

    internal bool RfpDStateIsOk(GlobalConsts.eRFPState state)
    {
      // Any state other than these two fails the RFP-D check.
      return (state == GlobalConsts.eRFPState.SUPPORTED || state == GlobalConsts.eRFPState.UNSUPPORTED);
    }

    /// <summary>
    /// Each non-comma character is read as a digit state for the next CBW index, starting at 1. A
    /// comma resets the index to 1 and moves to the next sector, starting at 4. For example,
    /// "12,30" gives 4_map[1]=1, 4_map[2]=2, 5_map[1]=3 and 5_map[2]=0.
    /// </summary>
    protected static void ParseRfpString(string stringVal, out Dictionary<string, GlobalConsts.eRFPState> tempRfp)
    {
      // The dictionary is created before parsing, so callers always get an instance.
      tempRfp = new Dictionary<string, GlobalConsts.eRFPState>();
      try
      {
        int CBWCounter = 1;
        int SectorNum = 4;
        foreach (char c in stringVal)
        {
          if (!(c.Equals(',')))
          {
            tempRfp.Add(SectorNum + "_" + GlobalConsts.CbwIndexMapping[CBWCounter], (GlobalConsts.eRFPState)(int)Double.Parse(c.ToString()));
            CBWCounter++;
          }
          else
          {
            CBWCounter = 1;
            SectorNum++;
          }
        }
      }
      catch (Exception ex)
      {
        // On a non-digit character, a duplicate key or an index outside the mapping, the error is
        // logged. The entries added before the failure remain.
        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
      }
    }

    /// <summary>
    /// All six GPS monitor queries are switched together to the same activation state.
    /// </summary>
    private void ActivateGpsDataMonitor(bool isActivated)
    {
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsState].Activated = isActivated;
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsLongitude].Activated = isActivated;
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsLatitude].Activated = isActivated;
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsAltitude].Activated = isActivated;
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsTime].Activated = isActivated;
      _queries[GlobalConsts.eQueryStages.BTS_GPS_MONITOR][MibAttributes.GpsNumSatellites].Activated = isActivated;
    }

    protected override void ActivateWiFiAttributes(bool isActive)
    {
      // The SRV_SYNC query is touched only if that stage exists, but the base implementation is
      // always called afterwards.
      if (_queries.ContainsKey(GlobalConsts.eQueryStages.SRV_SYNC))
      {
        var paramsToChange = new List<string> { 
              MibAttributes.WiFiPowerMode
          };
        _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.SRV_SYNC, paramsToChange, isActive);
        GlobalMethods.Log("WiFi power mode is " + (isActive ? "Enabled" : "Disabled"), false);
      }
      base.ActivateWiFiAttributes(isActive);
    }

    private void UpdateCpesValues(GlobalConsts.eQueryStages query)
    {
      try
      {
        // The null check skips raising the event when nothing is subscribed. Exceptions thrown by
        // handlers are logged here.
        if (BtsDataUpdated != null)
          BtsDataUpdated(this, new BtsDataUpdatedEventArgs(query));

        GlobalMethods.Log("Registered Cpes config data updated.", false);
      }
      catch (Exception e)
      {
        ErrorLogger.addToLog(e.StackTrace, e.Message);
      }
    }

    private void UpdateCpeConfigIndicies(List<string> changedIndixes)
    {
      // Every parameter of the CRP_REG_CONIG stage is given the same indices list.
      if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.CRP_REG_CONIG))
        foreach (string param in _queries[GlobalConsts.eQueryStages.CRP_REG_CONIG].Keys)
          _queries[GlobalConsts.eQueryStages.CRP_REG_CONIG][param].Indices = changedIndixes;
    }

    private void ChangeState(BLConsts.eBtsStates state)
    {
      // Several negotiation-related states collapse into NEGOTIATION_READY. NetworkEntry,
      // Initialization and any unlisted state send no event.
      switch (state)
      {
        case BLConsts.eBtsStates.Transmitting:
          SendEvent(BtsEventID.TRANSMITTING);
          break;
        case BLConsts.eBtsStates.NegotiationPending:
          SendEvent(BtsEventID.NEGOTIATION_PENDING);
          break;
        case BLConsts.eBtsStates.NegotiationReady:
        case BLConsts.eBtsStates.ManualAcceptPending:
        case BLConsts.eBtsStates.NegotiationNotReady:
        case BLConsts.eBtsStates.SwitchFrequencyInProgress:
          SendEvent(BtsEventID.NEGOTIATION_READY);
          break;
        case BLConsts.eBtsStates.NegotiationComplete:
        case BLConsts.eBtsStates.RadarFound:
          SendEvent(BtsEventID.NEGOTIATION_COMPLETED);
          break;
        case BLConsts.eBtsStates.NetworkEntry:
        case BLConsts.eBtsStates.Initialization:
          break;
      }
    }

    private void UpdateActivationWizardValues()
    {
      // Name, Location and SectorId are copied as they stand, so they reflect the latest
      // UpdateCounterValues results.
      m_system.SectorId = SectorId;
      m_system.SysName = Name;
      m_system.SysLocation = Location;

      if (Results.ContainsKey(MibAttributes.LinkPassword + "0"))
      {
        string linkPassword = Results[MibAttributes.LinkPassword + "0"].Value;
        if (!String.IsNullOrEmpty(linkPassword))
          m_system.LinkPassword = linkPassword;
      }

      if (Results.ContainsKey(MibAttributes.DefaultGateway + "0"))
      {
        string defaultGateway = Results[MibAttributes.DefaultGateway + "0"].Value;
        if (!String.IsNullOrEmpty(defaultGateway))
          m_ipParams.DefaultGateway = defaultGateway;
      }

      if (Results.ContainsKey(MibAttributes.IPv6DefaultGateway + "0"))
      {
        string ipv6defaultGateway = Results[MibAttributes.IPv6DefaultGateway + "0"].Value;
        if (!String.IsNullOrEmpty(ipv6defaultGateway))
          //we want to save the value in lower case
          m_ipParams.IPv6DefaultGateway = ipv6defaultGateway.ToLower();

        // As with the IPv6 address, "::" is stored as empty, and the check also applies to a
        // previously held value.
        if (m_ipParams.IPv6DefaultGateway.Equals("::"))
          m_ipParams.IPv6DefaultGateway = String.Empty;
      }
      
      // High-resolution products use the HR channel manager. Others set the channel count on the
      // BTS channel manager before its CBW list is rebuilt.
      if (m_productObj.IsHighResolution)
        UpdateCbwListHR(m_channelMngr as ChannelManagerHR);
      else
      {
        int tempInt;
        if (Results.ContainsKey(MibAttributes.NumberOfChannels + "0") && Int32.TryParse(Results[MibAttributes.NumberOfChannels + "0"].Value, out tempInt))
          (m_channelMngr as ChannelManagerBts).NumOfChannels = tempInt;

        UpdateCbwList(m_channelMngr as ChannelManagerBts);
      }
      // Antenna parameters and sector-supported CBWs are updated after the channel lists.
      UpdateAntennaParameters();
      UpdateSectorSupportedCbw();
    }

    private void UpdateCpeRegisterParams()
    {
      int availPgsDl;
      if (Results.ContainsKey(MibAttributes.AvailTimeSlots + "0") && Int32.TryParse(Results[MibAttributes.AvailTimeSlots + "0"].Value, out availPgsDl))
        _numberOfResources.UpdateDownLinkResources(availPgsDl, true);

      // Uplink falls back to the held downlink value, which the line above may have just set, only
      // when the uplink key is absent. A present but unparsable value changes nothing.
      if (Results.ContainsKey(MibAttributes.AvailTimeSlotsUp + "0"))
      {
        int availPgsUl;
        if (Int32.TryParse(Results[MibAttributes.AvailTimeSlotsUp + "0"].Value, out availPgsUl))
          _numberOfResources.UpdateUpLinkResources(availPgsUl, true);
      }
      else
        _numberOfResources.UpdateUpLinkResources(_numberOfResources.DownLink, true);
    }
  }
}
