/*
 * Exposes a settable CloseItem action alongside TryClose and BringToFront.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IMultiWindowItem
    {
        Action CloseItem { get; set; }
        void TryClose();
        void BringToFront();
    }
}
