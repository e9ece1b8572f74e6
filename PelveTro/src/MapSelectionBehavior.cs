/*
 * Turns clicks on a Telerik RadMap into selection of antenna items on its DynamicLayer. Left
 * clicks come through MapMouseClick and right clicks through MouseRightButtonDown. Both pass a
 * pixel point to ManageSelection, which builds a geographic hit rectangle and updates each antenna
 * item's IsSelected from the Ctrl key and the current selection. It then sets one shared command
 * restriction on every selected device.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interactivity;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using MapAntennaViewModel = PelveTro.MainScreen.ViewModels.MapAntennaViewModel;

namespace PelveTro
{
    public class MapSelectionBehavior : Behavior<RadMap>
    {
        /// <summary>
        /// These are the half-width and half-height in pixels of the hit area around the cursor, so
        /// the whole area is 30 by 50 pixels.
        /// </summary>
        private const int MAP_SELECTION_RADIUS_WIDTH = 15;
        private const int MAP_SELECTION_RADIUS_HEIGHT = 25;

        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedObject.MapMouseClick += MapMouseClickHandler;
            AssociatedObject.MouseRightButtonDown += MouseRightButtonDown;
        }

        protected override void OnDetaching()
        {
            base.OnDetaching();
            AssociatedObject.MapMouseClick -= MapMouseClickHandler;
            AssociatedObject.MouseRightButtonDown -= MouseRightButtonDown;
        }

        public static void MapMouseClickHandler(object sender, MapMouseRoutedEventArgs e)
        {
            var map = e.Source as RadMap;

            if (map == null)
            {
                return;
            }

            ManageSelection(map, e.Location.GetPoint(map), true);
        }

        private static void MouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            var map = e.Source as RadMap;

            if (map != null)
            {
                ManageSelection(map, e.GetPosition(map), false);
                return;
            }

            // Right clicks over an item may come from the DynamicLayer, and its MapControl then
            // supplies the map and the coordinate frame.
            var dynamicLayer = e.Source as DynamicLayer;
            
            if (dynamicLayer != null)
            {
                ManageSelection(dynamicLayer.MapControl, e.GetPosition(dynamicLayer.MapControl), false);
            }
        }

        private static void ManageSelection(RadMap map, Point mouseCurrentPoint, bool leftMouseButton)
        {
            var dynamicLayer = map.FindChildByType<DynamicLayer>();
            if (dynamicLayer == null) return;

            // A cursor at (100, 200) gives corners (85, 175) and (115, 225), which are converted
            // from pixel to logical to geographic so they can be matched against item locations.
            var leftTopMouseArea = new Point(mouseCurrentPoint.X - MAP_SELECTION_RADIUS_WIDTH,
                                             mouseCurrentPoint.Y - MAP_SELECTION_RADIUS_HEIGHT);

            var rightBottomMouseArea = new Point(mouseCurrentPoint.X + MAP_SELECTION_RADIUS_WIDTH,
                                                 mouseCurrentPoint.Y + MAP_SELECTION_RADIUS_HEIGHT);
            
            var locationRect = new LocationRect(map.SpatialReference.LogicalToGeographic(Location.PixelToLogical(map, leftTopMouseArea)),
                                                map.SpatialReference.LogicalToGeographic(Location.PixelToLogical(map, rightBottomMouseArea)));

            var dynamicLayerItems = new MapItemViewModelBase[dynamicLayer.Items.Count];
            dynamicLayer.Items.CopyTo(dynamicLayerItems, 0);

            var isSomethingSelected = dynamicLayerItems.Any(item => item.CorrespondChild.IsSelected);
            
            // A right click that lands on an already selected item returns here, leaving every
            // item's selection and restriction unchanged.
            if (isSomethingSelected && !leftMouseButton)
            {
                if (dynamicLayerItems.Where(item => item.CorrespondChild.IsSelected).Any(item => locationRect.Contains(((MapItemChild)item.CorrespondChild.MapData).ItemLocation)))
                {
                    return;
                }
            }
          
            // This is an exact comparison, so Ctrl held together with Shift or Alt counts as not
            // pressed.
            bool wasCTRLPressed = Keyboard.Modifiers == ModifierKeys.Control;
            // This is set after the first hit, so at most one item per click is selected or
            // toggled.
            bool wasLMBPressed = false;

            var selectedDevices = new List<DeviceViewModel<IDevice>>();
            foreach (var item in dynamicLayerItems)
            {
                // Only these antenna types are touched; other layer items keep their state and are
                // never counted.
                if (item is MapAntennaViewModel || item is AntennaResidentialViewModel ||
                        item is BtsMapAntennaViewModel || item is AntennaMobileViewModel || item is AntennaNomadicViewModel)
                {
                    var itemChild = (MapItemChild)item.CorrespondChild.MapData;

                    if (locationRect.Contains(itemChild.ItemLocation) && !wasLMBPressed)
                    {
                        // With an existing selection and no Ctrl, the hit item is forced on and
                        // the rest are cleared, which replaces the selection; otherwise the hit
                        // item toggles.
                        if (isSomethingSelected && !wasCTRLPressed)
                        {
                            item.CorrespondChild.IsSelected = true;
                        }
                        else
                        {
                            item.CorrespondChild.IsSelected = !item.CorrespondChild.IsSelected;
                        }

                        wasLMBPressed = true;
                    }
                    else
                    {
                        // Items that were not hit keep their selection only while Ctrl is held;
                        // without Ctrl they are cleared.
                        item.CorrespondChild.IsSelected = wasCTRLPressed && item.CorrespondChild.IsSelected;
                    }

                    if (item.CorrespondChild.IsSelected)
                    {
                        selectedDevices.Add(item.CorrespondChild);
                    }
                }
            }

            var restriction = GlobalConsts.SelectionRestriction.None;

            // A single selection keeps the restriction at None. Two or more add MultipleDevices,
            // and Link is added only when the set holds both an ICpeRemote and an IBts model.
            if (selectedDevices.Count > 1)
            {
                restriction |= GlobalConsts.SelectionRestriction.MultipleDevices;

                if (selectedDevices.Any(a => a.Model is ICpeRemote))
                {
                    if (selectedDevices.Any(a => a.Model is IBts))
                    {
                        restriction |= GlobalConsts.SelectionRestriction.Link;
                    }
                }
            }

            // Devices that were deselected keep their previous restriction.
            selectedDevices.ForEach(a => a.MapData.CommandsService.Restriction = restriction);
        }
        
    }
}
