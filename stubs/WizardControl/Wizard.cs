// Stand-in for the WizardControl library's wizard (WizardControl.Wizard): a WinForms control that
// walks a welcome page, the WizardPage children it holds (in Controls order) and a summary page,
// with Back/Next/Cancel buttons and the page events that 026's link wizards handle. Page numbers
// are 0 for the welcome page, 1..n for the pages and n + 1 for the summary page. The pages stay
// the first entries of Controls (ahead of the wizard's own controls in z-order too, so the order is
// never changed by BringToFront), so a page's number is Controls.IndexOf(page) + 1.
// Cancel and Done are raised under two names each (CancelledEvent/Cancelled, DoneEvent/Done), one
// list of handlers behind both.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WizardControl
{
    public class Wizard : UserControl
    {
        private const int BANNER_HEIGHT = 64;
        private const int BUTTONS_HEIGHT = 48;

        private readonly Panel m_banner = new Panel();
        private readonly Label m_lblHeading = new Label();
        private readonly Label m_lblDescription = new Label();
        private readonly PictureBox m_picBanner = new PictureBox();
        private readonly Panel m_welcome = new Panel();
        private readonly PictureBox m_picWelcome = new PictureBox();
        private readonly Label m_lblWelcomeHeading = new Label();
        private readonly Label m_lblWelcomeText = new Label();
        private readonly Panel m_summary = new Panel();
        private readonly PictureBox m_picSummary = new PictureBox();
        private readonly Label m_lblFinishHeading = new Label();
        private readonly Label m_lblFinishText = new Label();
        private readonly Label m_lblFinishClose = new Label();
        private readonly Label m_separator = new Label();
        private readonly Button m_back = new Button();
        private readonly Button m_next = new Button();
        private readonly Button m_cancel = new Button();

        private WizardPage m_currentPage;          // Nothing on the welcome and summary pages
        private bool m_onSummary;
        private readonly Stack<int> m_history = new Stack<int>();
        private bool m_navigating;

        private string m_title = string.Empty;
        private string m_backText = "< &Back";
        private string m_nextText = "&Next >";
        private string m_cancelText = "Cancel";
        private string m_doneText = "&Done";
        private string m_finishText = "&Finish";
        private string m_welcomeText = string.Empty;
        private string m_welcomeHeadingText = "Welcome to the <data> wizard";
        private string m_finishHeadingText = "Completing the <data> wizard";
        private string m_finishSuccessText = "You have successfully completed the <data> wizard.";
        private string m_finishCloseText = "To close this wizard, click Done.";
        private Image m_bannerBitmap;
        private Image m_welcomeBitmap;

        private EventHandler m_cancelled;
        private EventHandler m_done;

        public Wizard()
        {
            SuspendLayout();
            Size = new Size(497, 360);
            CloseForm = true;

            m_banner.BackColor = Color.White;
            m_banner.SetBounds(0, 0, Width, BANNER_HEIGHT);
            m_banner.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            m_lblHeading.Font = new Font(Font, FontStyle.Bold);
            m_lblHeading.SetBounds(20, 10, Width - 100, 18);
            m_lblDescription.SetBounds(36, 30, Width - 116, 30);
            m_picBanner.SetBounds(Width - 62, 4, 56, 56);
            m_picBanner.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            m_picBanner.SizeMode = PictureBoxSizeMode.Zoom;
            m_banner.Controls.AddRange(new Control[] { m_lblHeading, m_lblDescription, m_picBanner });

            InitEndPage(m_welcome, m_picWelcome, m_lblWelcomeHeading, m_lblWelcomeText, null);
            InitEndPage(m_summary, m_picSummary, m_lblFinishHeading, m_lblFinishText, m_lblFinishClose);

            m_separator.BorderStyle = BorderStyle.Fixed3D;
            m_separator.SetBounds(0, Height - BUTTONS_HEIGHT, Width, 2);
            m_separator.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            m_back.Name = "BackButton";
            m_next.Name = "NextButton";
            m_cancel.Name = "CancelButton";
            m_back.SetBounds(Width - 256, Height - 36, 75, 23);
            m_next.SetBounds(Width - 176, Height - 36, 75, 23);
            m_cancel.SetBounds(Width - 88, Height - 36, 75, 23);
            foreach (Button button in new[] { m_back, m_next, m_cancel })
                button.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            // The wizard's own handlers come first, so the callers' Click handlers run after the move.
            m_back.Click += (s, e) => GoBack();
            m_next.Click += (s, e) => GoNext();
            m_cancel.Click += (s, e) => DoCancel();

            Controls.AddRange(new Control[] { m_banner, m_welcome, m_summary, m_separator, m_back, m_next, m_cancel });
            ResumeLayout(false);
            ShowWelcome();
        }

        private void InitEndPage(Panel panel, PictureBox picture, Label heading, Label text, Label closeText)
        {
            panel.BackColor = Color.White;
            panel.SetBounds(0, 0, Width, Height - BUTTONS_HEIGHT);
            panel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            picture.SetBounds(0, 0, 164, panel.Height);
            picture.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            picture.SizeMode = PictureBoxSizeMode.StretchImage;
            heading.Font = new Font(Font.FontFamily, 12f, FontStyle.Bold);
            heading.SetBounds(176, 16, panel.Width - 188, 48);
            text.SetBounds(176, 72, panel.Width - 188, 120);
            panel.Controls.AddRange(new Control[] { picture, heading, text });
            if (closeText != null)
            {
                closeText.SetBounds(176, panel.Height - 40, panel.Width - 188, 30);
                closeText.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
                panel.Controls.Add(closeText);
            }
        }

        #region Events
        public event WizardPageDisplayedEventHandler BeforePageDisplayedEvent;
        public event WizardPageEventHandler AfterPageDisplayedEvent;
        public event WizardPageValidateEventHandler ValidatePageEvent;
        public event WizardPageSummaryEventHandler BeforeSummaryPageDisplayedEvent;

        public event EventHandler CancelledEvent { add { m_cancelled += value; } remove { m_cancelled -= value; } }
        public event EventHandler Cancelled { add { m_cancelled += value; } remove { m_cancelled -= value; } }
        public event EventHandler DoneEvent { add { m_done += value; } remove { m_done -= value; } }
        public event EventHandler Done { add { m_done += value; } remove { m_done -= value; } }
        #endregion

        #region Properties
        [Browsable(false)]
        public Button BackButton { get { return m_back; } }
        [Browsable(false)]
        public Button NextButton { get { return m_next; } }
        [Browsable(false)]
        public Button CancelButton { get { return m_cancel; } }

        /// <summary>The page on show, or Nothing on the welcome and summary pages.</summary>
        [Browsable(false)]
        public WizardPage CurrentPage { get { return m_currentPage; } }

        /// <summary>When true, Done and Cancel also close the form that holds the wizard.</summary>
        [DefaultValue(true)]
        public bool CloseForm { get; set; }

        /// <summary>The wizard's name, put in place of "&lt;data&gt;" in the heading texts.</summary>
        public string Title { get { return m_title; } set { m_title = value ?? string.Empty; RefreshTexts(); } }
        public string BackText { get { return m_backText; } set { m_backText = value; RefreshTexts(); } }
        public string NextText { get { return m_nextText; } set { m_nextText = value; RefreshTexts(); } }
        public string CancelText { get { return m_cancelText; } set { m_cancelText = value; RefreshTexts(); } }
        public string DoneText { get { return m_doneText; } set { m_doneText = value; RefreshTexts(); } }
        public string FinishText { get { return m_finishText; } set { m_finishText = value; RefreshTexts(); } }
        public string WelcomeText { get { return m_welcomeText; } set { m_welcomeText = value; RefreshTexts(); } }
        public string WelcomeHeadingText { get { return m_welcomeHeadingText; } set { m_welcomeHeadingText = value; RefreshTexts(); } }
        public string FinishHeadingText { get { return m_finishHeadingText; } set { m_finishHeadingText = value; RefreshTexts(); } }
        public string FinishSuccessText { get { return m_finishSuccessText; } set { m_finishSuccessText = value; RefreshTexts(); } }
        public string FinishCloseText { get { return m_finishCloseText; } set { m_finishCloseText = value; RefreshTexts(); } }

        public Image BannerBitmap { get { return m_bannerBitmap; } set { m_bannerBitmap = value; m_picBanner.Image = value; } }
        public Image WelcomeBitmap
        {
            get { return m_welcomeBitmap; }
            set { m_welcomeBitmap = value; m_picWelcome.Image = value; m_picSummary.Image = value; }
        }
        #endregion

        #region Pages
        private List<WizardPage> Pages
        {
            get
            {
                List<WizardPage> pages = new List<WizardPage>();
                foreach (Control control in Controls)
                {
                    WizardPage page = control as WizardPage;
                    if (page != null)
                        pages.Add(page);
                }
                return pages;
            }
        }

        private int CurrentIndex
        {
            get
            {
                if (m_onSummary)
                    return Pages.Count + 1;
                if (m_currentPage == null)
                    return 0;
                return Pages.IndexOf(m_currentPage) + 1;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            WizardPage page = e.Control as WizardPage;
            if (page == null)
                return;
            // Pages stay ahead of the wizard's own controls, in the order they were added.
            int pagesBefore = 0;
            foreach (Control control in Controls)
                if (control is WizardPage && !ReferenceEquals(control, page))
                    pagesBefore++;
            Controls.SetChildIndex(page, pagesBefore);
            page.Visible = ReferenceEquals(page, m_currentPage);
            RefreshButtons();
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            if (ReferenceEquals(e.Control, m_currentPage))
                m_currentPage = null;
            RefreshButtons();
        }

        /// <summary>Shows page number <paramref name="index"/> (0 welcome, 1..n pages, n + 1 summary).</summary>
        public void JumpToPage(int index)
        {
            int from = CurrentIndex;
            if (ShowPage(index) && from != CurrentIndex)
                m_history.Push(from);
        }

        private bool ShowPage(int index)
        {
            List<WizardPage> pages = Pages;
            if (index <= 0)
            {
                ShowWelcome();
                return true;
            }
            if (index > pages.Count)
            {
                WizardPageSummaryEventArgs summaryArgs = new WizardPageSummaryEventArgs();
                m_back.Enabled = true;
                m_next.Enabled = true;
                m_cancel.Enabled = true;
                if (BeforeSummaryPageDisplayedEvent != null)
                    BeforeSummaryPageDisplayedEvent(this, summaryArgs);
                HidePages(null);
                m_currentPage = null;
                m_onSummary = true;
                m_welcome.Visible = false;
                m_banner.Visible = false;
                m_summary.Visible = true;
                m_lblFinishText.Text = Fill(m_finishSuccessText) +
                    (string.IsNullOrEmpty(summaryArgs.NameValueIntroduction) ? string.Empty : Environment.NewLine + Environment.NewLine + summaryArgs.NameValueIntroduction);
                RefreshTexts();
                return true;
            }

            WizardPage page = pages[index - 1];
            WizardPageDisplayedEventArgs args = new WizardPageDisplayedEventArgs(page);
            m_back.Enabled = true;
            m_next.Enabled = true;
            if (BeforePageDisplayedEvent != null)
                BeforePageDisplayedEvent(this, args);
            if (args.Cancel)
                return false;

            m_onSummary = false;
            m_welcome.Visible = false;
            m_summary.Visible = false;
            m_banner.Visible = true;
            m_currentPage = page;
            HidePages(page);
            page.Visible = true;
            if (args.DisableNext)
                m_next.Enabled = false;
            RefreshBanner();
            RefreshTexts();
            if (AfterPageDisplayedEvent != null)
                AfterPageDisplayedEvent(this, new WizardPageEventArgs(page));
            return true;
        }

        private void ShowWelcome()
        {
            HidePages(null);
            m_currentPage = null;
            m_onSummary = false;
            m_banner.Visible = false;
            m_summary.Visible = false;
            m_welcome.Visible = true;
            m_back.Enabled = false;
            m_next.Enabled = true;
            RefreshTexts();
        }

        private void HidePages(WizardPage except)
        {
            foreach (WizardPage page in Pages)
                if (!ReferenceEquals(page, except))
                    page.Visible = false;
        }
        #endregion

        #region Buttons
        private void GoNext()
        {
            if (m_navigating)
                return;
            m_navigating = true;
            try
            {
                if (m_onSummary)
                {
                    if (m_done != null)
                        m_done(this, EventArgs.Empty);
                    CloseHostForm(DialogResult.OK);
                    return;
                }

                int from = CurrentIndex;
                int target = from + 1;
                if (m_currentPage != null)
                {
                    WizardPageValidateEventArgs args = new WizardPageValidateEventArgs(m_currentPage, target);
                    if (ValidatePageEvent != null)
                        ValidatePageEvent(this, args);
                    // A handler may have moved the wizard itself (JumpToPage); then it stays there.
                    if (!args.Valid || !args.Continue || from != CurrentIndex)
                        return;
                    target = args.NextPage;
                }
                if (ShowPage(target) && from != CurrentIndex)
                    m_history.Push(from);
            }
            finally
            {
                m_navigating = false;
            }
        }

        private void GoBack()
        {
            int count = Pages.Count;
            int target = CurrentIndex - 1;
            while (m_history.Count > 0)
            {
                int previous = m_history.Pop();
                if (previous <= count)
                {
                    target = previous;
                    break;
                }
            }
            ShowPage(Math.Max(0, Math.Min(target, count)));
        }

        private void DoCancel()
        {
            if (m_cancelled != null)
                m_cancelled(this, EventArgs.Empty);
            CloseHostForm(DialogResult.Cancel);
        }

        private void CloseHostForm(DialogResult result)
        {
            if (!CloseForm)
                return;
            Form form = FindForm();
            if (form != null)
            {
                form.DialogResult = result;
                form.Close();
            }
        }
        #endregion

        #region Texts
        private string Fill(string text)
        {
            return (text ?? string.Empty).Replace("<data>", m_title);
        }

        internal void RefreshBanner()
        {
            m_lblHeading.Text = m_currentPage == null ? string.Empty : m_currentPage.Heading;
            m_lblDescription.Text = m_currentPage == null ? string.Empty : m_currentPage.Description;
        }

        private void RefreshButtons()
        {
            RefreshTexts();
        }

        private void RefreshTexts()
        {
            m_back.Text = m_backText;
            m_cancel.Text = m_cancelText;
            if (m_onSummary)
                m_next.Text = m_doneText;
            else if (m_currentPage != null && CurrentIndex == Pages.Count)
                m_next.Text = m_finishText;
            else
                m_next.Text = m_nextText;
            m_lblWelcomeHeading.Text = Fill(m_welcomeHeadingText);
            m_lblWelcomeText.Text = Fill(m_welcomeText);
            m_lblFinishHeading.Text = Fill(m_finishHeadingText);
            m_lblFinishClose.Text = Fill(m_finishCloseText);
        }
        #endregion
    }
}
