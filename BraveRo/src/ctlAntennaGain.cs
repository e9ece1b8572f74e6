/*
 * Edits the antenna gain and cable (feeder) loss for either the local or the remote site, and
 * shows the resulting EIRP and the Max EIRP. InitData picks the site's reflection object, loads
 * its stored values and sets the spinner limits. The antenna gain ceiling depends on the current
 * feeder loss. Once AddEvents has wired the value-changed handlers, a change to either spinner
 * re-applies that ceiling and refreshes the EIRP. The dirty flags compare the spinners against the
 * values recorded by updateInitial.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxCommonCS;

namespace BraveRo
{
	public class ctlAntennaGain : UserControl
	{
		protected CODUReflectionObj m_ODUReflectionObjRef;
		protected double m_currentTxPower;
		protected double m_calcMaxAntennaGain;
		protected double m_maxAntennaGain;
		protected bool m_manualChange = true;
		protected bool m_isAntennaGainAccepted;
		protected Label nmEIRP;
		protected Label lblAntennaGain;
		protected Label lblFeederLosses;
		protected Label lblEIRP;
		protected Label lblMaxEIRP;
		protected Label nmMaxEIRP;
		protected CNumericUpDown nmAntennaGain;
		protected CNumericUpDown nmFeederLoss;
		protected Label lblAntennaUnit;
		protected Label lblFeederUnit;
		protected Label lblMaxEIRPUnit;
		protected Label EIRP;
		protected GroupBox grAntennaParams;
		protected IContainer components;

		public ctlAntennaGain()
		{
			InitializeComponent();
			UIMethods.ApplyCultureToForm(this);
		}

		/// <summary>
		/// EIRP is the current Tx power plus antenna gain minus feeder loss, rounded to one
		/// decimal; for example 20 + 25.5 − 1.2 gives 44.3. Any failure is only logged, and the
		/// label keeps its old text.
		/// </summary>
		protected void updateEIRPValue()
		{
			try
			{
				nmEIRP.Text = System.Convert.ToString(
					Math.Round(
						m_currentTxPower + System.Convert.ToDouble(nmAntennaGain.Value - nmFeederLoss.Value)
						, 1));
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
			}
		}

		/// <summary>
		/// Records the current spinner values as the baseline, so IsDirty reports only edits made
		/// after this call. Exceptions are swallowed without logging.
		/// </summary>
		public virtual void updateInitial()
		{
			try
			{
				nmAntennaGain.UpdateInitialValue(nmAntennaGain.Value);
				nmFeederLoss.UpdateInitialValue(nmFeederLoss.Value);
			}
			catch { }
		}

		public virtual bool ReadOnlyMode
		{
			get { return (!nmAntennaGain.Enabled); }
			set
			{
				nmAntennaGain.Enabled = !value;
				nmFeederLoss.Enabled = !value;
			}
		}

		/// <summary>
		/// Returns false after logging on any exception, even if some fields and controls were
		/// already updated.
		/// </summary>
		public virtual bool InitData(GlobalConsts.eCommunityType p_community, bool p_isAntennaSupported, bool p_AntennaExternal)
		{
			bool returned;
			try
			{
				if (p_community == GlobalConsts.eCommunityType.LOCAL_SPA)
				{
					m_ODUReflectionObjRef = Link.LocalSiteReflector;
				}
				else
				{
					m_ODUReflectionObjRef = Link.RemoteSiteReflector;
				}

				//get the calibrated value of the current tx power (from the old spa)
				m_currentTxPower = m_ODUReflectionObjRef.TxPowerCurrentValue;


				//insert max antenna gain (from the old spa)
				m_maxAntennaGain = m_ODUReflectionObjRef.AntennaParamsObj.MaxAntennaGain / 10d;
				// calculate the max antenna gain (from the IDU & ODU)
				if (m_ODUReflectionObjRef.MaxEIRP == 0)
				{
					// A Max EIRP of zero is shown as N/A, and the gain headroom then falls back to
					// the ODU maximum.
					nmMaxEIRP.Text = GlobalConsts.LanmeraNA;
					m_calcMaxAntennaGain = m_maxAntennaGain;//from ODU
				}
				else
				{
					nmMaxEIRP.Text = m_ODUReflectionObjRef.MaxEIRP.ToString();
					// Headroom is Max EIRP minus the minimum Tx power; for example 36 − 5 allows
					// 31 dB before feeder loss is added back.
					m_calcMaxAntennaGain = m_ODUReflectionObjRef.MaxEIRP - m_ODUReflectionObjRef.MinTxPowerValue;
				}

				//set antennna data
				nmFeederLoss.Value = System.Convert.ToDecimal(m_ODUReflectionObjRef.AntennaParamsObj.FeederLoss / 10d);
				// The stored antenna values are kept in tenths of a dB and are divided by 10 here.
				nmFeederLoss.Maximum = System.Convert.ToDecimal(m_ODUReflectionObjRef.AntennaParamsObj.MaxFeederLoss / 10d);
				nmFeederLoss.Minimum = System.Convert.ToDecimal(m_ODUReflectionObjRef.AntennaParamsObj.MinFeederLoss / 10d);

				nmAntennaGain.Value = System.Convert.ToDecimal(m_ODUReflectionObjRef.AntennaParamsObj.AntennaGain / 10d);
				// The gain ceiling is the smaller of the ODU maximum and the headroom plus the
				// feeder loss; for example min(40, 31 + 2) gives 33.
				nmAntennaGain.Maximum = System.Convert.ToDecimal(Math.Min(m_maxAntennaGain, m_calcMaxAntennaGain + System.Convert.ToDouble(nmFeederLoss.Value)));
				nmAntennaGain.Minimum = System.Convert.ToDecimal(m_ODUReflectionObjRef.AntennaParamsObj.MinAntennaGain / 10d);

				// The baseline is taken after the loaded values are set, so the control starts
				// clean.
				updateInitial();
				updateEIRPValue();
				returned = true;
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
				returned = false;
			}
			return returned;
		}


		protected virtual void nmAntennaGain_ValueChanged(object sender, EventArgs e)
		{
			try
			{
				updateEIRPValue();
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
			}
		}

		protected virtual void nmFeederLoss_ValueChanged(object sender, EventArgs e)
		{
			try
			{
				// Recomputes the InitData ceiling using the new feeder loss, so lowering the loss
				// can pull the allowed gain down.
				decimal newMaximum = Math.Min(System.Convert.ToDecimal(m_maxAntennaGain), System.Convert.ToDecimal(m_calcMaxAntennaGain) + nmFeederLoss.Value);

				// The gain is clamped before the Maximum is lowered, so its value never sits above
				// the new limit.
				if (nmAntennaGain.Value > newMaximum)//update antenna gain if needed
				{
					nmAntennaGain.Value = newMaximum;
				}

				nmAntennaGain.Maximum = newMaximum;
				updateEIRPValue();
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
			}
		}

		protected virtual void AddEvents()
		{
			try
			{
				nmAntennaGain.ValueChanged += new EventHandler(nmAntennaGain_ValueChanged);
				nmFeederLoss.ValueChanged += new EventHandler(nmFeederLoss_ValueChanged);
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
			}
		}

		protected virtual void RemoveEvents()
		{
			try
			{
				nmAntennaGain.ValueChanged -= new EventHandler(nmAntennaGain_ValueChanged);
				nmFeederLoss.ValueChanged -= new EventHandler(nmFeederLoss_ValueChanged);
			}
			catch (Exception exp)
			{
				ErrorLogger.addToLog(exp.StackTrace, exp.Message);
			}
		}

		#region Properties

		/// <summary>
		/// Clicking a label moves focus to that label.
		/// </summary>
		private void Control_MouseClick(object sender, MouseEventArgs e)
		{
			(sender as Control).Focus();
		}
		

		public virtual bool IsDirty
		{
			get { return (nmFeederLoss.IsDirty || nmAntennaGain.IsDirty); }
		}

		public bool IsDirtyFeederLoss
		{
			get { return nmFeederLoss.IsDirty; }
		}

		public  bool IsDirtyAntennaGain
		{
			get { return nmAntennaGain.IsDirty; }
		}

		public decimal AntennaGainValue
		{
			get { return nmAntennaGain.Value; }
		}

		public decimal FeederLossValue
		{
			get { return nmFeederLoss.Value; }
		}

		public int MaxEIRPValue
		{
			// N/A maps to 0; any other text is parsed as an integer.
			get { return nmMaxEIRP.Text == GlobalConsts.LanmeraNA ? 0 : System.Convert.ToInt32(nmMaxEIRP.Text); }
		}

		public int EIRPValue
		{
			// The one-decimal EIRP text is converted with Convert.ToInt32, which rounds halves to
			// even; for example 44.5 gives 44 and 44.6 gives 45.
			get { return System.Convert.ToInt32(System.Convert.ToDouble(nmEIRP.Text)); }
		}

		public bool IsAntennaGainAccepted
		{
			get { return m_isAntennaGainAccepted; }
			set { m_isAntennaGainAccepted = value; }
		}

		public string SiteName
		{
			set { grAntennaParams.Text = value; }
		}
		
		#endregion

		/// <summary>
		/// Handlers are unhooked after the base dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
			RemoveEvents();
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.nmEIRP = new System.Windows.Forms.Label();
			this.lblAntennaGain = new System.Windows.Forms.Label();
			this.lblFeederLosses = new System.Windows.Forms.Label();
			this.lblEIRP = new System.Windows.Forms.Label();
			this.lblMaxEIRP = new System.Windows.Forms.Label();
			this.nmMaxEIRP = new System.Windows.Forms.Label();
			this.lblAntennaUnit = new System.Windows.Forms.Label();
			this.lblFeederUnit = new System.Windows.Forms.Label();
			this.lblMaxEIRPUnit = new System.Windows.Forms.Label();
			this.EIRP = new System.Windows.Forms.Label();
			this.nmFeederLoss = new WmuxCommonCS.CNumericUpDown(this.components);
			this.nmAntennaGain = new WmuxCommonCS.CNumericUpDown(this.components);
			this.grAntennaParams = new System.Windows.Forms.GroupBox();
			((System.ComponentModel.ISupportInitialize)(this.nmFeederLoss)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nmAntennaGain)).BeginInit();
			this.SuspendLayout();
			// 
			// nmEIRP
			// 
			this.nmEIRP.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.nmEIRP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.nmEIRP.ForeColor = System.Drawing.SystemColors.ControlText;
			this.nmEIRP.Location = new System.Drawing.Point(78, 99);
			this.nmEIRP.Name = "nmEIRP";
			this.nmEIRP.Size = new System.Drawing.Size(69, 20);
			this.nmEIRP.TabIndex = 2;
			this.nmEIRP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblAntennaGain
			// 
			this.lblAntennaGain.AutoSize = true;
			this.lblAntennaGain.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.lblAntennaGain.Location = new System.Drawing.Point(6, 13);
			this.lblAntennaGain.Name = "lblAntennaGain";
			this.lblAntennaGain.Size = new System.Drawing.Size(72, 13);
			this.lblAntennaGain.TabIndex = 3;
			this.lblAntennaGain.Tag = "ctlAntennaGainTxt_lblAntennaGain";
			this.lblAntennaGain.Text = "Antenna Gain";
			this.lblAntennaGain.MouseClick += new System.Windows.Forms.MouseEventHandler(Control_MouseClick);
			// 
			// lblFeederLosses
			// 
			this.lblFeederLosses.AutoSize = true;
			this.lblFeederLosses.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.lblFeederLosses.Location = new System.Drawing.Point(6, 43);
			this.lblFeederLosses.Name = "lblFeederLosses";
			this.lblFeederLosses.Size = new System.Drawing.Size(58, 13);
			this.lblFeederLosses.TabIndex = 4;
			this.lblFeederLosses.Tag = "ctlAntennaGainTxt_lblFeederLosses";
			this.lblFeederLosses.Text = "Cable Loss";
			this.lblFeederLosses.MouseClick += new System.Windows.Forms.MouseEventHandler(Control_MouseClick);
			// 
			// lblEIRP
			// 
			this.lblEIRP.AutoSize = true;
			this.lblEIRP.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.lblEIRP.Location = new System.Drawing.Point(6, 103);
			this.lblEIRP.Name = "lblEIRP";
			this.lblEIRP.Size = new System.Drawing.Size(30, 13);
			this.lblEIRP.TabIndex = 5;
			this.lblEIRP.Tag = "ctlAntennaGainTxt_lblEIRP";
			this.lblEIRP.Text = "EIRP";
			this.lblEIRP.MouseClick += new System.Windows.Forms.MouseEventHandler(Control_MouseClick);
			// 
			// lblMaxEIRP
			// 
			this.lblMaxEIRP.AutoSize = true;
			this.lblMaxEIRP.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.lblMaxEIRP.Location = new System.Drawing.Point(6, 73);
			this.lblMaxEIRP.Name = "lblMaxEIRP";
			this.lblMaxEIRP.Size = new System.Drawing.Size(53, 13);
			this.lblMaxEIRP.TabIndex = 7;
			this.lblMaxEIRP.Tag = "ctlAntennaGainTxt_lblMaxEIRP";
			this.lblMaxEIRP.Text = "Max EIRP";
			this.lblMaxEIRP.MouseClick += new System.Windows.Forms.MouseEventHandler(Control_MouseClick);
			// 
			// nmMaxEIRP
			// 
			this.nmMaxEIRP.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.nmMaxEIRP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.nmMaxEIRP.CausesValidation = false;
			this.nmMaxEIRP.ForeColor = System.Drawing.SystemColors.ControlText;
			this.nmMaxEIRP.Location = new System.Drawing.Point(78, 73);
			this.nmMaxEIRP.Name = "nmMaxEIRP";
			this.nmMaxEIRP.Size = new System.Drawing.Size(69, 20);
			this.nmMaxEIRP.TabIndex = 6;
			this.nmMaxEIRP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// lblAntennaUnit
			// 
			this.lblAntennaUnit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.lblAntennaUnit.AutoSize = true;
			this.lblAntennaUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.lblAntennaUnit.Location = new System.Drawing.Point(162, 15);
			this.lblAntennaUnit.Name = "lblAntennaUnit";
			this.lblAntennaUnit.Size = new System.Drawing.Size(29, 13);
			this.lblAntennaUnit.TabIndex = 10;
			this.lblAntennaUnit.Tag = "genTxt_dBiUnits";
			this.lblAntennaUnit.Text = "[dBi]";
			// 
			// lblFeederUnit
			// 
			this.lblFeederUnit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.lblFeederUnit.AutoSize = true;
			this.lblFeederUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.lblFeederUnit.Location = new System.Drawing.Point(162, 43);
			this.lblFeederUnit.Name = "lblFeederUnit";
			this.lblFeederUnit.Size = new System.Drawing.Size(27, 13);
			this.lblFeederUnit.TabIndex = 11;
			this.lblFeederUnit.Tag = "genTxt_dBUnits";
			this.lblFeederUnit.Text = "[dB]";
			// 
			// lblMaxEIRPUnit
			// 
			this.lblMaxEIRPUnit.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.lblMaxEIRPUnit.AutoSize = true;
			this.lblMaxEIRPUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.lblMaxEIRPUnit.Location = new System.Drawing.Point(162, 73);
			this.lblMaxEIRPUnit.Name = "lblMaxEIRPUnit";
			this.lblMaxEIRPUnit.Size = new System.Drawing.Size(35, 13);
			this.lblMaxEIRPUnit.TabIndex = 12;
			this.lblMaxEIRPUnit.Tag = "genTxt_dBmUnits";
			this.lblMaxEIRPUnit.Text = "[dBm]";
			// 
			// EIRP
			// 
			this.EIRP.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.EIRP.AutoSize = true;
			this.EIRP.Font = new System.Drawing.Font("Tahoma", 8.25F);
			this.EIRP.Location = new System.Drawing.Point(162, 103);
			this.EIRP.Name = "EIRP";
			this.EIRP.Size = new System.Drawing.Size(35, 13);
			this.EIRP.TabIndex = 13;
			this.EIRP.Tag = "genTxt_dBmUnits";
			this.EIRP.Text = "[dBm]";
			// 
			// nmFeederLoss
			// 
			this.nmFeederLoss.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.nmFeederLoss.BackColor = System.Drawing.SystemColors.Window;
			this.nmFeederLoss.DecimalPlaces = 1;
			this.nmFeederLoss.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			this.nmFeederLoss.IsReadOnly = false;
			this.nmFeederLoss.Location = new System.Drawing.Point(78, 41);
			this.nmFeederLoss.Name = "nmFeederLoss";
			this.nmFeederLoss.ReadOnly = true;
			this.nmFeederLoss.Size = new System.Drawing.Size(83, 20);
			this.nmFeederLoss.TabIndex = 9;
			this.nmFeederLoss.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// nmAntennaGain
			// 
			this.nmAntennaGain.Anchor = System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right;
			this.nmAntennaGain.BackColor = System.Drawing.SystemColors.Window;
			this.nmAntennaGain.DecimalPlaces = 1;
			this.nmAntennaGain.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
			this.nmAntennaGain.IsReadOnly = false;
			this.nmAntennaGain.Location = new System.Drawing.Point(78, 11);
			this.nmAntennaGain.Name = "nmAntennaGain";
			this.nmAntennaGain.ReadOnly = true;
			this.nmAntennaGain.Size = new System.Drawing.Size(83, 20);
			this.nmAntennaGain.TabIndex = 8;
			this.nmAntennaGain.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
			// 
			// grAntennaParams
			// 
			this.grAntennaParams.Dock = System.Windows.Forms.DockStyle.Fill;
			this.grAntennaParams.Location = new System.Drawing.Point(0, 0);
			this.grAntennaParams.Name = "grAntennaParams";
			this.grAntennaParams.Size = new System.Drawing.Size(203, 130);
			this.grAntennaParams.TabIndex = 14;
			this.grAntennaParams.TabStop = false;
			// 
			// ctlAntennaGain
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.EIRP);
			this.Controls.Add(this.lblMaxEIRPUnit);
			this.Controls.Add(this.lblFeederUnit);
			this.Controls.Add(this.lblAntennaUnit);
			this.Controls.Add(this.nmFeederLoss);
			this.Controls.Add(this.nmAntennaGain);
			this.Controls.Add(this.lblMaxEIRP);
			this.Controls.Add(this.nmMaxEIRP);
			this.Controls.Add(this.lblEIRP);
			this.Controls.Add(this.lblFeederLosses);
			this.Controls.Add(this.lblAntennaGain);
			this.Controls.Add(this.nmEIRP);
			this.Controls.Add(this.grAntennaParams);
			this.Name = "ctlAntennaGain";
			this.Size = new System.Drawing.Size(203, 130);
			((System.ComponentModel.ISupportInitialize)(this.nmFeederLoss)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nmAntennaGain)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
	}
}
