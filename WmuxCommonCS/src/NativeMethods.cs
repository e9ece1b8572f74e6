// Missing piece of the project, written from its callers (ListViewEx, ListViewFF): the Win32
// message numbers, list-view style and structures those controls read from window messages.
using System;
using System.Runtime.InteropServices;

namespace WmuxCommonCS
{
    [StructLayout(LayoutKind.Sequential)]
    public struct RECT
    {
        public int left;
        public int top;
        public int right;
        public int bottom;
    }

    internal static class NativeMethods
    {
        public const int WM_NOTIFY = 0x004E;
        public const int WM_DRAWITEM = 0x002B;
        // WM_USER + 0x1C00: the offset WinForms adds to messages it reflects back to a control.
        public const int WM_REFLECT = 0x0400 + 0x1C00;
        public const int NM_CUSTOMDRAW = -12;
        public const int LVS_OWNERDRAWFIXED = 0x0400;

        [StructLayout(LayoutKind.Sequential)]
        public struct NMHDR
        {
            public IntPtr hwndFrom;
            public IntPtr idFrom;
            public int code;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct DRAWITEMSTRUCT
        {
            public int ctlType;
            public int ctlID;
            public int itemID;
            public int itemAction;
            public int itemState;
            public IntPtr hWndItem;
            public IntPtr hDC;
            public RECT rcItem;
            public IntPtr itemData;
        }
    }
}
