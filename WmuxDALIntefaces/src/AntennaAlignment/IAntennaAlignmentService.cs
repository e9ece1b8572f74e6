/*
 * Pairs a request method with an event for each of two views, the alignment and the commission
 * view, each carrying a bool flag.
 */
using System;
using LogoFX.Data;

namespace WmuxDALIntefaces.AntennaAlignment
{
    public interface IAntennaAlignmentService
    {
        event Action<bool> ShowAlignmentView;
        event Action<bool> ShowCommissionView;
        void ShowAlignmentViewRequest(bool toActivateAlignment);
        void ShowCommissionViewRequest(bool toActivateAlignment);
    }
}
