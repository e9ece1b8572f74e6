/*
 * Code-behind that only builds the XAML-defined login screen layout; it holds no logic of its own.
 */
using System.Windows;
using System.Windows.Controls;
using WmuxLogin.Shell.ViewModels;

namespace WmuxLogin.Shell.Views
{
    /// <summary>
    /// Interaction logic for LoginScreenView.xaml
    /// </summary>
    public partial class LoginScreenView : UserControl
    {
        public LoginScreenView()
        {
            InitializeComponent();
        }
    }
}
