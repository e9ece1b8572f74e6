/*
 * Code-behind for the configuration restore window. The constructor only loads the layout defined
 * in XAML.
 */
using System.Windows;

namespace BraveRo.Dialogs.Views.ConfigurationRestore
{
    /// <summary>
    /// Interaction logic for ConfigurationRestoreView.xaml
    /// </summary>
    public partial class ConfigurationRestoreView : Window
    {
        public ConfigurationRestoreView()
        {
            InitializeComponent();
        }



    }


}
