using Consts = WmuxCommonCS.BLConsts;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Input;
using LogoFX.Async;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo;
using BraveRo.Dialogs.ViewModels;
using LogoFX.ViewModels;
using System.Windows.Threading;
using LogoFX.Infra;


namespace PelveTro.Dialogs.ViewModels
{
	/// <summary>
	/// Change Band Window
	/// </summary>
	internal class ChangeBandViewModel : Screen, IHaveHelpId, IDisposable
	{
		#region Data

		/// <summary>
		/// Cancelation type during downliading another band on device
		/// </summary>
		enum CloseActions
									{
										None = 0,                 //in cancel proccess
										CanClose,                 //cancel proccess is over and window can close without permission
										CanCloseWithPermission,   //cancel proccess is over, but window can close only with permission
										CanNotClose               //win can not be close ever
									}

		private BandMonitorDataViewModel _bandMonitorData;
		private bool _isBusy;
		private string _isBusyText;
		private readonly IRuntimeSettings _settings;
		private IBand _currentBand;
		private readonly InitialChangeBandViewModelParams _bandViewModelParams;
		private CloseActions _currentAction;
		private readonly IDevice _device;
		private bool _isDisposed = false;
		private int _prevCounter;

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the band monitor data.
		/// </summary>
		public BandMonitorDataViewModel BandMonitorData
		{
			get { return _bandMonitorData; }
			set
			{
				if (_bandMonitorData == value)
					return;

				_bandMonitorData = value;
				NotifyOfPropertyChange(() => BandMonitorData);
			}
		}


		public bool IsBusy
		{
			get { return _isBusy; }
			set
			{
				_isBusy = value;
				NotifyOfPropertyChange(() => IsBusy);
			}
		}

		public string IsBusyText
		{
			get { return _isBusyText; }
			set
			{
				_isBusyText = value;
				NotifyOfPropertyChange(() => IsBusyText);
			}
		}

		public bool IsAdditionalBandsVisible
		{
			// Extra bands are offered only when a license key site URL is configured.
			get { return !string.IsNullOrEmpty(_settings.LicenseKeySiteUrl); }
		}

		public bool IsOkEnabled
		{
			get
			{
				//If this is downgrade, User can agree only if requested BAND is valid
				return BandMonitorData == null || BandMonitorData.SelectedItem == null || (BandMonitorData.SelectedItem.Model.IsCurrent || BandMonitorData.SelectedItem.Model.IsValid);
			}
		}

		public bool AnyUnsyncedCpes
		{
			get
			{
				ISector sector = IoC.Get<IDataAccess>().Sector;
				if (sector == null)
					return false;
				// Mobile and nomadic CPEs are excluded because they are not expected to stay
				// accessible. This rule matches the warning in Aplly.
				return sector.Cpes.Any(cpe => !cpe.IsAccessible && !cpe.IsMobilTypeMobile() && !cpe.IsMobilTypeNomadic());
			}
		}

		/// <summary>
		/// Gets the change band progress reporter (if exist).
		/// </summary>
		public IProgressReporter ChangeBandProgressReporter
		{
			get
			{
				// Only a BTS reports change-band progress. Other devices get null.
				return _bandViewModelParams.IsBts ? IoC.Get<IDataAccess>().DataLayer.ChangeBandProgressReporter : null;
			}
		}

		public bool IsBts
		{
			get { return _bandViewModelParams.IsBts; }
		}
		#endregion

		#region Commands

		public ICommand RefreshCommand
		{
			get { return ActionCommand.Do(RefreshBands); }
		}

		public ICommand OkCommand
		{
			get { return ActionCommand.When(() => IsOkEnabled).Do(PerformChangeBand); }
		}

		public ICommand CancelCommand
		{
			get { return ActionCommand.Do(Cancel); }
		}

		public ICommand AdditionalBandsCommand
		{
			get { return ActionCommand<object>.Do(e => IoC.Get<IWindowManager>().ShowDialog(new AdditionalBandsViewModel())); }
		}
		#endregion

		#region Construction & Destruction

		/// <summary>
		/// Create the ChangeBandViewModel.
		/// </summary>
		public ChangeBandViewModel(IDevice device)
		{
			_device = device;

			_settings = IoC.Get<IRuntimeSettings>();
			// The current monitor interval is saved and replaced with 10 seconds (10 ×
			// MILLISECONDS_IN_SECOND) while bands load. BandsCallback and OnDeactivate both
			// restore it from TempMonitorInterval.
			_settings.TempMonitorInterval = _settings.MonitorInterval;
			_settings.MonitorInterval = Consts.MILLISECONDS_IN_SECOND * 10;

			// Get band data

			// Set busy flag so user can not do anything until we are finished.
			IsBusy = true;
			IsBusyText = GlobalResource.ChangeBandRetrieveBands;

			// While the first band list loads, closing is allowed only after the user confirms.
			// Confirming drops the queued BandChanged queries.
			_currentAction = CloseActions.CanCloseWithPermission;
			_bandViewModelParams = new InitialChangeBandViewModelParams
			{
				IsBts = _device is IBts
			};

			// Frequency is shown only for a BTS without Link32 support. Configuration is supported
			// only for a BTS with it, so at most one of the two flags is set.
			_bandViewModelParams.ShowFrequency = _bandViewModelParams.IsBts && !_device.Support.Link32Supported;
			_bandViewModelParams.SupportConfiguration = _bandViewModelParams.IsBts && _device.Support.Link32Supported;

			if (_device.StateMachine != null)
			{
				// The subscription is removed in Dispose. Without that, a shutdown after closing
				// would still reach this instance.
				_device.StateMachine.TransitionCompleted += StateMachineTransitionCompletedHandler;
			}

			IoC.Get<IDataAccess>().DataLayer.GetBands(BandsCallback);

			//object._prevCounter should be synchronized to other objects counters
			//At stage when DEV can be changed by WMUx (e.g. change TX Freq) counters are endpoint until refresh is invoked
			//If DEV is not refreshed just at first GetBand then counters will be misalignmented at next GetBand invocation.
			//So, the object._prevCounter should to be initialized before GetBand procedure invocation
			_prevCounter = device.GlobalData.ChangesCounter;
		}
		protected override void OnActivate()
		{
			DisplayName = GlobalResource.frmComboConfigTitle;
			base.OnActivate();
		}

		protected override void OnDeactivate(bool close)
		{
			// The monitor interval is restored here too, in case the window closes before
			// BandsCallback runs.
			_settings.MonitorInterval = _settings.TempMonitorInterval;
			Dispose();
			base.OnDeactivate(close);
		}

		public override void CanClose(Action<bool> callback)
		{
			// Close rules: a load in progress asks first, a band change in progress refuses, and
			// the idle state asks only if a band uses configuration params. Returning without
			// calling base keeps the window open.
			if (IsBusy && _currentAction == CloseActions.CanCloseWithPermission)
			{
				MessageBoxResult result = MessageBoxViewModel.Show(GlobalResource.ChangeBandCloseWindowMsg
														, DisplayName
														, MessageBoxButton.YesNo
														, MessageBoxImage.Question
														, false, null);
				if (result == MessageBoxResult.No)
					return;

				if (result == MessageBoxResult.Yes)
					IoC.Get<IDataAccess>().DataLayer.CleanQueuedQueries(BLConsts.eMPBLInterrupts.BandChanged);
			}
			else if (IsBusy && _currentAction == CloseActions.CanNotClose)
			{
				MessageBoxViewModel.Show(GlobalResource.WindowInProcessCanNotClose
						, DisplayName
						, MessageBoxButton.OK
						, MessageBoxImage.Exclamation
						, false, null);
				return;
			}
			else if (_currentAction == CloseActions.None && BandMonitorData != null)
			{
				// This cast assumes every child of the monitor is a BandViewModel.
				if (BandMonitorData.Children.Any(bandVm => ((BandViewModel)bandVm).Model.UseConfigurationParams))
					if(MessageBoxViewModel.Show(GlobalResource.ChangeBandCancelWindowMsg
														, DisplayName
														, MessageBoxButton.YesNo
														, MessageBoxImage.Question
														, false, null)
						== MessageBoxResult.No)
						return;
			}

			base.CanClose(callback);
		}
		private void BandsCallback(AsyncResponceEventArgs<IList<IBand>> bandsResponse)
		{
			// The interval is restored before the disposed check, so it comes back even if the
			// window closed before the response arrived.
			_settings.MonitorInterval = _settings.TempMonitorInterval;

			// A response can arrive after the window has closed. In that case no state is changed
			// and no message is shown.
			if (_isDisposed)
				return;

			IsBusy = false;
			// Loading is over, so closing is now checked only against configured bands (the None
			// branch in CanClose).
			_currentAction = CloseActions.None;

			// Verify data
			if (bandsResponse.Error != null)
			{
				MessageBoxViewModel.Show(GlobalResource.ChangeBandFailedToRetriveBands
									, GlobalResource.ChangeBandFailedToRetriveBandsTitle
									, MessageBoxButton.OK
									, MessageBoxImage.Hand
									, false, null);

				ErrorLogger.addToLog(bandsResponse.Error.Description, string.Empty);
				TryClose();
				return;
			}

			if (bandsResponse.Responce == null)
			{
				MessageBoxViewModel.Show("No bands detected.", "MessageBox");
				// Show that this window has failure justification and close it
				CloseWindowWithFailure();
				return;
			}

			// To distinguish Default option
			var bands = bandsResponse.Responce;
			// Only the first default band gets the " (Default)" suffix, even if several are
			// flagged.
			if (bands.Any(band => band.IsDefault))
				bands.First(band => band.IsDefault).BandDescription += " (Default)";

			// Creating band monitors and add to window
			if (BandMonitorData != null)
			{
				// The old monitor is unhooked and disposed before it is replaced, so a refresh
				// does not leave a second handler or a live monitor behind.
				BandMonitorData.ChildrenChanged -= BandMonitorDataChildrenChanged;
				BandMonitorData.Dispose();
			}

			BandMonitorData = new BandMonitorDataViewModel(bandsResponse.Responce, _bandViewModelParams);
			BandMonitorData.ChildrenChanged += BandMonitorDataChildrenChanged;
		}

		/// <summary>
		/// Band monitor data children changed handler
		/// </summary>
		/// <param name="sender">The sender.</param>
		/// <param name="e">The <see cref="LogoFX.ViewModels.ChildEventArgs{T}" /> instance containing the event data.</param>
		private void BandMonitorDataChildrenChanged(object sender, ChildEventArgs<IObjectViewModel> e)
		{
			//Single time when band monitor will have at least 1 item
			//mark as current band as a selected item
			if (BandMonitorData.Children.OfType<BandViewModel>().Any(a=> a.Model.IsCurrent))
			{
				// Once a current band exists, it is remembered for PerformChangeBand and
				// preselected. The handler then removes itself so later child changes do not
				// override the user's choice.
				_currentBand = BandMonitorData.Children.OfType<BandViewModel>().First(a => a.Model.IsCurrent).Model;
				BandMonitorData.Children.OfType<BandViewModel>().First(a => a.Model.IsCurrent).IsSelected = true;

				//Remove this handler to avoid next time selection
				BandMonitorData.ChildrenChanged -= BandMonitorDataChildrenChanged;
			}
		}

		
		/// <summary>
		/// Occurs when state machine Transition Completed.
		/// </summary>
		/// <param name="sender">The sender.</param>
		/// <param name="e">The event arg</param>
		private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
		{
			var eventID = (BtsEventID)e.EventID;

			if (eventID == BtsEventID.ON_STATE_MACHINE_EVENT_ID_SHUTDOWN)
			{
				// CanClose is set first so the TryClose below does not prompt or refuse while the
				// device is shutting down.
				_currentAction = CloseActions.CanClose;

				// The message and the close are marshalled to the UI thread because this handler
				// is raised by the state machine, not by the view.
				Dispatch.OnUiThread(() =>
					{
						MessageBoxViewModel.Show(String.Format("{0}\n{1}", GlobalResource.genMsg_WmuxDeviceUnreachable, GlobalResource.DialogWillBeClosed)
														, DisplayName
														, MessageBoxButton.OK);
						TryClose();
					});
			}
		}

		#endregion

		#region Command methods

		/// <summary>
		/// Refresh the Available Band options for BTS.
		/// </summary>
		private void RefreshBands()
		{
			//object._prevCounter should be synchronized to other objects counters
			//At stage when DEV can be changed by WMUx (e.g. change TX Freq) counters are endpoint until refresh is invoked
			//If DEV is not refreshed just at first GetBand then counters will be misalignmented at next GetBand invocation.
			_prevCounter = _device.GlobalData.ChangesCounter;

			//Refresh soft needs to renew bands for Devs with another counter
			//it needs just for step correction
			//In other case if dev has the counter the same as module then
			//the do not need for renew band request
			IoC.Get<IDataAccess>().DataLayer.GetBands(BandsCallback);

			// GetBands is asynchronous, so this reselects the current band in the list that is
			// still shown. The callback then replaces it.
			if (BandMonitorData != null)
			{
				if (BandMonitorData.Children.OfType<BandViewModel>().Any(a => a.Model.IsCurrent))
					BandMonitorData.Children.OfType<BandViewModel>().First(a => a.Model.IsCurrent).IsSelected = true;
			}
		}

		/// <summary>
		/// Perform the actual band change.
		/// </summary>
		private void PerformChangeBand()
		{
			// With nothing selected there is nothing to apply, so OK just closes.
			if (BandMonitorData == null || BandMonitorData.SelectedItem == null)
			{
				TryClose();
				return;
			}

			var selectedBand = BandMonitorData.SelectedItem.Model;

			// Choosing the band that is already current closes the dialog without sending a
			// change.
			if(_currentBand != null && _currentBand.Equals(selectedBand))
			{
				TryClose();
				return;
			}
			//If this is BTS and device has been changed need to renew bands
			if (_device is IBts && _prevCounter != _device.GlobalData.ChangesCounter)
			{
				IoC.Get<IDataAccess>().DataLayer.GetBands(bandsResponse =>
				{
					if (bandsResponse.Error == null && bandsResponse.Responce != null)
					{
						BandsCallback(bandsResponse);

						// The band is matched by Index, not by reference, because the refetched
						// list holds new band objects. If the index is gone, or the refetch
						// failed, the failure message is shown and nothing is applied.
						if (bandsResponse.Responce.Any(b => b.Index == selectedBand.Index))	// Selected band is still needed
						{
							Aplly(selectedBand);
							return;
						}
					}

					MessageBoxViewModel.Show(GlobalResource.ChangeBandIsFailure
						, GlobalResource.frmComboConfigTitle
						, MessageBoxButton.OK
						, MessageBoxImage.Exclamation
						, false, null);
				});

				return;
			}

			Aplly(selectedBand);
		}
		
		private void Aplly(IBand selectedBand)
		{
			//Message 1
			StringBuilder message = new StringBuilder(GlobalResource.frmComboMsg_EXTERNAL_ANTENNA + Environment.NewLine);
			//Message 2
			message.Append(Environment.NewLine).Append(GlobalResource.comboRegulationNote);

			// warningYes starts true, and each prompt can only turn it false. Any answer other
			// than No counts as consent.
			bool warningYes = true;

			if (_bandViewModelParams.IsBts)
			{
				// PtP sectors use the PtP HSU name in the warning. Other BTS types use "HSU".
				var hsuType = _device is IBtsPtp ? GlobalResource.PtPHsuName : "HSU";
				//Message 3
				message.Insert(0, String.Format(GlobalResource.ChangeBandSectorMsg, _settings.GetDeviceTitle(_device), hsuType)+Environment.NewLine+Environment.NewLine);
				//Message 4
				if (((IBts)_device).Support.WiMaxSupported
					&& ((IBts)_device).HssData.ExternalPulseType == GlobalConsts.eHSSExtPulseTypes.IdfHssPulse_ONLY_FOR_WIMAX)
					message.Append(Environment.NewLine).Append(Environment.NewLine).Append(GlobalResource.WimaxWithChangeBandNote).Append(Environment.NewLine);
				//Message 5
				// For available band ACS is enabled and any autorealignment - new message
				IChannelManagerCommon channelManagerCommon = selectedBand.ChannelManager as IChannelManagerCommon;

				// The ACS note needs the target band's channel manager to be IChannelManagerCommon
				// with ACS on, and at least one device with auto realignment.
				if (channelManagerCommon != null && channelManagerCommon.IsAcsEnabled && IoC.Get<IDataAccess>().DataLayer.DevicesWithAutoRealignmentEnabled().Any())
					message.Append(Environment.NewLine).Append(Environment.NewLine).Append(GlobalResource.ChangeBandAcsEnabledAndAutoRealignmentTurnOff).Append(Environment.NewLine);
				//Message 6
				message.Append(Environment.NewLine).Append(Environment.NewLine).Append(GlobalResource.genMsg_IF_CONTINUE);

				warningYes = MessageBoxViewModel.Show(message.ToString()
													, GlobalResource.frmComboConfigTitle
													, MessageBoxButton.YesNo
													, MessageBoxImage.Exclamation, false, null)
										!= MessageBoxResult.No;

				if (warningYes)
				{
					//Provide pop-up messages for Band Change
					//1. VLAN will be reverted to 400
					IUserDataLayer dl = IoC.Get<IDataAccess>().DataLayer;

					// This check runs only when the data layer is a sector. The VLAN prompt and
					// the inaccessible CPE prompt are exclusive, and the VLAN one comes first.
					if (dl is ISector)
					{
						var sector = (ISector)dl;
						// A BTS without VLAN support gets its own confirmation in place of the CPE
						// check.
						if (!((ISupportMp) sector.Bts.Support).VlanSuppoted)
						{
							warningYes = MessageBoxViewModel.Show(GlobalResource.ChangeBandBtsNotSupportsNewChangeBand, 
																GlobalResource.frmComboConfigTitle, 
																MessageBoxButton.YesNo, 
																MessageBoxImage.Exclamation, false, null)
													!= MessageBoxResult.No;
						}
						//2. If there's at least 1 paired CPE that doesn't get the change band request, we send a popup
						else if (sector.Cpes.Any(cpe => !cpe.IsAccessible && !cpe.IsMobilTypeMobile() && !cpe.IsMobilTypeNomadic()))
						{
							warningYes = MessageBoxViewModel.Show(GlobalResource.ChangeBandRegistredCpeNotAccessible,
																GlobalResource.frmComboConfigTitle,
																MessageBoxButton.YesNo,
																MessageBoxImage.Question, false, null)
													!= MessageBoxResult.No;
						}
					}
				}
			}
			else
			{
				//CHANGE MESSAGE
				message.Insert(0, String.Format(GlobalResource.ChangeBandDirectMsg, _settings.GetDeviceTitle(_device)) + Environment.NewLine + Environment.NewLine);
				message.Append(Environment.NewLine).Append(Environment.NewLine).Append(GlobalResource.genMsg_IF_CONTINUE);

				warningYes = MessageBoxViewModel.Show(message.ToString()
							, GlobalResource.frmComboConfigTitle
							, MessageBoxButton.YesNo
							, MessageBoxImage.Exclamation, false, null)
					!= MessageBoxResult.No;
			}

			if (warningYes)
			{
				IsBusy = true;
				// Once ChangeBand is sent, the window refuses to close until ChangeBandCallback
				// clears IsBusy.
				_currentAction = CloseActions.CanNotClose;
				IsBusyText = GlobalResource.frmComboConfigMsg_ChangingBand;
				IoC.Get<IDataAccess>().DataLayer.ChangeBand(selectedBand, ChangeBandCallback);
			}

		}

		private void Cancel()
		{
			TryClose();
		}

		private void ChangeBandCallback(AsyncResponceEventArgs<IChangeBandResponse> e)
		{
			// A late result for a closed window is ignored, including any reset offer.
			if (_isDisposed)
				return;

			IsBusy = false;

			// if response error - show info error
			if (e.Error != null)
			{
				// On error, a reset is offered only when the response says one is needed.
				// Otherwise the error text is shown as is.
				if (e.Responce.ResetRequired)
				{
					if (MessageBoxViewModel.Show( String.Format(GlobalResource.ChangeBandRetryRecommendation, e.Error.Description)
												, GlobalResource.frmComboConfigTitle 
												, MessageBoxButton.YesNo
												, MessageBoxImage.Exclamation, false, null)
											== MessageBoxResult.Yes)
						IoC.Get<IDataAccess>().DataLayer.ResetAllDevices();
				}
				else
					MessageBoxViewModel.Show(e.Error.Description
												, GlobalResource.frmComboConfigTitle
												, MessageBoxButton.OK
												, MessageBoxImage.Error, false, null);
			}
			else if (e.Responce.Warnings.Count > 0)
			{
				// Success with warnings lists each warning on its own line under the success
				// header.
				StringBuilder warningsStr = new StringBuilder(GlobalResource.ChangeBandSuccessWithWarningsMsg)
					.Append(Environment.NewLine);

				e.Responce.Warnings.ForEach(warning => warningsStr.Append(warning).Append(Environment.NewLine));

				MessageBoxViewModel.Show(warningsStr.ToString()
											, GlobalResource.frmComboConfigTitle
											, MessageBoxButton.OK
											, MessageBoxImage.Exclamation, false, null);
			}
			else
				MessageBoxViewModel.Show(GlobalResource.ChangeBandSuccessMsg
										, GlobalResource.frmComboConfigTitle
										, MessageBoxButton.OK
										, MessageBoxImage.Information, false, null);

			// The dialog closes after every outcome: error, warnings or success.
			TryClose();
		}
		#endregion

		#region Auxilary Methods

		private void CloseWindowWithFailure()
		{
			MessageBoxViewModel.Show(GlobalResource.frmComboMsg_E202_CLOSE_WITH_FAILURE
										, DisplayName
										, MessageBoxButton.OK
										, MessageBoxImage.Exclamation, false, null);
			TryClose();
		}
		#endregion

		#region negotiatior region

		/// <summary>
		/// Gets the help id.
		/// </summary>
		/// <value>The help id.</value>
		public string HelpID
		{
			// The help id is the full type name, so renaming or moving this class changes which
			// help topic opens.
			get { return GetType().ToString(); }
		}
		#endregion

		#region IDisposable Members
		public void Dispose()
		{
			// Dispose can run more than once, because OnDeactivate calls it. The flag makes later
			// calls do nothing and stops pending callbacks from touching the UI.
			if (_isDisposed)
				return;
			
			_isDisposed = true;

			// Unhooking the state machine stops a shutdown after closing from trying to close this
			// window again.
			if (_device != null && _device.StateMachine != null)
				_device.StateMachine.TransitionCompleted -= StateMachineTransitionCompletedHandler;

			if (BandMonitorData != null)
			{
				BandMonitorData.ChildrenChanged -= BandMonitorDataChildrenChanged;
				BandMonitorData.Dispose();
			}
		}
		#endregion
	}

	/// <summary>
	/// Class for parameters that needs for initial 
	/// band request in ChangeBand Dialog
	/// </summary>
	public class InitialChangeBandViewModelParams
	{
		public bool IsBts
		{
			get; set;
		}

		public bool ShowFrequency 
		{ 
			get; set;
		} 
		
		public bool SupportConfiguration
		{
			get; set;
		}
	}
}
