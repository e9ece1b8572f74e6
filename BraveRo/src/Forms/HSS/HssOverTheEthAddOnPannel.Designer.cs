namespace BraveRo.Forms.HSS
{
    partial class HssOverTheEthAddOnPannel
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
                RemoveEventHandlers();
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
            this.components = new System.ComponentModel.Container();
            this.grpDiscovery = new System.Windows.Forms.GroupBox();
            this.grpVlanEnabled = new System.Windows.Forms.GroupBox();
            this.chxVlanEnabled = new System.Windows.Forms.CheckBox();
            this.txtVlanId = new System.Windows.Forms.TextBox();
            this.txtVlanPriority = new System.Windows.Forms.TextBox();
            this.lblVlanId = new System.Windows.Forms.Label();
            this.lblVlanPrior = new System.Windows.Forms.Label();
            this.btnStartDiscovery = new System.Windows.Forms.Button();
            this.cbxDiscoveryOptions = new System.Windows.Forms.ComboBox();
            this.txtDomainName = new System.Windows.Forms.TextBox();
            this.lblDiscoveryOptions = new System.Windows.Forms.Label();
            this.lblDomain = new System.Windows.Forms.Label();
            this.cbxHssProtocols = new System.Windows.Forms.ComboBox();
            this.lblProtocol = new System.Windows.Forms.Label();
            this.hssErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.grpDiscovery.SuspendLayout();
            this.grpVlanEnabled.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.hssErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // grpDiscovery
            // 
            this.grpDiscovery.Controls.Add(this.grpVlanEnabled);
            this.grpDiscovery.Controls.Add(this.btnStartDiscovery);
            this.grpDiscovery.Controls.Add(this.cbxDiscoveryOptions);
            this.grpDiscovery.Controls.Add(this.txtDomainName);
            this.grpDiscovery.Controls.Add(this.lblDiscoveryOptions);
            this.grpDiscovery.Controls.Add(this.lblDomain);
            this.grpDiscovery.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.grpDiscovery.Location = new System.Drawing.Point(0, 30);
            this.grpDiscovery.Name = "grpDiscovery";
            this.grpDiscovery.Size = new System.Drawing.Size(445, 136);
            this.grpDiscovery.TabIndex = 193;
            this.grpDiscovery.TabStop = false;
            this.grpDiscovery.Text = "Ethernet Protocol Parameters";
            // 
            // grpVlanEnabled
            // 
            this.grpVlanEnabled.Controls.Add(this.chxVlanEnabled);
            this.grpVlanEnabled.Controls.Add(this.txtVlanId);
            this.grpVlanEnabled.Controls.Add(this.txtVlanPriority);
            this.grpVlanEnabled.Controls.Add(this.lblVlanId);
            this.grpVlanEnabled.Controls.Add(this.lblVlanPrior);
            this.grpVlanEnabled.Location = new System.Drawing.Point(6, 55);
            this.grpVlanEnabled.Name = "grpVlanEnabled";
            this.grpVlanEnabled.Size = new System.Drawing.Size(196, 75);
            this.grpVlanEnabled.TabIndex = 198;
            this.grpVlanEnabled.TabStop = false;
            this.grpVlanEnabled.Text = "        Enabled";
            // 
            // chxVlanEnabled
            // 
            this.chxVlanEnabled.AutoSize = true;
            this.chxVlanEnabled.Location = new System.Drawing.Point(13, 0);
            this.chxVlanEnabled.Name = "chxVlanEnabled";
            this.chxVlanEnabled.Size = new System.Drawing.Size(15, 14);
            this.chxVlanEnabled.TabIndex = 198;
            this.chxVlanEnabled.UseVisualStyleBackColor = true;
            this.chxVlanEnabled.CheckedChanged += new System.EventHandler(this.VlanEnabledCheckedChangedHandler);
            // 
            // txtVlanId
            // 
            this.txtVlanId.Location = new System.Drawing.Point(95, 18);
            this.txtVlanId.MaxLength = 5;
            this.txtVlanId.Name = "txtVlanId";
            this.txtVlanId.Size = new System.Drawing.Size(61, 20);
            this.txtVlanId.TabIndex = 195;
            // 
            // txtVlanPriority
            // 
            this.txtVlanPriority.Enabled = false;
            this.txtVlanPriority.Location = new System.Drawing.Point(95, 44);
            this.txtVlanPriority.MaxLength = 1;
            this.txtVlanPriority.Name = "txtVlanPriority";
            this.txtVlanPriority.Size = new System.Drawing.Size(27, 20);
            this.txtVlanPriority.TabIndex = 197;
            // 
            // lblVlanId
            // 
            this.lblVlanId.AutoSize = true;
            this.lblVlanId.Location = new System.Drawing.Point(10, 21);
            this.lblVlanId.Name = "lblVlanId";
            this.lblVlanId.Size = new System.Drawing.Size(49, 13);
            this.lblVlanId.TabIndex = 194;
            this.lblVlanId.Text = "VLAN ID";
            // 
            // lblVlanPrior
            // 
            this.lblVlanPrior.AutoSize = true;
            this.lblVlanPrior.Location = new System.Drawing.Point(10, 47);
            this.lblVlanPrior.Name = "lblVlanPrior";
            this.lblVlanPrior.Size = new System.Drawing.Size(69, 13);
            this.lblVlanPrior.TabIndex = 196;
            this.lblVlanPrior.Text = "VLAN Priority";
            // 
            // btnStartDiscovery
            // 
            this.btnStartDiscovery.BackColor = System.Drawing.Color.Transparent;
            this.btnStartDiscovery.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnStartDiscovery.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnStartDiscovery.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnStartDiscovery.Location = new System.Drawing.Point(318, 93);
            this.btnStartDiscovery.Name = "btnStartDiscovery";
            this.btnStartDiscovery.Size = new System.Drawing.Size(121, 24);
            this.btnStartDiscovery.TabIndex = 175;
            this.btnStartDiscovery.Tag = "";
            this.btnStartDiscovery.Text = "Start Discovery";
            this.btnStartDiscovery.UseVisualStyleBackColor = false;
            this.btnStartDiscovery.Click += new System.EventHandler(this.StartDiscoveryClickHandler);
            // 
            // cbxDiscoveryOptions
            // 
            this.cbxDiscoveryOptions.FormattingEnabled = true;
            this.cbxDiscoveryOptions.Location = new System.Drawing.Point(318, 63);
            this.cbxDiscoveryOptions.Name = "cbxDiscoveryOptions";
            this.cbxDiscoveryOptions.Size = new System.Drawing.Size(121, 21);
            this.cbxDiscoveryOptions.TabIndex = 189;
            // 
            // txtDomainName
            // 
            this.txtDomainName.Location = new System.Drawing.Point(84, 22);
            this.txtDomainName.MaxLength = 8;
            this.txtDomainName.Name = "txtDomainName";
            this.txtDomainName.Size = new System.Drawing.Size(97, 20);
            this.txtDomainName.TabIndex = 192;
            // 
            // lblDiscoveryOptions
            // 
            this.lblDiscoveryOptions.AutoSize = true;
            this.lblDiscoveryOptions.Location = new System.Drawing.Point(219, 67);
            this.lblDiscoveryOptions.Name = "lblDiscoveryOptions";
            this.lblDiscoveryOptions.Size = new System.Drawing.Size(93, 13);
            this.lblDiscoveryOptions.TabIndex = 189;
            this.lblDiscoveryOptions.Text = "Discovery Options";
            // 
            // lblDomain
            // 
            this.lblDomain.AutoSize = true;
            this.lblDomain.Location = new System.Drawing.Point(6, 26);
            this.lblDomain.Name = "lblDomain";
            this.lblDomain.Size = new System.Drawing.Size(72, 13);
            this.lblDomain.TabIndex = 191;
            this.lblDomain.Text = "Domain Name";
            // 
            // cbxHssProtocols
            // 
            this.cbxHssProtocols.FormattingEnabled = true;
            this.cbxHssProtocols.Location = new System.Drawing.Point(59, 4);
            this.cbxHssProtocols.Name = "cbxHssProtocols";
            this.cbxHssProtocols.Size = new System.Drawing.Size(121, 21);
            this.cbxHssProtocols.TabIndex = 190;
            // 
            // lblProtocol
            // 
            this.lblProtocol.AutoSize = true;
            this.lblProtocol.Location = new System.Drawing.Point(7, 7);
            this.lblProtocol.Name = "lblProtocol";
            this.lblProtocol.Size = new System.Drawing.Size(46, 13);
            this.lblProtocol.TabIndex = 189;
            this.lblProtocol.Text = "Protocol";
            // 
            // hssErrorProvider
            // 
            this.hssErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.hssErrorProvider.ContainerControl = this;
            // 
            // HssOverTheEthAddOnPannel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpDiscovery);
            this.Controls.Add(this.cbxHssProtocols);
            this.Controls.Add(this.lblProtocol);
            this.Name = "HssOverTheEthAddOnPannel";
            this.Size = new System.Drawing.Size(445, 166);
            this.grpDiscovery.ResumeLayout(false);
            this.grpDiscovery.PerformLayout();
            this.grpVlanEnabled.ResumeLayout(false);
            this.grpVlanEnabled.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.hssErrorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private System.Windows.Forms.GroupBox grpDiscovery;
        public System.Windows.Forms.Button btnStartDiscovery;
        private System.Windows.Forms.ComboBox cbxDiscoveryOptions;
        private System.Windows.Forms.Label lblDiscoveryOptions;
        private System.Windows.Forms.TextBox txtDomainName;
        private System.Windows.Forms.Label lblDomain;
        private System.Windows.Forms.ComboBox cbxHssProtocols;
        private System.Windows.Forms.Label lblProtocol;
        private System.Windows.Forms.Label lblVlanId;
        private System.Windows.Forms.TextBox txtVlanId;
        private System.Windows.Forms.TextBox txtVlanPriority;
        private System.Windows.Forms.Label lblVlanPrior;
        private System.Windows.Forms.GroupBox grpVlanEnabled;
        private System.Windows.Forms.ErrorProvider hssErrorProvider;
        private System.Windows.Forms.CheckBox chxVlanEnabled;
    }
}
