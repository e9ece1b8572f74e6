/*
 * Singleton, disposable software upgrade provider that exposes the device it restores as an
 * IRestorable.
 */
using System;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALIntefaces.Interfaces.SwuAPI
{
    public interface IRestoreProvider : ISoftwareUpgradeProvider, ISingletoneService, IDisposable
    {
        IRestorable DeviceToRestore { get; }
    }
}
