/*
 * Lets the user edit a band's channel settings on a cloned HR channel manager, so the band itself
 * stays unchanged until OK is pressed. The constructor clones and seeds the copy. Bindings read
 * the channel bandwidth and a scaled channel list from that copy. OK writes the clone back to the
 * band and marks it valid, while Cancel just closes.
 */
using System.Linq;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Collections.Generic;
using System.Windows.Input;
using ICloneable = WmuxDALIntefaces.IClonable<WmuxDALIntefaces.IChannelManager>;

namespace PelveTro.Dialogs.ViewModels
{
    public class BandConfigurationHrViewModel : Screen
    {
        private IEnumerable<double> _channelsList;

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    // Assigning the edited clone replaces the band's manager outright; until this
                    // point every change lived only on the copy.
                    CurrentBand.ChannelManager = ChannelManager;
                    if (!CurrentBand.IsValid)
                    {
                        CurrentBand.IsValid = true;
                    }
                    CurrentBand.UseConfigurationParams = true;
                    CurrentBand.BandDescription = CurrentBand.BandDescription;
                    TryClose();
                });
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                // Cancel drops the clone, so the band keeps its original manager and validity.
                return ActionCommand.Do(TryClose);
            }
        }

        public IBand CurrentBand { get; private set; }

        public IChannelManagerHR ChannelManager { get; private set; }

        public IChannelBandwith CurrentChannelBandWidth
        {
            get
            {
                // Falls back to the first list entry when no entry matches ChannelBW; with an
                // empty CbwList, First throws InvalidOperationException.
                return
                    ChannelManager.CbwList.Any(cbw => cbw.CbwValue == ChannelManager.ChannelBW)
                        ? ChannelManager.CbwList.First(cbw => cbw.CbwValue == ChannelManager.ChannelBW)
                        : ChannelManager.CbwList.First();
            }
        }

        public IEnumerable<double> ChannelsList
        {
            get { return _channelsList; }
        }

        public BandConfigurationHrViewModel(IBand band)
        {
            CurrentBand = band;
            ChannelManager = ((ICloneable)CurrentBand.ChannelManager).Clone() as IChannelManagerHR;
            // A null here means the clone is not an IChannelManagerHR; the early return leaves
            // _channelsList null and Frequency unset.
            if(ChannelManager == null)
            {
                WmuxCommonCS.ErrorLogger.addToLog("Channel manager clone was null", string.Empty, LogLevel.Error);
                return;
            }
            
            if (!CurrentBand.IsValid)
            {
                // An invalid band gets the first bandwidth on the clone, so this default reaches
                // the band only when OK hands the clone back.
                ChannelManager.ChannelBW = ChannelManager.CbwList.First().CbwValue;
            }

            // Select is deferred, so the clone's channels are divided by 1000 on each read of
            // ChannelsList; for example, 2412000 becomes 2412.
            _channelsList = ChannelManager.ChannelsList.Select(c => c / 1000);

            // Starts the edited frequency at the first raw, unscaled channel; First throws if the
            // channel list is empty.
            ChannelManager.Frequency = ChannelManager.ChannelsList.First();
        }

        protected override void OnActivate()
        {
            DisplayName = GlobalResource.BandConfigurationTitle;
        }
    }
}
