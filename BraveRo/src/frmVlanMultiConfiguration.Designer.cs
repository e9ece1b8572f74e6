namespace BraveRo
{
    partial class frmVlanMultiConfiguration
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
            this.ctlVlanTag = new BraveRo.ctlVlanTagConfig();
            this.ctlVlanMembership = new BraveRo.ctlVlanMembershipConfig();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cbxVlanMode = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // ctlVlanTag
            // 
            this.ctlVlanTag.Location = new System.Drawing.Point(0, 45);
            this.ctlVlanTag.Name = "ctlVlanTag";
            this.ctlVlanTag.Size = new System.Drawing.Size(635, 553);
            this.ctlVlanTag.TabIndex = 2;
            // 
            // ctlVlanMembership
            // 
            this.ctlVlanMembership.Location = new System.Drawing.Point(0, 45);
            this.ctlVlanMembership.Name = "ctlVlanMembership";
            this.ctlVlanMembership.Size = new System.Drawing.Size(635, 553);
            this.ctlVlanMembership.TabIndex = 3;
            // 
            // btnApply
            // 
            this.btnApply.Location = new System.Drawing.Point(466, 604);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 23);
            this.btnApply.TabIndex = 0;
            this.btnApply.Text = "OK";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApplyClickHandler);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(547, 604);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 1;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancelClickHandler);
            // 
            // cbxVlanMode
            // 
            this.cbxVlanMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxVlanMode.FormattingEnabled = true;
            this.cbxVlanMode.Location = new System.Drawing.Point(131, 12);
            this.cbxVlanMode.Name = "cbxVlanMode";
            this.cbxVlanMode.Size = new System.Drawing.Size(121, 21);
            this.cbxVlanMode.TabIndex = 4;
            this.cbxVlanMode.SelectedIndexChanged += new System.EventHandler(this.cbxVlanModeSelectedIndexChangedHandler);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(111, 13);
            this.label1.TabIndex = 5;
            this.label1.Text = "VLAN Working Mode:";
            // 
            // frmVlanMultiConfiguration
            // 
            this.AcceptButton = this.btnApply;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(634, 639);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cbxVlanMode);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.ctlVlanMembership);
            this.Controls.Add(this.ctlVlanTag);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.HelpButton = false;
            this.Name = "frmVlanMultiConfiguration";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "frmVlanMultiConfiguration";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private ctlVlanTagConfig ctlVlanTag;
        private ctlVlanMembershipConfig ctlVlanMembership;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ComboBox cbxVlanMode;
        private System.Windows.Forms.Label label1;
    }
}
