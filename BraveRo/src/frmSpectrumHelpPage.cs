// Written for the build (no file of the project held it): the help page that frmSpectrumView's
// Help menu opens: what the spectrum charts show and how to use them.
using System.Windows.Forms;

namespace BraveRo
{
    public class frmSpectrumHelpPage : Form
    {
        private const string HELP_TEXT =
            "Spectrum View\r\n\r\n" +
            "Each chart shows the signal level (dBm) measured by one antenna of a site over the scanned frequencies.\r\n\r\n" +
            "Max: the highest level measured at each frequency since the analysis started.\r\n" +
            "Average: the average of the levels measured at each frequency.\r\n" +
            "DFS: channels in which radar was detected.\r\n" +
            "Current channel: the channel the link works in.\r\n\r\n" +
            "Start runs the analysis, Stop ends it, Restart clears the collected data and starts again. " +
            "Right-click a chart to show or hide the curves, to zoom, or to copy or save the image; " +
            "the File menu saves the image and the collected data.";

        public frmSpectrumHelpPage()
        {
            Text = "Spectrum View Help";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(420, 260);
            MinimizeBox = false;
            TextBox txtHelp = new TextBox { Name = "txtHelp", Multiline = true, ReadOnly = true, Dock = DockStyle.Fill, ScrollBars = ScrollBars.Vertical, Text = HELP_TEXT };
            Button btnClose = new Button { Name = "btnClose", Text = "Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(txtHelp);
            Controls.Add(btnClose);
            AcceptButton = btnClose;
            CancelButton = btnClose;
        }
    }
}
