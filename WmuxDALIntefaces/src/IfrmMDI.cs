/*
 * Main MDI form contract: icon and title, a message event, a settable SWU-button handler returning
 * an ISwuManager, and close checks.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IfrmMDI
    {
        string MainIcon { get; }
        string MainTitle { get; }

        event Action<IWinFormMainEventArgs> WinFormMesage;
        Func<List<string>,ISwuManager> OnSwuButtonPressed { get; set; }
        void OpenChangeCommunityDialog(string community);
        void CloseTrapCatcher();
        bool CanClose();
    }
}
