/*
 * Code-behind that only loads this view's XAML markup for the device list.
 */
namespace BrireNor.Shell.Views
{
    public partial class SwuDeviceListView
    {
        public SwuDeviceListView()
        {
            InitializeComponent();
        }
    }
}
