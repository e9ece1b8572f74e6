namespace BraveRo
{
    partial class ctlVlanMembershipConfig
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
            this.components = new System.ComponentModel.Container();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.m_tablePanel = new System.Windows.Forms.TableLayoutPanel();
            this.pnlSfpPortVlanPrior = new System.Windows.Forms.Panel();
            this.lblSfpPortPrior = new System.Windows.Forms.Label();
            this.txtVlanPriorSfpPort = new WmuxCommonCS.NumericalTextBox();
            this.pnlLanTwoVlanPrior = new System.Windows.Forms.Panel();
            this.lblLanTwoPrior = new System.Windows.Forms.Label();
            this.txtVlanPriorLanTwo = new WmuxCommonCS.NumericalTextBox();
            this.pnlLanOneVlanPrior = new System.Windows.Forms.Panel();
            this.lblLanOnePrior = new System.Windows.Forms.Label();
            this.txtVlanPriorLanOne = new WmuxCommonCS.NumericalTextBox();
            this.pnlSfpPortVlanID = new System.Windows.Forms.Panel();
            this.lblSfpPortId = new System.Windows.Forms.Label();
            this.txtVlanIdSfpPort = new WmuxCommonCS.NumericalTextBox();
            this.pnlLanOneVlanID = new System.Windows.Forms.Panel();
            this.lblLanOneId = new System.Windows.Forms.Label();
            this.txtVlanIdLanOne = new WmuxCommonCS.NumericalTextBox();
            this.pnlLanOneAction = new System.Windows.Forms.Panel();
            this.cmbLanOne = new System.Windows.Forms.ComboBox();
            this.pnlSfpPortLabel = new System.Windows.Forms.Panel();
            this.lblSfpPort = new System.Windows.Forms.Label();
            this.pnlLanTwoLabel = new System.Windows.Forms.Panel();
            this.label6 = new System.Windows.Forms.Label();
            this.pnlLanOneLabel = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.pnlLanTwoVlanID = new System.Windows.Forms.Panel();
            this.lblLanTwoId = new System.Windows.Forms.Label();
            this.txtVlanIdLanTwo = new WmuxCommonCS.NumericalTextBox();
            this.pnlLanTwoAction = new System.Windows.Forms.Panel();
            this.cmbLanTwo = new System.Windows.Forms.ComboBox();
            this.pnlSfpPortAction = new System.Windows.Forms.Panel();
            this.cmbSfpPort = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.dataView = new System.Windows.Forms.DataGridView();
            this.clmnVlanId = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.clmnLanOne = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmnLanTwo = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.clmnSfpPort = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.ContextMenuMembership = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.removeItemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.btnAddRange = new System.Windows.Forms.Button();
            this.btnAdd = new System.Windows.Forms.Button();
            this.label11 = new System.Windows.Forms.Label();
            this.lblUntaggedFrame = new System.Windows.Forms.Label();
            this.lblNumOfConfig = new System.Windows.Forms.Label();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.m_tablePanel.SuspendLayout();
            this.pnlSfpPortVlanPrior.SuspendLayout();
            this.pnlLanTwoVlanPrior.SuspendLayout();
            this.pnlLanOneVlanPrior.SuspendLayout();
            this.pnlSfpPortVlanID.SuspendLayout();
            this.pnlLanOneVlanID.SuspendLayout();
            this.pnlLanOneAction.SuspendLayout();
            this.pnlSfpPortLabel.SuspendLayout();
            this.pnlLanTwoLabel.SuspendLayout();
            this.pnlLanOneLabel.SuspendLayout();
            this.pnlLanTwoVlanID.SuspendLayout();
            this.pnlLanTwoAction.SuspendLayout();
            this.pnlSfpPortAction.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataView)).BeginInit();
            this.ContextMenuMembership.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // m_tablePanel
            // 
            this.m_tablePanel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Left | System.Windows.Forms.AnchorStyles.Right)));
            this.m_tablePanel.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.OutsetDouble;
            this.m_tablePanel.ColumnCount = 4;
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_tablePanel.Controls.Add(this.pnlSfpPortVlanPrior, 3, 2);
            this.m_tablePanel.Controls.Add(this.pnlLanTwoVlanPrior, 3, 1);
            this.m_tablePanel.Controls.Add(this.pnlLanOneVlanPrior, 3, 0);
            this.m_tablePanel.Controls.Add(this.pnlSfpPortVlanID, 2, 2);
            this.m_tablePanel.Controls.Add(this.pnlLanOneVlanID, 2, 0);
            this.m_tablePanel.Controls.Add(this.pnlLanOneAction, 1, 0);
            this.m_tablePanel.Controls.Add(this.pnlSfpPortLabel, 0, 2);
            this.m_tablePanel.Controls.Add(this.pnlLanTwoLabel, 0, 1);
            this.m_tablePanel.Controls.Add(this.pnlLanOneLabel, 0, 0);
            this.m_tablePanel.Controls.Add(this.pnlLanTwoVlanID, 2, 1);
            this.m_tablePanel.Controls.Add(this.pnlLanTwoAction, 1, 1);
            this.m_tablePanel.Controls.Add(this.pnlSfpPortAction, 1, 2);
            this.m_tablePanel.Location = new System.Drawing.Point(23, 405);
            this.m_tablePanel.Name = "m_tablePanel";
            this.m_tablePanel.RowCount = 3;
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.m_tablePanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.m_tablePanel.Size = new System.Drawing.Size(582, 135);
            this.m_tablePanel.TabIndex = 42;
            // 
            // pnlSfpPortVlanPrior
            // 
            this.pnlSfpPortVlanPrior.Controls.Add(this.lblSfpPortPrior);
            this.pnlSfpPortVlanPrior.Controls.Add(this.txtVlanPriorSfpPort);
            this.pnlSfpPortVlanPrior.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSfpPortVlanPrior.Location = new System.Drawing.Point(404, 92);
            this.pnlSfpPortVlanPrior.Name = "pnlSfpPortVlanPrior";
            this.pnlSfpPortVlanPrior.Size = new System.Drawing.Size(172, 37);
            this.pnlSfpPortVlanPrior.TabIndex = 35;
            // 
            // lblSfpPortPrior
            // 
            this.lblSfpPortPrior.AutoSize = true;
            this.lblSfpPortPrior.Location = new System.Drawing.Point(5, 11);
            this.lblSfpPortPrior.Name = "lblSfpPortPrior";
            this.lblSfpPortPrior.Size = new System.Drawing.Size(72, 13);
            this.lblSfpPortPrior.TabIndex = 24;
            this.lblSfpPortPrior.Text = "VLAN Priority:";
            // 
            // txtVlanPriorSfpPort
            // 
            this.txtVlanPriorSfpPort.FloatingDigits = 1;
            this.txtVlanPriorSfpPort.Location = new System.Drawing.Point(100, 8);
            this.txtVlanPriorSfpPort.MaxLength = 4;
            this.txtVlanPriorSfpPort.Name = "txtVlanPriorSfpPort";
            this.txtVlanPriorSfpPort.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanPriorSfpPort.Size = new System.Drawing.Size(64, 20);
            this.txtVlanPriorSfpPort.TabIndex = 23;
            this.txtVlanPriorSfpPort.Text = "0";
            this.txtVlanPriorSfpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanPriorSfpPort.Value = 0;
            this.txtVlanPriorSfpPort.ValueChanged += new System.EventHandler(this.VlanPriorityValueChangedHandler);
            // 
            // pnlLanTwoVlanPrior
            // 
            this.pnlLanTwoVlanPrior.Controls.Add(this.lblLanTwoPrior);
            this.pnlLanTwoVlanPrior.Controls.Add(this.txtVlanPriorLanTwo);
            this.pnlLanTwoVlanPrior.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlLanTwoVlanPrior.Location = new System.Drawing.Point(404, 49);
            this.pnlLanTwoVlanPrior.Name = "pnlLanTwoVlanPrior";
            this.pnlLanTwoVlanPrior.Size = new System.Drawing.Size(172, 34);
            this.pnlLanTwoVlanPrior.TabIndex = 34;
            // 
            // lblLanTwoPrior
            // 
            this.lblLanTwoPrior.AutoSize = true;
            this.lblLanTwoPrior.Location = new System.Drawing.Point(5, 11);
            this.lblLanTwoPrior.Name = "lblLanTwoPrior";
            this.lblLanTwoPrior.Size = new System.Drawing.Size(72, 13);
            this.lblLanTwoPrior.TabIndex = 24;
            this.lblLanTwoPrior.Text = "VLAN Priority:";
            // 
            // txtVlanPriorLanTwo
            // 
            this.txtVlanPriorLanTwo.FloatingDigits = 1;
            this.txtVlanPriorLanTwo.Location = new System.Drawing.Point(100, 8);
            this.txtVlanPriorLanTwo.MaxLength = 4;
            this.txtVlanPriorLanTwo.Name = "txtVlanPriorLanTwo";
            this.txtVlanPriorLanTwo.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanPriorLanTwo.Size = new System.Drawing.Size(64, 20);
            this.txtVlanPriorLanTwo.TabIndex = 23;
            this.txtVlanPriorLanTwo.Text = "0";
            this.txtVlanPriorLanTwo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanPriorLanTwo.Value = 0;
            this.txtVlanPriorLanTwo.ValueChanged += new System.EventHandler(this.VlanPriorityValueChangedHandler);
            // 
            // pnlLanOneVlanPrior
            // 
            this.pnlLanOneVlanPrior.Controls.Add(this.lblLanOnePrior);
            this.pnlLanOneVlanPrior.Controls.Add(this.txtVlanPriorLanOne);
            this.pnlLanOneVlanPrior.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlLanOneVlanPrior.Location = new System.Drawing.Point(404, 6);
            this.pnlLanOneVlanPrior.Name = "pnlLanOneVlanPrior";
            this.pnlLanOneVlanPrior.Size = new System.Drawing.Size(172, 34);
            this.pnlLanOneVlanPrior.TabIndex = 33;
            // 
            // lblLanOnePrior
            // 
            this.lblLanOnePrior.AutoSize = true;
            this.lblLanOnePrior.Location = new System.Drawing.Point(5, 11);
            this.lblLanOnePrior.Name = "lblLanOnePrior";
            this.lblLanOnePrior.Size = new System.Drawing.Size(72, 13);
            this.lblLanOnePrior.TabIndex = 24;
            this.lblLanOnePrior.Text = "VLAN Priority:";
            // 
            // txtVlanPriorLanOne
            // 
            this.txtVlanPriorLanOne.FloatingDigits = 1;
            this.txtVlanPriorLanOne.Location = new System.Drawing.Point(100, 8);
            this.txtVlanPriorLanOne.MaxLength = 4;
            this.txtVlanPriorLanOne.Name = "txtVlanPriorLanOne";
            this.txtVlanPriorLanOne.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanPriorLanOne.Size = new System.Drawing.Size(64, 20);
            this.txtVlanPriorLanOne.TabIndex = 23;
            this.txtVlanPriorLanOne.Text = "0";
            this.txtVlanPriorLanOne.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanPriorLanOne.Value = 0;
            this.txtVlanPriorLanOne.ValueChanged += new System.EventHandler(this.VlanPriorityValueChangedHandler);
            // 
            // pnlSfpPortVlanID
            // 
            this.pnlSfpPortVlanID.Controls.Add(this.lblSfpPortId);
            this.pnlSfpPortVlanID.Controls.Add(this.txtVlanIdSfpPort);
            this.pnlSfpPortVlanID.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSfpPortVlanID.Location = new System.Drawing.Point(239, 92);
            this.pnlSfpPortVlanID.Name = "pnlSfpPortVlanID";
            this.pnlSfpPortVlanID.Size = new System.Drawing.Size(156, 37);
            this.pnlSfpPortVlanID.TabIndex = 26;
            // 
            // lblSfpPortId
            // 
            this.lblSfpPortId.AutoSize = true;
            this.lblSfpPortId.Location = new System.Drawing.Point(3, 11);
            this.lblSfpPortId.Name = "lblSfpPortId";
            this.lblSfpPortId.Size = new System.Drawing.Size(52, 13);
            this.lblSfpPortId.TabIndex = 24;
            this.lblSfpPortId.Text = "VLAN ID:";
            // 
            // txtVlanIdSfpPort
            // 
            this.txtVlanIdSfpPort.FloatingDigits = 1;
            this.txtVlanIdSfpPort.Location = new System.Drawing.Point(83, 8);
            this.txtVlanIdSfpPort.MaxLength = 4;
            this.txtVlanIdSfpPort.Name = "txtVlanIdSfpPort";
            this.txtVlanIdSfpPort.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanIdSfpPort.Size = new System.Drawing.Size(64, 20);
            this.txtVlanIdSfpPort.TabIndex = 23;
            this.txtVlanIdSfpPort.Text = "0";
            this.txtVlanIdSfpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanIdSfpPort.Value = 0;
            this.txtVlanIdSfpPort.ValueChanged += new System.EventHandler(this.VlanIdValueChangedHandler);
            // 
            // pnlLanOneVlanID
            // 
            this.pnlLanOneVlanID.Controls.Add(this.lblLanOneId);
            this.pnlLanOneVlanID.Controls.Add(this.txtVlanIdLanOne);
            this.pnlLanOneVlanID.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlLanOneVlanID.Location = new System.Drawing.Point(239, 6);
            this.pnlLanOneVlanID.Name = "pnlLanOneVlanID";
            this.pnlLanOneVlanID.Size = new System.Drawing.Size(156, 34);
            this.pnlLanOneVlanID.TabIndex = 26;
            // 
            // lblLanOneId
            // 
            this.lblLanOneId.AutoSize = true;
            this.lblLanOneId.Location = new System.Drawing.Point(3, 11);
            this.lblLanOneId.Name = "lblLanOneId";
            this.lblLanOneId.Size = new System.Drawing.Size(52, 13);
            this.lblLanOneId.TabIndex = 24;
            this.lblLanOneId.Text = "VLAN ID:";
            // 
            // txtVlanIdLanOne
            // 
            this.txtVlanIdLanOne.FloatingDigits = 1;
            this.txtVlanIdLanOne.Location = new System.Drawing.Point(83, 8);
            this.txtVlanIdLanOne.MaxLength = 4;
            this.txtVlanIdLanOne.Name = "txtVlanIdLanOne";
            this.txtVlanIdLanOne.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanIdLanOne.Size = new System.Drawing.Size(64, 20);
            this.txtVlanIdLanOne.TabIndex = 23;
            this.txtVlanIdLanOne.Text = "0";
            this.txtVlanIdLanOne.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanIdLanOne.Value = 0;
            this.txtVlanIdLanOne.ValueChanged += new System.EventHandler(this.VlanIdValueChangedHandler);
            // 
            // pnlLanOneAction
            // 
            this.pnlLanOneAction.Controls.Add(this.cmbLanOne);
            this.pnlLanOneAction.Location = new System.Drawing.Point(82, 6);
            this.pnlLanOneAction.Name = "pnlLanOneAction";
            this.pnlLanOneAction.Size = new System.Drawing.Size(148, 34);
            this.pnlLanOneAction.TabIndex = 31;
            // 
            // cmbLanOne
            // 
            this.cmbLanOne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLanOne.FormattingEnabled = true;
            this.cmbLanOne.Location = new System.Drawing.Point(10, 8);
            this.cmbLanOne.Name = "cmbLanOne";
            this.cmbLanOne.Size = new System.Drawing.Size(127, 21);
            this.cmbLanOne.TabIndex = 22;
            this.cmbLanOne.SelectedIndexChanged += new System.EventHandler(this.cmbUntaggedActionSelectedIndexChangedHandler);
            // 
            // pnlSfpPortLabel
            // 
            this.pnlSfpPortLabel.Controls.Add(this.lblSfpPort);
            this.pnlSfpPortLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSfpPortLabel.Location = new System.Drawing.Point(6, 92);
            this.pnlSfpPortLabel.Name = "pnlSfpPortLabel";
            this.pnlSfpPortLabel.Size = new System.Drawing.Size(67, 37);
            this.pnlSfpPortLabel.TabIndex = 29;
            // 
            // lblSfpPort
            // 
            this.lblSfpPort.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblSfpPort.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblSfpPort.ForeColor = System.Drawing.Color.Blue;
            this.lblSfpPort.Location = new System.Drawing.Point(0, 0);
            this.lblSfpPort.Name = "lblSfpPort";
            this.lblSfpPort.Size = new System.Drawing.Size(67, 37);
            this.lblSfpPort.TabIndex = 27;
            this.lblSfpPort.Text = "SFP";
            this.lblSfpPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlLanTwoLabel
            // 
            this.pnlLanTwoLabel.Controls.Add(this.label6);
            this.pnlLanTwoLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlLanTwoLabel.Location = new System.Drawing.Point(6, 49);
            this.pnlLanTwoLabel.Name = "pnlLanTwoLabel";
            this.pnlLanTwoLabel.Size = new System.Drawing.Size(67, 34);
            this.pnlLanTwoLabel.TabIndex = 28;
            // 
            // label6
            // 
            this.label6.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.label6.ForeColor = System.Drawing.Color.Blue;
            this.label6.Location = new System.Drawing.Point(0, 0);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(67, 34);
            this.label6.TabIndex = 27;
            this.label6.Text = "LAN2";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlLanOneLabel
            // 
            this.pnlLanOneLabel.Controls.Add(this.label2);
            this.pnlLanOneLabel.Location = new System.Drawing.Point(6, 6);
            this.pnlLanOneLabel.Name = "pnlLanOneLabel";
            this.pnlLanOneLabel.Size = new System.Drawing.Size(67, 34);
            this.pnlLanOneLabel.TabIndex = 27;
            // 
            // label2
            // 
            this.label2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.label2.ForeColor = System.Drawing.Color.Blue;
            this.label2.Location = new System.Drawing.Point(0, 0);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(67, 34);
            this.label2.TabIndex = 27;
            this.label2.Text = "LAN1";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // pnlLanTwoVlanID
            // 
            this.pnlLanTwoVlanID.Controls.Add(this.lblLanTwoId);
            this.pnlLanTwoVlanID.Controls.Add(this.txtVlanIdLanTwo);
            this.pnlLanTwoVlanID.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlLanTwoVlanID.Location = new System.Drawing.Point(239, 49);
            this.pnlLanTwoVlanID.Name = "pnlLanTwoVlanID";
            this.pnlLanTwoVlanID.Size = new System.Drawing.Size(156, 34);
            this.pnlLanTwoVlanID.TabIndex = 25;
            // 
            // lblLanTwoId
            // 
            this.lblLanTwoId.AutoSize = true;
            this.lblLanTwoId.Location = new System.Drawing.Point(3, 11);
            this.lblLanTwoId.Name = "lblLanTwoId";
            this.lblLanTwoId.Size = new System.Drawing.Size(52, 13);
            this.lblLanTwoId.TabIndex = 24;
            this.lblLanTwoId.Text = "VLAN ID:";
            // 
            // txtVlanIdLanTwo
            // 
            this.txtVlanIdLanTwo.FloatingDigits = 1;
            this.txtVlanIdLanTwo.Location = new System.Drawing.Point(83, 8);
            this.txtVlanIdLanTwo.MaxLength = 4;
            this.txtVlanIdLanTwo.Name = "txtVlanIdLanTwo";
            this.txtVlanIdLanTwo.NumberType = WmuxCommonCS.NumericalTextBox.NumericalTypes.PositiveInteger;
            this.txtVlanIdLanTwo.Size = new System.Drawing.Size(64, 20);
            this.txtVlanIdLanTwo.TabIndex = 23;
            this.txtVlanIdLanTwo.Text = "0";
            this.txtVlanIdLanTwo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.txtVlanIdLanTwo.Value = 0;
            this.txtVlanIdLanTwo.ValueChanged += new System.EventHandler(this.VlanIdValueChangedHandler);
            // 
            // pnlLanTwoAction
            // 
            this.pnlLanTwoAction.Controls.Add(this.cmbLanTwo);
            this.pnlLanTwoAction.Location = new System.Drawing.Point(82, 49);
            this.pnlLanTwoAction.Name = "pnlLanTwoAction";
            this.pnlLanTwoAction.Size = new System.Drawing.Size(148, 34);
            this.pnlLanTwoAction.TabIndex = 30;
            // 
            // cmbLanTwo
            // 
            this.cmbLanTwo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLanTwo.FormattingEnabled = true;
            this.cmbLanTwo.Location = new System.Drawing.Point(10, 8);
            this.cmbLanTwo.Name = "cmbLanTwo";
            this.cmbLanTwo.Size = new System.Drawing.Size(127, 21);
            this.cmbLanTwo.TabIndex = 22;
            this.cmbLanTwo.SelectedIndexChanged += new System.EventHandler(this.cmbUntaggedActionSelectedIndexChangedHandler);
            // 
            // pnlSfpPortAction
            // 
            this.pnlSfpPortAction.Controls.Add(this.cmbSfpPort);
            this.pnlSfpPortAction.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlSfpPortAction.Location = new System.Drawing.Point(82, 92);
            this.pnlSfpPortAction.Name = "pnlSfpPortAction";
            this.pnlSfpPortAction.Size = new System.Drawing.Size(148, 37);
            this.pnlSfpPortAction.TabIndex = 32;
            // 
            // cmbSfpPort
            // 
            this.cmbSfpPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSfpPort.FormattingEnabled = true;
            this.cmbSfpPort.Location = new System.Drawing.Point(10, 8);
            this.cmbSfpPort.Name = "cmbSfpPort";
            this.cmbSfpPort.Size = new System.Drawing.Size(127, 21);
            this.cmbSfpPort.TabIndex = 22;
            this.cmbSfpPort.SelectedIndexChanged += new System.EventHandler(this.cmbUntaggedActionSelectedIndexChangedHandler);
            // 
            // label7
            // 
            this.label7.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.label7.ForeColor = System.Drawing.Color.Blue;
            this.label7.Location = new System.Drawing.Point(6, 3);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(168, 19);
            this.label7.TabIndex = 2;
            this.label7.Tag = "VLANIngressMode";
            this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // dataView
            // 
            this.dataView.AllowUserToAddRows = false;
            this.dataView.AllowUserToResizeColumns = false;
            this.dataView.AllowUserToResizeRows = false;
            this.dataView.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken;
            dataGridViewCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            dataGridViewCellStyle.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataView.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle;
            this.dataView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.clmnVlanId,
            this.clmnLanOne,
            this.clmnLanTwo,
            this.clmnSfpPort});
            this.dataView.ContextMenuStrip = this.ContextMenuMembership;
            this.errorProvider.SetIconAlignment(this.dataView, System.Windows.Forms.ErrorIconAlignment.TopLeft);
            this.dataView.Location = new System.Drawing.Point(24, 41);
            this.dataView.Name = "dataView";
            this.dataView.RowHeadersVisible = false;
            this.dataView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataView.Size = new System.Drawing.Size(581, 329);
            this.dataView.TabIndex = 43;
            this.dataView.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataViewCellValueChangedHandler);
            this.dataView.RowsAdded += new System.Windows.Forms.DataGridViewRowsAddedEventHandler(this.dataViewRowsAddedHandler);
            this.dataView.RowsRemoved += new System.Windows.Forms.DataGridViewRowsRemovedEventHandler(this.dataViewRowsRemovedHandler);
            // 
            // clmnVlanId
            // 
            this.clmnVlanId.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
            this.clmnVlanId.DefaultCellStyle = dataGridViewCellStyle2;
            this.clmnVlanId.HeaderText = "VLAN ID";
            this.clmnVlanId.Name = "clmnVlanId";
            this.clmnVlanId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // clmnLanOne
            // 
            this.clmnLanOne.HeaderText = "LAN1";
            this.clmnLanOne.Name = "clmnLanOne";
            this.clmnLanOne.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmnLanOne.Width = 120;
            // 
            // clmnLanTwo
            // 
            this.clmnLanTwo.HeaderText = "LAN2";
            this.clmnLanTwo.Name = "clmnLanTwo";
            this.clmnLanTwo.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmnLanTwo.Width = 120;
            // 
            // clmnSfpPort
            // 
            this.clmnSfpPort.HeaderText = "SFP";
            this.clmnSfpPort.Name = "clmnSfpPort";
            this.clmnSfpPort.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.clmnSfpPort.Width = 120;
            // 
            // ContextMenuMembership
            // 
            this.ContextMenuMembership.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.removeItemToolStripMenuItem});
            this.ContextMenuMembership.Name = "contextMenuStrip1";
            this.ContextMenuMembership.Size = new System.Drawing.Size(153, 48);
            // 
            // removeItemToolStripMenuItem
            // 
            this.removeItemToolStripMenuItem.Image = global::BraveRo.Properties.Resources.DeleteHS;
            this.removeItemToolStripMenuItem.Name = "removeItemToolStripMenuItem";
            this.removeItemToolStripMenuItem.Size = new System.Drawing.Size(152, 22);
            this.removeItemToolStripMenuItem.Text = "Remove entry";
            this.removeItemToolStripMenuItem.Click += new System.EventHandler(this.removeItemToolStripMenuItemClickHandler);
            // 
            // btnAddRange
            // 
            this.btnAddRange.Location = new System.Drawing.Point(530, 376);
            this.btnAddRange.Name = "btnAddRange";
            this.btnAddRange.Size = new System.Drawing.Size(75, 23);
            this.btnAddRange.TabIndex = 44;
            this.btnAddRange.Text = "Add Range";
            this.btnAddRange.UseVisualStyleBackColor = true;
            this.btnAddRange.Click += new System.EventHandler(this.btnAddRangeHandler);
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(443, 376);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdd.TabIndex = 45;
            this.btnAdd.Text = "Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.MouseClick += new System.Windows.Forms.MouseEventHandler(this.btnAddClickHandler);
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label11.Location = new System.Drawing.Point(26, 23);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(110, 13);
            this.label11.TabIndex = 46;
            this.label11.Text = "Membership Table";
            // 
            // lblUntaggedFrame
            // 
            this.lblUntaggedFrame.AutoSize = true;
            this.lblUntaggedFrame.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblUntaggedFrame.Location = new System.Drawing.Point(26, 387);
            this.lblUntaggedFrame.Name = "lblUntaggedFrame";
            this.lblUntaggedFrame.Size = new System.Drawing.Size(100, 13);
            this.lblUntaggedFrame.TabIndex = 47;
            this.lblUntaggedFrame.Tag = "LabelUntaggedFrameText";
            this.lblUntaggedFrame.Text = "Untagged Frame";
            // 
            // lblNumOfConfig
            // 
            this.lblNumOfConfig.AutoSize = true;
            this.lblNumOfConfig.Location = new System.Drawing.Point(287, 381);
            this.lblNumOfConfig.Name = "lblNumOfConfig";
            this.lblNumOfConfig.Size = new System.Drawing.Size(0, 13);
            this.lblNumOfConfig.TabIndex = 48;
            // 
            // errorProvider
            // 
            this.errorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider.ContainerControl = this;
            // 
            // ctlVlanMembershipConfig
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblNumOfConfig);
            this.Controls.Add(this.lblUntaggedFrame);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.m_tablePanel);
            this.Controls.Add(this.btnAddRange);
            this.Controls.Add(this.dataView);
            this.Name = "ctlVlanMembershipConfig";
            this.Size = new System.Drawing.Size(635, 553);
            this.m_tablePanel.ResumeLayout(false);
            this.pnlSfpPortVlanPrior.ResumeLayout(false);
            this.pnlSfpPortVlanPrior.PerformLayout();
            this.pnlLanTwoVlanPrior.ResumeLayout(false);
            this.pnlLanTwoVlanPrior.PerformLayout();
            this.pnlLanOneVlanPrior.ResumeLayout(false);
            this.pnlLanOneVlanPrior.PerformLayout();
            this.pnlSfpPortVlanID.ResumeLayout(false);
            this.pnlSfpPortVlanID.PerformLayout();
            this.pnlLanOneVlanID.ResumeLayout(false);
            this.pnlLanOneVlanID.PerformLayout();
            this.pnlLanOneAction.ResumeLayout(false);
            this.pnlSfpPortLabel.ResumeLayout(false);
            this.pnlLanTwoLabel.ResumeLayout(false);
            this.pnlLanOneLabel.ResumeLayout(false);
            this.pnlLanTwoVlanID.ResumeLayout(false);
            this.pnlLanTwoVlanID.PerformLayout();
            this.pnlLanTwoAction.ResumeLayout(false);
            this.pnlSfpPortAction.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataView)).EndInit();
            this.ContextMenuMembership.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.TableLayoutPanel m_tablePanel;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.DataGridView dataView;
        private System.Windows.Forms.Button btnAddRange;
        private System.Windows.Forms.Panel pnlSfpPortVlanPrior;
        private System.Windows.Forms.Label lblSfpPortPrior;
        private WmuxCommonCS.NumericalTextBox txtVlanPriorSfpPort;
        private System.Windows.Forms.Panel pnlLanTwoVlanPrior;
        private System.Windows.Forms.Label lblLanTwoPrior;
        private WmuxCommonCS.NumericalTextBox txtVlanPriorLanTwo;
        private System.Windows.Forms.Panel pnlLanOneVlanPrior;
        private System.Windows.Forms.Label lblLanOnePrior;
        private WmuxCommonCS.NumericalTextBox txtVlanPriorLanOne;
        private System.Windows.Forms.Panel pnlSfpPortVlanID;
        private System.Windows.Forms.Label lblSfpPortId;
        private WmuxCommonCS.NumericalTextBox txtVlanIdSfpPort;
        private System.Windows.Forms.Panel pnlLanOneVlanID;
        private System.Windows.Forms.Label lblLanOneId;
        private WmuxCommonCS.NumericalTextBox txtVlanIdLanOne;
        private System.Windows.Forms.Panel pnlLanOneAction;
        private System.Windows.Forms.ComboBox cmbLanOne;
        private System.Windows.Forms.Panel pnlSfpPortLabel;
        private System.Windows.Forms.Panel pnlLanTwoLabel;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Panel pnlLanOneLabel;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Panel pnlLanTwoVlanID;
        private System.Windows.Forms.Label lblLanTwoId;
        private WmuxCommonCS.NumericalTextBox txtVlanIdLanTwo;
        private System.Windows.Forms.Panel pnlLanTwoAction;
        private System.Windows.Forms.ComboBox cmbLanTwo;
        private System.Windows.Forms.Panel pnlSfpPortAction;
        private System.Windows.Forms.ComboBox cmbSfpPort;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label lblUntaggedFrame;
        private System.Windows.Forms.Label lblNumOfConfig;
        private System.Windows.Forms.ErrorProvider errorProvider;
        private System.Windows.Forms.Label lblSfpPort;
        private System.Windows.Forms.DataGridViewTextBoxColumn clmnVlanId;
        private System.Windows.Forms.DataGridViewCheckBoxColumn clmnLanOne;
        private System.Windows.Forms.DataGridViewCheckBoxColumn clmnLanTwo;
        private System.Windows.Forms.DataGridViewCheckBoxColumn clmnSfpPort;
        private System.Windows.Forms.ContextMenuStrip ContextMenuMembership;
        private System.Windows.Forms.ToolStripMenuItem removeItemToolStripMenuItem;
    }
}
