namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of GenerateKmzFileDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class GenerateKmzFileDialogView : System.Windows.Controls.UserControl
    {
        public GenerateKmzFileDialogView()
        {
            InitializeComponent();
        }
    }
}
