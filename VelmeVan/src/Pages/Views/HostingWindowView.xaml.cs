using System.Windows;

namespace VelmeVan.Pages.Views
{
    /// <summary>The touch app's main window; IWindowManager finds it by HostingWindowViewModel's name.</summary>
    public partial class HostingWindowView : Window
    {
        public HostingWindowView()
        {
            InitializeComponent();
        }
    }
}
