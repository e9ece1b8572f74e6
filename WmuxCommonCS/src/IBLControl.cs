/*
 * A contract for controls exposing a get-only dirty flag and a settable read-only mode.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace WmuxCommonCS
{
    public interface IBLControl
    {
        Boolean IsDirty
        {
            get;
        }

        Boolean IsReadOnly
        {
            get;
            set;
        }
    }
}
