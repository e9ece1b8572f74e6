/*
 * Attaches to a Telerik DynamicLayer and registers itself as that layer's item source. When the
 * map asks for items, it returns one BTS marker for the current sector, followed by one marker per
 * device in Items, with the marker type chosen from each device's mobility type. The BTS view
 * model is cached across requests and disposed during cleanup. Cleanup runs only once, on
 * whichever comes first of unload or detach.
 */
using System.Windows;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;

using System.Collections.Generic;
using LogoFX.ViewModels;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using System.Windows.Interactivity;
using Caliburn.Micro;

using PelveTro.MainScreen.ViewModels;

namespace PelveTro
{
    public class MapDynamicSourceBehavior : Behavior<DynamicLayer>, IMapDynamicSource
    {
        #region Constants

        /// <summary>
        /// Default is null, and while it stays null ItemsRequest returns only the BTS marker.
        /// </summary>
        public static readonly DependencyProperty ItemsProperty = DependencyProperty.Register(
                        "Items",
                        typeof(IViewModelsCollection<IObjectViewModel>),
                        typeof(MapDynamicSourceBehavior),
                        new UIPropertyMetadata(null));

        #endregion // Constants

        #region Data Members

        /// <summary>
        /// Both the Unloaded handler and OnDetaching call CleanUp, so this flag stops the
        /// unsubscribe and Dispose from running twice.
        /// </summary>
        private bool _isClean;

        /// <summary>
        /// Created lazily in CreateBtsMapViewModels and reused by every later request until CleanUp
        /// disposes it.
        /// </summary>
        private BtsDeviceViewModel _btsCorrespondChild;

        #endregion //Data Members

        #region Public Properties

        public IViewModelsCollection<IObjectViewModel> Items
        {
            get
            {
                return (IViewModelsCollection<IObjectViewModel>)GetValue(ItemsProperty);
            }

            set
            {
                this.SetValue(ItemsProperty, value);
            }
        }

        #endregion // Public Properties

        #region Overrides

        protected override void OnAttached()
        {
            base.OnAttached();

            // Assigning this makes the layer call ItemsRequest whenever it needs items.
            this.AssociatedObject.DynamicSource = this;
            this.AssociatedObject.Unloaded += AssociatedObjectUnloaded;
        }

        protected override void OnDetaching()
        {
            CleanUp();

            base.OnDetaching();
        }

        #endregion // Overrides

        #region Event Handling

        private void AssociatedObjectUnloaded(object sender, RoutedEventArgs e)
        {
            CleanUp();
        }

        private void CleanUp()
        {
            if (_isClean)
                return;

            _isClean = true;
            
            this.AssociatedObject.Unloaded -= AssociatedObjectUnloaded;

            if (_btsCorrespondChild != null)
            {
                _btsCorrespondChild.Dispose();
            }
        }
        #endregion // Event Handling

        #region IMapDynamicSource Members

        /// <summary>
        /// The BTS marker is always placed first in the result, ahead of the device markers.
        /// </summary>
        public void ItemsRequest(object sender, ItemsRequestEventArgs e)
        {
            List<object> result = new List<object>();

            // One hotspot instance is shared by every device marker created in this request.
            HotSpot midBottom = new HotSpot
                {
                    X = 0.5,
                    Y = 0.5,
                };

            result.AddRange(CreateBtsMapViewModels(e.MinZoom));

            if (Items != null)
            {
                foreach (var item in Items)
                {
                    // Hard cast: an item that is not a DeviceViewModel<IDevice> throws instead of
                    // being skipped.
                    var dev = (DeviceViewModel<IDevice>) item;

                    if (dev.Model != null)
                    {

                        MapItemViewModelBase deviceViewModel = null;

                        // The model must be both an ICpeRemote and an IMobilityDevice, or the
                        // casts throw. Fixed and Reserved share the plain antenna view model, and
                        // both invalid types map to the residential one.
                        switch (((IMobilityDevice) (ICpeRemote)dev.Model).MobilityType)
                        {
                            case MobilityTypes.MobilityType_Mobile:
                                deviceViewModel = new AntennaMobileViewModel();
                                break;

                            case MobilityTypes.MobilityType_Nomadic:
                                deviceViewModel = new AntennaNomadicViewModel();
                                break;

                            case MobilityTypes.MobilityType_Fixed:
                            case MobilityTypes.Reserved:
                                deviceViewModel = new MapAntennaViewModel();
                                break;

                            case MobilityTypes.InvalidMinorType:
                            case MobilityTypes.InvalidType:
                                deviceViewModel = new AntennaResidentialViewModel();
                                break;                    
                        }

                        // A mobility type with no case above leaves this null, so that device gets
                        // no marker.
                        if (deviceViewModel == null)
                            continue;

                        deviceViewModel.ItemHotSpot = midBottom;
                        deviceViewModel.CorrespondChild = dev;

                        result.Add(deviceViewModel);                    
                    }
                }
            }
        
            // When there is no sector and Items is null, the request completes with an empty list.
            e.CompleteItemsRequest(result);
        }

        /// <summary>
        /// Returns zero or one marker, depending on whether the data access layer currently has a
        /// sector.
        /// </summary>
        private IEnumerable<MapItemViewModelBase> CreateBtsMapViewModels(double zoomLevel)
        {
            List<MapItemViewModelBase> result = new List<MapItemViewModelBase>();
            HotSpot defaultHotSpot = new HotSpot
            {
                X = 0.5,
                Y = 0.5,
            };

            // Resolved on each call, so a sector that appears later is picked up by the next
            // request.
            ISector sector = IoC.Get<IDataAccess>().Sector;

            if (sector != null)
            {
                // The cached child is rebuilt only when it is missing or has lost its map data,
                // and is otherwise reused as is.
                if (_btsCorrespondChild == null || _btsCorrespondChild.MapData == null)
                {
                    _btsCorrespondChild = new BtsDeviceViewModel(sector.Bts)
                    {
                        MapData = DeviceViewModel<IDevice>.MapDataCreator((IDevice) sector.Bts),
                    };
                }

                // A new marker wrapper is built on every request around the same cached child.
                MapItemViewModelBase deviceViewModel = new BtsMapAntennaViewModel
                {
                    ItemHotSpot = defaultHotSpot,
                    CorrespondChild = _btsCorrespondChild
                };

                // Copied from the static flag on every request, so a change to ShowDetails shows
                // up at the next items request.
                deviceViewModel.CorrespondChild.MapData.ShowDetailsEnabled = MapControlViewModel.ShowDetails;

                result.Add(deviceViewModel);
            }

            return result;
        }

        #endregion // IMapDynamicSource Members
    }
}
