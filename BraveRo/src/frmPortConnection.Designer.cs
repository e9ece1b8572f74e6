namespace BraveRo
{
    partial class frmPortConnection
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
            this.lan2sfpLbl = new System.Windows.Forms.Label();
            this.lan1lan2Lbl = new System.Windows.Forms.Label();
            this.lan1sfpLbl = new System.Windows.Forms.Label();
            this.btnOk = new System.Windows.Forms.Button();
            this.btCancel = new System.Windows.Forms.Button();
            this.lan1lan2Combo = new System.Windows.Forms.ComboBox();
            this.lan1sfpCombo = new System.Windows.Forms.ComboBox();
            this.lan2sfpCombo = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // lan2sfpLbl
            // 
            this.lan2sfpLbl.AutoSize = true;
            this.lan2sfpLbl.ForeColor = System.Drawing.Color.Blue;
            this.lan2sfpLbl.Location = new System.Drawing.Point(10, 78);
            this.lan2sfpLbl.Name = "lan2sfpLbl";
            this.lan2sfpLbl.Size = new System.Drawing.Size(66, 13);
            this.lan2sfpLbl.TabIndex = 4;
            this.lan2sfpLbl.Text = "LAN2 - SFP:";
            this.lan2sfpLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lan1lan2Lbl
            // 
            this.lan1lan2Lbl.AutoSize = true;
            this.lan1lan2Lbl.ForeColor = System.Drawing.Color.Blue;
            this.lan1lan2Lbl.Location = new System.Drawing.Point(10, 21);
            this.lan1lan2Lbl.Name = "lan1lan2Lbl";
            this.lan1lan2Lbl.Size = new System.Drawing.Size(73, 13);
            this.lan1lan2Lbl.TabIndex = 1;
            this.lan1lan2Lbl.Text = "LAN1 - LAN2:";
            this.lan1lan2Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lan1sfpLbl
            // 
            this.lan1sfpLbl.AutoSize = true;
            this.lan1sfpLbl.ForeColor = System.Drawing.Color.Blue;
            this.lan1sfpLbl.Location = new System.Drawing.Point(10, 48);
            this.lan1sfpLbl.Name = "lan1sfpLbl";
            this.lan1sfpLbl.Size = new System.Drawing.Size(66, 13);
            this.lan1sfpLbl.TabIndex = 3;
            this.lan1sfpLbl.Text = "LAN1 - SFP:";
            this.lan1sfpLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnOk
            // 
            this.btnOk.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOk.Location = new System.Drawing.Point(58, 113);
            this.btnOk.Name = "btnOk";
            this.btnOk.Size = new System.Drawing.Size(75, 23);
            this.btnOk.TabIndex = 45;
            this.btnOk.Text = "OK";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.OkClick);
            // 
            // btCancel
            // 
            this.btCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Location = new System.Drawing.Point(139, 113);
            this.btCancel.Name = "btCancel";
            this.btCancel.Size = new System.Drawing.Size(75, 23);
            this.btCancel.TabIndex = 46;
            this.btCancel.Text = "&Cancel";
            this.btCancel.UseVisualStyleBackColor = true;
            this.btCancel.Click += new System.EventHandler(this.CancelClick);
            // 
            // lan1lan2Combo
            // 
            this.lan1lan2Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.lan1lan2Combo.FormattingEnabled = true;
            this.lan1lan2Combo.Items.AddRange(new object[] {
            "Connected",
            "Disconnected"});
            this.lan1lan2Combo.Location = new System.Drawing.Point(88, 18);
            this.lan1lan2Combo.Name = "lan1lan2Combo";
            this.lan1lan2Combo.Size = new System.Drawing.Size(126, 21);
            this.lan1lan2Combo.TabIndex = 47;
            this.lan1lan2Combo.SelectedIndexChanged += new System.EventHandler(this.ConnectionValueChanged);
            // 
            // lan1sfpCombo
            // 
            this.lan1sfpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.lan1sfpCombo.FormattingEnabled = true;
            this.lan1sfpCombo.Items.AddRange(new object[] {
            "Connected",
            "Disconnected"});
            this.lan1sfpCombo.Location = new System.Drawing.Point(88, 46);
            this.lan1sfpCombo.Name = "lan1sfpCombo";
            this.lan1sfpCombo.Size = new System.Drawing.Size(126, 21);
            this.lan1sfpCombo.TabIndex = 48;
            this.lan1sfpCombo.SelectedIndexChanged += new System.EventHandler(this.ConnectionValueChanged);
            // 
            // lan2sfpCombo
            // 
            this.lan2sfpCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.lan2sfpCombo.FormattingEnabled = true;
            this.lan2sfpCombo.Items.AddRange(new object[] {
            "Connected",
            "Disconnected"});
            this.lan2sfpCombo.Location = new System.Drawing.Point(88, 76);
            this.lan2sfpCombo.Name = "lan2sfpCombo";
            this.lan2sfpCombo.Size = new System.Drawing.Size(126, 21);
            this.lan2sfpCombo.TabIndex = 49;
            this.lan2sfpCombo.SelectedIndexChanged += new System.EventHandler(this.ConnectionValueChanged);
            // 
            // frmPortConnection
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(226, 148);
            this.Controls.Add(this.lan1lan2Lbl);
            this.Controls.Add(this.lan2sfpCombo);
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.lan1sfpLbl);
            this.Controls.Add(this.lan1sfpCombo);
            this.Controls.Add(this.btCancel);
            this.Controls.Add(this.lan2sfpLbl);
            this.Controls.Add(this.lan1lan2Combo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPortConnection";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Port Connections";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label lan2sfpLbl;
        private System.Windows.Forms.Label lan1lan2Lbl;
        private System.Windows.Forms.Label lan1sfpLbl;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btCancel;
        private System.Windows.Forms.ComboBox lan1lan2Combo;
        private System.Windows.Forms.ComboBox lan1sfpCombo;
        private System.Windows.Forms.ComboBox lan2sfpCombo;
    }
}
