/*
 * Supplies map tiles to a Telerik tiled map, taking PNG files from a local folder when they exist
 * and online tiles otherwise. The constructor builds two path templates. The local template uses
 * x_y file names under the given folder. The online template uses x/y folders under the server
 * read from app settings. GetTile fills the local template with the zoom level and tile position
 * and checks whether that file exists. It then returns a Uri to the file or to the filled online
 * template.
 */
using System;
using System.Globalization;
using System.IO;

using Telerik.Windows.Controls.Map;

namespace VelmeVan.Map.Provider
{
    public class FileSystemTileSource : TiledMapSource
    {
        private const string FS_TILE_NAMING_CONV = "\\{zoom}\\{x}_{y}.png";
        private const string ON_LINE_TILE_NAMING_CONV = "\\{zoom}\\{x}\\{y}.png";
        /// <summary>
        /// Uri converts the backslashes in the online form to slashes for http.
        /// The online tile server comes from the app settings (key ftatileserver).
        /// </summary>
        private static readonly string OSM_SERVER = WmuxCommonCS.GlobalMethods.GetAppSettingsKey("ftatileserver");
        private readonly string _fsTilePathFormat;
        private readonly string _onLineTileFormat;

        /// <summary>
        /// The base arguments set zoom levels 1 to 20 and 256 by 256 pixel tiles.
        /// </summary>
        public FileSystemTileSource(string tilePathFormat)
            : base(1, 20, 256, 256)
        {
            _fsTilePathFormat = tilePathFormat + FS_TILE_NAMING_CONV;
            _onLineTileFormat = OSM_SERVER + ON_LINE_TILE_NAMING_CONV;
        }

        public override void Initialize()
        {
            try
            {
                // Initialization completes at once; an exception is logged rather than rethrown.
                base.RaiseIntializeCompleted();
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        protected override Uri GetTile(int tileLevel, int tilePositionX, int tilePositionY)
        {
            // The base class converts the tile level into the zoom number used in paths.
            var zoom = ConvertTileToZoomLevel(tileLevel);
            // For a folder F, zoom 5 and tile (3, 7), this yields F\5\3_7.png.
            var tilePath = BuildTileLocation(_fsTilePathFormat, zoom, tilePositionX, tilePositionY);

            if (File.Exists(tilePath))
            {
                return new Uri(tilePath);
            }

            // The online form of the same tile is server\5\3\7.png.
            return new Uri(BuildTileLocation(_onLineTileFormat, zoom, tilePositionX, tilePositionY));
        }

        private string BuildTileLocation(string tileFormat, int zoom, int tilex, int tiley)
        {
            // The numbers are formatted with the invariant culture so paths never pick up
            // culture-specific digits.
            return tileFormat
                .Replace("{zoom}", zoom.ToString(CultureInfo.InvariantCulture))
                .Replace("{x}", tilex.ToString(CultureInfo.InvariantCulture))
                .Replace("{y}", tiley.ToString(CultureInfo.InvariantCulture));
        }
    }
}
