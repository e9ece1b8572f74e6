/*
 * Shows the hub-site sync state of the current link in a fixed dialog and can export it to CSV. On
 * Load the window subscribes to the master site reflector's DataUpdated event and the state
 * machine's TransitionCompleted event, adds a status control and raises two business-layer
 * interrupts. Replies come back later through DataUpdated, get queued onto the UI thread, and
 * rebuild either the masters grid or the clients grid from Link.MasterSiteReflector.HSSState. That
 * state object is the one data source for the grids, the domain label and the Save export. A
 * disconnect or broken-link transition closes the window, and closing detaches both handlers.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.Converters;
using BraveRo.Forms.HSS;
using System.Windows.Threading;
using System.IO;
using System.Text;
using WmuxDALIntefaces;

namespace BraveRo.Forms.HSS
{
    /// <summary>
    /// Dialog showing hub-site sync state for the link: domain, status, masters in the same domain
    /// and associated clients. It closes itself when the link disconnects or breaks.
    /// </summary>
    public class HsmMonitorWindow : Form
    {
        /// <summary>
        /// Filter string for the save dialog; the CSV entry comes first, so it is the one selected
        /// by default, followed by an all-files entry.
        /// </summary>
        private const string CSV_FILE_FILTER = "CSV (Comma Separated File) (*.csv)|*.csv|All files (*.*)|*.*";
        #region Controls

        /// <summary>
        /// Disposed in Dispose, together with handler removal, only when it is non-null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// These two controls are internal rather than private, so other types in the assembly can
        /// reach the status group and the domain text label.
        /// </summary>
        internal GroupBox grpHSSCurrentStatus;
        internal Label lblDomainTxt;
        private Label lblDomain;
        private GroupBox grpHsmInSameDomainTable;
        private GroupBox grpAssosiatedHscTable;
        private Button btnRefresh;
        private Button btnClose;
        private Button btnSave;
        /// <summary>
        /// Has two columns, name and IP, filled by UpdateEhsmInSameDomainable; each row's Tag holds
        /// the HssDiscoveryItem it came from.
        /// </summary>
        private DataGridView HsmInSameDomainGrid;
        /// <summary>
        /// Rows are added by position, so the order of these ten columns must match the rowData
        /// array built in AddHSCsToAssociatedGrid.
        /// </summary>
        private DataGridView AssociatedGrid;
        private DataGridViewTextBoxColumn hsmName;
        private DataGridViewTextBoxColumn ipAddress;
        private DataGridViewTextBoxColumn colName;
        private DataGridViewTextBoxColumn colIp;
        private DataGridViewTextBoxColumn colSyncStatus;
        private DataGridViewTextBoxColumn clmnAqusitionSeconds;
        private DataGridViewTextBoxColumn colDelay;
        private DataGridViewTextBoxColumn colEthSpeed;
        private DataGridViewTextBoxColumn colRxRate;
        private DataGridViewTextBoxColumn colCompatibility;
        private DataGridViewTextBoxColumn colVlan;
        private DataGridViewTextBoxColumn clmnVlanPrior;

        #endregion

        /// <summary>
        /// Sites the status control shows; set only by the two-argument constructor and read once,
        /// when the window loads.
        /// </summary>
        GlobalConsts.eSites _sitesToShow;
        /// <summary>
        /// Passed with _sitesToShow to InitHSSStatusList in AddHssSyncStateControl.
        /// </summary>
        GlobalConsts.eSites _supportedSites;

        #region Construction
        /// <summary>
        /// Leaves both site masks at their default enum value.
        /// </summary>
        public HsmMonitorWindow()
        {
            // Builds the controls and wires the Click, Load and FormClosing handlers; no link
            // events are attached until Load.
            InitializeComponent();
        }

        /// <summary>
        /// The masks are passed on to the status control when the window loads.
        /// </summary>
        public HsmMonitorWindow(GlobalConsts.eSites sitesToShow, GlobalConsts.eSites supportedSites)
            : this()
        {
            _sitesToShow = sitesToShow;
            _supportedSites = supportedSites;
        }

        #endregion
        #region Public members

        /// <summary>
        /// Write-only; true shows the wait cursor and disables Save and Refresh, false reverses
        /// both.
        /// </summary>
        public bool IsBusy
        {
            // There is no getter, so the busy state cannot be read back; it shows only in the
            // cursor and the two button states.
            set
            {
                Cursor.Current = value ? Cursors.WaitCursor : Cursors.Default;
                btnSave.Enabled = !value;
                btnRefresh.Enabled = !value;
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Rebuilds the clients grid from HSSState.EthernetHSCes, one row per client; it clears old
        /// rows first so that repeated updates don't duplicate them, and it runs on the UI thread
        /// from the queued action.
        /// </summary>
        void AddHSCsToAssociatedGrid()
        {
            try
            {
                AssociatedGrid.Rows.Clear();
                // Only the status value is passed; target type, parameter and culture are null.
                HssEthernetSyncStatesConvertor converter = new HssEthernetSyncStatesConvertor();
                foreach (EthernetHsc hscData in Link.MasterSiteReflector.HSSState.EthernetHSCes)
                {
                    // Cell order follows the column order set in InitializeComponent; for example,
                    // the third cell is the converted status, shown under Sync Status.
                    string[] rowData = {
                        hscData.Name,
                        hscData.Ip,
                        converter.Convert(hscData.Status, null, null, null).ToString(),
                        hscData.SyncSeconds,
                        hscData.Delay,
                        hscData.Speed,
                        hscData.Rx,
                        hscData.Compatibility,
                        hscData.VlanId,
                        hscData.VlanPriority
                    };
                    int index = AssociatedGrid.Rows.Add(rowData);
                    // The row keeps its source object so later code can reach the full record, not
                    // just the shown text.
                    AssociatedGrid.Rows[index].Tag = hscData;
                }
				// Save is offered only when at least one client row exists.
				btnSave.Enabled = AssociatedGrid.Rows.Count > 0;
            }
            catch (Exception ex)
            {
                // An exception leaves the rows added so far in the grid.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Paired with RemoveHandlers; Load calls it once per window, so each handler is attached
        /// only once.
        /// </summary>
        void AddHandlers()
        {
            Link.MasterSiteReflector.DataUpdated += MasterSiteReflector_DataUpdated;
            Link.LinkManager.BLStateMachine.TransitionCompleted += BLStateMachine_TransitionCompleted;
        }

        void RemoveHandlers()
        {
            // Runs from both FormClosing and Dispose, so it can run twice for one window.
            if(Link.LinkManager != null)
            {
                Link.MasterSiteReflector.DataUpdated -= MasterSiteReflector_DataUpdated;
                Link.LinkManager.BLStateMachine.TransitionCompleted -= BLStateMachine_TransitionCompleted;
            }
        }

        /// <summary>
        /// Asks the business layer for monitor data and a discovery pass; the results come back
        /// asynchronously through DataUpdated, not as return values.
        /// </summary>
        void SendRetreaveDataRequest()
        {
            // Save and Refresh stay disabled until a sync-status or table stage arrives through
            // DataUpdated.
            IsBusy = true;
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.RetrieveHsmMonitorData, null, Link.LocalSiteReflector.MasterCommunityType);
            // Discovery uses DiscoveryOptions.AnyRootless; both interrupts carry the local site's
            // master community type.
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.HssDiscovery, DiscoveryOptions.AnyRootless, Link.LocalSiteReflector.MasterCommunityType);
        }

		/// <summary>
		/// Rebuilds the masters grid from HSSState.HsmInSameDomain; called only from the queued
		/// action for the domain-table stage.
		/// </summary>
		void UpdateEhsmInSameDomainable()
        {
            List<HssDiscoveryItem> hsmInSameDomain = Link.MasterSiteReflector.HSSState.HsmInSameDomain;
            HsmInSameDomainGrid.Rows.Clear();
            // An empty list leaves the grid cleared, and the group is then hidden by the line
            // below the loop.
            foreach(HssDiscoveryItem hsm in hsmInSameDomain)
            {
                string[] rowData = {
					hsm.DeviceName,
					hsm.IpAddress
                };
                int index = HsmInSameDomainGrid.Rows.Add(rowData);
				HsmInSameDomainGrid.Rows[index].Tag = hsm;
            }
            // The masters table is shown only when other masters share the domain.
            grpHsmInSameDomainTable.Visible = hsmInSameDomain.Count > 0;
        }

        /// <summary>
        /// Builds a new status control on each call; here only Load calls it.
        /// </summary>
        void AddHssSyncStateControl()
        {
            ctlHSSStatusList ctlHSSSyncState = new ctlHSSStatusList()
            {
                Size = new System.Drawing.Size(426, 68)
            };
            // With the parameterless constructor, both masks passed here are the enum default.
            ctlHSSSyncState.InitHSSStatusList(_sitesToShow, _supportedSites);
            // Replaces whatever the group held before with the new status control.
            grpHSSCurrentStatus.Controls.Clear();
            ctlHSSSyncState.Dock = DockStyle.Fill;
            grpHSSCurrentStatus.Controls.Add(ctlHSSSyncState);
        }

        /// <summary>
        /// Builds the whole CSV in memory from HSSState, then writes it in one call; cancelling the
        /// dialog writes nothing.
        /// </summary>
        void SaveButtonClickHandler(object sender, EventArgs e)
        {
            using (SaveFileDialog saveDialog = new SaveFileDialog())
            {
                string fileName = "HsmMonitorData";
                saveDialog.Title = Text;
                saveDialog.CheckFileExists = false;
                saveDialog.Filter = CSV_FILE_FILTER;
                // The default name goes through SanitizeFilename with an underscore as the
                // replacement text.
                saveDialog.FileName = GlobalMethods.SanitizeFilename(fileName, "_");
                saveDialog.DefaultExt = ".csv";
                saveDialog.AddExtension = true;
                // Starts in the user's documents folder; RestoreDirectory puts the process's
                // current directory back after the dialog closes.
                saveDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                saveDialog.RestoreDirectory = true;
                if (saveDialog.ShowDialog() != DialogResult.OK)
                {
                    return;
                }
                // With an OK result the name is normally set, so this only stops a blank path
                // reaching StreamWriter.
                if (string.IsNullOrEmpty(saveDialog.FileName))
                {
                    return;
                }

                StringBuilder sb = new StringBuilder();

                // File layout: domain line, blank line, masters table or a single-master note,
                // blank line, associated clients table.
                sb.Append("Domain ID, ").Append(Link.MasterSiteReflector.HSSState.HssDomainId).Append(Environment.NewLine).Append(Environment.NewLine);

                // The choice follows the grid, which reflects the last domain-table update, but
                // the rows written come straight from HSSState.
                if (HsmInSameDomainGrid.Rows.Count > 0)
                {
                    // The header comes from HsmDevicesInSameDomain.GenerateHeader with a comma
                    // separator; HssEthMastersInSameDomainTableData then appends the rows into the
                    // same builder.
                    sb.Append("Table of EHSMs with same Domain").Append(Environment.NewLine).Append(HsmDevicesInSameDomain.GenerateHeader(","));
                    Link.MasterSiteReflector.HSSState.HssEthMastersInSameDomainTableData(sb);
                }
                else
                {
                    // This note has no trailing newline; the two newlines after the branch end the
                    // line and add the blank separator line.
                    sb.Append($"Single HSM in the {Link.MasterSiteReflector.HSSState.HssDomainId} domain");
                }
                
                sb.Append(Environment.NewLine).Append(Environment.NewLine);

                // The clients header is always written; HssEthMonitorTableData appends the rows
                // directly from HSSState, not from the grid.
                sb.Append("Table of associated EHSCs").Append(Environment.NewLine).Append(EthernetHsc.GenerateHeader(","));
                Link.MasterSiteReflector.HSSState.HssEthMonitorTableData(sb);
                
                sb.Append(Environment.NewLine);

                try
                {
                    // The file is created or overwritten, not appended to.
                    using(StreamWriter writer = new StreamWriter(saveDialog.FileName))
                    {
                        writer.Write(sb.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // A failed write is logged and reported; the dialog stays open.
                    ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                    MessageBox.Show(GlobalResource.UnableToSaveFile, Text);
                }
            }
        }

        /// <summary>
        /// Re-sends both requests; SendRetreaveDataRequest disables Refresh again through IsBusy
        /// until a sync-status or table stage arrives.
        /// </summary>
        private void RefreshButtonClickHandler(object sender, EventArgs e)
        {
            btnRefresh.Enabled = true;
            SendRetreaveDataRequest();
        }

        /// <summary>
        /// Close raises FormClosing, which detaches the link handlers.
        /// </summary>
        private void CloseButtonClickHandler(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Order matters: handlers first, then the status control, then the requests, then the
        /// label values read from current state.
        /// </summary>
        void HsmMonitorWindow_Load(object sender, EventArgs e)
        {
            // Handlers are attached before the request is sent so that replies arriving right away
            // still reach this window.
            AddHandlers();
            AddHssSyncStateControl();
            SendRetreaveDataRequest();
            // An empty domain ID is shown as the Default resource text.
            lblDomainTxt.Text = Link.MasterSiteReflector.HSSState.HssDomainId.Equals(string.Empty) ? GlobalResource.Default : Link.MasterSiteReflector.HSSState.HssDomainId;
            // Stays hidden until the domain-table stage reports at least one master.
            grpHsmInSameDomainTable.Visible = false;
        }

        /// <summary>
        /// Runs on every close, including the one started by the disconnection path in
        /// BLStateMachine_TransitionCompleted.
        /// </summary>
        void HsmMonitorWindow_FormClosing(object sender, FormClosingEventArgs e)
        {
            RemoveHandlers();
        }

        /// <summary>
        /// Receives query-stage completions from the master reflector; three stages are handled and
        /// every other stage returns at once.
        /// </summary>
        void MasterSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                // Stages this window does not display are dropped here so they never queue UI
                // work.
                switch (p_queryStage)
                {
                    case GlobalConsts.eQueryStages.RetrieveHssEthernetSyncStatus:
                    case GlobalConsts.eQueryStages.RetrieveHssEthernetEhsTableStatus:
                    case GlobalConsts.eQueryStages.RetrieveHssEthernetDomainIdTableStatus:
                        break;
                    default:
                        return;
                }
                // Grid updates are queued onto the UI thread because DataUpdated may be raised
                // from another thread; the handler returns before the grids change.
                Action action = () =>
                {
                    switch (p_queryStage)
                    {
                        case GlobalConsts.eQueryStages.RetrieveHssEthernetDomainIdTableStatus:
                            UpdateEhsmInSameDomainable();
                            break;
                        case GlobalConsts.eQueryStages.RetrieveHssEthernetSyncStatus:
                        case GlobalConsts.eQueryStages.RetrieveHssEthernetEhsTableStatus:
                            AddHSCsToAssociatedGrid();
                            // Only the sync-status and table stages end the busy state; the
                            // domain-table stage leaves the buttons as they are.
                            IsBusy = false;
                            break;
                    }
                };
                // The lambda captures p_queryStage, so when the queued action runs it still knows
                // which grid to rebuild.
                Dispatch.BeginOnUiThread(action);
            }
            catch(Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Watches business-layer transitions and closes the window when the link disconnects or
        /// breaks; every other event ID is ignored.
        /// </summary>
        void BLStateMachine_TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    // Re-posts this same handler onto the UI thread with the original arguments,
                    // so the else branch always runs on the UI thread.
                    this.BeginInvoke(new TransitionCompletedHandler(BLStateMachine_TransitionCompleted), new object[] { sender, e });
                }
                else
                {
                    // The raw event ID is cast to the state machine's EventID enum so it can be
                    // matched by name.
                    CBLStateMachine.EventID eventID = (CBLStateMachine.EventID)e.EventID;
                    switch (eventID)
                    {
                        case (CBLStateMachine.EventID.BL2BL_IS_DISCONNECTED):
                        case (CBLStateMachine.EventID.BL2BL_LINK_BROKEN_IND):
                            // The disconnection message is shown before Close, while the window
                            // still exists to own it.
                            GlobalMethods.DialogClosingDueToDisconnectionMsg(Text);
                            Close();
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region Designer

        /// <summary>
        /// Releases designer components and detaches the link handlers only when disposing is true
        /// and components is non-null; the base class then disposes the controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                RemoveHandlers();
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout that builds the status group, the domain label pair, the masters grid
        /// (hidden again on Load), the docked clients grid and three buttons, with all grid columns
        /// read-only, and wires the Click, Load and FormClosing handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.grpHSSCurrentStatus = new GroupBox();
            this.lblDomainTxt = new Label();
            this.lblDomain = new Label();
            this.grpHsmInSameDomainTable = new GroupBox();
            this.HsmInSameDomainGrid = new DataGridView();
            this.hsmName = new DataGridViewTextBoxColumn();
            this.ipAddress = new DataGridViewTextBoxColumn();
            this.grpAssosiatedHscTable = new GroupBox();
            this.AssociatedGrid = new DataGridView();
            this.btnRefresh = new Button();
            this.btnClose = new Button();
            this.btnSave = new Button();
            this.colName = new DataGridViewTextBoxColumn();
            this.colIp = new DataGridViewTextBoxColumn();
            this.colSyncStatus = new DataGridViewTextBoxColumn();
            this.clmnAqusitionSeconds = new DataGridViewTextBoxColumn();
            this.colDelay = new DataGridViewTextBoxColumn();
            this.colEthSpeed = new DataGridViewTextBoxColumn();
            this.colRxRate = new DataGridViewTextBoxColumn();
            this.colCompatibility = new DataGridViewTextBoxColumn();
            this.colVlan = new DataGridViewTextBoxColumn();
            this.clmnVlanPrior = new DataGridViewTextBoxColumn();
            this.grpHsmInSameDomainTable.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.HsmInSameDomainGrid)).BeginInit();
            this.grpAssosiatedHscTable.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AssociatedGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // grpHSSCurrentStatus
            // 
            this.grpHSSCurrentStatus.FlatStyle = FlatStyle.System;
            this.grpHSSCurrentStatus.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grpHSSCurrentStatus.Location = new System.Drawing.Point(12, 31);
            this.grpHSSCurrentStatus.Name = "grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Size = new System.Drawing.Size(435, 140);
            this.grpHSSCurrentStatus.TabIndex = 73;
            this.grpHSSCurrentStatus.TabStop = false;
            this.grpHSSCurrentStatus.Tag = "CPagePanelHSSTxt_grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Text = "Synchronization Status";
            // 
            // lblDomainTxt
            // 
            this.lblDomainTxt.BackColor = System.Drawing.SystemColors.Window;
            this.lblDomainTxt.BorderStyle = BorderStyle.Fixed3D;
            this.lblDomainTxt.Location = new System.Drawing.Point(69, 5);
            this.lblDomainTxt.Name = "lblDomainTxt";
            this.lblDomainTxt.RightToLeft = RightToLeft.Yes;
            this.lblDomainTxt.Size = new System.Drawing.Size(100, 20);
            this.lblDomainTxt.TabIndex = 74;
            this.lblDomainTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblDomain
            // 
            this.lblDomain.Location = new System.Drawing.Point(18, 9);
            this.lblDomain.Name = "lblDomain";
            this.lblDomain.Size = new System.Drawing.Size(45, 13);
            this.lblDomain.TabIndex = 75;
            this.lblDomain.Text = "Domain";
            // 
            // grpHsmInSameDomainTable
            // 
            this.grpHsmInSameDomainTable.Controls.Add(this.HsmInSameDomainGrid);
            this.grpHsmInSameDomainTable.Location = new System.Drawing.Point(623, 31);
            this.grpHsmInSameDomainTable.Name = "grpHsmInSameDomainTable";
            this.grpHsmInSameDomainTable.Size = new System.Drawing.Size(479, 140);
            this.grpHsmInSameDomainTable.TabIndex = 76;
            this.grpHsmInSameDomainTable.TabStop = false;
            this.grpHsmInSameDomainTable.Text = "Table of EHSMs with same Domain";
            // 
            // HsmInSameDomainGrid
            // 
            this.HsmInSameDomainGrid.AllowUserToAddRows = false;
            this.HsmInSameDomainGrid.AllowUserToDeleteRows = false;
            this.HsmInSameDomainGrid.AllowUserToResizeColumns = false;
            this.HsmInSameDomainGrid.AllowUserToResizeRows = false;
            this.HsmInSameDomainGrid.BackgroundColor = System.Drawing.SystemColors.Window;
            this.HsmInSameDomainGrid.BorderStyle = BorderStyle.Fixed3D;
            this.HsmInSameDomainGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.HsmInSameDomainGrid.Columns.AddRange(new DataGridViewColumn[] {
            this.hsmName,
            this.ipAddress});
            this.HsmInSameDomainGrid.Location = new System.Drawing.Point(7, 20);
            this.HsmInSameDomainGrid.Name = "HsmInSameDomainGrid";
            this.HsmInSameDomainGrid.RowHeadersVisible = false;
            this.HsmInSameDomainGrid.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.HsmInSameDomainGrid.ScrollBars = ScrollBars.Horizontal;
            this.HsmInSameDomainGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.HsmInSameDomainGrid.ShowEditingIcon = false;
            this.HsmInSameDomainGrid.Size = new System.Drawing.Size(466, 114);
            this.HsmInSameDomainGrid.TabIndex = 0;
            // 
            // hsmName
            // 
            this.hsmName.HeaderText = "HSM Name";
            this.hsmName.Name = "hsmName";
            this.hsmName.ReadOnly = true;
            this.hsmName.Width = 150;
            // 
            // ipAddress
            // 
            this.ipAddress.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.ipAddress.HeaderText = "IP Address";
            this.ipAddress.Name = "ipAddress";
            this.ipAddress.ReadOnly = true;
            // 
            // grpAssosiatedHscTable
            // 
            this.grpAssosiatedHscTable.Controls.Add(this.AssociatedGrid);
            this.grpAssosiatedHscTable.Location = new System.Drawing.Point(12, 186);
            this.grpAssosiatedHscTable.Name = "grpAssosiatedHscTable";
            this.grpAssosiatedHscTable.Size = new System.Drawing.Size(1090, 370);
            this.grpAssosiatedHscTable.TabIndex = 77;
            this.grpAssosiatedHscTable.TabStop = false;
            this.grpAssosiatedHscTable.Text = "Table of associated EHSCs";
            // 
            // AssociatedGrid
            // 
            this.AssociatedGrid.AllowUserToAddRows = false;
            this.AssociatedGrid.AllowUserToDeleteRows = false;
            this.AssociatedGrid.AllowUserToOrderColumns = true;
            this.AssociatedGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.AssociatedGrid.Columns.AddRange(new DataGridViewColumn[] {
            this.colName,
            this.colIp,
            this.colSyncStatus,
            this.clmnAqusitionSeconds,
            this.colDelay,
            this.colEthSpeed,
            this.colRxRate,
            this.colCompatibility,
            this.colVlan,
            this.clmnVlanPrior});
            this.AssociatedGrid.Dock = DockStyle.Fill;
            this.AssociatedGrid.Location = new System.Drawing.Point(3, 16);
            this.AssociatedGrid.MultiSelect = false;
            this.AssociatedGrid.Name = "AssociatedGrid";
            this.AssociatedGrid.ReadOnly = true;
            this.AssociatedGrid.RowHeadersVisible = false;
            this.AssociatedGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.AssociatedGrid.Size = new System.Drawing.Size(1084, 351);
            this.AssociatedGrid.TabIndex = 0;
            // 
            // btnRefresh
            // 
            this.btnRefresh.Location = new System.Drawing.Point(943, 562);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(75, 23);
            this.btnRefresh.TabIndex = 78;
            this.btnRefresh.Text = "Refresh";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new EventHandler(this.RefreshButtonClickHandler);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(1024, 562);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 79;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new EventHandler(this.CloseButtonClickHandler);
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(12, 562);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 23);
            this.btnSave.TabIndex = 80;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new EventHandler(this.SaveButtonClickHandler);
            // 
            // colName
            // 
            this.colName.HeaderText = "Name";
            this.colName.Name = "colName";
            this.colName.ReadOnly = true;
            // 
            // colIp
            // 
            this.colIp.HeaderText = "IP Address";
            this.colIp.Name = "colIp";
            this.colIp.ReadOnly = true;
            // 
            // colSyncStatus
            // 
            this.colSyncStatus.HeaderText = "Sync Status";
            this.colSyncStatus.Name = "colSyncStatus";
            this.colSyncStatus.ReadOnly = true;
            // 
            // clmnAqusitionSeconds
            // 
            this.clmnAqusitionSeconds.HeaderText = "Acqusition Seconds";
            this.clmnAqusitionSeconds.Name = "clmnAqusitionSeconds";
            this.clmnAqusitionSeconds.ReadOnly = true;
            this.clmnAqusitionSeconds.Width = 125;
            // 
            // colDelay
            // 
            this.colDelay.HeaderText = "Delay [us]";
            this.colDelay.Name = "colDelay";
            this.colDelay.ReadOnly = true;
            this.colDelay.Width = 80;
            // 
            // colEthSpeed
            // 
            this.colEthSpeed.HeaderText = "Eth. Speed [Mbps]";
            this.colEthSpeed.Name = "colEthSpeed";
            this.colEthSpeed.ReadOnly = true;
            this.colEthSpeed.Width = 120;
            // 
            // colRxRate
            // 
            this.colRxRate.HeaderText = "Rx Eth. Rate [Mbps]";
            this.colRxRate.Name = "colRxRate";
            this.colRxRate.ReadOnly = true;
            this.colRxRate.Width = 130;
            // 
            // colCompatibility
            // 
            this.colCompatibility.HeaderText = "Compatibility with HSM";
            this.colCompatibility.Name = "colCompatibility";
            this.colCompatibility.ReadOnly = true;
            this.colCompatibility.Width = 140;
            // 
            // colVlan
            // 
            this.colVlan.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.colVlan.HeaderText = "VLAN ID";
            this.colVlan.Name = "colVlan";
            this.colVlan.ReadOnly = true;
            // 
            // clmnVlanPrior
            // 
            this.clmnVlanPrior.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.clmnVlanPrior.HeaderText = "VLAN Priority";
            this.clmnVlanPrior.Name = "clmnVlanPrior";
            this.clmnVlanPrior.ReadOnly = true;
            // 
            // HsmMonitorWindow
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1114, 592);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.grpAssosiatedHscTable);
            this.Controls.Add(this.grpHsmInSameDomainTable);
            this.Controls.Add(this.lblDomain);
            this.Controls.Add(this.lblDomainTxt);
            this.Controls.Add(this.grpHSSCurrentStatus);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "HsmMonitorWindow";
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "HSM Monitor Window";
            this.FormClosing += new FormClosingEventHandler(this.HsmMonitorWindow_FormClosing);
            this.Load += new EventHandler(this.HsmMonitorWindow_Load);
            this.grpHsmInSameDomainTable.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.HsmInSameDomainGrid)).EndInit();
            this.grpAssosiatedHscTable.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.AssociatedGrid)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
