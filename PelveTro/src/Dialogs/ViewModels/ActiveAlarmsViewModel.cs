/*
 * Lists a device's active alarms. Activation and Refresh ask the device for the alarm table, and
 * the callback replaces the bound Items with the returned rows. Save writes the rows out
 * tab-separated under a name built from the device name. The IMultiWindowItem members let a window
 * manager close or raise this window.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Input;

using LogoFX.Infra;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels 
{
    internal class ActiveAlarmsViewModel : DialogScreenBase<IActiveAlarmItem>, IMultiWindowItem 
    {
        private const string WINDOW_NAME = " Active Alarms ";
        private const int NO_DATA_STATUS = -3;

        #region Properties

        /// <summary>
        /// Gets help file ID.
        /// </summary>
        public string HelpID {
            get
            {
                // Any device that is not an IBts gets the "Hsu" suffix.
                string deviceName = (m_device is IBts) ? "Hbs" : "Hsu";
                // Adding a string calls ToString on the Type, which gives its full name, so an
                // IBts device yields "PelveTro.Dialogs.ViewModels.ActiveAlarmsViewModelHbs".
                return GetType() + deviceName;
            }
        }

        #endregion // Properties

        #region Contstructor
        public ActiveAlarmsViewModel(IDevice device) : this(device, new WindowKey()) {}
        public ActiveAlarmsViewModel(IDevice device, WindowKey key) : base(device, key) 
        {
            Items = new ObservableCollection<IActiveAlarmItem>();
        }
        #endregion // Constructor

        #region Overloaded properties
        protected override void OnActivate()
        {
            DisplayName = DEVICE_TITLE + WINDOW_NAME + m_device.Name ?? string.Empty;
            // Data is requested on every activation, not only the first.
            GetRawData();

            base.OnActivate();
        }
        #endregion // Overloaded properties
        
        #region Commands
        /// <summary>
        /// Closes the window.
        /// </summary>
        public ICommand CancelCommand { get { return ActionCommand.Do(TryClose); } }

        /// <summary>
        /// Refreshes alarms state and recives last data from device.
        /// </summary>
        public ICommand RefreshCommand
        {
            get
            {
                return ActionCommand
                    .When(() => m_device.IsAccessible)
                    .Do(GetRawData);
            }
        }
        #endregion // Commands

        #region Methods
        
        /// <summary>
        /// Saves data to file.
        /// </summary>
        public ICommand SaveCommand
        {
            get
            {
                // Enabled only when there is at least one row; fields in the saved file are
                // separated by tabs.
                return ActionCommand
                    .When(() => Items != null && Items.Count > 0)
                    .Do(() => SaveToFile("\t"));
            }
        }

        private void GetRawData()
        {
            // IsBusy is cleared inside the callback, whether the request succeeds or fails.
            IsBusy = true;
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.DeviceGetActiveAlarms, a => 
            {
                IsBusy = false;

                // On a missing or failed response the current rows are kept and a communication
                // message is shown.
                if (a == null || a.Error != null || a.Responce == null) 
                {
                    UnableToCommunicateMesage();
                    return;
                }

                // Rows are cleared before the status check, so a no-data response also empties a
                // list filled by an earlier load.
                Items.Clear();
                if ((int)a.Responce.ErrorStatus == NO_DATA_STATUS)
                    return;
                
                // The whole returned table is kept in m_origItems, and its rows are copied one by
                // one into Items.
                m_origItems = (ITableDataList<IActiveAlarmItem>)a.Responce.DataObject;

                m_origItems.ForEach(v => Items.Add(v));
            });
        }

        protected override string GetSaveFileName()
        {
            // WINDOW_NAME keeps its spaces, so a device named Dev1 gives " Active Alarms  - Dev1
            // Report".
            return string.Format(WINDOW_NAME + " - {0} Report", m_device.Name);
        }

        #endregion // Methods

        #region Interface implementation
        public System.Action CloseItem { get; set; }
        void IMultiWindowItem.TryClose()
        {
            TryClose();
        }
        public void BringToFront()
        {
            // IsOnTop is raised and at once lowered, so it always ends false after the call.
            IsOnTop = true;
            IsOnTop = false;
        }

        #endregion // Interface implementation
    }
}
