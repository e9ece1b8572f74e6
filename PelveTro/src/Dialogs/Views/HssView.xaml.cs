namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of HssViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class HssView : System.Windows.Controls.UserControl
    {
        public HssView()
        {
            InitializeComponent();
        }
    }
}
