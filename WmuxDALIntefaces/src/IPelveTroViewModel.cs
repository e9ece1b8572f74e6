/*
 * Main view-model contract: icon and title setters, login activation, item deactivation,
 * disconnect and an exit flag.
 */
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IPelveTroViewModel
    {
        string MainIcon { set; }
        string DisplayName { set; }
        void ActivateLogin(bool firstTime);
        bool WantToExit { get; }
        void DeactivateItem<T>(T item, bool close);
        void Disconnect();
    }
}
