/*
 * Combines spectrum readings from several devices into one worst-case spectrum element, works out
 * the read-only flags for the device, and holds the methods grouped as state machine actions.
 * Events reach the state machine only through SendEvent, which sends and then executes in one
 * step. The action methods switch link monitoring and the IsAccessible flag. ConnectionOff also
 * stops the service and clears queries, queues, cached data and results before telling the admin
 * service about the disconnection, while LogOff stops work but keeps status and data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALImpl.Holders;
using ZalmeRio;

namespace WmuxDALImpl
{
    public abstract partial class BtsCommon : CMpDeviceBase, IBts
    {
        #region Delegations

        /// <summary>
        /// Builds a spectrum element named MAX that, for every frequency from minFrq to maxFreq in
        /// steps of 5, holds the highest MaxValue any device in list reports on antenna A and on
        /// antenna B, with that device's title in the channel text. Display settings are copied
        /// from SpectrumData. With an empty list every channel gets -100 and empty names, and no
        /// notification is set.
        /// </summary>
        public ISpectrumElement CalculateMaxInterference(int minFrq, 
            int maxFreq, List<ISpectrumElement> list)
        {
            ISpectrumElement element = new SpectrumElement();
            ISpectrumChannel spectrumChannel;
            const int STEP = 5;
            double val, maxVal, avgVal;
            string maxDeviceName, avgDeviceName;
            element.DualMode = SpectrumData.DualMode;
            element.IsHighResolution = SpectrumData.IsHighResolution;
           
            element.Title = WmuxCommonCS.GlobalResource.SpectrumMaxInterferenceTitle;
            element.NotificationMessage = string.Empty;
            element.UniqueName = "MAX";

            element.AntenaA.CBW = SpectrumData.AntenaA.CBW;
            element.AntenaB.CBW = SpectrumData.AntenaB.CBW;

            element.AntenaA.CBWHeight = SpectrumData.AntenaA.CBWHeight;
            element.AntenaB.CBWHeight = SpectrumData.AntenaB.CBWHeight;

            element.AntenaA.Title = SpectrumData.AntenaA.Title;
            element.AntenaB.Title = SpectrumData.AntenaB.Title;

            element.AntenaA.WorkingFrequency = SpectrumData.AntenaA.WorkingFrequency;
            element.AntenaB.WorkingFrequency = SpectrumData.AntenaB.WorkingFrequency;

            List<ISpectrumChannel> aChannelsList = element.AntenaA.Channels;
            List<ISpectrumChannel> bChannelsList = element.AntenaB.Channels;

            // Both bounds are inclusive: minFrq 5000 and maxFreq 5012 give channels at 5000, 5005
            // and 5010, and a device channel at 5003 is never read.
            for (int i = minFrq; i <= maxFreq; i += STEP)
            {
                // -100 is the floor: a device reading must be strictly above it to become the peak
                // and name its device, so a frequency where every reading is -100 or lower keeps
                // -100 and an empty name.
                maxVal = -100;
                avgVal = -100;
                maxDeviceName = string.Empty;
                avgDeviceName = string.Empty;
                int j = i;
                list.ForEach(a =>
                {
                    if (a.AntenaA.Channels.Any(x => x.Frequency == j))
                    {
                        val = a.AntenaA.Channels.First(x => x.Frequency == j).MaxValue;
                        if (val > maxVal)
                        {
                            maxDeviceName = a.Title;
                            maxVal = val;
                        }
                        // avgVal is overwritten by each device that has the frequency rather than
                        // compared across devices, so it ends as the larger of MaxValue and
                        // AverageValue of the last such device in list. Example: X (max -60, avg
                        // -70) then Y (max -50, avg -80) gives avgVal -50 named Y; with Y first it
                        // gives -60 named X.
                        avgVal = a.AntenaA.Channels.First(x => x.Frequency == j).AverageValue;
                        avgDeviceName = a.Title;
                        avgVal = val > avgVal ? val : avgVal;
                    }
                    else
                    {
                        // A device lacking this frequency sets the shared notification once; later
                        // misses on either antenna keep the first message.
                        if (string.IsNullOrEmpty(element.NotificationMessage))
                        {
                            element.NotificationMessage = WmuxCommonCS.GlobalResource.SpectrumMaxInterferenceNotification;
                        }
                    }
                });
                // The peak goes into CurrentValue while MaxValue is fixed at -100; Text and
                // AvgText carry the values with the device titles.
                spectrumChannel = new SpectrumChannel
                {
                    Frequency = i,
                    MaxValue = -100,
                    CurrentValue = maxVal,
                    AverageValue = avgVal,
                    TimeStamp = DateTime.Now,
                    IsScanned = true,
                    Text = string.Format("{0}, Max: {1} ({2})", i, maxVal, maxDeviceName),
                    AvgText = string.Format("Average: {0} ({1})", avgVal, avgDeviceName)
                };
                aChannelsList.Add(spectrumChannel);
                // The peak, average and both device names are reset before the B pass.
                maxVal = -100;
                avgVal = -100;
                maxDeviceName = string.Empty;
                avgDeviceName = string.Empty;
                // Antenna B pass; it reads the same frequency j and follows the same notification
                // rule as the A pass.
                list.ForEach(a =>
                {
                    if (a.AntenaB.Channels.Any(x => x.Frequency == j))
                    {
                        val = a.AntenaB.Channels.First(x => x.Frequency == j).MaxValue;
                        if (val > maxVal)
                        {
                            maxDeviceName = a.Title;
                            maxVal = val;
                        }
                        avgVal = a.AntenaB.Channels.First(x => x.Frequency == j).AverageValue;
                        avgDeviceName = a.Title;
                        avgVal = val > avgVal ? val : avgVal;
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(element.NotificationMessage))
                        {
                            element.NotificationMessage = WmuxCommonCS.GlobalResource.SpectrumMaxInterferenceNotification;
                        }
                    }
                });
                spectrumChannel = new SpectrumChannel
                {
                    Frequency = i,
                    MaxValue = -100,
                    CurrentValue = maxVal,
                    AverageValue = avgVal,
                    TimeStamp = DateTime.Now,
                    IsScanned = true,
                    Text = string.Format("{0}, Max: {1} ({2})", i, maxVal, maxDeviceName),
                    AvgText = string.Format("Average: {0} ({1})", avgVal, avgDeviceName)
                };
                bChannelsList.Add(spectrumChannel);
            }
            return element;
        }
        #endregion

        #region BTS specific data

        public bool RfpDSupported { get; protected set; }

        /// <summary>
        /// Reports the special case only while the device status is INACTIVE.
        /// </summary>
        protected override bool SpecialCase
        {
            get { return Status == BLConsts.eBtsStates.INACTIVE; }
        }

        /// <summary>
        /// Flags are combined with |=, so several read-only reasons can hold at once. An
        /// inaccessible device returns plain ReadWrite without checking any reason.
        /// </summary>
        public override WmuxDALIntefaces.eReadOnlyStates ReadOnlyModeState
        {
            get
            {
                WmuxDALIntefaces.eReadOnlyStates btsReadOnlyState = WmuxDALIntefaces.eReadOnlyStates.ReadWrite;
                
                if (!IsAccessible)
                {
                    return btsReadOnlyState;
                }

                if (m_settings.IsReadOnlyMode)
                {
                    btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByUser;
                }

                if (m_support != null && m_support.FutureAgentVersion)
                {
                    btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByVersion;
                }

                if (m_globalData != null)
                {
                    // Only the five listed ODU set modes add a flag; any other mode leaves the
                    // state unchanged.
                    switch (m_globalData.OduSetMode)
                    {
                        case GlobalConsts.eOduSetModes.ModeMissing:
                            btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByOduModeMissing;
                            break;
                        case GlobalConsts.eOduSetModes.ModeTx:
                            btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByOduModeError;
                            break;
                        case GlobalConsts.eOduSetModes.ModeV40:
                            btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByOduModeUnknown;
                            break;
                        case GlobalConsts.eOduSetModes.ModeX86:
                            btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByOduModeVersionOlder;
                            break;
                        case GlobalConsts.eOduSetModes.ModeWDBO:
                            btsReadOnlyState |= WmuxDALIntefaces.eReadOnlyStates.ReadOnlyByOduModeOnlyWbd;
                            break;
                    }
                }

                return btsReadOnlyState;
            }
        }
        #region internal methods
        /// <summary>
        /// Explicit cast: returns null when m_support is null and throws InvalidCastException when
        /// it holds another type.
        /// </summary>
        protected SupportBts SupportInternal
        {
            get { return (SupportBts)m_support; }
        }
        #endregion

        public IAutomaticRealignmentConfig AutomaticRealignmentConfig
        {
            get { return _automaticRealignmentConf; }
        }

        public HbsOperationType HbsType
        {
            get { return _hbsType; }
        }

        #endregion

        private void SendEvent(BtsEventID p_event)
        {
            SendEvent(p_event, null);
        }

        /// <summary>
        /// Sends the event and immediately calls Execute. Does nothing without a state machine; any
        /// exception is logged and swallowed, so callers get no failure signal.
        /// </summary>
        private void SendEvent(BtsEventID p_event, params object[] args)
        {
            try
            {
                if (m_stateMachine != null)
                {
                    m_stateMachine.Send((int)p_event,args);
                    m_stateMachine.Execute();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        // State Machine Actions

        
        internal void InactiveOn(object[] args)
        {
            ActivateLinksMonitor(false);
            IsAccessible = true;
        }

        internal void TransceivingOff(object[] args)
        {
            ActivateLinksMonitor(false);
            IsAccessible = true;
        }

        /// <summary>
        /// Unlike the other actions, this one turns link monitoring on and queues a CHECK_TX query
        /// for the current session.
        /// </summary>
        internal void TransceivingOn(object[] args)
        {
            ActivateLinksMonitor(true);
            IsAccessible = true;
            InsertQueryToQueue(GlobalConsts.eQueryStages.eQST_CHECK_TX, SessionId, GlobalConsts.eBusinessLogicTypes.ALWAYS_REQUEST);
        }

        internal void BitFailed(object[] args)
        {
            IsAccessible = true;
            InitiateBitFailed();
        }

        /// <summary>
        /// Tears down everything tied to the session: events, service work, pending queries,
        /// monitor and config data, global data, the request queue, results and the SNMP busy flag.
        /// It then sets NOT_ACCESSIBLE status and marks the device inaccessible before notifying
        /// the admin service.
        /// </summary>
        internal void ConnectionOff(object[] args)
        {
            RemoveEvents();

            if (m_service != null)
                m_service.StopWork();

            if (_queries != null)
                _queries.Clear();

            Status = BLConsts.eBtsStates.NOT_ACCESSIBLE;

            ClearMonitorData();
            ClearCongifData();
            GlobalData.ClearGlobalData();
            m_requestQueue.Clear();

            Results.Clear();

            _isSnmpBusy = false;

            IsAccessible = false;

            m_appAdminService.DisconnectionDetected();
        }


        /// <summary>
        /// Does nothing unless the device is accessible. Stops events, service work and pending
        /// queries but, unlike ConnectionOff, leaves Status, cached data and IsAccessible as they
        /// are.
        /// </summary>
        internal void LogOff()
        {
            if (!IsAccessible)
                return;

            RemoveEvents();

            if (m_service != null)
                m_service.StopWork();

            if (_queries != null)
                _queries.Clear();
        }

        /// <summary>
        /// Refreshes supported features and the BIT-failed query set, and schedules the MONITOR
        /// action with MonitorInterval and ServiceScheduleTimerFired as callback. It then runs the
        /// monitor once right away instead of waiting for the first tick. m_service must be set
        /// here.
        /// </summary>
        private void InitiateBitFailed()
        {
            UpdateSupportedFeaturesObj();
            FillBitFailedQueriesWithAttributes();

            m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MONITOR), m_settings.MonitorInterval, ServiceScheduleTimerFired);
            RunMonitor();
        }

        #region Implementation of IDeviceBase

        /// <summary>
        /// Explicit IDeviceBase members that forward to the class's own members of the same names.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get { return SessionId; }
        }

        string IDeviceBase.Location
        {
            get { return Location; }
        }

        bool IDeviceBase.HasDataToSet
        {
            get { return HasDataToSet; }
        }

        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int mibIndex)
        {
            GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, ResultCallback<IUIResponse> callback)
        {
            SetHexDataRequest(type, variable, index, bytesString, callback);
        }

        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }
        #endregion
    }
}
