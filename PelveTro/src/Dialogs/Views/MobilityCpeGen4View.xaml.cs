namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityCpeGen4ViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityCpeGen4View : System.Windows.Controls.UserControl
    {
        public MobilityCpeGen4View()
        {
            InitializeComponent();
        }
    }
}
