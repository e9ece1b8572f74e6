/*
 * Selects an order on the map when the user clicks near the line between its donor and small cell.
 * The click position is widened into a small pixel box, which is converted to a geographic
 * rectangle. Every item in the map's first InformationLayer is deselected, and then the first item
 * whose two locations pass IntersectWithLine against that rectangle is selected. Clicks do nothing
 * while the working mode is None.
 */
using System;
using System.Collections.Generic;
using System.Collections.Extensions;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using Caliburn.Micro;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;
using VelmeVan.Map.ViewModels;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Interactivity
{
    public class MapSelectionBehavior : Behavior<RadMap>
    {
        private const int MAP_SELECTION_RADIUS_WIDTH = 5;
        private const int MAP_SELECTION_RADIUS_HEIGHT = 10;

        /// <summary>
        /// This field is static and every instance's constructor overwrites it, so all instances
        /// and the static click handler share the last resolved service.
        /// </summary>
        private static IFtaSharedDataService _sharedData;

        public MapSelectionBehavior()
        {
            _sharedData = IoC.Get<IFtaSharedDataService>();
        }

        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedObject.MapMouseClick += MapMouseClickHandler;
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            AssociatedObject.MapMouseClick -= MapMouseClickHandler;
        }

        /// <summary>
        /// The map comes from the event source rather than AssociatedObject, which lets the handler
        /// be static.
        /// </summary>
        public static void MapMouseClickHandler(Object sender, MapMouseRoutedEventArgs e)
        {

           var map =  e.Source as RadMap;

           if (map == null) return;
           ManageSelection(map,e.Location.GetPoint(map));
        }

        private static void ManageSelection(RadMap map,Point mouseCurrentPoint)
        {
            if (_sharedData == null)
                return;
            if (_sharedData.FtaWorkingMode == FtaModes.None)
                return;
            var layer = map.Items.OfType<InformationLayer>().FirstOrDefault();

            if (layer == null) return;

            // The box spans ±5 pixels across and ±10 pixels up and down; for example, a click at
            // (100, 200) gives (95, 190) to (105, 210).
            var startPint = new Point(mouseCurrentPoint.X - MAP_SELECTION_RADIUS_WIDTH, mouseCurrentPoint.Y - MAP_SELECTION_RADIUS_HEIGHT);
            var endPoint = new Point(mouseCurrentPoint.X + MAP_SELECTION_RADIUS_WIDTH, mouseCurrentPoint.Y + MAP_SELECTION_RADIUS_HEIGHT);
            var rect = new LocationRect(
                        map.SpatialReference.LogicalToGeographic(Location.PixelToLogical(map, startPint)),
                        map.SpatialReference.LogicalToGeographic(Location.PixelToLogical(map, endPoint))
                        );
            // Each item in the layer must be an FtaMapObjectViewModel, or the copy into this typed
            // array throws.
            var items = new FtaMapObjectViewModel[layer.Items.Count];
            layer.Items.CopyTo(items, 0);
            // Everything is deselected first, so a click that hits no line clears the current
            // selection.
            items.ForEach(a=>
            {
                 a.IsOrderSelected = false;
            });


            // Only the first hit, in layer order, is selected; later overlapping items are left
            // unselected.
            foreach (var item in items)
            {
                if (rect.IntersectWithLine(item.DonorLocation, item.SmallCellLocation))
                {
                    item.IsOrderSelected = true;
                    return;
                }
            }

        }
    }
}
