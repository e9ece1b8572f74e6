/*
 * Relays an immediate-save request: calling ImmediateSaveDataRequest raises
 * OnImmediateSaveDataRequest for all subscribers, or does nothing when none are attached.
 */
using System;
using WmuxDALIntefaces;

namespace RW_ToolsDALImpl
{
   class CommunicationService:ICommunicationService, ISingletoneService, IDisposable
   {
      public event Action OnImmediateSaveDataRequest;

      public void ImmediateSaveDataRequest()
      {
         if (OnImmediateSaveDataRequest != null)
            OnImmediateSaveDataRequest();
      }
        public void Dispose()
        {
        }
    }
}
