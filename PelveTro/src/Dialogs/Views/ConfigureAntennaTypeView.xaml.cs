namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ConfigureAntennaTypeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ConfigureAntennaTypeView : System.Windows.Controls.UserControl
    {
        public ConfigureAntennaTypeView()
        {
            InitializeComponent();
        }
    }
}
