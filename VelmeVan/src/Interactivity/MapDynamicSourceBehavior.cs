/*
 * Behavior that serves as the item source of a Telerik DynamicLayer. When the layer asks for
 * items, it builds a centred donor marker and a small-cell marker for each bound order. When the
 * request's minimum zoom is exactly 17, it adds name and address labels. It also adds a
 * current-location marker when the GPS position passes a check. Items is read at request time, so
 * the layer shows whatever list is bound when it next asks.
 */
using System.Collections.Generic;
using System.Device.Location;
using System.Linq;
using System.Windows;
using System.Windows.Interactivity;
using Caliburn.Micro;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.Fta;
using VelmeVan.Map.ViewModels;

namespace VelmeVan.Interactivity
{
    public class MapDynamicSourceBehavior : Behavior<DynamicLayer>, IMapDynamicSource
    {
        public static readonly DependencyProperty ItemsProperty =
             DependencyProperty.Register("Items", typeof(List<FtaMapObjectViewModel>),
             typeof(MapDynamicSourceBehavior), new UIPropertyMetadata(null));

        public List<FtaMapObjectViewModel> Items
        {
            get { return (List<FtaMapObjectViewModel>)GetValue(ItemsProperty); }
            set { SetValue(ItemsProperty, value); }
        }

        #region Override Methods

        protected override void OnAttached()
        {
            base.OnAttached();

            // Registering this object as the layer's DynamicSource is what makes the layer call
            // ItemsRequest.
            AssociatedObject.DynamicSource = this;

            // Unloaded and OnDetaching both lead to CleanUp, and the _isClean flag makes the
            // unsubscribe run only once.
            AssociatedObject.Unloaded += AssociatedObjectUnloaded;
        }

        protected override void OnDetaching()
        {
            CleanUp();

            base.OnDetaching();
        }

        #endregion Override Methods

        #region Private Methods

        private void AssociatedObjectUnloaded(object sender, RoutedEventArgs e)
        {
            CleanUp();
        }
        private bool _isClean;
        private void CleanUp()
        {
            if (_isClean)
                return;

            _isClean = true;

            AssociatedObject.Unloaded -= AssociatedObjectUnloaded;
        }
        #endregion Private Methods

        #region Public Methods

        public void ItemsRequest(object sender, ItemsRequestEventArgs e)
        {

            var ss = new List<object>();
            if (Items != null && Items.Any())
            {
                // A single HotSpot at (0.5, 0.5) is shared by every marker and centres each marker
                // on its location.
                HotSpot hot = new HotSpot { X = 0.5, Y = 0.5 };
                Items.ForEach(item =>
                {
                    ss.Add(new DonorViewModel(item.DonorLocation) { ItemHotSpot = hot });
                    ss.Add(new SmallCellViewModel(item.SmallCellLocation) { ItemHotSpot = hot });
                });

                // The labels are added only when MinZoom is exactly 17; any other value yields
                // markers alone.
                if (e.MinZoom.Equals(17))
                {

                    // The anchor lies left of and below the label element, so each label sits
                    // above its point and slightly to the right of it.
                    hot = new HotSpot { X = -0.05, Y = 1.2 };
                    Items.ForEach(item =>
                    {
                        ss.Add(new PointPropertiesViewModel(item.DonorLocation, item.Order.DonorName, item.Order.DonorAddress) { ItemHotSpot = hot });
                        ss.Add(new PointPropertiesViewModel(item.SmallCellLocation, item.Order.SmallCellName, item.Order.SmallCellAddress) { ItemHotSpot = hot });

                    });

                }

            }

            var gps = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtaGpsLocationService>();
            var geo = gps.GetCurrentGeoLocation();
            // The marker is added only when both coordinates floor to non-zero values. For
            // example, latitude 0.7 floors to 0 and suppresses the marker even if the longitude is
            // large.
            if (((int)System.Math.Floor(geo.Latitude)) != 0 && ((int)System.Math.Floor(geo.Longitude)) != 0)
            {
                var location = new Location(geo.Latitude, geo.Longitude);
                // An anchor of (0.5, 1) puts the bottom centre of the marker on the position.
                ss.Add(new CurrentLocationViewModel(location) {ItemHotSpot = new HotSpot(){X = 0.5, Y = 1}});
            }

            // The request is always completed, with an empty list when there are no items and no
            // accepted GPS position.
            e.CompleteItemsRequest(ss);
        }
        
        #endregion Public Methods 
    }
}
