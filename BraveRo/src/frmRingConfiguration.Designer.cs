namespace BraveRo
{
    partial class frmRingConfiguration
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
            RemoveEvents();

            if (disposing && (components != null))
            {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmRingConfiguration));
            this.btSave = new System.Windows.Forms.Button();
            this.btCancel = new System.Windows.Forms.Button();
            this.lblMinRequiredTime = new System.Windows.Forms.Label();
            this.lblMaxAllowedTime = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.nmRingMinRequiredTime = new WmuxCommonCS.CNumericUpDown(this.components);
            this.nmRingMaxAllowedTime = new WmuxCommonCS.CNumericUpDown(this.components);
            this.nmRingId4 = new WmuxCommonCS.NumericalTextBox();
            this.nmRingId3 = new WmuxCommonCS.NumericalTextBox();
            this.nmRingId2 = new WmuxCommonCS.NumericalTextBox();
            this.nmRingId1 = new WmuxCommonCS.NumericalTextBox();
            this.cmbLinkMode = new WmuxCommonCS.CComboBox(this.components);
            this.clbNotifyLinkMode = new WmuxCommonCS.CLabelNotify(this.components);
            this.clbNotifierRingId = new WmuxCommonCS.CLabelNotify(this.components);
            this.grLinkMode = new WmuxCommonCS.GroupBoxEx();
            this.grRingID = new WmuxCommonCS.GroupBoxEx();
            this.grpRingAdvanced = new WmuxCommonCS.GroupBoxEx();
            ((System.ComponentModel.ISupportInitialize)(this.nmRingMinRequiredTime)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmRingMaxAllowedTime)).BeginInit();
            this.grLinkMode.SuspendLayout();
            this.grRingID.SuspendLayout();
            this.grpRingAdvanced.SuspendLayout();
            this.SuspendLayout();
            // 
            // btSave
            // 
            this.btSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btSave.Location = new System.Drawing.Point(193, 344);
            this.btSave.Name = "btSave";
            this.btSave.Size = new System.Drawing.Size(75, 23);
            this.btSave.TabIndex = 41;
            this.btSave.Tag = "genTxt_btnOk";
            this.btSave.Text = "&OK";
            this.btSave.UseVisualStyleBackColor = true;
            this.btSave.Click += new System.EventHandler(this.btSave_Click);
            // 
            // btCancel
            // 
            this.btCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Location = new System.Drawing.Point(285, 344);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 42;
            this.btCancel.Tag = "genTxt_btnCancel";
            this.btCancel.Text = "&Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // lblMinRequiredTime
            // 
            this.lblMinRequiredTime.AutoSize = true;
            this.lblMinRequiredTime.Location = new System.Drawing.Point(27, 62);
            this.lblMinRequiredTime.Name = "lblMinRequiredTime";
            this.lblMinRequiredTime.Size = new System.Drawing.Size(155, 13);
            this.lblMinRequiredTime.TabIndex = 55;
            this.lblMinRequiredTime.Tag = "Ring_lblMinRequiredTime";
            this.lblMinRequiredTime.Text = "Minimum time for recovery [sec]";
            this.lblMinRequiredTime.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // lblMaxAllowedTime
            // 
            this.lblMaxAllowedTime.AutoSize = true;
            this.lblMaxAllowedTime.Location = new System.Drawing.Point(27, 28);
            this.lblMaxAllowedTime.Name = "lblMaxAllowedTime";
            this.lblMaxAllowedTime.Size = new System.Drawing.Size(218, 13);
            this.lblMaxAllowedTime.TabIndex = 53;
            this.lblMaxAllowedTime.Tag = "Ring_lblMaxAllowedTime";
            this.lblMaxAllowedTime.Text = "Minimum time for protection activation [msec]";
            this.lblMaxAllowedTime.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // nmRingMinRequiredTime
            // 
            this.nmRingMinRequiredTime.IsReadOnly = false;
            this.nmRingMinRequiredTime.Location = new System.Drawing.Point(269, 60);
            this.nmRingMinRequiredTime.Maximum = new decimal(new int[] {
            59,
            0,
            0,
            0});
            this.nmRingMinRequiredTime.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nmRingMinRequiredTime.Name = "nmRingMinRequiredTime";
            this.nmRingMinRequiredTime.Size = new System.Drawing.Size(64, 20);
            this.nmRingMinRequiredTime.TabIndex = 54;
            this.nmRingMinRequiredTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingMinRequiredTime.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nmRingMinRequiredTime.TextChanged += new System.EventHandler(this.Numeric_ValueChanged);
            // 
            // nmRingMaxAllowedTime
            // 
            this.nmRingMaxAllowedTime.Increment = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.nmRingMaxAllowedTime.IsReadOnly = false;
            this.nmRingMaxAllowedTime.Location = new System.Drawing.Point(269, 26);
            this.nmRingMaxAllowedTime.Maximum = new decimal(new int[] {
            5000,
            0,
            0,
            0});
            this.nmRingMaxAllowedTime.Minimum = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.nmRingMaxAllowedTime.Name = "nmRingMaxAllowedTime";
            this.nmRingMaxAllowedTime.Size = new System.Drawing.Size(64, 20);
            this.nmRingMaxAllowedTime.TabIndex = 52;
            this.nmRingMaxAllowedTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingMaxAllowedTime.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.nmRingMaxAllowedTime.TextChanged += new System.EventHandler(this.Numeric_ValueChanged);
            // 
            // nmRingId4
            // 
            this.nmRingId4.FloatingDigits = 1;
            this.nmRingId4.Location = new System.Drawing.Point(228, 54);
            this.nmRingId4.MaxLength = 4;
            this.nmRingId4.Name = "nmRingId4";
            this.nmRingId4.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInteger;
            this.nmRingId4.Size = new System.Drawing.Size(64, 20);
            this.nmRingId4.TabIndex = 49;
            this.nmRingId4.Text = "0";
            this.nmRingId4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingId4.Value = 0D;
            this.nmRingId4.ValueChanged += new System.EventHandler(this.RingVLANId_Changed);
            // 
            // nmRingId3
            // 
            this.nmRingId3.FloatingDigits = 1;
            this.nmRingId3.Location = new System.Drawing.Point(161, 54);
            this.nmRingId3.MaxLength = 4;
            this.nmRingId3.Name = "nmRingId3";
            this.nmRingId3.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInteger;
            this.nmRingId3.Size = new System.Drawing.Size(64, 20);
            this.nmRingId3.TabIndex = 48;
            this.nmRingId3.Text = "0";
            this.nmRingId3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingId3.Value = 0D;
            this.nmRingId3.ValueChanged += new System.EventHandler(this.RingVLANId_Changed);
            // 
            // nmRingId2
            // 
            this.nmRingId2.FloatingDigits = 1;
            this.nmRingId2.Location = new System.Drawing.Point(94, 54);
            this.nmRingId2.MaxLength = 4;
            this.nmRingId2.Name = "nmRingId2";
            this.nmRingId2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInteger;
            this.nmRingId2.Size = new System.Drawing.Size(64, 20);
            this.nmRingId2.TabIndex = 47;
            this.nmRingId2.Text = "0";
            this.nmRingId2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingId2.Value = 0D;
            this.nmRingId2.ValueChanged += new System.EventHandler(this.RingVLANId_Changed);
            // 
            // nmRingId1
            // 
            this.nmRingId1.FloatingDigits = 1;
            this.nmRingId1.Location = new System.Drawing.Point(27, 54);
            this.nmRingId1.MaxLength = 4;
            this.nmRingId1.Name = "nmRingId1";
            this.nmRingId1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.UnsignedInteger;
            this.nmRingId1.Size = new System.Drawing.Size(64, 20);
            this.nmRingId1.TabIndex = 46;
            this.nmRingId1.Text = "0";
            this.nmRingId1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nmRingId1.Value = 0D;
            this.nmRingId1.ValueChanged += new System.EventHandler(this.RingVLANId_Changed);
            // 
            // cmbLinkMode
            // 
            this.cmbLinkMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLinkMode.FormattingEnabled = true;
            this.cmbLinkMode.IsReadOnly = false;
            this.cmbLinkMode.Location = new System.Drawing.Point(27, 54);
            this.cmbLinkMode.MaxDropDownItems = 9;
            this.cmbLinkMode.Name = "cmbLinkMode";
            this.cmbLinkMode.Size = new System.Drawing.Size(265, 21);
            this.cmbLinkMode.TabIndex = 44;
            this.cmbLinkMode.Text = null;
            this.cmbLinkMode.SelectedIndexChanged += new System.EventHandler(this.RingLinkMode_Changed);
            // 
            // clbNotifyLinkMode
            // 
            this.clbNotifyLinkMode.AutoSize = true;
            this.clbNotifyLinkMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.clbNotifyLinkMode.Image = ((System.Drawing.Image)(resources.GetObject("clbNotifyLinkMode.Image")));
            this.clbNotifyLinkMode.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.clbNotifyLinkMode.Location = new System.Drawing.Point(27, 34);
            this.clbNotifyLinkMode.Name = "clbNotifyLinkMode";
            this.clbNotifyLinkMode.Size = new System.Drawing.Size(270, 13);
            this.clbNotifyLinkMode.TabIndex = 66;
            this.clbNotifyLinkMode.Tag = "RingLinkModeTooltip";
            this.clbNotifyLinkMode.Text = "                                   Each Ring must contain one RPL";
            this.clbNotifyLinkMode.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.clbNotifyLinkMode.TooltipText = "";
            this.clbNotifyLinkMode.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // clbNotifierRingId
            // 
            this.clbNotifierRingId.AutoSize = true;
            this.clbNotifierRingId.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.clbNotifierRingId.Image = ((System.Drawing.Image)(resources.GetObject("clbNotifierRingId.Image")));
            this.clbNotifierRingId.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.clbNotifierRingId.Location = new System.Drawing.Point(27, 35);
            this.clbNotifierRingId.Name = "clbNotifierRingId";
            this.clbNotifierRingId.Size = new System.Drawing.Size(390, 13);
            this.clbNotifierRingId.TabIndex = 67;
            this.clbNotifierRingId.Tag = "RingVLANIdTooltip";
            this.clbNotifierRingId.Text = "                                    Verify that all links are configured with same Ring VLAN ID";
            this.clbNotifierRingId.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.clbNotifierRingId.TooltipText = "";
            this.clbNotifierRingId.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // grLinkMode
            // 
            this.grLinkMode.ContextHelpID = "grLinkMode";
            this.grLinkMode.Controls.Add(this.cmbLinkMode);
            this.grLinkMode.Controls.Add(this.clbNotifyLinkMode);
            this.grLinkMode.Location = new System.Drawing.Point(12, 12);
            this.grLinkMode.Name = "grLinkMode";
            this.grLinkMode.Size = new System.Drawing.Size(350, 100);
            this.grLinkMode.TabIndex = 68;
            this.grLinkMode.TabStop = false;
            this.grLinkMode.Tag = "CPagePanelServicesTxt_lblLinkMode";
            this.grLinkMode.Text = "Link Mode";
            // 
            // grRingID
            // 
            this.grRingID.Controls.Add(this.nmRingId3);
            this.grRingID.Controls.Add(this.clbNotifierRingId);
            this.grRingID.Controls.Add(this.nmRingId1);
            this.grRingID.Controls.Add(this.nmRingId2);
            this.grRingID.Controls.Add(this.nmRingId4);
            this.grRingID.Location = new System.Drawing.Point(12, 121);
            this.grRingID.Name = "grRingID";
            this.grRingID.Size = new System.Drawing.Size(350, 100);
            this.grRingID.TabIndex = 69;
            this.grRingID.TabStop = false;
            this.grRingID.Tag = "CPagePanelServicesTxt_lblRingId";
            this.grRingID.Text = "Ring Vlan IDs";
            // 
            // grpRingAdvanced
            // 
            this.grpRingAdvanced.Controls.Add(this.lblMaxAllowedTime);
            this.grpRingAdvanced.Controls.Add(this.nmRingMaxAllowedTime);
            this.grpRingAdvanced.Controls.Add(this.lblMinRequiredTime);
            this.grpRingAdvanced.Controls.Add(this.nmRingMinRequiredTime);
            this.grpRingAdvanced.Location = new System.Drawing.Point(12, 230);
            this.grpRingAdvanced.Name = "grpRingAdvanced";
            this.grpRingAdvanced.Size = new System.Drawing.Size(350, 100);
            this.grpRingAdvanced.TabIndex = 70;
            this.grpRingAdvanced.TabStop = false;
            this.grpRingAdvanced.Text = "Advanced";
            // 
            // frmRingConfiguration
            // 
            this.AcceptButton = this.btSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btCancel;
            this.ClientSize = new System.Drawing.Size(372, 379);
            this.Controls.Add(this.grpRingAdvanced);
            this.Controls.Add(this.grRingID);
            this.Controls.Add(this.btSave);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.grLinkMode);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmRingConfiguration";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "CPagePanelServicesRingProtection";
            this.Text = "Ring Configuration";
            ((System.ComponentModel.ISupportInitialize)(this.nmRingMinRequiredTime)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmRingMaxAllowedTime)).EndInit();
            this.grLinkMode.ResumeLayout(false);
            this.grLinkMode.PerformLayout();
            this.grRingID.ResumeLayout(false);
            this.grRingID.PerformLayout();
            this.grpRingAdvanced.ResumeLayout(false);
            this.grpRingAdvanced.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btSave;
        private System.Windows.Forms.Button btCancel;
        internal System.Windows.Forms.Label lblMinRequiredTime;
        internal WmuxCommonCS.CNumericUpDown nmRingMinRequiredTime;
        internal System.Windows.Forms.Label lblMaxAllowedTime;
        internal WmuxCommonCS.CNumericUpDown nmRingMaxAllowedTime;
        internal WmuxCommonCS.NumericalTextBox nmRingId4;
        internal WmuxCommonCS.NumericalTextBox nmRingId3;
        internal WmuxCommonCS.NumericalTextBox nmRingId2;
        internal WmuxCommonCS.NumericalTextBox nmRingId1;
        internal WmuxCommonCS.CComboBox cmbLinkMode;
        private System.Windows.Forms.ToolTip toolTip1;
        private WmuxCommonCS.CLabelNotify clbNotifyLinkMode;
        private WmuxCommonCS.CLabelNotify clbNotifierRingId;
        private WmuxCommonCS.GroupBoxEx grLinkMode;
        private WmuxCommonCS.GroupBoxEx grRingID;
        private WmuxCommonCS.GroupBoxEx grpRingAdvanced;
    }
}
