namespace BraveRo
{
    partial class frmComboConfig
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                RemoveHandlers();
                KillWorker();
                if (toolTipNotify != null)
                {
                    toolTipNotify.RemoveAll();
                    toolTipNotify.Dispose();
                    toolTipNotify = null;
                }
                components.Dispose();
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmComboConfig));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.lblInstruction = new System.Windows.Forms.Label();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.pnlComboTable = new System.Windows.Forms.Panel();
            this.lstComboInfo = new CListViewRadio(this.components);
            this.colheadRadio = new System.Windows.Forms.ColumnHeader();
            this.colheadBandDescription = new System.Windows.Forms.ColumnHeader();
            this.colheadInstallFreq = new System.Windows.Forms.ColumnHeader();
            this.toolTipNotify = new System.Windows.Forms.ToolTip(this.components);
            this.lblSSIDwarning = new WmuxCommonCS.CLabelNotify(this.components);
            this.clblNotification = new WmuxCommonCS.CLabelNotify(this.components);
            this.pnlComboTable.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.BackColor = System.Drawing.Color.Transparent;
            this.btnCancel.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnCancel.Location = new System.Drawing.Point(380, 248);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(69, 24);
            this.btnCancel.TabIndex = 182;
            this.btnCancel.Tag = "genTxt_btnCancel";
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.UseVisualStyleBackColor = false;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.BackColor = System.Drawing.Color.Transparent;
            this.btnOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.btnOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnOK.Location = new System.Drawing.Point(305, 248);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(69, 24);
            this.btnOK.TabIndex = 181;
            this.btnOK.Tag = "genTxt_btnOk";
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // lblInstruction
            // 
            this.lblInstruction.AutoSize = true;
            this.lblInstruction.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblInstruction.Location = new System.Drawing.Point(8, 8);
            this.lblInstruction.Name = "lblInstruction";
            this.lblInstruction.Size = new System.Drawing.Size(191, 13);
            this.lblInstruction.TabIndex = 183;
            this.lblInstruction.Tag = "frmComboTxt_lblInstruction";
            this.lblInstruction.Text = "Select a band from the list below";
            // 
            // btnRefresh
            // 
            this.btnRefresh.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnRefresh.BackColor = System.Drawing.Color.Transparent;
            this.btnRefresh.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnRefresh.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.btnRefresh.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnRefresh.Location = new System.Drawing.Point(11, 248);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(69, 24);
            this.btnRefresh.TabIndex = 184;
            this.btnRefresh.Tag = "genTxt_btnRefresh";
            this.btnRefresh.Text = "&Refresh";
            this.btnRefresh.UseVisualStyleBackColor = false;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // pnlComboTable
            // 
            this.pnlComboTable.Controls.Add(this.lstComboInfo);
            this.pnlComboTable.Location = new System.Drawing.Point(11, 24);
            this.pnlComboTable.Name = "pnlComboTable";
            this.pnlComboTable.Size = new System.Drawing.Size(437, 196);
            this.pnlComboTable.TabIndex = 186;
            // 
            // lstComboInfo
            // 
            this.lstComboInfo.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colheadRadio,
            this.colheadBandDescription,
            this.colheadInstallFreq});
            this.lstComboInfo.CurrentState = -1;
            this.lstComboInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstComboInfo.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lstComboInfo.FullRowSelect = true;
            this.lstComboInfo.GridLines = true;
            this.lstComboInfo.Location = new System.Drawing.Point(0, 0);
            this.lstComboInfo.LockColumnSize = false;
            this.lstComboInfo.MultiSelect = false;
            this.lstComboInfo.Name = "lstComboInfo";
            this.lstComboInfo.Scrollable = false;
            this.lstComboInfo.Size = new System.Drawing.Size(437, 196);
            this.lstComboInfo.TabIndex = 180;
            this.lstComboInfo.Tag = "";
            this.lstComboInfo.UseCompatibleStateImageBehavior = false;
            this.lstComboInfo.View = System.Windows.Forms.View.Details;
            // 
            // colheadRadio
            // 
            this.colheadRadio.Text = "";
            this.colheadRadio.Width = 20;
            // 
            // colheadBandDescription
            // 
            this.colheadBandDescription.Tag = "frmComboTxt_colheadBandDescription";
            this.colheadBandDescription.Text = "Band Description";
            this.colheadBandDescription.Width = 258;
            // 
            // colheadInstallFreq
            // 
            this.colheadInstallFreq.Tag = "frmComboTxt_colheadInstallFreq";
            this.colheadInstallFreq.Text = "Installation Frequency (GHz)";
            this.colheadInstallFreq.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.colheadInstallFreq.Width = 154;
            // 
            // lblSSIDwarning
            // 
            this.lblSSIDwarning.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.lblSSIDwarning.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.lblSSIDwarning.Image = ((System.Drawing.Image)(resources.GetObject("lblSSIDwarning.Image")));
            this.lblSSIDwarning.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblSSIDwarning.Location = new System.Drawing.Point(279, 249);
            this.lblSSIDwarning.Name = "lblSSIDwarning";
            this.lblSSIDwarning.Size = new System.Drawing.Size(23, 23);
            this.lblSSIDwarning.TabIndex = 187;
            this.lblSSIDwarning.Text = "                                                                                                                       ";
            this.lblSSIDwarning.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.lblSSIDwarning.TooltipText = "";
            this.lblSSIDwarning.Visible = false;
            // 
            // clblNotification
            // 
            this.clblNotification.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.clblNotification.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.clblNotification.Image = ((System.Drawing.Image)(resources.GetObject("clblNotification.Image")));
            this.clblNotification.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.clblNotification.Location = new System.Drawing.Point(8, 225);
            this.clblNotification.Name = "clblNotification";
            this.clblNotification.Size = new System.Drawing.Size(441, 13);
            this.clblNotification.TabIndex = 185;
            this.clblNotification.Text = "                                                                                                                                     ";
            this.clblNotification.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.clblNotification.TooltipText = "";
            // 
            // frmComboConfig
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(461, 284);
            this.Controls.Add(this.lblSSIDwarning);
            this.Controls.Add(this.pnlComboTable);
            this.Controls.Add(this.clblNotification);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.lblInstruction);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmComboConfig";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "frmComboConfigTitle";
            this.Text = "Change Band";
            this.Load += new System.EventHandler(this.frmComboConfig_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frmComboConfig_KeyUp);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmComboConfig_KeyDown);
            this.pnlComboTable.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private CListViewRadio lstComboInfo;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.ColumnHeader colheadBandDescription;
        private System.Windows.Forms.ColumnHeader colheadInstallFreq;
        private System.Windows.Forms.ColumnHeader colheadRadio;
        private System.Windows.Forms.Label lblInstruction;
        private System.Windows.Forms.Button btnRefresh;
        private WmuxCommonCS.CLabelNotify clblNotification;
        private System.Windows.Forms.Panel pnlComboTable;
        private System.Windows.Forms.ToolTip toolTipNotify;
        private WmuxCommonCS.CLabelNotify lblSSIDwarning;
    }
}
