/*
 * Shows a device's license keys in a closable screen, loading them with two chained asynchronous
 * requests once the view has loaded. The first request returns a count; only a non-zero count
 * triggers the second request for the rows, which are added to Licenses. IsBusy stays true from
 * the first request until either request fails, the count is zero, or the rows have been queued.
 */
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Windows;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Async;
using LogoFX.Infra;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// ViewModel for licenses table component
    /// </summary>
    public class LicensesTableViewModel : Screen
    {
        /// <summary>
        /// Starts empty; rows are only appended, never cleared.
        /// </summary>
        public ObservableCollection<LicenseKeyRow> Licenses { get; set; }

        private readonly IDevice _device;

        private bool _isBusy;

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// Initializes a new instance of the LicensesTableViewModel class.
        /// </summary>
        public LicensesTableViewModel(IDevice device)
        {
            _device = device;
            Licenses = new ObservableCollection<LicenseKeyRow>();
        }

        protected override void OnActivate()
        {
            base.OnActivate();
            // Sets the title shown for this screen on activation.
            DisplayName = "Licenses";
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            // Loading starts only here, so the request runs once the view exists rather than at
            // construction.
            IsBusy = true;

            _device.GetDataRequest(BLConsts.eMPBLInterrupts.readAllLicenseKeys,
                                   NumOfLicensesCallback
                                  );
        }

        protected void NumOfLicensesCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // Any missing response or reported error ends loading and leaves the table empty,
            // without a message.
            if (e == null || e.Error != null || e.Responce == null || e.Responce.DataObject == null)
            {
                IsBusy = false;
                return;
            }

            // The count arrives boxed; it must be an int or this cast throws.
            var value = (int)e.Responce.DataObject;
            if (value == 0)
                IsBusy = false;
            else
            {

                _device.GetDataRequest(BLConsts.eMPBLInterrupts.licensesList,
                    (row) =>
                    {
                        if (row == null || row.Error != null || row.Responce == null || row.Responce.DataObject == null)
                        {
                            IsBusy = false;
                            return;
                        }
                        // The second response carries a List<LicenseKeyRow>; each row is added
                        // through Dispatch.OnUiThread, one dispatch per row.
                        var licenses = (List<LicenseKeyRow>)row.Responce.DataObject;

                        licenses.ForEach(a => Dispatch.OnUiThread(() => Licenses.Add(a)));

                        IsBusy = false;
                    }
                    );
            }              
        }
      
        public ICommand CancelCommand
        {
            // A new command is built on each read; it closes this screen through TryClose.
            get { return ActionCommand.Do(TryClose); }
        }
    }
}
