namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CpeEthernetViewModel and CpeEthernetPtPViewModel, found by the naming convention (CpeEthernetPtPViewModel names it by UseView).</summary>
    public partial class CpeEthernetView : System.Windows.Controls.UserControl
    {
        public CpeEthernetView()
        {
            InitializeComponent();
        }
    }
}
