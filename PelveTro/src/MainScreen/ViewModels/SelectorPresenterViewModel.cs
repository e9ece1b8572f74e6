/*
 * Presents a list of devices as CpeViewModel children with selection, a registration or
 * resource-type filter, and a map locate action. The filtered view is the default collection view
 * of Children, created on the first ChildrenChanged event; members that refresh or replace its
 * filter must not run before then. FilterTypeValue chooses the filter and its option list through
 * UpdateFilter, and FilterValue chooses the option, clearing the selection and refreshing the
 * view. A change to the first selected device's model re-evaluates command availability on the UI
 * thread.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Windows.Data;
using Bindable.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.ViewModels;
using LogoFX.Infra;
using Telerik.Windows.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Extensions;
using System.Windows.Input;
using System.Windows.Threading;

namespace PelveTro.MainScreen.ViewModels
{

    public class SelectorPresenterViewModel : DeviceMonitorViewModelBase
    {
        #region Private Fields

        /// <summary>
        /// Options for the registration filter; the first entry is the initial FilterValue and
        /// passes every remote CPE.
        /// </summary>
        private IList<string> _filterList = new List<string>() { "All", "Registered", "Unregistered" };
        private ICollectionView _filteredChildren;
        private string _filterValue;
      
        #endregion // Private Fields

        #region Ctors

        public SelectorPresenterViewModel(IEnumerable<IDevice> models)
            : base(models, d => new CpeViewModel(d))
        {
            _filterValue = _filterList.First();
            ChildrenChanged += SelectorChildrenChanged;
            // One shared handler instance, so the -= calls below remove exactly what += added.
            PropertyChangedEventHandler handler =
                    (sender, args) => Dispatch.OnUiThread(CommandManager.InvalidateRequerySuggested);
            SelectedItems.CollectionChanged += (s, e) =>
            {
                switch (e.Action)
                {
                    // After any addition, every selected model is unsubscribed and only the first
                    // one is subscribed again, so at most one model drives requery.
                    case NotifyCollectionChangedAction.Add:
                        // Unsubscribe from the previous that was selected
                        if (SelectedItems.Count > 0)
                        {
                            SelectedItems.ForEach(cpeVm =>
                            {
                                if (cpeVm is CpeViewModel)
                                {
                                    (cpeVm as CpeViewModel).Model.PropertyChanged -= handler;
                                }
                            });

                            SelectedItems.First().Model.PropertyChanged += handler;
                        }
                        break;
                    case NotifyCollectionChangedAction.Remove:
                        // Removed items are unsubscribed; a Reset action is not handled here.
                        e.OldItems.Cast<object>().ForEach(cpeVm =>
                        {
                            if (cpeVm is CpeViewModel)
                            {
                                (cpeVm as CpeViewModel).Model.PropertyChanged -= handler;
                            }
                        });
                        break;
                }
            };

            // Filtering

            FilterTypesList = new List<string>() { "Registration", "Resource Type" };
            FilterTypeValue = FilterTypesList.First();
        }

        void SelectorChildrenChanged(object sender, ChildEventArgs<IObjectViewModel> e)
        {
            // The default view is shared with any binding to Children, so filtering here also
            // filters the grid.
            _filteredChildren = CollectionViewSource.GetDefaultView(Children);

            _filteredChildren.Filter = RegisteredFilter();
            // Unsubscribing makes this setup run once, on the first children change, with the
            // registration filter as the start.
            ChildrenChanged -= SelectorChildrenChanged;
        }

        #endregion // Initialize

        #region Property Methods
        /// <summary>
        /// Returns a predicate over CpeViewModel rows; models that are not ICpeRemote are always
        /// hidden.
        /// </summary>
        private Predicate<object> ResourceTypeFilter()
        {
            return (o) =>
            {
                var model = ((CpeViewModel)o).Model as ICpeRemote;

                if (model == null)
                    return false;
                if (_filterValue == "Best Effort")
                    return model.HsuResourceType == BLConsts.HsuResourceTypes.BE;

                // "CIR" keeps only CIR resources; "All" or any other value keeps every remote CPE.
                return _filterValue != "CIR" || model.HsuResourceType == BLConsts.HsuResourceTypes.CIR;
            };

        }

        private Predicate<object> RegisteredFilter()
        {
            return (o) =>
            {
                var model = ((CpeViewModel)o).Model as ICpeRemote;

                if (model == null)
                    return false;

                // "Registered" accepts four link states: Registered, RegisteredReset,
                // RegisteredRecovery and Provisioned.
                if (_filterValue == "Registered")
                    return model.LinkState == BLConsts.eCpeStates.Registered || model.LinkState == BLConsts.eCpeStates.RegisteredReset || model.LinkState == BLConsts.eCpeStates.RegisteredRecovery || model.LinkState == BLConsts.eCpeStates.Provisioned;

                // "Unregistered" keeps only that state; any other value, such as "All", keeps
                // every remote CPE.
                return _filterValue == "Unregistered" ? model.LinkState == BLConsts.eCpeStates.Unregistered : model != null;
            };
        }

        public IList<string> FilterTypesList { get; private set; }

        public string FilterTypeValue { get; set; }

        public string FilterValue
        {
            get
            {
                return _filterValue;
            }
            set
            {
                // Setting the same value returns at once, with no refresh and no notification.
                if (_filterValue == value)
                    return;

                var oldValue = _filterValue;

                _filterValue = value;

                // The hook runs before the property change notification, so listeners see the
                // selection already cleared and the view refreshed.
                OnFilterValueChangedOverride(value, oldValue);

                OnPropertyChanged(() => FilterValue);
            }
        }

        public IList<string> FilterList
        {
            get
            {
                return _filterList;
            }
            set
            {
                _filterList = value;
                NotifyOfPropertyChange(() => FilterList);
            }
        }
		#endregion

        protected virtual void OnFilterValueChangedOverride(string newValue, string oldValue)
        {
            ClearSelection();
            // The predicates read _filterValue on each call, so a refresh is enough to apply the
            // new value.
            _filteredChildren.Refresh();
        }

        /// <summary>
        /// To update filter after change in settings
        /// </summary>
        public void UpdateFilter()
        {
            // An unknown filter type leaves the predicate and options unchanged but still resets
            // the value.
            switch (FilterTypeValue)
            {
                case "Registration":
                    _filteredChildren.Filter = RegisteredFilter();
                    FilterList = new List<string>() { "All", "Registered", "Unregistered" };
                    break;
                case "Resource Type":
                    _filteredChildren.Filter = ResourceTypeFilter();
                    FilterList = new List<string>() { "All", "Best Effort", "CIR" };
                    break;
            }
            // Read after FilterList is replaced, so it takes the first entry of the new list.
            FilterValue = _filterList.First();
            // Needed when FilterValue was already "All": the setter then returns early and would
            // not refresh the new predicate.
            _filteredChildren.Refresh();
        }

        #region Private methods

        private void LocateOnMap()
        {
            var sector = IoC.Get<IDataAccess>().Sector;
            if (sector == null)
                return;
            var mapService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();
            
            mapService.EnableMapView();

            // SelectedItem is read again inside the callback, so a selection change before the geo
            // update completes moves the map to the newer item.
            sector.UpdateDeviceGeoInformation(SelectedItem.Model, result => mapService.LocateOnMap(SelectedItem.Model.GeoInformation.DeviceLatitude, SelectedItem.Model.GeoInformation.DeviceLongitude));
        }


        /// <summary>
        /// Clears the selection of the elements in the cpes grid after sorting.
        /// </summary>
        public void SortingPerformed()
        {
            // Deselects every selected child so the selection does not remain on rows that sorting
            // moved.
            foreach (var item in Children.Where(item => item.IsSelected))
            {
                item.IsSelected = false;
            }
        }

        #endregion
    }
}
