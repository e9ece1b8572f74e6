namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of DualAntennaModeSelectionViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class DualAntennaModeSelectionView : System.Windows.Controls.UserControl
    {
        public DualAntennaModeSelectionView()
        {
            InitializeComponent();
        }
    }
}
