namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityCpeDirectViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityCpeDirectView : System.Windows.Controls.UserControl
    {
        public MobilityCpeDirectView()
        {
            InitializeComponent();
        }
    }
}
