/*
 * Selectable diagnostic item with name, status and error text. Collecting its data from devices
 * reports a bool through a callback.
 */
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IDiagnosticItem : IModel
    {
        bool IsSelected { get; set; }

        string Name { get; set; }

        string Status { get; set; }

        string Errors { get; set; }
        string Delimeter { set; }

        void CollectDataFromDevices(ResultCallback<bool> resultCallback);
    }
}
