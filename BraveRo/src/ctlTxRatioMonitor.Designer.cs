using System; using System.Globalization; 
namespace BraveRo
{
    partial class ctlTxRatioMonitor
    {
        private System.ComponentModel.IContainer components = null;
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
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem(new string[] {
            ""}, -1, System.Drawing.Color.Empty, System.Drawing.SystemColors.Window, new System.Drawing.Font("Tahoma", 9.75F));
            this.lstTxRatio = new WmuxCommonCS.ListViewEx();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // lstRxRatio
            // 
            this.lstTxRatio.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.lstTxRatio.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1});
            this.lstTxRatio.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lstTxRatio.Enabled = false;
            this.lstTxRatio.Font = new System.Drawing.Font("Tahoma", 9.75F);
            this.lstTxRatio.GridLines = true;
            this.lstTxRatio.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            listViewItem1.UseItemStyleForSubItems = false;
            this.lstTxRatio.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1});
            this.lstTxRatio.LabelWrap = false;
            this.lstTxRatio.Location = new System.Drawing.Point(0, 0);
            this.lstTxRatio.Name = "lstRxRatio";
            this.lstTxRatio.OwnerDraw = true;
            this.lstTxRatio.Scrollable = false;
            this.lstTxRatio.Size = new System.Drawing.Size(469, 25);
            this.lstTxRatio.SmallImageList = this.imageList1;
            this.lstTxRatio.TabIndex = 0;
            this.lstTxRatio.UseCompatibleStateImageBehavior = false;
            this.lstTxRatio.View = System.Windows.Forms.View.Details;
            this.lstTxRatio.DrawItem += new System.Windows.Forms.DrawItemEventHandler(lstRxRatio_DrawItem);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "";
            this.columnHeader1.Width = 467;
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(24, 24);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // ctlTxRatioMonitor
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lstTxRatio);
            this.Name = "ctlTxRatioMonitor";
            this.Size = new System.Drawing.Size(469, 25);
            this.ResumeLayout(false);

        }
        #endregion
        private WmuxCommonCS.ListViewEx lstTxRatio;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ImageList imageList1;
    }
}
