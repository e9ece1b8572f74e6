/*
 * Shows a device's bridge table in a dialog that can refresh the rows and save them to a
 * tab-separated file. Activation sets the title and starts a two-step fetch: a count request
 * first, then a record request whose result replaces the displayed rows. IsBusy is raised when a
 * fetch starts and cleared when it completes or when either step fails.
 */
using System;
using System.Windows.Input;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.Async;
using System.Collections.ObjectModel;
using System.Collections.Extensions;
using WmuxDALIntefaces.Interfaces;
using LogoFX.Infra;


namespace PelveTro.Dialogs.ViewModels
{
    internal class BridgeTableViewModel : DialogScreenBase<IBridgeTableItem>, IMultiWindowItem
    {
        private const string WINDOW_NAME = "Bridge Table";

        public BridgeTableViewModel(IDevice device)
            : this(device, default(WindowKey))
        {
        }

        public BridgeTableViewModel(IDevice device, WindowKey key)
            : base(device, key)
        {
            Items = new ObservableCollection<IBridgeTableItem>();
        }

        public Action CloseItem { get; set; }

        /// <summary>
        /// Sets IsOnTop and clears it straight away, so the flag ends up false after the call.
        /// </summary>
        public void BringToFront()
        {
            IsOnTop = true;
            IsOnTop = false;
        }

        /// <summary>
        /// Entry count from the first step of GetRawData, stored before the records are requested.
        /// </summary>
        private int _bridgeableEntriesCounter;

        #region Protected Methods

        protected override string GetSaveFileName()
        {
            return
                String.Format("Bridge Table - {0} Report", m_device.Name);
        }

        #endregion

        #region Commands

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(TryClose);
            }
        }

        public ICommand RefreshCommand
        {
            get
            {
                // Refresh is offered only while the device is reachable.
                return ActionCommand.When(() => m_device.IsAccessible).Do(GetRawData);
            }
        }

        public ICommand SaveCommand
        {
            get
            {
                // Saving needs at least one row, and columns are separated by tabs.
                return ActionCommand.When(() => Items != null && Items.Count > 0).Do(() =>
                    {
                        SaveToFile("\t");
                    });
            }
        }

        #endregion Commands

        #region Activate

        /// <summary>
        /// OnActivate
        /// </summary>
        protected override void OnActivate()
        {
            base.OnActivate();
            DisplayName = DEVICE_TITLE + " Bridge Table " + m_device.Name ?? string.Empty;
            GetRawData();
        }

        #endregion Activate

        #region Data Collection
        /// <summary>
        /// Gets the data from the selected BTS by issuing a request with a callback
        /// </summary>
        private void GetRawData()
        {
            // At either step, a null response, an error or a missing data object clears IsBusy and
            // shows the communication message. The record request is issued only after a usable
            // count arrives.
            IsBusy = true;

            m_device.GetDataRequest(
                BLConsts.eMPBLInterrupts.GET_BTS_BRIDGE_TABLE_CNT_REQ,
                counter =>
                {
                    if (counter == null || counter.Error != null || counter.Responce == null || counter.Responce.DataObject == null)
                    {
                        IsBusy = false;
                        UnableToCommunicateMesage();
                        return;
                    }

                    _bridgeableEntriesCounter = (int)counter.Responce.DataObject;

                    m_device.GetDataRequest(
                        BLConsts.eMPBLInterrupts.GET_BTS_BRIDGE_TABLE_RECORD_REQ/*96*/,
                        OnBridgeTableReceived,
                        0);
                },
                0);


        }



        private void OnBridgeTableReceived(AsyncResponceEventArgs<IUIResponse> table)
        {
            if (table == null || table.Error != null || table.Responce == null || table.Responce.DataObject == null)
            {
                IsBusy = false;
                UnableToCommunicateMesage();
                return;
            }

            // The received list is kept as the original items and copied into Items after it is
            // cleared, so a refresh replaces the rows instead of adding to them.
            m_origItems = (ITableDataList<IBridgeTableItem>)table.Responce.DataObject;

            Items.Clear();
            m_origItems.ForEach(a => Items.Add(a));

            IsBusy = false;
        }
        #endregion
    }
}
