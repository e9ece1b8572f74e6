namespace BraveRo.Components.TrapViewer
{
    partial class ctlTrapsViewer
    {
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.ContextMenuStrip ctxMenu;
        internal System.Windows.Forms.ToolStripMenuItem mnuClear;
        internal System.Windows.Forms.ToolStripMenuItem mnuSave;
        public System.Windows.Forms.SaveFileDialog CommonDialog;
        public System.Windows.Forms.ToolTip ToolTip1;
        private System.ServiceProcess.ServiceController m_ServiceController;
        private System.Windows.Forms.DataGridView dataGridView1;
        private System.Windows.Forms.DataGridViewTextBoxColumn colNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn colText;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSiteName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colSourceIP;

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ctxMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuClear = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSave = new System.Windows.Forms.ToolStripMenuItem();
            this.CommonDialog = new System.Windows.Forms.SaveFileDialog();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.m_ServiceController = new System.ServiceProcess.ServiceController();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.colNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colText = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSiteName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colSourceIP = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ctxMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // ctxMenu
            // 
            this.ctxMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuClear,
            this.mnuSave});
            this.ctxMenu.Name = "ctxMenu";
            this.ctxMenu.Size = new System.Drawing.Size(136, 48);
            // 
            // mnuClear
            // 
            this.mnuClear.Name = "mnuClear";
            this.mnuClear.Size = new System.Drawing.Size(135, 22);
            this.mnuClear.Tag = "frmLoggerTxt_mnuClear";
            this.mnuClear.Text = "Clear Events";
            this.mnuClear.Click += new System.EventHandler(this.mnuClear_Click);
            // 
            // mnuSave
            // 
            this.mnuSave.Name = "mnuSave";
            this.mnuSave.Size = new System.Drawing.Size(135, 22);
            this.mnuSave.Tag = "genTxt_SaveToFile";
            this.mnuSave.Text = "Save to File";
            this.mnuSave.Click += new System.EventHandler(this.mnuSaveToFile_Click);
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single;
            this.dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colNumber,
            this.colDate,
            this.colText,
            this.colSiteName,
            this.colSourceIP});
            this.dataGridView1.ContextMenuStrip = this.ctxMenu;
            this.dataGridView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dataGridView1.Location = new System.Drawing.Point(0, 0);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridView1.Size = new System.Drawing.Size(711, 101);
            this.dataGridView1.TabIndex = 20;
            this.dataGridView1.VirtualMode = true;
            this.dataGridView1.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.dataGridView1_CellPainting);
            this.dataGridView1.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridView1_ColumnHeaderMouseClick);
            // 
            // colNumber
            // 
            this.colNumber.HeaderText = "Number";
            this.colNumber.MinimumWidth = 60;
            this.colNumber.Name = "colNumber";
            this.colNumber.ReadOnly = true;
            this.colNumber.Width = 70;
            // 
            // colDate
            // 
            this.colDate.HeaderText = "Date & Time";
            this.colDate.MinimumWidth = 120;
            this.colDate.Name = "colDate";
            this.colDate.ReadOnly = true;
            this.colDate.Width = 150;
            // 
            // colText
            // 
            this.colText.HeaderText = "Text";
            this.colText.MinimumWidth = 70;
            this.colText.Name = "colText";
            this.colText.ReadOnly = true;
            this.colText.Width = 400;
            // 
            // colSiteName
            // 
            this.colSiteName.HeaderText = "Site Name";
            this.colSiteName.MinimumWidth = 120;
            this.colSiteName.Name = "colSiteName";
            this.colSiteName.ReadOnly = true;
            this.colSiteName.Width = 120;
            // 
            // colSourceIP
            // 
            this.colSourceIP.HeaderText = "Sender";
            this.colSourceIP.MinimumWidth = 120;
            this.colSourceIP.Name = "colSourceIP";
            this.colSourceIP.ReadOnly = true;
            this.colSourceIP.Width = 150;
            // 
            // ctlTrapsViewer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dataGridView1);
            this.ForeColor = System.Drawing.SystemColors.ControlText;
            this.Name = "ctlTrapsViewer";
            this.Size = new System.Drawing.Size(711, 101);
            this.Load += new System.EventHandler(this.ctlTrapsViewer_Load);
            this.ctxMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
