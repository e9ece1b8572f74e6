/*
 * Backs a device monitor list: it holds the selected devices and exposes the context commands that
 * act on them. Each command getter builds a new ActionCommand that pairs an enabling predicate
 * with an action. The predicates look at the selection count, the selected unit's link state and
 * antenna state, the station status, support flags and read-only-state masks. The actions open
 * dialogs through IWindowManager, open windows through IWindowFactory, send requests to the
 * station, or put tab-separated grid text on the clipboard. The station reference and the settings
 * are fetched from IoC once, but many predicates read the IoC data access again on every
 * evaluation.
 */
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Input;

using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using BraveRo;
using PelveTro.Converters;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.MainScreen.ViewModels
{
	/// <summary>
	/// Subclasses supply the models and a factory that wraps each IDevice in an item view model.
	/// Most members read SelectedItem.Model, so they need a current selection.
	/// </summary>
	public abstract class DeviceMonitorViewModelBase : SelectorViewModel<object, IDevice>, IHaveHelpId
	{
		private bool _isVisible = true;
		private readonly IRuntimeSettings _settings;
		private readonly bool _isReadOnlyModeActivated;
		private string _helpId;
		private readonly IBts _bts;
		/// <summary>
		/// Predicates disable a command when (ReadOnlyModeState &amp; mask) is not zero. For
		/// example, a unit with only the CpeConfiguration bit set blocks Register, because
		/// ALL_READ_ONLY_STATES includes that bit. It does not block LinkSuspend, whose mask leaves
		/// that bit out.
		/// </summary>
		private const eReadOnlyStates ALL_READ_ONLY_STATES = eReadOnlyStates.Reset | eReadOnlyStates.CpeConfiguration | eReadOnlyStates.RadiusConfiguration | eReadOnlyStates.SiteConfiguration;

		/// <summary>
		/// The read-only flag is copied here once, so a later change to the setting does not affect
		/// IsResetAvailable for this instance.
		/// </summary>
		protected DeviceMonitorViewModelBase(IEnumerable models, Func<IDevice, IObjectViewModel<IDevice>> viewModelCreator)
			: base(null, models, viewModelCreator)
		{
			// IsVisible starts true and then follows the selection: it is true while at least one
			// item is selected.
			SelectedItems.CollectionChanged += (a, b) => IsVisible = SelectedItems.Count >= 1;
			_settings = IoC.Get<IRuntimeSettings>();
			_bts = IoC.Get<IDataAccess>().Sector.Bts;
			_isReadOnlyModeActivated = _settings.IsReadOnlyMode;
		}
		#region Properties

		public bool IsVisible
		{
			get { return _isVisible; }
			// Raises the change notification on every set, even when the value is the same.
			set
			{
				_isVisible = value;
				OnPropertyChanged(() => IsVisible);
			}
		}

		/// <summary>
		/// Counts Registered, RegisteredSuspending and RegisteredResuming as registered. A
		/// non-remote model gives false.
		/// </summary>
		public bool LinkStateIsRegisteredOrRegPassive
		{
			get
			{
				var cpe = SelectedItem.Model as ICpeRemote;
				if (cpe == null) return false;
				return cpe.LinkState == BLConsts.eCpeStates.Registered || cpe.LinkState == BLConsts.eCpeStates.RegisteredSuspending || cpe.LinkState == BLConsts.eCpeStates.RegisteredResuming;
			}
		}

		public bool RadiusSupported
		{
			get
			{
				// A null SelectedItems skips this check. Otherwise any count other than one gives
				// false.
				if (SelectedItems != null && SelectedItems.Count != 1) return false;

                return IoC.Get<IDataAccess>().Sector.Bts.Support.RadiusSupported;
			}
		}

		/// <summary>
		/// The selected model is cast to ICpeRemote, so this must only be read while a remote unit
		/// is selected. When BSA mode is supported, BSA must also be On.
		/// </summary>
		public bool AlignmentSupported
		{
			get
			{
				if (SelectedItems != null && SelectedItems.Count != 1) return false;

				var cpe = (ICpeRemote)SelectedItem.Model;
				if (cpe.Support.BsaModeSupported)
				{
					return cpe.GlobalData.BsaOperationMode == BsaOperationModes.On && cpe.Antenna.AntennaAlignmentState != AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_REMOVED && cpe.Antenna.AntennaAlignmentState != AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_UNSPECIFIED;
				}
				else
				{
					return cpe.Antenna.AntennaAlignmentState != AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_REMOVED && cpe.Antenna.AntennaAlignmentState != AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_UNSPECIFIED;
				}
			}
		}

		/// <summary>
		/// The "(Alignment required)" suffix appears only when alignment is supported, the antenna
		/// is not SYNCED and the link is not Registered. Example: an unregistered unit whose
		/// antenna state is ALIGNED gets the suffix.
		/// </summary>
		public string RegistrationCommandTitle
		{
			get
			{
				if (SelectedItem == null || SelectedItems.Count == 0)
				{
					return "Register...";
				}

				var cpe = (ICpeRemote)SelectedItem.Model;
				if (!AlignmentSupported || cpe.Antenna.AntennaAlignmentState == AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_SYNCED || cpe.LinkState == BLConsts.eCpeStates.Registered)
				{
					return "Register...";
				}

				return "Register... (Alignment required)";


			}
		}

		#endregion

		#region Commands

		/// <summary>
		/// Commands are built anew on each read. RequeryOnCollectionChanged re-evaluates When
		/// whenever SelectedItems changes.
		/// </summary>
		public ICommand RegisterCommand
		{
			get
			{
				// Register uses the widest mask: all read-only states plus Registration.
				return ActionCommand.When(() => IsRegisterAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.Registration)).Do(() => Register(SelectedItem.Model)).RequeryOnCollectionChanged(SelectedItems);
			}
		}
		public ICommand ConfigureCommand
		{
			get
			{
				// Configure needs exactly one selected item and does not check its type.
				return ActionCommand.When(() => SelectedItems != null && SelectedItems.Count == 1).Do(() => IoC.Get<IWindowManager>().ShowDialog(new CpeConfigurationViewModel(SelectedItem.Model))).RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand ReplaceCommand
		{
			get
			{
				return ActionCommand.When(() => IsReplaceAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.Registration)).Do(() => IoC.Get<IWindowManager>().ShowDialog(new ReplaceCpeViewModel(SelectedItem.Model as ICpeRemote))).RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand LinkSuspendCommand
		{
			get
			{
				// This mask omits CpeConfiguration and Registration, so those read-only states do
				// not block a link suspend.
				return ActionCommand.When(() => IsLinkSuspendAvailable(eReadOnlyStates.SiteConfiguration | eReadOnlyStates.RadiusConfiguration | eReadOnlyStates.Reset))
					.Do(() => IoC.Get<IWindowManager>().ShowDialog(new LinkSuspendViewModel(_bts, SelectedItem.Model as ICpeRemote)))
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand DeregisterCommand
		{
            get
            {
                // This command sets up no requery on selection changes. Its action passes
                // AsyncResponce as the callback.
                return ActionCommand.When(() => IsDeregisterAvailable(eReadOnlyStates.SiteConfiguration | eReadOnlyStates.RadiusConfiguration | eReadOnlyStates.Reset))
                    .Do(() => DeregisterDevice(SelectedItem.Model as ICpeRemote, AsyncResponce));
            }
		}

		public ICommand ActiveAlarmsCommand
		{
			get
			{
				// The item must also report IsAccessible.
				return ActionCommand
					.When(() => SelectedItems != null && SelectedItems.Count == 1 && SelectedItem.Model.IsAccessible)
					.Do(ShowActiveAlarmsWindow)
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand RecentEventsCommand
		{
			get
			{
				return ActionCommand
					.When(() => SelectedItems != null && SelectedItems.Count == 1 && SelectedItem.Model.IsAccessible)
					.Do(ShowRecentEventsWindow)
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand ChangeBandCommand
		{
			get
			{
				return ActionCommand
					.When(() => SelectedItems != null && SelectedItems.Count > 0)
					.Do(() => { })
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand PerformanceCommand
		{
			get
			{
				return ActionCommand
					.When(IsPerfMonAvailable)
					.Do(ShowPerfMonWindow)
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand EstimateThroughputCommand
		{
			get
			{
				return ActionCommand.When(() => IsEstimateThroughputAvailable(eReadOnlyStates.SiteConfiguration | eReadOnlyStates.RadiusConfiguration | eReadOnlyStates.Reset))
					.Do(EstimateTput)
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		/// <summary>
		/// A Gen4 station refuses a new speed test while any unit in the sector has
		/// Throughput.TxOpMode equal to 2. It shows a message in that case. A non-Gen4 station
		/// opens the older estimate dialog with the plain IDevice.
		/// </summary>
		private void EstimateTput()
		{
			ErrorLogger.addToLog("Open dialog", "Estimate t-put from Bts");

			if (_bts.Support.Gen4Supported)
			{
				if (IoC.Get<IDataAccess>().Sector.Cpes.Any(cpe => cpe.Throughput.TxOpMode == 2))
				{
					MessageBoxViewModel.Show("HBS already under t-put estimation.", GlobalResource.genMsg_estimatedThroughputMenu);
				}
				else
				{
					// The model is cast to ICpe here. The older dialog below takes the model as an
					// IDevice.
					IoC.Get<IWindowManager>().ShowDialog(new SpeedTestViewModel(_bts, (ICpe)SelectedItem.Model));
				}
			}
			else
			{
				IoC.Get<IWindowManager>().ShowDialog(new EstimateTputViewModel(_bts, SelectedItem.Model));
				
			}
		}
		
		public ICommand SpectrumViewCommand
		{
			get
			{
				return ActionCommand
					.When(() => SelectedItems != null && SelectedItems.Count == 1)
					.Do(() => { })
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand ResetCommand
		{
			get
			{
				// The command parameter is ignored. This mask includes CpeConfiguration but not
				// RadiusConfiguration.
				return ActionCommand<object>
					.When(a => IsResetAvailable(eReadOnlyStates.SiteConfiguration | eReadOnlyStates.CpeConfiguration | eReadOnlyStates.Reset))
					.Do(a => ResetSelectedDevices())
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand UpdateServiceCommand
		{
			get
			{
				// The dialog is picked in two steps. First, mobility units and other units go to
				// different dialog families. Then, within each family, Gen4 is chosen over DBA,
				// and DBA over the plain dialog. The non-mobility dialogs are the same ones
				// Register opens.
				return ActionCommand.When(() => IsUpdateServiceAvailable(ALL_READ_ONLY_STATES | eReadOnlyStates.Registration))
					.Do(() =>
					{
						if (!(SelectedItem.Model is ICpeRemote)) return;

						var cpe = ((ICpeRemote)SelectedItem.Model);
						if (!cpe.IsMobilityDevice)
						{
							if (_bts.Support.Gen4Supported)
							{
								IoC.Get<IWindowManager>().ShowDialog(new RegisterGen4CpeViewModel(cpe));
							}
							else
							{
								if (_bts.Support.DynamicBandwidthAllocation)
								{
									IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeDbaViewModel(cpe));
								}
								else
								{
									IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeViewModel(cpe));
								}
							}
						}
						else
						{
							if (_bts.Support.Gen4Supported)
							{
								IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceGen4ViewModel(cpe));
							}
							else
							{
								if (_bts.Support.DynamicBandwidthAllocation)
								{
									IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceDbaViewModel(cpe));
								}
								else
								{
									IoC.Get<IWindowManager>().ShowDialog(new UpdateMobilityServiceViewModel(cpe));
								}
							}
						}
					})
					.RequeryOnCollectionChanged(SelectedItems);
			}
		}

		public ICommand CopyDataGridToClipBoardCommand
		{
			get
			{
				// Copying has no enabling condition.
				return ActionCommand.Do(SetClipboardData);
			}
		}

		public ICommand AlignAntennaBeamsCommand
		{
			get
			{
				return ActionCommand
					.When(() => IsAlignAntennaBeamsAvailable(ALL_READ_ONLY_STATES))
					.Do(ShowAlignAntennaBeams);
			}
		}

		public ICommand AuthorizationNowCommand
		{
			get
			{
				return ActionCommand
					.When(() => AuthorizationNowAvailable(ALL_READ_ONLY_STATES))
					.Do(SendAuthorizationNowRequest);
			}
		}

		#endregion

		#region Validations

		/// <summary>
		/// Also requires a positive CpeId, so a unit with CpeId 0 cannot open performance
		/// monitoring.
		/// </summary>
		private bool IsPerfMonAvailable()
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			return SelectedItems != null && SelectedItems.Count == 1 && (SelectedItem.Model as ICpeRemote).CpeId > 0;
		}

		/// <summary>
		/// With more than one item selected, Reset is enabled without checking access or read-only
		/// state. For example, two selected items, one of them inaccessible, still enable it. A
		/// single item must be accessible and clear of the mask.
		/// </summary>
		private bool IsResetAvailable(eReadOnlyStates st)
		{
			if (_isReadOnlyModeActivated) return false;

			return SelectedItems != null && (SelectedItems.Count > 1 || (SelectedItems.Count == 1 && SelectedItem.Model.IsAccessible && (SelectedItem.Model.ReadOnlyModeState & st) == 0));
		}

		private bool IsLinkSuspendAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			// Link suspend is offered only for an Unregistered unit.
			return SelectedItems != null && SelectedItems.Count == 1 && (SelectedItem.Model as ICpeRemote).LinkState == BLConsts.eCpeStates.Unregistered && ((SelectedItem.Model.ReadOnlyModeState & st) == 0);
		}

		private bool IsUpdateServiceAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			ICpeRemote cpe = ((SelectedItem.Model) as ICpeRemote);

			// Mobility units are also accepted while Disconnected. Every other unit must be
			// registered, suspending or resuming.
			if (SelectedItems != null && SelectedItems.Count == 1 && (LinkStateIsRegisteredOrRegPassive || (cpe.LinkState == BLConsts.eCpeStates.Disconnected && cpe.IsMobilityDevice)))
			{
				// Even when the link state fits, these block the command: a station that is not
				// transceiving, a residential HSU mobility type, or a station of type HCT.
				if (!BtsTranceiving || GlobalMethods.IsResidentialHsu(cpe.MobilityTypeInCpe) || IoC.Get<IDataAccess>().Sector.Bts.HbsType == HbsOperationType.HCT)
				{
					return false;
				}

				return (cpe.ReadOnlyModeState & st) == 0;
			}

			return false;
		}

		private bool IsEstimateThroughputAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			return SelectedItems != null && SelectedItems.Count == 1 && LinkStateIsRegisteredOrRegPassive && ((SelectedItem.Model.ReadOnlyModeState & st) == 0);
		}

		private bool IsDeregisterAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			return SelectedItems != null && SelectedItems.Count == 1 && CheckLinkStateFoDeregister(SelectedItem.Model as ICpeRemote) && BtsTranceiving && ((SelectedItem.Model.ReadOnlyModeState & st) == 0);
		}

		/// <summary>
		/// A replace needs a Disconnected unit, a transceiving station with VLAN support, and
		/// RADIUS authorization off. Nomadic and Mobile units are excluded.
		/// </summary>
		private bool IsReplaceAvailable(eReadOnlyStates st)
		{
			if (SelectedItems.Count != 1) return false;

			ICpeRemote cpe = SelectedItem.Model as ICpeRemote;
			if (cpe == null) return false;
			return cpe.LinkState == BLConsts.eCpeStates.Disconnected && BtsTranceiving && _bts.Support.VlanSuppoted && !IoC.Get<IDataAccess>().Sector.Bts.Radius.AuthorizationEnabled && cpe.MobilityType != BLConsts.MobilityTypes.Nomadic && cpe.MobilityType != BLConsts.MobilityTypes.Mobile && (SelectedItem.Model.ReadOnlyModeState & st) == 0;
		}

		/// <summary>
		/// Each evaluation raises the title change, so the menu text refreshes whenever the command
		/// is requeried. The alignment state is read before the selection count is checked.
		/// </summary>
		private bool IsRegisterAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null || !(SelectedItem.Model is ICpeRemote)) return false;

			var cpe = SelectedItem.Model as ICpeRemote;
			var al = cpe.Antenna.AntennaAlignmentState;

			NotifyOfPropertyChange(() => RegistrationCommandTitle);

			// When RADIUS authorization is active on a sector station, registration from here is
			// blocked entirely, whatever the unit's state.
			if (_bts is IBtsSector
				&&
				(_bts.Support.RadiusSupported
				&& (_bts as IBtsSector).Radius.AuthorizationEnabled)
				)
				return false;

			if (SelectedItems != null && SelectedItems.Count == 1 && ((SelectedItem.Model as ICpeRemote).LinkState == BLConsts.eCpeStates.Unregistered && BtsTranceiving))
			{
				// These four antenna states count as ready. Any other state, such as REMOVED,
				// leaves Register disabled.
				if ((al == AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_ALIGNED || al == AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_PASSIVE || al == AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_SYNCED || al == AntennaAlignment.DeviceAlignmentStatuses.TOP_LED_SBT_ANT_STATE_UNSPECIFIED) && ((SelectedItem.Model.ReadOnlyModeState & st) == 0))
				{
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// The selection count is not checked; only SelectedItem is used. The station must be a
		/// sector with authorization enabled, and mobility units are excluded.
		/// </summary>
		private bool AuthorizationNowAvailable(eReadOnlyStates st)
		{
			if (SelectedItem == null) return false;
			var cpe = SelectedItem.Model as ICpeRemote;
			if (cpe == null) return false;

			return BtsTranceiving && _bts is IBtsSector && (_bts as IBtsSector).Radius.AuthorizationEnabled
				&& !cpe.IsMobilityDevice && ((cpe.ReadOnlyModeState & st) == 0);
		}

		/// <summary>
		/// Keeps remote units that are not Disconnected, plus stations, and drops everything else.
		/// The list can therefore be empty even when items are selected.
		/// </summary>
		private List<IDevice> GetSelectedDevices()
		{
			var devicesList = new List<IDevice>(SelectedItems.Count);

			devicesList.AddRange(SelectedItems.Select(dvm => dvm.Model).Where(d => ((d is ICpeRemote) && (d as ICpeRemote).LinkState != BLConsts.eCpeStates.Disconnected) || d is IBts));

			return devicesList;

		}

		/// <summary>
		/// The station counts as transceiving only while CpeServing or CpeSearching. The status is
		/// read fresh on every use.
		/// </summary>
		private bool BtsTranceiving
		{
			get
			{
				var status = IoC.Get<IDataAccess>().Sector.Bts.Status;
				return status == BLConsts.eBtsStates.CpeServing || status == BLConsts.eBtsStates.CpeSearching;
			}
		}
		#endregion

		#region Private Methods

		private void ShowPerfMonWindow()
		{
			if (SelectedItem.Model.Support.PmSupported)
			{
				IoC.Get<IWindowFactory>().CreateOrShowWindow<PerformanceViewModel>(SelectedItem.Model);
			}
			else
			{
				MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName);
			}
		}

		private void ShowActiveAlarmsWindow()
		{
			// The Active Alarms window is gated by the model's VLAN support flag. Models without
			// it get a "not supported" message.
			if (SelectedItem.Model.Support.VlanSuppoted)
			{
				IoC.Get<IWindowFactory>().CreateOrShowWindow<ActiveAlarmsViewModel>(SelectedItem.Model);
			}
			else
			{
				MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, _settings.ManagerName);
			}
		}

		private void ShowRecentEventsWindow()
		{
			IoC.Get<IWindowFactory>().CreateOrShowWindow<RecentEventsViewModel>(SelectedItem.Model);
		}

		/// <summary>
		/// An index of -1 builds the station row; any other index reads that SelectedItems entry.
		/// Each branch adds 22 entries in the same order, so every copied line has 22 fields. The
		/// two resource keys follow the station's Gen4 flag in the header and the unit's flag in
		/// unit rows. Only values are copied from unit rows.
		/// </summary>
		private Dictionary<string, string> GetDataGridRowData(int rowIndex)
		{
			Dictionary<string, string> data = new Dictionary<string, string>();
			if (rowIndex == -1)
			{
				//header
				var bts = _bts;
				data.Add("Name", bts.Name);
				data.Add("IP Address", bts.IpParams.IPAddress);
				data.Add("IPv6 Address", bts.IpParams.IPv6Address);
				// Converters are created directly, outside WPF binding. They receive null for the
				// target type and culture.
				data.Add("State", (new BtsStateEnumConverter().Convert(bts.Status, null, null, null)).ToString());
				data.Add("Location", bts.Location);
				data.Add("RSS HBS [dBm]", string.Empty);
				data.Add("RSS HSU [dBm]", string.Empty);
				data.Add("Tput HBS [Mbps]", string.Empty);
				data.Add("Tput HSU [Mbps]", string.Empty);
				data.Add("Peak Tput DL [Mbps]", string.Empty);
				data.Add("Peak Tput UL [Mbps]", string.Empty);
				data.Add("Type", string.Empty);
				data.Add("Level", string.Empty);
				data.Add("Rx Rate [Mbps]", bts.TxRxRate.RxRateBytes);
				data.Add("Tx Rate [Mbps]", bts.TxRxRate.TxRateBytes);
				data.Add("Rx Rate [Fps]", bts.TxRxRate.RxRateFrames);
				data.Add("Tx Rate [Fps]", bts.TxRxRate.TxRateFrames);
				data.Add("Range [km]", string.Empty);
				if (bts.Support.Gen4Supported)
				{
					data.Add("Resources DL [%]", string.Empty);
					data.Add("Resources UL [%]", string.Empty);
				}
				else
				{
					data.Add("Time Slots DL", string.Empty);
					data.Add("Time Slots UL", string.Empty);
				}
				data.Add("Aggregated Capacity [Mbps]", bts.Product.AggregateCapacity);
				data.Add("Serial Number", bts.Product.SerialNumber);
			}
			else
			{
				// rowIndex indexes SelectedItems, not the full device list, and the item at it
				// is cast as a remote unit.
				var cpe = ((ICpeRemote)SelectedItems[rowIndex].Model);
				data.Add("Name", cpe.Name);
				data.Add("IP Address", cpe.IpParams.IPAddress);
				data.Add("IPv6 Address", cpe.IpParams.IPv6Address);
				// The displayed state combines the link state with the working mode.
				data.Add("State", (string)(new CpeStateEnumConverter().Convert(new object[] { cpe.LinkState, cpe.WorkingMode }, null, null, null)));
				data.Add("Location", cpe.Location);
				data.Add("RSS HBS [dBm]", (new RSSIValueConverter().Convert(new object[] { cpe.RssData.RssBts, "-95" }, null, null, null)).ToString());
				data.Add("RSS HSU [dBm]", (new RSSIValueConverter().Convert(new object[] { cpe.RssData.RssCpe, "-95" }, null, null, null)).ToString());
				// Throughput text depends on the link state, the working mode and the resource
				// type. "Evaluating" is passed as the converter parameter. The peak columns leave
				// out the resource type.
				data.Add("Tput HBS [Mbps]", (new ThroughputValueConverter().Convert(new object[] { cpe.Throughput.LimitedDLThroughput, cpe.LinkState, cpe.WorkingMode, cpe.HsuResourceType }, null, "Evaluating", null)).ToString());
				data.Add("Tput HSU [Mbps]", (new ThroughputValueConverter().Convert(new object[] { cpe.Throughput.LimitedULThroughput, cpe.LinkState, cpe.WorkingMode, cpe.HsuResourceType }, null, "Evaluating", null)).ToString());
				data.Add("Peak Tput DL [Mbps]", (new ThroughputValueConverter().Convert(new object[] { cpe.Throughput.LimitedPeakDLThroughput, cpe.LinkState, cpe.WorkingMode }, null, "Evaluating", null)).ToString());
				data.Add("Peak Tput UL [Mbps]", (new ThroughputValueConverter().Convert(new object[] { cpe.Throughput.LimitedPeakULThroughput, cpe.LinkState, cpe.WorkingMode }, null, "Evaluating", null)).ToString());
				// Type and Level stay blank for units without mobility support, so the column
				// count does not change.
				if (cpe.Support.MobilitySupported)
				{
					data.Add("Type", cpe.MobilityType.ToString());
					data.Add("Level", cpe.MobilityLevel.ToString());
				}
				else
				{
					data.Add("Type", string.Empty);
					data.Add("Level", string.Empty);
				}
				data.Add("Rx Rate [Mbps]", cpe.TxRxRate.RxRateBytes);
				data.Add("Tx Rate [Mbps]", cpe.TxRxRate.TxRateBytes);
				data.Add("Rx Rate [Fps]", cpe.TxRxRate.RxRateFrames);
				data.Add("Tx Rate [Fps]", cpe.TxRxRate.TxRateFrames);
				data.Add("Range [km]", (new RangeConverter().Convert(cpe.Range, null, "Km", null)).ToString());
				if (cpe.Support.Gen4Supported)
				{
					data.Add("Resources DL [%]", (cpe.NumOfResources.DownLink).ToString());
					data.Add("Resources UL [%]", (cpe.NumOfResources.UpLink).ToString());
				}
				else
				{
					data.Add("Time Slots DL", (cpe.NumOfResources.DownLink).ToString());
					data.Add("Time Slots UL", (cpe.NumOfResources.UpLink).ToString());
				}
				data.Add("Aggregated Capacity [Mbps]", cpe.Product.AggregateCapacity);
				data.Add("Serial Number", cpe.Product.SerialNumber);
			}
			return data;
		}
		/// <summary>
		/// Joins the row's values with tabs and cuts off the trailing tab. Example: values "a" and
		/// "b" give "a\tb\t", which becomes "a\tb". The row always has entries, so the cut never
		/// gets a negative length.
		/// </summary>
		private string GetDataGridRowString(int rowIndex)
		{
			var s = new StringBuilder();
			Dictionary<string, string> data = GetDataGridRowData(rowIndex);
			foreach (var item in data.Keys)
			{
				s.Append(data[item] + "\t");
			}
			return s.ToString().Substring(0, s.Length - 1);
		}
		public void SetClipboardData()
		{
			var csv = new StringBuilder();
			var valuess = new StringBuilder();

			// Tab-separated text. The first line holds the column names, the second the station
			// values, then one line per selected remote unit. With three units selected, that gives five
			// lines.
			var data = GetDataGridRowData(-1);

			StringBuilder h = new StringBuilder();
			foreach (var item in data.Keys)
			{
				// Keys go to the header line and values to the station line, so both follow the
				// same key order.
				h.Append(item + "\t");
				valuess.Append(data[item] + "\t");
			}
			csv.AppendLine(h.ToString().Substring(0, h.Length - 1));
			csv.AppendLine(valuess.ToString().Substring(0, valuess.Length - 1));
			// The loop index is the SelectedItems index that GetDataGridRowData expects.
			// Non-remote items are skipped, so the text has two lines plus one per selected remote
			// unit.
			for (int i = 0; i < SelectedItems.Count; i++)
			{
				if (!(SelectedItems[i].Model is ICpeRemote)) continue;
				csv.AppendLine(GetDataGridRowString(i));
			}
			// The clipboard is cleared before the whole text is set in a single call.
			Clipboard.Clear();
			Clipboard.SetText(csv.ToString());
		}

		#endregion

		/// <summary>
		/// Shows a failure message when the result is null or carries an error, and traces the
		/// exception only when the arguments exist. A successful result causes no action.
		/// </summary>
		private void AsyncResponce(AsyncResponceEventArgs<IUIResponse> e)
		{
			const string title = "Deregister CPE";

			if (e == null || e.Error != null)
			{
				MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, title);

				if (e != null)
					Trace.WriteLine("ERROR: Callback received with an Error. " + e.Error.Exception);

				return;
			}
		}

		/// <summary>
		/// Nothing is sent unless the user answers Yes. Disconnected units in the selection are
		/// dropped before the reset request.
		/// </summary>
		private void ResetSelectedDevices()
		{
			if (MessageBoxViewModel.Show(GlobalResource.genMsgResetConfirmation, _settings.ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
			{
				IoC.Get<IDataAccess>().Sector.ResetDevice(GetSelectedDevices());
			}
		}

		/// <summary>
		/// Checks run in this order: link capacity, then sector resources for the station
		/// generation, then antenna type. The first check that fails shows its message and ends the
		/// method.
		/// </summary>
		private void Register(IDevice device)
		{
			if (!(device is ICpeRemote)) return;

			var topology = IoC.Get<IDataAccess>().Sector;

			// Counts the units that occupy a link according to CheckLinkState. Example: with
			// MaxNumOfLinks 16 and exactly 16 such units, registration stops here.
			if (topology.Cpes.Count(CheckLinkState) == topology.Bts.MaxNumOfLinks)
			{
				MessageBoxViewModel.Show(GlobalResource.registrationOverLimitation, "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Information);
				return;
			}

			if (_bts is IBtsSector)
			{
				var btsSector = _bts as IBtsSector;
				if (btsSector.Support.Gen4Supported)
				{
					// On Gen4, registration is refused only when the downlink ratio is 100 and no
					// best-effort HSU slots remain.
					if (btsSector.BeRatio.DownlinkPercentage == 100 && btsSector.MaxAvailableBeHsus == 0)
					{
						MessageBoxViewModel.Show(GlobalResource.NoBeResourcesAvailable, "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Information);
						return;
					}
				}
				else
				{
					// DBA needs at least one resource in each direction. Without DBA, only the
					// downlink is checked: it needs two with Link32 support and one without.
					if (_bts.Support.DynamicBandwidthAllocation)
					{
						if (btsSector.NumOfResources.DownLink < 1 || btsSector.NumOfResources.UpLink < 1)
						{
							MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots, "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Information);
							return;
						}
					}
					else
					{
						if (topology.Bts.Support.Link32Supported)
						{
							if (btsSector.NumOfResources.DownLink < 2)
							{
								MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots, "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Information);
								return;
							}
						}
						else
						{
							if (btsSector.NumOfResources.DownLink < 1)
							{
								MessageBoxViewModel.Show(GlobalResource.RegistrationNotEnoughTimeslots, "HSU Registration", MessageBoxButton.OK, MessageBoxImage.Information);
								return;
							}
						}
					}
				}
			}

			// A predefined antenna type opens the antenna configuration dialog instead of a
			// registration dialog. The dialogs below take SelectedItem.Model rather than the
			// device argument.
			if (((IHaveAntenna)device).Antenna.AntennaType == GlobalConsts.eAntennaType.ePredefined)
			{
				IoC.Get<IWindowManager>().ShowDialog(new ConfigureAntennaTypeViewModel(SelectedItem.Model as ICpeRemote));
			}
			else
			{
				if (_bts.Support.Gen4Supported)
				{
					IoC.Get<IWindowManager>().ShowDialog(new RegisterGen4CpeViewModel(SelectedItem.Model as ICpeRemote));
				}
				else
				{
					if (_bts.Support.DynamicBandwidthAllocation)
					{
						IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeDbaViewModel(SelectedItem.Model as ICpeRemote));
					}
					else
					{
						IoC.Get<IWindowManager>().ShowDialog(new RegisterCpeViewModel(SelectedItem.Model as ICpeRemote));
					}
				}
			}
		}

		/// <summary>
		/// Decides which units take up a link for the capacity check. Unregistered and Suspended
		/// never do; with DBA, NoConnectivity does not either.
		/// </summary>
		private bool CheckLinkState(ICpeRemote cpe)
		{
			if (IoC.Get<IDataAccess>().Sector.Bts.Support.DynamicBandwidthAllocation)
			{
				return cpe.LinkState != BLConsts.eCpeStates.Unregistered && cpe.LinkState != BLConsts.eCpeStates.Suspended && !(cpe.LinkState == BLConsts.eCpeStates.NoConnectivity);
			}

			return cpe.LinkState != BLConsts.eCpeStates.Unregistered && !(cpe.LinkState == BLConsts.eCpeStates.Suspended);
		}

		/// <summary>
		/// Deregistration is allowed from any state except Unregistered and PreRegistered. With
		/// DBA, NoConnectivity is also excluded.
		/// </summary>
		private bool CheckLinkStateFoDeregister(ICpeRemote cpe)
		{
			if (IoC.Get<IDataAccess>().Sector.Bts.Support.DynamicBandwidthAllocation)
			{
				return cpe.LinkState != BLConsts.eCpeStates.Unregistered && cpe.LinkState != BLConsts.eCpeStates.PreRegistered && !(cpe.LinkState == BLConsts.eCpeStates.NoConnectivity);
			}
			else
				return cpe.LinkState != BLConsts.eCpeStates.Unregistered && !(cpe.LinkState == BLConsts.eCpeStates.PreRegistered);
		}

		/// <summary>
		/// Checks run in order: a single selection, a remote unit, the read-only mask,
		/// AlignAntennaBeams support, then BSA mode On when supported. After that, resource counts
		/// and link state are checked.
		/// </summary>
		private bool IsAlignAntennaBeamsAvailable(eReadOnlyStates state)
		{
			if (SelectedItems != null && SelectedItems.Count != 1)
			{
				return false;
			}

			var cpe = SelectedItem.Model as ICpeRemote;
			if (cpe == null)
			{
				return false;
			}
			if ((SelectedItem.Model.ReadOnlyModeState & state) != 0)
			{
				return false;
			}
			// Support is cast to ISupportCpe to reach the AlignAntennaBeams flag.
			if (!((ISupportCpe)cpe.Support).AlignAntennaBeamsSupported)
			{
				return false;
			}
			else
			{
				if (cpe.Support.BsaModeSupported && cpe.GlobalData.BsaOperationMode != BsaOperationModes.On)
				{
					return false;
				}
				if (cpe.LinkState == BLConsts.eCpeStates.Registered)
				{
					// A Registered unit needs more than 10 resources in both directions. Example:
					// DownLink 10 and UpLink 20 gives false.
					if (cpe.NumOfResources.DownLink <= 10 || cpe.NumOfResources.UpLink <= 10)
					{
						return false;
					}
				}

				// With auto re-alignment, registered, suspending and resuming links qualify as
				// well as unregistered ones. Without it, only Unregistered qualifies.
				if (cpe.Support.AutoReAlignmentSupported)
					return cpe.LinkState == BLConsts.eCpeStates.Unregistered || cpe.LinkState == BLConsts.eCpeStates.Registered || cpe.LinkState == BLConsts.eCpeStates.RegisteredSuspending || cpe.LinkState == BLConsts.eCpeStates.RegisteredResuming;
				else
					return (cpe.LinkState == BLConsts.eCpeStates.Unregistered);
			}
		}

		private void ShowAlignAntennaBeams()
		{
			IoC.Get<IWindowManager>().ShowDialog(new AlignAntennaBeamsViewModel((ICpeRemote)SelectedItem.Model));
		}

		/// <summary>
		/// The command text is stored on the station first and the request is issued second.
		/// SetOperation uses the same two steps with CPE_OPERATION. A null MAC address is sent as
		/// an empty string.
		/// </summary>
		private void SendAuthorizationNowRequest()
		{
			BLConsts.CpeOperationCmd cmd = new BLConsts.CpeOperationCmd()
			{
				Operation = GlobalConsts.CpeOperation.eCauseAuthenticNow,
				MacAddress = SelectedItem.Model.Product.MacAddress ?? string.Empty
			};

			_bts.SetAttributeData(WmuxDALIntefaces.MibAttributes.ServiceCommandStr, cmd.ToString());

			_bts.SetDataRequest(BLConsts.eMPBLInterrupts.RADIUS_CPE_OPERATION, ConfirmationCallBack);
		}

		/// <summary>
		/// On a null result or an error, the failure message is shown through Dispatch.OnUiThread
		/// rather than on the callback's thread.
		/// </summary>
		private void ConfirmationCallBack(AsyncResponceEventArgs<IUIResponse> e)
		{
			if (e == null || e.Error != null)
			{
				System.Windows.Threading.Dispatch.OnUiThread(() =>  MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, "Internal Error"));
			}
		}

		/// <summary>
		/// An already unregistered unit gets a message and no dialog. Otherwise the dialog is built
		/// from SelectedItem.Model and the cached station, not from the cpe argument.
		/// </summary>
		internal void DeregisterDevice(ICpeRemote cpe, ResultCallback<IUIResponse> callback)
		{
			const string title = "Deregister HSU";

			var bts = IoC.Get<IDataAccess>().Sector.Bts;

			if (cpe.LinkState == BLConsts.eCpeStates.Unregistered)
			{
				MessageBoxViewModel.Show("HSU already unregistered.", title);
				return;
			}

			var dvm = new DeregisterWithSuspendDialogViewModel(_bts, (SelectedItem.Model as ICpeRemote));

			IoC.Get<IWindowManager>().ShowDialog(dvm);
		}

		/// <summary>
		/// A static helper: it stores the command string on the given station, then issues
		/// CPE_OPERATION with the caller's callback.
		/// </summary>
		internal static void SetOperation(IBts bts, ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd)
		{
			bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
			bts.SetDataRequest(BLConsts.eMPBLInterrupts.CPE_OPERATION, callback);
		}

		#region IHaveHelpId Members

		public string HelpID
		{
			get
			{
				// With no explicit ID, falls back to the runtime type's full name plus "Card", for
				// example "PelveTro.MainScreen.ViewModels.SomeMonitorCard".
				if (string.IsNullOrEmpty(_helpId))
					return GetType() + "Card";
				else
					return _helpId;
			}
			internal set { _helpId = value; }
		}
		#endregion
	}


}
