using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Forms;


namespace PelveTro.Shell.Views
{
    /// <summary>
    /// Interaction logic for WFHostScreenView.xaml
    /// </summary>
    public partial class WFHostScreenView : Window
    {
        /// <summary>
        /// Setting Owner to the main window keeps this host window above the main window and closes
        /// it along with the main window.
        /// </summary>
        public WFHostScreenView()
        {
            InitializeComponent();
            this.Owner = System.Windows.Application.Current.MainWindow;
        }        
    }    
}
