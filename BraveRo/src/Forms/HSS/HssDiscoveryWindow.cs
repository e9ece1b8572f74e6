/*
 * Shows HSS Ethernet discovery results for the local or remote site reflector, chosen by the
 * community passed to the constructor. On load it subscribes to reflector data updates and state
 * machine transitions, then raises a BL interrupt asking for discovery with the current option and
 * community. IsBusy shows a wait cursor and disables Save and Refresh until a DataUpdated handler
 * rebuilds the grid on the UI thread. Save writes a CSV whose rows come from the selected
 * reflector's HSSState, not from the grid. Disconnect or shutdown closes the form, and FormClosed
 * removes every handler added on load.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Threading;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Converters;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace BraveRo.Forms.HSS
{
    /// <summary>
    /// HSS Ethernet discovery window
    /// </summary>
    public class HssDiscoveryWindow : Form
    {
        /// <summary>
        /// Filter pairs are description|pattern; CSV comes first, so it is the filter the dialog
        /// opens with.
        /// </summary>
        private const string CSV_FILE_FILTER = "CSV (Comma Separated File) (*.csv)|*.csv|All files (*.*)|*.*";

        /// <summary>
        /// These converters turn raw item fields into display text in UpdateDiscoveryDataTable,
        /// called with null target type, parameter and culture.
        /// </summary>
        private readonly HssRfpConverter _hssRfpConverter = new HssRfpConverter();
        private readonly HssOpStatesConverter _hssOpModeConverter = new HssOpStatesConverter();
        private readonly HssProtocolsConverter _hssProtocolsConverter = new HssProtocolsConverter();
        private readonly HssEthernetSyncStatesConvertor _hssEthernetSyncStatConvertor = new HssEthernetSyncStatesConvertor();

        /// <summary>
        /// Brows discovery option
        /// </summary>
        internal DiscoveryOptions DiscoveryOption { get; set; }

        /// <summary>
        /// Community
        /// </summary>
        private GlobalConsts.eCommunityType Community { get; set; }

        /// <summary>
        /// Discovery option result
        /// </summary>
        public List<HssDiscoveryItem> DiscoveryData { get; set; }

        /// <summary>
        /// indicate when rasio is busy fetching data
        /// </summary>
        public bool IsBusy
        {
            // Write-only: true sets the wait cursor and disables Save and Refresh, false restores
            // the default cursor and enables both buttons.
            set
            {
                Cursor.Current = value ? Cursors.WaitCursor : Cursors.Default;
                btnSave.Enabled = !value;
                btnRefresh.Enabled = !value;
            }
        }

        #region Ctor

        /// <summary>
        /// Ctor
        /// </summary>
        /// <param name="community">relevant site</param>
        public HssDiscoveryWindow(GlobalConsts.eCommunityType community)
        {
            InitializeComponent();
            // The default option is all devices, and it is sent with every discovery request and
            // written into the CSV title line.
            DiscoveryOption = DiscoveryOptions.AllDevices;
            DiscoveryData = new List<HssDiscoveryItem>();
            Community = community;

            // Any community other than LocalComm selects the remote reflector; the save handler
            // uses the same split.
            if (community == GlobalConsts.eCommunityType.LocalComm)
                Text += " - " + Link.LocalSiteReflector.Name;
            else
                Text += " - " + Link.RemoteSiteReflector.Name;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Window loaded
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HssDiscoveryWindowLoad(object sender, EventArgs e)
        {
            // Handlers are attached before the request is sent so an update arriving right after
            // the interrupt is not missed.
            AddHandlers();
            SendRetreaveDataRequest();
        }

        /// <summary>
        /// Window closed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void HssDiscoveryWindowFormClosed(object sender, FormClosedEventArgs e)
        {
            // Detaches from the reflectors and state machine so they stop calling into a closed
            // form.
            RemoveHandlers();
        }

        /// <summary>
        /// Refresh button handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void RefreshButtonClickHandler(object sender, EventArgs e)
        {
            // Re-sends the same request; IsBusy keeps Refresh disabled until a data update clears
            // it.
            SendRetreaveDataRequest();
        }

        /// <summary>
        /// Save button handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SaveButtonClickHandler(object sender, EventArgs e)
        {
            using (SaveFileDialog saveFilDialog = new SaveFileDialog())
            {
                // The suggested name is this base plus "_" and the site name, passed through
                // SanitizeFilename with "_" as its second argument.
                string fileName = "HSS_Ethernet_Discovery_Data";
                if (Community == GlobalConsts.eCommunityType.LocalComm)
                {
                    fileName += "_" + Link.LocalSiteReflector.Name;
                }
                else
                {
                    fileName += "_" + Link.RemoteSiteReflector.Name;
                }

                saveFilDialog.Title = Text;
                saveFilDialog.CheckFileExists = false;
                saveFilDialog.Filter = CSV_FILE_FILTER;
                saveFilDialog.FileName = GlobalMethods.SanitizeFilename(fileName, "_");
                saveFilDialog.DefaultExt = ".csv";
                saveFilDialog.AddExtension = true;
                // Opens in the user's Personal folder; RestoreDirectory puts the process working
                // directory back after the dialog closes.
                saveFilDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                saveFilDialog.RestoreDirectory = true;

                // Cancelling, or an empty file name just below, returns without writing anything.
                if (saveFilDialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }

                if (string.IsNullOrEmpty(saveFilDialog.FileName))
                {
                    return;
                }

                StringBuilder str = new StringBuilder();
                // The first line holds the title and discovery mode, and the next holds the
                // comma-separated header; the reflector's HSSState then appends the rows.
                str.Append("HSS discover table ").Append("(Discovery Mode: ").Append(DiscoveryOption).Append(" )").Append(
                    Environment.NewLine).Append(HssDiscoveryItem.GenerateHeader(","));

                if (Community == GlobalConsts.eCommunityType.LocalComm)
                {
                    Link.LocalSiteReflector.HSSState.HssEthDiscoveryTableData(str);
                }
                else
                {
                    Link.RemoteSiteReflector.HSSState.HssEthDiscoveryTableData(str);
                }

                str.Append(Environment.NewLine);
                try
                {
                    // StreamWriter creates the file or overwrites an existing one.
                    using (StreamWriter file = new StreamWriter(saveFilDialog.FileName))
                    {
                        file.Write(str.ToString());
                    }
                }
                catch (Exception ex)
                {
                    
                    // Write failures are logged and reported in a message box, not rethrown, so
                    // the window stays open.
                    ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                    MessageBox.Show(GlobalResource.UnableToSaveFile, Text);
                }
            }
        }

        /// <summary>
        /// Close button handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseButtonClickHandler(object sender, EventArgs e)
        {
            // Closing raises FormClosed, which removes the handlers.
            Close();
        }

        /// <summary>
        /// state machine has changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BLStateMachine_TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // Exceptions are logged and swallowed so none propagates back into the state machine's
            // event raise.
            try
            {
                switch ((CBLStateMachine.EventID) e.EventID)
                {
                    case CBLStateMachine.EventID.DisconnectLink:

                        // On disconnect the window closes only when the master community is
                        // RemoteComm; otherwise it stays open.
                        if (Link.MasterSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.RemoteComm)
                        {
                            InitiateCloseWindow();
                        }
                        break;

                    case CBLStateMachine.EventID.AppShutdown:

                        InitiateCloseWindow();
                        break;


                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Local site reflector data update
        /// </summary>
        /// <param name="querystage"></param>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages querystage)
        {
            switch (querystage)
            {
                // With zero devices the basic stage jumps to the extended path so the grid is
                // cleared and busy ends; with devices (for example 3) it breaks and waits for
                // Extended_Success.
                case GlobalConsts.eQueryStages.Basic_Complet:
                    if (Link.LocalSiteReflector.HSSState.NumberOfDiscoveryDevices == 0)
                        goto case GlobalConsts.eQueryStages.Extended_Success;
                    break;

                case GlobalConsts.eQueryStages.Extended_Success:
                    // Grid and button changes are queued onto the UI thread; the lambda reads
                    // HssDiscoveryData when it runs, not when the event fires.
                    Dispatch.BeginOnUiThread(() => {
                        // first time update and we have not result
                        UpdateDiscoveryDataTable(Link.LocalSiteReflector.HSSState.HssDiscoveryData);
                        // Runs after the table update, so this btnSave.Enabled = true is the value
                        // that stands, whatever the row count.
                        IsBusy = false;
                    });
                    break;
            }
        }

        /// <summary>
        /// remote site reflector data update
        /// </summary>
        /// <param name="querystage"></param>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages querystage)
        {
            switch (querystage)
            {
                // Same stage rules as the local handler, applied to the remote reflector's device
                // count and data.
                case GlobalConsts.eQueryStages.Basic_Complet:
                    if (Link.RemoteSiteReflector.HSSState.NumberOfDiscoveryDevices == 0)
                        goto case GlobalConsts.eQueryStages.Extended_Success;
                    break;

                case GlobalConsts.eQueryStages.Extended_Success:
                    Dispatch.BeginOnUiThread(() => {
                        // first time update and we have not result
                        UpdateDiscoveryDataTable(Link.RemoteSiteReflector.HSSState.HssDiscoveryData);
                        IsBusy = false;
                    });
                    break;
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Update gui with relevant data
        /// </summary>
        /// <param name="hssDiscoveryData"></param>
        private void UpdateDiscoveryDataTable(IEnumerable<HssDiscoveryItem> hssDiscoveryData)
        {
            // Rows are cleared first, so each update replaces the table instead of adding to it.
            DiscoveryTableGrid.Rows.Clear();

            foreach (HssDiscoveryItem item in hssDiscoveryData)
            {
                // The 11 values must follow the grid's column order: domain, IP, name, location,
                // role, support, sync protocol, sync status, RFP, VLAN ID and VLAN priority; an
                // empty domain shows as "N/A".
                string[] row = new[]
                                    {
                                        item.Domain.Equals(String.Empty)?"N/A":item.Domain, 
                                        item.IpAddress,
                                        item.DeviceName, 
                                        item.Location, 
                                        _hssOpModeConverter.Convert(item.HssRole, null, null, null).ToString(),
                                        _hssProtocolsConverter.Convert(item.HssSupport, null, null, null).ToString(),
                                        _hssProtocolsConverter.Convert(item.SyncProto, null, null, null).ToString(),
                                        _hssEthernetSyncStatConvertor.Convert(item.SyncStatus, null, null, null).ToString(), 
                                        _hssRfpConverter.Convert(item.RfpType, null, null, null).ToString(),
                                        item.VlanId, 
                                        item.VlanPriority
                                    };

                int rowIdx = DiscoveryTableGrid.Rows.Add(row);
                // The row's Tag keeps the source item alongside its display text.
                DiscoveryTableGrid.Rows[rowIdx].Tag = item;
            }

            // Save is enabled only when at least one row was added.
            btnSave.Enabled = DiscoveryTableGrid.Rows.Count > 0;
        }

        /// <summary>
        /// Add event handlers
        /// </summary>
        private void AddHandlers()
        {
            // The local reflector is always subscribed; the remote one only if the link was
            // available when the form loaded.
            Link.LocalSiteReflector.DataUpdated += LocalSiteReflector_DataUpdated;

            if (Link.LinkManager.LinkAvailable)
            {
                Link.RemoteSiteReflector.DataUpdated += RemoteSiteReflector_DataUpdated;
            }

            Link.LinkManager.BLStateMachine.TransitionCompleted += BLStateMachine_TransitionCompleted;
        }

        /// <summary>
        /// Remove event handlers
        /// </summary>
        private void RemoveHandlers()
        {
            // Each source is null-checked before unsubscribing, so closing still works once
            // reflectors or the link manager are gone.
            if (Link.LocalSiteReflector != null)
            {
                Link.LocalSiteReflector.DataUpdated -= LocalSiteReflector_DataUpdated;
            }

            if (Link.RemoteSiteReflector != null)
            {
                Link.RemoteSiteReflector.DataUpdated -= RemoteSiteReflector_DataUpdated;
            }

            if (Link.LinkManager != null && Link.LinkManager.BLStateMachine != null)
            {
                Link.LinkManager.BLStateMachine.TransitionCompleted -= BLStateMachine_TransitionCompleted;
            }
        }

        /// <summary>
        /// Send a request to BL and retreave hss discovery data for the remote site
        /// </summary>
        private void SendRetreaveDataRequest()
        {
            // Busy is set before the interrupt and cleared only by a DataUpdated handler, so the
            // buttons stay disabled until one of the awaited stages arrives.
            IsBusy = true;
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.HssEthernetDiscover, DiscoveryOption, Community);
        }

        /// <summary>
        /// Close window due to disconnect from link 
        /// </summary>
        private void InitiateCloseWindow()
        {
            // Shows the disconnection message and then closes, both on the UI thread, since state
            // machine events may arrive from elsewhere.
            Dispatch.BeginOnUiThread(() =>
                                         {
                                             GlobalMethods.DialogClosingDueToDisconnectionMsg(Text);
                                             Close();
                                         });
        }

        #endregion

        #region Cleanups

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Creates the buttons and a grid of 11 read-only columns, and hooks Load and FormClosed,
        /// which drive AddHandlers and RemoveHandlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnSave = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.DiscoveryTableGrid = new System.Windows.Forms.DataGridView();
            this.clmnDomain = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnIpAddress = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnDeviceName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnHssRole = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnHssSupport = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnSyncProto = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnSyncStat = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnRfp = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnVlanId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnVlanPrior = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.DiscoveryTableGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(12, 400);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 83;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.SaveButtonClickHandler);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(1150, 400);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 82;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.CloseButtonClickHandler);
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(1069, 400);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(75, 23);
            this.btnRefresh.TabIndex = 81;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.RefreshButtonClickHandler);
            // 
            // DiscoveryTableGrid
            // 
            this.DiscoveryTableGrid.AllowUserToAddRows = false;
            this.DiscoveryTableGrid.AllowUserToDeleteRows = false;
            this.DiscoveryTableGrid.AllowUserToResizeColumns = false;
            this.DiscoveryTableGrid.AllowUserToResizeRows = false;
            this.DiscoveryTableGrid.BackgroundColor = System.Drawing.SystemColors.Window;
            this.DiscoveryTableGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.DiscoveryTableGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmnDomain,
            this.clmnIpAddress,
            this.clmnDeviceName,
            this.clmnLocation,
            this.clmnHssRole,
            this.clmnHssSupport,
            this.clmnSyncProto,
            this.clmnSyncStat,
            this.clmnRfp,
            this.clmnVlanId,
            this.clmnVlanPrior});
            this.DiscoveryTableGrid.Location = new System.Drawing.Point(12, 12);
            this.DiscoveryTableGrid.Name = "DiscoveryTableGrid";
            this.DiscoveryTableGrid.RowHeadersVisible = false;
            this.DiscoveryTableGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.DiscoveryTableGrid.ShowEditingIcon = false;
            this.DiscoveryTableGrid.Size = new System.Drawing.Size(1230, 356);
            this.DiscoveryTableGrid.TabIndex = 84;
            // 
            // clmnDomain
            // 
            this.clmnDomain.HeaderText = "Domain";
            this.clmnDomain.Name = "clmnDomain";
            this.clmnDomain.ReadOnly = true;
            this.clmnDomain.Width = 120;
            // 
            // clmnIpAddress
            // 
            this.clmnIpAddress.HeaderText = "IP Address";
            this.clmnIpAddress.Name = "clmnIpAddress";
            this.clmnIpAddress.ReadOnly = true;
            this.clmnIpAddress.Width = 120;
            // 
            // clmnDeviceName
            // 
            this.clmnDeviceName.HeaderText = "Name";
            this.clmnDeviceName.Name = "clmnDeviceName";
            this.clmnDeviceName.ReadOnly = true;
            // 
            // clmnLocation
            // 
            this.clmnLocation.HeaderText = "Location";
            this.clmnLocation.Name = "clmnLocation";
            this.clmnLocation.ReadOnly = true;
            this.clmnLocation.Width = 120;
            // 
            // clmnHssRole
            // 
            this.clmnHssRole.HeaderText = "HSS Role";
            this.clmnHssRole.Name = "clmnHssRole";
            this.clmnHssRole.ReadOnly = true;
            this.clmnHssRole.Width = 150;
            // 
            // clmnHssSupport
            // 
            this.clmnHssSupport.HeaderText = "HSS Support";
            this.clmnHssSupport.Name = "clmnHssSupport";
            this.clmnHssSupport.ReadOnly = true;
            this.clmnHssSupport.Width = 120;
            // 
            // clmnSyncProto
            // 
            this.clmnSyncProto.HeaderText = "Sync Protocol";
            this.clmnSyncProto.Name = "clmnSyncProto";
            this.clmnSyncProto.ReadOnly = true;
            this.clmnSyncProto.Width = 120;
            // 
            // clmnSyncStat
            // 
            this.clmnSyncStat.HeaderText = "Sync Status";
            this.clmnSyncStat.Name = "clmnSyncStat";
            this.clmnSyncStat.ReadOnly = true;
            this.clmnSyncStat.Width = 120;
            // 
            // clmnRfp
            // 
            this.clmnRfp.HeaderText = "RFP";
            this.clmnRfp.Name = "clmnRfp";
            this.clmnRfp.ReadOnly = true;
            this.clmnRfp.Width = 50;
            // 
            // clmnVlanId
            // 
            this.clmnVlanId.HeaderText = "VLAN ID";
            this.clmnVlanId.Name = "clmnVlanId";
            this.clmnVlanId.ReadOnly = true;
            this.clmnVlanId.Width = 75;
            // 
            // clmnVlanPrior
            // 
            this.clmnVlanPrior.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.clmnVlanPrior.HeaderText = "VLAN Priority";
            this.clmnVlanPrior.Name = "clmnVlanPrior";
            this.clmnVlanPrior.ReadOnly = true;
            // 
            // HssDiscoveryWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1254, 432);
            this.Controls.Add(this.DiscoveryTableGrid);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnRefresh);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "HssDiscoveryWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "HSS Discovery";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.HssDiscoveryWindowFormClosed);
            this.Load += new System.EventHandler(this.HssDiscoveryWindowLoad);
            ((System.ComponentModel.ISupportInitialize)(this.DiscoveryTableGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnRefresh;
        /// <summary>
        /// Its column order is fixed here and relied on by the row array built in
        /// UpdateDiscoveryDataTable.
        /// </summary>
        private System.Windows.Forms.DataGridView DiscoveryTableGrid;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnDomain;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnIpAddress;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnDeviceName;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnLocation;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnHssRole;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnHssSupport;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnSyncProto;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnSyncStat;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnRfp;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnVlanId;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnVlanPrior;
    }
}
