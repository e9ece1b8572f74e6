/*
 * Code-behind that only loads this view's XAML markup for device recovery.
 */
namespace BrireNor.Shell.Views
{
    public partial class SwuDeviceRecoveryView
    {
        public SwuDeviceRecoveryView()
        {
            InitializeComponent();
        }
    }
}
