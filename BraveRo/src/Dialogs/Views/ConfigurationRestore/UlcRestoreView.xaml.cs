using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using BraveRo.Dialogs.ViewModels;

namespace BraveRo.Dialogs.Views.ConfigurationRestore
{
    // ReSharper disable once UnusedMember.Global
    /// <summary>
    /// Interaction logic for UlcRestoreView.xaml
    /// </summary>
    public partial class UlcRestoreView : Window
    {
        public UlcRestoreView()
        {
            // Builds the window from XAML and assigns the ClearButton and RestoreLabel fields.
            InitializeComponent();
        }
    }
}
