/*
 * Fits a map view around a set of device items whenever the attached trigger fires. Invoke starts
 * a bounding box at the sector's BTS position and widens it to cover every item's map location. It
 * then pads each axis and clamps the result to the map's GeoBounds. Finally it turns the box into
 * a zoom level and center on the bound RadMap. It needs the map and the item collection bound,
 * KeepPreforming true and a non-null Sector from the IoC data access.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Interactivity;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using PelveTro.MainScreen.ViewModels;
using WmuxCommonCS;
using Telerik.Windows.Controls.Map;
using Telerik.Windows.Controls;
using LogoFX.ViewModels;
using Caliburn.Micro;
using PelveTro.MainScreen.Views;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro
{
    public class MapBestViewOnItemsAction : TriggerAction<DependencyObject>
    {
        #region Constants

        /// <summary>
        /// Fallback padding in degrees, used when both spans are zero (a single point).
        /// </summary>
        const double DELTA_COSNST = 0.2;
        /// <summary>
        /// Fraction of the span added on each side; a span of 1 degree gets 0.4 degrees of padding
        /// above and below.
        /// </summary>
        const double DELTA_PRECENT = 0.4;

        #endregion

        #region Properties

        #region MapControl

        /// <summary>
        /// Map whose GeoBounds clamp the box and whose ZoomLevel and Center are set; while it is
        /// null, Invoke does nothing.
        /// </summary>
        public RadMap MapControl
        {
            get { return (RadMap)GetValue(MapControlProperty); }
            set { SetValue(MapControlProperty, value); }
        }

        public static readonly DependencyProperty MapControlProperty =
            DependencyProperty.Register("MapControl", typeof(RadMap), typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(null));

        #endregion 

        #region ItemsOnBestView

        /// <summary>
        /// Items to fit; every element must be a DeviceViewModel&lt;IDevice&gt; whose MapData is a
        /// MapItemChild, or the casts in Invoke throw.
        /// </summary>
        public IViewModelsCollection<IObjectViewModel> ItemsOnBestView
        {
            get
            {
                return (IViewModelsCollection<IObjectViewModel>)GetValue(ItemsOnBestViewProperty);
            }
            set { SetValue(ItemsOnBestViewProperty, value); }
        }

        public static readonly DependencyProperty ItemsOnBestViewProperty =
            DependencyProperty.Register("ItemsOnBestView", typeof(IViewModelsCollection<IObjectViewModel>), typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(null));


        #endregion

        #region KeepPreforming

        /// <summary>
        /// Defaults to true; setting it false makes Invoke a no-op without unbinding anything.
        /// </summary>
        public bool KeepPreforming
        {
            get { return (bool)GetValue(KeepPreformingProperty); }
            set { SetValue(KeepPreformingProperty, value); }
        }

        public static readonly DependencyProperty KeepPreformingProperty =
            DependencyProperty.Register("KeepPreforming", typeof(bool), typeof(MapBestViewOnItemsAction), new UIPropertyMetadata(true));

        #endregion 
        #endregion 

        #region Methods

        protected override void Invoke(object parameter)
        {
            if (MapControl != null &&
                ItemsOnBestView != null &&
                KeepPreforming)
            {
                // The list is copied first, so the bounds loop works on a snapshot of the
                // collection.
                List<DeviceViewModel<IDevice>> DevicesToShow = new List<DeviceViewModel<IDevice>>(ItemsOnBestView.Cast<DeviceViewModel<IDevice>>());
                var sector = IoC.Get<IDataAccess>().Sector;

                if (sector == null)
                {
                    return;
                }

                // Seeding all four bounds with the BTS coordinates keeps the BTS in view even when
                // the collection is empty.
                var geoInformation = sector.Bts.GeoInformation;
                double minLatitude = geoInformation.DeviceLatitude;
                double maxLatitude = geoInformation.DeviceLatitude;
                double minLongitude = geoInformation.DeviceLongitude;
                double maxLongitude = geoInformation.DeviceLongitude;

                DevicesToShow.ForEach(item =>
                {
                    Location itemLocation = ((MapItemChild)item.MapData).ItemLocation;

                    if (itemLocation.Latitude < minLatitude)
                    {
                        minLatitude = itemLocation.Latitude;
                    }

                    if (itemLocation.Latitude > maxLatitude)
                    {
                        maxLatitude = itemLocation.Latitude;
                    }

                    if (itemLocation.Longitude < minLongitude)
                    {
                        minLongitude = itemLocation.Longitude;
                    }

                    if (itemLocation.Longitude > maxLongitude)
                    {
                        maxLongitude = itemLocation.Longitude;
                    }

                });

                // Example: latitudes 10 to 11 give a delta of 0.4, so the range becomes 9.6 to
                // 11.4 before clamping.
                double deltaLatitude = (maxLatitude - minLatitude) * DELTA_PRECENT;

                // When all points share one latitude, the longitude span sets the padding so the
                // box keeps a comparable height; the zero test is exact.
                if (deltaLatitude.Equals(0.0))
                {
                    deltaLatitude = (maxLongitude - minLongitude) * DELTA_PRECENT;
                }

                if (deltaLatitude.Equals(0.0))
                {
                    deltaLatitude = DELTA_COSNST;
                }

                // Padding is clamped to the map's South and North bounds so the box never leaves
                // the map's geographic extent.
                minLatitude = (minLatitude - deltaLatitude) < MapControl.GeoBounds.South ? MapControl.GeoBounds.South : (minLatitude - deltaLatitude);
                maxLatitude = (maxLatitude + deltaLatitude) > MapControl.GeoBounds.North ? MapControl.GeoBounds.North : (maxLatitude + deltaLatitude);

                // When the longitude span is zero, the fallback uses the latitude range already
                // padded above. Example: a lone point at (10, 20) gets a latitude range of 9.8 to
                // 10.2, so its longitude delta is 0.4 × 0.4 = 0.16.
                double deltaLongitude = (maxLongitude - minLongitude) * DELTA_PRECENT;

                if (deltaLongitude.Equals(0.0))
                {
                    deltaLongitude = (maxLatitude - minLatitude) * DELTA_PRECENT;
                }

                if (deltaLongitude.Equals(0.0))
                {
                    deltaLongitude = DELTA_COSNST;
                }

                minLongitude = (minLongitude - deltaLongitude) < MapControl.GeoBounds.West ? MapControl.GeoBounds.West : (minLongitude - deltaLongitude);
                maxLongitude = (maxLongitude + deltaLongitude) > MapControl.GeoBounds.East ? MapControl.GeoBounds.East : (maxLongitude + deltaLongitude);

                // The corners are north-west (maxLatitude, minLongitude) and south-east
                // (minLatitude, maxLongitude). MapControl is assigned so the rect can work out a
                // ZoomLevel for this particular map.
                var bestView = new LocationRect(new Location(maxLatitude, minLongitude),
                                                new Location(minLatitude, maxLongitude))
                {
                    MapControl = MapControl
                };

                MapControl.ZoomLevel = bestView.ZoomLevel;
                MapControl.Center = bestView.Center;
            }
        }

        #endregion
    }
}
