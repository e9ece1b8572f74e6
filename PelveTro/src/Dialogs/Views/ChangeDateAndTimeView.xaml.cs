namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChangeDateAndTimeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChangeDateAndTimeView : System.Windows.Controls.UserControl
    {
        public ChangeDateAndTimeView()
        {
            InitializeComponent();
        }
    }
}
