/*
 * Singleton service whose request method is paired with an immediate-save event.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface ICommunicationService : ISingletoneService, IDisposable
    {
        event Action OnImmediateSaveDataRequest;
        void ImmediateSaveDataRequest();
    }
}
