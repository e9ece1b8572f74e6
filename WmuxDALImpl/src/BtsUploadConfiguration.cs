/*
 * Runs a hub base station through an SNMP detection and configuration-loading session, then
 * exposes its free resources and mobility data. DetectProjectType registers Results with the
 * service and enqueues the test query. Each reply comes back through UpdateInternalData, which
 * picks a handler by query stage. Detection checks the product type and sends a description write
 * that decides whether the upload-method queries run. The agent-version hooks then size the
 * per-link queries from MaxNumOfLinks and fetch the full configuration, and each stage ends by
 * setting Status. SetLevelData writes MIR, QoS and VLAN settings in turn through SetDataRequest,
 * which sends every staged dirty attribute as one SNMP set.
 */
using LogoFX.Data;
using LogoFX.Infra;

namespace WmuxDALImpl
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Windows;

    using WmuxCommonCS;
    using static WmuxCommonCS.BLConsts;
    using static WmuxCommonCS.GlobalConsts;

    using WmuxDALCommon;
    using WmuxDALCommon.Holders;

    using WmuxDALIntefaces;

    using WmuxDALImpl.Classes.Helpers;
    using WmuxDALImpl.Holders;

    using CObjItem = WmuxDALCommon.CObjItem;

    /// <summary>
    /// Status is the progress value consumers watch: each stage of detection and loading ends by
    /// assigning an UploadMobilitySettingsStatus, and IsValid becomes true only together with
    /// Success.
    /// </summary>
    public sealed class BtsUploadConfiguration : CMpDeviceBase, IBtsUploadConfiguration
    {
        #region Private data members

        private UploadMobilitySettingsStatus _status;
        private bool _isValid;
        private int _availableResourcesDl;
        private int _availableResourcesUl;
        private int _maxNumOfLinks;

        /// <summary>
        /// Link indexes in 1..MaxNumOfLinks whose mobility type reads 2 or 3. UpdateMobilityCpeIds
        /// rebuilds it, and GetResponseDataObject hands the same instance to callers.
        /// </summary>
        private readonly List<int> _mobilityCurrentCpeIds;

        /// <summary>
        /// Link indexes grouped first by mobility type (Slave or Master only) and then by level.
        /// For example, links 4 and 7 that are both Master at one level share a single list [4, 7].
        /// </summary>
        private readonly Dictionary<MobilityTypes, Dictionary<MobilityLevels, List<int>>> _mobilityLevelsStructure;
        #endregion

        #region Public properties

        #region ILevelInfo Members
        public bool IsValid
        {
            get
            {
                return _isValid;
            }
            set
            {
                _isValid = value;
                // Notification is raised on every assignment, even when the value is unchanged.
                // Dispose removes the BindNotifier binding on this property.
                OnPropertyChanged(() => IsValid);
            }
        }

        public UploadMobilitySettingsStatus Status
        {
            get
            {
                return _status;
            }
            set
            {
                _status = value;
                // Raised on every set, so assigning the same status twice notifies twice.
                OnPropertyChanged(() => Status);
            }
        }
        #endregion

        /// <summary>
        /// Copied into each query built by InsertQueryToQueue and SetDataRequest when it is
        /// enqueued, so a change affects only later queries.
        /// </summary>
        public string CommunityString { get; set; }

        /// <summary>
        /// Starts as the device's free downlink resources.
        /// CalculateMobilityResourcesAndFixedDevices then adds what mobility links currently hold.
        /// </summary>
        public int AvailableResourcesDl
        {
            get
            {
                return _availableResourcesDl;
            }
            set
            {
                _availableResourcesDl = value;
                OnPropertyChanged(() => AvailableResourcesDl);
            }
        }

        public int AvailableResourcesUl
        {
            get
            {
                return _availableResourcesUl;
            }
            set
            {
                _availableResourcesUl = value;
                OnPropertyChanged(() => AvailableResourcesUl);
            }
        }

        /// <summary>
        /// Read from MaxNumOfHSUs before the per-link queries are built. Every per-link loop here
        /// runs 1..MaxNumOfLinks, so while it is 0 they cover no links.
        /// </summary>
        public int MaxNumOfLinks
        {
            get
            {
                return _maxNumOfLinks;
            }
            private set
            {
                _maxNumOfLinks = value;
                OnPropertyChanged(() => MaxNumOfLinks);
            }
        }

        /// <summary>
        /// Incremented by CalculateMobilityResourcesAndFixedDevices; no member of this class resets
        /// it.
        /// </summary>
        public int NumOfFixedRegistered { get; private set; }

        #endregion

        #region Public methods

        /// <summary>
        /// Only the queries needed before the device is known are prepared here. The per-link
        /// queries wait until MaxNumOfLinks has been read.
        /// </summary>
        public BtsUploadConfiguration(IBLService blService)
            : base(blService)
        {
            // Used for the results registration, every enqueued query, and the session filter on
            // set responses.
            SessionId = "0";

            m_projectType = eProjectType.HubBaseStation;
            m_communityType = eCommunityType.BtsUploadConfiguration;

            m_productObj = new ProductDataMp();
            m_support = new SupportBts();
            _mobilityCurrentCpeIds = new List<int>();
            _mobilityLevelsStructure = new Dictionary<MobilityTypes, Dictionary<MobilityLevels, List<int>>>();
            _mibDeviceType = MibDeviceTypes.MibUploadTypeBts;
            _queriesHelper.FillQuery(_queries, eQueryStages.BTSUploadMethod, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, eQueryStages.TestMethod, _mibDeviceType);
        }

        /// <summary>
        /// Handles the TestMethod reply. A stored SysObjectId is kept when the reply lacks one. Any
        /// product other than a hub base station ends with ProductNotSupported. Otherwise a
        /// description write is sent, and SetCommunityCallback decides the next step from its
        /// outcome.
        /// </summary>
        private void UpdateDetection()
        {
            string sysObjectId;
            if (TryExtractStringVal(Results, MibAttributes.SysObjectID + "0", out sysObjectId))
            {
                m_system.SysObjectId = sysObjectId;
            }

            if (m_service.GetMyProjectType(m_system.SysObjectId) != eProjectType.HubBaseStation)
            {
                Status = UploadMobilitySettingsStatus.ProductNotSupported;

                return;
            }

            // Stages a SysDescription value at index 0 so that SetDataRequest has a dirty
            // attribute to send. With nothing staged it would report failure without contacting
            // the device.
            SetAttributeData(MibAttributes.SysDescription, "Description", 0);
            SetDataRequest(BLConsts.eMPBLInterrupts.SetCommunity, SetCommunityCallback);
        }

        private void SetCommunityCallback(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> ev)
        {
            // Only a failed set whose status is NoCommunity goes on to the BTSUploadMethod query.
            // A successful set, or a failure with any other status, stops at ProjectTypeKnown.
            if (ev.Error != null && ev.Responce.ErrorStatus == ErrorStatusSNMP.NoCommunity)
            {
                InsertQueryToQueue(eQueryStages.BTSUploadMethod, SessionId);
            }
            else
            {
                Status = UploadMobilitySettingsStatus.ProjectTypeKnown;
            }
        }

        // 1. We start with TRM (any product type), 
        // 2. check support of link32, if it is supported, send BTSUploadMethod2 (oneLinkMemorySizeOnly and gen4 variables are not sent), 
        // 3. recalculate resources after data is valid
        protected override void UpdateAgentVersionValues()
        {
            // The base handling runs first, before this class reads BtsState from Results.
            base.UpdateAgentVersionValues();
            int bsaOprtMode;
            // Value 3 ends the sequence at this point; no further query is enqueued.
            if (TryExtractIntVal(Results, MibAttributes.BtsState + "0", out bsaOprtMode) && bsaOprtMode == 3) //another terminal is setting a new config
            {
                Status = UploadMobilitySettingsStatus.AnotherTerminalAuthenticated;
            }
            else if (UpdateSupportedFeaturesObj())
            {
                // Without Link32 support the flow stops at OldDeviceNotSupported. With it,
                // BTSUploadMethod2 is built from the supported mask just updated and then sent.
                if (Support.Link32Supported)
                {
                    _queriesHelper.FillQuery(_queries, eQueryStages.BTSUploadMethod2, _mibDeviceType, m_support.SupportedMask);
                    InsertQueryToQueue(eQueryStages.BTSUploadMethod2, SessionId);
                }
                else
                {
                    Status = UploadMobilitySettingsStatus.OldDeviceNotSupported;
                }
            }
            else
            {
                // No status is set and no query follows, so Status keeps its previous value.
                ErrorLogger.addToLog("Failed to update HBS supported features", string.Empty, LogLevel.Error);
            }
        }

        /// <summary>
        /// MaxNumOfLinks must be set before FillQueriesWithAttributes, because UpdateIndexesLists
        /// sizes every per-link index list from it. If MaxNumOfHSUs is absent, the previous value
        /// is used.
        /// </summary>
        protected override void UpdatePostAgentVersionValues()
        {
            int numOfHsus;
            if (TryExtractIntVal(Results, MibAttributes.MaxNumOfHSUs + "0", out numOfHsus))
            {
                MaxNumOfLinks = numOfHsus;
            }

            FillQueriesWithAttributes();
            // The reply to this query is handled by UpdateInitValues.
            InsertQueryToQueue(eQueryStages.BtsGetConfAllMethod, SessionId);
        }

        /// <summary>
        /// Handles the full configuration reply. It is the only place that sets IsValid to true.
        /// </summary>
        protected override void UpdateInitValues()
        {
            string swVersion;
            // Empty strings are ignored, so earlier values stay.
            if (TryExtractStringVal(Results, MibAttributes.SwRevision + "0", out swVersion) && !string.IsNullOrEmpty(swVersion))
            {
                m_productObj.SwVersion = swVersion;
            }

            string bsaName;
            if (TryExtractStringVal(Results, MibAttributes.SysName + "0", out bsaName) && !string.IsNullOrEmpty(bsaName))
            {
                Name = bsaName;
            }

            int resources;
            if (TryExtractIntVal(Results, MibAttributes.AvailTimeSlots + "0", out resources))
            {
                AvailableResourcesDl = resources;
            }

            if (TryExtractIntVal(Results, MibAttributes.AvailTimeSlotsUp + "0", out resources))
            {
                AvailableResourcesUl = resources;
            }

            // When the HBS-specific resource counters are present, they override the time-slot
            // values read just above.
            if (TryExtractIntVal(Results, MibAttributes.HbsAvailableResourcesDl + "0", out resources))
            {
                AvailableResourcesDl = resources;
            }

            if (TryExtractIntVal(Results, MibAttributes.HbsAvailableResourcesUl + "0", out resources))
            {
                AvailableResourcesUl = resources;
            }

            int mobilitySupported;
            // Mobility counts as enabled only for value 2. Any other value disables it, and a
            // missing value leaves the flag unchanged.
            if (TryExtractIntVal(Results, MibAttributes.MobilitySupport + "0", out mobilitySupported))
            {
                ((ProductDataMp) m_productObj).IsMobilityEnabled = mobilitySupported == 2;
            }

            // Runs after the available counters are read, because it adds the resources held by
            // mobility links onto them.
            CalculateMobilityResourcesAndFixedDevices();

            int bsaOprtMode;
            // BsaOperationMode 3 ends with WrongOperationMode and leaves IsValid unchanged.
            if (TryExtractIntVal(Results, MibAttributes.BsaOperationMode + "0", out bsaOprtMode) && bsaOprtMode == 3)
            {
                Status = UploadMobilitySettingsStatus.WrongOperationMode;
            }
            else
            {
                IsValid = true;
                Status = UploadMobilitySettingsStatus.Success;
            }
        }

        /// <summary>
        /// Adds the resources held by mobility links (types 2 and 3) to the available counters and
        /// counts fixed links. Example: AvailableResourcesDl is 10; link 1 has type 2 with 4 DL and
        /// 2 UL; link 2 has type 1 with 3 DL; link 3 has type 5 with 6 DL. The result is 4 DL and 2
        /// UL reserved, NumOfFixedRegistered up by 1, AvailableResourcesDl at 14, and
        /// AvailableResourcesUl up by 2.
        /// </summary>
        private void CalculateMobilityResourcesAndFixedDevices()
        {
            int numOfReservedResourcesDl = 0;
            int numOfReservedResourcesUl = 0;
            // Gen4 devices report per-link resources under the HSU attributes, others under the
            // CPE time-slot attributes. Both sets are requested by the BtsGetConfAllMethod query.
            string resourcesDlSuffix = Support.Gen4Supported ? MibAttributes.HsuNumOfResourcesDl : MibAttributes.CpeNumberOfTs;
            string resourcesUlSuffix = Support.Gen4Supported ? MibAttributes.HsuNumOfResourcesUl : MibAttributes.CpeNumberOfTsUp;

            for (int i = 1; i <= MaxNumOfLinks ; i++)
            {
                int mobilityType;
                int currentResourceDl;
                // A link is used only when both its downlink resource and its mobility type were
                // returned. The uplink value is optional.
                if (TryExtractIntVal(Results, resourcesDlSuffix + i, out currentResourceDl)
                    && TryExtractIntVal(Results, MibAttributes.MobilTypeInBts + i, out mobilityType))
                {
                    if (mobilityType == 2 || mobilityType == 3)
                    {
                        numOfReservedResourcesDl += currentResourceDl;
                        int currentResourceUl;
                        if (TryExtractIntVal(Results, resourcesUlSuffix + i, out currentResourceUl))
                        {
                            numOfReservedResourcesUl += currentResourceUl;
                        }
                    }
                    else
                    {
                        // Types 1, 6, 7 and 8 count as fixed links; the continue skips every other
                        // type.
                        switch(mobilityType)
                        {
                            case 1:
                                break;
                            case 6:
                                break;
                            default:
                                if (mobilityType != 7 && mobilityType != 8) continue;
                                break;
                        }
                        // A fixed link with zero downlink resources is not counted.
                        if (currentResourceDl != 0)
                        {
                            NumOfFixedRegistered++;
                        }
                    }
                }
            }

            // The reserved totals are added once after the loop, so each property raises one
            // notification per call.
            AvailableResourcesDl += numOfReservedResourcesDl;
            AvailableResourcesUl += numOfReservedResourcesUl;
        }
     
        /// <summary>
        /// Always reports accessible. The setter ignores the value and only raises the
        /// notification.
        /// </summary>
        public override bool IsAccessible { get { return true; }
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
            }
        }

        /// <summary>
        /// Handles the BTSGetCurrStationMethod reply. The list is cleared first, so links missing
        /// from the reply drop out.
        /// </summary>
        private void UpdateMobilityCpeIds()
        {
            _mobilityCurrentCpeIds.Clear();

            for (var i = 1; i <= MaxNumOfLinks; i++)
            {
                int mobilityType;
                if (TryExtractIntVal(Results, MibAttributes.MobilTypeInBts + i, out mobilityType))
                {
                    if (mobilityType == 2 || mobilityType == 3)
                    {
                        _mobilityCurrentCpeIds.Add(i);
                    }
                }
            }
        }

        /// <summary>
        /// Handles the BtsGetStationLevelMethod reply. Links lacking either value are left out.
        /// Inner dictionaries and lists are created on first use, so only type and level pairs that
        /// occur get entries.
        /// </summary>
        private void UpdateMobilityLevelsStructure()
        {
            _mobilityLevelsStructure.Clear();

            for (var i = 1; i <= MaxNumOfLinks; i++)
            {
                int mobilityType;
                int mobilityLevel;
                if (TryExtractIntVal(Results, MibAttributes.MobilTypeInBts + i, out mobilityType)
                    && TryExtractIntVal(Results, MibAttributes.MobilLevelInBts + i, out mobilityLevel))
                {
                    // The cast accepts any integer, so a level outside the named MobilityLevels
                    // members still gets its own key.
                    MobilityTypes type = (MobilityTypes) mobilityType;
                    MobilityLevels level = (MobilityLevels)mobilityLevel;

                    if (type == MobilityTypes.Slave || type == MobilityTypes.Master)
                    {
                        if (!_mobilityLevelsStructure.ContainsKey(type))
                        {
                            _mobilityLevelsStructure.Add(type, new Dictionary<MobilityLevels, List<int>>());
                        }
                        if (!_mobilityLevelsStructure[type].ContainsKey(level))
                        {
                            _mobilityLevelsStructure[type].Add(level, new List<int>());
                        }
                        _mobilityLevelsStructure[type][level].Add(i);
                    }
                }
            }
        }

        /// <summary>
        /// Adds the three per-link queries with the current supported mask, then sets their index
        /// lists. MaxNumOfLinks and the support mask must already be known.
        /// </summary>
        protected override void FillQueriesWithAttributes()
        {
            _queriesHelper.FillQuery(_queries, eQueryStages.BtsGetConfAllMethod, _mibDeviceType, m_support.SupportedMask);
            _queriesHelper.FillQuery(_queries, eQueryStages.BTSGetCurrStationMethod, _mibDeviceType,
                m_support.SupportedMask);
            _queriesHelper.FillQuery(_queries, eQueryStages.BtsGetStationLevelMethod, _mibDeviceType,
                m_support.SupportedMask);
            UpdateIndexesLists();
        }

        // this method is separate from QueriesHelper.UpdateIndexes, as it might change according to MIB (or version, etc), and thus our design must allow it
        protected override void UpdateIndexesLists()
        {
            // The full configuration query carries both the CPE and HSU resource attributes plus
            // the mobility type for every link. This covers either naming scheme that
            // CalculateMobilityResourcesAndFixedDevices may pick.
            var variables = new List<string>
            {
                MibAttributes.CpeNumberOfTs,
                MibAttributes.CpeNumberOfTsUp,
                MibAttributes.MobilTypeInBts ,
                MibAttributes.HsuNumOfResourcesDl,
                MibAttributes.HsuNumOfResourcesUl
            };

            _queriesHelper.UpdateIndexes(eQueryStages.BtsGetConfAllMethod, variables, CreateIndexesList(MaxNumOfLinks));

            variables = new List<string>
            {
                MibAttributes.MobilTypeInBts
            };

            // The current-station query needs only the mobility type per link, which is all
            // UpdateMobilityCpeIds reads.
            _queriesHelper.UpdateIndexes(eQueryStages.BTSGetCurrStationMethod, variables, CreateIndexesList(MaxNumOfLinks));


            variables = new List<string>
            {
                MibAttributes.MobilTypeInBts, MibAttributes.MobilLevelInBts
            };

            // The level query carries the type and level, the two values
            // UpdateMobilityLevelsStructure needs for each link.
            _queriesHelper.UpdateIndexes(eQueryStages.BtsGetStationLevelMethod, variables, CreateIndexesList(MaxNumOfLinks));
        }

        /// <summary>
        /// Routes each result set by query stage to its handler, and unmatched stages go to the
        /// base. It returns silently when Results is null or empty or the object is disposed.
        /// </summary>
        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.None, int index = 0)
        {
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            try
            {
                switch (e.QueryStage)
                {
                    case eQueryStages.TestMethod:
                        UpdateDetection();
                        break;
                    case eQueryStages.BtsGetConfAllMethod:
                        UpdateInitValues();
                        break;
                    case eQueryStages.BTSGetCurrStationMethod:
                        UpdateMobilityCpeIds();
                        break;
                    case eQueryStages.BtsGetStationLevelMethod:
                        UpdateMobilityLevelsStructure();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Exceptions from any handler are logged and swallowed, so Status keeps whatever
                // value it held when the exception was thrown.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Builds the stage's variable list from the prepared queries. A stage with no variables is
        /// not sent, so no reply or status change follows.
        /// </summary>
        protected override void InsertQueryToQueue(eQueryStages queryStage, string sessionId,
            eBusinessLogicTypes type = eBusinessLogicTypes.SNMPGet)
        {
            if (IsDisposed)
                return;
            List<string> variables = BuildVariablesList(queryStage);
            if (variables.Count > 0)
            {
                // The community string and IP address are read now, at enqueue time.
                BLQueryMP blQuery = new BLQueryMP(queryStage, m_communityType, variables, sessionId, type)
                {
                    CommunityString = CommunityString, 
                    IPAddress = IpParams.IPAddress
                };
                m_service.EnqueueQuery(blQuery, m_communityType);
            }
        }

        /// <summary>
        /// Sends all staged dirty attributes as one SNMP set and reports the outcome to callback.
        /// With nothing staged, it posts a failure at once without contacting the device. If every
        /// staged attribute builds to an empty string, nothing is sent, the staged list is kept,
        /// and callback is not invoked.
        /// </summary>
        public override void SetDataRequest(BLConsts.eMPBLInterrupts type, LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            // AsyncOperationManager.CreateOperation captures the current SynchronizationContext,
            // so callbacks are posted back to the caller's context, such as a UI thread.
            var deviceComponent = AsyncOperationManager.CreateOperation(null);
            EventHandler<MessageBaseEventArgs> handlerEvent = null;
            LogoFX.Async.AsyncResponceEventArgs<IUIResponse> resp;

            handlerEvent = (o, e) =>
                {
                    // Set responses for other sessions are ignored, and the handler stays
                    // subscribed until its own response arrives.
                    if (!IsMyResponse(e.SessionID))
                        return;

                    // Unsubscribing first makes the handler act once per request.
                    m_service.UISetResponseArrived -= handlerEvent;

                    resp = new LogoFX.Async.AsyncResponceEventArgs<IUIResponse>(new UIResponse(null,
                                                                                               e.Community,
                                                                                               type,
                                                                                               e.SessionID,
                                                                                               e.ErrorStatus));
                    // Any status other than NoError marks the response as failed. The response
                    // still carries the error status, which SetCommunityCallback reads.
                    if (e.ErrorStatus != ErrorStatusSNMP.NoError)
                    {
                        resp.Error = new LogoFX.Async.Error("Set Data request", new Exception("Failed to set data"));
                    }
                    if (callback != null)
                    {
                        deviceComponent.Post(
                             delegate
                             {
                                 callback(resp);
                             },
                             null);
                    }
                    return;
                };

            if (m_dirtyAttributes != null && m_dirtyAttributes.Count > 0)
            {
                var buildAttributes = new List<string>(m_dirtyAttributes.Count);

                foreach (var attribute in m_dirtyAttributes)
                {
                    var buildAttribute = BLMethods.BuildAttribute(attribute, true);
                    if (!string.IsNullOrEmpty(buildAttribute))
                    {
                        buildAttributes.Add(buildAttribute);
                    }
                }
                if (buildAttributes.Count > 0)
                {
                    // The handler is attached before the set is sent, so it is already listening
                    // when the reply arrives.
                    m_service.UISetResponseArrived += handlerEvent;

                    BLQueryMP blQuery = new BLQueryMP(eQueryStages.SetDataMethod, m_communityType, buildAttributes, SessionId, eBusinessLogicTypes.SNMPSet)
                        {
                            CommunityString = CommunityString,
                            IPAddress = IpParams.IPAddress
                        };

                    m_service.SetObjData(blQuery);

                    // Staged attributes are cleared once the set is sent, so the next call sends
                    // only what is staged after this point.
                    m_dirtyAttributes.Clear();
                }
            }
            else
            {
                // This response carries an error but no UIResponse payload.
                resp = new LogoFX.Async.AsyncResponceEventArgs<IUIResponse>("Set Data request", new Exception("Not valid set parameters"));
                if (callback != null)
                {
                    deviceComponent.Post(
                         delegate
                         {
                             callback(resp);
                         },
                         null);
                }
            }
        }

        /// <summary>
        /// Lets the base handle its interrupts, then adds the two mobility reads. A queriesCounter
        /// of 1 reports one enqueued query for each of them.
        /// </summary>
        protected override void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            base.GetDataRequestSwitch(type, out queriesCounter);
            switch (type)
            {
                case BLConsts.eMPBLInterrupts.BtsGetCurrStation:
                    InsertQueryToQueue(eQueryStages.BTSGetCurrStationMethod, SessionId, eBusinessLogicTypes.SNMPSet);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.BtsGetStationLevel:
                    InsertQueryToQueue(eQueryStages.BtsGetStationLevelMethod, SessionId, eBusinessLogicTypes.SNMPSet);
                    queriesCounter = 1;
                    break;
            }
        }

        /// <summary>
        /// Returns the live collections rather than copies, so callers see them change on the next
        /// reply.
        /// </summary>
        protected override object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType)
        {
            switch (dataType)
            {
                case BLConsts.eMPBLInterrupts.BtsGetCurrStation:
                    return _mobilityCurrentCpeIds;
                case BLConsts.eMPBLInterrupts.BtsGetStationLevel:
                    return _mobilityLevelsStructure;
                default:
                    return base.GetResponseDataObject(dataType);
            }
        }


        protected override void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            // A WrongOperationMode error on the test query ends detection with ErrorDuringProcess
            // and skips base processing. Every other update goes to the base.
            if (e.ErrorStatus == ErrorStatusSNMP.WrongOperationMode && e.QueryStage == eQueryStages.TestMethod)
            {
                Status = UploadMobilitySettingsStatus.ErrorDuringProcess;
                return;
            }

            base.DeviceDataUpdated(sender, e);
        }

        #region IDevice

        public void DetectProjectType()
        {
            // An address for which GetIpValue returns null ends with DetectionFailed before
            // anything is registered or sent.
            if (GlobalMethods.GetIpValue(IpParams.IPAddress) == null)
            {
                Status = UploadMobilitySettingsStatus.DetectionFailed;
                return;
            }

            // The handler is registered as the other devices register theirs (CBLService keeps no weak references).
            m_service.ResultsRegistration(Results, IpParams.IPAddress, SessionId, DeviceDataUpdated);
            // The reply is handled by UpdateDetection through UpdateInternalData.
            InsertQueryToQueue(eQueryStages.TestMethod, SessionId);
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// Undoes the results registration made by DetectProjectType and the IsValid notification
        /// binding.
        /// </summary>
        public void Dispose()
        {
            m_service.ResultsDeRegistration(IpParams.IPAddress, SessionId);
            BindNotifier.UnNotifyOn(this, "IsValid");
        }

        #endregion

        /// <summary>
        /// Writes one level's settings to the given links in three sequential SNMP sets: MIR (plus
        /// the rate index when BSA mode is unsupported), then QoS, then VLAN. Each step is staged
        /// with SetModelParameters and sent only after the previous set succeeded. The first
        /// failure calls callback(false) and stops; callback(true) follows only after all three
        /// succeed. If a part is null and nothing else is staged, that step's request reports an
        /// error and the chain ends with false.
        /// </summary>
        public void SetLevelData(ILevelSettings levelSettings, List<int> newCpes, Action<bool> callback)
        {
            try
            {
                // 1. MIR
                SetModelParameters(levelSettings.EthernetData, newCpes);
                if (!Support.BsaModeSupported)
                {
                    SetAttributeData(MibAttributes.CpeDesiredRateIndex, levelSettings.RateIndex, newCpes);
                }

                // The outer try covers only the work done before this first request is sent. The
                // later steps run inside posted callbacks.
                SetDataRequest(BLConsts.eMPBLInterrupts.SetHSUData2, mirResult =>
                {
                    if (mirResult.Error != null)
                    {
                        //something went wrong -> exit
                        callback(false);
                        return;
                    }

                    // 2. QOS 
                    try
                    {
                        // QoS staging has its own try because it runs inside a callback, outside
                        // the outer handler.
                        SetModelParameters(levelSettings.QosData, newCpes);
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                        callback(false);
                        return;
                    }
                    SetDataRequest(BLConsts.eMPBLInterrupts.SetHSUData2, qosResult =>
                    {
                        if (qosResult.Error != null)
                        {
                            //something went wrong -> exit
                            callback(false);
                            return;
                        }

                        // 3. VLAN 
                        SetModelParameters(levelSettings.VlanData, newCpes);
                        SetDataRequest(BLConsts.eMPBLInterrupts.SetHSUData2, vlanResult =>
                        {
                            if (vlanResult.Error != null)
                            {
                                //something went wrong -> exit
                                callback(false);
                                return;
                            }

                            // All transactions were successful
                            callback(true);
                        });
                    });
                });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                callback(false);
            }
        }

        public override void SetModelParameters(IModel newModelParameters, List<int> mibIndexes)
        {
            // A null model, or a null or empty index list, stages nothing.
            if (newModelParameters == null || mibIndexes == null || mibIndexes.Count == 0
                ) return;

            var setConfigHelper = new SetConfigHelper(this);
            // These checks are independent, so a model that implements several of the interfaces
            // has each part staged for the same indexes.
            if (newModelParameters is IVlanConfig)
            {
                setConfigHelper.SetVlanParameters(newModelParameters as IVlanConfig, mibIndexes);
            }
            if (newModelParameters is IQosCpeData)
            {
                setConfigHelper.SetCpeQosParameters(newModelParameters as IQosCpeData, mibIndexes);
            }
            if (newModelParameters is IEthernetCpe)
            {
                setConfigHelper.SetCpeMirParameters(newModelParameters as IEthernetCpe, mibIndexes);
            }
        }

        #endregion

        #region IDevice

        /// <summary>
        /// The explicit IDeviceBase members forward unchanged to the base implementation.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get { return base.SessionId; }
        }

        string IDeviceBase.Location
        {
            get { return base.Location; }
        }

        bool IDeviceBase.HasDataToSet
        {
            get { return base.HasDataToSet; }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, LogoFX.Async.ResultCallback<IUIResponse> callback, int mibIndex)
        {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }

        #endregion

    }
} 
