namespace BraveRo
{
    partial class ctlVlanTagConfig
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlVlanTagConfig));
            this.lblVLANPriorityLAN2 = new System.Windows.Forms.Label();
            this.lblVLANIdLAN2 = new System.Windows.Forms.Label();
            this.cbIngressLAN2 = new System.Windows.Forms.ComboBox();
            this.cbEgressLAN2 = new System.Windows.Forms.ComboBox();
            this.lblProviderPriority = new System.Windows.Forms.Label();
            this.lblProviderId = new System.Windows.Forms.Label();
            this.lblVLANIdLAN1 = new System.Windows.Forms.Label();
            this.lblVLANPriorityLAN1 = new System.Windows.Forms.Label();
            this.cbIngressLAN1 = new System.Windows.Forms.ComboBox();
            this.cbEgressLAN1 = new System.Windows.Forms.ComboBox();
            this.cbEgressSFP = new System.Windows.Forms.ComboBox();
            this.lblVLANPrioritySFP = new System.Windows.Forms.Label();
            this.lblVLANIdSFP = new System.Windows.Forms.Label();
            this.cbIngressSFP = new System.Windows.Forms.ComboBox();
            this.grProvider = new System.Windows.Forms.GroupBox();
            this.m_providerId = new WmuxCommonCS.NumericalTextBox();
            this.m_providerPriority = new WmuxCommonCS.NumericalTextBox();
            this.m_tablePanel = new System.Windows.Forms.TableLayoutPanel();
            this.pnLAN1Egress = new System.Windows.Forms.Panel();
            this.lblVIDsEgressLAN1 = new System.Windows.Forms.Label();
            this.m_EgressVID1LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID2LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID3LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID4LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID5LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID6LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID7LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID8LAN1 = new WmuxCommonCS.NumericalTextBox();
            this.pnLAN2Egress = new System.Windows.Forms.Panel();
            this.lblVIDsEgressLAN2 = new System.Windows.Forms.Label();
            this.m_EgressVID1LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID2LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID3LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID4LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID5LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID6LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID7LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID8LAN2 = new WmuxCommonCS.NumericalTextBox();
            this.pnSFPEgress = new System.Windows.Forms.Panel();
            this.lblVIDsEgressSFP = new System.Windows.Forms.Label();
            this.m_EgressVID1SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID2SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID3SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID4SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID5SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID6SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID7SFP = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVID8SFP = new WmuxCommonCS.NumericalTextBox();
            this.pnSFPIngress = new System.Windows.Forms.Panel();
            this.m_IngressVLANPrioritySFP = new WmuxCommonCS.NumericalTextBox();
            this.m_IngressVLANIdSFP = new WmuxCommonCS.NumericalTextBox();
            this.pnSFP = new System.Windows.Forms.Panel();
            this.lblSFP = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.lblEgressMode = new System.Windows.Forms.Label();
            this.pnLAN2 = new System.Windows.Forms.Panel();
            this.lblLAN2 = new System.Windows.Forms.Label();
            this.pnLAN1 = new System.Windows.Forms.Panel();
            this.lblLAN1 = new System.Windows.Forms.Label();
            this.pnLAN1Ingress = new System.Windows.Forms.Panel();
            this.m_IngressVLANPriorityLAN1 = new WmuxCommonCS.NumericalTextBox();
            this.m_IngressVLANIdLAN1 = new WmuxCommonCS.NumericalTextBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lblIngressMode = new System.Windows.Forms.Label();
            this.pnLAN2Ingress = new System.Windows.Forms.Panel();
            this.m_IngressVLANPriorityLAN2 = new WmuxCommonCS.NumericalTextBox();
            this.m_IngressVLANIdLAN2 = new WmuxCommonCS.NumericalTextBox();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.clNotify = new WmuxCommonCS.CLabelNotify(this.components);
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.grProvider.SuspendLayout();
            this.m_tablePanel.SuspendLayout();
            this.pnLAN1Egress.SuspendLayout();
            this.pnLAN2Egress.SuspendLayout();
            this.pnSFPEgress.SuspendLayout();
            this.pnSFPIngress.SuspendLayout();
            this.pnSFP.SuspendLayout();
            this.panel3.SuspendLayout();
            this.pnLAN2.SuspendLayout();
            this.pnLAN1.SuspendLayout();
            this.pnLAN1Ingress.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnLAN2Ingress.SuspendLayout();
            this.panelBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // lblVLANPriorityLAN2
            // 
            this.lblVLANPriorityLAN2.AutoSize = true;
            this.lblVLANPriorityLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANPriorityLAN2.Location = new System.Drawing.Point(26, 93);
            this.lblVLANPriorityLAN2.Name = "lblVLANPriorityLAN2";
            this.lblVLANPriorityLAN2.Size = new System.Drawing.Size(72, 13);
            this.lblVLANPriorityLAN2.TabIndex = 11;
            this.lblVLANPriorityLAN2.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
            this.lblVLANPriorityLAN2.Text = "VLAN Priority:";
            // 
            // lblVLANIdLAN2
            // 
            this.lblVLANIdLAN2.AutoSize = true;
            this.lblVLANIdLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANIdLAN2.Location = new System.Drawing.Point(26, 67);
            this.lblVLANIdLAN2.Name = "lblVLANIdLAN2";
            this.lblVLANIdLAN2.Size = new System.Drawing.Size(52, 13);
            this.lblVLANIdLAN2.TabIndex = 9;
            this.lblVLANIdLAN2.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVLANIdLAN2.Text = "VLAN ID:";
            // 
            // cbIngressLAN2
            // 
            this.cbIngressLAN2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbIngressLAN2.FormattingEnabled = true;
            this.cbIngressLAN2.Location = new System.Drawing.Point(29, 13);
            this.cbIngressLAN2.Name = "cbIngressLAN2";
            this.cbIngressLAN2.Size = new System.Drawing.Size(189, 21);
            this.cbIngressLAN2.TabIndex = 13;
            // 
            // cbEgressLAN2
            // 
            this.cbEgressLAN2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbEgressLAN2.FormattingEnabled = true;
            this.cbEgressLAN2.Location = new System.Drawing.Point(20, 13);
            this.cbEgressLAN2.Name = "cbEgressLAN2";
            this.cbEgressLAN2.Size = new System.Drawing.Size(274, 21);
            this.cbEgressLAN2.TabIndex = 16;
            // 
            // lblProviderPriority
            // 
            this.lblProviderPriority.AutoSize = true;
            this.lblProviderPriority.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblProviderPriority.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblProviderPriority.Location = new System.Drawing.Point(149, 33);
            this.lblProviderPriority.Name = "lblProviderPriority";
            this.lblProviderPriority.Size = new System.Drawing.Size(72, 13);
            this.lblProviderPriority.TabIndex = 11;
            this.lblProviderPriority.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
            this.lblProviderPriority.Text = "VLAN Priority:";
            // 
            // lblProviderId
            // 
            this.lblProviderId.AutoSize = true;
            this.lblProviderId.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblProviderId.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblProviderId.Location = new System.Drawing.Point(9, 33);
            this.lblProviderId.Name = "lblProviderId";
            this.lblProviderId.Size = new System.Drawing.Size(52, 13);
            this.lblProviderId.TabIndex = 9;
            this.lblProviderId.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblProviderId.Text = "VLAN ID:";
            // 
            // lblVLANIdLAN1
            // 
            this.lblVLANIdLAN1.AutoSize = true;
            this.lblVLANIdLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANIdLAN1.Location = new System.Drawing.Point(26, 63);
            this.lblVLANIdLAN1.Name = "lblVLANIdLAN1";
            this.lblVLANIdLAN1.Size = new System.Drawing.Size(52, 13);
            this.lblVLANIdLAN1.TabIndex = 9;
            this.lblVLANIdLAN1.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVLANIdLAN1.Text = "VLAN ID:";
            // 
            // lblVLANPriorityLAN1
            // 
            this.lblVLANPriorityLAN1.AutoSize = true;
            this.lblVLANPriorityLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANPriorityLAN1.Location = new System.Drawing.Point(26, 86);
            this.lblVLANPriorityLAN1.Name = "lblVLANPriorityLAN1";
            this.lblVLANPriorityLAN1.Size = new System.Drawing.Size(72, 13);
            this.lblVLANPriorityLAN1.TabIndex = 11;
            this.lblVLANPriorityLAN1.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
            this.lblVLANPriorityLAN1.Text = "VLAN Priority:";
            // 
            // cbIngressLAN1
            // 
            this.cbIngressLAN1.DisplayMember = "IngressLAN1";
            this.cbIngressLAN1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbIngressLAN1.FormattingEnabled = true;
            this.cbIngressLAN1.Location = new System.Drawing.Point(29, 13);
            this.cbIngressLAN1.Name = "cbIngressLAN1";
            this.cbIngressLAN1.Size = new System.Drawing.Size(189, 21);
            this.cbIngressLAN1.TabIndex = 1;
            // 
            // cbEgressLAN1
            // 
            this.cbEgressLAN1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbEgressLAN1.FormattingEnabled = true;
            this.cbEgressLAN1.Location = new System.Drawing.Point(20, 13);
            this.cbEgressLAN1.Name = "cbEgressLAN1";
            this.cbEgressLAN1.Size = new System.Drawing.Size(274, 21);
            this.cbEgressLAN1.TabIndex = 4;
            // 
            // cbEgressSFP
            // 
            this.cbEgressSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbEgressSFP.FormattingEnabled = true;
            this.cbEgressSFP.Location = new System.Drawing.Point(20, 12);
            this.cbEgressSFP.Name = "cbEgressSFP";
            this.cbEgressSFP.Size = new System.Drawing.Size(274, 21);
            this.cbEgressSFP.TabIndex = 28;
            // 
            // lblVLANPrioritySFP
            // 
            this.lblVLANPrioritySFP.AutoSize = true;
            this.lblVLANPrioritySFP.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANPrioritySFP.Location = new System.Drawing.Point(26, 92);
            this.lblVLANPrioritySFP.Name = "lblVLANPrioritySFP";
            this.lblVLANPrioritySFP.Size = new System.Drawing.Size(72, 13);
            this.lblVLANPrioritySFP.TabIndex = 11;
            this.lblVLANPrioritySFP.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
            this.lblVLANPrioritySFP.Text = "VLAN Priority:";
            // 
            // lblVLANIdSFP
            // 
            this.lblVLANIdSFP.AutoSize = true;
            this.lblVLANIdSFP.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANIdSFP.Location = new System.Drawing.Point(26, 63);
            this.lblVLANIdSFP.Name = "lblVLANIdSFP";
            this.lblVLANIdSFP.Size = new System.Drawing.Size(52, 13);
            this.lblVLANIdSFP.TabIndex = 9;
            this.lblVLANIdSFP.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVLANIdSFP.Text = "VLAN ID:";
            // 
            // cbIngressSFP
            // 
            this.cbIngressSFP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbIngressSFP.FormattingEnabled = true;
            this.cbIngressSFP.Location = new System.Drawing.Point(29, 12);
            this.cbIngressSFP.Name = "cbIngressSFP";
            this.cbIngressSFP.Size = new System.Drawing.Size(189, 21);
            this.cbIngressSFP.TabIndex = 25;
            // 
            // grProvider
            // 
            this.grProvider.Controls.Add(this.lblProviderPriority);
            this.grProvider.Controls.Add(this.lblProviderId);
            this.grProvider.Controls.Add(this.m_providerId);
            this.grProvider.Controls.Add(this.m_providerPriority);
            this.grProvider.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.grProvider.Location = new System.Drawing.Point(308, 40);
            this.grProvider.Name = "grProvider";
            this.grProvider.Size = new System.Drawing.Size(309, 66);
            this.grProvider.TabIndex = 19;
            this.grProvider.TabStop = false;
            this.grProvider.Tag = "VLANProviderparameters";
            this.grProvider.Text = "Provider parameters";
            // 
            // m_providerId
            // 
            this.m_providerId.FloatingDigits = 1;
            this.m_providerId.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.m_providerId.Location = new System.Drawing.Point(65, 29);
            this.m_providerId.MaxLength = 4;
            this.m_providerId.Name = "m_providerId";
            this.m_providerId.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_providerId.Size = new System.Drawing.Size(64, 20);
            this.m_providerId.TabIndex = 37;
            this.m_providerId.Text = "0";
            this.m_providerId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_providerId.Value = 0D;
            this.m_providerId.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_providerPriority
            // 
            this.m_providerPriority.FloatingDigits = 1;
            this.m_providerPriority.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.m_providerPriority.Location = new System.Drawing.Point(224, 29);
            this.m_providerPriority.MaxLength = 1;
            this.m_providerPriority.Name = "m_providerPriority";
            this.m_providerPriority.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_providerPriority.Size = new System.Drawing.Size(64, 20);
            this.m_providerPriority.TabIndex = 38;
            this.m_providerPriority.Text = "0";
            this.m_providerPriority.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_providerPriority.Value = 0D;
            this.m_providerPriority.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
            // 
            // m_tablePanel
            // 
            this.m_tablePanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble;
            this.m_tablePanel.ColumnCount = 3;
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 40F));
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.Controls.Add(this.pnLAN1Egress, 2, 1);
            this.m_tablePanel.Controls.Add(this.pnLAN2Egress, 2, 2);
            this.m_tablePanel.Controls.Add(this.pnSFPEgress, 2, 3);
            this.m_tablePanel.Controls.Add(this.pnSFPIngress, 1, 3);
            this.m_tablePanel.Controls.Add(this.pnSFP, 0, 3);
            this.m_tablePanel.Controls.Add(this.panel3, 2, 0);
            this.m_tablePanel.Controls.Add(this.pnLAN2, 0, 2);
            this.m_tablePanel.Controls.Add(this.pnLAN1, 0, 1);
            this.m_tablePanel.Controls.Add(this.pnLAN1Ingress, 1, 1);
            this.m_tablePanel.Controls.Add(this.panel2, 1, 0);
            this.m_tablePanel.Controls.Add(this.pnLAN2Ingress, 1, 2);
            this.m_tablePanel.Location = new System.Drawing.Point(3, 12);
            this.m_tablePanel.Name = "m_tablePanel";
            this.m_tablePanel.RowCount = 4;
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.Size = new System.Drawing.Size(632, 415);
            this.m_tablePanel.TabIndex = 41;
            // 
            // pnLAN1Egress
            // 
            this.pnLAN1Egress.Controls.Add(this.lblVIDsEgressLAN1);
            this.pnLAN1Egress.Controls.Add(this.cbEgressLAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID1LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID2LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID3LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID4LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID5LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID6LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID7LAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVID8LAN1);
            this.pnLAN1Egress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN1Egress.Location = new System.Drawing.Point(302, 34);
            this.pnLAN1Egress.Name = "pnLAN1Egress";
            this.pnLAN1Egress.Size = new System.Drawing.Size(324, 119);
            this.pnLAN1Egress.TabIndex = 13;
            // 
            // lblVIDsEgressLAN1
            // 
            this.lblVIDsEgressLAN1.AutoSize = true;
            this.lblVIDsEgressLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVIDsEgressLAN1.Location = new System.Drawing.Point(21, 42);
            this.lblVIDsEgressLAN1.Name = "lblVIDsEgressLAN1";
            this.lblVIDsEgressLAN1.Size = new System.Drawing.Size(57, 13);
            this.lblVIDsEgressLAN1.TabIndex = 12;
            this.lblVIDsEgressLAN1.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVIDsEgressLAN1.Text = "VLAN IDs:";
            // 
            // m_EgressVID1LAN1
            // 
            this.m_EgressVID1LAN1.AcceptsReturn = true;
            this.m_EgressVID1LAN1.FloatingDigits = 1;
            this.m_EgressVID1LAN1.Location = new System.Drawing.Point(20, 60);
            this.m_EgressVID1LAN1.MaxLength = 4;
            this.m_EgressVID1LAN1.Name = "m_EgressVID1LAN1";
            this.m_EgressVID1LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID1LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID1LAN1.TabIndex = 5;
            this.m_EgressVID1LAN1.Text = "0";
            this.m_EgressVID1LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID1LAN1.Value = 0D;
            this.m_EgressVID1LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID2LAN1
            // 
            this.m_EgressVID2LAN1.AcceptsReturn = true;
            this.m_EgressVID2LAN1.FloatingDigits = 1;
            this.m_EgressVID2LAN1.Location = new System.Drawing.Point(90, 60);
            this.m_EgressVID2LAN1.MaxLength = 4;
            this.m_EgressVID2LAN1.Name = "m_EgressVID2LAN1";
            this.m_EgressVID2LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID2LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID2LAN1.TabIndex = 6;
            this.m_EgressVID2LAN1.Text = "0";
            this.m_EgressVID2LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID2LAN1.Value = 0D;
            this.m_EgressVID2LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID3LAN1
            // 
            this.m_EgressVID3LAN1.AcceptsReturn = true;
            this.m_EgressVID3LAN1.FloatingDigits = 1;
            this.m_EgressVID3LAN1.Location = new System.Drawing.Point(160, 60);
            this.m_EgressVID3LAN1.MaxLength = 4;
            this.m_EgressVID3LAN1.Name = "m_EgressVID3LAN1";
            this.m_EgressVID3LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID3LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID3LAN1.TabIndex = 7;
            this.m_EgressVID3LAN1.Text = "0";
            this.m_EgressVID3LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID3LAN1.Value = 0D;
            this.m_EgressVID3LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID4LAN1
            // 
            this.m_EgressVID4LAN1.AcceptsReturn = true;
            this.m_EgressVID4LAN1.FloatingDigits = 1;
            this.m_EgressVID4LAN1.Location = new System.Drawing.Point(230, 60);
            this.m_EgressVID4LAN1.MaxLength = 4;
            this.m_EgressVID4LAN1.Name = "m_EgressVID4LAN1";
            this.m_EgressVID4LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID4LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID4LAN1.TabIndex = 8;
            this.m_EgressVID4LAN1.Text = "0";
            this.m_EgressVID4LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID4LAN1.Value = 0D;
            this.m_EgressVID4LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID5LAN1
            // 
            this.m_EgressVID5LAN1.AcceptsReturn = true;
            this.m_EgressVID5LAN1.FloatingDigits = 1;
            this.m_EgressVID5LAN1.Location = new System.Drawing.Point(20, 86);
            this.m_EgressVID5LAN1.MaxLength = 4;
            this.m_EgressVID5LAN1.Name = "m_EgressVID5LAN1";
            this.m_EgressVID5LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID5LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID5LAN1.TabIndex = 9;
            this.m_EgressVID5LAN1.Text = "0";
            this.m_EgressVID5LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID5LAN1.Value = 0D;
            this.m_EgressVID5LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID6LAN1
            // 
            this.m_EgressVID6LAN1.AcceptsReturn = true;
            this.m_EgressVID6LAN1.FloatingDigits = 1;
            this.m_EgressVID6LAN1.Location = new System.Drawing.Point(90, 86);
            this.m_EgressVID6LAN1.MaxLength = 4;
            this.m_EgressVID6LAN1.Name = "m_EgressVID6LAN1";
            this.m_EgressVID6LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID6LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID6LAN1.TabIndex = 10;
            this.m_EgressVID6LAN1.Text = "0";
            this.m_EgressVID6LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID6LAN1.Value = 0D;
            this.m_EgressVID6LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID7LAN1
            // 
            this.m_EgressVID7LAN1.AcceptsReturn = true;
            this.m_EgressVID7LAN1.FloatingDigits = 1;
            this.m_EgressVID7LAN1.Location = new System.Drawing.Point(160, 86);
            this.m_EgressVID7LAN1.MaxLength = 4;
            this.m_EgressVID7LAN1.Name = "m_EgressVID7LAN1";
            this.m_EgressVID7LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID7LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID7LAN1.TabIndex = 11;
            this.m_EgressVID7LAN1.Text = "0";
            this.m_EgressVID7LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID7LAN1.Value = 0D;
            this.m_EgressVID7LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID8LAN1
            // 
            this.m_EgressVID8LAN1.AcceptsReturn = true;
            this.m_EgressVID8LAN1.FloatingDigits = 1;
            this.m_EgressVID8LAN1.Location = new System.Drawing.Point(230, 86);
            this.m_EgressVID8LAN1.MaxLength = 4;
            this.m_EgressVID8LAN1.Name = "m_EgressVID8LAN1";
            this.m_EgressVID8LAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID8LAN1.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID8LAN1.TabIndex = 12;
            this.m_EgressVID8LAN1.Text = "0";
            this.m_EgressVID8LAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID8LAN1.Value = 0D;
            this.m_EgressVID8LAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // pnLAN2Egress
            // 
            this.pnLAN2Egress.Controls.Add(this.lblVIDsEgressLAN2);
            this.pnLAN2Egress.Controls.Add(this.cbEgressLAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID1LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID2LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID3LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID4LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID5LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID6LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID7LAN2);
            this.pnLAN2Egress.Controls.Add(this.m_EgressVID8LAN2);
            this.pnLAN2Egress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN2Egress.Location = new System.Drawing.Point(302, 162);
            this.pnLAN2Egress.Name = "pnLAN2Egress";
            this.pnLAN2Egress.Size = new System.Drawing.Size(324, 119);
            this.pnLAN2Egress.TabIndex = 13;
            // 
            // lblVIDsEgressLAN2
            // 
            this.lblVIDsEgressLAN2.AutoSize = true;
            this.lblVIDsEgressLAN2.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVIDsEgressLAN2.Location = new System.Drawing.Point(21, 45);
            this.lblVIDsEgressLAN2.Name = "lblVIDsEgressLAN2";
            this.lblVIDsEgressLAN2.Size = new System.Drawing.Size(57, 13);
            this.lblVIDsEgressLAN2.TabIndex = 13;
            this.lblVIDsEgressLAN2.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVIDsEgressLAN2.Text = "VLAN IDs:";
            // 
            // m_EgressVID1LAN2
            // 
            this.m_EgressVID1LAN2.FloatingDigits = 1;
            this.m_EgressVID1LAN2.Location = new System.Drawing.Point(20, 64);
            this.m_EgressVID1LAN2.MaxLength = 4;
            this.m_EgressVID1LAN2.Name = "m_EgressVID1LAN2";
            this.m_EgressVID1LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID1LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID1LAN2.TabIndex = 17;
            this.m_EgressVID1LAN2.Text = "0";
            this.m_EgressVID1LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID1LAN2.Value = 0D;
            this.m_EgressVID1LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID2LAN2
            // 
            this.m_EgressVID2LAN2.AcceptsReturn = true;
            this.m_EgressVID2LAN2.FloatingDigits = 1;
            this.m_EgressVID2LAN2.Location = new System.Drawing.Point(90, 64);
            this.m_EgressVID2LAN2.MaxLength = 4;
            this.m_EgressVID2LAN2.Name = "m_EgressVID2LAN2";
            this.m_EgressVID2LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID2LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID2LAN2.TabIndex = 18;
            this.m_EgressVID2LAN2.Text = "0";
            this.m_EgressVID2LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID2LAN2.Value = 0D;
            this.m_EgressVID2LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID3LAN2
            // 
            this.m_EgressVID3LAN2.FloatingDigits = 1;
            this.m_EgressVID3LAN2.Location = new System.Drawing.Point(160, 64);
            this.m_EgressVID3LAN2.MaxLength = 4;
            this.m_EgressVID3LAN2.Name = "m_EgressVID3LAN2";
            this.m_EgressVID3LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID3LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID3LAN2.TabIndex = 19;
            this.m_EgressVID3LAN2.Text = "0";
            this.m_EgressVID3LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID3LAN2.Value = 0D;
            this.m_EgressVID3LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID4LAN2
            // 
            this.m_EgressVID4LAN2.AcceptsReturn = true;
            this.m_EgressVID4LAN2.FloatingDigits = 1;
            this.m_EgressVID4LAN2.Location = new System.Drawing.Point(230, 64);
            this.m_EgressVID4LAN2.MaxLength = 4;
            this.m_EgressVID4LAN2.Name = "m_EgressVID4LAN2";
            this.m_EgressVID4LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID4LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID4LAN2.TabIndex = 20;
            this.m_EgressVID4LAN2.Text = "0";
            this.m_EgressVID4LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID4LAN2.Value = 0D;
            this.m_EgressVID4LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID5LAN2
            // 
            this.m_EgressVID5LAN2.AcceptsReturn = true;
            this.m_EgressVID5LAN2.FloatingDigits = 1;
            this.m_EgressVID5LAN2.Location = new System.Drawing.Point(20, 90);
            this.m_EgressVID5LAN2.MaxLength = 4;
            this.m_EgressVID5LAN2.Name = "m_EgressVID5LAN2";
            this.m_EgressVID5LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID5LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID5LAN2.TabIndex = 21;
            this.m_EgressVID5LAN2.Text = "0";
            this.m_EgressVID5LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID5LAN2.Value = 0D;
            this.m_EgressVID5LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID6LAN2
            // 
            this.m_EgressVID6LAN2.AcceptsReturn = true;
            this.m_EgressVID6LAN2.FloatingDigits = 1;
            this.m_EgressVID6LAN2.Location = new System.Drawing.Point(90, 90);
            this.m_EgressVID6LAN2.MaxLength = 4;
            this.m_EgressVID6LAN2.Name = "m_EgressVID6LAN2";
            this.m_EgressVID6LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID6LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID6LAN2.TabIndex = 22;
            this.m_EgressVID6LAN2.Text = "0";
            this.m_EgressVID6LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID6LAN2.Value = 0D;
            this.m_EgressVID6LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID7LAN2
            // 
            this.m_EgressVID7LAN2.AcceptsReturn = true;
            this.m_EgressVID7LAN2.FloatingDigits = 1;
            this.m_EgressVID7LAN2.Location = new System.Drawing.Point(160, 90);
            this.m_EgressVID7LAN2.MaxLength = 4;
            this.m_EgressVID7LAN2.Name = "m_EgressVID7LAN2";
            this.m_EgressVID7LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID7LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID7LAN2.TabIndex = 23;
            this.m_EgressVID7LAN2.Text = "0";
            this.m_EgressVID7LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID7LAN2.Value = 0D;
            this.m_EgressVID7LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID8LAN2
            // 
            this.m_EgressVID8LAN2.AcceptsReturn = true;
            this.m_EgressVID8LAN2.FloatingDigits = 1;
            this.m_EgressVID8LAN2.Location = new System.Drawing.Point(230, 90);
            this.m_EgressVID8LAN2.MaxLength = 4;
            this.m_EgressVID8LAN2.Name = "m_EgressVID8LAN2";
            this.m_EgressVID8LAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID8LAN2.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID8LAN2.TabIndex = 24;
            this.m_EgressVID8LAN2.Text = "0";
            this.m_EgressVID8LAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID8LAN2.Value = 0D;
            this.m_EgressVID8LAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // pnSFPEgress
            // 
            this.pnSFPEgress.Controls.Add(this.lblVIDsEgressSFP);
            this.pnSFPEgress.Controls.Add(this.cbEgressSFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID1SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID2SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID3SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID4SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID5SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID6SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID7SFP);
            this.pnSFPEgress.Controls.Add(this.m_EgressVID8SFP);
            this.pnSFPEgress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnSFPEgress.Location = new System.Drawing.Point(302, 290);
            this.pnSFPEgress.Name = "pnSFPEgress";
            this.pnSFPEgress.Size = new System.Drawing.Size(324, 119);
            this.pnSFPEgress.TabIndex = 13;
            // 
            // lblVIDsEgressSFP
            // 
            this.lblVIDsEgressSFP.AutoSize = true;
            this.lblVIDsEgressSFP.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVIDsEgressSFP.Location = new System.Drawing.Point(21, 45);
            this.lblVIDsEgressSFP.Name = "lblVIDsEgressSFP";
            this.lblVIDsEgressSFP.Size = new System.Drawing.Size(57, 13);
            this.lblVIDsEgressSFP.TabIndex = 25;
            this.lblVIDsEgressSFP.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVIDsEgressSFP.Text = "VLAN IDs:";
            // 
            // m_EgressVID1SFP
            // 
            this.m_EgressVID1SFP.AcceptsReturn = true;
            this.m_EgressVID1SFP.FloatingDigits = 1;
            this.m_EgressVID1SFP.Location = new System.Drawing.Point(20, 64);
            this.m_EgressVID1SFP.MaxLength = 4;
            this.m_EgressVID1SFP.Name = "m_EgressVID1SFP";
            this.m_EgressVID1SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID1SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID1SFP.TabIndex = 29;
            this.m_EgressVID1SFP.Text = "0";
            this.m_EgressVID1SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID1SFP.Value = 0D;
            this.m_EgressVID1SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID2SFP
            // 
            this.m_EgressVID2SFP.FloatingDigits = 1;
            this.m_EgressVID2SFP.Location = new System.Drawing.Point(90, 64);
            this.m_EgressVID2SFP.MaxLength = 4;
            this.m_EgressVID2SFP.Name = "m_EgressVID2SFP";
            this.m_EgressVID2SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID2SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID2SFP.TabIndex = 30;
            this.m_EgressVID2SFP.Text = "0";
            this.m_EgressVID2SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID2SFP.Value = 0D;
            this.m_EgressVID2SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID3SFP
            // 
            this.m_EgressVID3SFP.AcceptsReturn = true;
            this.m_EgressVID3SFP.FloatingDigits = 1;
            this.m_EgressVID3SFP.Location = new System.Drawing.Point(160, 64);
            this.m_EgressVID3SFP.MaxLength = 4;
            this.m_EgressVID3SFP.Name = "m_EgressVID3SFP";
            this.m_EgressVID3SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID3SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID3SFP.TabIndex = 31;
            this.m_EgressVID3SFP.Text = "0";
            this.m_EgressVID3SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID3SFP.Value = 0D;
            this.m_EgressVID3SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID4SFP
            // 
            this.m_EgressVID4SFP.AcceptsReturn = true;
            this.m_EgressVID4SFP.FloatingDigits = 1;
            this.m_EgressVID4SFP.Location = new System.Drawing.Point(230, 64);
            this.m_EgressVID4SFP.MaxLength = 4;
            this.m_EgressVID4SFP.Name = "m_EgressVID4SFP";
            this.m_EgressVID4SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID4SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID4SFP.TabIndex = 32;
            this.m_EgressVID4SFP.Text = "0";
            this.m_EgressVID4SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID4SFP.Value = 0D;
            this.m_EgressVID4SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID5SFP
            // 
            this.m_EgressVID5SFP.AcceptsReturn = true;
            this.m_EgressVID5SFP.FloatingDigits = 1;
            this.m_EgressVID5SFP.Location = new System.Drawing.Point(20, 90);
            this.m_EgressVID5SFP.MaxLength = 4;
            this.m_EgressVID5SFP.Name = "m_EgressVID5SFP";
            this.m_EgressVID5SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID5SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID5SFP.TabIndex = 33;
            this.m_EgressVID5SFP.Text = "0";
            this.m_EgressVID5SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID5SFP.Value = 0D;
            this.m_EgressVID5SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID6SFP
            // 
            this.m_EgressVID6SFP.AcceptsReturn = true;
            this.m_EgressVID6SFP.FloatingDigits = 1;
            this.m_EgressVID6SFP.Location = new System.Drawing.Point(90, 90);
            this.m_EgressVID6SFP.MaxLength = 4;
            this.m_EgressVID6SFP.Name = "m_EgressVID6SFP";
            this.m_EgressVID6SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID6SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID6SFP.TabIndex = 34;
            this.m_EgressVID6SFP.Text = "0";
            this.m_EgressVID6SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID6SFP.Value = 0D;
            this.m_EgressVID6SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID7SFP
            // 
            this.m_EgressVID7SFP.AcceptsReturn = true;
            this.m_EgressVID7SFP.FloatingDigits = 1;
            this.m_EgressVID7SFP.Location = new System.Drawing.Point(160, 90);
            this.m_EgressVID7SFP.MaxLength = 4;
            this.m_EgressVID7SFP.Name = "m_EgressVID7SFP";
            this.m_EgressVID7SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID7SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID7SFP.TabIndex = 35;
            this.m_EgressVID7SFP.Text = "0";
            this.m_EgressVID7SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID7SFP.Value = 0D;
            this.m_EgressVID7SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // m_EgressVID8SFP
            // 
            this.m_EgressVID8SFP.AcceptsReturn = true;
            this.m_EgressVID8SFP.FloatingDigits = 1;
            this.m_EgressVID8SFP.Location = new System.Drawing.Point(230, 90);
            this.m_EgressVID8SFP.MaxLength = 4;
            this.m_EgressVID8SFP.Name = "m_EgressVID8SFP";
            this.m_EgressVID8SFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_EgressVID8SFP.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVID8SFP.TabIndex = 36;
            this.m_EgressVID8SFP.Text = "0";
            this.m_EgressVID8SFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVID8SFP.Value = 0D;
            this.m_EgressVID8SFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // pnSFPIngress
            // 
            this.pnSFPIngress.Controls.Add(this.m_IngressVLANPrioritySFP);
            this.pnSFPIngress.Controls.Add(this.cbIngressSFP);
            this.pnSFPIngress.Controls.Add(this.lblVLANPrioritySFP);
            this.pnSFPIngress.Controls.Add(this.lblVLANIdSFP);
            this.pnSFPIngress.Controls.Add(this.m_IngressVLANIdSFP);
            this.pnSFPIngress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnSFPIngress.Location = new System.Drawing.Point(49, 290);
            this.pnSFPIngress.Name = "pnSFPIngress";
            this.pnSFPIngress.Size = new System.Drawing.Size(244, 119);
            this.pnSFPIngress.TabIndex = 13;
            // 
            // m_IngressVLANPrioritySFP
            // 
            this.m_IngressVLANPrioritySFP.FloatingDigits = 1;
            this.m_IngressVLANPrioritySFP.Location = new System.Drawing.Point(154, 89);
            this.m_IngressVLANPrioritySFP.MaxLength = 1;
            this.m_IngressVLANPrioritySFP.Name = "m_IngressVLANPrioritySFP";
            this.m_IngressVLANPrioritySFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANPrioritySFP.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANPrioritySFP.TabIndex = 27;
            this.m_IngressVLANPrioritySFP.Text = "0";
            this.m_IngressVLANPrioritySFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANPrioritySFP.Value = 0D;
            this.m_IngressVLANPrioritySFP.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
            // 
            // m_IngressVLANIdSFP
            // 
            this.m_IngressVLANIdSFP.FloatingDigits = 1;
            this.m_IngressVLANIdSFP.Location = new System.Drawing.Point(154, 63);
            this.m_IngressVLANIdSFP.MaxLength = 4;
            this.m_IngressVLANIdSFP.Name = "m_IngressVLANIdSFP";
            this.m_IngressVLANIdSFP.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANIdSFP.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANIdSFP.TabIndex = 26;
            this.m_IngressVLANIdSFP.Text = "0";
            this.m_IngressVLANIdSFP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANIdSFP.Value = 0D;
            this.m_IngressVLANIdSFP.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // pnSFP
            // 
            this.pnSFP.Controls.Add(this.lblSFP);
            this.pnSFP.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnSFP.Location = new System.Drawing.Point(6, 290);
            this.pnSFP.Name = "pnSFP";
            this.pnSFP.Size = new System.Drawing.Size(34, 119);
            this.pnSFP.TabIndex = 6;
            // 
            // lblSFP
            // 
            this.lblSFP.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblSFP.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblSFP.ForeColor = System.Drawing.Color.Blue;
            this.lblSFP.Location = new System.Drawing.Point(0, 0);
            this.lblSFP.Name = "lblSFP";
            this.lblSFP.Size = new System.Drawing.Size(34, 119);
            this.lblSFP.TabIndex = 1;
            this.lblSFP.Tag = "VLANSFPLabel";
            this.lblSFP.Text = "SFP";
            this.lblSFP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.lblEgressMode);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(302, 6);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(324, 19);
            this.panel3.TabIndex = 3;
            // 
            // lblEgressMode
            // 
            this.lblEgressMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblEgressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblEgressMode.ForeColor = System.Drawing.Color.Blue;
            this.lblEgressMode.Location = new System.Drawing.Point(0, 0);
            this.lblEgressMode.Name = "lblEgressMode";
            this.lblEgressMode.Size = new System.Drawing.Size(324, 19);
            this.lblEgressMode.TabIndex = 1;
            this.lblEgressMode.Tag = "VLANEgressMode";
            this.lblEgressMode.Text = "Egress Mode";
            this.lblEgressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnLAN2
            // 
            this.pnLAN2.Controls.Add(this.lblLAN2);
            this.pnLAN2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN2.Location = new System.Drawing.Point(6, 162);
            this.pnLAN2.Name = "pnLAN2";
            this.pnLAN2.Size = new System.Drawing.Size(34, 119);
            this.pnLAN2.TabIndex = 6;
            // 
            // lblLAN2
            // 
            this.lblLAN2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblLAN2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblLAN2.ForeColor = System.Drawing.Color.Blue;
            this.lblLAN2.Location = new System.Drawing.Point(0, 0);
            this.lblLAN2.Name = "lblLAN2";
            this.lblLAN2.Size = new System.Drawing.Size(34, 119);
            this.lblLAN2.TabIndex = 1;
            this.lblLAN2.Tag = "VLANLAN2Label";
            this.lblLAN2.Text = "LAN2";
            this.lblLAN2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnLAN1
            // 
            this.pnLAN1.Controls.Add(this.lblLAN1);
            this.pnLAN1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN1.Location = new System.Drawing.Point(6, 34);
            this.pnLAN1.Name = "pnLAN1";
            this.pnLAN1.Size = new System.Drawing.Size(34, 119);
            this.pnLAN1.TabIndex = 5;
            // 
            // lblLAN1
            // 
            this.lblLAN1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblLAN1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblLAN1.ForeColor = System.Drawing.Color.Blue;
            this.lblLAN1.Location = new System.Drawing.Point(0, 0);
            this.lblLAN1.Name = "lblLAN1";
            this.lblLAN1.Size = new System.Drawing.Size(34, 119);
            this.lblLAN1.TabIndex = 1;
            this.lblLAN1.Tag = "VLANLAN1Label";
            this.lblLAN1.Text = "LAN1";
            this.lblLAN1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnLAN1Ingress
            // 
            this.pnLAN1Ingress.Controls.Add(this.lblVLANPriorityLAN1);
            this.pnLAN1Ingress.Controls.Add(this.lblVLANIdLAN1);
            this.pnLAN1Ingress.Controls.Add(this.m_IngressVLANPriorityLAN1);
            this.pnLAN1Ingress.Controls.Add(this.cbIngressLAN1);
            this.pnLAN1Ingress.Controls.Add(this.m_IngressVLANIdLAN1);
            this.pnLAN1Ingress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN1Ingress.Location = new System.Drawing.Point(49, 34);
            this.pnLAN1Ingress.Name = "pnLAN1Ingress";
            this.pnLAN1Ingress.Size = new System.Drawing.Size(244, 119);
            this.pnLAN1Ingress.TabIndex = 0;
            // 
            // m_IngressVLANPriorityLAN1
            // 
            this.m_IngressVLANPriorityLAN1.FloatingDigits = 1;
            this.m_IngressVLANPriorityLAN1.Location = new System.Drawing.Point(154, 86);
            this.m_IngressVLANPriorityLAN1.MaxLength = 1;
            this.m_IngressVLANPriorityLAN1.Name = "m_IngressVLANPriorityLAN1";
            this.m_IngressVLANPriorityLAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANPriorityLAN1.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANPriorityLAN1.TabIndex = 3;
            this.m_IngressVLANPriorityLAN1.Text = "0";
            this.m_IngressVLANPriorityLAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANPriorityLAN1.Value = 0D;
            this.m_IngressVLANPriorityLAN1.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
            // 
            // m_IngressVLANIdLAN1
            // 
            this.m_IngressVLANIdLAN1.FloatingDigits = 1;
            this.m_IngressVLANIdLAN1.Location = new System.Drawing.Point(154, 60);
            this.m_IngressVLANIdLAN1.MaxLength = 4;
            this.m_IngressVLANIdLAN1.Name = "m_IngressVLANIdLAN1";
            this.m_IngressVLANIdLAN1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANIdLAN1.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANIdLAN1.TabIndex = 2;
            this.m_IngressVLANIdLAN1.Text = "0";
            this.m_IngressVLANIdLAN1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANIdLAN1.Value = 0D;
            this.m_IngressVLANIdLAN1.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lblIngressMode);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(49, 6);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(244, 19);
            this.panel2.TabIndex = 2;
            // 
            // lblIngressMode
            // 
            this.lblIngressMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblIngressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblIngressMode.ForeColor = System.Drawing.Color.Blue;
            this.lblIngressMode.Location = new System.Drawing.Point(0, 0);
            this.lblIngressMode.Name = "lblIngressMode";
            this.lblIngressMode.Size = new System.Drawing.Size(244, 19);
            this.lblIngressMode.TabIndex = 1;
            this.lblIngressMode.Tag = "VLANIngressMode";
            this.lblIngressMode.Text = "Ingress Mode";
            this.lblIngressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnLAN2Ingress
            // 
            this.pnLAN2Ingress.Controls.Add(this.m_IngressVLANPriorityLAN2);
            this.pnLAN2Ingress.Controls.Add(this.lblVLANIdLAN2);
            this.pnLAN2Ingress.Controls.Add(this.m_IngressVLANIdLAN2);
            this.pnLAN2Ingress.Controls.Add(this.lblVLANPriorityLAN2);
            this.pnLAN2Ingress.Controls.Add(this.cbIngressLAN2);
            this.pnLAN2Ingress.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnLAN2Ingress.Location = new System.Drawing.Point(49, 162);
            this.pnLAN2Ingress.Name = "pnLAN2Ingress";
            this.pnLAN2Ingress.Size = new System.Drawing.Size(244, 119);
            this.pnLAN2Ingress.TabIndex = 12;
            // 
            // m_IngressVLANPriorityLAN2
            // 
            this.m_IngressVLANPriorityLAN2.FloatingDigits = 1;
            this.m_IngressVLANPriorityLAN2.Location = new System.Drawing.Point(154, 90);
            this.m_IngressVLANPriorityLAN2.MaxLength = 1;
            this.m_IngressVLANPriorityLAN2.Name = "m_IngressVLANPriorityLAN2";
            this.m_IngressVLANPriorityLAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANPriorityLAN2.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANPriorityLAN2.TabIndex = 15;
            this.m_IngressVLANPriorityLAN2.Text = "0";
            this.m_IngressVLANPriorityLAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANPriorityLAN2.Value = 0D;
            this.m_IngressVLANPriorityLAN2.ValueChanged += new System.EventHandler(this.VLANPriority_ValueChanged);
            // 
            // m_IngressVLANIdLAN2
            // 
            this.m_IngressVLANIdLAN2.FloatingDigits = 1;
            this.m_IngressVLANIdLAN2.Location = new System.Drawing.Point(154, 64);
            this.m_IngressVLANIdLAN2.MaxLength = 4;
            this.m_IngressVLANIdLAN2.Name = "m_IngressVLANIdLAN2";
            this.m_IngressVLANIdLAN2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.m_IngressVLANIdLAN2.Size = new System.Drawing.Size(64, 20);
            this.m_IngressVLANIdLAN2.TabIndex = 14;
            this.m_IngressVLANIdLAN2.Text = "0";
            this.m_IngressVLANIdLAN2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_IngressVLANIdLAN2.Value = 0D;
            this.m_IngressVLANIdLAN2.ValueChanged += new System.EventHandler(this.VLANId_ValueChanged);
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.clNotify);
            this.panelBottom.Controls.Add(this.grProvider);
            this.panelBottom.Location = new System.Drawing.Point(0, 433);
            this.panelBottom.Name = "panelBottom";
            this.panelBottom.Size = new System.Drawing.Size(635, 120);
            this.panelBottom.TabIndex = 42;
            // 
            // clNotify
            // 
            this.clNotify.AutoSize = true;
            this.clNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.clNotify.Image = ((System.Drawing.Image)(resources.GetObject("clNotify.Image")));
            this.clNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.clNotify.Location = new System.Drawing.Point(322, 15);
            this.clNotify.Name = "clNotify";
            this.clNotify.Size = new System.Drawing.Size(121, 13);
            this.clNotify.TabIndex = 41;
            this.clNotify.Text = "                                      ";
            this.clNotify.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.clNotify.TooltipText = "";
            // 
            // errorProvider1
            // 
            this.errorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            // 
            // ctlVlanTagConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelBottom);
            this.Controls.Add(this.m_tablePanel);
            this.Name = "ctlVlanTagConfig";
            this.Size = new System.Drawing.Size(635, 553);
            this.grProvider.ResumeLayout(false);
            this.grProvider.PerformLayout();
            this.m_tablePanel.ResumeLayout(false);
            this.pnLAN1Egress.ResumeLayout(false);
            this.pnLAN1Egress.PerformLayout();
            this.pnLAN2Egress.ResumeLayout(false);
            this.pnLAN2Egress.PerformLayout();
            this.pnSFPEgress.ResumeLayout(false);
            this.pnSFPEgress.PerformLayout();
            this.pnSFPIngress.ResumeLayout(false);
            this.pnSFPIngress.PerformLayout();
            this.pnSFP.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.pnLAN2.ResumeLayout(false);
            this.pnLAN1.ResumeLayout(false);
            this.pnLAN1Ingress.ResumeLayout(false);
            this.pnLAN1Ingress.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.pnLAN2Ingress.ResumeLayout(false);
            this.pnLAN2Ingress.PerformLayout();
            this.panelBottom.ResumeLayout(false);
            this.panelBottom.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private WmuxCommonCS.NumericalTextBox m_IngressVLANPriorityLAN2;
        internal System.Windows.Forms.Label lblVLANPriorityLAN2;
        private WmuxCommonCS.NumericalTextBox m_IngressVLANIdLAN2;
        internal System.Windows.Forms.Label lblVLANIdLAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID1LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID2LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID5LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID6LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID3LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID4LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID7LAN2;
        private WmuxCommonCS.NumericalTextBox m_EgressVID8LAN2;
        private WmuxCommonCS.NumericalTextBox m_providerPriority;
        internal System.Windows.Forms.Label lblProviderPriority;
        private WmuxCommonCS.NumericalTextBox m_providerId;
        internal System.Windows.Forms.Label lblProviderId;
        private WmuxCommonCS.NumericalTextBox m_IngressVLANPriorityLAN1;
        internal System.Windows.Forms.Label lblVLANPriorityLAN1;
        internal System.Windows.Forms.Label lblVLANIdLAN1;
        private WmuxCommonCS.NumericalTextBox m_IngressVLANIdLAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID1LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID2LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID8LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID5LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID7LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID4LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID6LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID3LAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVID1SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID2SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID8SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID5SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID7SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID4SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID6SFP;
        private WmuxCommonCS.NumericalTextBox m_EgressVID3SFP;
        private WmuxCommonCS.NumericalTextBox m_IngressVLANPrioritySFP;
        internal System.Windows.Forms.Label lblVLANPrioritySFP;
        internal System.Windows.Forms.Label lblVLANIdSFP;
        private WmuxCommonCS.NumericalTextBox m_IngressVLANIdSFP;
        private System.Windows.Forms.GroupBox grProvider;
        private System.Windows.Forms.ComboBox cbIngressLAN2;
        private System.Windows.Forms.ComboBox cbEgressLAN2;
        private System.Windows.Forms.ComboBox cbIngressLAN1;
        private System.Windows.Forms.ComboBox cbEgressLAN1;
        private System.Windows.Forms.ComboBox cbEgressSFP;
        private System.Windows.Forms.ComboBox cbIngressSFP;
        private System.Windows.Forms.TableLayoutPanel m_tablePanel;
        private System.Windows.Forms.Panel pnLAN1Ingress;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label lblIngressMode;
        private System.Windows.Forms.Panel pnSFP;
        private System.Windows.Forms.Label lblSFP;
        private System.Windows.Forms.Panel pnLAN2;
        private System.Windows.Forms.Label lblLAN2;
        private System.Windows.Forms.Panel pnLAN1;
        private System.Windows.Forms.Label lblLAN1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Label lblEgressMode;
        private System.Windows.Forms.Panel pnLAN1Egress;
        private System.Windows.Forms.Panel pnLAN2Egress;
        private System.Windows.Forms.Panel pnSFPEgress;
        private System.Windows.Forms.Panel pnSFPIngress;
        private System.Windows.Forms.Panel pnLAN2Ingress;
        internal System.Windows.Forms.Label lblVIDsEgressLAN1;
        internal System.Windows.Forms.Label lblVIDsEgressLAN2;
        internal System.Windows.Forms.Label lblVIDsEgressSFP;
        private System.Windows.Forms.Panel panelBottom;
        private WmuxCommonCS.CLabelNotify clNotify;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
