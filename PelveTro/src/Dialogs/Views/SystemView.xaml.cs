namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SystemViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SystemView : System.Windows.Controls.UserControl
    {
        public SystemView()
        {
            InitializeComponent();
        }
    }
}