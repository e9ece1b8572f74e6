/*
 * Loads a device's performance-monitoring thresholds through an IPerfMonitorManager, shows them
 * for editing within fixed ranges with range tooltips, and writes them back. The constructor sets
 * the ranges and decides whether the data is remote. OnActivate sets each field's visibility from
 * that, sets the title, then fetches thresholds asynchronously, with IsBusy true until the
 * callback runs. The Ok, Refresh and Cancel commands run SetThresholds, GetThresholds and
 * CloseWindow. Get and Set first read IsDeviceAccessable, which shows an error box when the device
 * cannot be reached.
 */
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using GlobalResource = WmuxCommonCS.GlobalResource;

namespace PelveTro.Dialogs.ViewModels
{
    internal class ThresholdsViewModel:Screen
    {
        private readonly IPerfMonitorManager _manager;
        private IThresholds _thresholds;   
        private readonly bool _remoteData;
        private bool _isBusy;
        
        #region Properties

        public bool IsBusy
        {
            get { return _isBusy;}
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }

        /// <summary>
        /// Reading this has a side effect: each read while the device is not accessible shows a
        /// message box, so every caller that checks it also reports the failure.
        /// </summary>
        public bool IsDeviceAccessable
        {
            get
            {

                if (!Manager.Device.IsAccessible)
                {
                    UnableToCommunicateMesage();
                    return false;
                }
                return true;
            }
        }

        public string RSLThresh1ToolTip
        { get;set; }


        public string RSLThresh2ToolTip
        { get; set; }

        public string TSLThreshToolTip
        { get; set; }


        public string BBERThreshToolTip
        { get; set; }


        public string CapacityThreshToolTip
        { get; set; }


        public string TrafficThreshToolTip
        { get; set; }

        public IThresholds Thresholds
        {
            get { return _thresholds; }
            set
            {
                _thresholds = value;
                NotifyOfPropertyChange(()=> Thresholds);
            }
        }

        public IPerfMonitorManager Manager
        {
            get { return _manager; }
        }

        public int RSLThresh1MaxVal
        { get; set; }
        public int RSLThresh1MinVal
        { get; set; }

        public bool RSLThresh1Visibility { get; set; }

        public int RSLThresh2MaxVal
        { get; set; }
        public int RSLThresh2MinVal
        { get; set; }

        public bool RSLThresh2Visibility { get; set; }

        public int TSLThreshMaxVal
        { get; set; }
        public int TSLThreshMinVal
        { get; set; }
        public bool TSLThreshVisibility { get; set; }

        public int BBERThreshMaxVal
        { get; set; }
        public int BBERThreshMinVal
        { get; set; }

        public bool BBERThreshVisibility { get; set; }

        public int CapacityThreshMaxVal
        { get; set; }
        public int CapacityThreshMinVal
        { get; set; }

        public bool CapacityThreshVisibility { get; set; }

        public int TrafficThreshMaxVal
        { get; set; }
        public int TrafficThreshMinVal
        { get; set; }

        public bool TrafficThreshVisibility { get; set; }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }

        #endregion
        
        public ThresholdsViewModel(IPerfMonitorManager manager)
        {
            _manager = manager;
            // True only for a direct connection to a device that is not an ICpeDirect; in that
            // case OnActivate hides every field except traffic.
            _remoteData = Manager.ConnectedDirectly && !(manager.Device is ICpeDirect);

            // The range and tooltip properties raise no change notification, so they get their
            // values here, before any view binds to them.
            InitValues();

        }

        protected override void OnActivate()
        {
            DisplayName = @"Thresholds - " + (Manager.Device.Name ?? string.Empty);

            // These are plain auto-properties without notification, and they are set again on each
            // activation.
            RSLThresh1Visibility = !_remoteData;
            RSLThresh2Visibility = !_remoteData;
            TSLThreshVisibility = !_remoteData;
            BBERThreshVisibility = !_remoteData;
            CapacityThreshVisibility = !_remoteData;
            TrafficThreshVisibility = true;

            base.OnActivate();

            // DisplayName is already set at this point, so any error box shown while fetching
            // carries the dialog title.
            GetThresholds();
            
        }

        #region Commands

        public ICommand CancelCommand 
        {
            get
            {
                // Each read of a command property builds a new command object.
                return ActionCommand.Do(CloseWindow);
            }
        }

        public ICommand RefreshCommand
        {
            get
            {
                return ActionCommand.Do(GetThresholds);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(SetThresholds);
            }
        }

        #endregion
        /// <summary>
        /// Gets the thresholds.
        /// </summary>
        private void GetThresholds()
        {
            if (!IsDeviceAccessable)
                return;

            IsBusy = true;
            
            // The callback clears IsBusy on both the success path and the failure path, so the
            // busy indicator cannot stay on after a response arrives.
            Manager.GetThresholds((e) =>
            {
                // On a failed or empty response IsBusy is cleared and Thresholds keeps its
                // previous value.
                if (e == null || e.Error != null || e.Responce == null)
                {
                    IsBusy = false;
                    UnableToCommunicateMesage();
                    return;
                }

                Thresholds = e.Responce;
                IsBusy = false;
            });
        }


        /// <summary>
        /// Sets the thresholds.
        /// </summary>
        private void SetThresholds()
        {
            if (!IsDeviceAccessable)
                return;

            // No callback is passed and the window closes straight away, so this method never sees
            // the outcome of the write.
            Manager.SetThresholds(Thresholds, null); 
            TryClose();
        }

        /// <summary>
        /// Sets the values.
        /// </summary>
        private void InitValues()
        {
                     
            RSLThresh1MaxVal = 0;
            RSLThresh1MinVal = -100;
            RSLThresh1ToolTip = string.Format("Range: {0} to {1}", RSLThresh1MinVal, RSLThresh1MaxVal);

            RSLThresh2MaxVal = 0;
            RSLThresh2MinVal = -100;
            RSLThresh2ToolTip = string.Format("Range: {0} to {1}", RSLThresh2MinVal, RSLThresh2MaxVal);
            
            TSLThreshMaxVal = 25;
            TSLThreshMinVal = -10;
            TSLThreshToolTip = string.Format("Range: {0} to {1}", TSLThreshMinVal, TSLThreshMaxVal);
            
            // BBER values are held in tenths. The tooltip divides the maximum by 10 with integer
            // division: 500 / 10 = 50, formatted as "50.0". The minimum is shown unscaled.
            BBERThreshMaxVal = 500; //50.0
            BBERThreshMinVal = 0; //0.0
            BBERThreshToolTip = string.Format("Range: {0:0.0} to {1:0.0}", BBERThreshMinVal, BBERThreshMaxVal / 10);

            // Capacity and traffic are held in thousandths: 1000000 / 1000 = 1000, which the
            // tooltip shows as "1000.0".
            CapacityThreshMaxVal = 1000000; // 1000
            CapacityThreshMinVal = 0; // 0.0
            CapacityThreshToolTip = string.Format("Range: {0:0.0} to {1:0.0}", CapacityThreshMinVal, CapacityThreshMaxVal / 1000);

            TrafficThreshMaxVal = 1000000; // 1000.0
            TrafficThreshMinVal = 0; // 0.0
            TrafficThreshToolTip = string.Format("Range: {0:0.0} to {1:0.0}", TrafficThreshMinVal, TrafficThreshMaxVal / 1000);


        }

        /// <summary>
        /// Closes the window.
        /// </summary>
        private void CloseWindow()
        {
            // The confirmation appears only when the manager reports unsaved edits. Answering No
            // keeps the dialog open. Answering Yes, or having no edits, closes it without writing
            // anything.
            if (Manager.IsThresholdsDirty(Thresholds) &&
                MessageBoxViewModel.Show(GlobalResource.frmPMDialogMsg_NotApplied + System.Environment.NewLine + System.Environment.NewLine + GlobalResource.frmMDIMsg_WantToExit + "?", DisplayName, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxImage.Question) ==
                System.Windows.MessageBoxResult.No)
                return;
            TryClose();
        }

        private void UnableToCommunicateMesage()
        {
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName, System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Asterisk);
        }

    }
}
