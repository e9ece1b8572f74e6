using WmuxCommonCS;

namespace BraveRo
{
    partial class frmOduVlanConfiguration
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOduVlanConfiguration));
            this.m_tablePanel = new System.Windows.Forms.TableLayoutPanel();
            this.pnLAN1Egress = new System.Windows.Forms.Panel();
            this.lblVLANPriorityLAN1 = new System.Windows.Forms.Label();
            this.cbxEgressPort = new System.Windows.Forms.ComboBox();
            this.lblVLANIdLAN1 = new System.Windows.Forms.Label();
            this.m_EgressVLANId = new WmuxCommonCS.NumericalTextBox();
            this.m_EgressVLANPriority = new WmuxCommonCS.NumericalTextBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.lblEgressMode = new System.Windows.Forms.Label();
            this.pnLAN1Ingress = new System.Windows.Forms.Panel();
            this.lblFilterVlanIds = new System.Windows.Forms.Label();
            this.cbxIngressPort = new System.Windows.Forms.ComboBox();
            this.m_FilterVID1 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID8 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID2 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID7 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID3 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID6 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID4 = new WmuxCommonCS.NumericalTextBox();
            this.m_FilterVID5 = new WmuxCommonCS.NumericalTextBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lblIngressMode = new System.Windows.Forms.Label();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.btCancel = new System.Windows.Forms.Button();
            this.btSave = new System.Windows.Forms.Button();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.lblNotification = new System.Windows.Forms.Label();
            this.clNotify = new WmuxCommonCS.CLabelNotify(this.components);
            this.m_tablePanel.SuspendLayout();
            this.pnLAN1Egress.SuspendLayout();
            this.panel3.SuspendLayout();
            this.pnLAN1Ingress.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.panelBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_tablePanel
            // 
            this.m_tablePanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble;
            this.m_tablePanel.ColumnCount = 2;
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.m_tablePanel.Controls.Add(this.pnLAN1Egress, 1, 1);
            this.m_tablePanel.Controls.Add(this.panel3, 1, 0);
            this.m_tablePanel.Controls.Add(this.pnLAN1Ingress, 0, 1);
            this.m_tablePanel.Controls.Add(this.panel2, 0, 0);
            this.m_tablePanel.Location = new System.Drawing.Point(3, 12);
            this.m_tablePanel.Name = "m_tablePanel";
            this.m_tablePanel.RowCount = 2;
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25F));
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.Size = new System.Drawing.Size(572, 174);
            this.m_tablePanel.TabIndex = 41;
            // 
            // pnLAN1Egress
            // 
            this.pnLAN1Egress.Controls.Add(this.lblVLANPriorityLAN1);
            this.pnLAN1Egress.Controls.Add(this.cbxEgressPort);
            this.pnLAN1Egress.Controls.Add(this.lblVLANIdLAN1);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVLANId);
            this.pnLAN1Egress.Controls.Add(this.m_EgressVLANPriority);
            this.pnLAN1Egress.Location = new System.Drawing.Point(336, 34);
            this.pnLAN1Egress.Name = "pnLAN1Egress";
            this.pnLAN1Egress.Size = new System.Drawing.Size(230, 134);
            this.pnLAN1Egress.TabIndex = 13;
            // 
            // lblVLANPriorityLAN1
            // 
            this.lblVLANPriorityLAN1.AutoSize = true;
            this.lblVLANPriorityLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANPriorityLAN1.Location = new System.Drawing.Point(16, 90);
            this.lblVLANPriorityLAN1.Name = "lblVLANPriorityLAN1";
            this.lblVLANPriorityLAN1.Size = new System.Drawing.Size(72, 13);
            this.lblVLANPriorityLAN1.TabIndex = 11;
            this.lblVLANPriorityLAN1.Tag = "frmCnfgMilRTTxt_lblVLANPriority";
            this.lblVLANPriorityLAN1.Text = "VLAN Priority:";
            // 
            // cbxEgressPort
            // 
            this.cbxEgressPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxEgressPort.FormattingEnabled = true;
            this.cbxEgressPort.Location = new System.Drawing.Point(19, 10);
            this.cbxEgressPort.Name = "cbxEgressPort";
            this.cbxEgressPort.Size = new System.Drawing.Size(189, 21);
            this.cbxEgressPort.TabIndex = 4;
            this.cbxEgressPort.SelectedIndexChanged += new System.EventHandler(this.cbxEgressPortSelectedIndexChangedHandler);
            // 
            // lblVLANIdLAN1
            // 
            this.lblVLANIdLAN1.AutoSize = true;
            this.lblVLANIdLAN1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblVLANIdLAN1.Location = new System.Drawing.Point(16, 67);
            this.lblVLANIdLAN1.Name = "lblVLANIdLAN1";
            this.lblVLANIdLAN1.Size = new System.Drawing.Size(52, 13);
            this.lblVLANIdLAN1.TabIndex = 9;
            this.lblVLANIdLAN1.Tag = "frmCnfgMilRTTxt_lblVLANId";
            this.lblVLANIdLAN1.Text = "VLAN ID:";
            // 
            // m_EgressVLANId
            // 
            this.m_EgressVLANId.FloatingDigits = 1;
            this.m_EgressVLANId.Location = new System.Drawing.Point(144, 64);
            this.m_EgressVLANId.MaxLength = 4;
            this.m_EgressVLANId.Name = "m_EgressVLANId";
            this.m_EgressVLANId.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_EgressVLANId.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVLANId.TabIndex = 2;
            this.m_EgressVLANId.Text = "0";
            this.m_EgressVLANId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVLANId.Value = 0D;
            this.m_EgressVLANId.ValueChanged += new System.EventHandler(this.VlanIdValueChangedHandler);
            // 
            // m_EgressVLANPriority
            // 
            this.m_EgressVLANPriority.FloatingDigits = 1;
            this.m_EgressVLANPriority.Location = new System.Drawing.Point(144, 90);
            this.m_EgressVLANPriority.MaxLength = 1;
            this.m_EgressVLANPriority.Name = "m_EgressVLANPriority";
            this.m_EgressVLANPriority.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_EgressVLANPriority.Size = new System.Drawing.Size(64, 20);
            this.m_EgressVLANPriority.TabIndex = 3;
            this.m_EgressVLANPriority.Text = "0";
            this.m_EgressVLANPriority.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_EgressVLANPriority.Value = 0D;
            this.m_EgressVLANPriority.ValueChanged += new System.EventHandler(this.VlanPriorityValueChangedHandler);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.lblEgressMode);
            this.panel3.Location = new System.Drawing.Point(336, 6);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(230, 19);
            this.panel3.TabIndex = 3;
            // 
            // lblEgressMode
            // 
            this.lblEgressMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblEgressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblEgressMode.ForeColor = System.Drawing.Color.Blue;
            this.lblEgressMode.Location = new System.Drawing.Point(0, 0);
            this.lblEgressMode.Name = "lblEgressMode";
            this.lblEgressMode.Size = new System.Drawing.Size(230, 19);
            this.lblEgressMode.TabIndex = 1;
            this.lblEgressMode.Tag = "VLANEgressMode";
            this.lblEgressMode.Text = "Egress Mode";
            this.lblEgressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnLAN1Ingress
            // 
            this.pnLAN1Ingress.Controls.Add(this.lblFilterVlanIds);
            this.pnLAN1Ingress.Controls.Add(this.cbxIngressPort);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID1);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID8);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID2);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID7);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID3);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID6);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID4);
            this.pnLAN1Ingress.Controls.Add(this.m_FilterVID5);
            this.pnLAN1Ingress.Location = new System.Drawing.Point(6, 34);
            this.pnLAN1Ingress.Name = "pnLAN1Ingress";
            this.pnLAN1Ingress.Size = new System.Drawing.Size(321, 134);
            this.pnLAN1Ingress.TabIndex = 0;
            // 
            // lblFilterVlanIds
            // 
            this.lblFilterVlanIds.AutoSize = true;
            this.lblFilterVlanIds.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblFilterVlanIds.Location = new System.Drawing.Point(26, 49);
            this.lblFilterVlanIds.Name = "lblFilterVlanIds";
            this.lblFilterVlanIds.Size = new System.Drawing.Size(97, 13);
            this.lblFilterVlanIds.TabIndex = 12;
            this.lblFilterVlanIds.Tag = "VLANUnTagAllowedVIDs";
            this.lblFilterVlanIds.Text = "Allowed VLAN IDs:";
            // 
            // cbxIngressPort
            // 
            this.cbxIngressPort.DisplayMember = "IngressPort";
            this.cbxIngressPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxIngressPort.FormattingEnabled = true;
            this.cbxIngressPort.Location = new System.Drawing.Point(29, 13);
            this.cbxIngressPort.Name = "cbxIngressPort";
            this.cbxIngressPort.Size = new System.Drawing.Size(270, 21);
            this.cbxIngressPort.TabIndex = 1;
            this.cbxIngressPort.SelectedIndexChanged += new System.EventHandler(this.cbxIngressPortSelectedIndexChangedHandler);
            // 
            // m_FilterVID1
            // 
            this.m_FilterVID1.AcceptsReturn = true;
            this.m_FilterVID1.FloatingDigits = 1;
            this.m_FilterVID1.Location = new System.Drawing.Point(25, 67);
            this.m_FilterVID1.MaxLength = 4;
            this.m_FilterVID1.Name = "m_FilterVID1";
            this.m_FilterVID1.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID1.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID1.TabIndex = 5;
            this.m_FilterVID1.Text = "0";
            this.m_FilterVID1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID1.Value = 0D;
            this.m_FilterVID1.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID8
            // 
            this.m_FilterVID8.AcceptsReturn = true;
            this.m_FilterVID8.FloatingDigits = 1;
            this.m_FilterVID8.Location = new System.Drawing.Point(235, 93);
            this.m_FilterVID8.MaxLength = 4;
            this.m_FilterVID8.Name = "m_FilterVID8";
            this.m_FilterVID8.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID8.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID8.TabIndex = 12;
            this.m_FilterVID8.Text = "0";
            this.m_FilterVID8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID8.Value = 0D;
            this.m_FilterVID8.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID2
            // 
            this.m_FilterVID2.AcceptsReturn = true;
            this.m_FilterVID2.FloatingDigits = 1;
            this.m_FilterVID2.Location = new System.Drawing.Point(95, 67);
            this.m_FilterVID2.MaxLength = 4;
            this.m_FilterVID2.Name = "m_FilterVID2";
            this.m_FilterVID2.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID2.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID2.TabIndex = 6;
            this.m_FilterVID2.Text = "0";
            this.m_FilterVID2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID2.Value = 0D;
            this.m_FilterVID2.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID7
            // 
            this.m_FilterVID7.AcceptsReturn = true;
            this.m_FilterVID7.FloatingDigits = 1;
            this.m_FilterVID7.Location = new System.Drawing.Point(165, 93);
            this.m_FilterVID7.MaxLength = 4;
            this.m_FilterVID7.Name = "m_FilterVID7";
            this.m_FilterVID7.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID7.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID7.TabIndex = 11;
            this.m_FilterVID7.Text = "0";
            this.m_FilterVID7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID7.Value = 0D;
            this.m_FilterVID7.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID3
            // 
            this.m_FilterVID3.AcceptsReturn = true;
            this.m_FilterVID3.FloatingDigits = 1;
            this.m_FilterVID3.Location = new System.Drawing.Point(165, 67);
            this.m_FilterVID3.MaxLength = 4;
            this.m_FilterVID3.Name = "m_FilterVID3";
            this.m_FilterVID3.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID3.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID3.TabIndex = 7;
            this.m_FilterVID3.Text = "0";
            this.m_FilterVID3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID3.Value = 0D;
            this.m_FilterVID3.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID6
            // 
            this.m_FilterVID6.AcceptsReturn = true;
            this.m_FilterVID6.FloatingDigits = 1;
            this.m_FilterVID6.Location = new System.Drawing.Point(95, 93);
            this.m_FilterVID6.MaxLength = 4;
            this.m_FilterVID6.Name = "m_FilterVID6";
            this.m_FilterVID6.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID6.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID6.TabIndex = 10;
            this.m_FilterVID6.Text = "0";
            this.m_FilterVID6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID6.Value = 0D;
            this.m_FilterVID6.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID4
            // 
            this.m_FilterVID4.AcceptsReturn = true;
            this.m_FilterVID4.FloatingDigits = 1;
            this.m_FilterVID4.Location = new System.Drawing.Point(235, 67);
            this.m_FilterVID4.MaxLength = 4;
            this.m_FilterVID4.Name = "m_FilterVID4";
            this.m_FilterVID4.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID4.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID4.TabIndex = 8;
            this.m_FilterVID4.Text = "0";
            this.m_FilterVID4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID4.Value = 0D;
            this.m_FilterVID4.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // m_FilterVID5
            // 
            this.m_FilterVID5.AcceptsReturn = true;
            this.m_FilterVID5.FloatingDigits = 1;
            this.m_FilterVID5.Location = new System.Drawing.Point(25, 93);
            this.m_FilterVID5.MaxLength = 4;
            this.m_FilterVID5.Name = "m_FilterVID5";
            this.m_FilterVID5.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.Integer;
            this.m_FilterVID5.Size = new System.Drawing.Size(64, 20);
            this.m_FilterVID5.TabIndex = 9;
            this.m_FilterVID5.Text = "0";
            this.m_FilterVID5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.m_FilterVID5.Value = 0D;
            this.m_FilterVID5.ValueChanged += new System.EventHandler(this.FilterValueChangedHendler);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.lblIngressMode);
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(6, 6);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(321, 19);
            this.panel2.TabIndex = 2;
            // 
            // lblIngressMode
            // 
            this.lblIngressMode.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblIngressMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblIngressMode.ForeColor = System.Drawing.Color.Blue;
            this.lblIngressMode.Location = new System.Drawing.Point(0, 0);
            this.lblIngressMode.Name = "lblIngressMode";
            this.lblIngressMode.Size = new System.Drawing.Size(321, 19);
            this.lblIngressMode.TabIndex = 1;
            this.lblIngressMode.Tag = "VLANIngressMode";
            this.lblIngressMode.Text = "Ingress Mode";
            this.lblIngressMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // btCancel
            // 
            this.btCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Location = new System.Drawing.Point(485, 50);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 40;
            this.btCancel.Text = "&Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            // 
            // btSave
            // 
            this.btSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btSave.Location = new System.Drawing.Point(393, 50);
            this.btSave.Name = "btSave";
            this.btSave.Size = new System.Drawing.Size(75, 23);
            this.btSave.TabIndex = 39;
            this.btSave.Text = "&OK";
            this.btSave.UseVisualStyleBackColor = true;
            this.btSave.Click += new System.EventHandler(this.btSaveClickHandler);
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.lblNotification);
            this.panelBottom.Controls.Add(this.clNotify);
            this.panelBottom.Controls.Add(this.btSave);
            this.panelBottom.Controls.Add(this.btCancel);
            this.panelBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelBottom.Location = new System.Drawing.Point(0, 192);
            this.panelBottom.Name = "panelBottom";
            this.panelBottom.Size = new System.Drawing.Size(578, 86);
            this.panelBottom.TabIndex = 42;
            // 
            // lblNotification
            // 
            this.lblNotification.AutoSize = true;
            this.lblNotification.Location = new System.Drawing.Point(34, 15);
            this.lblNotification.Name = "lblNotification";
            this.lblNotification.Size = new System.Drawing.Size(0, 13);
            this.lblNotification.TabIndex = 43;
            // 
            // clNotify
            // 
            this.clNotify.AutoSize = true;
            this.clNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.clNotify.Image = ((System.Drawing.Image)(resources.GetObject("clNotify.Image")));
            this.clNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.clNotify.Location = new System.Drawing.Point(6, 16);
            this.clNotify.Name = "clNotify";
            this.clNotify.Size = new System.Drawing.Size(226, 13);
            this.clNotify.TabIndex = 42;
            this.clNotify.Text = "                                                                         ";
            this.clNotify.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // frmOduVlanConfiguration
            // 
            this.AcceptButton = this.btSave;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btCancel;
            this.ClientSize = new System.Drawing.Size(578, 278);
            this.Controls.Add(this.panelBottom);
            this.Controls.Add(this.m_tablePanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = false;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmOduVlanConfiguration";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "VLAN Configuration";
            this.m_tablePanel.ResumeLayout(false);
            this.pnLAN1Egress.ResumeLayout(false);
            this.pnLAN1Egress.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.pnLAN1Ingress.ResumeLayout(false);
            this.pnLAN1Ingress.PerformLayout();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.panelBottom.ResumeLayout(false);
            this.panelBottom.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel m_tablePanel;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Panel pnLAN1Egress;
        internal System.Windows.Forms.Label lblVLANPriorityLAN1;
        private System.Windows.Forms.ComboBox cbxEgressPort;
        internal System.Windows.Forms.Label lblVLANIdLAN1;
        private WmuxCommonCS.NumericalTextBox m_EgressVLANId;
        private WmuxCommonCS.NumericalTextBox m_EgressVLANPriority;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Label lblEgressMode;
        private System.Windows.Forms.Panel pnLAN1Ingress;
        internal System.Windows.Forms.Label lblFilterVlanIds;
        private System.Windows.Forms.ComboBox cbxIngressPort;
        private WmuxCommonCS.NumericalTextBox m_FilterVID1;
        private WmuxCommonCS.NumericalTextBox m_FilterVID8;
        private WmuxCommonCS.NumericalTextBox m_FilterVID2;
        private WmuxCommonCS.NumericalTextBox m_FilterVID7;
        private WmuxCommonCS.NumericalTextBox m_FilterVID3;
        private WmuxCommonCS.NumericalTextBox m_FilterVID6;
        private WmuxCommonCS.NumericalTextBox m_FilterVID4;
        private WmuxCommonCS.NumericalTextBox m_FilterVID5;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label lblIngressMode;
        private System.Windows.Forms.Button btSave;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.Panel panelBottom;
        private WmuxCommonCS.CLabelNotify clNotify;
        private System.Windows.Forms.Label lblNotification;
    }
}
