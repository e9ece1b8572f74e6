/*
 * Code-behind for the preferences window; it only loads the layout defined in XAML.
 */
using System.Windows;

namespace RW_Tools.Dialogs.Views
{
    /// <summary>The tools' preferences window (PreferencesScreenViewModel).</summary>
    public partial class PreferencesScreenView : Window
    {
        public PreferencesScreenView()
        {
            InitializeComponent();
        }
    }
}
