using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	/// <summary>
	/// Status bar panel that hosts a ProgressBar. It is owner drawn so the parent's DrawItem event
	/// supplies the panel bounds.
	/// </summary>
	public class StatusBarProgressPanel : StatusBarPanel
	{
		[Category("Progress")]
		public ProgressBar ProgressBar
		{
			get
			{
				return progressBar;
			}
		}
		private ProgressBar progressBar = new ProgressBar();
		private bool isAdded = false;

		public StatusBarProgressPanel()
		{
			Style = StatusBarPanelStyle.OwnerDraw;
		}

		/// <summary>
		/// Must be subscribed to the parent StatusBar's DrawItem. The bar is added on the first
		/// call and fitted to this panel each time it is drawn.
		/// </summary>
		public void ParentDrawItemHandler(Object sender, StatusBarDrawItemEventArgs sbdevent)
		{
			//add the ProgressBar to the StatusBar the first time this method is called
			if (!isAdded) 
			{
				Parent.Controls.Add(progressBar);
				isAdded = true;
			}
			if(sbdevent.Panel==this)
			{
				//set the size of the ProgressBar to the size of the inner portion of the panel
				progressBar.Bounds = sbdevent.Bounds;
			}
		}
	}
}
