namespace BraveRo
{
    partial class frmQosConfig
    {
        private System.ComponentModel.IContainer components;

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmQosConfig));
            this.lblQosMode = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.tblQosConfig = new System.Windows.Forms.TableLayoutPanel();
            this.pnlPriorityRt = new System.Windows.Forms.Panel();
            this.ntxtPriorityLowRt = new WmuxCommonCS.NumericalTextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.ntxtPriorityHighRt = new WmuxCommonCS.NumericalTextBox();
            this.pnlMirBe = new System.Windows.Forms.Panel();
            this.cbxMirBE = new WmuxCommonCS.CComboBox(this.components);
            this.nudMirManualBe = new WmuxCommonCS.CNumericUpDown(this.components);
            this.pnlMirCl = new System.Windows.Forms.Panel();
            this.cbxMirCl = new WmuxCommonCS.CComboBox(this.components);
            this.nudMirManualCl = new WmuxCommonCS.CNumericUpDown(this.components);
            this.pnlMirNRt = new System.Windows.Forms.Panel();
            this.cbxMirNRt = new WmuxCommonCS.CComboBox(this.components);
            this.nudMirManualNRt = new WmuxCommonCS.CNumericUpDown(this.components);
            this.nudWeightRt = new WmuxCommonCS.CNumericUpDown(this.components);
            this.pnlMirRt = new System.Windows.Forms.Panel();
            this.cbxMirRt = new WmuxCommonCS.CComboBox(this.components);
            this.nudMirManualRt = new WmuxCommonCS.CNumericUpDown(this.components);
            this.lblRtGroup = new System.Windows.Forms.Label();
            this.lblMirHeader = new System.Windows.Forms.Label();
            this.lblPriorityHeader = new System.Windows.Forms.Label();
            this.lblQueueHeader = new System.Windows.Forms.Label();
            this.lblNtGroup = new System.Windows.Forms.Label();
            this.lblControlledGroup = new System.Windows.Forms.Label();
            this.lblBeGroup = new System.Windows.Forms.Label();
            this.nudWeightBe = new WmuxCommonCS.CNumericUpDown(this.components);
            this.nudWeightNRt = new WmuxCommonCS.CNumericUpDown(this.components);
            this.nudWeightCl = new WmuxCommonCS.CNumericUpDown(this.components);
            this.pnlPriorityNRt = new System.Windows.Forms.Panel();
            this.ntxtPriorityLowNRt = new WmuxCommonCS.NumericalTextBox();
            this.label12 = new System.Windows.Forms.Label();
            this.ntxtPriorityHighNRt = new WmuxCommonCS.NumericalTextBox();
            this.pnlPriorityCl = new System.Windows.Forms.Panel();
            this.ntxtPriorityLowCl = new WmuxCommonCS.NumericalTextBox();
            this.label13 = new System.Windows.Forms.Label();
            this.ntxtPriorityHighCl = new WmuxCommonCS.NumericalTextBox();
            this.pnlPriorityBe = new System.Windows.Forms.Panel();
            this.ntxtPriorityLowBe = new WmuxCommonCS.NumericalTextBox();
            this.label14 = new System.Windows.Forms.Label();
            this.ntxtPriorityHighBe = new WmuxCommonCS.NumericalTextBox();
            this.chkRt = new WmuxCommonCS.CCheckBox(this.components);
            this.chkNRt = new WmuxCommonCS.CCheckBox(this.components);
            this.chkCl = new WmuxCommonCS.CCheckBox(this.components);
            this.chkBe = new WmuxCommonCS.CCheckBox(this.components);
            this.panel13 = new System.Windows.Forms.Panel();
            this.lblRtWeightNotify = new WmuxCommonCS.CLabelNotify(this.components);
            this.lblWeightHeader = new System.Windows.Forms.Label();
            this.cbxQosMode = new WmuxCommonCS.CComboBox(this.components);
            this.epQos = new System.Windows.Forms.ErrorProvider(this.components);
            this.tblQosConfig.SuspendLayout();
            this.pnlPriorityRt.SuspendLayout();
            this.pnlMirBe.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualBe)).BeginInit();
            this.pnlMirCl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualCl)).BeginInit();
            this.pnlMirNRt.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualNRt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightRt)).BeginInit();
            this.pnlMirRt.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualRt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightBe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightNRt)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightCl)).BeginInit();
            this.pnlPriorityNRt.SuspendLayout();
            this.pnlPriorityCl.SuspendLayout();
            this.pnlPriorityBe.SuspendLayout();
            this.panel13.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.epQos)).BeginInit();
            this.SuspendLayout();
            // 
            // lblQosMode
            // 
            this.lblQosMode.AutoSize = true;
            this.lblQosMode.Location = new System.Drawing.Point(7, 22);
            this.lblQosMode.Name = "lblQosMode";
            this.lblQosMode.Size = new System.Drawing.Size(37, 13);
            this.lblQosMode.TabIndex = 1;
            this.lblQosMode.Tag = "ctlHotStanbyConfigTxt_lblHotStandbyMode";
            this.lblQosMode.Text = "Mode:";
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
            this.btnCancel.Location = new System.Drawing.Point(495, 210);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(69, 24);
            this.btnCancel.TabIndex = 186;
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
            this.btnOK.Location = new System.Drawing.Point(420, 210);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(69, 24);
            this.btnOK.TabIndex = 185;
            this.btnOK.Tag = "genTxt_btnOk";
            this.btnOK.Text = "&OK";
            this.btnOK.UseVisualStyleBackColor = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // tblQosConfig
            // 
            this.tblQosConfig.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.tblQosConfig.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Single;
            this.tblQosConfig.ColumnCount = 5;
            this.tblQosConfig.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tblQosConfig.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.tblQosConfig.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.07969F));
            this.tblQosConfig.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.16608F));
            this.tblQosConfig.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.75422F));
            this.tblQosConfig.Controls.Add(this.pnlPriorityRt, 3, 1);
            this.tblQosConfig.Controls.Add(this.pnlMirBe, 4, 4);
            this.tblQosConfig.Controls.Add(this.pnlMirCl, 4, 3);
            this.tblQosConfig.Controls.Add(this.pnlMirNRt, 4, 2);
            this.tblQosConfig.Controls.Add(this.nudWeightRt, 2, 1);
            this.tblQosConfig.Controls.Add(this.pnlMirRt, 4, 1);
            this.tblQosConfig.Controls.Add(this.lblRtGroup, 1, 1);
            this.tblQosConfig.Controls.Add(this.lblMirHeader, 4, 0);
            this.tblQosConfig.Controls.Add(this.lblPriorityHeader, 3, 0);
            this.tblQosConfig.Controls.Add(this.lblQueueHeader, 1, 0);
            this.tblQosConfig.Controls.Add(this.lblNtGroup, 1, 2);
            this.tblQosConfig.Controls.Add(this.lblControlledGroup, 1, 3);
            this.tblQosConfig.Controls.Add(this.lblBeGroup, 1, 4);
            this.tblQosConfig.Controls.Add(this.nudWeightBe, 2, 4);
            this.tblQosConfig.Controls.Add(this.nudWeightNRt, 2, 2);
            this.tblQosConfig.Controls.Add(this.nudWeightCl, 2, 3);
            this.tblQosConfig.Controls.Add(this.pnlPriorityNRt, 3, 2);
            this.tblQosConfig.Controls.Add(this.pnlPriorityCl, 3, 3);
            this.tblQosConfig.Controls.Add(this.pnlPriorityBe, 3, 4);
            this.tblQosConfig.Controls.Add(this.chkRt, 0, 1);
            this.tblQosConfig.Controls.Add(this.chkNRt, 0, 2);
            this.tblQosConfig.Controls.Add(this.chkCl, 0, 3);
            this.tblQosConfig.Controls.Add(this.chkBe, 0, 4);
            this.tblQosConfig.Controls.Add(this.panel13, 2, 0);
            this.tblQosConfig.Location = new System.Drawing.Point(10, 52);
            this.tblQosConfig.Name = "tblQosConfig";
            this.tblQosConfig.RowCount = 5;
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tblQosConfig.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20F));
            this.tblQosConfig.Size = new System.Drawing.Size(552, 142);
            this.tblQosConfig.TabIndex = 187;
            // 
            // pnlPriorityRt
            // 
            this.pnlPriorityRt.Controls.Add(this.ntxtPriorityLowRt);
            this.pnlPriorityRt.Controls.Add(this.label11);
            this.pnlPriorityRt.Controls.Add(this.ntxtPriorityHighRt);
            this.pnlPriorityRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPriorityRt.Location = new System.Drawing.Point(225, 32);
            this.pnlPriorityRt.Margin = new System.Windows.Forms.Padding(0);
            this.pnlPriorityRt.Name = "pnlPriorityRt";
            this.pnlPriorityRt.Size = new System.Drawing.Size(123, 26);
            this.pnlPriorityRt.TabIndex = 189;
            // 
            // ntxtPriorityLowRt
            // 
            this.ntxtPriorityLowRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityLowRt.FloatingDigits = 1;
            this.ntxtPriorityLowRt.Location = new System.Drawing.Point(3, 3);
            this.ntxtPriorityLowRt.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityLowRt.Name = "ntxtPriorityLowRt";
            this.ntxtPriorityLowRt.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityLowRt.TabIndex = 0;
            this.ntxtPriorityLowRt.Text = "0";
            this.ntxtPriorityLowRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityLowRt.Value = 0D;
            this.ntxtPriorityLowRt.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // label11
            // 
            this.label11.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.label11.AutoSize = true;
            this.label11.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.label11.Location = new System.Drawing.Point(43, 4);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(14, 17);
            this.label11.TabIndex = 1;
            this.label11.Text = "-";
            // 
            // ntxtPriorityHighRt
            // 
            this.ntxtPriorityHighRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityHighRt.FloatingDigits = 1;
            this.ntxtPriorityHighRt.Location = new System.Drawing.Point(58, 3);
            this.ntxtPriorityHighRt.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityHighRt.Name = "ntxtPriorityHighRt";
            this.ntxtPriorityHighRt.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityHighRt.TabIndex = 2;
            this.ntxtPriorityHighRt.Text = "0";
            this.ntxtPriorityHighRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityHighRt.Value = 0D;
            this.ntxtPriorityHighRt.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // pnlMirBe
            // 
            this.pnlMirBe.Controls.Add(this.cbxMirBE);
            this.pnlMirBe.Controls.Add(this.nudMirManualBe);
            this.pnlMirBe.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMirBe.Location = new System.Drawing.Point(349, 113);
            this.pnlMirBe.Margin = new System.Windows.Forms.Padding(0);
            this.pnlMirBe.Name = "pnlMirBe";
            this.pnlMirBe.Size = new System.Drawing.Size(202, 28);
            this.pnlMirBe.TabIndex = 186;
            // 
            // cbxMirBE
            // 
            this.cbxMirBE.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.cbxMirBE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMirBE.FormattingEnabled = true;
            this.cbxMirBE.IsReadOnly = false;
            this.cbxMirBE.Location = new System.Drawing.Point(4, 3);
            this.cbxMirBE.Name = "cbxMirBE";
            this.cbxMirBE.Size = new System.Drawing.Size(84, 21);
            this.cbxMirBE.TabIndex = 17;
            this.cbxMirBE.Text = "Best Effort";
            this.cbxMirBE.SelectedIndexChanged += new System.EventHandler(this.cbxMir_SelectedIndexChanged);
            // 
            // nudMirManualBe
            // 
            this.nudMirManualBe.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.nudMirManualBe.IsReadOnly = false;
            this.nudMirManualBe.Location = new System.Drawing.Point(90, 3);
            this.nudMirManualBe.Name = "nudMirManualBe";
            this.nudMirManualBe.Size = new System.Drawing.Size(84, 20);
            this.nudMirManualBe.TabIndex = 185;
            this.nudMirManualBe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudMirManualBe.Visible = false;
            // 
            // pnlMirCl
            // 
            this.pnlMirCl.Controls.Add(this.cbxMirCl);
            this.pnlMirCl.Controls.Add(this.nudMirManualCl);
            this.pnlMirCl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMirCl.Location = new System.Drawing.Point(349, 86);
            this.pnlMirCl.Margin = new System.Windows.Forms.Padding(0);
            this.pnlMirCl.Name = "pnlMirCl";
            this.pnlMirCl.Size = new System.Drawing.Size(202, 26);
            this.pnlMirCl.TabIndex = 187;
            // 
            // cbxMirCl
            // 
            this.cbxMirCl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.cbxMirCl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMirCl.FormattingEnabled = true;
            this.cbxMirCl.IsReadOnly = false;
            this.cbxMirCl.Location = new System.Drawing.Point(4, 3);
            this.cbxMirCl.Name = "cbxMirCl";
            this.cbxMirCl.Size = new System.Drawing.Size(84, 21);
            this.cbxMirCl.TabIndex = 17;
            this.cbxMirCl.Text = "Best Effort";
            this.cbxMirCl.SelectedIndexChanged += new System.EventHandler(this.cbxMir_SelectedIndexChanged);
            // 
            // nudMirManualCl
            // 
            this.nudMirManualCl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.nudMirManualCl.IsReadOnly = false;
            this.nudMirManualCl.Location = new System.Drawing.Point(90, 3);
            this.nudMirManualCl.Name = "nudMirManualCl";
            this.nudMirManualCl.Size = new System.Drawing.Size(84, 20);
            this.nudMirManualCl.TabIndex = 185;
            this.nudMirManualCl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudMirManualCl.Visible = false;
            // 
            // pnlMirNRt
            // 
            this.pnlMirNRt.Controls.Add(this.cbxMirNRt);
            this.pnlMirNRt.Controls.Add(this.nudMirManualNRt);
            this.pnlMirNRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMirNRt.Location = new System.Drawing.Point(349, 59);
            this.pnlMirNRt.Margin = new System.Windows.Forms.Padding(0);
            this.pnlMirNRt.Name = "pnlMirNRt";
            this.pnlMirNRt.Size = new System.Drawing.Size(202, 26);
            this.pnlMirNRt.TabIndex = 187;
            // 
            // cbxMirNRt
            // 
            this.cbxMirNRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.cbxMirNRt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMirNRt.FormattingEnabled = true;
            this.cbxMirNRt.IsReadOnly = false;
            this.cbxMirNRt.Location = new System.Drawing.Point(4, 3);
            this.cbxMirNRt.Name = "cbxMirNRt";
            this.cbxMirNRt.Size = new System.Drawing.Size(84, 21);
            this.cbxMirNRt.TabIndex = 17;
            this.cbxMirNRt.Text = "Best Effort";
            this.cbxMirNRt.SelectedIndexChanged += new System.EventHandler(this.cbxMir_SelectedIndexChanged);
            // 
            // nudMirManualNRt
            // 
            this.nudMirManualNRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.nudMirManualNRt.IsReadOnly = false;
            this.nudMirManualNRt.Location = new System.Drawing.Point(90, 3);
            this.nudMirManualNRt.Name = "nudMirManualNRt";
            this.nudMirManualNRt.Size = new System.Drawing.Size(84, 20);
            this.nudMirManualNRt.TabIndex = 185;
            this.nudMirManualNRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudMirManualNRt.Visible = false;
            // 
            // nudWeightRt
            // 
            this.nudWeightRt.Dock = System.Windows.Forms.DockStyle.Left;
            this.nudWeightRt.IsReadOnly = false;
            this.nudWeightRt.Location = new System.Drawing.Point(113, 35);
            this.nudWeightRt.Name = "nudWeightRt";
            this.nudWeightRt.Size = new System.Drawing.Size(85, 20);
            this.nudWeightRt.TabIndex = 9;
            this.nudWeightRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudWeightRt.ValueChanged += new System.EventHandler(this.nudWeight_ValueChanged);
            // 
            // pnlMirRt
            // 
            this.pnlMirRt.Controls.Add(this.cbxMirRt);
            this.pnlMirRt.Controls.Add(this.nudMirManualRt);
            this.pnlMirRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMirRt.Location = new System.Drawing.Point(349, 32);
            this.pnlMirRt.Margin = new System.Windows.Forms.Padding(0);
            this.pnlMirRt.Name = "pnlMirRt";
            this.pnlMirRt.Size = new System.Drawing.Size(202, 26);
            this.pnlMirRt.TabIndex = 187;
            // 
            // cbxMirRt
            // 
            this.cbxMirRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.cbxMirRt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMirRt.FormattingEnabled = true;
            this.cbxMirRt.IsReadOnly = false;
            this.cbxMirRt.Location = new System.Drawing.Point(4, 3);
            this.cbxMirRt.Name = "cbxMirRt";
            this.cbxMirRt.Size = new System.Drawing.Size(84, 21);
            this.cbxMirRt.TabIndex = 17;
            this.cbxMirRt.Text = "Other...";
            this.cbxMirRt.SelectedIndexChanged += new System.EventHandler(this.cbxMir_SelectedIndexChanged);
            // 
            // nudMirManualRt
            // 
            this.nudMirManualRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.nudMirManualRt.IsReadOnly = false;
            this.nudMirManualRt.Location = new System.Drawing.Point(90, 3);
            this.nudMirManualRt.Maximum = new decimal(new int[] {
            500,
            0,
            0,
            0});
            this.nudMirManualRt.Name = "nudMirManualRt";
            this.nudMirManualRt.Size = new System.Drawing.Size(84, 20);
            this.nudMirManualRt.TabIndex = 185;
            this.nudMirManualRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudMirManualRt.Visible = false;
            // 
            // lblRtGroup
            // 
            this.lblRtGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblRtGroup.AutoSize = true;
            this.lblRtGroup.Location = new System.Drawing.Point(25, 32);
            this.lblRtGroup.Name = "lblRtGroup";
            this.lblRtGroup.Size = new System.Drawing.Size(81, 26);
            this.lblRtGroup.TabIndex = 4;
            this.lblRtGroup.Tag = "qosRT";
            this.lblRtGroup.Text = "Real Time";
            this.lblRtGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblMirHeader
            // 
            this.lblMirHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblMirHeader.AutoSize = true;
            this.lblMirHeader.Location = new System.Drawing.Point(352, 1);
            this.lblMirHeader.Name = "lblMirHeader";
            this.lblMirHeader.Size = new System.Drawing.Size(196, 30);
            this.lblMirHeader.TabIndex = 3;
            this.lblMirHeader.Tag = "qosTableHeaderMir";
            this.lblMirHeader.Text = "Maximum Information Rate [Kbps]";
            this.lblMirHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblPriorityHeader
            // 
            this.lblPriorityHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblPriorityHeader.AutoSize = true;
            this.lblPriorityHeader.Location = new System.Drawing.Point(228, 1);
            this.lblPriorityHeader.Name = "lblPriorityHeader";
            this.lblPriorityHeader.Size = new System.Drawing.Size(117, 30);
            this.lblPriorityHeader.TabIndex = 2;
            this.lblPriorityHeader.Tag = "qosTableHeaderPriority";
            this.lblPriorityHeader.Text = "802.1p Priority Mapping";
            this.lblPriorityHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblQueueHeader
            // 
            this.lblQueueHeader.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblQueueHeader.AutoSize = true;
            this.lblQueueHeader.Location = new System.Drawing.Point(25, 1);
            this.lblQueueHeader.Name = "lblQueueHeader";
            this.lblQueueHeader.Size = new System.Drawing.Size(81, 30);
            this.lblQueueHeader.TabIndex = 0;
            this.lblQueueHeader.Tag = "qosTableHeaderQueue";
            this.lblQueueHeader.Text = "Queue";
            this.lblQueueHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblNtGroup
            // 
            this.lblNtGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblNtGroup.AutoSize = true;
            this.lblNtGroup.Location = new System.Drawing.Point(25, 59);
            this.lblNtGroup.Name = "lblNtGroup";
            this.lblNtGroup.Size = new System.Drawing.Size(81, 26);
            this.lblNtGroup.TabIndex = 5;
            this.lblNtGroup.Tag = "qosNRT";
            this.lblNtGroup.Text = "Near Real Time";
            this.lblNtGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblControlledGroup
            // 
            this.lblControlledGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblControlledGroup.AutoSize = true;
            this.lblControlledGroup.Location = new System.Drawing.Point(25, 86);
            this.lblControlledGroup.Name = "lblControlledGroup";
            this.lblControlledGroup.Size = new System.Drawing.Size(81, 26);
            this.lblControlledGroup.TabIndex = 6;
            this.lblControlledGroup.Tag = "qosControlled";
            this.lblControlledGroup.Text = "Controlled Load";
            this.lblControlledGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // lblBeGroup
            // 
            this.lblBeGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lblBeGroup.AutoSize = true;
            this.lblBeGroup.Location = new System.Drawing.Point(25, 113);
            this.lblBeGroup.Name = "lblBeGroup";
            this.lblBeGroup.Size = new System.Drawing.Size(81, 28);
            this.lblBeGroup.TabIndex = 7;
            this.lblBeGroup.Tag = "mirTxtNotLimitedValue";
            this.lblBeGroup.Text = "Best Effort";
            this.lblBeGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // nudWeightBe
            // 
            this.nudWeightBe.Dock = System.Windows.Forms.DockStyle.Left;
            this.nudWeightBe.IsReadOnly = false;
            this.nudWeightBe.Location = new System.Drawing.Point(113, 116);
            this.nudWeightBe.Name = "nudWeightBe";
            this.nudWeightBe.Size = new System.Drawing.Size(85, 20);
            this.nudWeightBe.TabIndex = 8;
            this.nudWeightBe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudWeightBe.ValueChanged += new System.EventHandler(this.nudWeight_ValueChanged);
            // 
            // nudWeightNRt
            // 
            this.nudWeightNRt.Dock = System.Windows.Forms.DockStyle.Left;
            this.nudWeightNRt.IsReadOnly = false;
            this.nudWeightNRt.Location = new System.Drawing.Point(113, 62);
            this.nudWeightNRt.Name = "nudWeightNRt";
            this.nudWeightNRt.Size = new System.Drawing.Size(85, 20);
            this.nudWeightNRt.TabIndex = 10;
            this.nudWeightNRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudWeightNRt.ValueChanged += new System.EventHandler(this.nudWeight_ValueChanged);
            // 
            // nudWeightCl
            // 
            this.nudWeightCl.Dock = System.Windows.Forms.DockStyle.Left;
            this.nudWeightCl.IsReadOnly = false;
            this.nudWeightCl.Location = new System.Drawing.Point(113, 89);
            this.nudWeightCl.Name = "nudWeightCl";
            this.nudWeightCl.Size = new System.Drawing.Size(85, 20);
            this.nudWeightCl.TabIndex = 11;
            this.nudWeightCl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.nudWeightCl.ValueChanged += new System.EventHandler(this.nudWeight_ValueChanged);
            // 
            // pnlPriorityNRt
            // 
            this.pnlPriorityNRt.Controls.Add(this.ntxtPriorityLowNRt);
            this.pnlPriorityNRt.Controls.Add(this.label12);
            this.pnlPriorityNRt.Controls.Add(this.ntxtPriorityHighNRt);
            this.pnlPriorityNRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPriorityNRt.Location = new System.Drawing.Point(225, 59);
            this.pnlPriorityNRt.Margin = new System.Windows.Forms.Padding(0);
            this.pnlPriorityNRt.Name = "pnlPriorityNRt";
            this.pnlPriorityNRt.Size = new System.Drawing.Size(123, 26);
            this.pnlPriorityNRt.TabIndex = 14;
            // 
            // ntxtPriorityLowNRt
            // 
            this.ntxtPriorityLowNRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityLowNRt.FloatingDigits = 1;
            this.ntxtPriorityLowNRt.Location = new System.Drawing.Point(3, 3);
            this.ntxtPriorityLowNRt.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityLowNRt.Name = "ntxtPriorityLowNRt";
            this.ntxtPriorityLowNRt.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityLowNRt.TabIndex = 0;
            this.ntxtPriorityLowNRt.Text = "0";
            this.ntxtPriorityLowNRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityLowNRt.Value = 0D;
            this.ntxtPriorityLowNRt.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // label12
            // 
            this.label12.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.label12.AutoSize = true;
            this.label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.label12.Location = new System.Drawing.Point(43, 4);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(14, 17);
            this.label12.TabIndex = 1;
            this.label12.Text = "-";
            // 
            // ntxtPriorityHighNRt
            // 
            this.ntxtPriorityHighNRt.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityHighNRt.FloatingDigits = 1;
            this.ntxtPriorityHighNRt.Location = new System.Drawing.Point(58, 3);
            this.ntxtPriorityHighNRt.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityHighNRt.Name = "ntxtPriorityHighNRt";
            this.ntxtPriorityHighNRt.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityHighNRt.TabIndex = 2;
            this.ntxtPriorityHighNRt.Text = "0";
            this.ntxtPriorityHighNRt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityHighNRt.Value = 0D;
            this.ntxtPriorityHighNRt.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // pnlPriorityCl
            // 
            this.pnlPriorityCl.Controls.Add(this.ntxtPriorityLowCl);
            this.pnlPriorityCl.Controls.Add(this.label13);
            this.pnlPriorityCl.Controls.Add(this.ntxtPriorityHighCl);
            this.pnlPriorityCl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPriorityCl.Location = new System.Drawing.Point(225, 86);
            this.pnlPriorityCl.Margin = new System.Windows.Forms.Padding(0);
            this.pnlPriorityCl.Name = "pnlPriorityCl";
            this.pnlPriorityCl.Size = new System.Drawing.Size(123, 26);
            this.pnlPriorityCl.TabIndex = 15;
            // 
            // ntxtPriorityLowCl
            // 
            this.ntxtPriorityLowCl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityLowCl.FloatingDigits = 1;
            this.ntxtPriorityLowCl.Location = new System.Drawing.Point(3, 3);
            this.ntxtPriorityLowCl.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityLowCl.Name = "ntxtPriorityLowCl";
            this.ntxtPriorityLowCl.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityLowCl.TabIndex = 0;
            this.ntxtPriorityLowCl.Text = "0";
            this.ntxtPriorityLowCl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityLowCl.Value = 0D;
            this.ntxtPriorityLowCl.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // label13
            // 
            this.label13.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.label13.AutoSize = true;
            this.label13.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.label13.Location = new System.Drawing.Point(43, 4);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(14, 17);
            this.label13.TabIndex = 1;
            this.label13.Text = "-";
            // 
            // ntxtPriorityHighCl
            // 
            this.ntxtPriorityHighCl.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityHighCl.FloatingDigits = 1;
            this.ntxtPriorityHighCl.Location = new System.Drawing.Point(58, 3);
            this.ntxtPriorityHighCl.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityHighCl.Name = "ntxtPriorityHighCl";
            this.ntxtPriorityHighCl.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityHighCl.TabIndex = 2;
            this.ntxtPriorityHighCl.Text = "0";
            this.ntxtPriorityHighCl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityHighCl.Value = 0D;
            this.ntxtPriorityHighCl.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // pnlPriorityBe
            // 
            this.pnlPriorityBe.Controls.Add(this.ntxtPriorityLowBe);
            this.pnlPriorityBe.Controls.Add(this.label14);
            this.pnlPriorityBe.Controls.Add(this.ntxtPriorityHighBe);
            this.pnlPriorityBe.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPriorityBe.Location = new System.Drawing.Point(225, 113);
            this.pnlPriorityBe.Margin = new System.Windows.Forms.Padding(0);
            this.pnlPriorityBe.Name = "pnlPriorityBe";
            this.pnlPriorityBe.Size = new System.Drawing.Size(123, 28);
            this.pnlPriorityBe.TabIndex = 16;
            // 
            // ntxtPriorityLowBe
            // 
            this.ntxtPriorityLowBe.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityLowBe.FloatingDigits = 1;
            this.ntxtPriorityLowBe.Location = new System.Drawing.Point(3, 3);
            this.ntxtPriorityLowBe.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityLowBe.Name = "ntxtPriorityLowBe";
            this.ntxtPriorityLowBe.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityLowBe.TabIndex = 0;
            this.ntxtPriorityLowBe.Text = "0";
            this.ntxtPriorityLowBe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityLowBe.Value = 0D;
            this.ntxtPriorityLowBe.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // label14
            // 
            this.label14.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.label14.AutoSize = true;
            this.label14.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.label14.Location = new System.Drawing.Point(43, 4);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(14, 17);
            this.label14.TabIndex = 1;
            this.label14.Text = "-";
            // 
            // ntxtPriorityHighBe
            // 
            this.ntxtPriorityHighBe.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.ntxtPriorityHighBe.FloatingDigits = 1;
            this.ntxtPriorityHighBe.Location = new System.Drawing.Point(58, 3);
            this.ntxtPriorityHighBe.Margin = new System.Windows.Forms.Padding(0);
            this.ntxtPriorityHighBe.Name = "ntxtPriorityHighBe";
            this.ntxtPriorityHighBe.Size = new System.Drawing.Size(37, 20);
            this.ntxtPriorityHighBe.TabIndex = 2;
            this.ntxtPriorityHighBe.Text = "0";
            this.ntxtPriorityHighBe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ntxtPriorityHighBe.Value = 0D;
            this.ntxtPriorityHighBe.ValueChanged += new System.EventHandler(this.ntxtPriority_ValueChanged);
            // 
            // chkRt
            // 
            this.chkRt.AutoSize = true;
            this.chkRt.Checked = true;
            this.chkRt.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkRt.IsReadOnly = false;
            this.chkRt.Location = new System.Drawing.Point(4, 35);
            this.chkRt.Name = "chkRt";
            this.chkRt.Size = new System.Drawing.Size(14, 20);
            this.chkRt.TabIndex = 188;
            this.chkRt.UseVisualStyleBackColor = true;
            this.chkRt.CheckedChanged += new System.EventHandler(this.chkQueue_CheckedChanged);
            // 
            // chkNRt
            // 
            this.chkNRt.AutoSize = true;
            this.chkNRt.Checked = true;
            this.chkNRt.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkNRt.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkNRt.IsReadOnly = false;
            this.chkNRt.Location = new System.Drawing.Point(4, 62);
            this.chkNRt.Name = "chkNRt";
            this.chkNRt.Size = new System.Drawing.Size(14, 20);
            this.chkNRt.TabIndex = 189;
            this.chkNRt.UseVisualStyleBackColor = true;
            this.chkNRt.CheckedChanged += new System.EventHandler(this.chkQueue_CheckedChanged);
            // 
            // chkCl
            // 
            this.chkCl.AutoSize = true;
            this.chkCl.Checked = true;
            this.chkCl.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkCl.IsReadOnly = false;
            this.chkCl.Location = new System.Drawing.Point(4, 89);
            this.chkCl.Name = "chkCl";
            this.chkCl.Size = new System.Drawing.Size(14, 20);
            this.chkCl.TabIndex = 190;
            this.chkCl.UseVisualStyleBackColor = true;
            this.chkCl.CheckedChanged += new System.EventHandler(this.chkQueue_CheckedChanged);
            // 
            // chkBe
            // 
            this.chkBe.AutoSize = true;
            this.chkBe.Checked = true;
            this.chkBe.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkBe.Dock = System.Windows.Forms.DockStyle.Fill;
            this.chkBe.IsReadOnly = false;
            this.chkBe.Location = new System.Drawing.Point(4, 116);
            this.chkBe.Name = "chkBe";
            this.chkBe.Size = new System.Drawing.Size(14, 22);
            this.chkBe.TabIndex = 191;
            this.chkBe.UseVisualStyleBackColor = true;
            this.chkBe.CheckedChanged += new System.EventHandler(this.chkQueue_CheckedChanged);
            // 
            // panel13
            // 
            this.panel13.Controls.Add(this.lblRtWeightNotify);
            this.panel13.Controls.Add(this.lblWeightHeader);
            this.panel13.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel13.Location = new System.Drawing.Point(113, 4);
            this.panel13.Name = "panel13";
            this.panel13.Size = new System.Drawing.Size(108, 24);
            this.panel13.TabIndex = 192;
            // 
            // lblRtWeightNotify
            // 
            this.lblRtWeightNotify.Dock = System.Windows.Forms.DockStyle.Right;
            this.lblRtWeightNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.lblRtWeightNotify.Image = ((System.Drawing.Image)(resources.GetObject("lblRtWeightNotify.Image")));
            this.lblRtWeightNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.lblRtWeightNotify.Location = new System.Drawing.Point(88, 0);
            this.lblRtWeightNotify.Name = "lblRtWeightNotify";
            this.lblRtWeightNotify.Size = new System.Drawing.Size(20, 24);
            this.lblRtWeightNotify.TabIndex = 2;
            this.lblRtWeightNotify.Text = resources.GetString("lblRtWeightNotify.Text");
            this.lblRtWeightNotify.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.lblRtWeightNotify.TooltipText = "";
            this.lblRtWeightNotify.Visible = false;
            // 
            // lblWeightHeader
            // 
            this.lblWeightHeader.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left)));
            this.lblWeightHeader.AutoSize = true;
            this.lblWeightHeader.Location = new System.Drawing.Point(3, 6);
            this.lblWeightHeader.Name = "lblWeightHeader";
            this.lblWeightHeader.Size = new System.Drawing.Size(58, 13);
            this.lblWeightHeader.TabIndex = 1;
            this.lblWeightHeader.Tag = "qosTableHeaderWeight";
            this.lblWeightHeader.Text = "Weight [%]";
            this.lblWeightHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // cbxQosMode
            // 
            this.cbxQosMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxQosMode.FormattingEnabled = true;
            this.cbxQosMode.IsReadOnly = false;
            this.cbxQosMode.Location = new System.Drawing.Point(50, 19);
            this.cbxQosMode.Name = "cbxQosMode";
            this.cbxQosMode.Size = new System.Drawing.Size(121, 21);
            this.cbxQosMode.TabIndex = 0;
            this.cbxQosMode.Text = null;
            this.cbxQosMode.SelectedIndexChanged += new System.EventHandler(this.cbxQosMode_SelectedIndexChanged);
            // 
            // epQos
            // 
            this.epQos.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.epQos.ContainerControl = this;
            // 
            // frmQosConfig
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(572, 246);
            this.Controls.Add(this.tblQosConfig);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lblQosMode);
            this.Controls.Add(this.cbxQosMode);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmQosConfig";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "qosFrmTitle";
            this.Text = "Ethernet QoS Configuration";
            this.tblQosConfig.ResumeLayout(false);
            this.tblQosConfig.PerformLayout();
            this.pnlPriorityRt.ResumeLayout(false);
            this.pnlPriorityRt.PerformLayout();
            this.pnlMirBe.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualBe)).EndInit();
            this.pnlMirCl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualCl)).EndInit();
            this.pnlMirNRt.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualNRt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightRt)).EndInit();
            this.pnlMirRt.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.nudMirManualRt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightBe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightNRt)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nudWeightCl)).EndInit();
            this.pnlPriorityNRt.ResumeLayout(false);
            this.pnlPriorityNRt.PerformLayout();
            this.pnlPriorityCl.ResumeLayout(false);
            this.pnlPriorityCl.PerformLayout();
            this.pnlPriorityBe.ResumeLayout(false);
            this.pnlPriorityBe.PerformLayout();
            this.panel13.ResumeLayout(false);
            this.panel13.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.epQos)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private WmuxCommonCS.CComboBox cbxQosMode;
        private System.Windows.Forms.Label lblQosMode;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TableLayoutPanel tblQosConfig;
        private System.Windows.Forms.Panel pnlMirBe;
        private WmuxCommonCS.CComboBox cbxMirBE;
        private WmuxCommonCS.CNumericUpDown nudMirManualBe;
        private System.Windows.Forms.Panel pnlMirCl;
        private WmuxCommonCS.CComboBox cbxMirCl;
        private WmuxCommonCS.CNumericUpDown nudMirManualCl;
        private System.Windows.Forms.Panel pnlMirNRt;
        private WmuxCommonCS.CComboBox cbxMirNRt;
        private WmuxCommonCS.CNumericUpDown nudMirManualNRt;
        private WmuxCommonCS.CNumericUpDown nudWeightRt;
        private System.Windows.Forms.Panel pnlMirRt;
        private WmuxCommonCS.CComboBox cbxMirRt;
        private WmuxCommonCS.CNumericUpDown nudMirManualRt;
        private System.Windows.Forms.Label lblRtGroup;
        private System.Windows.Forms.Label lblMirHeader;
        private System.Windows.Forms.Label lblPriorityHeader;
        private System.Windows.Forms.Label lblWeightHeader;
        private System.Windows.Forms.Label lblQueueHeader;
        private System.Windows.Forms.Label lblNtGroup;
        private System.Windows.Forms.Label lblControlledGroup;
        private System.Windows.Forms.Label lblBeGroup;
        private WmuxCommonCS.CNumericUpDown nudWeightBe;
        private WmuxCommonCS.CNumericUpDown nudWeightNRt;
        private WmuxCommonCS.CNumericUpDown nudWeightCl;
        private System.Windows.Forms.Panel pnlPriorityNRt;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityHighNRt;
        private System.Windows.Forms.Label label12;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityLowNRt;
        private System.Windows.Forms.Panel pnlPriorityCl;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityHighCl;
        private System.Windows.Forms.Label label13;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityLowCl;
        private System.Windows.Forms.Panel pnlPriorityBe;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityHighBe;
        private System.Windows.Forms.Label label14;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityLowBe;
        private WmuxCommonCS.CCheckBox chkRt;
        private WmuxCommonCS.CCheckBox chkNRt;
        private WmuxCommonCS.CCheckBox chkCl;
        private WmuxCommonCS.CCheckBox chkBe;
        private System.Windows.Forms.Panel panel13;
        private WmuxCommonCS.CLabelNotify lblRtWeightNotify;
        private System.Windows.Forms.Panel pnlPriorityRt;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityHighRt;
        private System.Windows.Forms.Label label11;
        private WmuxCommonCS.NumericalTextBox ntxtPriorityLowRt;
        private System.Windows.Forms.ErrorProvider epQos;
    }
}
