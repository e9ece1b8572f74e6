/*
 * A one-line control for choosing a loopback mode. It fills an owner-drawn drop-down list with
 * three resource strings, and the Loopback property maps the selected entry to the numeric codes
 * of eLoopback. It draws a small bitmap beside the second and third entries, swapping the two
 * bitmaps when Side is sidRT. It also relays the combo's Click and SelectedIndexChanged to its own
 * events and keeps the combo sized to the control. The constructor's order matters:
 * InitializeComponent creates the combo that init fills and AddEvents wires up.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using System.Resources;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;

namespace WmuxCommonCS
{
	public class WmLoopbackSelect : UserControl 
	{
		/// <summary>
		/// Bitmaps read from embedded resources in init. If loading fails they stay null, and owner
		/// drawing is turned off at the first draw.
		/// </summary>
		private Image m_LB1;
		private Image m_LB2;
		/// <summary>
		/// Defaults to sidBSU. It only decides which bitmap goes with which entry when drawing.
		/// </summary>
		private eSide m_lSide;

		public WmLoopbackSelect()
		{
			//This call is required by the Windows Form Designer.
			InitializeComponent();
			init();
			AddEvents();
		}

		//UserControl overrides dispose to clean up the component list.
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// Unhooks the handlers added in the constructor before the base class disposes the
				// combo along with the control.
				RemoveEvents();
				m_LB1 = null;;
				m_LB2 = null;
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region "Windows Form Designer generated code"

		internal System.Windows.Forms.ComboBox LoopbackCbx1;
		//NOTE: The following procedure is required by the Windows Form Designer
		//It can be modified using the Windows Form Designer.  
		//Do not modify it using the code editor.
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.ToolTip ToolTip1;
		[System.Diagnostics.DebuggerStepThrough()]private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.LoopbackCbx1 = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			//
			//LoopbackCbx1
			//
			this.LoopbackCbx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.LoopbackCbx1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.LoopbackCbx1.Location = new System.Drawing.Point(0, 0);
			this.LoopbackCbx1.Name = "LoopbackCbx1";
			this.LoopbackCbx1.Size = new System.Drawing.Size(160, 21);
			this.LoopbackCbx1.TabIndex = 5;
			//
			//WmLoopbackSelect
			//
			this.Controls.Add(this.LoopbackCbx1);
			this.Name = "WmLoopbackSelect";
			this.Size = new System.Drawing.Size(168, 26);
			this.ResumeLayout(false);
		}
		#endregion 

		private void AddEvents()
		{
			try
			{
				this.Resize += new EventHandler(MyResize);
				LoopbackCbx1.Click += new EventHandler(LoopbackCbx1_ClickEvent);
				LoopbackCbx1.DrawItem += new DrawItemEventHandler(combo_DrawItem);
				LoopbackCbx1.SelectedIndexChanged += new EventHandler(LoopbackCbx1_SelectedIndexChanged);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		private void RemoveEvents()
		{
			try
			{
				// Removing handlers with new delegate instances works because delegates compare
				// equal by target and method.
				this.Resize -= new EventHandler(MyResize);
				LoopbackCbx1.Click -= new EventHandler(LoopbackCbx1_ClickEvent);
				LoopbackCbx1.DrawItem -= new DrawItemEventHandler(combo_DrawItem);
				LoopbackCbx1.SelectedIndexChanged -= new EventHandler(LoopbackCbx1_SelectedIndexChanged);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		private void init()
		{
			try
			{
				// The order of these Add calls fixes the indexes 0, 1 and 2 that the Loopback
				// setter and combo_DrawItem rely on.
				LoopbackCbx1.Items.Add(GlobalResource.genTxtNone);
				LoopbackCbx1.Items.Add(GlobalResource.frmLoopback2000Txt_mnuReverse);
				LoopbackCbx1.Items.Add(GlobalResource.frmLoopback2000Txt_mnuLine);
				try
				{
					// If either image fails to load, the error is logged here. The entries were
					// added before this point, so the list still works without pictures.
					m_LB1 = new Bitmap( Assembly.GetExecutingAssembly().GetManifestResourceStream("WmuxCommonCS.Modules.Resources.Images.LB1.bmp"));
					m_LB2 = new Bitmap( Assembly.GetExecutingAssembly().GetManifestResourceStream("WmuxCommonCS.Modules.Resources.Images.LB2.bmp"));
				}
				catch (Exception ex)
				{
					ErrorLogger.addToLog(ex.StackTrace ,"Failed to load image for Loopback " + ex.Message);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		private void MyResize(object eventSender, EventArgs eventArgs)
		{
			try
			{
				// Pins the combo to the top-left at the full client width and leaves its height
				// alone. The control is then made 5 pixels taller than the combo, for example 21 +
				// 5 = 26, matching the designer size.
				LoopbackCbx1.SetBounds(0, 0, this.ClientRectangle.Width, 0, BoundsSpecified.X | BoundsSpecified.Y | BoundsSpecified.Width);
				this.Height = LoopbackCbx1.Height + 5;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		public delegate void SelectedIndexChangedEventHandler(object sender, EventArgs e);
		public event SelectedIndexChangedEventHandler SelectedIndexChanged;
		/// <summary>
		/// Raised with no arguments each time the combo is clicked.
		/// </summary>
		public delegate void ClickEventHandler();
		public event ClickEventHandler Click;
		/// <summary>
		/// Codes reported by Loopback: 0 for entry 0, 7 for entry 1 and 8 for entry 2.
		/// </summary>
		public enum eLoopback
		{
			eLBNone = 0,
			eLBInt = 7,
			eLBExt = 8
		}
		/// <summary>
		/// Decides which bitmap the drawing pairs with entries 1 and 2.
		/// </summary>
		public enum eSide
		{
			sidBSU = 0,
			sidRT = 1
		}

		private void LoopbackCbx1_ClickEvent(object eventSender, EventArgs eventArgs)
		{
			try
			{
				if (Click != null)
				{
					Click();
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		public int Loopback
		{
			get
			{
				int functionReturnValue = 0;
				string loopback = null;
				try
				{
					if (LoopbackCbx1.SelectedItem == null)
					{
						// No selection yields -1, which is not a value of eLoopback.
						functionReturnValue = -1;
						return functionReturnValue;
					}

					loopback = LoopbackCbx1.SelectedItem.ToString();
					// Compared by text against the same resource strings that init added, so the
					// mapping follows the display text. Text that matches none of them gives 0.
					if (loopback.Equals(GlobalResource.genTxtNone))
					{
						functionReturnValue = Convert.ToInt32(eLoopback.eLBNone);
					}
					else if (loopback.Equals(GlobalResource.frmLoopback2000Txt_mnuReverse))
					{
						functionReturnValue = Convert.ToInt32(eLoopback.eLBInt);
					}
					else if (loopback.Equals(GlobalResource.frmLoopback2000Txt_mnuLine))
					{
						functionReturnValue = Convert.ToInt32(eLoopback.eLBExt);
					}
					else
					{
						functionReturnValue = Convert.ToInt32(eLoopback.eLBNone);
					}
				}
				catch (Exception ex)
				{
					ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
				}
				return functionReturnValue;
			}
			set
			{
				try
				{
					// Ignored when the list is empty, for example if init failed before adding the
					// entries.
					if (LoopbackCbx1.Items.Count == 0)
					{
						return;
					}
					// 7 selects Items[1], which the getter maps back to 7. Any value other than 0,
					// 7 or 8 selects entry 0.
					switch (value)
					{
						case (int)eLoopback.eLBNone:
							LoopbackCbx1.SelectedItem = LoopbackCbx1.Items[0];
							break;
						case (int)eLoopback.eLBInt:
							LoopbackCbx1.SelectedItem = LoopbackCbx1.Items[1];
							break;
						case (int)eLoopback.eLBExt:
							LoopbackCbx1.SelectedItem = LoopbackCbx1.Items[2];
							break;
						default:
							LoopbackCbx1.SelectedItem = LoopbackCbx1.Items[0];
							break;
					}
				}
				catch (Exception ex)
				{
					ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
				}
			}
		}

		public eSide Side
		{
			get
			{
				eSide functionReturnValue = eSide.sidBSU;
				functionReturnValue = m_lSide;
				return functionReturnValue;
			}
			set
			{
				m_lSide = value;
			}
		}

		private void combo_DrawItem(object sender, DrawItemEventArgs die)
		{
			try
			{
				// Without both bitmaps the combo is switched back to normal drawing and nothing is
				// painted here.
				if (m_LB1 == null || m_LB2 == null)
				{
					LoopbackCbx1.DrawMode = System.Windows.Forms.DrawMode.Normal;
					return;
				}
				ComboBox cmb = (ComboBox)sender;
				// Index -1 means there is no item to draw, as for the closed box with nothing
				// selected.
				if (die.Index == -1)
				{
					return;
				}
				if (sender == null)
				{
					return;
				}
				Graphics g = die.Graphics;
				die.DrawBackground();
				die.DrawFocusRectangle();
				Rectangle rec = die.Bounds;
				// The picture sits 1 pixel in from the item's top-left and is 12 by 12. The text
				// starts 30 pixels in to leave room for it. Entry 0 gets no picture.
				rec.Offset(1, 1);
				rec.Width = 12;
				rec.Height = 12;
				// sidBSU shows LB1 beside entry 1 and LB2 beside entry 2, and sidRT swaps them.
				switch (Side)
				{
					case eSide.sidBSU:
						switch (die.Index)
						{
							case 1:
								g.DrawImage(m_LB1, rec);
								break;
							case 2:
								g.DrawImage(m_LB2, rec);
								break;
						}
						break;
					case eSide.sidRT:
						switch (die.Index)
						{
							case 1:
								g.DrawImage(m_LB2, rec);
								break;
							case 2:
								g.DrawImage(m_LB1, rec);
								break;
						}
						break;
				}
				g.DrawString(System.Convert.ToString(cmb.Items[die.Index]), this.Font, new SolidBrush(die.ForeColor), die.Bounds.X + 30, die.Bounds.Y + 1);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		private void LoopbackCbx1_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				if (SelectedIndexChanged != null)
				{
					SelectedIndexChanged(sender, e);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}

		protected override void OnResize(EventArgs e)
		{
			try
			{
				// Runs before base.OnResize raises Resize. MyResize then resets the combo's width
				// to the client width and sets the control's height from the combo.
				LoopbackCbx1.Width = this.Width;
				LoopbackCbx1.Height = this.Height;
				base.OnResize(e);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace ,ex.Message);
			}
		}
	}
}
