/*
 * Builds the working-order table from the FTA controller's orders. ReadOrder picks the site-walk
 * and/or commissioning lists by the shared working mode, merges orders with the same small-cell
 * coordinates into one entry, adds distances from the GPS service and then calls ShowOrders.
 * ShowOrders filters and sorts the full entry list into the bound Orders collection. Setting
 * SortType or Filter runs ShowOrders again, so only ReadOrder changes which entries exist.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces.Fta;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// The table of working orders beside the map: the orders of the working mode (site walk or
    /// commissioning), orders of one small-cell place shown as one group entry, with the distance
    /// from the user's position, a sort key and a done/not-done filter.
    /// </summary>
    public class WorkingOrderListViewModel : ObjectViewModel
    {
        private readonly IFtaProcessController _controller;
        private readonly IFtaSharedDataService _sharedData;
        /// <summary>
        /// Every entry from the last ReadOrder, before filtering and sorting; Orders is rebuilt
        /// from this list each time.
        /// </summary>
        private readonly List<WorkingOrderElementViewModel> _allOrders = new List<WorkingOrderElementViewModel>();
        private WorkingOrderElementViewModel _selectedOrder;
        /// <summary>
        /// Defaults: nearest first, all orders shown.
        /// </summary>
        private OrdersSortTypes _sortType = OrdersSortTypes.Distance;
        private ShowOrdersFilters _filter = ShowOrdersFilters.All;

        public WorkingOrderListViewModel()
        {
            _controller = IoC.Get<IDataAccess>().FtaController;
            _sharedData = IoC.Get<IFtaSharedDataService>();
            Orders = new ObservableCollection<WorkingOrderElementViewModel>();
        }

        public ObservableCollection<WorkingOrderElementViewModel> Orders { get; private set; }

        public WorkingOrderElementViewModel SelectedOrder
        {
            get { return _selectedOrder; }
            set
            {
                // The old entry is unmarked before the new one is marked, so this setter leaves
                // only the newest entry marked.
                if (_selectedOrder != null)
                {
                    _selectedOrder.RemoveSelection();
                }
                _selectedOrder = value;
                if (_selectedOrder != null)
                {
                    _selectedOrder.SetSelection(_selectedOrder);
                }
                NotifyOfPropertyChange(() => SelectedOrder);
            }
        }

        public OrdersSortTypes SortType
        {
            get { return _sortType; }
            set
            {
                _sortType = value;
                NotifyOfPropertyChange(() => SortType);
                ShowOrders();
            }
        }

        public ShowOrdersFilters Filter
        {
            get { return _filter; }
            set
            {
                // None is ignored: the filter keeps its last value and the list is not rebuilt, so
                // None never becomes the filter in force.
                if (value == ShowOrdersFilters.None)
                {
                    return;
                }
                _filter = value;
                NotifyOfPropertyChange(() => Filter);
                ShowOrders();
            }
        }

        /// <summary>
        /// Rebuilds the entries from the controller's orders of the current working mode.
        /// </summary>
        internal void ReadOrder()
        {
            _allOrders.Clear();
            var orders = new List<IWorkingOrder>();
            if (_controller.WorkingOrders != null)
            {
                // SiteWalk mode takes only site-walk orders and Commissioning only commissioning
                // ones. Any other mode takes both lists, site walk first.
                if (_sharedData.FtaWorkingMode != FtaModes.Commissioning)
                {
                    // A null list counts as empty, here and for the commissioning list below.
                    orders.AddRange(_controller.WorkingOrders.SiteWalkWorkingOrders ?? new List<IWorkingOrder>());
                }
                if (_sharedData.FtaWorkingMode != FtaModes.SiteWalk)
                {
                    orders.AddRange(_controller.WorkingOrders.CommissioningWorkingOrders ?? new List<IWorkingOrder>());
                }
            }
            // Orders are grouped by exact equality of both small-cell coordinates. For example,
            // three orders at (52.1, 4.3) become one group entry, while a lone order gets its own
            // plain entry. Groups keep the order in which their keys first appear.
            foreach (var place in orders.GroupBy(o => new { o.SmallCellLatitude, o.SmallCellLongitude }))
            {
                var group = place.ToList();
                _allOrders.Add(group.Count > 1 ? new WorkingOrderElementViewModel(group) : new WorkingOrderElementViewModel(group[0]));
            }
            try
            {
                // A failure here must not stop the table from being filled, so ShowOrders still
                // runs after the catch.
                UpdateDistances();
            }
            catch (Exception ex)
            {
                // Without a location service (or its library) the distances stay 0.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            ShowOrders();
        }

        /// <summary>
        /// Kept out of line so that loading the location types happens in this call, inside
        /// ReadOrder's try, rather than when ReadOrder itself is compiled.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void UpdateDistances()
        {
            var locator = IoC.Get<IServiceLocator>();
            var factory = locator == null ? null : locator.ServiceFactory<ISingletoneServiceFactory>();
            var gps = factory == null ? null : factory.Service<IFtaGpsLocationService>();
            var location = gps == null ? null : gps.GetCurrentGeoLocation();
            // A missing service chain or the (0, 0) no-fix position leaves every entry's distance
            // untouched.
            if (location == null || (location.Latitude == 0 && location.Longitude == 0))
            {
                return;
            }
            // A position without altitude holds NaN; it is taken as 0 so the distance stays a
            // number.
            var altitude = double.IsNaN(location.Altitude) ? 0 : location.Altitude;
            // The argument order is longitude, then latitude, then altitude.
            _allOrders.ForEach(o => o.CalculateDistance(location.Longitude, location.Latitude, altitude));
        }

        private void ShowOrders()
        {
            // Filtering and sorting are lazy LINQ steps over _allOrders; nothing is evaluated
            // until ToList.
            IEnumerable<WorkingOrderElementViewModel> shown = _allOrders;
            switch (_filter)
            {
                case ShowOrdersFilters.Done:
                    // An entry with a null Order counts as not done: Done leaves it out and
                    // NotDone shows it.
                    shown = shown.Where(o => o.Order != null && o.Order.ResultsExist);
                    break;
                case ShowOrdersFilters.NotDone:
                    shown = shown.Where(o => o.Order == null || !o.Order.ResultsExist);
                    break;
            }
            switch (_sortType)
            {
                case OrdersSortTypes.SmallCellName:
                    shown = shown.OrderBy(o => o.SmallCellName);
                    break;
                case OrdersSortTypes.Distance:
                    // OrderBy is stable, so entries with equal keys, such as distances all still 0
                    // without a position, keep their ReadOrder order.
                    shown = shown.OrderBy(o => o.Distance);
                    break;
                case OrdersSortTypes.DonorSite:
                    shown = shown.OrderBy(o => o.DonorName);
                    break;
                case OrdersSortTypes.OrderStatus:
                    shown = shown.OrderBy(o => o.Status);
                    break;
            }
            // The query is materialised before Orders is cleared, then entries are added one at a
            // time, each raising its own collection change.
            var list = shown.ToList();
            Orders.Clear();
            list.ForEach(Orders.Add);
        }
    }
}
