/*
 * Drives a utilization screen by mirroring the presenter's CPE children into Items and showing one
 * displayed device's charts for the chosen presentation mode. Init must run first, because it
 * creates Items and the sector element and subscribes to the presenter's ChildrenChanged, to each
 * CPE's state machine and to the BTS state machine. State-machine handlers test Items where they
 * are raised, then pass the actual change to Dispatch.OnUiThread. Dispose undoes these
 * subscriptions and disposes every item and the sector element.
 */
using System;
using System.Collections.Extensions;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.Infra;
using LogoFX.ViewModels;
using Microsoft.Win32;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Utilization;
using IoC = Caliburn.Micro.IoC;
using Timer = System.Timers.Timer;

namespace PelveTro.MainScreen.ViewModels
{
	public class SectorUtilizationViewModel : Model, IHaveHelpId, IDisposable
	{
		#region Commands

		public ICommand StopCommand
		{
			// Stop passes true and Start passes false to UtilizationUpdate, which pauses or
			// resumes the sector element and every listed HSU element; each read of these getters
			// builds a new command.
			get { return ActionCommand.Do(() => UtilizationUpdate(true)); }
		}

		public ICommand StartCommand
		{
			get { return ActionCommand.Do(() => UtilizationUpdate(false)); }
		}

		public ICommand SaveCommand
		{
			get { return ActionCommand.Do(SaveToFile); }
		}

		public ICommand ClearCommand
		{
			get { return ActionCommand.Do(ClearHistoryData); }
		}

		public ICommand SetSectorRelatedDataCommand
		{
			get { return ActionCommand.Do(SetSectorRelatedData); }
		}

		public ICommand SetHsuBasedRelatedDataCommand
		{
			get { return ActionCommand.Do(SetHsuBasedRelatedData); }
		}

		public ICommand SetDeviceAsPresenterCommand
		{
			// Enabled only while a device is selected; copying SelectedDevice into DisplayedDevice
			// must come before SetDeviceAsPresenter, which reads the charts from DisplayedDevice.
			get { return ActionCommand.When(() => SelectedDevice != null).Do(()=>
				{
					DisplayedDevice = SelectedDevice;
					SetDeviceAsPresenter();
				}); }
		}

		public bool ShowAddDeviceRequired
		{
			get 
			{ 
				// Has no backing field, so code that changes DisplayedDevice raises this
				// property's change notification itself.
				return DisplayedDevice == null;
			}
		}

		#endregion

		#region DataBinding

		private object _chartAllocationHistory;
		public object ChartAllocationHistory
		{
			get { return _chartAllocationHistory; }
			set
			{
				_chartAllocationHistory = value;
				NotifyOfPropertyChange(()=>ChartAllocationHistory);
			}
		}

		private string _suUtilizationTitle;
		public string HsuUtilizationTitle
		{
			get { return _suUtilizationTitle; }
			set
			{
				_suUtilizationTitle = value;
				NotifyOfPropertyChange(()=>HsuUtilizationTitle);
			}
		}

		private object _allocationChart;
		public object AllocationChart
		{
			get { return _allocationChart; }
			set
			{
				_allocationChart = value;
				NotifyOfPropertyChange(()=>AllocationChart);
			}
		}

		private CpeUtilizationViews _cpeUtilizationViews;
		public CpeUtilizationViews CurrentPresentationMode
		{
			get { return _cpeUtilizationViews; }
			set
			{
				// Setting the current mode again is ignored; otherwise, when a device is
				// displayed, its charts are swapped to the new mode at once.
				if (_cpeUtilizationViews == value) return;
				_cpeUtilizationViews = value;
				NotifyOfPropertyChange(()=>CurrentPresentationMode);

				if (DisplayedDevice != null)
					SetDeviceAsPresenter();
			}
		}

		private List<CommandViewModel> _presentationViews;
		public IList<CommandViewModel> PresentationViews
		{
			get
			{
				// Each read builds a fresh two-entry list of mode commands, with labels taken from
				// the enum-to-string converter.
				CpeUtilizationViewsEnumToStringConverter converter = new CpeUtilizationViewsEnumToStringConverter();

				List<CommandViewModel> temp = new List<CommandViewModel>()
				{
					new CommandViewModel(SetSectorRelatedDataCommand, (string) converter.Convert(CpeUtilizationViews.SectorRelated, null, null, null)),
					new CommandViewModel(SetHsuBasedRelatedDataCommand, (string) converter.Convert(CpeUtilizationViews.HsuBasedRelated, null, null, null))
				};
				
				_presentationViews = temp;
				
				return _presentationViews;
			}
		}

		public ObservableCollection<HsuUtilizationElementViewModel> Items { get; set; }

		/// <summary>
		/// Only the getters are private, so a view can set these. Setting DisplayedDevice does not
		/// swap charts on its own, so SetDeviceAsPresenter has to follow.
		/// </summary>
		public HsuUtilizationElementViewModel SelectedDevice { private get; set; }
		public HsuUtilizationElementViewModel DisplayedDevice { private get; set; }

		#endregion
		private SelectorPresenterViewModel _presenter;
		private SectorUtilizationElementViewModel _sectorUtilizationElement;

		public SectorUtilizationElementViewModel SectorUtilizationElement
		{
			get { return _sectorUtilizationElement; }
		}
		private IBtsSector _bts;

		#region Ctr

		public SectorUtilizationViewModel()
		{
			// Runs before Init, so DisplayedDevice is still null and only the mode is stored.
			CurrentPresentationMode = CpeUtilizationViews.SectorRelated;
		}

		public void Init(SelectorPresenterViewModel presenter)
		{
			// Items must exist before the current children are added and before any handler can
			// run.
			Items = new ObservableCollection<HsuUtilizationElementViewModel>();
			_presenter = presenter;

			_presenter.Children.ForEach(AddHsuUtilizationElement);

			_presenter.ChildrenChanged += PresenterChildrenChanged;

			_bts = IoC.Get<IDataAccess>().Sector.Bts;
			_sectorUtilizationElement = new SectorUtilizationElementViewModel(_bts.UtilizationElement);

			_bts.StateMachine.TransitionCompleted += BtsStateMachineOnTransitionCompleted;
		}

		private void AddHsuUtilizationElement(IObjectViewModel element)
		{
			// The cast throws if a child is not a CpeViewModel; a child whose model is not an
			// ICpeRemote is skipped without a subscription.
			CpeViewModel cpeViewModel = (CpeViewModel) element;

			ICpeRemote cpe = cpeViewModel.Model as ICpeRemote;

			if (cpe == null)
				return;

			// Only links in OPERATIONAL, DEEP_OPERATIONAL or DEEP_IDLE are listed now, but the
			// subscription below covers every ICpeRemote, so one that later raises CPE_OP_EVENT is
			// added then.
			if (cpe.LinkState == BLConsts.eCpeStates.OPERATIONAL ||
				cpe.LinkState == BLConsts.eCpeStates.DEEP_OPERATIONAL ||
				cpe.LinkState == BLConsts.eCpeStates.DEEP_IDLE)
			{
				AddHsuUtilizationElement(cpe);
			}

			cpe.StateMachine.TransitionCompleted += CpeStateMachineOnTransitionCompleted;
		}

		private void CpeStateMachineOnTransitionCompleted(object sender, TransitionCompletedEventArgs e)
		{
			// The sending state machine's Manager is the CPE. CPE_OP_EVENT adds it only if no item
			// has the same CpeId, CLOSE_IDU_EVENT removes by MAC address, and TO_RESET_EVENT
			// removes by CpeId.
			CpeRemoteEventID eventId = (CpeRemoteEventID) e.EventID;
			ICpeRemote cpe = (ICpeRemote) ((IPassiveStateMachine) sender).Manager;
			switch (eventId)
			{
				case CpeRemoteEventID.CPE_OP_EVENT: //Add new cpe
					if (!Items.Any(a => (a.Model).CpeId == cpe.CpeId))
						Dispatch.OnUiThread(() => AddHsuUtilizationElement(cpe));
					break;
				case CpeRemoteEventID.CLOSE_IDU_EVENT:
					if (!Items.Any(a =>
						(a.Model).Product.MacAddress.Equals(cpe.Product.MacAddress)))
						break;
					Dispatch.OnUiThread(() => RemoveHsuUtilizationElementByMac(cpe));
					break;
				case CpeRemoteEventID.TO_RESET_EVENT: //Remove cpe if exist
				{
					if (Items.Any(a => (a.Model).CpeId == cpe.CpeId))
						Dispatch.OnUiThread(() => RemoveHsuUtilizationElement(cpe));
					break;
				}
			}
		}

		private void BtsStateMachineOnTransitionCompleted(object sender, TransitionCompletedEventArgs e)
		{
			BtsEventID btsEventId = (BtsEventID) e.EventID;
			switch (btsEventId)
			{
				case BtsEventID.RESET:
				{
					
						// A BTS reset drops the displayed device and clears the sector data and
						// both charts, but Items keep their entries.
						Dispatch.OnUiThread(() =>
						{
							DisplayedDevice = null;
							ClearAllData();
						});
					break;
				}
			}
		}

		private void AddHsuUtilizationElement(ICpeRemote cpe)
		{
			Items.Add(new HsuUtilizationElementViewModel(cpe));
		}

		private void RemoveHsuUtilizationElement(IObjectViewModel element)
		{
			CpeViewModel cpeViewModel = (CpeViewModel) element;
			ICpeRemote cpe = cpeViewModel.Model as ICpeRemote;

			if (cpe != null)
			{
				if (cpe.StateMachine != null)
				{
					// Unsubscribing first stops a removed CPE's later events from adding it back.
					cpe.StateMachine.TransitionCompleted -= CpeStateMachineOnTransitionCompleted;
				}

				if (Items.Any(a => a.Model.CpeId == cpe.CpeId))
					RemoveHsuUtilizationElement(cpe);
			}
		}

		private void RemoveHsuUtilizationElement(ICpeRemote cpe)
		{
			// When the removed CPE is the one on show, the charts are cleared and
			// ShowAddDeviceRequired is raised so the view can prompt for a device.
			if (DisplayedDevice != null && DisplayedDevice.Model.CpeId == cpe.CpeId)
			{
				DisplayedDevice = null;
				AllocationChart = null;
				ChartAllocationHistory = null;
				NotifyOfPropertyChange(() => ShowAddDeviceRequired);
			}

			// First throws when no item has this CpeId, which is why callers test with Any before
			// calling.
			Items.Remove(Items.First(a => a.Model.CpeId == cpe.CpeId));
		}

		private void RemoveHsuUtilizationElementByMac(ICpeRemote cpe)
		{
			if (DisplayedDevice != null &&
				((IProduct) DisplayedDevice.Model.Product).MacAddress.Equals(cpe.Product.MacAddress))
			{
				DisplayedDevice = null;
				AllocationChart = null;
				ChartAllocationHistory = null;
				NotifyOfPropertyChange(() => ShowAddDeviceRequired);
			}

			Items.Remove(Items.First(a => (a.Model).Product.MacAddress.Equals(cpe.Product.MacAddress)));
		}

		private void PresenterChildrenChanged(object sender, ChildEventArgs<IObjectViewModel> e)
		{
			switch (e.Action)
			{
				case ChildOperation.Add:
					AddHsuUtilizationElement(e.Item);
					break;
				case ChildOperation.Remove:
					RemoveHsuUtilizationElement(e.Item);
					break;
				default:
					// Any child action other than Add or Remove throws here.
					throw new ArgumentOutOfRangeException();
			}

			NotifyOfPropertyChange(() => ShowAddDeviceRequired);
		}

		#endregion

		internal void UtilizationUpdate(bool pause)
		{
			SectorUtilizationElement.Model.IsPaused = pause;

			// Items is null until Init runs, so it is tested before the loop.
			if (Items != null && Items.Any())
			{
				Items.ForEach(a => a.Model.UtilizationElement.IsPaused = pause);
			}
		}

		private void SetHsuBasedRelatedData()
		{
			CurrentPresentationMode = CpeUtilizationViews.HsuBasedRelated;
		}

		private void SetSectorRelatedData()
		{
			CurrentPresentationMode = CpeUtilizationViews.SectorRelated;
		}

		private void SetDeviceAsPresenter()
		{
			// SectorRelated shows the device's sector-allocation charts, HsuBasedRelated its own
			// allocation charts, and None leaves the current charts bound. Each caller makes sure
			// DisplayedDevice is not null before this runs.
			switch (CurrentPresentationMode)
			{
				case (CpeUtilizationViews.SectorRelated):
					AllocationChart = DisplayedDevice.ChartSectorAllocation;
					ChartAllocationHistory = DisplayedDevice.ChartSectorAllocationHistory;
					break;
				case (CpeUtilizationViews.HsuBasedRelated):
					AllocationChart = DisplayedDevice.ChartAllocation;
					ChartAllocationHistory = DisplayedDevice.ChartAllocationHistory;
					break;
				case (CpeUtilizationViews.None):
					break;

				default:
					ErrorLogger.addToLog("Incompatible value " + CurrentPresentationMode,
						"SectorUtilizationViewModel");
					break;
			}

			NotifyOfPropertyChange(() => ShowAddDeviceRequired);

			UpdateCpeNameInTitle();
		}

		private void UpdateCpeNameInTitle()
		{
			// A displayed device named "Cpe7", for example, gives the title "Cpe7 Utilization".
			HsuUtilizationTitle = DisplayedDevice == null
				? "HSU Utilization"
				: DisplayedDevice.Model.Name + " Utilization";
		}

		private void SaveToFile()
		{
			var saveFile = new SaveFileDialog
			{
				AddExtension = true,
				DefaultExt = "*.csv",
				Filter = "CSV documents (.csv)|*.csv",
				FileName = "UtilizationView",
				InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal),
			};

			var result = saveFile.ShowDialog();
			// ShowDialog returns a nullable bool, so only an explicit true writes; a cancel leaves
			// the file untouched. The sector's export text is written whole, replacing any
			// existing file.
			if (result == true)
			{
				System.IO.File.WriteAllText(saveFile.FileName,IoC.Get<IDataAccess>().Sector.GetUtilizationDataForFile());
			}
		}

		private void ClearHistoryData()
		{
			// Only history is cleared here; the bound charts stay in place, unlike ClearAllData.
			SectorUtilizationElement.Model.ClearHistory();

			if (Items != null && Items.Any())
			{
				Items.ForEach(a => a.Model.UtilizationElement.ClearHistory());
			}

		}

		private void ClearAllData()
		{
			// ClearAll is applied to the sector element only; the HSU elements keep their data.
			SectorUtilizationElement.Model.ClearAll();
			AllocationChart = null;
			ChartAllocationHistory = null;
		}

		public string HelpID
		{
			// The help id is the full runtime type name, such as
			// PelveTro.MainScreen.ViewModels.SectorUtilizationViewModel.
			get { return GetType().ToString(); }
		}

		public void OnLoaded()
		{
			// A one-shot 500 ms delay after loading: the first Elapsed stops the timer, then shows
			// Items[0] if the list is not empty.
			Timer timer = new Timer();
			timer.Interval = 500;
			timer.Elapsed += (sender, args) =>
			{
				timer.Stop();
				timer = null;
				if (Items.Count > 0)
				{
					DisplayedDevice = Items[0];
					SetDeviceAsPresenter();
				}
			};
			timer.Start();
		}

		public void Dispose()
		{
			// Reads _bts without a null test, so Dispose expects Init to have run.
			if (_bts.StateMachine != null)
			{
				_bts.StateMachine.TransitionCompleted -= BtsStateMachineOnTransitionCompleted;
			}

			if (_presenter != null)
			{
				_presenter.ChildrenChanged -= PresenterChildrenChanged;

				// Unsubscribes the CPE of each remaining child; CPEs whose children were removed
				// earlier were unsubscribed at that time.
				_presenter.Children.ForEach(child =>
				{
					ICpeRemote cpe = ((CpeViewModel) child).Model as ICpeRemote;
					if (cpe != null && cpe.StateMachine != null)
					{
						cpe.StateMachine.TransitionCompleted -= CpeStateMachineOnTransitionCompleted;
					}
				});
			}

			// Each item is disposed before the collection is emptied.
			if (Items != null && Items.Count > 0)
			{
				Items.ForEach(a =>
				{
					if (a != null)
					{
						a.Dispose();
					}
				});
				Items.Clear();
			}

			if (SectorUtilizationElement != null)
			{
				SectorUtilizationElement.Dispose();
			}
		}

		#region InnerClasses

		public class CommandViewModel : ObjectViewModel<ICommand>
		{
			private readonly string _name;

			public CommandViewModel(ICommand command, string name)
				: base(command)
			{
				_name = name;
			}

			public override string DisplayName
			{
				// Falls back to the base display name when no name was given.
				get { return _name ?? base.DisplayName; }
			}
		}

		#endregion


		
	}
}
