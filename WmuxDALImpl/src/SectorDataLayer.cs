/*
 * Keeps the live state of one sector, a base unit and its remote units, and exposes it through
 * ISector on top of CDataLayerBase. BtsDataUpdated routes each update from the CBtsManager by its
 * query stage. Regular monitor cycles parse compressed per-link records into _cpesLink, keyed by
 * session id. Register-table reads fill _cpesRegistered, keyed by CPE id. UpdateGlobalCpesList
 * then merges both maps into the observable _cpes, drops orphans and raises CpesCollectionUpdated.
 * Initialization ends when every unit reports IsInitialized or when a timer sized by the unit
 * count elapses; geo-location, mobility, band-change, utilization-file and diagnostic operations
 * work on these same collections through chains of asynchronous callbacks.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Extensions;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Timers;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Services;
using WmuxDALImpl.Classes.Helpers;
using WmuxDALImpl.Classes.Services.ChangeBandServices;
using WmuxDALImpl.Helpers;
using WmuxDALCommon;
using LogoFX.Async;
using WmuxDALImpl.Classes;
using WmuxDALImpl.SiteSurveyor;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALImpl
{
	/// <summary>
	/// One CCpeManagerRemote object can be held by _cpesLink, _cpesRegistered and _cpes at the same
	/// time, so the three maps are linked. UpdateGlobalCpesList disposes an object only after
	/// taking it out of _cpes. It also takes the object out of _cpesRegistered, but only when the
	/// register entry still points to that same instance. Most members rely on _bts, m_service and
	/// both maps, which only Init creates.
	/// </summary>
	public class SectorDataLayer : CDataLayerBase, ISector
	{
		internal enum eCpeUpdateTypes
		{
			linkMonitor,
		};

        #region local variables

        /// <summary>
        /// Written to the realignment-on-startup attribute of each supporting unit by ChangeBand
        /// before an ACS-enabled band switch.
        /// </summary>
        private const int DISABLE_REALIGNMENT_ON_STARTUP = 1;
        private CBtsManager _bts;
		private BtsSnmpParseHelper _btsParseHelper;
        private SectorDataHelper _dataHelper;
        /// <summary>
        /// Units reported by the latest link monitor, keyed by session id string. RemoveNoSyncCpes
        /// drops entries whose LastUpdated flag was not set since the previous cycle.
        /// </summary>
        private ConcurrentDictionary<string, CCpeManagerRemote> _cpesLink;
        /// <summary>
        /// Units from the BTS register table, keyed by CPE id. A unit with no live link is held
        /// here with session id "-1" until the orphan pass removes it.
        /// </summary>
        private Dictionary<int, CCpeManagerRemote> _cpesRegistered;
        /// <summary>
        /// The union of linked and registered units, exposed through Cpes. New items are inserted
        /// at index 0. The merge, the MAC lookup and the orphan pass all lock on this object.
        /// </summary>
        private readonly ObservableHashSet<ICpeRemote> _cpes = new ObservableHashSet<ICpeRemote>();
        /// <summary>
        /// CPE ids whose register-config read is pending. Responses are matched to the head of this
        /// queue, so ids must be enqueued in the same order the reads are started.
        /// </summary>
        private readonly Queue<int> _cpeIdQueueForResponces = new Queue<int>();
        private IChangeBandOperationService _changeBandOperationService;
        /// <summary>
        /// Kept in a field so that the lambda can unsubscribe itself once the unit becomes
        /// initialized. Only the most recent subscription is reachable through it.
        /// </summary>
        private PropertyChangedEventHandler _eh;
        private object _geoDataLockObject = new object();
		/// <summary>
		/// Completion action for the batched geo requests, called by whichever reply brings
		/// _geoDataRequestCounter to zero.
		/// </summary>
		private Action _finishGeoCallback;
        /// <summary>
        /// Number of batched geo replies still outstanding; each reply decrements it under
        /// _geoDataLockObject.
        /// </summary>
        private int _geoDataRequestCounter;
        /// <summary>
        /// Initialization wait in milliseconds, keyed by the unit-count bucket that
        /// GetInitializationTimeout chooses.
        /// </summary>
        private Dictionary<int, int> _initTimeouts;
		/// <summary>
		/// Armed at most once per connection by UpdateGlobalCpesList. When it elapses, the sector
		/// is marked initialized even if some units never reported.
		/// </summary>
		private Timer _initializeDataTimer;
		/// <summary>
		/// Counts monitor cycles that saw no units, so that an empty sector completes
		/// initialization only after five such cycles. It is reset on initialization and on link
		/// loss.
		/// </summary>
		private int _firstMonitorsCounter;

        #endregion

		/// <summary>
		/// The argument holds only the objects newly inserted by a merge, so it is an empty list
		/// when a merge only removed units. Dispose raises the event with null.
		/// </summary>
		public event Action<List<ICpeRemote>> CpesCollectionUpdated;

		private BtsSnmpParseHelper SnmpParseHelper
		{
			// Built on first use from the BTS support flags and its shared Results table, so it
			// must not be read before Init has created _bts.
			get
			{
				return _btsParseHelper ?? (_btsParseHelper = new BtsSnmpParseHelper(_bts.Support, _bts.Results));
			}
		}

        private SectorDataHelper DataHelper
        {
            // Created lazily over _bts and the live _cpes collection. Later changes to _cpes are
            // seen through the same reference.
            get { return _dataHelper ?? (_dataHelper = new SectorDataHelper(_bts, _cpes)); }
        }

        /// <summary>
        /// Only sets up the update manager, the file helper and the timeout table. The service, the
        /// BTS and both CPE maps are created later, in Init.
        /// </summary>
        public SectorDataLayer()
		{
			m_updatesManager = new WebUpdatesBts();
			AfterResetActions = new List<Action>();
			_monitorFileHelper = new SectorMonitorFileHelper();
            // Maps each bucket to a wait in milliseconds. For example, a sector of 10 units falls
            // in bucket 16 and waits 15000 ms.
            _initTimeouts = new Dictionary<int, int>
                {
                    {4, 5 * 1000},
                    {8, 10 * 1000},
                    {16, 15 * 1000},
                    {32, 30 * 1000},
                    {64, 60 * 1000}
                };
			IsInitialized = false;
		}

		protected override void AddEvents()
		{
			// Needs _bts, so it can only run after Init has created the BTS manager.
			base.AddEvents();
			_bts.BtsDataUpdated += BtsDataUpdated;
			_bts.HbsBitFailedDetected += HbsBitFailedDetectedHandler;
			_bts.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompleted;
		}

		protected override void RemoveEvents()
		{
			base.RemoveEvents();
			// The null check covers a Dispose that runs before Init, when _bts has not been
			// created yet.
			if (_bts != null)
			{
				_bts.BtsDataUpdated -= BtsDataUpdated;
				_bts.HbsBitFailedDetected -= HbsBitFailedDetectedHandler;
				_bts.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompleted;
			}
		}
        #region Helpers

        private bool IsRegisteredDevice(ICpe cpe)
        {
            // Link, LinkRestricted and Disconnected count as registered. The sector-wide VoIP and
            // DHCP/PPPoE filtering sets use this test to pick their target CPE ids.
            return cpe.LinkState == BLConsts.eCpeStates.Link || cpe.LinkState == BLConsts.eCpeStates.LinkRestricted || cpe.LinkState == BLConsts.eCpeStates.Disconnected;
        }

        #endregion

        #region Bts monitor
        /// <summary>
        /// Bts link monitor data updated
        /// </summary>
        /// <param name="e"></param>
        private void BtsMonitorDataUpdated(BtsDataUpdatedEventArgs e)
        {
            // Walks link slots 1..NumberOfLinks of a regular monitor cycle. For each valid record
            // it looks for the unit by session id, then by register CPE id, then by MAC plus name.
            // It creates a new object only for a link that is not Disconnected. A found object is
            // re-keyed under the new session id before its monitor data is applied. After the
            // loop, stale links are removed and the global list is merged.
            bool isError;
			bool isLinkListUpdateRequired = false;
            for (int i = 1; i <= e.NumberOfLinks; i++)
            {
				// Reset for each slot, so that only a slot which created a new object asks the BTS
				// for fresh link configuration.
				isLinkListUpdateRequired = false;
                LinksCompData linkMonitorData = new LinksCompData { IsValid = false, BtsAntennaType = _bts.Antenna.AntennaType};
				// While the simulator is active, the Results key is taken from the simulator
				// counter instead of the slot number. Parsing still uses slot i.
				int indexToKeyTranslation = IoC.Get<IDebugHsuMultiplier>().IsSimulatorActive ? IoC.Get<IDebugHsuMultiplier>().GetHsuCounter(i) : i;
                bool linkMonitorDataParseResult = false;
				if (_bts.Results.ContainsKey(MibAttributes.LinksMonitorComp + indexToKeyTranslation))
				{
					byte[] compressedData = _bts.Results[MibAttributes.LinksMonitorComp + indexToKeyTranslation].ValueBytes;
					// A record shorter than 36 bytes is logged and not parsed.
					// linkMonitorDataParseResult then stays false, and the slot is skipped below.
					if (compressedData != null && compressedData.Length >= 36)
					{
						linkMonitorDataParseResult = SnmpParseHelper.ParseLinkMonitorData(i, ref linkMonitorData);
					}
					else
					{
						ErrorLogger.addToLog("Wrong compressed monitor data", "UpdateLinkMonitorValues, index " + i, LogLevel.Info);
					}
                }
				// A slot that is missing from Results also ends here, because IsValid starts as
				// false.
				if (!linkMonitorData.IsValid || !linkMonitorDataParseResult)
				{
					GlobalMethods.Log("wrong compressed monitor data values");
                    continue;
				}

				// parse link data
				SnmpParseHelper.ParseLinkCompData(i, linkMonitorData, out isError);
				CCpeManagerRemote cpe = null;
				// An unknown session id means either a new link or a known unit that came back
				// under a new session.
				if (!_cpesLink.ContainsKey(linkMonitorData.SessionId))
				{
					if (_cpesRegistered.ContainsKey(linkMonitorData.CpeId))
					{
						cpe = _cpesRegistered[linkMonitorData.CpeId];
					}
                    else if (!FindMacAdress(linkMonitorData.MacAddress, linkMonitorData.Name, ref cpe) && linkMonitorData.LinkState != (int)BLConsts.eCpeStates.Disconnected)
					{
						cpe = new CCpeManagerRemote(m_service, _bts.Support, linkMonitorData.SessionId);
						// A new object starts as Fixed mobility when its state is Active or
						// DataLinkRestricted, or DataLink when dynamic bandwidth allocation is
						// supported.
						if (CheckLinkStateToSetMobilityType(linkMonitorData.LinkState))
						{
							cpe.MobilityType = BLConsts.MobilityTypes.Fixed;
						}
						isLinkListUpdateRequired = true;

						GlobalMethods.Log(string.Format("CPE sessionId: {0} created.", linkMonitorData.SessionId));
					}
					if (cpe != null)
					{
						CCpeManagerRemote cpeTemp;
						// Removes the entry under the object's old session id, so that the object
						// is not listed under both its old and its new session.
						if (_cpesLink.TryRemove(cpe.SessionId, out cpeTemp))
						{
							GlobalMethods.Log(string.Format("CPE sessionId: {0} removed from links list.", linkMonitorData.SessionId));
						}
						_cpesLink.TryAdd(linkMonitorData.SessionId, cpe);
					}
				}
				else
				{
					_cpesLink.TryGetValue(linkMonitorData.SessionId, out cpe);
				}


				if (cpe != null)
				{
					cpe.UpdateMonitorData(linkMonitorData, isError);

					// Utilization is applied only while the BTS utilization monitor runs and the
					// record has at least 20 bytes.
					if (_bts.Results.ContainsKey(MibAttributes.LinksUtilMonitorComp + indexToKeyTranslation) && _bts.UtilizationElement.IsMonitorRunning
						&& _bts.Results[MibAttributes.LinksUtilMonitorComp + indexToKeyTranslation].ValueBytes != null && _bts.Results[MibAttributes.LinksUtilMonitorComp + indexToKeyTranslation].ValueBytes.Length >= 20)
					{
						SAiuDeviceData allocationData = CompressedDataHelper.ParseAiuLinksData(_bts.Results[MibAttributes.LinksUtilMonitorComp + indexToKeyTranslation].ValueBytes);
						cpe.UpdateUtilMonitorData(allocationData);
					}

					if (isLinkListUpdateRequired)
					{
						GlobalMethods.Log("BtsMonitorDataUpdated : Update static data for new created CPE: " + cpe.Name);
						_bts.GetUpdatedLinkConfigIfPossible();
					}
				}
			}
			// Removes links whose LastUpdated flag was not set since the previous cycle before the
			// merge, so the merge and the orphan pass work only on links that are still reported.
			RemoveNoSyncCpes();
			UpdateGlobalCpesList();
		}

		private void UpdateTotalMgNumberOnBts()
		{
			// Sums over every unit in Cpes, including registered units that have no current link.
			_bts.Igmp.TotalIgmpOfCpes = Cpes.Sum(cpe => cpe.MgNumber);
		}

		/// <summary>
        /// Find if CPE is physically connected
        /// </summary>
        /// <param name="mac">The mac</param>
		/// <param name="name">cpe's device name</param>
        /// <param name="cpe">The cpe.</param>
        /// <returns></returns>
		private bool FindMacAdress(string mac, string name, ref CCpeManagerRemote cpe)
        {
            // Scans _cpes under its lock. The first object whose non-empty MAC and whose name both
            // equal the arguments is returned through cpe. When nothing matches, cpe is left as
            // the caller passed it.
            bool found = false;
			lock (_cpes)
			{
				foreach (CCpeManagerRemote obj in _cpes)
				{
					//Changed to be Name+Mac instead of only Mac possible because of bad config
					if (!string.IsNullOrEmpty(obj.Product.MacAddress) && obj.Product.MacAddress.Equals(mac) && obj.Name.Equals(name))
					{
						cpe = obj;
						found = true;
						break;
					}
				}
			}
            return found;
        }

		/// <summary>
		/// Remove not synchronized cpes
		/// </summary>
		private void RemoveNoSyncCpes()
		{
			// Sweeps in two phases. First it removes every link whose LastUpdated is false and
			// sends that unit NoLink. Then it clears LastUpdated on the remaining links, so each
			// of them must be updated again before the next sweep to stay listed.
			try
			{
				List<string> noSyncCpes = _cpesLink.Where(entry => !entry.Value.LastUpdated).Select(entry => entry.Key).ToList();
				if (noSyncCpes.Count > 0)
				{
					foreach (string sessionId in noSyncCpes)
					{
						CCpeManagerRemote cpe;
						if (_cpesLink.TryRemove(sessionId, out cpe))
						{
							GlobalMethods.Log(string.Format("Cpe sessionId: {0} removed from links list.", cpe.SessionId));
							cpe.SendEvent(CpeRemoteEventID.NoLink);
						}
					}
				}
				foreach (CCpeManagerRemote cpe in _cpesLink.Values)
				{
					cpe.LastUpdated = false;
				}
			}
			catch (Exception ex)
			{
				// Exceptions are logged and swallowed, so that a failure here does not abort the
				// merge that follows in the monitor cycle.
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

        #endregion
        #region CPE configuration

        /// <summary>
        /// Bts Cpes configuration data updated
        /// </summary>
        /// <param name="e"></param>
        private void BtsCpesConfigDataUpdated(BtsDataUpdatedEventArgs e)
        {
			// Reads every register slot from 1 to MaxNumOfLinks. A slot that fails to parse is
			// passed on with isUpdated false, which takes that CPE id out of the register map.
			for (int i = 1; i <= _bts.MaxNumOfLinks; i++)
			{
				CpeConfigData cpeData;
				bool parceResult = SnmpParseHelper.ParceCpeData(i, out cpeData);
				UpdateRegisteredCpesList(cpeData, parceResult);
			}
		}

		private void UpdateRegisteredCpesList(CpeConfigData data, bool isUpdated)
		{
			// With isUpdated false, the CPE id is only removed from the register map. Otherwise
			// the object comes from the register map; failing that, the link object with the same
			// CPE id is taken and registered; failing that, a Disconnected placeholder is created.
			// The config data is then applied to whichever object was chosen.
			try
			{
				if (!isUpdated)
				{
					lock (_cpesRegistered)
					{
						if (_cpesRegistered.ContainsKey(data.CpeId))
						{
							_cpesRegistered.Remove(data.CpeId);
						}
					}
					return;
				}
				CCpeManagerRemote cpe;
				if (_cpesRegistered.ContainsKey(data.CpeId))
				{
					cpe = _cpesRegistered[data.CpeId];
				}

				else if (_cpesLink.Any(a => a.Value.CpeId == data.CpeId))
				{
					cpe = _cpesLink.First(a => a.Value.CpeId == data.CpeId).Value;
					_cpesRegistered.Add(data.CpeId, cpe);
				}
				else
				{
                    
					// Session id "-1" marks a registered unit that has no live link; the orphan
					// pass in UpdateGlobalCpesList tests for it.
					cpe = new CCpeManagerRemote(m_service, _bts.Support, "-1");
					cpe.LinkState = BLConsts.eCpeStates.Disconnected;
					_cpesRegistered.Add(data.CpeId, cpe);
					GlobalMethods.Log(string.Format("CPE CpeID: {0} created.", data.CpeId));
				}
				cpe.UpdateConfigData(data);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}


		private void UpdateGlobalCpesList()
		{
			// Merges the link map and then the register map into _cpes under its lock. It replaces
			// register entries whose link state disagrees with the live link, removes orphans,
			// rewires the state-machine handlers and drives initialization. Only objects that
			// TryInsertItem reports as inserted are collected in newItems. The finally block
			// raises CpesCollectionUpdated whenever any insertion or removal was counted, even if
			// a later step threw.
			bool isCollectionUpdated = false;
            
            List<ICpeRemote> newItems = new List<ICpeRemote>();
			try
			{
				lock (_cpes)
				{
                    IList<CpeConfigData> linkOnWithoutRegistratio = new List<CpeConfigData>();
				    // monitor
					lock (_cpesLink)
					{
						foreach (CCpeManagerRemote cpe in _cpesLink.Values)
                        {
                            if (_cpes.TryInsertItem(0, cpe))
                            {
                                isCollectionUpdated = true;
                                newItems.Add(cpe);
                            }
						}
					}
				
					// registered
					lock (_cpesRegistered)
					{
						if (_cpesRegistered.Count > 0)
						{
							foreach (CCpeManagerRemote cpe in _cpesRegistered.Values)
							{
								if (_cpes.TryInsertItem(0, cpe))
								{
									isCollectionUpdated = true;
                                    newItems.Add(cpe);
                                }
							    CCpeManagerRemote cpeTemp = cpe;
							    // A link entry with the same CPE id but a different LinkState
							    // marks the register object as stale. Its resources are cleared,
							    // its type is reset to Unassigned, and its id is queued so the
							    // link object can replace it.
							    if (_cpesLink.Any(a => a.Value.CpeId == cpeTemp.CpeId && a.Value.LinkState!=cpeTemp.LinkState))
							    {
                                    //cleanup
                                    cpeTemp.NumOfResources.Clear();
                                    cpeTemp.HsuResourceType = BLConsts.HsuResourceTypes.Unassigned;
							        linkOnWithoutRegistratio.Add(new CpeConfigData { CpeId = cpe.CpeId});
							    }
							}
						}
					}
                    if (linkOnWithoutRegistratio.Count > 0)
                    {
                        foreach (CpeConfigData cpeData in linkOnWithoutRegistratio)
                        {
                            // Removes the stale register entry, then registers the live link
                            // object under the same CPE id, so both maps share one object
                            // afterwards.
                            UpdateRegisteredCpesList(cpeData, false);
                            int cpeId = cpeData.CpeId;
                            _cpesRegistered.Add(cpeData.CpeId, _cpesLink.First(a => a.Value.CpeId == cpeId).Value);
                        }
                        linkOnWithoutRegistratio.Clear();
                    }

					// Remove orphans
					List<CCpeManagerRemote> oldItems = new List<CCpeManagerRemote>();
					// A unit is an orphan when it has no live link (session "-1" or absent from
					// _cpesLink) and also has CPE id -1, is unregistered, or has no downlink
					// resources while not BestEffort. For example, a Disconnected placeholder with
					// DownLink 0 and type Unassigned is removed even though it is registered.
					foreach (CCpeManagerRemote cpe in _cpes)
					{
					    if (cpe.SessionId.Equals("-1") || !_cpesLink.ContainsKey(cpe.SessionId))
					    {
					        if (cpe.CpeId == -1 || !_cpesRegistered.ContainsKey(cpe.CpeId) ||
					            (cpe.NumOfResources.DownLink <= 0 && cpe.HsuResourceType != BLConsts.HsuResourceTypes.BestEffort))
					        {
					            oldItems.Add(cpe);
					        }
					    }
					}

					// Handlers are taken off every unit and put back only on the units that remain
					// after removal. Each remaining unit therefore carries one subscription from
					// this class, and disposed units carry none.
					foreach (ICpeRemote cpe in _cpes)
					{
						if (cpe.StateMachine != null)
						{
							cpe.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
						}
					}
					int count = oldItems.Count;
					if (count > 0)
					{
						isCollectionUpdated = true;
						for (int i = 0; i < count; i++)
						{
							_cpes.Remove(oldItems[i]);
							CCpeManagerRemote registered;
							// Removes the register entry only if it still points to this very
							// object, so a replacement registered under the same id survives.
							if (_cpesRegistered.TryGetValue(oldItems[i].CpeId, out registered) && registered == oldItems[i])
							{
								_cpesRegistered.Remove(oldItems[i].CpeId);
							}
							oldItems[i].Dispose();
						}
					}
					foreach (ICpeRemote cpe in _cpes)
					{
						if (cpe.StateMachine != null)
						{
							cpe.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompleted;
						}
					}
                    
					// initialization
				    if (!IsInitialized)
					{
						// If this returns 0, no timer is armed on this cycle, which happens while
						// an empty sector is still counting its first cycles or once every unit is
						// initialized.
						int timeout = WaitForAllCpesToInitialize();
						// The timer is created only while the field is null, so later cycles
						// neither rearm nor extend it. During the wait the monitor interval is set
						// to 3000, and the previous value is kept in TempMonitorInterval.
						if (_initializeDataTimer == null && timeout > 0)
						{
							_initializeDataTimer = new Timer(timeout);
							_initializeDataTimer.Elapsed += InitializeDataTimerOnElapsed;
							_initializeDataTimer.Start();
							m_settings.TempMonitorInterval = m_settings.MonitorInterval;
							m_settings.MonitorInterval = 3000;
						}
					}
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
			finally
			{
				// when sync is fail - next cpes collection is same as before - thus no need to raise updated event.
				if (isCollectionUpdated && CpesCollectionUpdated != null)
				{
					CpesCollectionUpdated(newItems);
				}
			}
		}

		private void InitializeDataTimerOnElapsed(object sender, ElapsedEventArgs elapsedEventArgs)
		{
			// The timer path of initialization: it completes initialization even if some units are
			// still uninitialized, and restarts the count of empty cycles.
			ErrorLogger.addToLog("InitializeDataTimerOnElapsed fired", string.Empty, LogLevel.Trace);
			IsInitialized = true;
			KillInitializeDataTimer();
			_firstMonitorsCounter = 0;
			OnInitializedInvocator();
		}

		private void KillInitializeDataTimer()
		{
			// Detaches, stops and disposes the timer but leaves the field set.
			// UpdateGlobalCpesList therefore arms no new timer until the NoLink handler clears the
			// field.
			if (_initializeDataTimer != null)
			{
				_initializeDataTimer.Elapsed -= InitializeDataTimerOnElapsed;
				_initializeDataTimer.Stop();
				_initializeDataTimer.Dispose();
			}
		}

		/// <summary>
		/// Returns 0 for the first five empty cycles. After that it raises Initialized and returns 0
		/// if every unit is already initialized, and otherwise returns a timeout sized by unit count.
		/// </summary>
		internal int WaitForAllCpesToInitialize()
	    {
            ErrorLogger.addToLog("WaitForAllCpesToInitialize fired", string.Empty, LogLevel.Trace);
            if (Cpes.Count == 0 && _firstMonitorsCounter < 5)
	        {
	            _firstMonitorsCounter++;
	            return 0;
	        }
	        // With zero units after the five counted cycles, All is true on an empty collection,
	        // so an empty sector still completes initialization here.
	        if (Cpes.All(a => a.IsInitialized))
	        {
	            // stop timer
	            _firstMonitorsCounter = 0;
	            KillInitializeDataTimer();
	            IsInitialized = true;
	            OnInitializedInvocator();
	            return 0;
	        }
	        return GetInitializationTimeout();
	    }

	    private int GetInitializationTimeout()
	    {
            // Buckets by unit count: up to 4 gives 4, 5-8 gives 8, 9-16 gives 16, 17-32 gives 32,
            // and more than 32 gives 64. For example, 20 units select bucket 32, which is 30000
            // ms.
            int delta = 4;
            if (Cpes.Count > 32)
            {
                delta = 64;
            }
            else if (Cpes.Count > 16)
            {
                delta = 32;
            }
            else if (Cpes.Count > 8)
            {
                delta = 16;
            }
            else if (Cpes.Count > 4)
            {
                delta = 8;
            }
            return _initTimeouts[delta];
        }

        protected override string GetMonitorRow(bool fromDiagnostic, string delimiter = "\t")
        {
            // Starts with the BTS row. For diagnostics it adds the selected non-BTS devices from
            // the shared desired list; otherwise it adds every unit in the current link map. Each
            // row ends with CRLF.
            StringBuilder sb = new StringBuilder();
			_monitorFileHelper.GetDataRow(_bts, sb, delimiter);
            sb.Append("\r\n");

            if (fromDiagnostic)
            {
                if (DiagnosticManagerBase.DesiredCpesList.Any(a => a.IsSelected))
                {
                    foreach (IDiagnosticDevice device in DiagnosticManagerBase.DesiredCpesList.Where(a => a.IsSelected && !(a.Device is IBts)).ToList())
                    {
						_monitorFileHelper.GetDataRow(device.Device, sb, delimiter);
                        sb.Append("\r\n");
                    }
                }
            }
            else
            {
                foreach (CCpeManagerRemote cpe in _cpesLink.Values)
                {
					_monitorFileHelper.GetDataRow(cpe, sb, delimiter);
                    sb.Append("\r\n");
                }
            }

            return sb.ToString();
        }

	    protected override string GetMonitorFileHeader(string delimiter = "\t")
	    {
		    return _monitorFileHelper.GetHeaderRow(delimiter);
	    }

	    protected string GetUtilizationFileHeader(string delimiter = "\t")
	    {
			// Eleven columns. The unit rows from BuildCpeUtilizationRow fill all eleven, while the
			// BTS row from GetUtilizationRow fills only the first nine and leaves the two
			// HSU-based columns empty.
			StringBuilder sbHeader = new StringBuilder();
			sbHeader.Append(GlobalResource.genDateTime).Append(delimiter);
			sbHeader.Append("Device Name").Append(delimiter);
			sbHeader.Append("IP Address").Append(delimiter);
			sbHeader.Append("IPv6 Address").Append(delimiter);
			sbHeader.Append("Location").Append(delimiter);
			sbHeader.Append("Traffic UL [Mbps]").Append(delimiter);
			sbHeader.Append("Traffic DL [Mbps]").Append(delimiter);
			sbHeader.Append("Sector Relative UL [%]").Append(delimiter);
			sbHeader.Append("Sector Relative DL [%]").Append(delimiter);
			sbHeader.Append("HSU Based Relative UL [%]").Append(delimiter);
			sbHeader.Append("HSU Based Relative DL [%]").Append(delimiter);
            return sbHeader.ToString();
	    }

	    protected string GetUtilizationRow(bool fromDiagnostic, string textDelimiter = "\t")
	    {
			// The BTS row takes traffic and allocation from the newest sector history point, at
			// index X_MAX_VALUE. All rows in one call share the single timestamp taken here.
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			string tempTime = DateTime.Now.ToString();
			sb.Append(tempTime).Append(textDelimiter).Append("HBS: " + _bts.Name).Append(textDelimiter).Append(_bts.IpParams.IPAddress).Append(textDelimiter).Append(_bts.IpParams.IPv6Address).Append(textDelimiter).Append(_bts.Location).Append(textDelimiter);
			sb.Append(_bts.UtilizationElement.SectorHistoryUp[UtilizationElement.X_MAX_VALUE].Traffic).Append(textDelimiter).Append(_bts.UtilizationElement.SectorHistoryDown[UtilizationElement.X_MAX_VALUE].Traffic).Append(textDelimiter).Append(_bts.UtilizationElement.SectorHistoryUp[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append(_bts.UtilizationElement.SectorHistoryDown[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append("\r\n");
			if (fromDiagnostic)
			{
				if (DiagnosticManagerBase.DesiredCpesList.Any(a => a.IsSelected))
				{
					foreach (IDiagnosticDevice device in DiagnosticManagerBase.DesiredCpesList.Where(a => a.IsSelected &&
						!(a.Device is IBts)).ToList())
					{
						BuildCpeUtilizationRow(sb, tempTime, (ICpeRemote)device.Device,textDelimiter);
					}
				}
			}
            else
            {
                foreach (CCpeManagerRemote cpe in _cpesLink.Values)
                {
					BuildCpeUtilizationRow(sb, tempTime, cpe, textDelimiter);
                }
            }
            return sb.ToString();
	    }

		static private void BuildCpeUtilizationRow(StringBuilder utilizationLine, string time, ICpeRemote cpe,string textDelimiter = "\t")
		{
			// Writes a row only for units in Link, LinkRestricted or RegistrationInProcess; any
			// other unit adds nothing to the output.
			if (cpe.LinkState == BLConsts.eCpeStates.Link || cpe.LinkState == BLConsts.eCpeStates.LinkRestricted || cpe.LinkState == BLConsts.eCpeStates.RegistrationInProcess)
            {
				utilizationLine.Append(time).Append(textDelimiter).Append(cpe.Name).Append(textDelimiter);
				utilizationLine.Append(cpe.IpParams.IPAddress).Append(textDelimiter).Append(cpe.IpParams.IPv6Address).Append(textDelimiter).Append(cpe.Location).Append(textDelimiter).Append(cpe.UtilizationElement.AllocationHistoryUp[UtilizationElement.X_MAX_VALUE].Traffic).Append(textDelimiter).Append(cpe.UtilizationElement.AllocationHistoryDown[UtilizationElement.X_MAX_VALUE].Traffic).Append(textDelimiter).Append(cpe.UtilizationElement.SectorHistoryUp[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append(cpe.UtilizationElement.SectorHistoryDown[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append(cpe.UtilizationElement.AllocationHistoryUp[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append(cpe.UtilizationElement.AllocationHistoryDown[UtilizationElement.X_MAX_VALUE].Allocation).Append(textDelimiter).Append("\r\n");
            }
        }

        protected override void GetUpdatesData(ResultCallback<IUIResponse> callback)
        {
            // The update status comes from the BTS, which answers for the whole sector through the
            // given callback.
            _bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaUpdateSwDownloadStatus, callback);
        }

	    protected override List<IDevice> GetDevices()
	    {
            // The BTS comes first, followed by all units. Before Init, when _bts is null, only the
            // units are returned.
            List<IDevice> devices = new List<IDevice>();
            if (_bts != null)
            {
                devices.Add(_bts);
            }
            if (_cpes.Count > 0)
            {
                devices.AddRange(_cpes);
            }
            return devices;
	    }

        /// <summary>
        /// Cpe config data updated
        /// </summary>
        /// <param name="e"></param>
        private void CpeConfigDataUpdated(BtsDataUpdatedEventArgs e)
        {
            // Each cpe_static response belongs to the id at the head of the queue. With an empty
            // queue the response has no owner and is ignored.
            if (_cpeIdQueueForResponces.Count <= 0)
            {
                return;
            }
            CpeConfigData data;
            bool paresResult = SnmpParseHelper.ParceCpeData(_cpeIdQueueForResponces.Dequeue(), out data);
            UpdateRegisteredCpesList(data, paresResult);
            // HSUs that registered in the same cycle wait in the queue: the shared read is pointed at the next one.
            if (_cpeIdQueueForResponces.Count > 0)
            {
                _bts.UpdateCpeRegisterConfigIndicies(_cpeIdQueueForResponces.Peek().ToString(CultureInfo.InvariantCulture));
                _bts.RetrieveRegisterCpeConfigData();
            }
        }
		
        /// <summary>
        /// Reset all CPE doesn't support VLAN on BTS
        /// </summary>
        public override void ResetAllDevices()
        {
			// Accessible units without VLAN support are reset individually before the BTS reset
			// attribute is set and sent. An internal trap then records that the sector will be
			// reset.
			ResetDevice(_cpes.OfType<IDevice>().Where(cpe => !cpe.Support.VlanSuppoted && cpe.IsAccessible).ToList(), null);
            _bts.SetAttributeData(MibAttributes.Reset, 4);
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.FaSetsnmpInterfaceResetSystemData);
			string description = String.Format("{0} {1}", _bts.Name, GlobalResource.frmMDIMsg_SectorWillBeReset);
            IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(description, GlobalConsts.eTrapType.Imret);
        }

		private bool IsCpeShouldAnswer(IDevice device)
		{
			// True for a unit in Active, DataLinkRestricted or RegNotPermitted, or in DataLink
			// when dynamic bandwidth allocation is supported. Non-remote devices give false. The
			// geo code uses it to choose between asking the unit itself and asking the BTS.
			if (device is ICpeRemote)
			{
				if (((ICpeRemote)device).LinkState == BLConsts.eCpeStates.Active
					|| ((ICpeRemote)device).LinkState == BLConsts.eCpeStates.DataLinkRestricted
					|| ((ICpeRemote)device).LinkState == BLConsts.eCpeStates.RegNotPermitted)
				{
					return true;
				}
			}
			if (device is ICpeRemote && _bts.Support.DynamicBandwidthAllocation && ((ICpeRemote)device).LinkState == BLConsts.eCpeStates.DataLink)
			{
				return true;
			}
			return false;
		}

        private bool IsCpeMobility(IDevice device)
        {
            // Mobile and Residential count as mobility; any device that is not an ICpeRemote gives
            // false.
            ICpeRemote cpe = device as ICpeRemote;
            if (cpe == null)
            {
                return false;
            }
            return cpe.MobilityType == BLConsts.MobilityTypes.Mobile ||
                   cpe.MobilityType == BLConsts.MobilityTypes.Residential;
        }

        public void UpdateDevicesGeoLocation(ResultCallback<bool> callback)
        {
            // The BTS is updated first, so its coordinates can seed the units' base positions. On
            // success the units follow, either batched through the BTS when Gen4 is supported or
            // one at a time in index order. If the BTS step fails, false is reported and no unit
            // is touched.
            UpdateDeviceGeoInformation(_bts, result => 
            {
                if (result.Responce)
                {
                    OnProgressValueChanged(0);
                    if (Bts.Support.Gen4Supported)
                    {
                        UpdateCpesGeoInformationAsync(_cpes.ToList(), () => 
                        {
                            callback(new AsyncResponceEventArgs<bool>(true));
                        });
                    }
                    else
                    {
                        UpdateCpesGeoInformationRec(0, () =>
                        {
                            callback(new AsyncResponceEventArgs<bool>(true));
                        });
                    }
                }
                else
                {
                    callback(new AsyncResponceEventArgs<bool>(false));
                }
            });
        }

        private void UpdateCpesGeoInformationRec(int index, Action callback)
        {
            GlobalMethods.Log(string.Format("GEO_TEST: Index is {0} of existing {1}.", index, _cpes.Count), regular: true);
            // Sequential chain: only one geo request is outstanding at a time, and the next one
            // starts from the previous reply. The callback runs once index reaches the current
            // count of _cpes.
            if (index >= _cpes.Count)
            {
                callback();
                return;
            }

            try
            {
            UpdateDeviceGeoInformation(_cpes[index], result => 
            {
                // index is captured by the closure and incremented before the recursion. For
                // example, after the reply for index 0, progress is reported as 1 out of
                // _cpes.Count.
                OnProgressValueChanged(++index); 
                GlobalMethods.Log(string.Format("GEO_TEST: Device with index {0} finished Updates of GeoInfo", index), regular: true);
                UpdateCpesGeoInformationRec(index, callback);
            });
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }
        }

        public void UpdateDeviceGeoInformation(IDevice device, ResultCallback<bool> callback)
        {
            // An accessible unit that is not yet initialized defers: a PropertyChanged handler
            // waits for IsInitialized to become true, unsubscribes and calls this method again.
            // Otherwise the device is asked directly when it supports geo information and is the
            // BTS, should answer, or is mobile. Failing that, the BTS is asked for the unit's
            // stored location, and as a last resort default coordinates are filled locally.
            if (device is ICpeRemote)
            {
                ICpeRemote remote = device as ICpeRemote;
                if (!remote.IsInitialized && remote.IsAccessible)
                {
                    _eh = (sender, args) =>
                        {
                            if (!args.PropertyName.Equals("IsInitialized"))
                                return;

                            if (((ICpeRemote)sender).IsInitialized)
                            {
                                ((ICpeRemote)sender).PropertyChanged -= _eh;
                                UpdateDeviceGeoInformation(device, callback);
                            }
                        };
                    remote.PropertyChanged += _eh;
                    return;
                }
                // Units take the BTS position as their base coordinates before any request is
                // made.
                device.GeoInformation.BaseLatitude = _bts.GeoInformation.DeviceLatitude;
                device.GeoInformation.BaseLongitude = _bts.GeoInformation.DeviceLongitude;
            }
            if (device.Support.GeoInformationSupported && (device is IBts || IsCpeShouldAnswer(device) || IsCpeMobility(device)))
            {
                device.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetGeoInformation, geoInfo => RetrieveGeoDataFromDeviceCallBack(geoInfo, device, callback));
            }
            else if (Bts.Support.GeoInformationSupported && !IsCpeShouldAnswer(device))
            {
                ICpeRemote cpe = device as ICpeRemote;
                if (cpe != null)
                {
                    _bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetCpeGeoLocationInBts, geoInfo => RetrieveGeoDataFromBtsCallBack(geoInfo, cpe, callback), cpe.CpeId);
                }
            }
            else
            {
                DataHelper.BackwardsGeoInformation(device);
                callback(new AsyncResponceEventArgs<bool>(true));
            }
        }

        /// <summary>
        /// Update Cpes Geo Information by one request to BTS for all items
        /// old implementation asked all devices by themself 
        /// </summary>
        /// <param name="newItems"></param>
        /// <param name="finishGeoCallback"></param>
        public void UpdateCpesGeoInformationAsync(List<ICpeRemote> newItems, Action finishGeoCallback)
        {
            // Sends one BTS request per unit at once. The counter is set to the item count before
            // any reply can arrive. Units that should answer are queried with FaGetGeoInformation
            // and the others with the BTS-stored location, both keyed by the unit's CPE id. An
            // empty list completes at once.
            _finishGeoCallback = finishGeoCallback;
            _geoDataRequestCounter = newItems.Count;

            if (newItems.Count == 0)
            {
                _finishGeoCallback();
                return;
            }

            foreach (ICpeRemote item in newItems)
            {
                item.GeoInformation.BaseLatitude = _bts.GeoInformation.DeviceLatitude;
                item.GeoInformation.BaseLongitude = _bts.GeoInformation.DeviceLongitude;
                // A separate local for the closure, so each reply is tied to its own unit.
                ICpeRemote currentInstance = item;
                    if (!IsCpeShouldAnswer(item))
                    {
                        _bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetCpeGeoLocationInBts, geoInfo => 
                            GeoRequestBtsWaitForLastCallback(geoInfo, currentInstance), item.CpeId); 
                    }
                    else
                    {
                        _bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetGeoInformation, geoInfo =>
                            GeoRequestCpeWaitForLastCallback(geoInfo, currentInstance), item.CpeId);
                    }
                }
        }

        private void GeoRequestBtsWaitForLastCallback(AsyncResponceEventArgs<IUIResponse> geoInfo, ICpeRemote cpe)
        {
            // Progress counts replies received out of the current _cpes count and is posted to the
            // UI thread. For example, 12 units with 3 replies pending report 9 of 12.
            lock (_geoDataLockObject)
            {
                _geoDataRequestCounter--;
                CalculateGeoDataFromBts(geoInfo, cpe);
                Dispatch.BeginOnUiThread(() => OnProgressValueChanged(_cpes.Count - _geoDataRequestCounter));
            }
            // The reply that brings the counter to zero runs the completion action outside the
            // lock.
            if (_geoDataRequestCounter == 0 && _finishGeoCallback != null)
            {
                _finishGeoCallback();
            }
        }

        private void GeoRequestCpeWaitForLastCallback(AsyncResponceEventArgs<IUIResponse> geoInfo, ICpeRemote cpe)
        {
            lock (_geoDataLockObject)
            {
                _geoDataRequestCounter--;
                CalculateGeoDataFromCpe(geoInfo, cpe);
                Dispatch.BeginOnUiThread(() => OnProgressValueChanged(_cpes.Count - _geoDataRequestCounter));
            }
            if (_geoDataRequestCounter == 0 && _finishGeoCallback != null)
            {
                _finishGeoCallback();
            }
        }

        private void RetrieveGeoDataFromBtsCallBack(AsyncResponceEventArgs<IUIResponse> geoInfo, ICpeRemote cpe, ResultCallback<bool> callback)
        {
            // The BTS path reports true whether or not the stored location could be read.
            CalculateGeoDataFromBts(geoInfo, cpe);
            callback(new AsyncResponceEventArgs<bool>(true));
        }

        private void RetrieveGeoDataFromDeviceCallBack(AsyncResponceEventArgs<IUIResponse> geoInfo, IDevice device, ResultCallback<bool> callback)
        {
            CalculateGeoDataFromCpe(geoInfo, device);
            // Reports success only when the reply carries no error, though the coordinates are
            // processed either way.
            callback(new AsyncResponceEventArgs<bool>(geoInfo.Error == null));
        }

        private void CalculateGeoDataFromBts(AsyncResponceEventArgs<IUIResponse> geoInfo, ICpeRemote cpe)
        {
            // An error reply or a null response returns early, before the default-location
            // fallback.
            if (geoInfo.Responce == null || geoInfo.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.SnmpNoError)
            {
                GlobalMethods.Log(string.Format("CpeGeoLocationInHbs received with error CpeId: {0}, Cpe Name {1}", cpe.CpeId, cpe.Name));
                return;
            }
            if (_bts.Results.ContainsKey(MibAttributes.CpeGeoLocationInBts + cpe.CpeId))
            {
                // Expects "latitude,longitude" text under the per-CPE key. Each part is applied
                // only if it parses with invariant culture. For example, "12.5," splits into one
                // entry and sets only the latitude.
                string[] data = _bts.Results[MibAttributes.CpeGeoLocationInBts + cpe.CpeId].Value.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
                if (data.Length > 0)
                {
                    double number;
                    if (Double.TryParse(data[0], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out number))
                    {
                        cpe.GeoInformation.DeviceLatitude = number;
                    }
                    if (data.Length > 1 && Double.TryParse(data[1], NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out number))
                    {
                        cpe.GeoInformation.DeviceLongitude = number;
                    }
                }
            }
            
            // Zero or default coordinates, including those left over after a failed parse, are
            // replaced by a location computed from the BTS.
            if (GeoExtentionMethods.IsZeroGeoCoordinates(cpe) || GeoExtentionMethods.IsDefaultGeoCoordinates(cpe))
            {
                DataHelper.CalcCpeDefaultLocation(cpe);
            }
        }

        private void CalculateGeoDataFromCpe(AsyncResponceEventArgs<IUIResponse> geoInfo, IDevice device)
        {
            // An error here is only logged; the zero/default check below still runs.
            if (geoInfo.Responce != null && geoInfo.Responce.ErrorStatus != GlobalConsts.ErrorStatusSNMP.SnmpNoError)
            {
                GlobalMethods.Log(string.Format("ERROR: GeoInformation received with Error: {0}, CpeId: {1}, CPE Name {2}",
                                          geoInfo.Responce.ErrorStatus,
                                          device is IBts ? "0" : ((ICpe)device).CpeId.ToString(CultureInfo.InvariantCulture),
                                          device.Name));
            }
            if (GeoExtentionMethods.IsZeroGeoCoordinates(device) || GeoExtentionMethods.IsDefaultGeoCoordinates(device))
            {
                if (device is IBts)
                {
                    // For the BTS, the fixed fallback values are written to both the device and
                    // the base position. They are then pushed back to the device as a five-decimal
                    // pair; for example, 1.5 and 2 would be sent as "1.50000,2.00000".
                    device.GeoInformation.DeviceLatitude = 51.47885;
                    device.GeoInformation.DeviceLongitude = 0.0106;
                    device.GeoInformation.BaseLatitude = 51.47885;
                    device.GeoInformation.BaseLongitude = 0.0106;
                    device.SetAttributeData(MibAttributes.GeoLocation, String.Format(CultureInfo.InvariantCulture, "{0:0.00000},{1:0.00000}", device.GeoInformation.DeviceLatitude, device.GeoInformation.DeviceLongitude));
                    device.SetDataRequest(BLConsts.eMPBLInterrupts.FaGetGeoInformation);
                }
                else
                {
                    // A unit gets a computed default location instead of the fixed BTS fallback.
                    DataHelper.CalcCpeDefaultLocation(device as ICpeRemote);
                }
            }
        }
        #endregion

        #region Mobility
        /// <summary>
        /// Recursive collecting of settings per mobility type using types collection
        /// </summary>
        /// <param name="mobilitySettings">Settings corresponding to a types collection</param>
        /// <param name="types">Re-Association Mobility types</param>
        /// <param name="callback">Report, when done</param>
        private void CollectMobilitySettings(MobilitySettings mobilitySettings, List<BLConsts.MobilityTypes> types, Action callback)
        {
            // Takes mobility types from the front of the list and runs one asynchronous pass over
            // all levels for each type. The callback runs after the last type, leaving the
            // caller's list empty.
            if (types.Count == 0)
            {
                callback();
                return;
            }
            BLConsts.MobilityTypes type = types[0];
            types.RemoveAt(0);
            List<ICpeRemote> cpes = Cpes.Where(cpe => cpe.MobilityType == type).ToList();
			// Levels are visited from Low to Ultra, and each result is inserted at index 0. The
			// finished list for each type therefore runs Ultra, High, Medium, Low.
			List<BLConsts.MobilityLevels> levels = new List<BLConsts.MobilityLevels> { BLConsts.MobilityLevels.Low, BLConsts.MobilityLevels.Medium, BLConsts.MobilityLevels.High, BLConsts.MobilityLevels.Ultra };

            CollectLevelsSettings(mobilitySettings, cpes, type, levels, () => CollectMobilitySettings(mobilitySettings, types, callback));
        }

        /// <summary>
        /// Recursive collecting of settings per level using levels collection
        /// </summary>
        /// <param name="mobilitySettings">Settings corresponding to some mobility type and levels corresponding to the levels collection</param>
        /// <param name="cpes">hsus of specific mobility type only</param>
        /// <param name="type">Re-Association Mobility type</param>
        /// <param name="levels">All possible levels</param>
        /// <param name="callback">Report, when done</param>
        private void CollectLevelsSettings(MobilitySettings mobilitySettings, List<ICpeRemote> cpes, BLConsts.MobilityTypes type, List<BLConsts.MobilityLevels> levels, Action callback)
        {
            // For each level that has units, the first such unit serves as the template. Its
            // resources, delay sensitivity, rate, antenna mode and Ethernet data are copied, then
            // its QoS and VLAN configuration are fetched from the BTS in turn. A failed fetch
            // leaves that part null, and the chain goes on. A level with no units gets an entry
            // with Count 0 and no requests.
            if (levels.Count == 0)
            {
                callback();
                return;
            }
            BLConsts.MobilityLevels level = levels[0];
            levels.RemoveAt(0);
            LevelSettings levelSettings = new LevelSettings
            {
                Id = level,
                // number of Hsus of some type per some level
                Count = cpes.Count(cpe => cpe.MobilityLevel == level)
            };
            if (levelSettings.Count > 0)
            {
                // save single Cpe data if any
                ICpeRemote cpeInLevel = cpes.First(cpe => cpe.MobilityLevel == level);
                levelSettings.TimeSlots = cpeInLevel.NumOfResources.DownLink;
                levelSettings.TimeSlotsUL = cpeInLevel.NumOfResources.UpLink;
				levelSettings.DelaySensitivity = cpeInLevel.DelaySensitivity;
				levelSettings.RateIndex = cpeInLevel.AirRate;
                levelSettings.AntennaMode = cpeInLevel.Antenna.AntennaTxMode;
                levelSettings.EthernetData = cpeInLevel.Ethernet as IEthernetCpe;
				_bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetCpeQosConfiguration, qos => 
                {
					if (qos != null && qos.Error == null)
					{
						levelSettings.QosData = qos.Responce.DataObject as IQosCpeData;
					}
					_bts.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetVLANConfiguration, vlan => 
					{
						if (vlan != null && vlan.Error == null)
						{
							levelSettings.VlanData = vlan.Responce.DataObject as IVlanConfig;
						}
						mobilitySettings.MobilityTypeSettings[type].Insert(0, levelSettings);
						CollectLevelsSettings(mobilitySettings, cpes, type, levels, callback);
					}, cpeInLevel.CpeId);
                }, cpeInLevel.CpeId);
            }
            else
            {
                mobilitySettings.MobilityTypeSettings[type].Insert(0, levelSettings);
                CollectLevelsSettings(mobilitySettings, cpes, type, levels, callback);
            }
        }
        /// <summary>
        /// Check Link states to detrmine whether it links as related to mobility profile
        /// </summary>
        /// <param name="state">HSU link state</param>
        /// <returns>true for hsu works as mobile</returns>
        private bool CheckLinkStateToSetMobilityType(int state)
        {
            if (_bts.Support.DynamicBandwidthAllocation)
            {
                // DataLink counts as mobile here only when dynamic bandwidth allocation is
                // supported, the same rule IsCpeShouldAnswer applies.
                return state == (int)BLConsts.eCpeStates.Active || state == (int)BLConsts.eCpeStates.DataLinkRestricted || state == (int)BLConsts.eCpeStates.DataLink;
            }
            return state == (int)BLConsts.eCpeStates.Active || state == (int)BLConsts.eCpeStates.DataLinkRestricted;
        }
        #endregion

        #region Calbacks
        /// <summary>
        /// Occurs when data from BTS updated
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="BtsDataUpdatedEventArgs"/> instance containing the event data.</param>
        private void BtsDataUpdated(object sender, BtsDataUpdatedEventArgs e)
        {
            // Updates are ignored while disconnected. A regular cycle updates the links, notifies
            // monitor listeners and then recomputes the IGMP total. A register-only cycle
            // refreshes the register map. cpe_static answers a queued config read. Any other stage
            // is per-unit data, routed by CPE id.
            if (!IsConnected)
            {
                return;
            }

            switch (e.QueryStage)
            {
				case GlobalConsts.eQueryStages.bts_regular:
					BtsMonitorDataUpdated(e);
                    RaiseMonitorUpdatedEvent();
					UpdateTotalMgNumberOnBts();
					break;

                case GlobalConsts.eQueryStages.bts_register_only:
                    BtsCpesConfigDataUpdated(e);
                    break;

                case GlobalConsts.eQueryStages.cpe_static:
                    CpeConfigDataUpdated(e);
                    break;

				default:
                    UpdateCpeData(e);
                    break;
            }
        }

		private void HbsBitFailedDetectedHandler()
        {
			// Raises the initialized notification without changing IsInitialized.
			OnInitializedInvocator();
        }

        protected override ILocalDeviceMonitorData GenerateCpeDirectMonitorData()
        {
            // The remote-side fields come from the first accessible unit in Link state. If there
            // is none, only the local BTS data is filled.
            ICpeRemote connectedCpe = Cpes.FirstOrDefault(a => a.IsAccessible && a.LinkState == BLConsts.eCpeStates.Link);
            LocalDeviceMonitorData localData = new LocalDeviceMonitorData
            {
                IsBtsLocal = true,
                SectorId = _bts.SectorId,
                LinkState = _bts.Status,
                Frequency = _bts.ChannelManager.Frequency.ToString(),
                CurrentRatio = _bts.AsymmetricConfig.CurrentRatio,
                ChannelBw = _bts.ChannelManager.ChannelBW.ToString(),
                BandDescription = _bts.BandDescription
            };
            localData.LocalData.Location = Bts.Location;
            if (LocalDevice.GeoInformation != null)
            {
                localData.GpsState = LocalDevice.GeoInformation.GpsState;
                localData.Latitude = LocalDevice.GeoInformation.DeviceLatitude;
                localData.Longitude = LocalDevice.GeoInformation.DeviceLongitude;
                localData.Altitude = LocalDevice.GeoInformation.DeviceAltitude;
            }
            if (connectedCpe != null)
            {
                localData.RemoteData.Location = connectedCpe.Location;
                localData.UpdateThroughput(connectedCpe.Throughput);
                localData.UpdateRss(connectedCpe.RssData);
                localData.UpdateTxRx(LocalDevice.TxRxRate as ITxRxRateExtended, connectedCpe.TxRxRate as ITxRxRateExtended);
			}
            return localData;
		}

        /// <summary>
        /// Cpe Data updated
        /// </summary>
        /// <param name="e"></param>
        private void UpdateCpeData(BtsDataUpdatedEventArgs e)
        {
			// Ignored when no unit has the event's CPE id or the event carries no results.
			if (_cpes.Any(a => a.CpeId == e.CpeId) && e.Results != null)
            {
                _cpes.OfType<CCpeManagerRemote>().First(a => a.CpeId == e.CpeId).UpdateDataFromSector(e.QueryStage, e.Results);
            }
        }

        /// <summary>
        /// state machine state is changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // Handles only NoLink. The connection and initialization flags drop, the init timer is
            // killed and cleared, and the empty-cycle counter restarts. With RADIUS authentication
            // active, the user is logged off on the UI thread; otherwise an unreachable trap is
            // added. The finally block raises Disconnected even if that step throws.
            BtsEventID eventID = (BtsEventID)e.EventID;
            if (eventID == BtsEventID.NoLink)
            {
                _changeBandOperationService = null;
                IsConnected = false;
				IsInitialized = false;
                _changeBandOperationService = null;
                _firstMonitorsCounter = 0; // due cpes should be cleared

                KillInitializeDataTimer();
                // Clearing the field is what lets UpdateGlobalCpesList create a fresh timer after
                // reconnecting.
                _initializeDataTimer = null;

                try
                {
                    if (Bts.Support.RadiusAuthenticationSupported && IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive)
                    {
                        Dispatch.BeginOnUiThread(() => IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOff(null));
                    }
                    else
                    {
                        IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(GlobalConsts.WmuxDeviceUnreachable, GlobalConsts.eTrapType.WmuxDeviceUnreachable);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
                finally
                {
					IsConnected = false;
					IsInitialized = false;
                    _changeBandOperationService = null;
					InvokeOnDisconnected(new EventArgs());
				}
			}
        }

		protected override void SettingsPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			base.SettingsPropertyChanged(sender, e);
			// Turning UtilizationToFile on schedules periodic rows only if opening the file with
			// its header succeeds. Turning it off removes the scheduled action before closing the
			// file.
			if (e.PropertyName.Equals("UtilizationToFile"))
            {
                if (m_settings.UtilizationToFile)
                {
                    if (_fileWriterUtilization.OpenFile(m_settings.UtilizationFilePath, GetUtilizationFileHeader(), false))
                    {
                        m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MmUtilizationMonitorToFile), m_settings.MonitorFilePeriod, WeakDelegate.From<object>(ServiceScheduleTimerFired));
                    }
                }
                else
                {
                    m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.MmUtilizationMonitorToFile);
                    _fileWriterUtilization.CloseFile();
                }
            }
        }
        
        #endregion

        #region CPE StateMachine callback

        /// <summary>
        /// state machine state is changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // ResetRegisterConfigData takes the unit out of the register map.
            // UpdateRegisterConfigIndicies points the BTS register read at this unit, queues its
            // id and starts the read. Link asks the BTS for fresh link configuration. Exceptions
            // are logged and swallowed.
            try
            {
                CpeRemoteEventID eventID = (CpeRemoteEventID)e.EventID;
                IPassiveStateMachine stateMachine = sender as IPassiveStateMachine;
                if (stateMachine == null)
                {
                    return;
                }
                CCpeManager cpe = (CCpeManager)stateMachine.Manager;
                switch (eventID)
                {
                    case CpeRemoteEventID.ResetRegisterConfigData:
                        CpeConfigData data = new CpeConfigData { CpeId = cpe.CpeId };
                        UpdateRegisteredCpesList(data, false);
                        break;
                    case CpeRemoteEventID.UpdateRegisterConfigIndicies:
                        _bts.UpdateCpeRegisterConfigIndicies(cpe.CpeId.ToString(CultureInfo.InvariantCulture));
                        // Queued in the order the reads start, because CpeConfigDataUpdated
                        // matches each response to the head of the queue.
                        _cpeIdQueueForResponces.Enqueue(cpe.CpeId);
                        _bts.RetrieveRegisterCpeConfigData();
                        break;
                    case CpeRemoteEventID.Link:
                        GlobalMethods.Log(string.Format("Link On for cpe {0}", cpe.Location));
                        _bts.GetUpdatedLinkConfigIfPossible();
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region ISectorData
        /// <summary>
        /// Gets the BTS.
        /// </summary>
        /// <value>The BTS.</value>
        public IBtsSector Bts
        {
            get { return _bts; }
        }

        /// <summary>
        /// Gets the CPES.
        /// </summary>
        /// <value>The CPES.</value>
		public ObservableCollection<ICpeRemote> Cpes
        {
            // Returns the live collection, so callers see every insertion and removal made by the
            // merge.
            get { return _cpes; }
        }

        /// <summary>
        /// Get location by sender IP Address
        /// </summary>
        /// <param name="ipAddress">IP adress</param>
        /// <param name="ipv6Address">IPv6 adress</param>
        /// <returns>Empty string or real location</returns>
        public override string GetTrapLocation(string ipAddress, string ipv6Address)
        {
            // Matches the BTS first by IPv4 or IPv6 address, then the first unit whose non-empty
            // address equals either argument. With no match, or before the BTS exists, it returns
            // an empty string.
            string returnValue = string.Empty;
            if (_bts == null || _bts.IpParams == null)
            {
                return returnValue;
            }
            if ((!string.IsNullOrEmpty(_bts.IpParams.IPAddress) && _bts.IpParams.IPAddress.Equals(ipAddress)) || (!string.IsNullOrEmpty(_bts.IpParams.IPv6Address) && _bts.IpParams.IPv6Address.Equals(ipv6Address)))
            {
                returnValue = _bts.Location;
            }
            else if (_cpes != null && _cpes.Count > 0)
            {
                string locationTemp = _cpes.Where(a => (!string.IsNullOrEmpty(a.IpParams.IPAddress) && a.IpParams.IPAddress.Equals(ipAddress)) || (!string.IsNullOrEmpty(a.IpParams.IPv6Address) && a.IpParams.IPv6Address.Equals(ipv6Address))).Select(a => a.Location).FirstOrDefault();
                if (locationTemp != null)
                {
                    returnValue = locationTemp;
                }
            }
            return returnValue;
        }

		public List<int> GetMobilityCpeIds(BLConsts.MobilityTypes type, BLConsts.MobilityLevels level)
        {
            // Reads the sector registered in IoC rather than this instance's own collection.
            return IoC.Get<IDataAccess>().Sector.Cpes.Where(cpe => cpe.MobilityLevel == level && cpe.MobilityType == type).Select(mobileCpe => mobileCpe.CpeId).ToList();
        }

        /// <summary>
        /// Order mobility settings per mobility type and per mobility levels
        /// </summary>
        /// <param name="callback">Callback</param>
        public void CollectMobilitySettings(Action<IMobilitySettings> callback)
        {
            // Starts at revision 1 with the BTS versions, then collects Residential and then
            // Mobile settings before handing the result to the callback.
            MobilitySettings mobilitySettings = new MobilitySettings
                {
                    Revision = 1,
                    MajorAgentVersion = _bts.Product.MajorVersion,
                    MinorAgentVersion = _bts.Product.MinorVersion,
                    TargetRelease = _bts.Product.SwVersion,
                    MobilitySettingsVersion = 0
                };
			List<BLConsts.MobilityTypes> types = new List<BLConsts.MobilityTypes> { BLConsts.MobilityTypes.Residential, BLConsts.MobilityTypes.Mobile };
            CollectMobilitySettings(mobilitySettings, types, () => callback(mobilitySettings));
        }

        public IMobilitySettings GetMobilitySettingsFromEncryptedFile(string filename)
        {
            return MobilitySettings.ReadObjectFromEncryptedFile(filename);
        }

        /// <summary>
        /// Order mobility lever settings per mobility type, per mobility level and per user
        /// </summary>
        /// <param name="type">hsu Mobility type</param>
        /// <param name="levels">many types of levels</param>
        /// <param name="excludeIds">Exeption cpes</param>
        /// <param name="callback">Callback</param>
		public void UpdateMobilitySettings(BLConsts.MobilityTypes type, List<BLConsts.MobilityLevels> levels, IList<int> excludeIds, ResultCallback<bool> callback)
        {
			// Handles one level per pass, taking levels from the front of the list. Within a
			// level, the first excluded CPE id supplies the template settings, and the
			// non-excluded ids receive them through SetLevelData. For example, ids 3, 5 and 7 with
			// 5 excluded make 5 the template and 3 and 7 the targets. A level without both a
			// template and a target is skipped.
			if (levels == null || levels.Count == 0)
            {
				callback(new AsyncResponceEventArgs<bool>(true));
                return;
            }
            BLConsts.MobilityLevels level = levels[0];
            levels.RemoveAt(0);
            List<int> newCpes = new List<int>();
            List<ICpeRemote> cpesToCollectFrom = null;
            GetMobilityCpeIds(type, level).ForEach(id =>
            {
				if (!excludeIds.Contains(id))
                {
                    newCpes.Add(id);
                }
                else if (cpesToCollectFrom == null)
                {
                    cpesToCollectFrom = new List<ICpeRemote> { Cpes.First(cpe => cpe.CpeId == id) };
                }
            });
            
            if (cpesToCollectFrom != null && newCpes.Count > 0)
            {
                MobilitySettings mobilitySettings = new MobilitySettings();
                CollectLevelsSettings(mobilitySettings, cpesToCollectFrom, type, new List<BLConsts.MobilityLevels> { level }, () =>
                {
                    if (mobilitySettings.MobilityTypeSettings[type].Count > 0)
                    {
                        ILevelSettings levelSettings = mobilitySettings.MobilityTypeSettings[type].First(a => a.Id == level);
                        _bts.SetLevelData(levelSettings, newCpes, () => UpdateMobilitySettings(type, levels, excludeIds, callback));
                    }
                    else
                    {
                        UpdateMobilitySettings(type, levels, excludeIds, callback);
                    }
                });
            }
            else
            {
				UpdateMobilitySettings(type, levels, excludeIds, callback);
            }
        }

        #endregion
		public override IProgressReporter ChangeBandProgressReporter
		{
			get { return ChangeBandOperationService; }
		}

	    public void GetUtilizationMonitorDiagnosticData(string textDelimiter, ResultCallback<string> callback)
	    {
			const int monitorPeriod = 10;
			int counter = monitorPeriod;
			// Collects a header and up to ten row blocks, one per scheduler tick. On the eleventh
			// tick the action unschedules itself and returns everything. If the desired device
			// list becomes empty, it unschedules without calling back. Rows are added only while
			// the BTS monitor runs.
			string monitorData = GetUtilizationFileHeader() + "\r\n";
			if (!m_service.IsRunning)
		    {
			    callback(new AsyncResponceEventArgs<string>(string.Empty));
		    }
		    m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MmUtilizationTransportElement), m_settings.MonitorFilePeriod, a =>
			    {
				    SchedulerData data = a as SchedulerData;
				    if (data == null || data.ActionName != BLConsts.eMpScheduleActions.MmUtilizationTransportElement)
					    return;
				    if (DiagnosticManagerBase.DesiredCpesList == null || DiagnosticManagerBase.DesiredCpesList.Count < 1)
				    {
					    m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.MmUtilizationTransportElement);
					    return;
				    }
				    if (counter <= 0)
				    {
						m_service.RemoveActionFromScheduler(BLConsts.eMpScheduleActions.MmUtilizationTransportElement);
					    callback(new AsyncResponceEventArgs<string>(monitorData));
				    }
				    else
				    {
					    counter--;
					    if (_bts.UtilizationElement.IsMonitorRunning)
						{
							string utilizationData = GetUtilizationRow(true, textDelimiter);
							if (!string.IsNullOrEmpty(utilizationData))
							{
								monitorData += utilizationData;
							}
					    }
				    }
			    });

	    }

	    public string GetUtilizationDataForFile()
	    {
		    // Returns a comma-separated header and one current row, joined by a newline.
		    var monitorHeader = GetUtilizationFileHeader(",");
		    // utilization line should be single line, readed every monitor period.
		    var monitorData = GetUtilizationRow(false, ",");
		    return string.Format("{0}\n{1}", monitorHeader, monitorData);
	    }

        public void CheckSectorForBandMismatch()
        {
            ((GlobalDataBts)_bts.GlobalData).BandMismatchInSector = false;
            // Clears the flag, then asks each accessible registered unit for its band limits. The
            // flag is set once any reply's min/max frequency differs from the BTS channel manager
            // and is not cleared by later replies.
            int numberOfCpeToAsk = Cpes.Count(cpe=> cpe.IsAccessible && cpe.WorkingMode == CpeWorkingModes.Registered);
            if (numberOfCpeToAsk > 0)
            {
                bool isBandMismatch = false;
                Cpes.ForEach(cpe =>
                    {
                        if (cpe.IsAccessible && cpe.WorkingMode == CpeWorkingModes.Registered)
                        {
                        cpe.GetDataRequest(BLConsts.eMPBLInterrupts.FaGetBandMismatch, ev =>
                            {
                                numberOfCpeToAsk--;
                                if (ev.Responce.DataObject is BandMismatchData)
                                {
									isBandMismatch = isBandMismatch || !ValidateMismatchData(ev.Responce.DataObject as BandMismatchData);
                                }

                                if (isBandMismatch)
                                {
                                    ((GlobalDataBts) _bts.GlobalData).BandMismatchInSector = isBandMismatch;
                                }
                            });
                        }
                    });
            }
        }

        public bool IsSingleHsuEnabled(out string message)
        {
            // Enabled only when the BTS type state is Active, there is at most one unit, no unit
            // is in a linked, disconnected, data-link or RegNotPermitted state, and RADIUS
            // authorization is off. message gathers reasons only for the unit checks and RADIUS,
            // joined by newlines. For example, one unit in Link gives count 1, isAccessible 1, the
            // not-enabled message, and false.
            message = string.Empty;
            int connectedCpeCount = Cpes.Count;
            bool isHsuSingleModeEnabled = Bts.GlobalData.CurrentTypeState == DeviceTypeState.Active;
			int isAccessible = Cpes.Count(cpe => (cpe.LinkState == BLConsts.eCpeStates.Link) || (cpe.LinkState == BLConsts.eCpeStates.LinkRestricted)
														  || (cpe.LinkState == BLConsts.eCpeStates.Disconnected) || (cpe.LinkState == BLConsts.eCpeStates.DataLink)
														  || (cpe.LinkState == BLConsts.eCpeStates.DataLinkRestricted) || (cpe.LinkState == BLConsts.eCpeStates.RegNotPermitted));
			if (connectedCpeCount > 1 || isAccessible == 1)
            {
                message = GlobalResource.SwitchToSingleHsuModeNotEnabled;
            }
            if (_bts.Radius.AuthorizationEnabled)
            {
                message = message.Equals(string.Empty) ? GlobalResource.RadiusPreventHsuSingleMode : message + Environment.NewLine + GlobalResource.RadiusPreventHsuSingleMode;
            }
			return isHsuSingleModeEnabled && (isAccessible == 0) && (connectedCpeCount <= 1) && !_bts.Radius.AuthorizationEnabled;
        }

        public bool IsSectorHasRegisteredAA
        {
			// Only Gen4 sectors can report this; other generations return false.
			get { return Bts.Support.Gen4Supported ? Cpes.Any(a => a.HsuResourceType == BLConsts.HsuResourceTypes.AlwaysAvailable) : false; }
        }

		public bool IsSectorHasRegisteredBE
		{
			// Only Gen4 sectors can report this; other generations return false.
			get { return Bts.Support.Gen4Supported ? Cpes.Any(a => a.HsuResourceType == BLConsts.HsuResourceTypes.BestEffort) : false; }
		}

        private bool ValidateMismatchData(BandMismatchData data)
        {
            // Both the minimum and the maximum frequency must match exactly.
            return _bts.ChannelManager.MinFrequency.Equals(data.MinFreq) && _bts.ChannelManager.MaxFrequency.Equals(data.MaxFreq);
        }

		public override void CollectFixDevicesSettings(Action<IFixDevices> callback)
        {
			FixDevices fixDevicesSettings = new FixDevices();
            // Collects fixed or residential units that are linked, link-restricted, registering or
            // disconnected, and passes them with the BTS to the shared collector.
            List<ICpeRemote> cpes = Cpes.Where(cpe => (GlobalMethods.IsFixedHsu(cpe.MobilityType) || GlobalMethods.IsResidentialHsu(cpe.MobilityType))
                && (cpe.LinkState == BLConsts.eCpeStates.Link || cpe.LinkState == BLConsts.eCpeStates.LinkRestricted 
							|| cpe.LinkState == BLConsts.eCpeStates.RegistrationInProcess || cpe.LinkState == BLConsts.eCpeStates.Disconnected)).ToList();
			CollectFixDeviceSettings(fixDevicesSettings, cpes.Cast<ICpe>().ToList(), Bts, () => callback(fixDevicesSettings));
        }

        public void SetVoIpEnabledForAllHsus(ResultCallback<IUIResponse> callback)
        {
            const string enable = "2"; //PRODUCT - option for enabled, THE VALUE ARE DIFFERENT FOR DISABLED OR NOT SUPPORTED
            List<int> indexes = new List<int>();
            // Targets every registered unit by CPE id. The value is written through the BTS
            // attribute table and sent in a single request.
            Cpes.Where(a => IsRegisteredDevice(a)).ForEach(a => indexes.Add(a.CpeId));
			_bts.SetAttributeData(MibAttributes.QoSConfVoIPSupport, enable, indexes);
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.FaSetsnmpCmDataCmd, callback);
        }

        public void SetFilteringForAllHsus(BLConsts.DhcpPpoeFiltering filteringMode, ResultCallback<IUIResponse> callback)
        {
            // Only registered units that support PPPoE and DHCP filtering are targeted. The two
            // named modes write fixed PPPoE/DHCP pairs. Any other mode writes its own numeric
            // value to the DHCP attribute, with PPPoE at 1.
            List<int> indexes = new List<int>();
            Cpes.Where(a => IsRegisteredDevice(a) && a.Support.PppoeAndDhcpFilteringSupported).ForEach(a => indexes.Add(a.CpeId));

			if (filteringMode == BLConsts.DhcpPpoeFiltering.BlockPppoeOnly)
			{
				_bts.SetAttributeData(MibAttributes.ProtocolFilterPppoe, 1, indexes);
				_bts.SetAttributeData(MibAttributes.ProtocolFilterDhcp, 1, indexes);
			}
			else if (filteringMode == BLConsts.DhcpPpoeFiltering.BlockPppoeReplyToDhcp)
			{
				_bts.SetAttributeData(MibAttributes.ProtocolFilterPppoe, 2, indexes);
				_bts.SetAttributeData(MibAttributes.ProtocolFilterDhcp, 1, indexes);
			}
			else
            {
				_bts.SetAttributeData(MibAttributes.ProtocolFilterPppoe, 1, indexes);
				_bts.SetAttributeData(MibAttributes.ProtocolFilterDhcp, (int)filteringMode, indexes);
            }
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.FaSetsnmpCmDataCmd, callback);
        }

		public override void Init(ICommunicationAdapter snmpAdapter)
		{
            // The first call builds the service, the BTS and both maps. Later calls restart the
            // existing service and re-init the BTS, then start each pending after-reset action on
            // its own thread and clear the list. IsConnected is set first and base.Init runs last.
            IsConnected = true;
            if (m_service == null)
			{
				m_service = new CBLService(snmpAdapter);
				_bts = new CBtsManager(m_service);
				_cpesLink = new ConcurrentDictionary<string, CCpeManagerRemote>();
				_cpesRegistered = new Dictionary<int, CCpeManagerRemote>();
				_bts.Init();
			}
			else
			{
				m_service.StartWork();
				_bts.Init();
				if (AfterResetActions.Count > 0)
				{
					AfterResetActions.ForEach(action =>
						{
							System.Threading.Thread thread = new System.Threading.Thread(action.Invoke);
							thread.Start();
						});
					AfterResetActions.Clear();
				}
			}
			base.Init(snmpAdapter);
		}

		protected override void CheckSettingsActions()
		{
			base.CheckSettingsActions();
			// Reopens the utilization file and schedules periodic rows when utilization logging is
			// already on.
			if (m_settings.UtilizationToFile)
			{
				if (_fileWriterUtilization.OpenFile(m_settings.UtilizationFilePath, GetUtilizationFileHeader(), true))
				{
					m_service.AddActionToScheduler(new SchedulerData(BLConsts.eMpScheduleActions.MmUtilizationMonitorToFile), m_settings.MonitorFilePeriod, WeakDelegate.From<object>(ServiceScheduleTimerFired));
				}
			}
		}

		protected override void ServiceScheduleTimerFired(object data)
		{
			// A utilization tick appends one row while the BTS monitor runs and does nothing
			// otherwise. Write errors are logged. Every other action is handed to the base class.
			var argument = data as SchedulerData;
			if (argument == null)
			{
				ErrorLogger.addToLog("Empty scheduler data.", "m_service_ScheduleTimerFired", LogLevel.Info);
				return;
			}
			BLConsts.eMpScheduleActions action = argument.ActionName;
			if (action == BLConsts.eMpScheduleActions.MmUtilizationMonitorToFile)
			{
				if (!_bts.UtilizationElement.IsMonitorRunning)
				{
					return;
				}
				string utilizationData = GetUtilizationRow(false);
				try
				{
					if (!string.IsNullOrEmpty(utilizationData))
					{
						_fileWriterUtilization.WriteToFile(utilizationData);
                    }
				}
				catch (Exception ex)
				{
					ErrorLogger.addToLog(ex.Message, ex.StackTrace);
				}
			}
			else
			{
				base.ServiceScheduleTimerFired(data);
			}
		}

        #region Diagnostic data

        public override IDiagnosticManager DiagnosticMngr
        {
            // Created on first use and released in Dispose.
            get { return m_diagnosticManager ?? (m_diagnosticManager = new SectorDiagnosticManager()); }
        }

        #endregion

        #region PerfMonitorData
        public override IPerfMonitorManager GetPerfMonitorManager(IDevice device)
        {
            // A null device gives null; every other call builds a new manager over the BTS.
            if (device == null)
            {
                return null;
            }
            return new SectorPerfMonitorManager(Bts, device);
        }
        #endregion

        public override List<string> GetDevicesForSWU()
		{
			// Reads the sector from IoC. It returns the BTS IPv4 address when set, then the IPv4
			// addresses of units in Link, LinkRestricted, RegistrationInProcess or DataLink.
			var returnValue = new List<string>();
			ISector sectorData = IoC.Get<IDataAccess>().Sector;
			IBtsSector btsSector = sectorData.Bts;
			if (btsSector != null && btsSector.IpParams.IPAddress != null)
			{
				returnValue.Add(btsSector.IpParams.IPAddress);
			}
			if (sectorData.Cpes.Count > 0)
			{
				returnValue.AddRange(sectorData.Cpes.Where(cpe => cpe.LinkState == BLConsts.eCpeStates.Link || 
					cpe.LinkState == BLConsts.eCpeStates.LinkRestricted || cpe.LinkState == BLConsts.eCpeStates.RegistrationInProcess || 
					cpe.LinkState == BLConsts.eCpeStates.DataLink).Select(cpe => cpe.IpParams.IPAddress).ToList());
			}
			return returnValue;
		}

        private IChangeBandOperationService ChangeBandOperationService
		{
			get
			{
				// Chosen once per connection and cleared on NoLink. The advanced service is used
				// when the BTS supports Link32.
				return _changeBandOperationService ?? (_changeBandOperationService = _bts.Support.Link32Supported? new AdvancedChangeBandOperationService() 
					: new ChangeBandOperationService());
			}
		}

        public override void GetBands(Action<AsyncResponceEventArgs<IList<IBand>>> resultCallback)
        {
            List<IDevice> items = new List<IDevice> { _bts };
            _cpes.ForEach(items.Add);
            // The callback is posted through an AsyncOperation created on the calling thread, so
            // the result comes back in that thread's synchronization context.
            var operation = AsyncOperationManager.CreateOperation(null);
            ChangeBandOperationService.GetSectorBands(items, bands => 
            {
                operation.Post(state => resultCallback(bands), null);
            });
        }

        public override void UpdateBand(IBand selectedBand, Action<bool> resultCallback)
        {
            List<IDevice> items = new List<IDevice> { _bts };
            _cpes.ForEach(items.Add);
            // The callback is posted through an AsyncOperation created on the calling thread, so
            // the result comes back in that thread's synchronization context.
            var operation = AsyncOperationManager.CreateOperation(null);
            ChangeBandOperationService.UpdateBandConfiguration(items, selectedBand, result => 
            {
                operation.Post(state => resultCallback(result), null);
            });
            
        }

        public override void ChangeBand(IBand selectedBand, Action<AsyncResponceEventArgs<IChangeBandResponse>> resultCallback)
        {
            List<IDevice> items = new List<IDevice> { _bts };
            _cpes.ForEach(items.Add);
			// Taken before the switch, from each unit's current antenna setting.
			List<IDevice> devicesWithAutoReAlignmentEnabled = DevicesWithAutoRealignmentEnabled();

			IChannelManagerCommon common = selectedBand.ChannelManager as IChannelManagerCommon;
			if (common != null)
			{
				//Need to update DAA before switch
				common.UpdateAcsState();
				// After the ACS state is refreshed, realignment on startup is disabled on every
				// supporting unit that has it enabled, followed by a blocking 1200 ms pause on
				// this thread.
				if (common.IsAcsEnabled && devicesWithAutoReAlignmentEnabled.Any())
				{
					devicesWithAutoReAlignmentEnabled.ForEach(cpe =>
						{
							if (cpe.Support.AutoReAlignmentSupported)
							{
								cpe.SetAttributeData(MibAttributes.ReAlignmentOnStartup, DISABLE_REALIGNMENT_ON_STARTUP);
								cpe.SetDataRequest(BLConsts.eMPBLInterrupts.FaSetsnmpInterfaceResetSectorData);
							}
						});
					//this delay need in order to give time for requests to reach the remote stations
					System.Threading.Thread.Sleep(1200);
				}
			}
            var operation = AsyncOperationManager.CreateOperation(null);
            ChangeBandOperationService.ChangeSectorBand(items, selectedBand, result => 
            {
				// On success, the BTS alone is reset when it lacks VLAN support; otherwise all
				// devices are reset. The result is posted back in every case.
				if (result.Error == null)
				{
					if (!_bts.Support.VlanSuppoted)
					{
						ResetDevice(new List<IDevice> { _bts }, null);
					}
					else
					{
						ResetAllDevices();
					}
				}
                operation.Post(state => resultCallback(result), null);
            });
        }

        public override IConfigurationUploadProvider ConfigurationUploadProvider
        {
            get
            {
                return new ConfigurationUploadProvider5K();
            }
        }

        public override void ChangeTarget(string newIpAddress)
        {
            // Retargets the BTS and then every unit to the same new address.
            _bts.ChangeTarget(newIpAddress);
            foreach (ICpeRemote cpe in _cpes)
            {
                ((CMpDeviceBase)cpe).ChangeTarget(newIpAddress);
            }
        }

		public override void ResetAllowableChannels()
		{
			_cpes.ForEach(cpe =>
			              	{
			              		// Only accessible Mobile units have their allowable channels
			              		// reset.
			              		if (cpe.IsAccessible && cpe.MobilityType == BLConsts.MobilityTypes.Mobile)
			              		{
			              			cpe.ResetAllowableChannels();
			              		}
			              	});
		}

		public override List<IDevice> DevicesWithAutoRealignmentEnabled()
		{
			return Cpes.Where(a => a.Antenna.IsReAlignmentOnStartupEnabled).Cast<IDevice>().ToList();
		}

		public override int GetRegisteredCpeIdFromName(string name)
		{
			// Returns 0 when no registered unit has the given name.
			return _cpesRegistered.Values.Any(cpe => (name.Equals(cpe.Name))) ? _cpesRegistered.Values.First(cpe => (name.Equals(cpe.Name))).CpeId : 0;
		}

		public override string GetRegisteredCpeNameFromId(int cpeId)
		{
			// Returns an empty string when the id is not in the register map.
			return _cpesRegistered.Keys.Any(cpeKey => (cpeKey == cpeId)) ? _cpesRegistered.Values.First(cpe => (cpe.CpeId == cpeId)).Name : string.Empty;
		}

        public override List<string> GetHsusSyncEServiceNoSupport()
        {
            List<string> names = new List<string>();
            // Collects the names of registered units that report NeitherIsSupported for SyncE
            // performance.
            if (_cpesRegistered.Values.Any(cpe => (((IEthernetCpe) cpe.Ethernet).SyncEPerformance) == (BLConsts.SyncSrvSyncEPerfStates.NeitherIsSupported)))
			{
				_cpesRegistered.Values.Where(cpe => (((IEthernetCpe)cpe.Ethernet).SyncEPerformance) == (BLConsts.SyncSrvSyncEPerfStates.NeitherIsSupported)).ForEach(cpe => 
			                                                             	{
			                                                             		names.Add(cpe.Name);
			                                                             	});
			}
            return names;
        }

        public override List<string> GetHsus1588ServiceNoSupport()
        {
            List<string> names = new List<string>();
            // Collects the names of registered units that report Error for 1588 TC performance.
            if (_cpesRegistered.Values.Any(cpe => (((IEthernetCpe) cpe.Ethernet).TcPerformance) == (BLConsts.SyncSrv1588TcPerfStates.Error)))
            {
                _cpesRegistered.Values.Where(cpe => (((IEthernetCpe) cpe.Ethernet).TcPerformance) ==
                                                    (BLConsts.SyncSrv1588TcPerfStates.Error)).ForEach(cpe =>
                                                                                                      {
                                                                                                          names.Add(
                                                                                                              cpe.Name);
                                                                                                      });
            }
            return names;
        }

        public override void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack)
		{
			var cpes = IoC.Get<IDataAccess>().Sector.Cpes;
			var ftaCpes = new List<IDevice>();
			// Each serial is looked up among the sector's units, then SiteSurveyMode is set on all
			// of them and one request is sent per unit. Failures are gathered into text. The reply
			// that brings the count to zero calls back on the UI thread with that text, or an
			// empty string.
			listofFtaDevices.ForEach(serial => ftaCpes.Add(cpes.First(a => a.Product.SerialNumber.Equals(serial))));
			int cpesCount = ftaCpes.Count;
			StringBuilder responceSb = new StringBuilder();
			ftaCpes.ForEach(a => a.SetAttributeData(MibAttributes.SiteSurveyMode, 2));
			ftaCpes.ForEach(a => a.SetDataRequest(BLConsts.eMPBLInterrupts.FaSetsnmpCmDataCmd, resp => 
			{
				if (resp.Error != null)
				{
					responceSb.Append(string.Format("{0} - Failed to Enable FTA", a.Product.SerialNumber)).Append(Environment.NewLine);
				}
				if (--cpesCount == 0 && callBack != null)
				{
					Dispatch.OnUiThread(() => 
						callBack(responceSb.Length > 0 ? responceSb.ToString() : string.Empty));
				}
			}));
		}

		public Dictionary<BLConsts.MobilityLevels, int> GetHoRssThresholdPerLevel()
        {
			Dictionary<BLConsts.MobilityLevels, int> thresholds = new Dictionary<BLConsts.MobilityLevels, int>(4);
            // Returns one threshold per level, taken from the first registered Mobile unit found
            // at that level.
            if (_cpesRegistered.Count <= 0)
            {
                return thresholds;
            }
            _cpesRegistered.Values.ForEach(cpe => 
            {
				if (cpe.MobilityType == BLConsts.MobilityTypes.Mobile && !thresholds.ContainsKey(cpe.MobilityLevel))
                {
                    thresholds.Add(cpe.MobilityLevel,cpe.RssData.RssHoMobilityThreshold);
                }
            });
            return thresholds;
        }

		public void SetHoRssThresholdPerLevel(Dictionary<BLConsts.MobilityLevels, int> thresholds)
        {
            // Writes each registered Mobile unit's level threshold into the BTS attribute table by
            // CPE id. No request is sent here.
            if (_cpesRegistered.Count <= 0 || thresholds.Count <= 0)
            {
                return;
            }
            _cpesRegistered.Values.ForEach(cpe => 
            {
				if (cpe.MobilityType == BLConsts.MobilityTypes.Mobile && thresholds.ContainsKey(cpe.MobilityLevel))
                {
                    _bts.SetAttributeData(MibAttributes.HbsRssHoMobilityThreshold, thresholds[cpe.MobilityLevel], cpe.CpeId);
                }
            });
        }

		public override void Dispose()
		{
			// Unhooks events, logs off the BTS, clears both maps, then disposes each unit and
			// clears _cpes, raising CpesCollectionUpdated with null. Diagnostics and file writers
			// are disposed before base.Dispose.
			RemoveEvents();
			if (_bts != null)
			{
				_bts.LogOff();
			}
			if (_cpesLink != null)
			{
				_cpesLink.Clear();
			}
			if (_cpesRegistered != null)
			{
				_cpesRegistered.Clear();
			}
			if (_cpes != null)
			{
				foreach (ICpeRemote item in _cpes)
				{
					((CCpeManagerRemote)item).Dispose();
				}
				_cpes.Clear();
			    if (CpesCollectionUpdated != null)
			    {
                    CpesCollectionUpdated(null);
			    }
			}
			if (m_diagnosticManager != null)
			{
				m_diagnosticManager.Dispose();
				m_diagnosticManager = null;
			}
			if (_fileWriterMonitor != null)
			{
				_fileWriterMonitor.Dispose();
			}
			if (_fileWriterUtilization != null)
			{
				_fileWriterUtilization.Dispose();
            }
			_monitorFileHelper.Dispose();
			base.Dispose();
		}

        private SiteSurveyorElement _siteSurveyor;
        public override ISiteSurveyor SiteSurveyor
        {
            // Created on first use with the BTS as its local device.
            get { return _siteSurveyor ?? (_siteSurveyor = new SiteSurveyorElement {LocalDevice = Bts}); }
        }

        public event Action<double> ProgressValueChanged;

        private void OnProgressValueChanged(double value)
        {
            if (ProgressValueChanged != null)
            {
                // Turns a count into a percentage of _cpes. For example, 3 of 12 gives 25. With no
                // units it reports 0, and nothing is raised when there are no subscribers.
                value = _cpes.Count > 0 ? (value/_cpes.Count)*100 : 0;
                ProgressValueChanged(value);
            }
        }

        public override ILocalDevice LocalDevice
        {
            get { return _bts; }
        }

        public override bool IsAutoReAlignmentSupported(IDevice device)
        {
            // A unit qualifies only when both it and the BTS support auto realignment. Any other
            // device type returns false.
            if (device is IBts)
            {
                return device.Support.AutoReAlignmentSupported;
            }
            if (device is ICpe)
            {
                return (device.Support.AutoReAlignmentSupported && Bts.Support.AutoReAlignmentSupported);
            }
            else
            {
                return false;
            }
        }
    }
}
