using System.Windows;
using Caliburn.Micro;

namespace BraneRex.Shell.Views
{
    /// <summary>
    /// Interaction logic for ShellView.xaml
    /// </summary>
    public partial class ShellView : Window
    {
        /// <summary>
        /// Window that holds only the taskbar icon declared in its XAML.
        /// </summary>
        public ShellView()
        {
            InitializeComponent();
        }
        
    }
}
