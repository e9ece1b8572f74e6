/*
 * Dialog host contract with a message event, a close check, disposal, and a title, width and
 * height.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface ISectorDialog
    {
        event Action<IWinFormMainEventArgs> WinFormMesage;
        void Dispose();
        bool CanClose();
        string WFTitle {get;}
        int WFWidth { get; }
        int WFHeight { get; }
    }
}
