/*
 * Wraps the DHCP and PPPoE filtering view model for a base station sector in a dialog titled
 * Sector Protocol Filtering. OK applies the filtering to all HSUs and then closes; Cancel closes
 * without applying anything.
 */
using Caliburn.Micro;
using LogoFX.Infra;
using System.Linq.Expressions;
using System.Windows.Input;
using WmuxDALIntefaces;
using System.Windows;

namespace PelveTro.Dialogs.ViewModels
{
    public class FilteringViewModel : Screen
    {
        private DhcpPpoeFilteringViewModel _dhcpPpoefilteringViewModel;

        /// <summary>
        /// Always false, so this dialog never counts as having unsaved edits.
        /// </summary>
        public bool IsPageDirty { get { return false; } }

        #region Public Properties

        public DhcpPpoeFilteringViewModel DhcpPppoeFilteringViewModel
        {
            get
            {
                return _dhcpPpoefilteringViewModel;
            }
            set
            {
                // Assigning the same instance raises no change notification.
                if (_dhcpPpoefilteringViewModel == value)
                    return;
                _dhcpPpoefilteringViewModel = value;
                NotifyOfPropertyChange(() => DhcpPppoeFilteringViewModel);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(() => OnOk());
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(() => OnCancel());
            }
        }
        #endregion

        public FilteringViewModel(IDevice device, BtsPageDataHelper sharedDataHelper)
        {

            // The device is cast to IBts, so any other device type throws InvalidCastException
            // here. The two middle arguments are passed as null, and the shared page helper is
            // passed through.
            DhcpPppoeFilteringViewModel = new DhcpPpoeFilteringViewModel(
                        (IBts)device,
                        null,
                        null,
                        sharedDataHelper);
            DisplayName = "Sector Protocol Filtering";
        }

        #region Private Methods

        private void OnOk()
        {
            DhcpPppoeFilteringViewModel.ApplyForAllHsus();
            TryClose();
        }

        private void OnCancel()
        {
            TryClose();
        }



        #endregion
    }
}
