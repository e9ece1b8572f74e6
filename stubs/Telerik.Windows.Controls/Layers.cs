// Stands in for Telerik's map layers: InformationLayer (items placed on the map) and DynamicLayer,
// which asks its IMapDynamicSource for the items of the shown region whenever the map's centre or
// zoom changes, and shows what the source hands back through CompleteItemsRequest.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace Telerik.Windows.Controls.Map
{
    /// <summary>
    /// A plain ItemsControl here, which lays out its items with no regard to any geographic
    /// position; the library's InformationLayer places each item at its location on the map.
    /// </summary>
    public class InformationLayer : ItemsControl
    {
        public RadMap MapControl
        {
            get { return FindMap(this); }
        }

        internal static RadMap FindMap(DependencyObject layer)
        {
            var map = ItemsControl.ItemsControlFromItemContainer(layer) as RadMap;
            var current = layer;
            while (map == null && current != null)
            {
                current = VisualTreeHelper.GetParent(current) ?? LogicalTreeHelper.GetParent(current);
                map = current as RadMap;
            }
            return map;
        }
    }

    public interface IMapDynamicSource
    {
        void ItemsRequest(object sender, ItemsRequestEventArgs e);
    }

    public class DynamicLayer : InformationLayer
    {
        private RadMap _map;

        public DynamicLayer()
        {
            Loaded += (s, e) => Attach();
            Unloaded += (s, e) => Detach();
        }

        public IMapDynamicSource DynamicSource { get; set; }

        private void Attach()
        {
            _map = MapControl;
            if (_map != null)
            {
                DependencyPropertyDescriptor.FromProperty(RadMap.CenterProperty, typeof(RadMap)).AddValueChanged(_map, OnRegionChanged);
                DependencyPropertyDescriptor.FromProperty(RadMap.ZoomLevelProperty, typeof(RadMap)).AddValueChanged(_map, OnRegionChanged);
            }
            RequestItems();
        }

        private void Detach()
        {
            if (_map != null)
            {
                DependencyPropertyDescriptor.FromProperty(RadMap.CenterProperty, typeof(RadMap)).RemoveValueChanged(_map, OnRegionChanged);
                DependencyPropertyDescriptor.FromProperty(RadMap.ZoomLevelProperty, typeof(RadMap)).RemoveValueChanged(_map, OnRegionChanged);
                _map = null;
            }
        }

        private void OnRegionChanged(object sender, EventArgs e)
        {
            RequestItems();
        }

        /// <summary>Asks the source for the items of the region now shown.</summary>
        public void RequestItems()
        {
            var source = DynamicSource;
            var map = _map ?? MapControl;
            if (source == null || map == null)
                return;
            var zoom = map.ZoomLevel;
            var upperLeft = Location.GetCoordinates(map, new Point(0, 0));
            var lowerRight = Location.GetCoordinates(map, new Point(map.ActualWidth, map.ActualHeight));
            // Sends one request for the whole visible area, with MinZoom and MaxZoom both set to
            // the current zoom; the library's DynamicLayer divides the map into the regions of its
            // ZoomGridList and asks once for each region.
            source.ItemsRequest(this, new ItemsRequestEventArgs(this, zoom, zoom, upperLeft, lowerRight));
        }

        internal void CompleteRequest(IEnumerable<object> items)
        {
            Items.Clear();
            if (items == null)
                return;
            foreach (var item in items)
                Items.Add(item);
        }
    }

    public class ItemsRequestEventArgs : EventArgs
    {
        private readonly DynamicLayer _layer;

        public ItemsRequestEventArgs(DynamicLayer layer, double minZoom, double maxZoom, Location upperLeft, Location lowerRight)
        {
            _layer = layer;
            MinZoom = minZoom;
            MaxZoom = maxZoom;
            UpperLeft = upperLeft;
            LowerRight = lowerRight;
        }

        public double MinZoom { get; private set; }
        public double MaxZoom { get; private set; }
        public Location UpperLeft { get; private set; }
        public Location LowerRight { get; private set; }

        /// <summary>Hands the items for the region back to the layer, which shows them instead of the old ones.</summary>
        public void CompleteItemsRequest(IEnumerable<object> items)
        {
            if (_layer.Dispatcher.CheckAccess())
                _layer.CompleteRequest(items);
            else
                _layer.Dispatcher.BeginInvoke(new Action(() => _layer.CompleteRequest(items)));
        }
    }
}
