/*
 * A contract for objects that supply a context help identifier string.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace WmuxCommonCS
{
    public interface IContextHelp
    {
        String ContextHelpID { get; }
    }
}
