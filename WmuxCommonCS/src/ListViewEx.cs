/*
 * Extends ListViewFF with an optional owner-drawn mode. When OwnerDraw is on, the native control
 * is created with the fixed owner-draw style and Windows sends WM_DRAWITEM to the parent. The
 * reflected copy that comes back is turned into a DrawItem event, and subscribers paint each item.
 * Custom-draw notifications are not passed to the base list view in this mode.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Diagnostics;

namespace WmuxCommonCS
{
    public class ListViewEx : WmuxCommonCS.ListViewFF
    {
        /// <summary>
        /// Read by CreateParams, so a change reaches the native window style only when the handle
        /// is created or recreated.
        /// </summary>
        private bool ownerDraw = false;
        public ListViewEx()
        {
        }
		
        [DefaultValue(false)]
        public bool OwnerDraw
        {
            get
            {
                return ownerDraw;
            }
            set
            {
                ownerDraw = value;
                // The window style is fixed when the handle is made, and recreating it makes
                // CreateParams run again with the new flag. Before the handle exists nothing more
                // is needed.
                if (IsHandleCreated)
                {
                    RecreateHandle();
                }
            }
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cParams = base.CreateParams;
                if (ownerDraw)
                {
                    cParams.Style |= NativeMethods.LVS_OWNERDRAWFIXED;
                }
                return cParams;
            }
        }

        public event DrawItemEventHandler DrawItem;
        protected virtual void OnDrawItem(DrawItemEventArgs e)
        {
            if (DrawItem != null) DrawItem(this, e);
        }
        private void WmReflectDrawItem(ref Message m)
        {
            // Copies the native DRAWITEMSTRUCT out of lParam and turns rcItem into a Rectangle.
            // For example, left 0, top 17, right 200, bottom 34 gives a 200 by 17 box at (0, 17).
            // itemState is cast straight to DrawItemState.
            NativeMethods.DRAWITEMSTRUCT dis = (NativeMethods.DRAWITEMSTRUCT)m.GetLParam(typeof(NativeMethods.DRAWITEMSTRUCT));
            Graphics dc = Graphics.FromHdc(dis.hDC);
            DrawItemEventArgs evt = new DrawItemEventArgs(dc, Font, Rectangle.FromLTRB(dis.rcItem.left, dis.rcItem.top, dis.rcItem.right, dis.rcItem.bottom), dis.itemID, (DrawItemState)dis.itemState);
            OnDrawItem(evt);
            // The Graphics wraps the control's device context for this one message, so it is
            // released before returning.
            dc.Dispose();
            m.Result = (IntPtr)1;	// signal to Windows that we drew the item
        }
        protected override void WndProc(ref Message m)
        {
            if (ownerDraw)
            {
                switch (m.Msg)
                {
                    case NativeMethods.WM_REFLECT + NativeMethods.WM_DRAWITEM:	// WM_DRAWITEM is sent to the parent but is reflected back to the control
                        // If a DrawItem handler fails, the error is traced and the message still
                        // counts as handled, so it never reaches the base list view.
                        try
                        {
                            WmReflectDrawItem(ref m);
                        }
                        catch (Exception ex)
                        {
                            Trace.WriteLine(ex.ToString(), "ListViewEx.cs");
                        }
                        return;
                    case NativeMethods.WM_REFLECT + NativeMethods.WM_NOTIFY:
                        NativeMethods.NMHDR hdr = (NativeMethods.NMHDR)m.GetLParam(typeof(NativeMethods.NMHDR));
                        // While owner draw is on, custom-draw notifications return without base
                        // handling. Any other reflected notification falls through to
                        // base.WndProc.
                        if (hdr.code == NativeMethods.NM_CUSTOMDRAW)
                        {
                            return;
                        }
                        break;
                }
            }
			base.WndProc (ref m);
		}
    }
}
