namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of AlignAntennaBeamsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AlignAntennaBeamsView : System.Windows.Controls.UserControl
    {
        public AlignAntennaBeamsView()
        {
            InitializeComponent();
        }
    }
}
