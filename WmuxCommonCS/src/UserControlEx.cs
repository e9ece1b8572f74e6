using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	/// <summary>
	/// Base user control that gives every derived control a context help ID.
	/// </summary>
	public class UserControlEx : System.Windows.Forms.UserControl, IContextHelp
	{
        private System.ComponentModel.IContainer components = null;

		public UserControlEx()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		#region IContextHelp 

		public virtual string ContextHelpID
		{
			get
			{
				// The default ID is the runtime type's full name, so each derived control gets its
				// own topic without an override.
				return GetType().FullName;
			}
		}

		#endregion IContextHelp 

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
				components.Dispose();
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		}
		#endregion
	}
}
