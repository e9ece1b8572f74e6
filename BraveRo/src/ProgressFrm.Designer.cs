#region

using System.Windows.Forms;

#endregion

namespace BraveRo
{
	public partial class ProgressFrm
	{
		//Form overrides dispose to clean up the component list.

		[global::System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		//Required by the Windows Form Designer

		private System.ComponentModel.IContainer components;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		[global::System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			Panel1 = new System.Windows.Forms.Panel();
			ProgressBar1 = new System.Windows.Forms.ProgressBar();
			Label1 = new System.Windows.Forms.Label();
			Timer1 = new System.Windows.Forms.Timer(components);
			Panel1.SuspendLayout();
			SuspendLayout();
			//Panel1
			//
			Panel1.Controls.Add(ProgressBar1);
			Panel1.Dock = System.Windows.Forms.DockStyle.Top;
			Panel1.Location = new System.Drawing.Point(20, 20);
			Panel1.Name = "Panel1";
			Panel1.Size = new System.Drawing.Size(226, 23);
			Panel1.TabIndex = 6;
			//ProgressBar1
			//
			ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill;
			ProgressBar1.Location = new System.Drawing.Point(0, 0);
			ProgressBar1.Name = "ProgressBar1";
			ProgressBar1.Size = new System.Drawing.Size(226, 23);
			ProgressBar1.Step = 5;
			ProgressBar1.TabIndex = 2;
			//Label1
			//
			Label1.AutoSize = true;
			Label1.Dock = System.Windows.Forms.DockStyle.Bottom;
			Label1.Location = new System.Drawing.Point(20, 60);
			Label1.Name = "Label1";
			Label1.Size = new System.Drawing.Size(75, 13);
			Label1.TabIndex = 5;
			Label1.Tag = "ProgressFrmTitle";
			Label1.Text = "Please Wait...";
			//Timer1
			//
			Timer1.Interval = 1000;
			Timer1.Tick += new System.EventHandler(Timer1_Tick);
			//ProgressFrm
			//
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			ClientSize = new System.Drawing.Size(266, 83);
			ControlBox = false;
			Controls.Add(Panel1);
			Controls.Add(Label1);
			Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)204);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "ProgressFrm";
			Padding = new System.Windows.Forms.Padding(20, 20, 20, 10);
			ShowInTaskbar = false;
			StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			Tag = "ProgressFrmTitle";
			Text = " Please Wait...";
			Load += new System.EventHandler(ProgressFrm_Load);
			FormClosing += new System.Windows.Forms.FormClosingEventHandler(ProgressFrm_FormClosing);
			KeyDown += new System.Windows.Forms.KeyEventHandler(ProgressFrm_KeyDown);
			Panel1.ResumeLayout(false);
			ResumeLayout(false);
			PerformLayout();
		}
		internal System.Windows.Forms.Panel Panel1;
		internal System.Windows.Forms.ProgressBar ProgressBar1;
		internal System.Windows.Forms.Label Label1;
		internal System.Windows.Forms.Timer Timer1;
	}

}
