/*
 * Picks the local or remote site reflector from the community type, then fills two list views with
 * the air rates whose maximum Tx power is below the requested power. The constructor runs the
 * whole build, so a caller can read StatusIsEmpty right after creating the form.
 * BuildMaxTxPowerLists splits the rate indexes into two ranges and hands each to PerformeBuild,
 * which formats the rate from the current channel bandwidth. Exceptions are logged through
 * ErrorLogger and swallowed, so a failed build leaves the tables empty or partly filled.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;


namespace BraveRo
{
	/// <summary>
	/// Dialog listing, for one site, the air rates whose maximum Tx power is below the requested
	/// value, split into single and dual antenna tables.
	/// </summary>
	public class frmTxPowerStatus2000 : System.Windows.Forms.Form
	{
        /// <summary>
        /// Power limit each rate is compared against, in the same units as the MaxTxPowerValues
        /// entries.
        /// </summary>
        private int m_desiredTxPowerValue; 
        /// <summary>
        /// Supplies both the per-rate power limits and the channel bandwidth used to format each
        /// rate.
        /// </summary>
        private CODUReflectionObj m_ODUSiteReflection;
        #region Constants

        private  Color MAX_TX_POWER_VALID = Color.Green;
        /// <summary>
        /// Text color of the power cell on every listed row, since only rates below the requested
        /// power are listed.
        /// </summary>
        private  Color MAX_TX_POWER_EXCEEDS = Color.Red;

        #endregion

        #region Ctor
        //******************************************************************************
        public frmTxPowerStatus2000(int p_desiredTxPowerValue, GlobalConsts.eCommunityType p_communityType)
		{
			// Must run before BuildMaxTxPowerLists, which fills the list views created here.
			InitializeComponent();

            UIMethods.ApplyCultureToForm(this);

            m_desiredTxPowerValue = p_desiredTxPowerValue;


            // Any other community type leaves the reflector null, so both tables stay empty and
            // StatusIsEmpty is true.
            if (p_communityType == GlobalConsts.eCommunityType.cLocal)
            {
                m_ODUSiteReflection = Link.LocalSiteReflector;
            }
            else if (p_communityType == GlobalConsts.eCommunityType.cRemote)
            {
                m_ODUSiteReflection = Link.RemoteSiteReflector;
            }
			// Lists are filled in the constructor, so StatusIsEmpty is valid as soon as the form
			// is created.
			BuildMaxTxPowerLists();
		}
        #endregion

        #region Event Handlers

        //******************************************************************************
        private void BuildMaxTxPowerLists()
		{
			// PerformeBuild catches its own errors, so this catch covers failures reading the
			// reflector or Link.LinkManager.
			try
			{

                if (m_ODUSiteReflection == null)
                {
                    return;
                }

                // MaxTxPowerValues is read by rate index, so it must hold entries up to
                // MaxRateIndex.
                if ((m_ODUSiteReflection.MaxTxPowerValues != null) && (m_ODUSiteReflection.MaxTxPowerValues.Count > 0))
                {
                    // Inclusive index ranges: MinRateIndex itself is never listed. With
                    // MinRateIndex 0, single covers 1..7 and dual covers 8..MaxRateIndex.
                    this.PerformeBuild(Link.LinkManager.MinRateIndex+1, Link.LinkManager.MinRateIndex+7, lstMaxTxPowerValuesSingle);
                    // If MaxRateIndex is below MinRateIndex+8, the loop does not run and the dual
                    // table stays empty.
                    this.PerformeBuild(Link.LinkManager.MinRateIndex + 8, Link.LinkManager.MaxRateIndex, lstMaxTxPowerValuesDual);
                }  
			}		
			catch(Exception Err)
			{
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
			}		
		}

        //******************************************************************************
        private void btnClose_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.Close();
			}
			catch(Exception Err)
			{
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
			}	
		}
        #endregion

        #region Helper Methods
        //******************************************************************************
        private void PerformeBuild(int p_minRateIndex, int p_maxRateIndex, ListView p_list)
        {
            try
            {
                // Paired with EndUpdate in the finally block, so the list redraws even when the
                // loop throws.
                p_list.BeginUpdate();
                // Clearing first means a second build replaces the rows instead of adding to them.
                p_list.Items.Clear();
                for (int i = p_minRateIndex; i <= p_maxRateIndex; i++)
                {
                    // An index past the end of MaxTxPowerValues throws here. Rows added for
                    // earlier indexes are kept.
                    int SingleMaxTxPowerValue = m_ODUSiteReflection.MaxTxPowerValues[i];
                    System.Windows.Forms.ListViewItem itemMCS = new ListViewItem();
                    // Without this, the item's style overrides the sub-item colors and the red
                    // text would not show.
                    itemMCS.UseItemStyleForSubItems = false;
                    // The first column has width 0, so rate and power go in sub-items to be
                    // visible.
                    itemMCS.Text = "";
                    itemMCS.BackColor = SystemColors.Control;
                    System.Windows.Forms.ListViewItem.ListViewSubItem subItemRate = new System.Windows.Forms.ListViewItem.ListViewSubItem();
                    // The displayed rate depends on the current channel bandwidth as well as the
                    // index.
                    double Rate = CCBWRateWrapper.GetRateValueByIndex(m_ODUSiteReflection.CurrentChannelBandwidthValue, i);
                    // Formatted with the current culture, so the decimal separator follows the
                    // user's settings.
                    subItemRate.Text = Rate.ToString();
                    subItemRate.BackColor = SystemColors.Control;
                    subItemRate = itemMCS.SubItems.Add(subItemRate);
                    System.Windows.Forms.ListViewItem.ListViewSubItem subItemMaxTxPower = new System.Windows.Forms.ListViewItem.ListViewSubItem();
                    subItemMaxTxPower.Text = SingleMaxTxPowerValue.ToString();
                    subItemMaxTxPower.BackColor = SystemColors.Control;
                    // Strictly below: a rate whose limit equals the requested power is not listed.
                    // Rows built for other rates are dropped.
                    if (SingleMaxTxPowerValue < m_desiredTxPowerValue)
                    {
                        subItemMaxTxPower.ForeColor = this.MAX_TX_POWER_EXCEEDS;
                        subItemMaxTxPower.Text = subItemMaxTxPower.Text;
                        subItemMaxTxPower = itemMCS.SubItems.Add(subItemMaxTxPower);
                        // The item is added only after both sub-items, so each listed row has
                        // three cells, the first of them blank.
                        itemMCS = p_list.Items.Add(itemMCS);
                    }                    
                }
                p_list.Sort();
            }
            catch (Exception Err)
            {
                // Logged and swallowed, so the table keeps whatever rows were added before the
                // failure.
                ErrorLogger.addToLog(Err.StackTrace, Err.Message);
            }
            finally
            {
                // Runs after the try and after the catch alike, balancing the BeginUpdate above.
                p_list.EndUpdate();
            }
        }
        #endregion

        #region Properties

        /// <summary>
        /// True when no rate in either table is below the requested power.
        /// </summary>
        public bool StatusIsEmpty
        {
            get 
            {
                // Reads the list counts, so the result reflects the build done in the constructor.
                // With a null reflector, both counts are 0 and this returns true.
                return(  (this.lstMaxTxPowerValuesDual.Items.Count == 0)
                      && (this.lstMaxTxPowerValuesSingle.Items.Count == 0));
            }
        }

        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only when disposing is true, not on the finalizer
            // path.
            if (disposing)
            {
                // InitializeComponent never assigns components, so this check keeps the call from
                // running on null.
                if (components != null) 
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
			
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmTxPowerStatus2000));
            this.grpTxPowerLimits = new System.Windows.Forms.GroupBox();
            this.lblDualStream = new System.Windows.Forms.Label();
            this.lblSingleStream = new System.Windows.Forms.Label();
            this.lstMaxTxPowerValuesDual = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.lstMaxTxPowerValuesSingle = new System.Windows.Forms.ListView();
            this.clmDummy = new System.Windows.Forms.ColumnHeader();
            this.clmRateValue = new System.Windows.Forms.ColumnHeader();
            this.clmMaxTxPower = new System.Windows.Forms.ColumnHeader();
            this.lblInfo = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.grpTxPowerLimits.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpTxPowerLimits
            // 
            this.grpTxPowerLimits.Controls.Add(this.lblDualStream);
            this.grpTxPowerLimits.Controls.Add(this.lblSingleStream);
            this.grpTxPowerLimits.Controls.Add(this.lstMaxTxPowerValuesDual);
            this.grpTxPowerLimits.Controls.Add(this.lstMaxTxPowerValuesSingle);
            this.grpTxPowerLimits.Controls.Add(this.lblInfo);
            this.grpTxPowerLimits.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpTxPowerLimits.Location = new System.Drawing.Point(12, 12);
            this.grpTxPowerLimits.Name = "grpTxPowerLimits";
            this.grpTxPowerLimits.Size = new System.Drawing.Size(662, 258);
            this.grpTxPowerLimits.TabIndex = 1;
            this.grpTxPowerLimits.TabStop = false;
            this.grpTxPowerLimits.Tag = "frmTxPowerStatus2000Txt_grpTxPowerLimits";
            this.grpTxPowerLimits.Text = "Under the following air rates, the Tx Power limits are:";
            // 
            // lblDualStream
            // 
            this.lblDualStream.AutoSize = true;
            this.lblDualStream.Font = new System.Drawing.Font("Tahoma", 9F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblDualStream.Location = new System.Drawing.Point(395, 46);
            this.lblDualStream.Name = "lblDualStream";
            this.lblDualStream.Size = new System.Drawing.Size(180, 14);
            this.lblDualStream.TabIndex = 6;
            this.lblDualStream.Tag = "frmTxPowerStatus2000Txt_lblDualStream";
            this.lblDualStream.Text = "Dual Antenna Configuration";
            // 
            // lblSingleStream
            // 
            this.lblSingleStream.AutoSize = true;
            this.lblSingleStream.Font = new System.Drawing.Font("Tahoma", 9F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline))), System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblSingleStream.Location = new System.Drawing.Point(77, 46);
            this.lblSingleStream.Name = "lblSingleStream";
            this.lblSingleStream.Size = new System.Drawing.Size(190, 14);
            this.lblSingleStream.TabIndex = 5;
            this.lblSingleStream.Tag = "frmTxPowerStatus2000Txt_lblSingleStream";
            this.lblSingleStream.Text = "Single Antenna Configuration";
            // 
            // lstMaxTxPowerValuesDual
            // 
            this.lstMaxTxPowerValuesDual.BackColor = System.Drawing.SystemColors.Control;
            this.lstMaxTxPowerValuesDual.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            this.lstMaxTxPowerValuesDual.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lstMaxTxPowerValuesDual.Location = new System.Drawing.Point(334, 66);
            this.lstMaxTxPowerValuesDual.Name = "lstMaxTxPowerValuesDual";
            this.lstMaxTxPowerValuesDual.Size = new System.Drawing.Size(312, 165);
            this.lstMaxTxPowerValuesDual.TabIndex = 4;
            this.lstMaxTxPowerValuesDual.UseCompatibleStateImageBehavior = false;
            this.lstMaxTxPowerValuesDual.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "";
            this.columnHeader1.Width = 0;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Tag = "CPagePanelServicesTxt_lblRate";
            this.columnHeader2.Text = "Rate [Mbps]";
            this.columnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.columnHeader2.Width = 140;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Tag = "frmTxPowerStatus2000Txt_clmMaxTxPower";
            this.columnHeader3.Text = "Max Tx Power [dBm]";
            this.columnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.columnHeader3.Width = 168;
            // 
            // lstMaxTxPowerValuesSingle
            // 
            this.lstMaxTxPowerValuesSingle.BackColor = System.Drawing.SystemColors.Control;
            this.lstMaxTxPowerValuesSingle.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmDummy,
            this.clmRateValue,
            this.clmMaxTxPower});
            this.lstMaxTxPowerValuesSingle.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lstMaxTxPowerValuesSingle.Location = new System.Drawing.Point(16, 66);
            this.lstMaxTxPowerValuesSingle.Name = "lstMaxTxPowerValuesSingle";
            this.lstMaxTxPowerValuesSingle.Size = new System.Drawing.Size(312, 165);
            this.lstMaxTxPowerValuesSingle.TabIndex = 1;
            this.lstMaxTxPowerValuesSingle.UseCompatibleStateImageBehavior = false;
            this.lstMaxTxPowerValuesSingle.View = System.Windows.Forms.View.Details;
            // 
            // clmDummy
            // 
            this.clmDummy.Text = "";
            this.clmDummy.Width = 0;
            // 
            // clmRateValue
            // 
            this.clmRateValue.Tag = "CPagePanelServicesTxt_lblRate";
            this.clmRateValue.Text = "Rate [Mbps]";
            this.clmRateValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.clmRateValue.Width = 140;
            // 
            // clmMaxTxPower
            // 
            this.clmMaxTxPower.Tag = "frmTxPowerStatus2000Txt_clmMaxTxPower";
            this.clmMaxTxPower.Text = "Max Tx Power [dBm]";
            this.clmMaxTxPower.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.clmMaxTxPower.Width = 168;
            // 
            // lblInfo
            // 
            this.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblInfo.Location = new System.Drawing.Point(16, 24);
            this.lblInfo.Name = "lblInfo";
            this.lblInfo.Size = new System.Drawing.Size(320, 16);
            this.lblInfo.TabIndex = 0;
            // 
            // btnClose
            // 
            this.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnClose.Location = new System.Drawing.Point(578, 276);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(96, 24);
            this.btnClose.TabIndex = 2;
            this.btnClose.Tag = "genTxt_tbtnClose";
            this.btnClose.Text = "&Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // frmTxPowerStatus2000
            // 
            this.AcceptButton = this.btnClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(688, 308);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.grpTxPowerLimits);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTxPowerStatus2000";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "frmTxPowerStatus2000Title";
            this.Text = "Tx Power Limits";
            this.grpTxPowerLimits.ResumeLayout(false);
            this.grpTxPowerLimits.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
        #endregion

        #region Fields
        #region WinForms Variables
        internal GroupBox grpTxPowerLimits;
        internal ListView lstMaxTxPowerValuesSingle;
        internal ColumnHeader clmDummy;
        internal ColumnHeader clmRateValue;
        internal ColumnHeader clmMaxTxPower;
        internal Label lblInfo;
        internal ListView lstMaxTxPowerValuesDual;
        /// <summary>
        /// Zero-width first column of the dual table, playing the same role as clmDummy in the
        /// single table.
        /// </summary>
        internal ColumnHeader columnHeader1;
        internal ColumnHeader columnHeader2;
        internal ColumnHeader columnHeader3;
        internal Button btnClose;
        private Label lblDualStream;
        private Label lblSingleStream;
        /// <summary>
        /// Container for designer components. It is disposed in Dispose when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        #endregion
        #endregion
	}
}
