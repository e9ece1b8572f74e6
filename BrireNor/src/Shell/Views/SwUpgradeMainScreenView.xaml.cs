/*
 * Code-behind that only loads this view's XAML markup into the window.
 */
namespace BrireNor.Shell.Views
{
    public partial class SwUpgradeMainScreenView
    {
        public SwUpgradeMainScreenView()
        {
            InitializeComponent();
        }
    }
}
