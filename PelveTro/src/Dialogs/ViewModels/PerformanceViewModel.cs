/*
 * Drives a performance-monitor dialog for one device. The constructor gets a perf-monitor manager
 * from the data layer, works out which link directions may be chosen, and builds one selection
 * item per site the manager offers. Activation initialises the manager and loads thresholds into
 * the title. The get-data command asks the manager for raw samples, shows or hides the Ethernet
 * table by the chosen site, and replaces Items with the response. Interval and site commands only
 * set Manager.Interval or Manager.MonitorSite, while clearing, saving and file naming are passed
 * through to the manager, which holds the data the dialog shows.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel.Composition;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Converters;
using PelveTro.Dialogs.ViewModels.PerformanceMonitor;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Items hold IPerformanceData rows; m_device, m_origItems and DEVICE_TITLE are inherited,
    /// since they are not declared here.
    /// </summary>
    internal sealed class PerformanceViewModel : DialogScreenBase<IPerformanceData>, IMultiWindowItem, IHaveHelpId
    {
        #region Properties

        /// <summary>
        /// The spaces around the text let it sit between the device title and the device name, e.g.
        /// DEVICE_TITLE + " Performance Monitor " + name.
        /// </summary>
        private const string WINDOW_NAME = " Performance Monitor ";

        /// <summary>
        /// True only when both link directions can be shown; a BTS always gets UpLinkVisible false,
        /// so a BTS dialog never offers the site switch.
        /// </summary>
        public bool SiteSwitchEnabled
        {
            get
            {
                return UpLinkVisible && DownLinkVisible;
            }
        }

        public bool SiteSwitchDisabled
        {
            get
            {
                return !SiteSwitchEnabled;
            }
        }       
        private bool _isDataToPresent;        
        /// <summary>
        /// Both are set once in the constructor; as auto-properties they raise no change
        /// notification.
        /// </summary>
        public bool UpLinkVisible { get; set; }
        public bool DownLinkVisible { get; set; }
       
        private bool _isEthernetTableVisible;
        public bool IsEthernetTableVisible
        {
            get
            {
                return _isEthernetTableVisible;
            }
            set
            {
                _isEthernetTableVisible = value;
                NotifyOfPropertyChange(() => IsEthernetTableVisible);
            }
        }

        public bool IsDataToPresent
        {
            get
            {
                return _isDataToPresent;
            }

            set
            {
                // The equality guard stops a notification on every collection change while the
                // value stays the same, e.g. when the second row is added.
                if (_isDataToPresent == value)
                {
                    return;
                }

                _isDataToPresent = value;
                NotifyOfPropertyChange(() => IsDataToPresent);
            }
        }

        public IPmTitleProvider Title { get; private set; }

        public IPerfMonitorManager Manager { get; private set; }

        /// <summary>
        /// Reading this property has a side effect: when the device is not accessible it shows the
        /// communication-failure message before returning false, so callers only need to return on
        /// false.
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

        public List<PerfMonitorSelectionItem> PerfMonitorSelectionItemsList { get; private set; }

        #endregion Properties

        /// <summary>
        /// Chains to the keyed constructor with a default WindowKey.
        /// </summary>
        public PerformanceViewModel(IDevice device) : this(device, default(WindowKey))
        {
        }

        public PerformanceViewModel(IDevice device, WindowKey key) : base(device, key)
        {
            // Point-to-point devices get only the bare window name; others get the device title
            // before it and the device name after it.
            if (device is IBtsPtp || device is ICpePtp)
            {
                DisplayName = WINDOW_NAME;
            }
            else
            {
                DisplayName = DEVICE_TITLE + WINDOW_NAME + m_device.Name;
            }

            // Manager must be set before Title and CreatePmOptions, which both read it.
            Manager = IoC.Get<IDataAccess>().DataLayer.GetPerfMonitorManager(device);

            Items = new ObservableCollection<IPerformanceData>();
            // The subscription keeps IsDataToPresent in step with Items, including clears.
            Items.CollectionChanged += ItemsCollectionChangedHandler;

            Title = Manager.GetTitleProvider();

            // Uplink is offered only for a non-BTS device that is accessible and supports PM.
            // Downlink is offered for any BTS, and otherwise only for a remote CPE whose sector
            // BTS supports PM.
            UpLinkVisible = !(device is IBts) && device.IsAccessible && device.Support.PmSupported;
            DownLinkVisible = device is IBts ? true : device is ICpeRemote && IoC.Get<IDataAccess>().Sector.Bts.Support.PmSupported;

            CreatePmOptions();
        }

        private void ItemsCollectionChangedHandler(object sender, NotifyCollectionChangedEventArgs e)
        {
            IsDataToPresent = Items.Count > 0;
        }

        #region Commands

        /// <summary>
        /// Each command getter builds a new ActionCommand on every read.
        /// </summary>
        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(TryClose);
            }
        }

        public ICommand ThresholdsCommand
        {
            get
            {
                return ActionCommand.Do(OpenThresholdeWindow);
            }
        }

        public ICommand SetIntervalCommand
        {
            get
            {
                return ActionCommand<string>.Do(SetInterval);
            }
        }

        public ICommand SetSiteCommand
        {
            get
            {
                return ActionCommand<string>.Do(SetSite);
            }
        }

        public ICommand SaveCommand
        {
            get
            {
                // Tab is the delimiter that reaches FlushDataToFile and Manager.SaveToFile.
                return ActionCommand.Do(() => SaveToFile("\t"));
            }
        }

        public ICommand GetDataCommand
        {
            get
            {
                return ActionCommand.Do(RequestData);
            }
        }

        public ICommand ClearCommand
        {
            get
            {
                // A full clear empties Items and also the manager's stored data.
                return ActionCommand.Do(() => ClearData(true));
            }
        }

        public ICommand HelpCommand
        {
            get
            {
                return ActionCommand.Do(()
                    => MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported,
                                                                       DisplayName,
                                                                       MessageBoxButton.OK,
                                                                       MessageBoxImage.None));
            }
        }

        #endregion Commands

        protected override void OnActivate()
        {
            // Init runs before the base activation and before the thresholds request.
            Manager.Init();
            base.OnActivate();
            IsBusy = true;
            Manager.GetThresholds(thresh =>
            {
                // Busy is reset first, so every outcome of the request ends the busy state.
                IsBusy = false;
                if (thresh == null || thresh.Error != null || thresh.Responce == null)
                {
                    UnableToCommunicateMesage();
                    return;
                }

                // The title is refreshed from Manager.Thresholds, not from the callback argument.
                Title.UpdateTitle(Manager.Thresholds);
            });
        }

        private void OpenThresholdeWindow()
        {
            if (!IsDeviceAccessable)
            {
                return;
            }

            // Shown modally, so this returns only when the thresholds dialog closes.
            IoC.Get<IWindowManager>().ShowDialog(new ThresholdsViewModel(Manager));
        }

        private void RequestData()
        {
            if (!IsDeviceAccessable)
            {
                return;
            }

            IsBusy = true;
            Manager.GetRawData(perfMon =>
            {
                // Busy must be reset here because the early return skips the reset at the end;
                // existing rows stay in place on failure.
                if (perfMon == null || perfMon.Error != null || perfMon.Responce == null)
                {
                    UnableToCommunicateMesage();
                    IsBusy = false;
                    return;
                }

                // Sites not listed leave IsEthernetTableVisible as it was. BTS link sites show the
                // table only when this dialog's device is a BTS.
                switch (Manager.MonitorSite)
                {
                    case PerfMonSite.BtsUpLink:
                    case PerfMonSite.BtsDownLink:
                        IsEthernetTableVisible = m_device is IBts;
                        break;
                    case PerfMonSite.BtsDownLinkBaseStation:
                    case PerfMonSite.HsuUpLinkBaseStation:
                        IsEthernetTableVisible = false;
                        break;
                    case PerfMonSite.HsuDownLink:
                    case PerfMonSite.BtsUpLinkBaseStation:
                    case PerfMonSite.HsuDownLinkBaseStation:
                    case PerfMonSite.HsuUpLink:
                        IsEthernetTableVisible = true;
                        break;
                }

                // This is a partial clear: only Items are emptied and the manager keeps its data.
                ClearData();
                m_origItems = perfMon.Responce; //this is done in order that the perf monitor will bind to values return from the collection
                // Adding row by row raises CollectionChanged for each row, so IsDataToPresent
                // turns true on the first add.
                m_origItems.ForEach(a => Items.Add(a));
                Title.UpdateTitle(Manager.Thresholds);
                IsBusy = false;
            });
        }

        private void SetInterval(string param)
        {
            // Unknown strings leave the interval unchanged.
            switch (param)
            {
                case "Day":
                    Manager.Interval = PmInterval.ADayAgo;
                    break;
                case "Current":
                    Manager.Interval = PmInterval.Current;
                    break;
                case "Quarter":
                    Manager.Interval = PmInterval.QuarterAgo;
                    break;
            }
        }

        private void SetSite(string param)
        {
            // Only "UpLink" and "DownLink" are mapped, both to BTS sites; any other string is
            // ignored.
            switch (param)
            {
                case "UpLink":
                    Manager.MonitorSite = PerfMonSite.BtsUpLink;
                    break;
                case "DownLink":
                    Manager.MonitorSite = PerfMonSite.BtsDownLink;
                    break;
            }
        }

        private void ClearData(bool full = false)
        {
            // The null checks make a missing Items or Manager a no-op rather than an exception.
            if (Items != null)
            {
                Items.Clear();
            }

            if ((full) && (Manager != null))
            {
                Manager.ClearData();
            }
        }

        protected override string GetSaveFileName()
        {
            return Manager.GetFileName();
        }

        protected override void FlushDataToFile(string fileName, string delimeter)
        {
            Manager.SaveToFile(fileName, delimeter);
        }

        #region Private methods

        private void CreatePmOptions()
        {
            // A plain List filled once from the constructor; later changes to it would not notify
            // the view.
            PerfMonitorSelectionItemsList = new List<PerfMonitorSelectionItem>();

            PerfMonSiteEnumToIconConverter converter = new PerfMonSiteEnumToIconConverter();

            foreach (PerfMonSite perfMonSite in Manager.AvailablePmOptions)
            {
                // The per-iteration copy gives each command its own captured site value.
                PerfMonSite pmOption = perfMonSite;
                // The converter parameter picks the output: "Text" for the label and "Icon" for
                // the icon resource.
                string text = converter.Convert(pmOption, null, "Text", null).ToString();
                object iconResource = converter.Convert(pmOption, null, "Icon", null);

                // The command argument is ignored; invoking it only sets the manager's site to
                // this option.
                ICommand command = ActionCommand<object>.Do(a => SetSite(pmOption));
                PerfMonitorSelectionItemsList.Add(new PerfMonitorSelectionItem(command, text, iconResource));
            }
        }

        private void SetSite(PerfMonSite option)
        {
            Manager.MonitorSite = option;
        }

        #endregion Private methods

        #region IMultiWindowItem

        public Action CloseItem { get; set; }

        /// <summary>
        /// The explicit implementation forwards to the screen's own TryClose.
        /// </summary>
        void IMultiWindowItem.TryClose() { TryClose(); }

        #endregion IMultiWindowItem

        #region IDockableItem
        public void BringToFront()
        {
            // Setting IsOnTop to true and then back to false lets bound views see it set and then
            // cleared, so the window is not left pinned on top.
            IsOnTop = true;
            IsOnTop = false;
        }
        #endregion IDockableItem

        #region IHasHelpId
        public string HelpID
        {
            get
            {
                string type;

                // The suffix depends on the device kind and is appended to the full type name,
                // e.g. a BTS yields "PelveTro.Dialogs.ViewModels.PerformanceViewModelHbs".
                if (m_device is IBts)
                {
                    type = "Hbs";
                }
                else if (m_device is ICpeDirect)
                {
                    type = "HsuDirect";
                }
                else
                {
                    type = "Hsu";
                }
                return string.Concat(GetType(), type);
            }
        }
        #endregion IHasHelpId
    }
}
