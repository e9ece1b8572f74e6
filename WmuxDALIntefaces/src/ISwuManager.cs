/*
 * Disposable manager that raises an event when the software upgrade main window closes, and
 * another that carries two strings and an eTrapType toward a logger.
 */
using System;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISwuManager : IDisposable
    {
        event Action SoftwareUpgradeMainClosed;
        event Action<String, String, eTrapType> SendTrapToLogger;
    }
}
