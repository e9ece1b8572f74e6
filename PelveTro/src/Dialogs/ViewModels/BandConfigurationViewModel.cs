/*
 * Edits the channel settings of one band on a clone of its channel manager, so the band changes
 * only when OK passes validation and copies the clone back. The bandwidth entry matching the
 * clone's ChannelBW is looked up and cached, and the allowable flags on its channels are what the
 * dialog edits. Picking a default channel or a frequency marks exactly one channel allowable,
 * while the mark-all command sets every flag. The ACS switch chooses between the two: on, it
 * selects "Other"; off, it leaves only the first channel allowable.
 */
using System;
using System.Linq;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Input;

using LogoFX.Infra;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
	public class BandConfigurationViewModel : Screen
	{
		private const string CHANNEL_SELECTION_OTHER = "Other";

        private ObservableCollection<string> _defaultChannels;
        private string _currentDefaultChannel;
        private bool _isAlertNeeded;
        private string _alertMessage;
        private bool _isACSEnabled;
        private double _currentChannelBandWidthFrequency;
		private IChannelBandwith _currentChannelBandWidth;
        private const int MIN_NUM_OF_ACS_ALLOWED_CHANNELS = 2;

        public ICommand OkCommand
        {
            get 
            {
                return ActionCommand.Do(() =>
                    {
                        // An invalid configuration leaves the dialog open, because the validity
                        // getter has already set the alert message.
                        if (IsConfigurationValid)
                        {
                            // The edited clone replaces the band's channel manager, and the band
                            // is marked valid and set to use the configuration parameters.
                            CurrentBand.ChannelManager = ChannelManager;
                            if (!CurrentBand.IsValid)
                            {
                                CurrentBand.IsValid = true;
                            }

                            CurrentBand.UseConfigurationParams = true;
                            CurrentBand.BandDescription = CurrentBand.BandDescription;

                            TryClose();
						}
                    });
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(TryClose);
            }
        }

        public ICommand MarkAllAllowableChannelsCommand
        {
            get
            {
                return ActionCommand<bool>.Do(MarkAllAllowableChannelsWithValue);
            }
        }

        public IBand CurrentBand { get; private set; }

        public IChannelManagerCommon ChannelManager { get; private set; }

        public bool IsDfsOn
        {
            get
            {
                return CurrentBand.SwitchOperation == BLConsts.eComboSwitchOperations.ALWAYS_DFS;
            }
        }

	    protected bool IsAlertNeeded
        {
		    get { return _isAlertNeeded; }
		    set
            {
			    _isAlertNeeded = value;
                NotifyOfPropertyChange(() => IsAlertNeeded);
            }
	    }

	    public string AlertMessage
        {
		    get { return _alertMessage; }
		    set
            {
			    _alertMessage = value;
                NotifyOfPropertyChange(() => AlertMessage);
            }
	    }

        protected bool IsConfigurationValid
        {
            get
            {
                // Reading this property has side effects: a failing check sets AlertMessage and
                // IsAlertNeeded. With DFS on and one allowable channel the two-channel message is
                // shown; with DFS off, one allowable channel passes.
                if (IsDfsOn && CurrentChannelBandWidth.ChannelsList.Count(channel => channel.IsAllowable) < MIN_NUM_OF_ACS_ALLOWED_CHANNELS)
                {
                    AlertMessage = GlobalResource.MinTwoChannelNumberSelectionMsg;
                    IsAlertNeeded = true;
                    return false;
                }

                if (!CurrentChannelBandWidth.ChannelsList.Any(channel => channel.IsAllowable))
                {
                    AlertMessage = GlobalResource.MinOneChannelNumberSelectionMsg;
                    IsAlertNeeded = true;
                    return false;
                }

                return true;
            }
        }

        public ObservableCollection<string> DefaultChannels
		{
            get
            {
                // The same collection instance is reused and refilled on every read.
                if (_defaultChannels == null)
                {
                    _defaultChannels = new ObservableCollection<string>();
                }
                else
                {
                    _defaultChannels.Clear();
                }

                // First throws if no bandwidth entry matches ChannelBW. Each default channel's
                // Value is divided by 1000 and shown with three decimals, so 5745000 appears as
                // "5745.000".
                ChannelManager.CbwList.First(c => c.CbwValue.Equals(ChannelManager.ChannelBW)).ChannelsList.Where(channel => channel.IsDefault)
                    .Apply(channel => _defaultChannels.Add(string.Format("{0:0.000}", channel.Value / 1000)));

                // Every read ends with "Other" appended and selected, and the setter then
                // refreshes IsOtherChannelsAvailable.
                _defaultChannels.Add(CHANNEL_SELECTION_OTHER);
                CurrentDefaultChannel = CHANNEL_SELECTION_OTHER;

                return _defaultChannels;
            }
		}

        public string CurrentDefaultChannel
        {
            get
            {
                return _currentDefaultChannel;
            }
            set
            {
                _currentDefaultChannel = value;

                double channelValue;
                // "Other" does not parse, so selecting it leaves the flags alone; a number is
                // scaled back by 1000, so "5745.000" marks the channel whose Value is 5745000.
                if (Double.TryParse(value, out channelValue))
                {
                    MarkSingleAllowableChannelsWithValue(channelValue * 1000);
                }

                NotifyOfPropertyChange(() => CurrentDefaultChannel);
                NotifyOfPropertyChange(() => IsOtherChannelsAvailable);
            }
        }

		public IChannelBandwith CurrentChannelBandWidth
		{
			get
			{
				// The cache is reused until ChannelBW changes. Then the matching entry is cached,
				// or the first entry when none matches.
				if (_currentChannelBandWidth != null && _currentChannelBandWidth.CbwValue == ChannelManager.ChannelBW)
				{
					return _currentChannelBandWidth;
				}

				if (ChannelManager.CbwList.Any(cbw => cbw.CbwValue == ChannelManager.ChannelBW))
				{
					_currentChannelBandWidth = ChannelManager.CbwList.First(cbw => cbw.CbwValue == ChannelManager.ChannelBW);
				}
				else
				{
					_currentChannelBandWidth = ChannelManager.CbwList.First();
				}

				// Every rebuild of the cache switches ACS on, which in turn selects "Other".
				IsACSEnabled = true;
				return _currentChannelBandWidth;
			}
		}

		public double CurrentAllowableChannelsMinimum
		{
			get { return CurrentChannelBandWidth.ChannelsList.First().Value; }
		}
		
		public double CurrentAllowableChannelsMaximum
		{
			get { return CurrentChannelBandWidth.ChannelsList.Last().Value; }
		}

        public double CurrentChannelBandWidthFrequency
        {
            get
            {
                return _currentChannelBandWidthFrequency;
            }
            set
            {
                _currentChannelBandWidthFrequency = value;
                // Setting a frequency makes only the channel with exactly that Value allowable.
                MarkSingleAllowableChannelsWithValue(value);
                NotifyOfPropertyChange(() => CurrentChannelBandWidthFrequency);
            }
        }

        public ObservableCollection<double> CurrentAllowedChannels
        {
            get
            {
                // A new collection is built on each read, in the same divided-by-1000 units as
                // DefaultChannels.
                return new ObservableCollection<double>(CurrentChannelBandWidth.ChannelsList.Select(c => c.Value / 1000));
            }
        }

	    public bool IsACSEnabled
	    {
		    get { return _isACSEnabled; }
		    set
		    {
			    _isACSEnabled = value;
                if (_isACSEnabled)
                {
                    CurrentDefaultChannel = CHANNEL_SELECTION_OTHER;
                }
                else
                {
                    // With ACS off, only the first channel of the list is left allowable.
                    CurrentChannelBandWidthFrequency = CurrentAllowableChannelsMinimum;
                    // Reading CurrentAllowableChannelsMinimum can rebuild the cached bandwidth,
                    // which sets IsACSEnabled to true. The field is therefore set back to the
                    // requested value afterwards.
                    _isACSEnabled = value;
                    IsAlertNeeded = false;
                }
			    NotifyOfPropertyChange(() => IsACSEnabled);
		    }
	    }

        public bool IsOtherChannelsAvailable
        {
            get
            {
                return CurrentDefaultChannel == CHANNEL_SELECTION_OTHER;
            }
        }
        
        public BandConfigurationViewModel(IBand band)
        {
			DisplayName = GlobalResource.BandConfigurationTitle;
            CurrentBand = band;
            // The clone is the copy this dialog edits. The as-cast gives null if the clone is not
            // an IChannelManagerCommon; the constructor then logs and stops before ACS is set.
            ChannelManager = ((IClonable<IChannelManager>)band.ChannelManager).Clone() as IChannelManagerCommon;
            if (ChannelManager == null)
            {
                ErrorLogger.addToLog("Channel manager clone was null", string.Empty, LogLevel.ERROR);
                return;
            }

            if (!band.IsValid)
            {
                // An invalid band is reset to its first bandwidth on the edited clone, so the
                // band itself changes only on OK.
                ChannelManager.ChannelBW = ChannelManager.CbwList.First().CbwValue;
            }

			IsACSEnabled = IsDfsOn || ChannelManager.IsAcsEnabled;
        }
	    
		private void MarkSingleAllowableChannelsWithValue(double value)
		{
			// Doubles are compared for exact equality, so only an exact match is marked and every
			// other channel is cleared.
			CurrentChannelBandWidth.ChannelsList.Apply(channel => channel.IsAllowable = channel.Value.Equals(value));
		}

		private void MarkAllAllowableChannelsWithValue(bool value)
		{
		    CurrentChannelBandWidth.ChannelsList.Apply(a => a.IsAllowable = value);

			IsAlertNeeded = false;
			// Notifying makes bindings re-read IsConfigurationValid, which re-runs the checks and
			// can raise the alert again.
			NotifyOfPropertyChange(() => IsConfigurationValid);
		}
	}
}
