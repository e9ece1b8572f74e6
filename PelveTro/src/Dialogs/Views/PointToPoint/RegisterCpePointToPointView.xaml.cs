namespace PelveTro.Dialogs.Views.PointToPoint
{
    /// <summary>The view of RegisterCpePointToPointViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RegisterCpePointToPointView : System.Windows.Controls.UserControl
    {
        public RegisterCpePointToPointView()
        {
            InitializeComponent();
        }
    }
}