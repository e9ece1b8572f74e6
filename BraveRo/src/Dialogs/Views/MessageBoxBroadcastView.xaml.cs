/*
 * Code-behind for the broadcast message box view. The constructor only loads the layout defined in
 * XAML.
 */
using System.Windows.Controls;
using BraveRo.Dialogs.ViewModels;

namespace BraveRo.Dialogs.Views
{
    /// <summary>
    /// Interaction logic for MessageBoxBroadcastView.xaml
    /// </summary>
    public partial class MessageBoxBroadcastView
    {
        public MessageBoxBroadcastView()
        {
            InitializeComponent();
        }
    }
}
