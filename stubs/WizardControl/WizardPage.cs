// Stand-in for the WizardControl library's page (WizardControl.WizardPage) and its event
// arguments: a panel that the wizard shows one at a time, with the heading and description
// that the wizard's banner displays while the page is current.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WizardControl
{
    public class WizardPage : Panel
    {
        private string m_heading = string.Empty;
        private string m_description = string.Empty;

        [DefaultValue("")]
        public string Heading
        {
            get { return m_heading; }
            set { m_heading = value ?? string.Empty; OnTextsChanged(); }
        }

        [DefaultValue("")]
        public string Description
        {
            get { return m_description; }
            set { m_description = value ?? string.Empty; OnTextsChanged(); }
        }

        private void OnTextsChanged()
        {
            Wizard wizard = Parent as Wizard;
            if (wizard != null && ReferenceEquals(wizard.CurrentPage, this))
                wizard.RefreshBanner();
        }
    }

    /// <summary>A page event: the page that is concerned.</summary>
    public class WizardPageEventArgs : EventArgs
    {
        public WizardPageEventArgs(WizardPage page) { Page = page; }
        public WizardPage Page { get; private set; }
    }

    /// <summary>Raised before a page shows: Cancel keeps the wizard where it is, DisableNext greys Next.</summary>
    public class WizardPageDisplayedEventArgs : WizardPageEventArgs
    {
        public WizardPageDisplayedEventArgs(WizardPage page) : base(page) { }
        public bool Cancel { get; set; }
        public bool DisableNext { get; set; }
    }

    /// <summary>
    /// Raised when Next is pressed on a page. NextPage is the number of the page to go to
    /// (0 = welcome page, 1..n = the pages in Controls order, n + 1 = summary page); the wizard
    /// moves only while both Valid and Continue stay true.
    /// </summary>
    public class WizardPageValidateEventArgs : WizardPageEventArgs
    {
        public WizardPageValidateEventArgs(WizardPage page, int nextPage) : base(page)
        {
            NextPage = nextPage;
            Valid = true;
            Continue = true;
        }
        public int NextPage { get; set; }
        public bool Valid { get; set; }
        public bool Continue { get; set; }
    }

    /// <summary>Raised before the summary page shows; NameValueIntroduction heads its text.</summary>
    public class WizardPageSummaryEventArgs : EventArgs
    {
        public string NameValueIntroduction { get; set; }
    }

    public delegate void WizardPageEventHandler(object sender, WizardPageEventArgs e);
    public delegate void WizardPageDisplayedEventHandler(object sender, WizardPageDisplayedEventArgs e);
    public delegate void WizardPageValidateEventHandler(object sender, WizardPageValidateEventArgs e);
    public delegate void WizardPageSummaryEventHandler(object sender, WizardPageSummaryEventArgs e);
}
