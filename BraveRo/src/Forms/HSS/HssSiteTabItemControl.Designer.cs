using WmuxCommonCS;

namespace BraveRo.Forms.HSS
{
    public partial class HssSiteTabItemControl
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel hssPanel;
        internal System.Windows.Forms.GroupBox grpHSSRFPStatus;
        internal ctlHSSRFPStatus HSSRFPStatus;
        internal System.Windows.Forms.Label lblHSSChannelBandwidth;
        internal System.Windows.Forms.GroupBox grpHSSCurrentStatus;
        internal System.Windows.Forms.GroupBox grpHSSStates;
        internal CLabelNotify lblHSSNotify;
        internal System.Windows.Forms.Panel pnlHssStates;
        internal System.Windows.Forms.Panel pnlConfigOperStates;
        internal CComboBox cbxHSSOperStates;
        internal System.Windows.Forms.Label lblSiteOperState;
        internal System.Windows.Forms.Label lblOperState;
        internal System.Windows.Forms.CheckBox chkHSSEnabled;
        private HsmDeviceStatus hsmDeviceStatus;
        private HsctDeviceStatus hsctDeviceStatus;
        private System.Windows.Forms.Button btnConfigure;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HssSiteTabItemControl));
            this.hssPanel = new System.Windows.Forms.Panel();
            this.lblHSSNotify = new CLabelNotify(this.components);
            this.hsmDeviceStatus = new HsmDeviceStatus();
            this.hsctDeviceStatus = new HsctDeviceStatus();
            this.grpHSSCurrentStatus = new System.Windows.Forms.GroupBox();
            this.grpHSSStates = new System.Windows.Forms.GroupBox();
            this.pnlHssStates = new System.Windows.Forms.Panel();
            this.pnlConfigOperStates = new System.Windows.Forms.Panel();
            this.cbxHSSOperStates = new CComboBox(this.components);
            this.lblSiteOperState = new System.Windows.Forms.Label();
            this.lblOperState = new System.Windows.Forms.Label();
            this.btnConfigure = new System.Windows.Forms.Button();
            this.chkHSSEnabled = new System.Windows.Forms.CheckBox();
            this.grpHSSRFPStatus = new System.Windows.Forms.GroupBox();
            this.HSSRFPStatus = new ctlHSSRFPStatus();
            this.lblHSSChannelBandwidth = new System.Windows.Forms.Label();
            this.hssPanel.SuspendLayout();
            this.grpHSSStates.SuspendLayout();
            this.pnlHssStates.SuspendLayout();
            this.pnlConfigOperStates.SuspendLayout();
            this.grpHSSRFPStatus.SuspendLayout();
            this.SuspendLayout();
            // 
            // hssPanel
            // 
            this.hssPanel.Controls.Add(this.lblHSSNotify);
            this.hssPanel.Controls.Add(this.hsmDeviceStatus);
            this.hssPanel.Controls.Add(this.hsctDeviceStatus);
            this.hssPanel.Controls.Add(this.grpHSSCurrentStatus);
            this.hssPanel.Controls.Add(this.grpHSSStates);
            this.hssPanel.Controls.Add(this.grpHSSRFPStatus);
            this.hssPanel.Location = new System.Drawing.Point(0, 0);
            this.hssPanel.Name = "hssPanel";
            this.hssPanel.Size = new System.Drawing.Size(463, 415);
            this.hssPanel.TabIndex = 0;
            // 
            // lblHSSNotify
            // 
            this.lblHSSNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.lblHSSNotify.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblHSSNotify.Image = ((System.Drawing.Image)(resources.GetObject("lblHSSNotify.Image")));
            this.lblHSSNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblHSSNotify.Location = new System.Drawing.Point(11, 379);
            this.lblHSSNotify.Name = "lblHSSNotify";
            this.lblHSSNotify.Size = new System.Drawing.Size(438, 26);
            this.lblHSSNotify.TabIndex = 74;
            this.lblHSSNotify.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblHSSNotify.TooltipText = "";
            // 
            // hsmDeviceStatus
            // 
            this.hsmDeviceStatus.Location = new System.Drawing.Point(14, 167);
            this.hsmDeviceStatus.Name = "hsmDeviceStatus";
            this.hsmDeviceStatus.Size = new System.Drawing.Size(444, 27);
            this.hsmDeviceStatus.TabIndex = 79;
            this.hsmDeviceStatus.AdvancedButtonPressed += new System.Action(this.HsmDeviceStatusAdvancedButtonPressedHandler);
            // 
            // hsctDeviceStatus
            // 
            this.hsctDeviceStatus.Location = new System.Drawing.Point(14, 167);
            this.hsctDeviceStatus.Name = "hsctDeviceStatus";
            this.hsctDeviceStatus.Size = new System.Drawing.Size(444, 53);
            this.hsctDeviceStatus.TabIndex = 80;
            // 
            // grpHSSCurrentStatus
            // 
            this.grpHSSCurrentStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpHSSCurrentStatus.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grpHSSCurrentStatus.Location = new System.Drawing.Point(14, 6);
            this.grpHSSCurrentStatus.Name = "grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Size = new System.Drawing.Size(435, 107);
            this.grpHSSCurrentStatus.TabIndex = 72;
            this.grpHSSCurrentStatus.TabStop = false;
            this.grpHSSCurrentStatus.Tag = "CPagePanelHSSTxt_grpHSSCurrentStatus";
            this.grpHSSCurrentStatus.Text = "Synchronization Status";
            // 
            // grpHSSStates
            // 
            this.grpHSSStates.Controls.Add(this.pnlHssStates);
            this.grpHSSStates.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpHSSStates.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grpHSSStates.Location = new System.Drawing.Point(14, 123);
            this.grpHSSStates.Name = "grpHSSStates";
            this.grpHSSStates.Size = new System.Drawing.Size(435, 65);
            this.grpHSSStates.TabIndex = 73;
            this.grpHSSStates.TabStop = false;
            this.grpHSSStates.Tag = "CPagePanelHSSTxt_grpHSSStates";
            this.grpHSSStates.Text = "Configure Operational States";
            // 
            // pnlHssStates
            // 
            this.pnlHssStates.Controls.Add(this.pnlConfigOperStates);
            this.pnlHssStates.Controls.Add(this.btnConfigure);
            this.pnlHssStates.Controls.Add(this.chkHSSEnabled);
            this.pnlHssStates.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlHssStates.Location = new System.Drawing.Point(3, 16);
            this.pnlHssStates.Name = "pnlHssStates";
            this.pnlHssStates.Size = new System.Drawing.Size(429, 46);
            this.pnlHssStates.TabIndex = 76;
            // 
            // pnlConfigOperStates
            // 
            this.pnlConfigOperStates.Controls.Add(this.cbxHSSOperStates);
            this.pnlConfigOperStates.Controls.Add(this.lblSiteOperState);
            this.pnlConfigOperStates.Controls.Add(this.lblOperState);
            this.pnlConfigOperStates.Location = new System.Drawing.Point(6, 18);
            this.pnlConfigOperStates.Name = "pnlConfigOperStates";
            this.pnlConfigOperStates.Size = new System.Drawing.Size(416, 25);
            this.pnlConfigOperStates.TabIndex = 72;
            // 
            // cbxHSSOperStates
            // 
            this.cbxHSSOperStates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxHSSOperStates.IsReadOnly = false;
            this.cbxHSSOperStates.Location = new System.Drawing.Point(173, 2);
            this.cbxHSSOperStates.Name = "cbxHSSOperStates";
            this.cbxHSSOperStates.Size = new System.Drawing.Size(240, 21);
            this.cbxHSSOperStates.TabIndex = 68;
            this.cbxHSSOperStates.Text = null;
            // 
            // lblSiteOperState
            // 
            this.lblSiteOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblSiteOperState.Location = new System.Drawing.Point(173, 2);
            this.lblSiteOperState.Name = "lblSiteOperState";
            this.lblSiteOperState.Size = new System.Drawing.Size(237, 21);
            this.lblSiteOperState.TabIndex = 70;
            this.lblSiteOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblSiteOperState.Visible = false;
            // 
            // lblOperState
            // 
            this.lblOperState.AutoSize = true;
            this.lblOperState.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOperState.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblOperState.Location = new System.Drawing.Point(8, 6);
            this.lblOperState.Name = "lblOperState";
            this.lblOperState.Size = new System.Drawing.Size(92, 13);
            this.lblOperState.TabIndex = 69;
            this.lblOperState.Tag = "frmCnfgMilRTTxt_lblOperState";
            this.lblOperState.Text = "Operational State";
            this.lblOperState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btnConfigure
            // 
            this.btnConfigure.ForeColor = System.Drawing.Color.Black;
            this.btnConfigure.Location = new System.Drawing.Point(247, 8);
            this.btnConfigure.Name = "btnConfigure";
            this.btnConfigure.Size = new System.Drawing.Size(175, 23);
            this.btnConfigure.TabIndex = 0;
            this.btnConfigure.Text = "Configure HSS Parameters";
            this.btnConfigure.UseVisualStyleBackColor = true;
            this.btnConfigure.Visible = false;
            this.btnConfigure.Click += new System.EventHandler(this.ConfigureButtonClickHandler);
            // 
            // chkHSSEnabled
            // 
            this.chkHSSEnabled.Checked = true;
            this.chkHSSEnabled.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkHSSEnabled.ForeColor = System.Drawing.SystemColors.WindowText;
            this.chkHSSEnabled.Location = new System.Drawing.Point(6, 0);
            this.chkHSSEnabled.Name = "chkHSSEnabled";
            this.chkHSSEnabled.Size = new System.Drawing.Size(82, 21);
            this.chkHSSEnabled.TabIndex = 71;
            this.chkHSSEnabled.Tag = "genTxtEnabled";
            this.chkHSSEnabled.Text = "Enabled ";
            // 
            // grpHSSRFPStatus
            // 
            this.grpHSSRFPStatus.Controls.Add(this.HSSRFPStatus);
            this.grpHSSRFPStatus.Controls.Add(this.lblHSSChannelBandwidth);
            this.grpHSSRFPStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.grpHSSRFPStatus.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grpHSSRFPStatus.Location = new System.Drawing.Point(14, 193);
            this.grpHSSRFPStatus.Name = "grpHSSRFPStatus";
            this.grpHSSRFPStatus.Size = new System.Drawing.Size(434, 186);
            this.grpHSSRFPStatus.TabIndex = 75;
            this.grpHSSRFPStatus.TabStop = false;
            this.grpHSSRFPStatus.Tag = "frmHSSConfigurationTxt_grpHSSRFPStatus";
            this.grpHSSRFPStatus.Text = "Radio Frame Pattern (RFP) Configuration";
            // 
            // HSSRFPStatus
            // 
            this.HSSRFPStatus.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.HSSRFPStatus.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.HSSRFPStatus.Location = new System.Drawing.Point(6, 48);
            this.HSSRFPStatus.Name = "HSSRFPStatus";
            this.HSSRFPStatus.RFPStatus = GlobalConsts.eHSSExtPulseTypes.eHssExtPulsTypeA;
            this.HSSRFPStatus.Size = new System.Drawing.Size(422, 128);
            this.HSSRFPStatus.TabIndex = 73;
            this.HSSRFPStatus.VisibleRFPStatus = false;
            this.HSSRFPStatus.VisibleRFPTable = false;
            // 
            // lblHSSChannelBandwidth
            // 
            this.lblHSSChannelBandwidth.Location = new System.Drawing.Point(6, 16);
            this.lblHSSChannelBandwidth.Name = "lblHSSChannelBandwidth";
            this.lblHSSChannelBandwidth.Size = new System.Drawing.Size(421, 17);
            this.lblHSSChannelBandwidth.TabIndex = 72;
            this.lblHSSChannelBandwidth.Tag = "frmHSSConfigurationTxt_lblHSSChannelBandwidth";
            this.lblHSSChannelBandwidth.Text = "Channel Bandwidth (MHz)";
            this.lblHSSChannelBandwidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // HssSiteTabItemControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.hssPanel);
            this.Name = "HssSiteTabItemControl";
            this.Size = new System.Drawing.Size(463, 406);
            this.hssPanel.ResumeLayout(false);
            this.grpHSSStates.ResumeLayout(false);
            this.pnlHssStates.ResumeLayout(false);
            this.pnlConfigOperStates.ResumeLayout(false);
            this.pnlConfigOperStates.PerformLayout();
            this.grpHSSRFPStatus.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
