/*
 * Event arguments with four flags telling a main-window listener to close, log off, or refresh its
 * title or status.
 */
using System;
using WmuxDALIntefaces;

namespace BraveRo.Events
{
	public class WinFormMainEventArgs : EventArgs, IWinFormMainEventArgs
	{
		public bool IsCloseRequired { get; set; }

		public bool IsLogOffRequired { get; set; }

		public bool IsTitleChanged { get; set; }
		public bool IsStatusChanged { get; set; }
	}
}
