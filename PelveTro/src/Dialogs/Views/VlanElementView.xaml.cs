namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of VlanElementViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class VlanElementView : System.Windows.Controls.UserControl
    {
        public VlanElementView()
        {
            InitializeComponent();
        }
    }
}