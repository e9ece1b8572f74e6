/*
 * Trigger action that moves a RadMap so that every donor and small-cell point of the bound items
 * is in view, with padding. If there are no points, it centres on the current GPS position. Invoke
 * gathers two points per item and builds a padded bounding rectangle clamped to the map's
 * GeoBounds. It then sets the map's zoom level, rounded down to an even number, and its centre.
 * Setting KeepPreforming to false turns the action off.
 */
using System;
using System.Collections.Generic;
using System.Device.Location;
using System.Linq;
using System.Windows;
using System.Windows.Interactivity;
using Caliburn.Micro;
using Telerik.Windows.Controls;
using Telerik.Windows.Controls.Map;
using WmuxDALIntefaces;
using VelmeVan.Map.ViewModels;

namespace VelmeVan.Interactivity
{
    public class MapBestViewOnItemsAction : TriggerAction<DependencyObject>
    {
        /// <summary>
        /// Fallback padding in degrees, used when the spans of both axes are zero.
        /// </summary>
        private const double DELTA_COSNST = 0.2;
        /// <summary>
        /// Padding on each side, as a fraction of the span of the points on that axis.
        /// </summary>
        private const double DELTA_PRECENT = 0.4;
        /// <summary>
        /// Half the width, in degrees, of the small box built around the GPS position.
        /// </summary>
        private const double VIEW_DELTA = 0.001;

        public static readonly DependencyProperty MapControlProperty =
            DependencyProperty.Register("MapControl", typeof(RadMap), typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(null));

        public static readonly DependencyProperty ItemsOnBestViewProperty =
            DependencyProperty.Register("ItemsOnBestView", typeof(List<FtaMapObjectViewModel>),typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(null));

        /// <summary>
        /// Defaults to true, so the action runs unless this is bound or set to false.
        /// </summary>
        public static readonly DependencyProperty KeepPreformingProperty =
            DependencyProperty.Register("KeepPreforming", typeof(bool), typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(true));

        public RadMap MapControl
        {
            get { return (RadMap)GetValue(MapControlProperty); }
            set { SetValue(MapControlProperty, value); }
        }

        public List<FtaMapObjectViewModel> ItemsOnBestView
        {
            get { return (List<FtaMapObjectViewModel>)GetValue(ItemsOnBestViewProperty); }
            set { SetValue(ItemsOnBestViewProperty, value); }
        }

        public bool KeepPreforming
        {
            get { return (bool)GetValue(KeepPreformingProperty); }
            set { SetValue(KeepPreformingProperty, value); }
        }

        protected override void Invoke(object parameter)
        {
            // A missing map or item list, or KeepPreforming set to false, makes the trigger do
            // nothing.
            if (MapControl == null || ItemsOnBestView == null || (!KeepPreforming)) return;

            var mapObjects = new List<MapObject>();
            // Both ends of each order are added so that the rectangle covers the donor and the
            // small cell.
            ItemsOnBestView.ForEach(a =>
            {
                mapObjects.Add(new MapObject(a.DonorLocation));
                mapObjects.Add(new MapObject(a.SmallCellLocation));

            });
 
            var isLocationFound = true;
            // isLocationFound starts as true and can be cleared only by the GPS path.
            var rect = mapObjects.Any() ? CalculateBestViewRectangle(mapObjects) : ShowCurrentPossition(out isLocationFound);
            // The rectangle is tied to this map before its ZoomLevel and Center are read below.
            rect.MapControl = MapControl;
            int zoomLevel = 1;
            // Without a usable GPS fix the map is zoomed out to level 1 but still centred on the
            // box.
            if (isLocationFound)
            {
                zoomLevel = rect.ZoomLevel;
                // Odd zoom levels are reduced by one, for example 13 becomes 12, so the view is
                // never zoomed in more than computed.
                if (zoomLevel % 2 != 0)
                {
                    zoomLevel--;
                }
            }
 

            MapControl.ZoomLevel = zoomLevel;
            MapControl.Center = rect.Center;

        }


        /// <summary>
        /// Returns a 0.002-degree square around the GPS position and reports through the out flag
        /// whether that position looks real.
        /// </summary>
        private LocationRect ShowCurrentPossition(out bool isLocationFound)
        {
            isLocationFound = true;
            var gps = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<WmuxDALIntefaces.Interfaces.Fta.IFtaGpsLocationService>();
            var geo = gps.GetCurrentGeoLocation();
            // The fix counts as missing only when both coordinates floor to 0, that is when each
            // lies in [0, 1). For example, (0.4, 0.7) is missing, while (-0.4, 0.7) floors to (-1,
            // 0) and is kept.
            if (((int)Math.Floor(geo.Latitude)) == 0 && ((int)Math.Floor(geo.Longitude)) == 0)
            {
                isLocationFound = false;
                
            }
            var location1 = new Location(geo.Latitude - VIEW_DELTA, geo.Longitude - VIEW_DELTA);
            var location2 = new Location(geo.Latitude + VIEW_DELTA, geo.Longitude + VIEW_DELTA);
 
            return new LocationRect(location1, location2);

        }

        /// <summary>
        /// Needs at least one object, since it reads mapObjects[0] to seed the minimum and maximum
        /// values before scanning all items.
        /// </summary>
        private LocationRect CalculateBestViewRectangle(List<MapObject> mapObjects)
        {
            var firstItem = mapObjects[0];
            var minLatitude = firstItem.GeoLocation.Latitude;
            var maxLatitude = firstItem.GeoLocation.Latitude;
            var minLongitude = firstItem.GeoLocation.Longitude;
            var maxLongitude = firstItem.GeoLocation.Longitude;

            mapObjects.ForEach(item =>
            {
                Location location = item.GeoLocation;
                
                if (location.Latitude < minLatitude)
                {
                    minLatitude = location.Latitude;
                }
                if (location.Latitude > maxLatitude)
                {
                    maxLatitude = location.Latitude;
                }

                if (location.Longitude < minLongitude)
                {
                    minLongitude = location.Longitude;
                }
                if (location.Longitude > maxLongitude)
                {
                    maxLongitude = location.Longitude;
                }

            });

            
            // For example, latitudes from 10 to 10.5 give a padding of 0.2 on each side, so 9.8 to
            // 10.7. A zero span borrows the longitude span, and if that is zero too it uses
            // DELTA_COSNST.
            var deltaLatitude = (maxLatitude - minLatitude) * DELTA_PRECENT;
            if (deltaLatitude.Equals(0))
            {
                deltaLatitude = (maxLongitude - minLongitude) * DELTA_PRECENT;
            }
            if (deltaLatitude.Equals(0))
            {
                deltaLatitude = DELTA_COSNST;
            }
            // The padded edges are clamped to the map's GeoBounds so the view never extends past
            // the map.
            minLatitude = (minLatitude - deltaLatitude) < MapControl.GeoBounds.South ? MapControl.GeoBounds.South : (minLatitude - deltaLatitude);
            maxLatitude = (maxLatitude + deltaLatitude) > MapControl.GeoBounds.North? MapControl.GeoBounds.North: (maxLatitude + deltaLatitude);

            
            var deltaLongitude = (maxLongitude - minLongitude) * DELTA_PRECENT;
            if (deltaLongitude.Equals(0))
            {
                // This fallback uses the latitude span after its padding. For a single point,
                // latitude becomes ±0.2, a span of 0.4, so the longitude padding is 0.4 × 0.4 =
                // 0.16.
                deltaLongitude = (maxLatitude - minLatitude) * DELTA_PRECENT;
            }
            if (deltaLongitude.Equals(0))
            {
                deltaLongitude = DELTA_COSNST;
            }
            minLongitude = (minLongitude - deltaLongitude) < MapControl.GeoBounds.West ? MapControl.GeoBounds.West : (minLongitude - deltaLongitude);
            maxLongitude = (maxLongitude + deltaLongitude) > MapControl.GeoBounds.East ? MapControl.GeoBounds.East : (maxLongitude + deltaLongitude);


            // The corners are passed as north-west (max latitude, min longitude) and south-east
            // (min latitude, max longitude).
            var rect = new LocationRect(new Location(maxLatitude, minLongitude), new Location(minLatitude, maxLongitude));

            return rect;
        }
    }
}
