namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of DateAndTimeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class DateAndTimeView : System.Windows.Controls.UserControl
    {
        public DateAndTimeView()
        {
            InitializeComponent();
        }
    }
}
