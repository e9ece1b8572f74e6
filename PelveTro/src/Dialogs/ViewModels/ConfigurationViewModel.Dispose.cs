using System;
using System.Linq;

namespace PelveTro.Dialogs.ViewModels
{
    internal partial class ConfigurationViewModel
    {
        /// <summary>
        /// Releases the pages that hold resources; the device-specific dialogs first drop their own
        /// event handlers and buffers, then call this.
        /// </summary>
        public virtual void Dispose()
        {
            foreach (var page in Items.OfType<IDisposable>().ToList())
            {
                page.Dispose();
            }
        }
    }
}
