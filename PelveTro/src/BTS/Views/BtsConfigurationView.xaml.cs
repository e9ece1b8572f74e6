namespace PelveTro.BTS.Views
{
    /// <summary>The view of BtsConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BtsConfigurationView : System.Windows.Controls.UserControl
    {
        public BtsConfigurationView()
        {
            InitializeComponent();
        }
    }
}
