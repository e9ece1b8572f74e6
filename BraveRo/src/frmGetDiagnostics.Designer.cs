using System;

namespace BraveRo
{
    partial class frmGetDiagnostics
    {
        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.SaveFileDialog CommonDialog;
        internal System.Windows.Forms.TextBox lblFilePath;
        internal System.Windows.Forms.Label lblPath;
        internal System.Windows.Forms.ColumnHeader ColumnHeader2;
        internal System.Windows.Forms.ColumnHeader ColumnHeader3;
        internal System.Windows.Forms.ColumnHeader ColumnHeader1;
        internal ListViewEmbedded lvwCollect;
        internal System.Windows.Forms.ImageList ilIntegrity;
        internal System.Windows.Forms.ToolTip ttPath;
        internal System.Windows.Forms.GroupBox grpPath;
        private System.Windows.Forms.MenuStrip mnuGeneral;
        private System.Windows.Forms.StatusStrip sbMain;
        private System.Windows.Forms.ToolStrip tbMain;
        private System.Windows.Forms.ToolStripMenuItem mnuFile;
        private System.Windows.Forms.ToolStripMenuItem mnuUpload;
        private System.Windows.Forms.ToolStripMenuItem mnuStop;
        private System.Windows.Forms.ToolStripMenuItem mnuSave;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripMenuItem mnuClose;
        private System.Windows.Forms.ToolStripMenuItem mnuHelp;
        private System.Windows.Forms.ToolStripMenuItem mnuAppHelp;
        private System.Windows.Forms.ToolStripButton tbbUpload;
        private System.Windows.Forms.ToolStripButton tbbStop;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton tbbSave;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripButton tbbClose;
        private System.Windows.Forms.ToolStripStatusLabel sbpReport;
        private System.Windows.Forms.ToolStripProgressBar pbQuery;
        private System.Windows.Forms.PictureBox abCollect;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
            ((IDisposable)m_controller).Dispose();
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmGetDiagnostics));
            this.CommonDialog = new System.Windows.Forms.SaveFileDialog();
            this.lblFilePath = new System.Windows.Forms.TextBox();
            this.lblPath = new System.Windows.Forms.Label();
            this.ilIntegrity = new System.Windows.Forms.ImageList(this.components);
            this.ttPath = new System.Windows.Forms.ToolTip(this.components);
            this.grpPath = new System.Windows.Forms.GroupBox();
            this.abCollect = new System.Windows.Forms.PictureBox();
            this.lvwCollect = new ListViewEmbedded();
            this.ColumnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.ColumnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.mnuGeneral = new System.Windows.Forms.MenuStrip();
            this.mnuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuUpload = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStop = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuSave = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuClose = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAppHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.sbMain = new System.Windows.Forms.StatusStrip();
            this.sbpReport = new System.Windows.Forms.ToolStripStatusLabel();
            this.pbQuery = new System.Windows.Forms.ToolStripProgressBar();
            this.tbMain = new System.Windows.Forms.ToolStrip();
            this.tbbUpload = new System.Windows.Forms.ToolStripButton();
            this.tbbStop = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.tbbSave = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.tbbClose = new System.Windows.Forms.ToolStripButton();
            this.grpPath.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.abCollect)).BeginInit();
            this.mnuGeneral.SuspendLayout();
            this.sbMain.SuspendLayout();
            this.tbMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblFilePath
            // 
            this.lblFilePath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblFilePath.Location = new System.Drawing.Point(61, 257);
            this.lblFilePath.Name = "lblFilePath";
            this.lblFilePath.ReadOnly = true;
            this.lblFilePath.Size = new System.Drawing.Size(358, 21);
            this.lblFilePath.TabIndex = 23;
            // 
            // lblPath
            // 
            this.lblPath.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPath.AutoSize = true;
            this.lblPath.Location = new System.Drawing.Point(5, 258);
            this.lblPath.Name = "lblPath";
            this.lblPath.Size = new System.Drawing.Size(55, 13);
            this.lblPath.TabIndex = 22;
            this.lblPath.Tag = "frmInventoryTxt_lblPath";
            this.lblPath.Text = "File Path: ";
            // 
            // ilIntegrity
            // 
            this.ilIntegrity.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilIntegrity.ImageStream")));
            this.ilIntegrity.TransparentColor = System.Drawing.Color.Transparent;
            this.ilIntegrity.Images.SetKeyName(0, "");
            this.ilIntegrity.Images.SetKeyName(1, "");
            this.ilIntegrity.Images.SetKeyName(2, "");
            // 
            // grpPath
            // 
            this.grpPath.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpPath.Controls.Add(this.abCollect);
            this.grpPath.Controls.Add(this.lvwCollect);
            this.grpPath.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpPath.Location = new System.Drawing.Point(0, 60);
            this.grpPath.Name = "grpPath";
            this.grpPath.Size = new System.Drawing.Size(419, 190);
            this.grpPath.TabIndex = 20;
            this.grpPath.TabStop = false;
            this.grpPath.Tag = "frmInventoryTxt_grpPath";
            this.grpPath.Text = "Available Data";
            // 
            // abCollect
            // 
            this.abCollect.BackColor = System.Drawing.Color.Transparent;
            this.abCollect.Image = global::BraveRo.Properties.Resources.waiting;
            this.abCollect.Location = new System.Drawing.Point(232, 42);
            this.abCollect.Name = "abCollect";
            this.abCollect.Size = new System.Drawing.Size(16, 16);
            this.abCollect.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.abCollect.TabIndex = 1;
            this.abCollect.TabStop = false;
            this.abCollect.Visible = false;
            // 
            // lvwCollect
            // 
            this.lvwCollect.AutoArrange = false;
            this.lvwCollect.CheckBoxes = true;
            this.lvwCollect.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.ColumnHeader1,
            this.ColumnHeader3,
            this.ColumnHeader2});
            this.lvwCollect.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvwCollect.FullRowSelect = true;
            this.lvwCollect.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lvwCollect.HideSelection = false;
            this.lvwCollect.Location = new System.Drawing.Point(3, 17);
            this.lvwCollect.LockColumnSize = false;
            this.lvwCollect.MultiSelect = false;
            this.lvwCollect.Name = "lvwCollect";
            this.lvwCollect.Scrollable = false;
            this.lvwCollect.Size = new System.Drawing.Size(413, 170);
            this.lvwCollect.TabIndex = 0;
            this.lvwCollect.UseCompatibleStateImageBehavior = false;
            this.lvwCollect.View = System.Windows.Forms.View.Details;
            this.lvwCollect.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvwCollect_ItemCheck);
            // 
            // ColumnHeader1
            // 
            this.ColumnHeader1.Text = "Section";
            this.ColumnHeader1.Width = 222;
            // 
            // ColumnHeader3
            // 
            this.ColumnHeader3.Text = "";
            this.ColumnHeader3.Width = 16;
            // 
            // ColumnHeader2
            // 
            this.ColumnHeader2.Text = "State";
            this.ColumnHeader2.Width = 105;
            // 
            // mnuGeneral
            // 
            this.mnuGeneral.BackColor = System.Drawing.SystemColors.Control;
            this.mnuGeneral.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFile,
            this.mnuHelp});
            this.mnuGeneral.Location = new System.Drawing.Point(0, 0);
            this.mnuGeneral.Name = "mnuGeneral";
            this.mnuGeneral.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.mnuGeneral.Size = new System.Drawing.Size(425, 24);
            this.mnuGeneral.TabIndex = 24;
            this.mnuGeneral.Text = "menuStrip1";
            // 
            // mnuFile
            // 
            this.mnuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuUpload,
            this.mnuStop,
            this.toolStripSeparator1,
            this.mnuSave,
            this.toolStripSeparator2,
            this.mnuClose});
            this.mnuFile.Name = "mnuFile";
            this.mnuFile.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F)));
            this.mnuFile.Size = new System.Drawing.Size(35, 20);
            this.mnuFile.Tag = "genTxt_mnuFile";
            this.mnuFile.Text = "&File";
            // 
            // mnuUpload
            // 
            this.mnuUpload.Name = "mnuUpload";
            this.mnuUpload.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.S)));
            this.mnuUpload.Size = new System.Drawing.Size(161, 22);
            this.mnuUpload.Tag = "frmInventoryTxt_mnuUpload";
            this.mnuUpload.Text = "Start";
            this.mnuUpload.Click += new System.EventHandler(this.tbbUpload_Click);
            // 
            // mnuStop
            // 
            this.mnuStop.Enabled = false;
            this.mnuStop.Name = "mnuStop";
            this.mnuStop.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.T)));
            this.mnuStop.Size = new System.Drawing.Size(161, 22);
            this.mnuStop.Tag = "frmInventoryTxt_mnuStop";
            this.mnuStop.Text = "Stop";
            this.mnuStop.Click += new System.EventHandler(this.tbbStop_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(158, 6);
            // 
            // mnuSave
            // 
            this.mnuSave.Name = "mnuSave";
            this.mnuSave.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.P)));
            this.mnuSave.Size = new System.Drawing.Size(161, 22);
            this.mnuSave.Tag = "frmInventoryTxt_mnuSave";
            this.mnuSave.Text = "File Path...";
            this.mnuSave.Click += new System.EventHandler(this.tbbSave_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(158, 6);
            // 
            // mnuClose
            // 
            this.mnuClose.Name = "mnuClose";
            this.mnuClose.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.F4)));
            this.mnuClose.Size = new System.Drawing.Size(161, 22);
            this.mnuClose.Tag = "genTxt_mnuClose";
            this.mnuClose.Text = "Close";
            this.mnuClose.Click += new System.EventHandler(this.tbbClose_Click);
            // 
            // mnuHelp
            // 
            this.mnuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAppHelp});
            this.mnuHelp.Name = "mnuHelp";
            this.mnuHelp.Size = new System.Drawing.Size(40, 20);
            this.mnuHelp.Tag = "genTxt_mnuHelp";
            this.mnuHelp.Text = "&Help";
            // 
            // mnuAppHelp
            // 
            this.mnuAppHelp.Name = "mnuAppHelp";
            this.mnuAppHelp.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.mnuAppHelp.Size = new System.Drawing.Size(152, 22);
            this.mnuAppHelp.Text = "<Manager>";
            this.mnuAppHelp.Click += new System.EventHandler(this.mnuAppHelp_Click);
            // 
            // sbMain
            // 
            this.sbMain.BackColor = System.Drawing.SystemColors.Control;
            this.sbMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.sbpReport,
            this.pbQuery});
            this.sbMain.Location = new System.Drawing.Point(0, 285);
            this.sbMain.Name = "sbMain";
            this.sbMain.Size = new System.Drawing.Size(425, 22);
            this.sbMain.TabIndex = 25;
            this.sbMain.Text = "statusStrip1";
            // 
            // sbpReport
            // 
            this.sbpReport.Name = "sbpReport";
            this.sbpReport.Size = new System.Drawing.Size(0, 17);
            // 
            // pbQuery
            // 
            this.pbQuery.Name = "pbQuery";
            this.pbQuery.Size = new System.Drawing.Size(100, 16);
            this.pbQuery.ProgressBar.Visible = false;
            // 
            // tbMain
            // 
            this.tbMain.BackColor = System.Drawing.SystemColors.Control;
            this.tbMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tbMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tbbUpload,
            this.tbbStop,
            this.toolStripSeparator3,
            this.tbbSave,
            this.toolStripSeparator4,
            this.tbbClose});
            this.tbMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.tbMain.Location = new System.Drawing.Point(0, 24);
            this.tbMain.Name = "tbMain";
            this.tbMain.Size = new System.Drawing.Size(425, 36);
            this.tbMain.TabIndex = 26;
            this.tbMain.Text = "toolStrip1";
            // 
            // tbbUpload
            // 
            this.tbbUpload.Image = global::BraveRo.Properties.Resources.Play;
            this.tbbUpload.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbUpload.Name = "tbbUpload";
            this.tbbUpload.Size = new System.Drawing.Size(35, 33);
            this.tbbUpload.Tag = "frmInventoryTxt_mnuUpload";
            this.tbbUpload.Text = "Start";
            this.tbbUpload.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tbbUpload.Click += new System.EventHandler(this.tbbUpload_Click);
            // 
            // tbbStop
            // 
            this.tbbStop.Enabled = false;
            this.tbbStop.Image = global::BraveRo.Properties.Resources.Stop;
            this.tbbStop.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbStop.Name = "tbbStop";
            this.tbbStop.Size = new System.Drawing.Size(33, 33);
            this.tbbStop.Tag = "frmInventoryTxt_mnuStop";
            this.tbbStop.Text = "Stop";
            this.tbbStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tbbStop.Click += new System.EventHandler(this.tbbStop_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 36);
            // 
            // tbbSave
            // 
            this.tbbSave.Image = global::BraveRo.Properties.Resources.saveHS;
            this.tbbSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbSave.Name = "tbbSave";
            this.tbbSave.Size = new System.Drawing.Size(64, 33);
            this.tbbSave.Tag = "frmInventoryTxt_mnuSave";
            this.tbbSave.Text = "File Path...";
            this.tbbSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tbbSave.Click += new System.EventHandler(this.tbbSave_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(6, 36);
            // 
            // tbbClose
            // 
            this.tbbClose.Image = global::BraveRo.Properties.Resources.Close;
            this.tbbClose.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tbbClose.Name = "tbbClose";
            this.tbbClose.Size = new System.Drawing.Size(37, 33);
            this.tbbClose.Tag = "genTxt_mnuClose";
            this.tbbClose.Text = "Close";
            this.tbbClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tbbClose.Click += new System.EventHandler(this.tbbClose_Click);
            // 
            // frmGetDiagnostics
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(425, 307);
            this.Controls.Add(this.grpPath);
            this.Controls.Add(this.tbMain);
            this.Controls.Add(this.sbMain);
            this.Controls.Add(this.lblFilePath);
            this.Controls.Add(this.lblPath);
            this.Controls.Add(this.mnuGeneral);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MainMenuStrip = this.mnuGeneral;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(433, 341);
            this.Name = "frmGetDiagnostics";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "frmInventoryTitle";
            this.Text = "Get Diagnostics Information";
            this.Load += new System.EventHandler(this.frmGetDiagnostics_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmGetDiagnostics_KeyUp);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmGetDiagnostics_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmGetDiagnostics_KeyDown);
            this.grpPath.ResumeLayout(false);
            this.grpPath.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.abCollect)).EndInit();
            this.mnuGeneral.ResumeLayout(false);
            this.mnuGeneral.PerformLayout();
            this.sbMain.ResumeLayout(false);
            this.sbMain.PerformLayout();
            this.tbMain.ResumeLayout(false);
            this.tbMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
