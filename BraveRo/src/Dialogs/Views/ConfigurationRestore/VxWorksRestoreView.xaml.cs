using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using BraveRo.Dialogs.ViewModels;

namespace BraveRo.Dialogs.Views
{
    // ReSharper disable once UnusedMember.Global
    /// <summary>
    /// Interaction logic for VxWorksRestoreView.xaml
    /// </summary>
    public partial class VxWorksRestoreView : Window
    {
        public VxWorksRestoreView()
        {
            // Builds the window content from VxWorksRestoreView.xaml; run it before touching any
            // element.
            InitializeComponent();
        }
    }
}
