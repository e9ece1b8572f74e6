namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ReplaceCpeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ReplaceCpeView : System.Windows.Controls.UserControl
    {
        public ReplaceCpeView()
        {
            InitializeComponent();
        }
    }
}