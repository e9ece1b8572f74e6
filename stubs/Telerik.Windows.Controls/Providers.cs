// Stands in for Telerik's map providers and tile sources: MapProviderBase, the tiled Bing and
// OpenStreetMap providers (their mode, tile caching flag and MapSourceChanged event), UriImageProvider
// (one picture stretched over a region) and TiledMapSource, the base of a custom tile source that
// returns one tile's Uri per level and position.
using System;

namespace Telerik.Windows.Controls.Map
{
    public enum MapMode
    {
        Road,
        Aerial,
        Hybrid
    }

    public class MapSourceChangedEventArgs : EventArgs
    {
        public MapSourceChangedEventArgs(string oldSourceId, string newSourceId)
        {
            OldSourceId = oldSourceId;
            NewSourceId = newSourceId;
        }

        public string OldSourceId { get; private set; }
        public string NewSourceId { get; private set; }
    }

    public abstract class MapProviderBase
    {
        private string _sourceId;

        public event EventHandler<MapSourceChangedEventArgs> MapSourceChanged;

        /// <summary>Switches to the source (road, aerial …) with this id and raises MapSourceChanged.</summary>
        protected void SetMapSource(string sourceId)
        {
            if (sourceId == _sourceId)
                return;
            var old = _sourceId;
            _sourceId = sourceId;
            var handler = MapSourceChanged;
            if (handler != null)
                handler(this, new MapSourceChangedEventArgs(old, sourceId));
        }
    }

    public abstract class TiledProvider : MapProviderBase
    {
        public bool IsTileCachingEnabled { get; set; }
    }

    public class OpenStreetMapProvider : TiledProvider
    {
        public OpenStreetMapProvider()
        {
            SetMapSource("OpenStreetMap");
        }
    }

    public class BingMapProvider : TiledProvider
    {
        private MapMode _mode;

        public BingMapProvider(MapMode mode, bool labelVisible, string applicationId)
        {
            LabelVisible = labelVisible;
            ApplicationId = applicationId;
            Mode = mode;
        }

        public bool LabelVisible { get; set; }
        public string ApplicationId { get; set; }

        /// <summary>Changing the mode switches the map source and raises MapSourceChanged.</summary>
        public MapMode Mode
        {
            get { return _mode; }
            set
            {
                _mode = value;
                SetMapSource("Bing" + value);
            }
        }
    }

    public class UriImageProvider : MapProviderBase
    {
        public Uri Uri { get; set; }
        public Location GeoBoundsNW { get; set; }
        public Location GeoBoundsSE { get; set; }
    }

    public abstract class TiledMapSource
    {
        protected TiledMapSource(int minZoomLevel, int maxZoomLevel, int tileWidth, int tileHeight)
        {
            MinZoomLevel = minZoomLevel;
            MaxZoomLevel = maxZoomLevel;
            TileWidth = tileWidth;
            TileHeight = tileHeight;
        }

        public event EventHandler InitializeCompleted;

        public int MinZoomLevel { get; private set; }
        public int MaxZoomLevel { get; private set; }
        public int TileWidth { get; private set; }
        public int TileHeight { get; private set; }
        public bool IsInitialized { get; private set; }

        public virtual void Initialize()
        {
            RaiseIntializeCompleted();
        }

        protected void RaiseIntializeCompleted()
        {
            IsInitialized = true;
            var handler = InitializeCompleted;
            if (handler != null)
                handler(this, EventArgs.Empty);
        }

        /// <summary>Tile levels count from the 256-pixel world (level 8) up; zoom level 1 is tile level 9.</summary>
        protected int ConvertTileToZoomLevel(int tileLevel)
        {
            return tileLevel - 8;
        }

        /// <summary>The Uri of one tile, for a zoom level and tile position.</summary>
        public Uri GetTileUri(int zoomLevel, int tilePositionX, int tilePositionY)
        {
            return GetTile(zoomLevel + 8, tilePositionX, tilePositionY);
        }

        protected abstract Uri GetTile(int tileLevel, int tilePositionX, int tilePositionY);
    }
}
