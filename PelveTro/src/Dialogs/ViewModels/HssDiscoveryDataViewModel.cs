/*
 * Runs HSS discovery for one selected option and shows the discovered rows in Items.
 * StartDiscovery writes the option to the device's HssDiscover attribute, triggers a resync, waits
 * two seconds, then reads the discovery counter and the discovery table. Activation, Refresh and
 * SetDiscoveryOptionCommand all lead into StartDiscovery, each passing the option currently held.
 * IsBusy covers the whole chain and is cleared on every exit; a failed read also shows the
 * communication error. The received table object is kept in m_origItems, and its rows are posted
 * one at a time onto Items.
 */
using System;
using System.Collections.Extensions;
using System.Collections.ObjectModel;
using System.Windows.Input;
using System.Windows.Threading;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Timer = System.Timers.Timer;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Manages presentation state for the HSS discovery dialog.
    /// </summary>
    internal class HssDiscoveryDataViewModel : DialogScreenBase<IHssDiscoveryItem>, IHaveHelpId
    {
        #region Fields

        /// <summary>
        /// Chosen by the constructor or by SetDiscoveryOption, and reused by activation and
        /// Refresh.
        /// </summary>
        private DiscoveryOptions _discoveryOption;

        #endregion

        #region Properties

        public string HelpID { get { return GetType().ToString(); } }

        public DiscoveryOptions DiscoveryOption
        {
            get { return _discoveryOption; }
            set
            {
                _discoveryOption = value;
                NotifyOfPropertyChange(() => DiscoveryOption);
            }
        }

        #endregion

        #region Constructors

        public HssDiscoveryDataViewModel(IDevice device, DiscoveryOptions discoveryOption)
            : this(device, new WindowKey())
        {
            // Assigns the field directly, so no property change is raised here.
            _discoveryOption = discoveryOption;
        }

        public HssDiscoveryDataViewModel(IDevice device, WindowKey key)
            : base(device, key)
        {
            // Items starts empty, so Save stays disabled until a table with rows arrives.
            Items = new ObservableCollection<IHssDiscoveryItem>();
        }

        #endregion

        #region Base Class Overrides

        protected override void OnActivate()
        {
            DisplayName = "HSS Discovery";

            // Every activation starts a new discovery with the option held at that moment.
            StartDiscovery(_discoveryOption);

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
                return ActionCommand.Do(() => this.TryClose());
            }
        }

        /// <summary>
        /// Gets the command which rereads the HSS Discovery table
        /// </summary>
        public ICommand RefreshCommand
        {
            get
            {
                // Enabled whenever the device is accessible; it reruns discovery with the option
                // last chosen.
                return ActionCommand.When(() => m_device.IsAccessible)
                    .Do(() =>
                    {
                        StartDiscovery(_discoveryOption);
                    });
            }
        }

        /// <summary>
        /// Gets the command which saves all discovered items to a file. 
        /// </summary>
        public ICommand SaveCommand
        {
            get
            {
                // Enabled only when at least one discovered row is shown.
                return ActionCommand.When(() => (Items != null && Items.Count > 0))
                    .Do(() => SaveToFile("\t"));
            }
        }

        public ICommand SetDiscoveryOptionCommand
        {
            get
            {
                // The command parameter is a string key that SetDiscoveryOption maps to an option.
                return ActionCommand<string>.Do(SetDiscoveryOption);
            }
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
            // For a device named Unit1 this gives "HSS Discovery - Unit1".
            return string.Format(DisplayName + " - {0}", m_device.Name);
        }

        #endregion

        private void StartDiscovery(DiscoveryOptions option)
        {
            IsBusy = true;

            // The enum is written as its integer value before the resync, so the resync runs with
            // the option already set.
            m_device.SetAttributeData(MibAttributes.HssDiscover, (int)option, 0);
            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.emmReSyncHssDiscover,
                ev =>
                {
                    // Waits 2000 ms after the resync reply; the handler stops and disposes the
                    // timer before doing anything else, so it fires once.
                    var tmr = new Timer(2000);
                    tmr.Elapsed += (o, e) =>
                    {
                        tmr.Enabled = false;
                        tmr.Dispose();

                        m_device.GetDataRequest(
                            BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter,
                            counter =>
                            {
                                // A failed counter read leaves Items unchanged, clears busy and
                                // shows the communication error.
                                if ((counter == null) ||
                                    (counter.Error != null) ||
                                    (counter.Responce == null) ||
                                    (counter.Responce.DataObject == null))
                                {
                                    IsBusy = false;
                                    UnableToCommunicateMesage();
                                    return;
                                }


                                // Looks like this is what causes the "sudden" flash out
                                // of the existing data. It happens immediately instead of 
                                // waiting for the response to be processed.  
                                // It's not a "bad" thing, because it makes the data refresh a lot
                                // more noticeable and users know exactly what's going on. 
                                Dispatch.OnUiThread(() => Items.Clear());

                                // With a zero count, Items has already been cleared, so the dialog
                                // shows no rows and no table is requested.
                                if ((int)counter.Responce.DataObject == 0)
                                {
                                    IsBusy = false;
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
                                                IsBusy = false;
                                                UnableToCommunicateMesage();
                                                return;
                                            }


                                            // m_origItems becomes the received table object itself
                                            // rather than a list filled row by row.
                                            m_origItems =
                                                (ITableDataList<IHssDiscoveryItem>)table.Responce.DataObject;
                                            // Each row is posted to the UI thread on its own,
                                            // because Elapsed and the device callbacks may run off
                                            // it.
                                            m_origItems.ForEach(a => Dispatch.OnUiThread(() => Items.Add(a)));

                                            IsBusy = false;

                                        });
                            });
                    };

                    tmr.Enabled = true;
                });
        }

        /// <summary>
        /// Maps the four known keys to options; for example "all_radios" sets AllRadios and then
        /// starts discovery with it.
        /// </summary>
        private void SetDiscoveryOption(string param)
        {
            switch (param)
            {
                case "all":
                    DiscoveryOption = DiscoveryOptions.All;
                    break;
                case "hss_masters":
                    DiscoveryOption = DiscoveryOptions.HssMasters;
                    break;
                case "all_radios":
                    DiscoveryOption = DiscoveryOptions.AllRadios;
                    break;
                case "hss_masters_domain_only":
                    DiscoveryOption = DiscoveryOptions.HssMastersDomainOnly;
                    break;
            }

            // Runs for any parameter; an unknown key leaves DiscoveryOption as it was and reruns
            // discovery with that option.
            StartDiscovery(DiscoveryOption);
        }
    }
}
