/*
 * Collects a site's IP address and its read and write communities in a fixed-size modal dialog. It
 * starts blank for a new site, or comes prefilled with the address locked when the three-argument
 * constructor is used. Callers read IpAddress, ReadCommunity and WriteCommunity after ShowDialog
 * returns OK. Validation lives only in btOk_Click: Cancel closes through its preset DialogResult,
 * while OK is set only after both checks pass.
 */
using System;
using System.Net;
using System.Windows.Forms;
using WmuxCommonCS;

namespace BrireNor.WinForm
{
    /// <summary>
    /// Dialog of the upgrade screen that asks for a site's IP address and its read and write
    /// communities (add site; change community, where the address is given and fixed). OK is taken
    /// only with a valid IP address and a write community.
    /// </summary>
    public class frmAddSiteForSWU : Form
    {
        private readonly TextBox txIpAddress = new TextBox();
        private readonly TextBox txReadCommunity = new TextBox();
        private readonly TextBox txWriteCommunity = new TextBox();
        private readonly Button btOk = new Button();
        private readonly Button btCancel = new Button();
        /// <summary>
        /// Marks the offending box with its message, and is cleared on each OK click so only the
        /// latest failure shows.
        /// </summary>
        private readonly ErrorProvider epInput = new ErrorProvider();

        public frmAddSiteForSWU()
        {
            InitializeComponent();
        }

        /// <summary>For an existing site: the address is shown read-only, the communities may be changed.</summary>
        public frmAddSiteForSWU(string ipAddress, string readCommunity, string writeCommunity)
            : this()
        {
            txIpAddress.Text = ipAddress;
            txIpAddress.ReadOnly = true;
            txReadCommunity.Text = readCommunity;
            txWriteCommunity.Text = writeCommunity;
        }

        public string IpAddress
        {
            // Trimmed so that padded input still parses in btOk_Click; the community properties
            // return their text as typed.
            get { return txIpAddress.Text.Trim(); }
        }

        public string ReadCommunity
        {
            get { return txReadCommunity.Text; }
        }

        public string WriteCommunity
        {
            get { return txWriteCommunity.Text; }
        }

        private void InitializeComponent()
        {
            Text = GlobalResource.swuTxtSwuTitle;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new System.Drawing.Size(300, 140);

            AddRow("IP Address:", txIpAddress, 12);
            AddRow("Read Community:", txReadCommunity, 42);
            AddRow("Write Community:", txWriteCommunity, 72);
            txReadCommunity.UseSystemPasswordChar = true;
            txWriteCommunity.UseSystemPasswordChar = true;

            btOk.Text = "OK";
            btOk.Location = new System.Drawing.Point(132, 104);
            btOk.Click += btOk_Click;
            btCancel.Text = "Cancel";
            btCancel.DialogResult = DialogResult.Cancel;
            btCancel.Location = new System.Drawing.Point(214, 104);
            Controls.Add(btOk);
            Controls.Add(btCancel);
            AcceptButton = btOk;
            CancelButton = btCancel;
        }

        private void AddRow(string label, TextBox box, int top)
        {
            // The label sits 3 pixels below the box top so it lines up with the box text, and the
            // boxes span x 120 to 288 inside the 300-wide client area.
            Controls.Add(new Label { Text = label, Location = new System.Drawing.Point(12, top + 3), AutoSize = true });
            box.Location = new System.Drawing.Point(120, top);
            box.Width = 168;
            Controls.Add(box);
        }

        private void btOk_Click(object sender, EventArgs e)
        {
            epInput.Clear();
            IPAddress ip;
            if (!IPAddress.TryParse(IpAddress, out ip))
            {
                epInput.SetError(txIpAddress, GlobalResource.frmSoftwareUpgradeMainMsg_IPInvalid);
                return;
            }
            // Only the write community is required; an empty read community is accepted.
            if (string.IsNullOrEmpty(WriteCommunity))
            {
                epInput.SetError(txWriteCommunity, GlobalResource.ERROR_3030_WriteCommunityIncorrect);
                return;
            }
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
