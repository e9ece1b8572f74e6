/*
 * Shows a device's recent events in a dialog list. Loading takes two requests. The first reads the
 * device's events counter, and the events table is requested only when that counter differs from
 * the last one seen. The table callback then refills Items. Activation and the Refresh command
 * both run this sequence, and IsBusy stays set until one of the callbacks ends it.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    class RecentEventsViewModel : DialogScreenBase<IRecentEventItem>, IMultiWindowItem
    {
        public RecentEventsViewModel(IDevice device)
            : this(device ,new WindowKey())
        { }

        public RecentEventsViewModel(IDevice device, WindowKey key)
            : base(device, key)
        {
            Items = new ObservableCollection<IRecentEventItem>();
        }

        private const string WINDOW_NAME = " Recent Events ";

        /// <summary>
        /// The last counter value seen, starting at 0. It lets a refresh skip the table request
        /// when nothing has changed.
        /// </summary>
        int m_eventsCounter;

        protected override void OnActivate()
        {
            base.OnActivate();

            DisplayName = DEVICE_TITLE + WINDOW_NAME + m_device.Name ?? string.Empty;

            // Every activation reloads from the device.
            GetRawData();
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(TryClose); }
        }

        public ICommand RefreshCommand
        {
            // Refresh is enabled only while the device is accessible.
            get { return ActionCommand.When(()=>m_device.IsAccessible).Do(GetRawData); }
        }

        public ICommand SaveCommand
        {
            // Saving is enabled only when the list has items, and uses a tab as the separator.
            get { return ActionCommand.When(() => Items != null && Items.Count > 0).Do(() => SaveToFile("\t")); }
        }

        private void GetRawData()
        {
            base.IsBusy = true;
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER, (table) =>
                                                          {
                                                              if (table == null || table.Error != null || table.Responce == null || table.Responce.DataObject == null)
                                                              {
                                                                  IsBusy = false;
                                                                  UnableToCommunicateMesage();
                                                                  return;
                                                              }

                                                              // An unchanged counter keeps the current list and
                                                              // skips the table request. So if the first counter
                                                              // read is 0, the table is never fetched and the list
                                                              // stays empty.
                                                              if (m_eventsCounter == (int) table.Responce.DataObject)
                                                              {
                                                                  IsBusy = false;
                                                                  return;
                                                              }
                                                              m_eventsCounter = (int) table.Responce.DataObject;
                                                              m_device.GetDataRequest(
                                                                  BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE, RecentEventsDataCallback, 0);
                                                          }, 0);
        }

        protected override string GetSaveFileName()
        {
            return string.Format(" Recent Events  - {0} Report", m_device.Name);
        }

        public Action CloseItem { get; set; }

        void IMultiWindowItem.TryClose()
        {
            TryClose();
        }

        public void BringToFront()
        {
            // Raises the window by toggling IsOnTop, leaving it false afterward.
            IsOnTop = true;
            IsOnTop = false;
        }

        public string HelpID
        {
            get
            {
                var device = m_device is IBts ? "Hbs" : "Hsu";

                // Appends "Hbs" for an IBts device and "Hsu" for any other to the type's full
                // name, for example "PelveTro.Dialogs.ViewModels.RecentEventsViewModelHbs".
                return GetType() + device;
            }
        }

        void RecentEventsDataCallback(AsyncResponceEventArgs<IUIResponse> table)
        {
            if (table == null || table.Error != null ||table.Responce == null || table.Responce.DataObject == null)
            {
                // Resetting the counter makes the next refresh fetch the table again, even if the
                // device counter has not changed.
                m_eventsCounter = 0;
                IsBusy = false;
                UnableToCommunicateMesage();
                return;
            }

            // The list is cleared and refilled from the response, and m_origItems keeps the
            // response's own list.
            Items.Clear();
            m_origItems = (ITableDataList<IRecentEventItem>)table.Responce.DataObject;
            m_origItems.ForEach(a => { Items.Add(a);});

            IsBusy = false;
            
        }
    }
}
