namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of BtsPtPConfigurationViewModel, named by its UseView attribute.</summary>
    public partial class BtsConfigurationView : System.Windows.Controls.UserControl
    {
        public BtsConfigurationView()
        {
            InitializeComponent();
        }
    }
}
