/*
 * Maps SNMP query results for a sector device onto its model objects: utilization, ATPC, Radius
 * servers, QoS, service categories, link-quality detection and the port membership table.
 * GetDataRequestSwitch queues query stages for an interrupt and reports how many completions to
 * wait for, UpdateIndexSwitch narrows a stage to one row, UpdateInternalData hands each finished
 * stage to a parser, and GetResponseDataObject returns the models, mostly as clones. The
 * UpdateInitValues, UpdateSiteConfigValues, UpdateCounterValues and UpdateMonitorValues overrides
 * call the base and then read their own attributes from Results, keyed as attribute name plus row
 * index, with "0" for scalars. Port membership edits go back out through SetAttributeData as bit
 * masks. That path depends on the static PortConnections.SInfoList, which
 * UpdatePortConnectionsTableIndicies must rebuild before the table is queried, parsed or written.
 */
namespace WmuxDALImpl {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Interfaces;
    using LogoFX.Data;
    using BraveRo.Extentions;

    /// <summary>
    /// Sector-level device model built on BtsCommon. The component objects are created once in the
    /// constructor and updated in place, so a caller holding a reference from one of the properties
    /// sees later refreshes. GetResponseDataObject hands out clones instead.
    /// </summary>
    public class CBtsManager : BtsCommon, IBtsSector, IHaveAntenna {
        /// <summary>
        /// Exposes the instance that UpdateMonitorValues feeds with parsed sector data. Its
        /// IsPaused flag feeds IsMonitorUtilization, and its IsMonitorRunning flag, set by
        /// EnableUtilizationMonitor, gates that parsing.
        /// </summary>
        public IUtilizationElement UtilizationElement {
            get {
                return _utilizationElement;
            }
        }

        /// <summary>
        /// The ATPC Mode decides two things: whether UpdateInitValues queues the ATPC init stage,
        /// and whether the ATPC page is part of the onDataBts response. Neither happens in MANUAL
        /// mode.
        /// </summary>
        public IAtpc Atpc {
            get {
                return _atpc;
            }
        }

        public IRadius Radius {
            get {
                return _radius;
            }
        }

        /// <summary>
        /// Refreshed by UpdateCounterValues from a two-part "a|b" string; other formats leave it
        /// unchanged.
        /// </summary>
        public IBeRatio BeRatio {
            get {
                return _beRatio;
            }
        }

        /// <summary>
        /// Taken from the byte at offset 83 of the BtsMonitorComp payload; keeps its previous value
        /// when the payload has 83 bytes or fewer.
        /// </summary>
        public int MaxAvailableBeHsus { get; protected set; }

        /// <summary>
        /// Set from HbsRssHoMobilityInterval during the site configuration read; otherwise left as
        /// it was.
        /// </summary>
        public int RssHoMobilityThresholdInterval { get; set; }

        /// <summary>
        /// Rebuilt by UpdateServiceCategories: a new instance is created if this is null, otherwise
        /// its ServiceCategories list is cleared and refilled.
        /// </summary>
        public IHsuCategories HsuCategories { get; set; }

        /// <summary>
        /// Filled from three places: the init read sets IsSupported, the site read sets the
        /// support, enable, time and threshold values when supported, and the dedicated stage sets
        /// current quality and alarm thresholds.
        /// </summary>
        public ILinkQualityDetectionHbs LinkQualityDetection { get; private set; }

        /// <summary>
        /// Accessibility is derived from Status alone: false only in the no-communication and
        /// local-flash states.
        /// </summary>
        public override bool IsAccessible {
            get { return Status != BLConsts.eBtsStates.stNoCommunication && Status != BLConsts.eBtsStates.stLocalFlash; }

            // The setter stores nothing. It only raises change notifications so bindings re-read
            // IsAccessible and ReadOnlyModeState from the current Status.
            protected set {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(() => ReadOnlyModeState);
            }
        }

        #region Constants

        /// <summary>
        /// Used only when neither Gen4 nor Link32 is supported. UpdatePortConnectionsTableIndicies
        /// appends these two ports after the CPE indices. UpdatePortMembershipConnections treats
        /// the LAN value, 18, as the number of bits kept per membership mask.
        /// </summary>
        private const int BTS_MNG_PORT_INDEX = 17;                      // the BTS's MNG port index constant  
        private const int BTS_LAN_PORT_INDEX = 18;                      // the BTS's LAN port index constant  

        #endregion

        #region Private fields

        /// <summary>
        /// Created once in the constructor and never reassigned, so the references returned by the
        /// public properties stay stable. _beRatio is writable but is only updated in place in this
        /// class.
        /// </summary>
        private readonly UtilizationElement _utilizationElement;        // the Utilization element
        private readonly Atpc _atpc;                                    // the ATPC protocol instance
        private readonly Radius _radius;                                // the Radius configuration data holder
        private BeRatio _beRatio;                                       // the Tx/Rx ratio in BE class

        #endregion

        /// <summary>
        /// Sets the device type to OUTDOOR and creates every component model up front, so the
        /// properties and parsers can use them without null checks until something replaces them.
        /// </summary>
        public CBtsManager(IBLService blService)
            : base(blService) {
            m_txRxRate = new TxRxRateMp();
            _utilizationElement = new UtilizationElement();
            _mibDeviceType = MibDeviceTypes.OUTDOOR;
            _atpc = new Atpc();
            _radius = new Radius();
            HsuCategories = new HsuCategories();
            _beRatio = new BeRatio();
            HsuConnectionTable = new HsuConnectionTable();
            LinkQualityDetection = new LinkQualityDetectionHbs();
        }

        /// <summary>
        /// RADIUS and RADIUS_DOTX both resolve to this sector's own Radius model, and
        /// RADIUS_AUTHENTICATION to the base authentication model. Every other value, including
        /// unlisted ones, falls through to RadiusAuthenticationDotx.
        /// </summary>
        public override IRadiusBase GetRadius(RadiusServerType radiusType) {
            if (radiusType == RadiusServerType.RADIUS || radiusType == RadiusServerType.RADIUS_DOTX) {
                return Radius;
            }

            if (radiusType == RadiusServerType.RADIUS_AUTHENTICATION) {
                return _radiusAuthentication;
            }

            return RadiusAuthenticationDotx;
        }

        #region Internal properties

        #region Utilization monitor is enabled conditions

        /// <summary>
        /// Evaluated once per monitor cycle by UpdateMonitorValues. IDataAccess is resolved through
        /// IoC on every read, so a diagnostic collection that starts elsewhere forces the monitor
        /// on from the next cycle.
        /// </summary>
        private bool IsMonitorUtilization {
            get {
                // the utilization monitor should be enabled in the following conditions:
                // * utilization to file is enabled
                // * the device is in the process of diagnostic data collection
                // otherwise it is disabled only when the utilization is paused
                if (m_settings.UtilizationToFile || IoC.Get<IDataAccess>().DataLayer.DiagnosticMngr.IsCollectDataInProcess) {
                    return true;
                }

                if (UtilizationElement.IsPaused) {
                    return false;
                }

                return true;
            }
        }

        #endregion

        #endregion

        #region MP data objects
        private List<IPortConnections> m_portConnections;               // the BTS ports configurations
        #endregion

        #region Protected members

        /// <summary>
        /// Update the monitored values (utilization, radius servers connectivity and BE HSUs)
        /// </summary>
        protected override void UpdateMonitorValues() {
            // The base monitor values are processed first; the sector-specific attributes below
            // are read from the same Results afterwards.
            base.UpdateMonitorValues();
            int intVal;
            // Monitor attributes are scalars, so their Results key is the attribute name with the
            // row suffix "0".
            var utilizationKey = MibAttributes.BtsUtilMonitorComp + "0";
            // The compressed sector data is parsed only when the monitor was running and the
            // payload holds at least 12 bytes. Anything shorter, or a missing entry, leaves the
            // element with its previous data.
            if (UtilizationElement.IsMonitorRunning && Results.ContainsKey(utilizationKey) &&
                Results[utilizationKey].ValueBytes != null && Results[utilizationKey].ValueBytes.Length >= 12) {
                var sectorData = CompressedDataHelper.ParseAiuSectorData(Results[utilizationKey].ValueBytes);
                _utilizationElement.Update(sectorData);
            }

            // Runs after the parse above, so this cycle's data was accepted under the running flag
            // from the previous cycle. The new flag switches both utilization attributes on or off
            // for the next poll.
            EnableUtilizationMonitor(IsMonitorUtilization);

            // Each list holds two servers, numbered 1 and 2 in the attribute keys and 0 and 1 in
            // the lists, hence i - 1. A value is applied only if it was extracted, its attribute
            // is active in the utilization stage, and the target list is non-empty. Accounting
            // lists stay empty without enhanced Radius support, so those updates are skipped then.
            for (var i = 1; i <= 2; ++i) {
                if (TryExtractConnectivity(MibAttributes.RadiusServerConnectivity, i, out intVal) &&
                    _radius.Servers != null && _radius.Servers.Any()) {
                    _radius.Servers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)intVal;
                }

                if (TryExtractConnectivity(MibAttributes.UserAuthenticationRadiusServerConnectivity, i, out intVal) &&
                    _radiusAuthentication.Servers != null && _radiusAuthentication.Servers.Any()) {
                    _radiusAuthentication.Servers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)intVal;
                }

                if (TryExtractConnectivity(MibAttributes.HbsServicedotXRadiusServerConnectivity, i, out intVal) &&
                    RadiusAuthenticationDotx.Servers != null && RadiusAuthenticationDotx.Servers.Any()) {
                    RadiusAuthenticationDotx.Servers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)intVal;
                }

                if (TryExtractConnectivity(MibAttributes.RadiusAccountingServerConnectivity, i, out intVal) &&
                    _radius.AccountingServers != null && _radius.AccountingServers.Any()) {
                    _radius.AccountingServers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)intVal;
                }

                if (TryExtractConnectivity(MibAttributes.HbsServicedotXRadiusAccountingServerConnectivity, i, out intVal) &&
                    RadiusAuthenticationDotx.AccountingServers != null && RadiusAuthenticationDotx.AccountingServers.Any()) {
                    RadiusAuthenticationDotx.AccountingServers[i - 1].RadiusServerConnectivity = (RadiusServerConnectivityStatus)intVal;
                }
            }

            // The raw monitor payload is indexed directly. Offset 83 is read only when the array
            // is longer than 83 bytes, so a short payload leaves MaxAvailableBeHsus unchanged.
            if (Results.ContainsKey(MibAttributes.BtsMonitorComp + "0")) {
                var monitorData = Results[MibAttributes.BtsMonitorComp + "0"].ValueBytes;
                if (monitorData.Length > 83) {
                    MaxAvailableBeHsus = monitorData[83];
                }
            }
        }

        /// <summary>
        /// Helper method to retrieve internal data object
        /// </summary>
        /// <param name="dataType">type of the data to be retrieved</param>
        /// <returns>data object</returns>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType) {
            // Returns the model an interrupt asks for. Most cases clone it so the caller edits a
            // copy; unhandled interrupts go to the base.
            object result = null;
            switch (dataType) {
                case BLConsts.eMPBLInterrupts.onDataBts:
                    // Starts from the base page dictionary and adds this sector's pages by support
                    // flags. The ATPC page is added only when ATPC is supported and its mode is
                    // not MANUAL. WiMax also needs RfpDSupported.
                    var data = (Dictionary<BLConsts.eConfigPages, IModel>)base.GetResponseDataObject(dataType);
                    data.Add(BLConsts.eConfigPages.QosBts, _qosBtsData.Clone());
                    if (SupportInternal.SyncServiceSupported) {
                        data.Add(BLConsts.eConfigPages.SyncService, _syncService.Clone());
                    }
                    if (SupportInternal.WiMaxSupported && RfpDSupported) {
                        data.Add(BLConsts.eConfigPages.WiMax, _wiMax.Clone());
                    }
                    if (SupportInternal.AtpcSupported && Atpc.Mode != AtpcModes.MANUAL) {
                        data.Add(BLConsts.eConfigPages.ATPC, _atpc.Clone());
                    }
                    if (SupportInternal.RadiusSupported) {
                        data.Add(BLConsts.eConfigPages.Radius, _radius.Clone());
                    }
                    if (SupportInternal.IgmpSupported) {
                        data.Add(BLConsts.eConfigPages.IGMP, Igmp.Clone());
                    }
                    result = data;
                    break;
                // The diagnostics' site step (009 DiagnosticDataAnalizer) reads the configuration pages under its own names
                // (System is the unit's system there and the channel manager here).
                case BLConsts.eMPBLInterrupts.GetConfigData:
                    // Pages missing from this map keep their own key. System itself is renamed to
                    // Channels, so it frees its name before SystemInfo takes it, and ToDictionary,
                    // which rejects duplicate keys, gets distinct keys.
                    var names = new Dictionary<BLConsts.eConfigPages, BLConsts.eConfigPages> {
                        { BLConsts.eConfigPages.SystemInfo, BLConsts.eConfigPages.System }, { BLConsts.eConfigPages.System, BLConsts.eConfigPages.Channels },
                        { BLConsts.eConfigPages.License, BLConsts.eConfigPages.Antenna }, { BLConsts.eConfigPages.Product, BLConsts.eConfigPages.EthernetManagement },
                        { BLConsts.eConfigPages.IpParams, BLConsts.eConfigPages.IPAdress }, { BLConsts.eConfigPages.DateTime, BLConsts.eConfigPages.DateAndTime },
                        { BLConsts.eConfigPages.EthData, BLConsts.eConfigPages.Ethernet }, { BLConsts.eConfigPages.Vlan, BLConsts.eConfigPages.VLANManagement },
                        { BLConsts.eConfigPages.BtsGlobalData, BLConsts.eConfigPages.GlobalConfiguration }, { BLConsts.eConfigPages.QosBts, BLConsts.eConfigPages.QoSBts },
                        { BLConsts.eConfigPages.IGMP, BLConsts.eConfigPages.Igmp } };
                    // Reuses the onDataBts branch by calling this method again, then re-keys each
                    // page through the map. Example: a page under IpParams comes back under
                    // IPAdress, while a page such as Radius keeps its key.
                    result = ((Dictionary<BLConsts.eConfigPages, IModel>)GetResponseDataObject(BLConsts.eMPBLInterrupts.onDataBts))
                        .ToDictionary(page => names.TryGetValue(page.Key, out var name) ? name : page.Key, page => page.Value);
                    break;
                case BLConsts.eMPBLInterrupts.upQoSCpe:
                    result = _qosCpeData.Clone();
                    break;
                case BLConsts.eMPBLInterrupts.upServiceCategoriesData:
                    result = HsuCategories.Clone();
                    break;
                case BLConsts.eMPBLInterrupts.upMembershipConnections:
                    // Unlike the other cases this returns the live list, not a clone. It is null
                    // after ClearCongifData until a membership parser runs again.
                    result = m_portConnections;
                    break;
                case BLConsts.eMPBLInterrupts.LinkQualityDetection:
                    result = LinkQualityDetection.Clone();
                    break;
                default:
                    result = base.GetResponseDataObject(dataType);
                    break;
            }

            return result;
        }

        /// <summary>
        /// Queues the query stages for an interrupt and reports through queriesCounter how many
        /// stage completions the caller should wait for. Interrupts not handled here go to the
        /// base.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter) {
            switch (type) {
                case BLConsts.eMPBLInterrupts.GetConfigData:
                case BLConsts.eMPBLInterrupts.onDataBts:
                    // The configuration pages: the general configuration read (CommonConfig, then SiteConfig).
                    InsertQueryToQueue(GlobalConsts.eQueryStages.CommonConfig, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    // Only one stage is inserted here, but the count is 2 because the
                    // configuration read completes in two stages.
                    queriesCounter = 2;
                    break;
                case BLConsts.eMPBLInterrupts.upQoSCpe:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daQosCPE, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.upServiceCategoriesData:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daServiceCategoriesData, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.upMembershipConnections:
                    // The membership stage is queued only after its indices are rebuilt. When no
                    // CPE qualifies, nothing is queued and the count of 0 tells the caller there
                    // is nothing to wait for.
                    if (UpdatePortConnectionsTableIndicies()) {
                        InsertQueryToQueue(GlobalConsts.eQueryStages.daPortConnectionTableInit, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                        queriesCounter = 1;
                    } else {
                        queriesCounter = 0;
                    }
                    break;
                case BLConsts.eMPBLInterrupts.upServiceCategoriesAdvancedData:
                    // The advanced service categories interrupt queues the advanced categories stage.
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daServiceCategoriesAdvancedData, SessionId);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.LinkQualityDetection:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daLinkQualityDetectionData, SessionId);
                    queriesCounter = 1;
                    break;
                default:
                    base.GetDataRequestSwitch(type, out queriesCounter);
                    break;
            }
        }

        /// <summary>
        ///  overload ht UpdateIndexSwitch method, convert the type to its index by using the switch.
        /// </summary>
        /// <param name="type">BLConsts.eMPBLInterrupts == the interrupt to convert</param>
        /// <param name="index">the new index to add</param>
        protected override void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index) {
            // For upQoSCpe, points the twelve CPE QoS attributes of the daQosCPE stage at the
            // single row index, so the next query reads only that CPE. Nothing happens when the
            // stage is not defined. upServiceCategoriesAdvancedData does nothing and does not fall
            // back to the base.
            switch (type) {
                case BLConsts.eMPBLInterrupts.upQoSCpe:
                    if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.daQosCPE)) {
                        var qosCpeMibList = new List<string> {
                            MibAttributes.QosUpMir,
                            MibAttributes.QosDownMir,
                            MibAttributes.QosUpWeight,
                            MibAttributes.QosDownWeight,
                            MibAttributes.QosCpeAdminState,
                            MibAttributes.MirDownLink,
                            MibAttributes.MirUpLink,
                            MibAttributes.QoSDownStrict,
                            MibAttributes.QoSUpStrict,
                            MibAttributes.QoSUpTtlMs,
                            MibAttributes.QoSDownTtlMs,
                            MibAttributes.QoSConfVoIPSupport
                        };
                        var indices = new List<string>() { index.ToString() };
                        _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.daQosCPE, qosCpeMibList, indices);
                    }
                    break;
                case BLConsts.eMPBLInterrupts.upServiceCategoriesAdvancedData:
                    break;
                default:
                    base.UpdateIndexSwitch(type, index);
                    break;
            }
        }

        /// <summary>
        /// The queries update implementation
        /// </summary>
        /// <param name="e">the event args</param>
        /// <param name="counter">wait to complete counter</param>
        /// <param name="interrupType">the interrupt type</param>
        /// <param name="index">the index to update</param>
        protected override void UpdateInternalData(
            MessageBaseEventArgs e,
            ref int counter,
            BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.InvalidInterrupt,
            int index = 0) {
            // With no results or a disposed instance, no stage is parsed and counter is left
            // untouched, since only the base branch receives it.
            if (Results == null || Results.Count == 0 || IsDisposed) {
                return;
            }

            // Any exception from a parser is logged and swallowed. The model can therefore stay
            // partly updated, for example service categories cleared but only some rows re-added.
            try {
                switch (e.QueryStage) {
                    case GlobalConsts.eQueryStages.daQosCPE:
                        UpdateQosCpeConfiguration(index);
                        break;
                    // The advanced stage rebuilds the categories with names and filters only
                    // (isInit true). The basic stage rebuilds them with full MIR, resource and QoS
                    // data.
                    case GlobalConsts.eQueryStages.daServiceCategoriesAdvancedData: {
                            UpdateServiceCategories(true);
                            break;
                        }
                    case GlobalConsts.eQueryStages.daServiceCategoriesData: {
                            UpdateServiceCategories(false);
                            break;
                        }
                    case GlobalConsts.eQueryStages.daAtpcInitData:
                        UpdateAtpcInitData();
                        break;
                    // Gen4 is checked first, so a device reporting both Gen4 and Link32 support
                    // uses the whole-table parser.
                    case GlobalConsts.eQueryStages.daPortConnectionTableInit: {
                            // update Membership table according to device version
                            if (((ISupportMp)Support).Gen4Supported) {
                                UpdatePortMembershipConnectionsEntireTable();
                            } else if (((ISupportMp)Support).Link32Supported) {
                                UpdatePortMembershipConnections2nd();
                            } else {
                                UpdatePortMembershipConnections();
                            }
                            break;
                        }
                    case GlobalConsts.eQueryStages.daLinkQualityDetectionData:
                        UpdateLqdData();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception ex) {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Extract a radius server connectivity value, only when its monitor is activated
        /// </summary>
        /// <param name="mibName">the connectivity attribute</param>
        /// <param name="index">the server index</param>
        /// <param name="value">the extracted value</param>
        /// <returns>true when a value was extracted for an activated attribute</returns>
        private bool TryExtractConnectivity(string mibName, int index, out int value) {
            // Both conditions must hold: the value parses as an int, and the attribute is active
            // in the utilization monitor stage. Because of short-circuiting, activation is looked
            // up only after extraction succeeds.
            return TryExtractIntVal(Results, mibName + index, out value) &&
                   _queries[GlobalConsts.eQueryStages.daUtilizationMonitorInit][mibName].Activated;
        }

        /// <summary>
        /// Update service category lists according to the request type
        /// </summary>
        /// <param name="isInit">init or update request</param>
        private void UpdateServiceCategories(bool isInit) {
            // Replacing or clearing the list first means every stage result fully replaces the
            // categories, with no stale rows left from a longer previous list.
            if (HsuCategories == null) {
                HsuCategories = new HsuCategories();
            } else {
                HsuCategories.ServiceCategories.Clear();
            }

            int rowsCount;
            if (isInit) {
                // The row count is the number of ServiceCategoryName indices queried in the stage.
                // Rows are then read as 1 through that count, whatever the actual index values
                // were.
                rowsCount = _queries[GlobalConsts.eQueryStages.daServiceCategoriesAdvancedData][MibAttributes.ServiceCategoryName].Indices.Count;
                UpdateCategoriesInitList(rowsCount);
                return;
            }

            rowsCount = _queries[GlobalConsts.eQueryStages.daServiceCategoriesData][MibAttributes.ServiceCategoryName].Indices.Count;
            UpdateCategoriesList(rowsCount);
        }

        /// <summary>
        /// Update the service categories list (full data)
        /// </summary>
        /// <param name="categoriesNumber">number of configured categories</param>
        private void UpdateCategoriesList(int categoriesNumber) {
            // The VoIP and filter values are declared outside the loop. A row that lacks one of
            // these attributes inherits the previous row's value; the first row starts from false
            // and Disabled.
            ServiceCategory category;
            string name;
            int intVal;
            var voIpEnabled = false;
            var pppoeFiltering = BLConsts.PpoeFiltering.Disabled;
            var dhcpFiltering = BLConsts.DhcpPpoeFiltering.Disabled;

            for (var i = 1; i <= categoriesNumber; ++i) {
                TryExtractStringValEmptyAllowed(Results, MibAttributes.ServiceCategoryName + i, out name);
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryULMir + i, out intVal);
                int downLinkMir;
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryDLMir + i, out downLinkMir);
                int upLinkResourcers;
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryULResources + i, out upLinkResourcers);
                int downLinkResourcers;
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryDLResources + i, out downLinkResourcers);
                int delaySensitivity;
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryDelaySensitivity + i, out delaySensitivity);
                int resourceType;
                TryExtractIntVal(Results, MibAttributes.ServiceCategoryResourceType + i, out resourceType);

                int intVal1;
                if (TryExtractIntVal(Results, MibAttributes.ServiceCategoryQoSVoIPState + i, out intVal1)) {
                    // Only the value 2 counts as enabled; any other extracted value turns VoIP off
                    // for this row and for later rows that lack the attribute.
                    voIpEnabled = intVal1 == 2;
                }
                if (TryExtractIntVal(Results, MibAttributes.ServiceCategoryPppoeFilter + i, out intVal1)) {
                    pppoeFiltering = (BLConsts.PpoeFiltering)intVal1;
                }
                if (TryExtractIntVal(Results, MibAttributes.ServiceCategoryDhcpFilter + i, out intVal1)) {
                    dhcpFiltering = (BLConsts.DhcpPpoeFiltering)intVal1;
                }

                List<IQosMpData> downlinkQosData, upLinkQosData;
                // isCategory true makes the parser read the service-category QoS attributes for
                // row i rather than the CPE ones.
                ParseQosCategoriesData(i, out downlinkQosData, out upLinkQosData, true);
                category = new ServiceCategory(i) {
                    CategoryName = name,
                    CategoryUlMir = intVal,
                    CategoryDlMir = downLinkMir,
                    CategoryUlResources = upLinkResourcers,
                    CategoryDlResources = downLinkResourcers,
                    CategoryQosUl = upLinkQosData,
                    CategoryQosDl = downlinkQosData,
                    DelaySensitivity = (BLConsts.HsuDelaySensitivities)delaySensitivity,
                    HsuResourceType = (BLConsts.HsuResourceTypes)resourceType,
                    VoIpEnabled = voIpEnabled,
                    PppoeFiltering = pppoeFiltering,
                    DhcpFiltering = dhcpFiltering
                };

                HsuCategories.ServiceCategories.Add(category);
            }
        }

        /// <summary>
        /// Update the service categories list (init data)
        /// </summary>
        /// <param name="categoriesNumber">number of configured categories</param>
        private void UpdateCategoriesInitList(int categoriesNumber) {
            // The init variant keeps only the name and the two filters. The filters carry over to
            // later rows the same way as in the full list. The name uses TryExtractStringVal
            // rather than the empty-allowed variant.
            ServiceCategory category;
            string name;
            int intVal;
            var pppoeFiltering = BLConsts.PpoeFiltering.Disabled;
            var dhcpFiltering = BLConsts.DhcpPpoeFiltering.Disabled;

            for (var i = 1; i <= categoriesNumber; ++i) {
                TryExtractStringVal(Results, MibAttributes.ServiceCategoryName + i, out name);

                if (TryExtractIntVal(Results, MibAttributes.ServiceCategoryPppoeFilter + i, out intVal)) {
                    pppoeFiltering = (BLConsts.PpoeFiltering)intVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.ServiceCategoryDhcpFilter + i, out intVal)) {
                    dhcpFiltering = (BLConsts.DhcpPpoeFiltering)intVal;
                }

                category = new ServiceCategory(i) {
                    CategoryName = name,
                    PppoeFiltering = pppoeFiltering,
                    DhcpFiltering = dhcpFiltering
                };

                HsuCategories.ServiceCategories.Add(category);
            }
        }

        /// <summary>
        /// Parse the QoS queues data of a CPE or of a service category
        /// </summary>
        /// <param name="index">the CPE or category index</param>
        /// <param name="downQosData">the downlink queues data</param>
        /// <param name="upQosData">the uplink queues data</param>
        /// <param name="isCategory">true to read the service category attributes</param>
        private void ParseQosCategoriesData(int index, out List<IQosMpData> downQosData, out List<IQosMpData> upQosData, bool isCategory = false) {
            // Builds exactly four uplink and four downlink queues, and only when the uplink
            // weights were found. The queue number is used as Id, as enum value and as the
            // QueueNames index. A missing TTL list gives 0, and a missing strict list gives false;
            // strict is true only for the entry "1".
            string[] upMirs = null;
            string[] downMirs = null;
            string[] upWeights = null;
            string[] downWeights = null;
            string[] downTtls = null;
            string[] upTtls = null;
            string[] downStricts = null;
            string[] upStricts = null;
            upQosData = new List<IQosMpData>();
            downQosData = new List<IQosMpData>();
            // Parse or index failures are caught and logged, and the lists keep the queues added
            // so far. Example: if the third uplink MIR entry is not numeric, two queues remain on
            // each side, because each pair is added together.
            try {
                upMirs = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSUpQueMir : MibAttributes.QosUpMir, index);
                downMirs = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSDownQueMir : MibAttributes.QosDownMir, index);
                upWeights = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSUpQueWeight : MibAttributes.QosUpWeight, index);
                downWeights = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSDownQueWeight : MibAttributes.QosDownWeight, index);
                downTtls = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSDownTtlMs : MibAttributes.QoSDownTtlMs, index);
                upTtls = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSUpTtlMs : MibAttributes.QoSUpTtlMs, index);
                downStricts = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSDownStrict : MibAttributes.QoSDownStrict, index);
                upStricts = ExtractCommaSeparatedValues(isCategory ? MibAttributes.ServiceCategoryQoSUpStrict : MibAttributes.QoSUpStrict, index);

                if (upWeights != null) {
                    for (var queue = 0; queue < 4; ++queue) {
                        var upQueue = new QosMpData {
                            Id = queue,
                            IsEnabled = true,
                            QueueType = (GlobalConsts.eQoSQueues)queue,
                            QueueName = QosMpData.QueueNames[queue],
                            Mir = double.Parse(upMirs[queue]),
                            Weight = int.Parse(upWeights[queue]),
                            Ttl = upTtls != null ? int.Parse(upTtls[queue]) : 0,
                            IsStrict = upStricts != null && upStricts[queue].Equals("1")
                        };
                        var downQueue = new QosMpData {
                            Id = queue,
                            IsEnabled = true,
                            QueueType = (GlobalConsts.eQoSQueues)queue,
                            QueueName = QosMpData.QueueNames[queue],
                            Mir = double.Parse(downMirs[queue]),
                            Weight = int.Parse(downWeights[queue]),
                            Ttl = downTtls != null ? int.Parse(downTtls[queue]) : 0,
                            IsStrict = downStricts != null && downStricts[queue].Equals("1")
                        };
                        upQosData.Add(upQueue);
                        downQosData.Add(downQueue);
                    }
                }
            }
            catch (Exception ex) {
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }
        }

        /// <summary>
        /// Extract a comma separated value list
        /// </summary>
        /// <param name="mibName">the attribute name</param>
        /// <param name="index">the attribute index</param>
        /// <returns>the values or null when the attribute was not found</returns>
        private string[] ExtractCommaSeparatedValues(string mibName, int index) {
            // Empty entries are dropped, so "10,,20" yields two values and every later position
            // shifts left. Returns null when the attribute was not extracted; callers treat null
            // lists as absent.
            string value;
            if (TryExtractStringVal(Results, mibName + index, out value)) {
                return value.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            }

            return null;
        }
        #endregion

        /// <summary>
        /// Runs after the base site read. m_ethernet and m_globalData are cast to their sector
        /// types once. Every attribute below is applied only if extracted, so values missing from
        /// this read keep their previous state.
        /// </summary>
        protected override void UpdateSiteConfigValues()
        {
            base.UpdateSiteConfigValues();

            int rowData;
            var config = (IEthernetBts)m_ethernet;
            var generalData = (GlobalDataBts)m_globalData;

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMinBoundTxRatio + "0", out rowData)) {
                m_asymmetricConfig.MinTxRatio = rowData;
            }

            if (TryExtractIntVal(Results, MibAttributes.AsymmetricMaxBoundTxRatio + "0", out rowData)) {
                m_asymmetricConfig.MaxTxRatio = rowData;
            }

            // Maps the 1-based CBW row to a bandwidth key: row 1 gives 5, row 6 gives 7, row 7
            // gives 14. Both per-CBW maps are cleared first, so a row missing from this read
            // disappears instead of keeping an old ratio.
            var channelBandwidths = new List<int>() { 5, 10, 20, 40, 80, 7, 14 };

            m_asymmetricConfig.MinSupportedRatioPerCbw.Clear();
            m_asymmetricConfig.MaxSupportedRatioPerCbw.Clear();
            for (var i = 1; i <= NumberOfSupportedCbw; ++i) {
                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMinRatio + i, out rowData)) {
                    m_asymmetricConfig.MinSupportedRatioPerCbw.Add(channelBandwidths[i - 1], rowData);
                }

                if (TryExtractIntVal(Results, MibAttributes.AsymmetricCbwMaxRatio + i, out rowData)) {
                    m_asymmetricConfig.MaxSupportedRatioPerCbw.Add(channelBandwidths[i - 1], rowData);
                }
            }

            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.QosMode + "0", out intVal)) {
                // Enum.Parse on the numeric string yields the enum member with that underlying
                // value, and still returns a value when no member is defined for it.
                _qosBtsData.Mode = (GlobalConsts.eQoSMode)Enum.Parse(typeof(GlobalConsts.eQoSMode), intVal.ToString());
            }

            if (TryExtractIntVal(Results, MibAttributes.QoSVoIPState + "0", out intVal)) {
                _qosBtsData.IsVoIpEnabled = intVal == 2;
            }

            string stringVal;
            // More than four entries selects the 8-priority layout and reads entries 0 to 7;
            // otherwise the 4-priority layout reads entries 0 to 3. Example: "0,1,2,3,4,5,6,7"
            // gives eight priorities with VLAN priorities 0 through 7.
            if (TryExtractStringVal(Results, MibAttributes.QosVlanPriorities + "0", out stringVal)) {
                var prisVlan = stringVal.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (prisVlan.Length > 4) {
                    _qosBtsData.UpdatePrioritiesFor8();
                    _qosBtsData.PrioritiesData[0].VlanPriority = int.Parse(prisVlan[0]);
                    _qosBtsData.PrioritiesData[1].VlanPriority = int.Parse(prisVlan[1]);
                    _qosBtsData.PrioritiesData[2].VlanPriority = int.Parse(prisVlan[2]);
                    _qosBtsData.PrioritiesData[3].VlanPriority = int.Parse(prisVlan[3]);
                    _qosBtsData.PrioritiesData[4].VlanPriority = int.Parse(prisVlan[4]);
                    _qosBtsData.PrioritiesData[5].VlanPriority = int.Parse(prisVlan[5]);
                    _qosBtsData.PrioritiesData[6].VlanPriority = int.Parse(prisVlan[6]);
                    _qosBtsData.PrioritiesData[7].VlanPriority = int.Parse(prisVlan[7]);
                } else {
                    _qosBtsData.UpdatePrioritiesFor4();
                    _qosBtsData.PrioritiesData[0].VlanPriority = int.Parse(prisVlan[0]);
                    _qosBtsData.PrioritiesData[1].VlanPriority = int.Parse(prisVlan[1]);
                    _qosBtsData.PrioritiesData[2].VlanPriority = int.Parse(prisVlan[2]);
                    _qosBtsData.PrioritiesData[3].VlanPriority = int.Parse(prisVlan[3]);
                }
            }

            // Picks the 8-entry or 4-entry form from its own count but does not switch the layout.
            // It relies on the VLAN block above having already sized PrioritiesData, so the two
            // blocks must stay in this order.
            if (TryExtractStringVal(Results, MibAttributes.QosDiffServPriorities + "0", out stringVal)) {
                var prisDiffServ = stringVal.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (prisDiffServ.Length > 4) {
                    _qosBtsData.PrioritiesData[0].DiffServPriotrity = int.Parse(prisDiffServ[0]);
                    _qosBtsData.PrioritiesData[1].DiffServPriotrity = int.Parse(prisDiffServ[1]);
                    _qosBtsData.PrioritiesData[2].DiffServPriotrity = int.Parse(prisDiffServ[2]);
                    _qosBtsData.PrioritiesData[3].DiffServPriotrity = int.Parse(prisDiffServ[3]);
                    _qosBtsData.PrioritiesData[4].DiffServPriotrity = int.Parse(prisDiffServ[4]);
                    _qosBtsData.PrioritiesData[5].DiffServPriotrity = int.Parse(prisDiffServ[5]);
                    _qosBtsData.PrioritiesData[6].DiffServPriotrity = int.Parse(prisDiffServ[6]);
                    _qosBtsData.PrioritiesData[7].DiffServPriotrity = int.Parse(prisDiffServ[7]);
                } else {
                    _qosBtsData.PrioritiesData[0].DiffServPriotrity = int.Parse(prisDiffServ[0]);
                    _qosBtsData.PrioritiesData[1].DiffServPriotrity = int.Parse(prisDiffServ[1]);
                    _qosBtsData.PrioritiesData[2].DiffServPriotrity = int.Parse(prisDiffServ[2]);
                    _qosBtsData.PrioritiesData[3].DiffServPriotrity = int.Parse(prisDiffServ[3]);
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.MobilitySupport + "0", out intVal)) {
                ((ProductDataMp)m_productObj).IsMobilityEnabled = intVal == 2;
            }

            if (TryExtractIntVal(Results, MibAttributes.MobilityMaxDistanceInHbs + "0", out intVal))
            {
                generalData.MobilityMaxDistance = intVal;
            }

            // Reads the raw Value instead of TryExtractIntVal. 1 means enabled and any other
            // integer disabled, while a value that is not an integer counts as enabled.
            if (Results.ContainsKey(MibAttributes.HbsFloodOverloadProtect + "0")) {
                int rowVal;
                if (int.TryParse(Results[MibAttributes.HbsFloodOverloadProtect + "0"].Value, out rowVal)) {
                    config.FloodProtectEnabled = rowVal == 1
                        ? GlobalConsts.eAdminState.asEnable
                        : GlobalConsts.eAdminState.asDisable;
                } else {
                    config.FloodProtectEnabled = GlobalConsts.eAdminState.asEnable;
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.MulticastOverloadProtection + "0", out intVal)) {
                config.FloodMulticastProtectEnabled = intVal == 1
                    ? GlobalConsts.eAdminState.asEnable
                    : GlobalConsts.eAdminState.asDisable;
            }

            if (TryExtractIntVal(Results, MibAttributes.FloodBroadcastLimit + "0", out intVal)) {
                // Both flood limits are divided by 10 with integer division, so 125 becomes 12 and
                // 9 becomes 0.
                config.BroadcastProtectionValue = intVal / 10;
            }

            if (TryExtractIntVal(Results, MibAttributes.FloodMulticastLimit + "0", out intVal)) {
                config.MulticastProtectionValue = intVal / 10;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsBridgeSectorMulticastMIR + "0", out intVal)) {
                config.SectorMulticastMirValue = intVal;
            }

            // Recomputed on every read, even when the MIR attribute was absent: any positive
            // stored value means on, and 0 or less means off.
            config.SectorMulticastMirState = config.SectorMulticastMirValue > 0;

            if (TryExtractIntVal(Results, MibAttributes.DelaySensitivity + "0", out intVal)) {
                generalData.DelaySensitivity = (GlobalConsts.DelaySensitivities)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.SrvSync1588TCEnable + "0", out intVal)) {
                _syncService.TcState = (BLConsts.SyncSrvStates)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.SrvSyncEEnable + "0", out intVal)) {
                _syncService.SyncEState = (BLConsts.SyncSrvStates)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.SrvSyncESSMGeneration + "0", out intVal)) {
                _syncService.SsmGenerationEnabled = intVal == 2;
            }

            if (TryExtractStringVal(Results, MibAttributes.SrvSyncESupportedReferenceClock + "0", out stringVal)) {
                _syncService.ReferenceClockList = stringVal.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList();
            }

            if (TryExtractStringVal(Results, MibAttributes.SrvSyncEDesiredReferenceClock + "0", out stringVal)) {
                _syncService.ReferenceClock = stringVal;
            }

            // The cookie is refreshed before the WiMax settings are read from
            // m_generalCookie.WiMaxConfiguration.
            UpdateCookie();
            if (SupportInternal.WiMaxSupported) {
                _wiMax.ReadValueFromCookie(m_generalCookie.WiMaxConfiguration);
            }

            if (TryExtractIntVal(Results, MibAttributes.AtpcMode + "0", out intVal)) {
                _atpc.Mode = (AtpcModes)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.AtpcPowerMode + "0", out intVal)) {
                _atpc.Rate = intVal;
            }

            // Rebuilds the Radius settings and both server lists from this same result set.
            UpdateRadiusServerConfiguration();

            if (TryExtractIntVal(Results, MibAttributes.HbsRssHoMobilityInterval + "0", out intVal)) {
                RssHoMobilityThresholdInterval = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelay + "0", out intVal)) {
                config.DhcpRelayState = intVal == 2;
            }

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelayAgentCircuitIdSource + "0", out intVal)) {
                config.CircuitIdSource = (BLConsts.CircuitIdSource)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelayAgentRemoteIdSource + "0", out intVal)) {
                config.RemoteIdSource = (BLConsts.RemoteIdSource)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.ConcatenatedSources + "0", out intVal)) {
                config.ConcatenateSources = intVal == 2;
            }

            if (TryExtractIntVal(Results, MibAttributes.Gen4BackwardsSupport + "0", out intVal)) {
                generalData.Gen4BackwardsCompatibilityState = intVal == 1;
            }

            if (SupportInternal.LinkQualityDetectionSupported) {
                if (TryExtractIntVal(Results, MibAttributes.LinkQualityDeviceSupported + "0", out intVal)) {
                    LinkQualityDetection.IsSupported = intVal == 2;
                }
                if (TryExtractIntVal(Results, MibAttributes.LinkQualityActive + "0", out intVal)) {
                    LinkQualityDetection.IsEnabled = intVal == 2;
                }
                if (TryExtractIntVal(Results, MibAttributes.LinkQualityDetectionTime + "0", out intVal)) {
                    LinkQualityDetection.DetectionTime = intVal;
                }
                if (TryExtractIntVal(Results, MibAttributes.LinkQualityDetectionThreshold + "0", out intVal)) {
                    LinkQualityDetection.DetectionThreshold = intVal;
                }
            }
        }

        /// <summary>
        /// Fill the server data
        /// </summary>
        /// <param name="server">the server to fill</param>
        /// <param name="index">index in the results collection</param>
        private void FillRadiusServerData(RadiusServerBase server, int index) {
            server.Index = index;
            int intVal;
            string ipAddr;
            if (server.IsAccounting) {
                if (TryExtractStringVal(Results, MibAttributes.RadiusAccountingServerIpAddr + index, out ipAddr)) {
                    server.Ip = ipAddr ?? "0.0.0.0";
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusAccountingServerPort + index, out intVal)) {
                    server.Port = intVal;
                }

                if (TryExtractIntVal(
                        Results,
                        MibAttributes.RadiusAccountingServerNumberOfRetries + index,
                        out intVal)) {
                    server.Retries = intVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusAccountingServerTimeout + index, out intVal)) {
                    server.Timeout = intVal;
                }
            } else {
                if (TryExtractStringVal(Results, MibAttributes.RadiusServerIp + index, out ipAddr)) {
                    server.Ip = ipAddr ?? "0.0.0.0";
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusServerPort + index, out intVal)) {
                    server.Port = intVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusServerNumberOfRetries + index, out intVal)) {
                    server.Retries = intVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusServerTimeout + index, out intVal)) {
                    server.Timeout = intVal;
                }

                if (TryExtractIntVal(Results, MibAttributes.RadiusServerAccountingPort + index, out intVal)) {
                    server.AccountingPort = intVal;
                }
            }
        }

        /// <summary>
        /// Update radius configuration
        /// </summary>
        private void UpdateRadiusServerConfiguration() {
            // Mode 2 means authorization is enabled. The user name uses the empty-allowed
            // extractor, so an empty name on the device replaces a stored one.
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.RadiusAuthorizationMode + "0", out intVal)) {
                _radius.AuthorizationEnabled = intVal == 2;
            }
            string strVal;
            if (TryExtractStringValEmptyAllowed(Results, MibAttributes.RadiusUserName + "0", out strVal)) {
                _radius.UserName = strVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsInstallationConfirmationRequired + "0", out intVal)) {
                _radius.IsInstallConfirmationRequired = intVal == 1;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsServiceRadiusHsuAccountingMode + "0", out intVal)) {
                _radius.IsRadiusHsuAccountingMode = intVal == 2;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention + "0", out intVal)) {
                _radius.NasIdentifier = (BLConsts.NasIdentifierConvention)intVal;
            }

            // Each call clears the list and adds two servers, numbered 1 and 2, even when their
            // attributes are missing. UpdateMonitorValues relies on this for its two-slot
            // connectivity updates.
            _radius.Servers.Clear();
            for (var i = 1; i <= 2; ++i) {
                var server = new RadiusServer(false, ((ISupportMp)Support).RadiusAuthenticationSupported);
                FillRadiusServerData(server, i);
                _radius.Servers.Add(server);
            }
            
            // Accounting servers are rebuilt only with enhanced Radius authorization support;
            // otherwise the list stays empty after the clear.
            _radius.AccountingServers.Clear();
            if (((ISupportMp)Support).EnhancedRadiusAuthorizationSupported) {
                for (var i = 1; i <= 2; ++i) {
                    var accountingServer = new RadiusAccountingServer(false, ((ISupportMp)Support).RadiusAuthenticationSupported);
                    FillRadiusServerData(accountingServer, i);
                    _radius.AccountingServers.Add(accountingServer);
                }
            }
        }

        /// <summary>
        /// Besides the enabled flag (mode 2), the counter read sets IsFeatureAllowed, which is
        /// false only for mode 3.
        /// </summary>
        protected override void UpdateCounterValues() {
            base.UpdateCounterValues();
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.RadiusAuthorizationMode + "0", out intVal)) {
                _radius.AuthorizationEnabled = intVal == 2;
                _radius.IsFeatureAllowed = intVal != 3;
            }

            string strVal;
            // Expects exactly two '|'-separated integers. Example: "30|70" calls UpdateData(30,
            // 70). Any other part count leaves the ratio unchanged.
            if (TryExtractStringVal(Results, MibAttributes.BEPercentage + "0", out strVal)) {
                var ratioData = strVal.Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
                if (ratioData.Length == 2) {
                    _beRatio.UpdateData(int.Parse(ratioData[0]), int.Parse(ratioData[1]));
                }
            }
        }

        #region Functions to activate attributes

        /// <summary>
        /// Enable or disable utilization monitor
        /// </summary>
        /// <param name="enable">enable or disable</param>
        private void EnableUtilizationMonitor(bool enable) {
            // Switches both utilization attributes in the daUtilizationMonitorInit stage together
            // and records the state on the element. That state decides whether the next
            // UpdateMonitorValues parses utilization data.
            var queryAtts = new List<string>() { MibAttributes.BtsUtilMonitorComp, MibAttributes.LinksUtilMonitorComp };
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.daUtilizationMonitorInit, queryAtts, enable);
            UtilizationElement.IsMonitorRunning = enable;
        }

        protected override void UpdateInitValues()
        {
            // The casts are taken before the base init read runs; the sector attributes are read
            // after it.
            var config = (IEthernetBts)m_ethernet;
            var security = (ISecurityBts)_security;
            base.UpdateInitValues();

            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.AtpcMode + "0", out intVal))
            {
                _atpc.Mode = (AtpcModes)intVal;
                // In any mode but MANUAL, the ATPC init stage is queued and the ATPC monitor
                // attributes are activated. Nothing here deactivates them when the mode is MANUAL.
                if (_atpc.Mode != AtpcModes.MANUAL) {
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daAtpcInitData, SessionId, GlobalConsts.eBusinessLogicTypes.blInit);
                    AcivateAtpcAttributes();
                }
            }

            if (TryExtractIntVal(Results, MibAttributes.RadiusAuthorizationMode + "0", out intVal))
            {
                _radius.AuthorizationEnabled = intVal == 2;
                _radius.IsFeatureAllowed = intVal != 3;
                // The advanced category stage is queued only when mode is 2, which also satisfies
                // the not-3 allowance check.
                if (Radius.AuthorizationEnabled && _radius.IsFeatureAllowed) {
                    InsertQueryToQueue(GlobalConsts.eQueryStages.daServiceCategoriesAdvancedData, SessionId, GlobalConsts.eBusinessLogicTypes.blInit);
                }
            }

            // Without an HbsType value, agent version 3181 selects IEEE802dot16j. Other versions
            // keep the current _hbsType.
            if (TryExtractIntVal(Results, MibAttributes.HbsType + "0", out intVal)) {
                _hbsType = (HbsOperationType)intVal;
            } else if (AgentVersion == 3181) {
                _hbsType = HbsOperationType.IEEE802dot16j;
            }

            if (TryExtractIntVal(Results, MibAttributes.LinkQualityDeviceSupported + "0", out intVal)) {
                LinkQualityDetection.IsSupported = intVal == 2;
            }
            #region Bridge related attributes

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelay + "0", out intVal)) {
                config.DhcpRelayState = intVal == 2;
            }

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelayAgentCircuitIdSource + "0", out intVal)) {
                config.CircuitIdSource = (BLConsts.CircuitIdSource)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.DhcpRelayAgentRemoteIdSource + "0", out intVal)) {
                config.RemoteIdSource = (BLConsts.RemoteIdSource)intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.ConcatenatedSources + "0", out intVal)) {
                config.ConcatenateSources = intVal == 2;
            }
            #endregion

            if (TryExtractIntVal(Results, MibAttributes.HbsServicedotXEnable + "0", out intVal)) {
                security.Authenticator8021X = (BLConsts.Authenticator8021X)intVal;
            }
        }

        /// <summary>
        /// Update atpc related attributes
        /// </summary>
        private void AcivateAtpcAttributes() {
            // Always passes true, so this only switches the mode and power attributes on in the
            // ATPC monitor stage.
            var list = new List<string>() { MibAttributes.AtpcMode, MibAttributes.AtpcPowerMode };
            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.daAtpcMonitor, list, true);
        }

        /// <summary>
        /// Enable or disable radius related monitors
        /// </summary>
        /// <param name="activate">enable or disable</param>
        private void ActivateRadiusAttributes(bool activate) {
            // Switches the Radius user name, installation confirmation and server attributes in
            // one call, so they are polled together or not at all.
            var list = new List<string>() {
                MibAttributes.RadiusUserName,
                MibAttributes.HbsInstallationConfirmationRequired,
                MibAttributes.RadiusServerIp,
                MibAttributes.RadiusServerPort,
                MibAttributes.RadiusServerNumberOfRetries,
                MibAttributes.RadiusServerTimeout,
            };

            _queriesHelper.UpdateActivation(GlobalConsts.eQueryStages.daAtpcMonitor, list, activate);
        }
        #endregion

        /// <summary>
        /// Builds one entry per rate from 205 up to the maximum inclusive; the maximum defaults to
        /// 209 when AtpcMaxAllowedRate is missing. Example: a maximum of 207 gives entries for 205,
        /// 206 and 207. A maximum below 205 leaves the list empty. An entry is added even when its
        /// RSS value was not extracted.
        /// </summary>
        private void UpdateAtpcInitData() {

            // fill the rss/rate list
            int intVal;
            // get the max rate
            int maxRateData = 209;
            int minRateData = 205;
            if (TryExtractIntVal(Results, MibAttributes.AtpcMaxAllowedRate + "0", out intVal)) {
                maxRateData = intVal;
            }
            // get the Rx/RSS list
            _atpc.RateRssList.Clear();
            for (var i = minRateData; i <= maxRateData; ++i) {
                int rssVal;
                TryExtractIntVal(Results, MibAttributes.AtpcTargetRSSPerRate + i, out rssVal);
                _atpc.RateRssList.Add(new AtpcRate {
                    DisplayRssValue = rssVal.ToString(),
                    RateValue = i
                });
            }
        }

        /// <summary>
        /// Membership writes are turned into bit masks: one mask per port normally, or a main and
        /// an extension mask with Link32. The whole restriction table is regenerated as bytes
        /// instead. Both branches return without passing the raw list to the base; every other
        /// attribute goes to the base.
        /// </summary>
        public override void SetAttributeData(string mibName, object mibValue, int mibIndex = 0) {
            if (mibName.Equals(MibAttributes.MembershipState)) {            // Membership table
                if (((ISupportMp)Support).Link32Supported) {                // Depand version connection format differentiation                           
                    SetPortConnectionsValues2nd(mibName, mibValue);   
                } else {
                    SetPortConnectionsValues(mibName, mibValue);
                }

                return;
            } else if (mibName.Equals(MibAttributes.HbsBridgeEntireRestrictionTable)) {
                SetPortConnectionsValuesEntireTable(mibValue);
                return;
            }

            base.SetAttributeData(mibName, mibValue, mibIndex);
        }

        /// <summary>
        /// For each edited port, its visible Connections are copied back into the stored port's
        /// full bit list and written as one int mask per port index. Errors are logged and
        /// swallowed, so ports before a failing one may already have been written.
        /// </summary>
        private void SetPortConnectionsValues(string mibName, object mibValue) {
            try {
                // set all ports
                if (mibValue is IList<IPortConnections>) {
                    var ports = mibValue as IList<IPortConnections>;
                    if (ports.Count == 0) {
                        return;
                    }
                    foreach (PortConnections port in ports) {
                        var originPort = (PortConnections)m_portConnections.Find(item => item.Index == port.Index);
                        int connIndex = 0;
                        // Connections[k] corresponds to the k-th smallest SInfoList key, written
                        // at position key - 1. Example: keys {3, 17, 18} send entries 0, 1 and 2
                        // to positions 2, 16 and 17. SInfoList must still hold the keys used when
                        // the table was parsed.
                        var keys = PortConnections.SInfoList.Keys.ToList();
                        keys.Sort();
                        foreach (var key in keys) {
                            originPort.WholeConnections[key - 1] = port.Connections[connIndex];
                            ++connIndex;
                        }

                        // Every bit of the full list is packed, not only the visible ones, so
                        // columns hidden in the view keep the values read from the device.
                        var connections = new System.Collections.BitArray(originPort.WholeConnections.Count);
                        for (var i = 0; i < originPort.WholeConnections.Count; ++i) {
                            connections[i] = originPort.WholeConnections[i];
                        }
                        var connState = connections.convertBitArrayToInt();
                        base.SetAttributeData(mibName, connState, port.Index);
                    }
                }
            }
            catch (Exception ex) {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        private void SetPortConnectionsValues2nd(string mibName, object mibValue) {
            try {
                #region set all ports
                if (mibValue is IList<IPortConnections>) {
                    var ports = mibValue as IList<IPortConnections>;
                    if (ports.Count == 0) {
                        return;
                    }
                    // When no table was parsed, the edited ports themselves seed the stored list,
                    // so each port is then found as its own original.
                    if (m_portConnections == null) {
                        m_portConnections = new List<IPortConnections>(ports);
                    }
                    foreach (PortConnections port in ports) {
                        var originPort = (PortConnections)m_portConnections.Find(item => item.Index == port.Index);
                        int connIndex = 0;
                        var keys = PortConnections.SInfoList.Keys.ToList();
                        keys.Sort();
                        keys.ForEach(key => {
                            originPort.WholeConnections[key - 1] = port.Connections[connIndex];
                            ++connIndex;
                        });
                        // part fot mib membershipstate
                        var connectionView = new System.Collections.BitArray(originPort.WholeConnections.Count - 2);
                        var connectionExtend = new System.Collections.BitArray(2);
                        for (var i = 0; i < originPort.WholeConnections.Count; ++i) {
                            if (i == originPort.WholeConnections.Count - 2) {
                                connectionExtend[0] = originPort.WholeConnections[i];
                            } else if (i == originPort.WholeConnections.Count - 1) {
                                connectionExtend[1] = originPort.WholeConnections[i];
                            } else {
                                connectionView[i] = originPort.WholeConnections[i];
                            }
                        }
                        long connStateOne = connectionView.convertBitArrayToLong();
                        base.SetAttributeData(MibAttributes.MembershipState, connStateOne, port.Index);

                        long connStateSecond = connectionExtend.convertBitArrayToLong();
                        base.SetAttributeData(MibAttributes.MembershipState2nd, connStateSecond, port.Index);
                    }
                } 
                #endregion
            }
            catch (Exception ex) {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Copies each edited port back into the stored full bit list, as the other writers do. The
        /// result is mirrored onto the matching HsuConnectionTable port instead of being written
        /// per port.
        /// </summary>
        private void SetPortConnectionsValuesEntireTable(object mibValue) {
            try {
                // set all ports
                if (mibValue is IList<IPortConnections>) {
                    var ports = (mibValue as IList<IPortConnections>).ToList();
                    if (ports.Count == 0) {
                        return;
                    }
                    if (m_portConnections == null) {
                        m_portConnections = new List<IPortConnections>(ports);
                    }
                    foreach (var port in ports) {
                        var originPort = (PortConnections)m_portConnections.Find(item => item.Index == port.Index);
                        int connIndex = 0;
                        var keys = PortConnections.SInfoList.Keys.ToList();
                        keys.Sort();
                        keys.ForEach(key => {
                            originPort.WholeConnections[key - 1] = port.Connections[connIndex];
                            ++connIndex;
                        });
                        // part for whole-table
                        ((PortConnections)((HsuConnectionTable)this.HsuConnectionTable).PortConnections.Find(item => item.Index == port.Index)).WholeConnections = originPort.WholeConnections;
                    }
                    ((HsuConnectionTable)this.HsuConnectionTable).GenerateBytes();
                }
            }
            catch (Exception ex) {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Generate the ports connections data structure indices 
        /// </summary>
        private bool UpdatePortConnectionsTableIndicies() {
            // Rebuilds the static port-name map from the sector's CPEs in service, initializing or
            // provisioning states, keyed by CpeId. Returns false when the stage is not defined or
            // no CPE qualifies; in the second case SInfoList is left empty.
            if (_queries != null && _queries.ContainsKey(GlobalConsts.eQueryStages.daPortConnectionTableInit)) {
                var cpes = IoC.Get<IDataAccess>().Sector.Cpes;
                var indices = new List<int>();
                PortConnections.SInfoList.Clear();                     // clear old data
                foreach (ICpeRemote cpe in cpes) {
                    if (cpe.LinkState == BLConsts.eCpeStates.stHBS_IN_SERVICE || cpe.LinkState == BLConsts.eCpeStates.stINITIALIZING ||
                        cpe.LinkState == BLConsts.eCpeStates.stProvisioning || cpe.LinkState == BLConsts.eCpeStates.stProvisioningFault) {
                        indices.Add(cpe.CpeId);
                        PortConnections.SInfoList.Add(cpe.CpeId, cpe.Name);
                    }
                }

                if (indices.Count == 0) {
                    return false;
                }

                indices.Sort();
                int btsMngIndex;
                int btsLanIndex;
                // Picks the MNG and LAN port numbers by generation: 65 and 66 for Gen4,
                // MaxNumOfLinks + 1 and + 2 for Link32, else 17 and 18. Example: a MaxNumOfLinks
                // of 32 gives 33 and 34.
                if ((Support as ISupportMp).Gen4Supported) {
                    btsMngIndex = 65;
                    btsLanIndex = 66;
                } else if ((Support as ISupportMp).Link32Supported) {
                    btsMngIndex = MaxNumOfLinks + 1;
                    btsLanIndex = MaxNumOfLinks + 2;
                } else {
                    btsMngIndex = BTS_MNG_PORT_INDEX;
                    btsLanIndex = BTS_LAN_PORT_INDEX;
                }

                // The query indices are the sorted CPE ids followed by MNG and LAN. Both
                // membership attributes get the same index list, so the Link32 parser finds both
                // masks per row.
                indices.AddRange(new List<int>() {
                    btsMngIndex, btsLanIndex
                });
                PortConnections.SInfoList.Add(btsMngIndex, "MNG");
                PortConnections.SInfoList.Add(btsLanIndex, "LAN");
                var strIndices = indices.Select(a => a.ToString()).ToList();
                var queryAtts = new List<string>() { MibAttributes.MembershipState, MibAttributes.MembershipState2nd };
                _queriesHelper.UpdateIndexes(GlobalConsts.eQueryStages.daPortConnectionTableInit, queryAtts, strIndices);
                return true;
            }
            return false;
        }
            

        /// <summary>
        /// Builds one port per queried index from an int membership mask, keeping 18 bits in
        /// WholeConnections. Connections keeps only the bits whose port is queried, including MNG
        /// and LAN. Example: indices "3", "17", "18" give each row three visible bits, at positions
        /// 2, 16 and 17.
        /// </summary>
        private void UpdatePortMembershipConnections() {
            var portsIndices = _queries[GlobalConsts.eQueryStages.daPortConnectionTableInit][MibAttributes.MembershipState].Indices;
            m_portConnections = new List<IPortConnections>(portsIndices.Count);
            foreach (var index in portsIndices) {
                int membershipState;
                var cpeIndex = Convert.ToInt32(index);
                // get the port state
                if (Results.ContainsKey(MibAttributes.MembershipState + index) &&
                    int.TryParse(Results[MibAttributes.MembershipState + index].Value, out membershipState) && PortConnections.SInfoList.ContainsKey(cpeIndex)) {
                    var connections = membershipState.convertIntToBitArray();
                    // update the port state
                    var port = new PortConnections(PortConnections.SInfoList[cpeIndex], cpeIndex, new List<bool>()) {
                        WholeConnections = new List<bool>(BTS_LAN_PORT_INDEX)
                    };
                    // update the port state user data
                    for (var i = 0; i < BTS_LAN_PORT_INDEX; ++i) {
                        if (portsIndices.Contains((i + 1).ToString()) || i == 16 || 
                            i == BTS_MNG_PORT_INDEX) {
                            port.Connections.Add(connections[i]);
                        }

                        // The LAN row marks its bit-16 column, and the MNG row its bit-17 column,
                        // as ReadOnlyConnection: the position of that bit within Connections.
                        if ((i == 16 && cpeIndex == BTS_LAN_PORT_INDEX) || 
                            (i == BTS_MNG_PORT_INDEX && cpeIndex == BTS_MNG_PORT_INDEX)) {
                            port.ReadOnlyConnection = port.Connections.Count - 1;
                        }

                        port.WholeConnections.Add(connections[i]);
                    }

                    m_portConnections.Add(port);
                } else {
                    // All or nothing: one row that is missing, fails to parse or is absent from
                    // SInfoList empties the whole list and stops the parse.
                    m_portConnections.Clear();
                    return;
                }
            }
        }

        /// <summary>
        /// Link32 variant: each row combines a long main mask for ports 1 to MaxNumOfLinks with an
        /// extension mask whose bits 0 and 1 are appended as the two last ports. Any incomplete row
        /// empties the list, as in the other parsers.
        /// </summary>
        private void UpdatePortMembershipConnections2nd() {
            var portsIndices = _queries[GlobalConsts.eQueryStages.daPortConnectionTableInit][MibAttributes.MembershipState].Indices;
            var portsNumber = MaxNumOfLinks + 2;
            int _1stPort = 1, _2ndPort = 0;
            m_portConnections = new List<IPortConnections>(portsIndices.Count);
            foreach (var index in portsIndices) {
                long membershipStateOne;
                long membershipStateSecond;
                var cpeIndex = Convert.ToInt32(index);
                // get the port state
                if (Results.ContainsKey(MibAttributes.MembershipState + index) &&
                    long.TryParse(Results[MibAttributes.MembershipState + index].Value, out membershipStateOne) && 
                    Results.ContainsKey(MibAttributes.MembershipState2nd + index) &&
                    long.TryParse(Results[MibAttributes.MembershipState2nd + index].Value, out membershipStateSecond) &&
                    PortConnections.SInfoList.ContainsKey(cpeIndex)) {
                    // BitConverter uses machine byte order; on a little-endian machine BitArray
                    // entry i is bit i of the long value.
                    var connectionsOne = new System.Collections.BitArray(BitConverter.GetBytes(membershipStateOne)).ToList();
                    var connectionsSecond = new System.Collections.BitArray(BitConverter.GetBytes(membershipStateSecond)).ToList();

                    var port = new PortConnections(PortConnections.SInfoList[cpeIndex], cpeIndex, new List<bool>()) {
                        WholeConnections = new List<bool>(portsNumber)
                    };
                    // update the port state user data
                    for (var i = 0; i < MaxNumOfLinks; ++i) {
                        if (portsIndices.Contains((i + 1).ToString())) {
                            port.Connections.Add(connectionsOne[i]);
                        }
                        port.WholeConnections.Add(connectionsOne[i]);
                    }
                    port.Connections.Add(connectionsSecond[_2ndPort]);
                    port.Connections.Add(connectionsSecond[_1stPort]);
                    port.WholeConnections.Add(connectionsSecond[_2ndPort]);
                    port.WholeConnections.Add(connectionsSecond[_1stPort]);

                    if ((cpeIndex == portsNumber) || (cpeIndex == portsNumber - 1)) {
                        port.ReadOnlyConnection = port.Connections.Count - 1;
                        port.ReadOnlyConnection = port.Connections.Count - 2;
                    }

                    m_portConnections.Add(port);
                } else {
                    m_portConnections.Clear();
                    return;
                }
            }
        }

        /// <summary>
        /// Reads the whole restriction table as one byte blob: nine bytes per port for ports 1 to
        /// 66. The first eight bytes give 64 bits, and bits 0–2 of the ninth byte are appended.
        /// Example: port 2 uses bytes 9–16 and byte 17.
        /// </summary>
        private void UpdatePortMembershipConnectionsEntireTable() {
            var portsIndices = PortConnections.SInfoList.Keys.ToList().Select(e => e.ToString()).ToList();
            var portsNumider = 66;
            int _0thPort = 0, _1stPort = 1, _2ndPort = 2;
            m_portConnections = new List<IPortConnections>(portsIndices.Count);
            if (HsuConnectionTable.PortConnections != null) {
                HsuConnectionTable.PortConnections.Clear();
            }

            var connectionsTable = Results[MibAttributes.HbsBridgeEntireRestrictionTable + "0"].ValueBytes;
            for (var i = 1; i < portsNumider + 1; ++i) {
                var E = i * 9 - 1;
                var S = i * 9 - 9;
                if (connectionsTable.Length > E) {
                    var connectionsOne = new System.Collections.BitArray(new byte[] { connectionsTable[S], connectionsTable[S + 1], connectionsTable[S + 2], connectionsTable[S + 3],
                                                      connectionsTable[S + 4], connectionsTable[S + 5], connectionsTable[S + 6], connectionsTable[S + 7] })
                                            .ToList();
                    var connectionsSecond = new System.Collections.BitArray(new byte[] { connectionsTable[E] }).ToList();

                    PortConnections port;
                    // Ports missing from SInfoList still get an entry, under the placeholder name
                    // "name", so the full table can be regenerated later; only named ports are
                    // added to m_portConnections.
                    if (portsIndices.Contains(i.ToString())) {
                        port = new PortConnections(PortConnections.SInfoList[i], i, new List<bool>()) {
                            WholeConnections = new List<bool>(portsNumider)
                        };
                    } else {
                        port = new PortConnections("name", i, new List<bool>()) {
                                WholeConnections = new List<bool>(portsNumider)
                            };
                    }

                    // update the port state user data
                    for (var j = 0; j < portsNumider - 2; ++j) {
                        if (portsIndices.Contains((j + 1).ToString())) {
                            port.Connections.Add(connectionsOne[j]);
                        }
                        port.WholeConnections.Add(connectionsOne[j]);
                    }
                    port.Connections.Add(connectionsSecond[_0thPort]);
                    port.Connections.Add(connectionsSecond[_1stPort]);
                    port.Connections.Add(connectionsSecond[_2ndPort]);
                    port.WholeConnections.Add(connectionsSecond[_0thPort]);
                    port.WholeConnections.Add(connectionsSecond[_1stPort]);
                    port.WholeConnections.Add(connectionsSecond[_2ndPort]);

                    if ((i == portsNumider) || (i == portsNumider - 1)) {
                        port.ReadOnlyConnection = port.Connections.Count - 1;
                        port.ReadOnlyConnection = port.Connections.Count - 2;
                    }

                    if (portsIndices.Contains(i.ToString())) {
                        m_portConnections.Add(port);         // share port - Connection list
                    }

                    if (HsuConnectionTable.PortConnections == null) {
                        ((HsuConnectionTable)this.HsuConnectionTable).PortConnections = new List<IPortConnections>();
                    }
                    // HsuConnectionTable receives a clone of every port, named or not.
                    // SetPortConnectionsValuesEntireTable relies on this to find each port when
                    // merging edits.
                    HsuConnectionTable.PortConnections.Add(port.Clone() as IPortConnections);
                } else {
                    // A blob too short for the next port empties both lists and stops; no partial
                    // table is kept.
                    m_portConnections.Clear();
                    if (HsuConnectionTable != null) {
                        HsuConnectionTable.PortConnections.Clear();
                    }
                    break;
                }
            }
        }

        // This method clear all working data structures.
        protected override void ClearCongifData() {
            // Besides the base data, the port list is set to null. The membership response then
            // returns null, and the Link32 and whole-table writers reseed the list from their
            // input.
            base.ClearCongifData();
            if (m_portConnections != null) {
                m_portConnections.Clear();
                m_portConnections = null;
            }
        }

        /// <summary>
        /// Update the link quality detection data
        /// </summary>
        protected void UpdateLqdData() {
            // Link-quality values are read from row "1" only; each value missing from the results
            // keeps its previous setting.
            int intVal;
            if (TryExtractIntVal(Results, MibAttributes.LinkQualityHsuCurrentDownlink + "1", out intVal)) {
                LinkQualityDetection.CurrentQualityDl = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.LinkQualityHsuCurrentUplink + "1", out intVal)) {
                LinkQualityDetection.CurrentQualityUl = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlarmThresholdDl + "1", out intVal)) {
                LinkQualityDetection.AlarmThresholdDl = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlarmThresholdUl + "1", out intVal)) {
                LinkQualityDetection.AlarmThresholdUl = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlarmClearThresholdDl + "1", out intVal)) {
                LinkQualityDetection.AlarmClearThresholdDl = intVal;
            }

            if (TryExtractIntVal(Results, MibAttributes.AlarmClearThresholdUl + "1", out intVal)) {
                LinkQualityDetection.AlarmClearThresholdUl = intVal;
            }
        }

        #region Part IDevice imp

        /// <summary>
        /// These explicit IDeviceBase members forward to the BtsCommon members, so callers using
        /// the interface reach the base implementations.
        /// </summary>
        string IDeviceBase.SessionId {
            get { return base.SessionId; }
        }

        string IDeviceBase.Location {
            get { return base.Location; }
        }

        bool IDeviceBase.HasDataToSet {
            get { return base.HasDataToSet; }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex) {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, ResultCallback<IUIResponse> callback) {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex) {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }

        #endregion
    }
}
