/*
 * Shows two device tables in one dialog: HSC monitor rows in Items, and HSS discovery rows in
 * DiscoveryItems. Activation and Refresh each start two request chains on m_device, and neither
 * chain waits for the other. The discovery chain writes the HssMastersDomainOnly option, triggers
 * a resync, waits two seconds, reads the discovery counter and then the table. The monitor chain
 * reads the HSC count in tp, fetches the table, and adds each row through tr.
 * IsDiscoveryInProgress tracks the discovery chain and gates Refresh and Save, while IsBusy tracks
 * the monitor chain; a zero count ends either chain before its table request.
 */
using System;
using System.Collections.Extensions;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Manages presentation state for the HSM details monitor dialog.
    /// </summary>
    internal class HsmDetailsMonitorViewModel : DialogScreenBase<IEthernetHsc>, IHaveHelpId
    {
        #region Fields

        /// <summary>
        /// Keeps the last discovery table received; its rows are copied one by one into
        /// DiscoveryItems on the UI thread.
        /// </summary>
        private ITableDataList<IHssDiscoveryItem> _discoveryItems;
        private bool _isDiscoveryInProgress;

        #endregion

        #region Properties

        /// <summary>
        /// GetType().ToString() gives the full type name, so the help id is
        /// "PelveTro.Dialogs.ViewModels.HsmDetailsMonitorViewModel".
        /// </summary>
        public string HelpID { get { return GetType().ToString(); } }

        public ObservableCollection<IHssDiscoveryItem> DiscoveryItems { get; private set; }

        public Visibility HsmInMyDomainVisibility
        {
            // Collapsed while DiscoveryItems is empty and Visible once one or more discovered
            // items exist; a count can't be negative, so the test acts as a check for zero.
            get { return (DiscoveryItems.Count <= 0) ? Visibility.Collapsed : Visibility.Visible; }
        }

        /// <summary>
        /// IsDiscoveryInProgress
        /// </summary>
        public bool IsDiscoveryInProgress
        {
            get { return _isDiscoveryInProgress; }
            set
            {
                _isDiscoveryInProgress = value;
                // Refresh and Save requery on this property name, so raising it here re-enables
                // them when discovery finishes.
                NotifyOfPropertyChange(() => IsDiscoveryInProgress);
                // Each discovery path ends by setting the flag, so this is how the view re-reads
                // the visibility after DiscoveryItems has been cleared or filled.
                NotifyOfPropertyChange(() => HsmInMyDomainVisibility);
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Gives the dialog a new WindowKey and otherwise behaves like the two-argument
        /// constructor.
        /// </summary>
        public HsmDetailsMonitorViewModel(IDevice device)
            : this(device, new WindowKey())
        {
        }

        public HsmDetailsMonitorViewModel(IDevice device, WindowKey key)
            : base(device, key)
        {
            // Items starts empty, so Save is disabled and tr can add rows before any response
            // arrives.
            Items = new ObservableCollection<IEthernetHsc>();
            DiscoveryItems = new ObservableCollection<IHssDiscoveryItem>();
        }

        #endregion

        #region Base Class Overrides

        protected override void OnActivate()
        {
            DisplayName = "HSM Detail Monitor";

            // Discovery starts first, but both requests run concurrently and finish in either
            // order.
            StartDiscoveryMyDomain();
            GetRawData();

            base.OnActivate();
        }

        #endregion

        #region Commands

        /// <summary>
        /// Gets the command which cancels view activities.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                // The command closes the dialog and has no enable condition.
                return ActionCommand.Do(() => this.TryClose());
            }
        }

        /// <summary>
        /// Gets the command which rereads the HSC monitor table
        /// </summary>
        public ICommand RefreshCommand
        {
            get
            {
                // Enabled only while the device is accessible and no discovery is running, so a
                // second resync can't be issued over an unfinished one.
                return ActionCommand.When(() => (m_device.IsAccessible && !IsDiscoveryInProgress))
                                    .Do(() =>
                                    {
                                        StartDiscoveryMyDomain();
                                        GetRawData();
                                    }).RequeryOnPropertyChanged(this, "IsDiscoveryInProgress");
            }
        }

        /// <summary>
        /// Gets the command which saves all monitored items to a file.
        /// </summary>
        public ICommand SaveCommand
        {
            get
            {
                // Save looks only at the monitor rows in Items; discovered items don't count
                // toward enabling it.
                return ActionCommand.When(() => (Items != null && Items.Count > 0 && !IsDiscoveryInProgress))
                    .Do(() => SaveToFile("\t")).RequeryOnPropertyChanged(this, "IsDiscoveryInProgress");
            }
        }

        #endregion

        #region Implementation

        private void GetRawData()
        {
            // Cleared again by tp or by its table callback on every path, including failures.
            IsBusy = true;

            // Asks for the row count first; tp gets the answer and decides whether the table is
            // needed.
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.emmGetHscMonitorCount, tp);
        }

        #endregion

        #region Base Class Overrides

        /// <summary>
        /// Gets a user-friendly name for the view.
        /// </summary>
        /// <returns>
        /// The user-friendly name.
        /// </returns>
        protected override string GetSaveFileName()
        {
            // For a device named Unit1 this gives "HSM Detail Monitor - Unit1".
            return string.Format(DisplayName + " - {0}", m_device.Name);
        }

        #endregion

        #region Refresh Helpers

        private void StartDiscoveryMyDomain()
        {
            // Set before any request, so Refresh and Save are disabled at once.
            IsDiscoveryInProgress = true;

            // Written before the resync request, so the domain-only option is in place when the
            // resync is issued.
            m_device.SetAttributeData(MibAttributes.HssDiscover, (int)DiscoveryOptions.HssMastersDomainOnly, 0);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.emmReSyncHssDiscover,
                ev =>
                {
                    // Waits 2000 ms after the resync reply before reading the counter; the handler
                    // disables and disposes the timer first, so it fires once.
                    var tmr = new System.Timers.Timer(2000);
                    tmr.Elapsed += (o, e) =>
                    {
                        tmr.Enabled = false;
                        tmr.Dispose();

                        m_device.GetDataRequest(
                            BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter,
                            counter =>
                            {
                                // Any failure ends discovery with no message, and DiscoveryItems
                                // keeps its old contents because it hasn't been cleared yet.
                                if ((counter == null) ||
                                    (counter.Error != null) ||
                                    (counter.Responce == null) ||
                                    (counter.Responce.DataObject == null))
                                {
                                    IsDiscoveryInProgress = false;
                                    return;
                                }

                                // Looks like this is what causes the "sudden" flash out
                                // of the existing data. It happens immediately instead of 
                                // waiting for the response to be processed.  
                                // It's not a "bad" thing, because it makes the data refresh a lot
                                // more noticeable and users know exactly what's going on. 
                                Dispatch.OnUiThread(() => DiscoveryItems.Clear());

                                // With a zero count, the list has already been cleared, so it ends
                                // up empty and no table request is made.
                                if ((int)counter.Responce.DataObject == 0)
                                {
                                    IsDiscoveryInProgress = false;
                                    return;
                                }

                                m_device.GetDataRequest(BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTable,
                                    table =>
                                    {
                                        if ((table == null) ||
                                            (table.Error != null) ||
                                            (table.Responce == null) ||
                                            (table.Responce.DataObject == null))
                                        {
                                            IsDiscoveryInProgress = false;
                                            return;
                                        }

                                        _discoveryItems = (ITableDataList<IHssDiscoveryItem>)table.Responce.DataObject;
                                        // Elapsed and the device callbacks may run off the UI
                                        // thread, so every change to the bound collection is
                                        // posted through Dispatch.OnUiThread.
                                        _discoveryItems.ForEach(a => Dispatch.OnUiThread(() => DiscoveryItems.Add(a)));

                                        IsDiscoveryInProgress = false;
                                    });
                            });
                    };

                    // The timer starts only inside the resync reply, so the two-second wait is
                    // counted from that reply.
                    tmr.Enabled = true;
                });
        }

        #endregion

        #region Callback

        void tp(AsyncResponceEventArgs<IUIResponse> counter)
        {
            // On failure, Items and m_origItems are left as they were, busy is cleared and the
            // communication error is shown.
            if ((counter == null) ||
                (counter.Error != null) ||
                (counter.Responce == null) ||
                (counter.Responce.DataObject == null))
            {
                IsBusy = false;
                UnableToCommunicateMesage();
                return;
            }

            // Both lists are emptied before the count is checked, so a count of zero leaves an
            // empty table on screen.
            Items.Clear();

            if (m_origItems != null)
            {
                m_origItems.Clear();
            }
            else
            {
                // m_origItems is created on the first successful count and reused after that.
                m_origItems = new EthernetHscList();
            }

            if ((int)counter.Responce.DataObject == 0)
            {
                IsBusy = false;
            }
            else
            {
                // Only a nonzero count fetches the table; tr gets each of its rows.
                m_device.GetDataRequest(BLConsts.eMPBLInterrupts.emmGetHscMonitorTable,
                                        table =>
                                         {
                                             if ((table == null) ||
                                                 (table.Error != null) ||
                                                 (table.Responce == null) ||
                                                 (table.Responce.DataObject == null))
                                             {
                                                 // A failed table read after a good count leaves both
                                                 // lists empty, because they were cleared above.
                                                 IsBusy = false;
                                                 UnableToCommunicateMesage();
                                                 return;
                                             }

                                             ((ITableDataList<IEthernetHsc>)table.Responce.DataObject).ForEach(tr);
                                             IsBusy = false;
                                         });
            }
        }

        void tq(AsyncResponceEventArgs<IUIResponse> table)
        {
            if ((table == null) ||
               (table.Error != null) ||
               (table.Responce == null) ||
               (table.Responce.DataObject == null))
            {
                IsBusy = false;
                UnableToCommunicateMesage();
                return;
            }

            ((ITableDataList<IEthernetHsc>)table.Responce.DataObject).ForEach(tr);
            IsBusy = false;
        }

        /// <summary>
        /// Adds the row to both lists, so m_origItems and Items hold the same rows in the same
        /// order.
        /// </summary>
        void tr(IEthernetHsc a)
        {
            m_origItems.Add(a);

            Items.Add(a);
        }


        #endregion
    }
}
