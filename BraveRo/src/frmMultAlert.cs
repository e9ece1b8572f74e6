/*
 * Builds an alert dialog with an icon, a header message, Yes and No buttons, and an optional body
 * message that the More Info button expands and collapses. The constructor first sets the form to
 * its largest allowed size and takes the layout limits from that client area. It then sizes the
 * header to its measured text, shrinks the form to fit the top panel, places the controls and
 * centers the form. The body sits in a panel docked to fill below the top panel, so it only shows
 * once OpenIt makes the form taller than that panel; CloseIt shrinks it back. AlertResult reports
 * whether Yes was clicked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using WmuxCommonCS;

namespace BraveRo
{
    public class frmMultAlert : System.Windows.Forms.Form
    {
        /// <summary>
        /// Gaps between the client edge and the content; TOP_PADDING and BOTTOM_PADDING also
        /// account for the 8-pixel padding of pnlMoreInfo when the body is opened.
        /// </summary>
        private const int LEFT_PADDING = 8;
        private const int RIGHT_PADDING = 8;
        private const int TOP_PADDING = 8;
        private const int BOTTOM_PADDING = 8;
        private const int BUTTON_LEFT_PADDING = 4;
        private const int BUTTON_RIGHT_PADDING = 4;
        private const int BUTTON_TOP_PADDING = 4;
        private const int BUTTON_BOTTOM_PADDING = 4;
        private const int ICON_MESSAGE_PADDING = 15;
        private const int BODY_MESSAGE_PADDING = 30;

        private System.Windows.Forms.PictureBox pbxIcon;
        private System.Windows.Forms.RichTextBox rtbHeaderMessage;
        private System.Windows.Forms.Button cmdYes;
        private System.Windows.Forms.Button cmdNo;
        private System.Windows.Forms.Button cmdMoreInfo;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlMoreInfo;
        private System.Windows.Forms.RichTextBox rtbBodyMessage;
        private System.Windows.Forms.Panel pnlButtons;

        //Required designer variable.
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Set only by the Yes and No click handlers, so closing the form any other way leaves it
        /// false.
        /// </summary>
        private bool m_alertResult;
        /// <summary>
        /// Upper bounds for the whole form: 60% of the working area width and 90% of its height,
        /// used as clamps in SetOptimumSize.
        /// </summary>
        private int m_maxWidth;
        private int m_maxHeight;
        /// <summary>
        /// Client area at the maximum form size minus the outer padding; it limits how wide the
        /// header text may wrap and how tall the body may grow.
        /// </summary>
        private int m_maxLayoutWidth;
        private int m_maxLayoutHeight;
        private string m_headerText;
        private string m_bodyText;
        private string m_caption;
        private GlobalConsts.eNotifyIcon m_icon;
        /// <summary>
        /// Localized captions for the More Info button, chosen by whether the body is shown.
        /// </summary>
        readonly string OPENED_DIALOG;
        readonly string CLOSED_DIALOG;

        /// <summary>
        /// Any exception during setup is logged and swallowed, so the form may still be returned
        /// only partly sized.
        /// </summary>
        public frmMultAlert(GlobalConsts.eNotifyIcon p_icon, string p_caption, string p_headerText, string p_bodyText)
            : base()
        {
            //
            //Required for Windows Form Designer support
            //
            InitializeComponent();

            UIMethods.ApplyCultureToForm(this);
            OPENED_DIALOG = GlobalResource.frmMultAlertMsg_Opened;
            CLOSED_DIALOG = GlobalResource.frmMultAlertMsg_Closed;
            try
            {
                m_maxWidth = (int)(SystemInformation.WorkingArea.Width * 0.6);
                m_maxHeight = (int)(SystemInformation.WorkingArea.Height * 0.9);
                m_headerText = p_headerText;
                m_bodyText = p_bodyText;
                m_caption = p_caption;
                m_icon = p_icon;

                // The form must be at its maximum size before the next two lines, because the
                // layout limits are read from ClientSize.
                this.Size = new Size(m_maxWidth, m_maxHeight);

                m_maxLayoutWidth = ClientSize.Width - LEFT_PADDING - RIGHT_PADDING;
                m_maxLayoutHeight = ClientSize.Height - TOP_PADDING - BOTTOM_PADDING;

                this.Text = this.m_caption;
                cmdMoreInfo.Text = CLOSED_DIALOG;
                // The Tag holds the toggle state read by cmdMoreInfo_Click, replacing the string
                // the designer put there.
                cmdMoreInfo.Tag = eStates.eClosed;

                this.InitImage(this.m_icon);
                this.rtbHeaderMessage.Text = this.m_headerText;

                // With an empty body there is nothing to expand, so the toggle is disabled; a null
                // body skips this branch and is assigned.
                if (this.m_bodyText == "")
                {
                    this.cmdMoreInfo.Enabled = false;
                }
                else
                {
                    this.rtbBodyMessage.Text = this.m_bodyText;
                }

                // Order matters: SetOptimumSize and LayoutControls read the header width and
                // pnlTop height that this call sets.
                this.SetMessageSizeAndVisibility();

                this.SetOptimumSize();
                this.LayoutControls();

                this.CenterForm();
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //Overrides dispose so it can clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// pnlTop is docked to the top and pnlMoreInfo fills the rest, so the body's visibility
        /// depends only on how tall the form is. cmdYes and cmdNo are also the Accept and Cancel
        /// buttons, so Enter and Escape trigger them.
        /// </summary>
        private void InitializeComponent()
        {
            this.pbxIcon = new System.Windows.Forms.PictureBox();
            this.rtbHeaderMessage = new System.Windows.Forms.RichTextBox();
            this.cmdYes = new System.Windows.Forms.Button();
            this.cmdNo = new System.Windows.Forms.Button();
            this.cmdMoreInfo = new System.Windows.Forms.Button();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMoreInfo = new System.Windows.Forms.Panel();
            this.rtbBodyMessage = new System.Windows.Forms.RichTextBox();
            ((System.ComponentModel.ISupportInitialize)(this.pbxIcon)).BeginInit();
            this.pnlTop.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlMoreInfo.SuspendLayout();
            this.SuspendLayout();
            //
            //pbxIcon
            //
            this.pbxIcon.BackColor = System.Drawing.Color.Transparent;
            this.pbxIcon.Location = new System.Drawing.Point(8, 8);
            this.pbxIcon.Name = "pbxIcon";
            this.pbxIcon.Size = new System.Drawing.Size(32, 32);
            this.pbxIcon.TabIndex = 0;
            this.pbxIcon.TabStop = false;
            //
            //rtbHeaderMessage
            //
            this.rtbHeaderMessage.BackColor = System.Drawing.SystemColors.Control;
            this.rtbHeaderMessage.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.rtbHeaderMessage.Location = new System.Drawing.Point(56, 8);
            this.rtbHeaderMessage.Name = "rtbHeaderMessage";
            this.rtbHeaderMessage.ReadOnly = true;
            this.rtbHeaderMessage.Size = new System.Drawing.Size(120, 64);
            this.rtbHeaderMessage.TabIndex = 1;
            this.rtbHeaderMessage.Text = "";
            this.rtbHeaderMessage.Visible = false;
            //
            //cmdYes
            //
            this.cmdYes.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.cmdYes.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cmdYes.Location = new System.Drawing.Point(2, 2);
            this.cmdYes.Name = "cmdYes";
            this.cmdYes.Size = new System.Drawing.Size(76, 23);
            this.cmdYes.TabIndex = 2;
            this.cmdYes.Tag = "genTxt_Yes";
            this.cmdYes.Text = "&Yes";
            this.cmdYes.Click += new System.EventHandler(this.cmdYes_Click);
            //
            //cmdNo
            //
            this.cmdNo.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cmdNo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cmdNo.Location = new System.Drawing.Point(2, 32);
            this.cmdNo.Name = "cmdNo";
            this.cmdNo.Size = new System.Drawing.Size(76, 23);
            this.cmdNo.TabIndex = 3;
            this.cmdNo.Tag = "genTxt_No";
            this.cmdNo.Text = "&No";
            this.cmdNo.Click += new System.EventHandler(this.cmdNo_Click);
            //
            //cmdMoreInfo
            //
            this.cmdMoreInfo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.cmdMoreInfo.Location = new System.Drawing.Point(2, 72);
            this.cmdMoreInfo.Name = "cmdMoreInfo";
            this.cmdMoreInfo.Size = new System.Drawing.Size(76, 23);
            this.cmdMoreInfo.TabIndex = 4;
            this.cmdMoreInfo.Tag = "genTxt_MoreInfo";
            this.cmdMoreInfo.Text = "&More Info >>";
            this.cmdMoreInfo.Click += new System.EventHandler(this.cmdMoreInfo_Click);
            //
            //pnlTop
            //
            this.pnlTop.Controls.Add(this.pnlButtons);
            this.pnlTop.Controls.Add(this.rtbHeaderMessage);
            this.pnlTop.Controls.Add(this.pbxIcon);
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTop.Location = new System.Drawing.Point(0, 0);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(384, 112);
            this.pnlTop.TabIndex = 5;
            //
            //pnlButtons
            //
            this.pnlButtons.Controls.Add(this.cmdNo);
            this.pnlButtons.Controls.Add(this.cmdMoreInfo);
            this.pnlButtons.Controls.Add(this.cmdYes);
            this.pnlButtons.Location = new System.Drawing.Point(292, 6);
            this.pnlButtons.Name = "pnlButtons";
            this.pnlButtons.Size = new System.Drawing.Size(80, 100);
            this.pnlButtons.TabIndex = 5;
            //
            //pnlMoreInfo
            //
            this.pnlMoreInfo.Controls.Add(this.rtbBodyMessage);
            this.pnlMoreInfo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlMoreInfo.Location = new System.Drawing.Point(0, 112);
            this.pnlMoreInfo.Name = "pnlMoreInfo";
            this.pnlMoreInfo.Padding = new System.Windows.Forms.Padding(8);
            this.pnlMoreInfo.Size = new System.Drawing.Size(384, 135);
            this.pnlMoreInfo.TabIndex = 6;
            //
            //rtbBodyMessage
            //
            this.rtbBodyMessage.BackColor = System.Drawing.SystemColors.Control;
            this.rtbBodyMessage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rtbBodyMessage.Location = new System.Drawing.Point(8, 8);
            this.rtbBodyMessage.Name = "rtbBodyMessage";
            this.rtbBodyMessage.ReadOnly = true;
            this.rtbBodyMessage.Size = new System.Drawing.Size(368, 119);
            this.rtbBodyMessage.TabIndex = 0;
            this.rtbBodyMessage.Text = "";
            //
            //frmMultAlert
            //
            this.AcceptButton = this.cmdYes;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.cmdNo;
            this.ClientSize = new System.Drawing.Size(384, 247);
            this.Controls.Add(this.pnlMoreInfo);
            this.Controls.Add(this.pnlTop);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmMultAlert";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            ((System.ComponentModel.ISupportInitialize)(this.pbxIcon)).EndInit();
            this.pnlTop.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlMoreInfo.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Measures text wrapped at maxWidth and rounds both sides up to whole pixels. If measuring
        /// fails, it returns maxWidth by the button panel height so the layout still gets usable
        /// numbers.
        /// </summary>
        private System.Drawing.Size MeasureString(string str, int maxWidth, Font font)
        {
            try
            {
                Graphics g = this.CreateGraphics();
                SizeF size = g.MeasureString(str, font, maxWidth);
                g.Dispose();
                return new Size((int)Math.Ceiling(size.Width), (int)Math.Ceiling(size.Height));
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return new Size(maxWidth, pnlButtons.Height);
            }
        }

        private System.Drawing.Size MeasureString(string str, int maxWidth)
        {
            return this.MeasureString(str, maxWidth, this.Font);
        }

        /// <summary>
        /// Any icon value other than the three listed leaves the picture box empty, though its size
        /// stays unchanged.
        /// </summary>
        private void InitImage(GlobalConsts.eNotifyIcon p_icon)
        {
            try
            {
                switch (p_icon)
                {
                    case GlobalConsts.eNotifyIcon.ERROR:
                        this.pbxIcon.Image = new Icon(SystemIcons.Exclamation, new Size(32, 32)).ToBitmap();
                        break;
                    case GlobalConsts.eNotifyIcon.INFO:
                        this.pbxIcon.Image = new Icon(SystemIcons.Information, new Size(32, 32)).ToBitmap();
                        break;
                    case GlobalConsts.eNotifyIcon.QUESTION:
                        this.pbxIcon.Image = new Icon(SystemIcons.Question, new Size(32, 32)).ToBitmap();
                        break;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Switches the toggle to its opened state and grows the form to reveal the body.
        /// </summary>
        private void OpenIt()
        {
            try
            {
                this.cmdMoreInfo.Text = OPENED_DIALOG;
                this.cmdMoreInfo.Tag = eStates.eOpened;
                this.SetFullOpenedMessageSize();
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Restoring the optimum size sets the height back to pnlTop plus borders, which leaves
        /// pnlMoreInfo no room and hides the body.
        /// </summary>
        private void CloseIt()
        {
            try
            {
                this.cmdMoreInfo.Text = CLOSED_DIALOG;
                this.cmdMoreInfo.Tag = eStates.eClosed;
                this.SetOptimumSize();
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Centers using the working area's width and height, so a form larger than the area gets a
        /// negative offset.
        /// </summary>
        private void CenterForm()
        {
            int left, top;
            // get working area minus dock bars and start menu
            Rectangle workingArea = System.Windows.Forms.SystemInformation.WorkingArea;

            left = (workingArea.Width - Width) / 2;
            top = (System.Windows.Forms.SystemInformation.WorkingArea.Height - Height) / 2;

            Location = new Point(left, top);
        }

        /// <summary>
        /// Adds the body's needed height to the current form height. A blank body is hidden instead
        /// and the form keeps its size.
        /// </summary>
        private void SetFullOpenedMessageSize()
        {
            try
            {
                if (this.rtbBodyMessage.Text == null || this.rtbBodyMessage.Text.Trim().Length == 0)
                {
                    this.rtbBodyMessage.Size = Size.Empty;
                    this.rtbBodyMessage.Visible = false;
                }
                else
                {
                    // The text is wrapped at the box width minus a vertical scroll bar so that the
                    // measured lines still fit once that bar appears.
                    int newWidth = this.rtbBodyMessage.Width;
                    newWidth -= System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
                    Size newSize = this.MeasureString(rtbBodyMessage.Text, newWidth);
                    newSize.Width = newWidth + System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
                    // The body may take at most half the layout height. For example, with
                    // m_maxLayoutHeight 700 the cap is 350: a measured 120 becomes 120 plus the
                    // scroll bar height plus 30, while a measured 500 becomes 350 plus the scroll
                    // bar height and scrolls.
                    if (newSize.Height < this.m_maxLayoutHeight / 2)
                    {
                        newSize.Height = newSize.Height + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight + BODY_MESSAGE_PADDING;
                    }
                    else
                    {
                        newSize.Height = this.m_maxLayoutHeight / 2 + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight;
                    }

                    // The extra 16 pixels match the top and bottom padding of pnlMoreInfo around
                    // the body box.
                    this.Height += TOP_PADDING + newSize.Height + BOTTOM_PADDING;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sizes the header box to its text and makes pnlTop exactly as tall, or hides a blank
        /// header.
        /// </summary>
        private void SetMessageSizeAndVisibility()
        {
            try
            {
                // Header Message
                if (this.rtbHeaderMessage.Text == null || this.rtbHeaderMessage.Text.Trim().Length == 0)
                {
                    this.rtbHeaderMessage.Size = Size.Empty;
                    this.rtbHeaderMessage.Visible = false;
                }
                else
                {
                    // The wrap width is what is left beside the icon and buttons. For example,
                    // with a layout width of 584, a 32-pixel icon and an 80-pixel button panel, it
                    // is 584 - 47 - 84 = 453, minus the scroll bar width.
                    int maxWidth = this.m_maxLayoutWidth;
                    if (this.pbxIcon.Size.Width != 0)
                    {
                        // icon size + padding
                        maxWidth -= this.pbxIcon.Size.Width + ICON_MESSAGE_PADDING;
                    }
                    if (this.pnlButtons.Size.Width != 0)
                    {
                        // button size + padding
                        maxWidth -= this.pnlButtons.Size.Width + BUTTON_LEFT_PADDING;
                    }

                    maxWidth -= System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
                    Size maxSize = this.MeasureString(this.rtbHeaderMessage.Text, maxWidth);
                    maxSize.Width += System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
                    // The header is never shorter than the button panel, so the three buttons
                    // always fit inside pnlTop.
                    maxSize.Height = Math.Max(this.pnlButtons.Height, maxSize.Height) + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight;
                    this.rtbHeaderMessage.Size = maxSize;
                    this.pnlTop.Height = maxSize.Height;
                    this.rtbHeaderMessage.Visible = true;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Lays the row out left to right: the icon, then the header (the icon gap is skipped when
        /// the icon has no width), then the buttons 4 pixels after the header.
        /// </summary>
        private void LayoutControls()
        {
            this.pbxIcon.Location = new Point(LEFT_PADDING, TOP_PADDING);
            this.rtbHeaderMessage.Location = new Point(LEFT_PADDING + this.pbxIcon.Width + ICON_MESSAGE_PADDING * (this.pbxIcon.Width == 0 ? 0 : 1), TOP_PADDING);
            this.pnlButtons.Location = new Point(LEFT_PADDING + this.pbxIcon.Width + ICON_MESSAGE_PADDING * (this.pbxIcon.Width == 0 ? 0 : 1) + this.rtbHeaderMessage.Width + BUTTON_LEFT_PADDING, TOP_PADDING);
        }

        /// <summary>
        /// Frame thickness is the difference between the outer size and the client size, measured
        /// before resizing. The width sums the padding, icon, gap, header, buttons and frame, and
        /// the height is pnlTop plus frame, both clamped to the maximums.
        /// </summary>
        private void SetOptimumSize()
        {
            int borderLRWidth = this.Width - this.ClientSize.Width;
            int borderTBHeight = this.Height - this.ClientSize.Height;

            int middleWidth = this.rtbHeaderMessage.Width + ICON_MESSAGE_PADDING + pbxIcon.Width;
            int buttonWidth = this.pnlButtons.Width;

            int optimumHorizWidth = LEFT_PADDING + middleWidth + buttonWidth + RIGHT_PADDING + borderLRWidth;
            int optimumVertHeight = this.pnlTop.Height + borderTBHeight;

            int optimumVertHeight2 = Math.Min(optimumVertHeight, m_maxHeight);
            int optimumHorizWidth2 = Math.Min(optimumHorizWidth, m_maxWidth);

            this.Size = new Size(optimumHorizWidth2, optimumVertHeight2);
        }

        #region "Property"

        public bool AlertResult
        {
            get { return m_alertResult; }
        }

        #endregion

        #region "EventHandling"
        private void cmdYes_Click(object sender, System.EventArgs e)
        {
            this.m_alertResult = true;
            this.Close();
        }

        private void cmdNo_Click(object sender, System.EventArgs e)
        {
            this.m_alertResult = false;
            this.Close();
        }

        private void cmdMoreInfo_Click(object sender, System.EventArgs e)
        {
            // Requires Tag to hold an eStates value, which the constructor sets; each click flips
            // between the two states.
            switch ((eStates)cmdMoreInfo.Tag)
            {
                case eStates.eOpened:
                    CloseIt();
                    break;
                case eStates.eClosed:
                    OpenIt();
                    break;
            }
        }
        #endregion

        private enum eStates
        {
            eOpened,
            eClosed
        }
    }

}
