using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.Fta
{
    /// <summary>
    /// ITilesDownloadHelper, which FtaProcessController calls after each working-order download:
    /// for the small-cell and donor sites of the project's orders it fetches, in the background, the
    /// map tile holding each site at every zoom level of the field tool's map (1..20) from the online
    /// tile server (app setting ftatileserver, {zoom}/{x}/{y}.png) and keeps it where the map's
    /// offline source reads it (IFtaSharedDataService.OfflineTilesPath\zoom\x_y.png). Tiles already
    /// kept are not fetched again; a tile that cannot be fetched is logged and skipped.
    /// </summary>
    public class TilesDownloadHelper : ITilesDownloadHelper
    {
        private const int MIN_ZOOM = 1, MAX_ZOOM = 20;
        private readonly object _sync = new object();
        private bool _disposed;

        public void DownloadTiles(IWorkingOrdersCollection internalWorkingOrders, int projectId)
        {
            if (internalWorkingOrders == null)
                return;
            var sites = new List<double[]>();
            foreach (var orders in new[] { internalWorkingOrders.SiteWalkWorkingOrders, internalWorkingOrders.CommissioningWorkingOrders })
            {
                if (orders == null)
                    continue;
                foreach (IWorkingOrder order in orders)
                {
                    sites.Add(new[] { order.SmallCellLatitude, order.SmallCellLongitude });
                    sites.Add(new[] { order.DonorLatitude, order.DonorLongitude });
                }
            }
            string root = IoC.Get<IFtaSharedDataService>().OfflineTilesPath;
            string server = GlobalMethods.GetAppSettingsKey("ftatileserver");
            ThreadPool.QueueUserWorkItem(state => Download(sites, root, server));
        }

        private void Download(List<double[]> sites, string root, string server)
        {
            using (var client = new WebClient())
            {
                foreach (double[] site in sites)
                {
                    for (int zoom = MIN_ZOOM; zoom <= MAX_ZOOM; zoom++)
                    {
                        lock (_sync)
                        {
                            if (_disposed)
                                return;
                        }
                        int n = 1 << zoom;
                        double latitude = Math.Max(-85.05112878, Math.Min(85.05112878, site[0])) * Math.PI / 180;
                        int x = Math.Min(n - 1, Math.Max(0, (int)((site[1] + 180.0) / 360.0 * n)));
                        int y = Math.Min(n - 1, Math.Max(0, (int)((1 - Math.Log(Math.Tan(latitude) + 1 / Math.Cos(latitude)) / Math.PI) / 2 * n)));
                        string z = zoom.ToString(CultureInfo.InvariantCulture), xs = x.ToString(CultureInfo.InvariantCulture), ys = y.ToString(CultureInfo.InvariantCulture);
                        string file = Path.Combine(root, z, xs + "_" + ys + ".png");
                        if (File.Exists(file))
                            continue;
                        try
                        {
                            Directory.CreateDirectory(Path.GetDirectoryName(file));
                            client.DownloadFile(server.TrimEnd('/') + "/" + z + "/" + xs + "/" + ys + ".png", file);
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.addToLog(ex.StackTrace, "TilesDownloadHelper: " + ex.Message);
                            if (File.Exists(file) && new FileInfo(file).Length == 0)
                                File.Delete(file);
                        }
                    }
                }
            }
        }

        public void Dispose()
        {
            lock (_sync)
            {
                _disposed = true;
            }
        }
    }
}
