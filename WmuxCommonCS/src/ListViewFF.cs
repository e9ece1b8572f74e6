/*
 * A list view that can repaint a single row. UpdateItem sets a flag and forces a synchronous
 * Update. While the flag is set, WndProc drops background erases and narrows the pending paint to
 * that item's bounds. It also records the item's height for ItemHeight.
 */
using System;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	public class ListViewFF : System.Windows.Forms.ListView
	{
		private bool updating = false;
		private int itemnumber = 0;
		private int itemheight = 0;
		

		[System.Runtime.InteropServices.DllImport("user32.dll",EntryPoint="ValidateRect",CharSet=System.Runtime.InteropServices.CharSet.Auto)]
		public static extern bool ValidateRect(IntPtr handle,ref RECT rect);

		/// <summary>
		/// iIndex must be a valid index into Items. A bad index fails during the paint inside
		/// WndProc, where it is caught and logged.
		/// </summary>
		public void UpdateItem(int iIndex)
		{
			try
			{
				updating = true;
				itemnumber = iIndex;
				this.Update();
				updating = false;
			}
			catch(Exception eX)
			{
				ErrorLogger.addToLog(eX.StackTrace ,eX.Message);
			}
		}

		/// <summary>
		/// Returns 0 until the first paint that runs inside UpdateItem.
		/// </summary>
		public int ItemHeight()
		{
			return itemheight;
		}

		protected override void WndProc(ref Message messg)
		{
			try
			{
				if (updating)
				{
					if (0x0014 == messg.Msg) //WM_ERASEBKGND
					{
						// Replacing the message with WM_NULL makes base.WndProc ignore the
						// background erase.
						messg.Msg = 0; //WM_NULL
					}
					else
					{
						if (0x000f == messg.Msg) //WM_PAINT
						{
							try
							{
								RECT rect = GetWindowRECT(); 
								itemheight = Items[itemnumber].Bounds.Height;
								// Marks the rect built from the control's bounds as painted, then
								// invalidates only the item's bounds, leaving that row as the area
								// to repaint.
								ValidateRect(this.Handle, ref rect);
								this.Invalidate(Items[itemnumber].Bounds);
							}
							catch(Exception eX)
							{
								ErrorLogger.addToLog(eX.StackTrace,eX.Message);
							}
						}

					}
				}
				base.WndProc(ref messg);
			}
			catch(Exception eX)
			{
				ErrorLogger.addToLog(eX.StackTrace,eX.Message);
			}
		}

		private RECT GetWindowRECT()
		{
			RECT rect = new RECT();
			rect.left = this.Left;
			rect.right = this.Right;
			rect.top = this.Top;
			rect.bottom = this.Bottom;
			return rect;
		}
	}
}
