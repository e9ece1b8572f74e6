/*
 * Disposable user data layer that also exposes its sync device.
 */
using System;

namespace WmuxDALIntefaces.Interfaces
{
    public interface ISyncDataLayer : IUserDataLayer, IDisposable
    {
        ISyncDevice SyncDevice { get; }
    }
}
