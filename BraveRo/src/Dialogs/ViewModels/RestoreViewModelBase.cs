/*
 * Shared base for restore dialogs. It holds the device, busy state and release strings, lets the
 * user pick a backup file, and passes the chosen path to the subclass. Subclasses supply the file
 * filter, the rule that enables Run, the file processing and the restore itself. Deactivation
 * raises OnClose after the base deactivation, so a host can react when the dialog goes away.
 */
using System;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using Microsoft.Win32;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.SwuAPI;
using WmuxDALIntefaces.SwuAPI;

namespace BraveRo.Dialogs.ViewModels
{
    public abstract class RestoreViewModelBase : Screen , IRestoreStandalone ,IMultiWindowItemWithEvents ,
        IMultiWindowItem
    {
        protected bool _isBusy;
        protected IRestorable _deviceToRestore;
        #region fields
        private string _availableRelease;
        private string _dateTime;
        protected bool _isReleaseValid;
        #endregion
        protected RestoreViewModelBase(IRestorable deviceToRestore)
        {
            _deviceToRestore = deviceToRestore;
            IsBusy = false;
            AvailableRelease = string.Empty;
            // Read once at construction; later changes on the device are not reflected.
            CurrentRelease = GetCurrentRelease(deviceToRestore);
        }
        #region properties
        public string DateAndTime
        {
            get { return _dateTime; }
            set
            {
                _dateTime = value;
                NotifyOfPropertyChange(() => DateAndTime);
            }
        }

        public string BusyText { get; set; }

        public string FileToRestore { get; protected set; }

        protected abstract bool CanRestore { get; }
        

        public bool IsBusy
        {
            get { return _isBusy; }
            set
            {
                _isBusy = value;

                NotifyOfPropertyChange(() => IsBusy);
            }
        }


        public string AvailableRelease
        {
            get { return _availableRelease; }
            set
            {
                _availableRelease = value;
                NotifyOfPropertyChange(() => AvailableRelease);
            }
        }

        public string CurrentRelease { get; set; }

        #endregion
        #region commands

        public ICommand BrowseCommand
        {
            get { return ActionCommand.Do(BrowseFile); }
        }

        public virtual ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public virtual ICommand RunCommand
        {
            get
            {
                // The subclass's CanRestore decides whether Run is enabled.
                return ActionCommand.When(() => CanRestore)
                                       .Do(RestoreCommand);
            }
        }


        #endregion

        public Action CloseItem { get; set; }
        /// <summary>
        /// Does nothing in this base class.
        /// </summary>
        public void BringToFront()
        {
        }

        public event Action OnClose;

        protected void BrowseFile()
        {

            var dlg = new OpenFileDialog
                      {
                          CheckFileExists = true,
                          DefaultExt = ".txt",
                          Filter = FileFilter
                      };

            var result = dlg.ShowDialog();

            // Only a confirmed dialog with a non-empty file name reaches ProcessFileForRestore;
            // cancelling leaves FileToRestore unchanged.
            if (result == true && !dlg.FileName.Equals(string.Empty))
            {
                ProcessFileForRestore(dlg.FileName);
            }
        }

        protected abstract void RestoreCommand();

        protected abstract void ProcessFileForRestore(string fileName);
        
        /// <summary>
        /// Devices implementing IDeviceForSwu report their Release. Any other device is read as
        /// IDevice, and its product's software version is used instead.
        /// </summary>
        protected string GetCurrentRelease(IRestorable restorableDevice)
        {
            if (restorableDevice is IDeviceForSwu)
            {
                return (restorableDevice as IDeviceForSwu).Release;
            }
            return (restorableDevice as IDevice).Product.SwVersion;
        }

        protected abstract string FileFilter { get; }

        public IRestoreProvider Provider { get; private set; }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            // Checked for subscribers first, and raised only after Screen's own deactivation has
            // run.
            if(OnClose!=null)
                OnClose();
        }
    }
}
