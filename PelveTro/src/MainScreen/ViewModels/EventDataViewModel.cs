/*
 * Presents trap event logs as child view models and exposes a filtered collection view over them.
 * The view is narrowed by an IPv4 selection and an IPv6 selection, and "All" turns a filter off.
 * Changing either selection re-announces both selections and both address lists, then refreshes
 * the view so the filter predicate runs again. Each address list is rebuilt on every read: "All"
 * followed by the distinct addresses of the children, narrowed by the other selection when one is
 * set. The clear and save commands act on the shared trap catcher manager and are enabled only
 * while it exists, holds events, and this view model is not disposed.
 */
namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives

    using System;
    using System.Linq.Expressions;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Data;
    using System.Windows.Input;
    using Bindable.Linq.Interfaces;
    using Caliburn.Micro;
    using LogoFX.Infra;
    using LogoFX.ViewModels;

    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using Bindable.Linq;

    #endregion

    /// <summary>
    /// View model of a list of events (trap).
    /// </summary>
    public class EventDataViewModel : SelectorViewModel<object, IEventLog>
    {
        #region Consts

        /// <summary>
        /// Sentinel shown first in both address lists. Selecting it, or leaving a selection empty,
        /// turns that address filter off.
        /// </summary>
        private const string ALL_FILTER = "All";

        #endregion

        #region Members

        private readonly IRuntimeSettings _settings;
        /// <summary>
        /// Set during Dispose so that HaveEvents disables both commands from then on.
        /// </summary>
        private bool _disposed;

        #endregion

        #region Properties

        public string SelectedFilterIp
        {
            get
            {
                return _selectedFilterIp;
            }
            set
            {
                // An equal value returns early, so a repeated selection causes no notifications
                // and no view refresh.
                if (_selectedFilterIp == value)
                {
                    return;
                }
                _selectedFilterIp = value;
                OnPropertyChanged(() => SelectedFilterIp);
                OnPropertyChanged(() => SelectedFilterIpV6);
                // Both lists depend on both selections, because each selection narrows the other
                // list, so both lists are re-announced.
                OnPropertyChanged(() => FilterIpList);
                OnPropertyChanged(() => FilterIpV6List);
                // Refresh re-runs Filter over every child with the new selection.
                FilteredEvents.Refresh();
            }
        }

        public string SelectedFilterIpV6
        {
            get
            {
                return _selectedFilterIpV6;
            }
            set
            {
                if (_selectedFilterIpV6 == value)
                {
                    return;
                }
                _selectedFilterIpV6 = value;
                OnPropertyChanged(() => SelectedFilterIpV6);
                OnPropertyChanged(() => SelectedFilterIp);
                OnPropertyChanged(() => FilterIpList);
                OnPropertyChanged(() => FilterIpV6List);
                FilteredEvents.Refresh();
            }
        }

        /// <summary>
        /// Gets the ip filter adresses list
        /// </summary>
        public IEnumerable<string> FilterIpList
        {
            get
            {
                // Builds a fresh bindable query on every read, so the list reflects the current
                // IPv6 selection.
                return _ipFilterList = InitIpFilterList();
            }
        }

        /// <summary>
        /// Gets the ipv6 filter adresses list
        /// </summary>
        public IEnumerable<string> FilterIpV6List
        {
            get
            {
                return _ipV6FilterList = InitIpV6FilterList();
            }
        }

        /// <summary>
        /// Gets the filtered events.
        /// </summary>
        public ICollectionView FilteredEvents
        {
            get
            {
                return _filteredEvents;
            }
        }

        /// <summary>
        /// Gets the last item.
        /// </summary>
        public object LastItem { get; private set; }

        /// <summary>
        /// Gets the settings.
        /// </summary>
        public IRuntimeSettings Settings
        {
            get
            {
                return _settings;
            }
        }

        /// <summary>
        /// Stays null unless the models passed to the constructor implement IList.
        /// </summary>
        private readonly ICollectionView _filteredEvents;

        /// <summary>
        /// Both selections start at "All", so at first every event passes the filter.
        /// </summary>
        private string _selectedFilterIp = ALL_FILTER;

        private string _selectedFilterIpV6 = ALL_FILTER;

        private Bindable.Linq.Interfaces.IBindableCollection<string> _ipFilterList;

        private Bindable.Linq.Interfaces.IBindableCollection<string> _ipV6FilterList;

        /// <summary>
        /// Gets the help ID (fake, to be Win8-like).
        /// </summary>
        /// <value>The help ID.</value>
        public string HelpID { get { return GetType().ToString(); } }



        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="EventDataViewModel"/> class.
        /// </summary>
        /// <param name="models">The event logs.</param>
        public EventDataViewModel(IEnumerable models)
            : base(null, models, model => new EventViewModel(model))
        {
            _settings = IoC.Get<IRuntimeSettings>();

            if (models is IList)
            {
				// The trap catcher manager is flagged busy while the default view is obtained and
				// is cleared right after.
				IoC.Get<IDataAccess>().MpTrapCatcherManager.IsBusy = true;
                _filteredEvents = CollectionViewSource.GetDefaultView(Children);
				IoC.Get<IDataAccess>().MpTrapCatcherManager.IsBusy = false;
                // Assigning the predicate makes the view evaluate every child against the current
                // selections.
                _filteredEvents.Filter = Filter;
            }
        }

        private bool Filter(object item)
        {
            if (!string.IsNullOrEmpty(SelectedFilterIpV6) && !SelectedFilterIpV6.Equals(ALL_FILTER))
            {
                return ((ObjectViewModel<IEventLog>)item).Model.IpV6 == SelectedFilterIpV6;
            }           

            if (!string.IsNullOrEmpty(SelectedFilterIp) && !SelectedFilterIp.Equals(ALL_FILTER))
            {
                // With no IPv6 selection, a specific IPv4 selection keeps only events whose Ip
                // string matches exactly.
                return ((ObjectViewModel<IEventLog>)item).Model.Ip == SelectedFilterIp;
            }

            // This line is reached only when both selections are empty or "All", so every item
            // passes.
            return string.IsNullOrEmpty(SelectedFilterIp) || SelectedFilterIp == ALL_FILTER || ((ObjectViewModel<IEventLog>)item).Model.Ip == SelectedFilterIp;
        }

        #endregion

        #region Implementation of ICommandHandler

        /// <summary>
        /// Gets the clear events command.
        /// </summary>
        public ICommand ClearEventsCommand
        {
            get
            {
                // The command is enabled only while HaveEvents returns true, and a new command is
                // built on each read.
                return ActionCommand.When(HaveEvents).Do(ClearEventsLog);
            }
        }

        /// <summary>
        /// Gets the save events command: the trap catcher asks for the file and writes the log to it.
        /// </summary>
        public ICommand SaveEventsCommand
        {
            get
            {
                return ActionCommand.When(HaveEvents).Do(() => IoC.Get<IDataAccess>().MpTrapCatcherManager.SaveToFile());
            }
        }

        Func<bool> HaveEvents
        {
            get
            {
                // Evaluated on each can-execute query. It returns false after Dispose, when the
                // data access has no trap catcher manager, or when the manager's log is empty.
                return () => !_disposed && Caliburn.Micro.IoC.Get<IDataAccess>().MpTrapCatcherManager != null
                       && Caliburn.Micro.IoC.Get<IDataAccess>().MpTrapCatcherManager.EventLogs.Count > 0;

            }
        }

        void ClearEventsLog()
        {
            // Clears the shared trap catcher log, then rebuilds the IPv4 list and announces it so
            // the bound list drops the addresses of removed events.
            IoC.Get<IDataAccess>().MpTrapCatcherManager.Clear();
            _ipFilterList = InitIpFilterList();
            OnPropertyChanged(() => FilterIpList);
        }

        private IBindableCollection<string> InitIpFilterList()
        {
            if (!string.IsNullOrEmpty(SelectedFilterIpV6) && !SelectedFilterIpV6.Equals(ALL_FILTER))
            {
                return new[] { ALL_FILTER }.AsBindable().Concat(Children.AsBindable<IObjectViewModel>().OfType<EventViewModel>().Where(a => a.Model.IpV6 == SelectedFilterIpV6).Select(a => a.Model.Ip)).Distinct();
            }
            return new[] { ALL_FILTER }.AsBindable().Concat(Children.AsBindable<IObjectViewModel>().OfType<EventViewModel>().Select(a => a.Model.Ip)).Distinct();
        }

        private IBindableCollection<string> InitIpV6FilterList()
        {
            if (!string.IsNullOrEmpty(SelectedFilterIp) && !SelectedFilterIp.Equals(ALL_FILTER))
            {
                // Mirrors the IPv4 list: it is narrowed by the IPv4 selection, and empty or null
                // IPv6 values are dropped so events without IPv6 add no blank entry.
                return new[] { ALL_FILTER }.AsBindable().Concat(Children.AsBindable<IObjectViewModel>().OfType<EventViewModel>().Where(a => a.Model.Ip == SelectedFilterIp).Select(a => a.Model.IpV6).Where(a => !string.IsNullOrEmpty(a))).Distinct();
            }
            return new[] { ALL_FILTER }.AsBindable().Concat(Children.AsBindable<IObjectViewModel>().OfType<EventViewModel>().Select(a => a.Model.IpV6).Where(a => !string.IsNullOrEmpty(a))).Distinct();
        }
        #endregion

        #region Override
        public override void Dispose()
        {
            if (_filteredEvents != null)
            {
                // Detaches the predicate before base disposal so the view no longer calls back
                // into this instance.
                _filteredEvents.Filter = null;
            }
            base.Dispose();
            _disposed = true;
        }

        protected override void OnChildrenChanged(ChildEventArgs<IObjectViewModel> args)
        {
            // Records the item from every child change notification and announces it before the
            // base handling runs.
            LastItem = args.Item;
            OnPropertyChanged(() => LastItem);
            base.OnChildrenChanged(args);
        }

        #endregion

    }
}
