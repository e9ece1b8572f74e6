namespace BraveRo.Forms.HSS
{
    partial class CPagePanelHSS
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
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.pnlHSSStatus = new System.Windows.Forms.Panel();
            this.pnlHSSStates = new System.Windows.Forms.Panel();
            this.lblHSSLinkStatus = new System.Windows.Forms.Label();
            this.pbHSSLinkStatus = new System.Windows.Forms.ProgressBar();
            this.grpHSSStates = new System.Windows.Forms.GroupBox();
            this.btnConfigHSS = new System.Windows.Forms.Button();
            this.lblHSSManualConfigTitle = new System.Windows.Forms.Label();
            this.chkHSSEnabled = new System.Windows.Forms.CheckBox();
            this.grpHSSCurrentStatus = new System.Windows.Forms.GroupBox();
            this.pnlBase.SuspendLayout();
            this.pnlHSSStatus.SuspendLayout();
            this.pnlHSSStates.SuspendLayout();
            this.grpHSSStates.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBase
            // 
            this.pnlBase.Controls.Add(this.pnlHSSStates);
            this.pnlBase.Controls.Add(this.pnlHSSStatus);
            // 
            // pnlHSSStatus
            // 
            this.pnlHSSStatus.BackColor = System.Drawing.SystemColors.Control;
            this.pnlHSSStatus.Controls.Add(this.grpHSSCurrentStatus);
            this.pnlHSSStatus.Location = new System.Drawing.Point(0, 0);
            this.pnlHSSStatus.Name = "pnlHSSStatus";
            this.pnlHSSStatus.Size = new System.Drawing.Size(456, 115);
            this.pnlHSSStatus.TabIndex = 5;
            // 
            // pnlHSSStates
            // 
            this.pnlHSSStates.BackColor = System.Drawing.SystemColors.Control;
            this.pnlHSSStates.Controls.Add(this.lblHSSLinkStatus);
            this.pnlHSSStates.Controls.Add(this.pbHSSLinkStatus);
            this.pnlHSSStates.Controls.Add(this.grpHSSStates);
            this.pnlHSSStates.Location = new System.Drawing.Point(0, 115);
            this.pnlHSSStates.Name = "pnlHSSStates";
            this.pnlHSSStates.Size = new System.Drawing.Size(456, 115);
            this.pnlHSSStates.TabIndex = 7;
            // 
            // lblHSSLinkStatus
            // 
            this.lblHSSLinkStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblHSSLinkStatus.Location = new System.Drawing.Point(128, 100);
            this.lblHSSLinkStatus.Name = "lblHSSLinkStatus";
            this.lblHSSLinkStatus.Size = new System.Drawing.Size(200, 14);
            this.lblHSSLinkStatus.TabIndex = 108;
            this.lblHSSLinkStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblHSSLinkStatus.Visible = false;
            // 
            // pbHSSLinkStatus
            // 
            this.pbHSSLinkStatus.BackColor = System.Drawing.SystemColors.InactiveCaption;
            this.pbHSSLinkStatus.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pbHSSLinkStatus.ForeColor = System.Drawing.SystemColors.WindowText;
            this.pbHSSLinkStatus.Location = new System.Drawing.Point(128, 84);
            this.pbHSSLinkStatus.Maximum = 10;
            this.pbHSSLinkStatus.Name = "pbHSSLinkStatus";
            this.pbHSSLinkStatus.Size = new System.Drawing.Size(200, 14);
            this.pbHSSLinkStatus.TabIndex = 107;
            this.pbHSSLinkStatus.Visible = false;
            // 
            // grpHSSStates
            // 
            this.grpHSSStates.Controls.Add(this.btnConfigHSS);
            this.grpHSSStates.Controls.Add(this.lblHSSManualConfigTitle);
            this.grpHSSStates.Controls.Add(this.chkHSSEnabled);
            this.grpHSSStates.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpHSSStates.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.grpHSSStates.Location = new System.Drawing.Point(3, 0);
            this.grpHSSStates.Name = "grpHSSStates";
            this.grpHSSStates.Size = new System.Drawing.Size(450, 80);
            this.grpHSSStates.TabIndex = 2;
            this.grpHSSStates.TabStop = false;
            this.grpHSSStates.Tag = "CPagePanelHSSTxt_grpHSSStates";
            this.grpHSSStates.Text = "Configure Operational States";
            // 
            // btnConfigHSS
            // 
            this.btnConfigHSS.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnConfigHSS.Location = new System.Drawing.Point(190, 51);
            this.btnConfigHSS.Name = "btnConfigHSS";
            this.btnConfigHSS.Size = new System.Drawing.Size(100, 21);
            this.btnConfigHSS.TabIndex = 37;
            this.btnConfigHSS.Tag = "genTxt_Configure1";
            this.btnConfigHSS.Text = "Con&figure...";
            // 
            // lblHSSManualConfigTitle
            // 
            this.lblHSSManualConfigTitle.AutoSize = true;
            this.lblHSSManualConfigTitle.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHSSManualConfigTitle.Location = new System.Drawing.Point(8, 56);
            this.lblHSSManualConfigTitle.Name = "lblHSSManualConfigTitle";
            this.lblHSSManualConfigTitle.Size = new System.Drawing.Size(145, 13);
            this.lblHSSManualConfigTitle.TabIndex = 36;
            this.lblHSSManualConfigTitle.Tag = "CPagePanelHSSTxt_lblHSSManualConfigTitle";
            this.lblHSSManualConfigTitle.Text = "Expected Operational States";
            this.lblHSSManualConfigTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblHSSManualConfigTitle.MouseClick += new System.Windows.Forms.MouseEventHandler(this.lblHSSManualConfigTitle_MouseClick);
            // 
            // chkHSSEnabled
            // 
            this.chkHSSEnabled.Checked = true;
            this.chkHSSEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkHSSEnabled.Location = new System.Drawing.Point(8, 24);
            this.chkHSSEnabled.Name = "chkHSSEnabled";
            this.chkHSSEnabled.Size = new System.Drawing.Size(409, 21);
            this.chkHSSEnabled.TabIndex = 0;
            this.chkHSSEnabled.Tag = "CPagePanelHSSTxt_chkHSSEnabled";
            this.chkHSSEnabled.Text = "Enabled (These settings will apply to both sites)";
            // 
            // grpHSSCurrentStatus
            // 
            this.grpHSSCurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpHSSCurrentStatus.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.grpHSSCurrentStatus.Location = new System.Drawing.Point(3, 3);
            this.grpHSSCurrentStatus.Name = "grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Size = new System.Drawing.Size(450, 112);
            this.grpHSSCurrentStatus.TabIndex = 1;
            this.grpHSSCurrentStatus.TabStop = false;
            this.grpHSSCurrentStatus.Tag = "CPagePanelHSSTxt_grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Text = "Synchronization Status";
            // 
            // CPagePanelHSS
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Name = "CPagePanelHSS";
            this.pnlBase.ResumeLayout(false);
            this.pnlHSSStatus.ResumeLayout(false);
            this.pnlHSSStates.ResumeLayout(false);
            this.grpHSSStates.ResumeLayout(false);
            this.grpHSSStates.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        public System.Windows.Forms.Panel pnlHSSStatus;
        public System.Windows.Forms.Panel pnlHSSStates;
        public System.Windows.Forms.Label lblHSSLinkStatus;
        public System.Windows.Forms.ProgressBar pbHSSLinkStatus;
        public System.Windows.Forms.GroupBox grpHSSStates;
        public System.Windows.Forms.Button btnConfigHSS;
        public System.Windows.Forms.Label lblHSSManualConfigTitle;
        public System.Windows.Forms.CheckBox chkHSSEnabled;
        public System.Windows.Forms.GroupBox grpHSSCurrentStatus;

    }
}
