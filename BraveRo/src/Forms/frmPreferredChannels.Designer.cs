namespace BraveRo.Forms
{
    partial class frmPreferredChannels: BraveRo.FormEx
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
            this.btnUncheckAll = new System.Windows.Forms.Button();
            this.btnCheckAll = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.lstAvailableChannels = new WmuxCommonCS.WmuxChannelListView();
            this.clmChannel = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // btnUncheckAll
            // 
            this.btnUncheckAll.Location = new System.Drawing.Point(97, 125);
            this.btnUncheckAll.Name = "btnUncheckAll";
            this.btnUncheckAll.Size = new System.Drawing.Size(79, 26);
            this.btnUncheckAll.TabIndex = 9;
            this.btnUncheckAll.Tag = "frmServicesConfigurationTxt_btnDisableAll";
            this.btnUncheckAll.Text = "Clear All";
            this.btnUncheckAll.UseVisualStyleBackColor = true;
            this.btnUncheckAll.Click += new System.EventHandler(this.BtnUncheckAllClickHandler);
            // 
            // btnCheckAll
            // 
            this.btnCheckAll.Location = new System.Drawing.Point(12, 125);
            this.btnCheckAll.Name = "btnCheckAll";
            this.btnCheckAll.Size = new System.Drawing.Size(79, 26);
            this.btnCheckAll.TabIndex = 8;
            this.btnCheckAll.Tag = "genTxt_btnSelectAll";
            this.btnCheckAll.Text = "Select All";
            this.btnCheckAll.UseVisualStyleBackColor = true;
            this.btnCheckAll.Click += new System.EventHandler(this.BtnCheckAllClickHandler);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(319, 125);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(79, 26);
            this.btnCancel.TabIndex = 7;
            this.btnCancel.Tag = "genTxt_btnCancel";
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.BtnCancelClickHandler);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(234, 125);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(79, 26);
            this.btnOK.TabIndex = 6;
            this.btnOK.Tag = "genTxt_btnOk";
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.BtnOkClickHandler);
            // 
            // lstAvailableChannels
            // 
            this.lstAvailableChannels.CheckBoxes = true;
            this.lstAvailableChannels.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmChannel});
            this.lstAvailableChannels.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lstAvailableChannels.IsReadOnly = false;
            this.lstAvailableChannels.LabelWrap = false;
            this.lstAvailableChannels.Location = new System.Drawing.Point(12, 12);
            this.lstAvailableChannels.MultiSelect = false;
            this.lstAvailableChannels.Name = "lstAvailableChannels";
            this.lstAvailableChannels.Size = new System.Drawing.Size(386, 107);
            this.lstAvailableChannels.TabIndex = 5;
            this.lstAvailableChannels.UseCompatibleStateImageBehavior = false;
            this.lstAvailableChannels.View = System.Windows.Forms.View.List;
            // 
            // clmChannel
            // 
            this.clmChannel.Width = 76;
            // 
            // frmPreferredChannels
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(410, 162);
            this.Controls.Add(this.btnUncheckAll);
            this.Controls.Add(this.btnCheckAll);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lstAvailableChannels);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPreferredChannels";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "frmPreferredChannelsTitle";
            this.Text = "Preferred Channels";
            this.Load += new System.EventHandler(this.frmPreferedChannelsLoadHandler);
            this.ResumeLayout(false);

        }

        #endregion

        internal System.Windows.Forms.Button btnUncheckAll;
        internal System.Windows.Forms.Button btnCheckAll;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Button btnOK;
        internal WmuxCommonCS.WmuxChannelListView lstAvailableChannels;
        internal System.Windows.Forms.ColumnHeader clmChannel;
    }
}
