namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EHssConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EHssConfigView : System.Windows.Controls.UserControl
    {
        public EHssConfigView()
        {
            InitializeComponent();
        }
    }
}
