namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityCpeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityCpeView : System.Windows.Controls.UserControl
    {
        public MobilityCpeView()
        {
            InitializeComponent();
        }
    }
}
