namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of AutomaticRealignmentPresenterViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AutomaticRealignmentPresenterView : System.Windows.Controls.UserControl
    {
        public AutomaticRealignmentPresenterView()
        {
            InitializeComponent();
        }
    }
}
