/*
 * Holds one trap record for a paged grid view. ForeColor is not stored: each read works it out
 * from Severity through GlobalMethods.ColorBySeverity, so changing Severity changes the row's
 * colour.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using BraveRo.Components.PagedDataGridView;
using WmuxCommonCS;

namespace BraveRo.Components.TrapViewer
{
	public class TrapDataObj : IForeColorable
	{
		#region Ctor
		public TrapDataObj()
		{

		}
		#endregion

		#region Properties
		public string Index { get; set; }
		public DateTime DateTime { get; set; }
		public string Text { get; set; }
		public string Location { get; set; }
		public string SenderIP { get; set; }
		public GlobalConsts.eTrapType Severity { get; set; }

		public Color ForeColor { get { return GlobalMethods.ColorBySeverity(Severity); } }
		#endregion
	}
}
