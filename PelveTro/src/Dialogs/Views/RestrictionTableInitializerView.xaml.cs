namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RestrictionTableInitializerViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RestrictionTableInitializerView : System.Windows.Controls.UserControl
    {
        public RestrictionTableInitializerView()
        {
            InitializeComponent();
        }
    }
}