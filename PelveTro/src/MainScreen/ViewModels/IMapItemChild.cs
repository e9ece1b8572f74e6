/*
 * Disposable contract for a map item's child: a lock/unlock command, a list of command items, a
 * settable commands service, and flags for dragging and for enabling details and link details.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public interface IMapItemChild : IDisposable
    {
        ICommand LockUnlockCommand { get; }
        IList<ICommandItem> MapItemCommands { get; }
        ICommandsService CommandsService { get; set; }
        bool AllowDrag { get; set; }
        bool ShowDetailsEnabled { get; set;}
        bool ShowLinkDetailsEnabled { get; set; }
    }
}
