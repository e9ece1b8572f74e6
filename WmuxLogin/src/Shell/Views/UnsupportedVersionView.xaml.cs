using System.Windows;

namespace WmuxLogin.Shell.Views
{
    /// <summary>
    /// Interaction logic for UnsupportedVersionView.xaml
    /// </summary>
    public partial class UnsupportedVersionView : Window
    {
        /// <summary>
        /// Only loads the markup from UnsupportedVersionView.xaml; no behaviour is added here.
        /// </summary>
        public UnsupportedVersionView()
        {
            InitializeComponent();
        }
    }
}
