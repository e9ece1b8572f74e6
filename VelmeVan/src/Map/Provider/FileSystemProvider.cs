using Telerik.Windows.Controls.Map;

namespace VelmeVan.Map.Provider
{
    /// <summary>
    /// The map provider of the working-order map: one FileSystemTileSource over the offline tiles
    /// folder, which falls back to the online tile server for tiles that are not stored.
    /// </summary>
    public class FileSystemProvider : TiledProvider
    {
        private const string SOURCE_ID = "FileSystemTiles";

        public FileSystemProvider(string tilesPath)
        {
            TileSource = new FileSystemTileSource(tilesPath);
            TileSource.Initialize();
            SetMapSource(SOURCE_ID);
        }

        public FileSystemTileSource TileSource { get; private set; }
    }
}
