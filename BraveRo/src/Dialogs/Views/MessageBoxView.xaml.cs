/*
 * Code-behind for the message box view. The constructor only loads the layout defined in XAML, and
 * nothing else runs here.
 */
using System.Windows;
using System.Windows.Controls;
using WmuxDALIntefaces.SwuAPI;

namespace BraveRo.Dialogs.Views
{
    /// <summary>
    /// Interaction logic for MessageBoxView.xaml
    /// </summary>
    public partial class MessageBoxView
    {
        public MessageBoxView()
        {
            InitializeComponent();
        }
    }
}
