// Written for the build (no file of the project held it): BraveRo.frmDebug, the debug dialog that
// UIMethods.Debug_KeyDownHandler opens with the name/value pairs it collected from the form and
// its extra object.
using System.Collections.Generic;
using System.Windows.Forms;

namespace BraveRo
{
    public class frmDebug : Form
    {
        private readonly ListView lvwDebug;

        public frmDebug(List<KeyValuePair<string, string>> p_debugList)
        {
            Text = "Debug";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(500, 400);
            lvwDebug = new ListView { Name = "lvwDebug", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            lvwDebug.Columns.Add("Name", 200);
            lvwDebug.Columns.Add("Value", 280);
            if (p_debugList != null)
            {
                foreach (KeyValuePair<string, string> pair in p_debugList)
                {
                    lvwDebug.Items.Add(new ListViewItem(new[] { pair.Key, pair.Value }));
                }
            }
            Controls.Add(lvwDebug);
        }
    }
}
