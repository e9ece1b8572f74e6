/*
 * Singleton, disposable helper that downloads tiles for a working order collection of a given
 * project ID.
 */
using WmuxDALIntefaces.Fta.Data;
using System;

namespace WmuxDALIntefaces.Interfaces
{
    public interface ITilesDownloadHelper : ISingletoneService, IDisposable
    {
        void DownloadTiles(IWorkingOrdersCollection internalWorkingOrders, int projectId);
    }
}
