using System.Windows;
using WmuxCommonCS;

namespace WmuxLogin.Shell.Views
{
    /// <summary>
    /// Interaction logic for PelveTroView.xaml
    /// </summary>
    public partial class PelveTroView : Window
    {
        /// <summary>
        /// The window state is chosen once, here; later registry changes never resize an open
        /// window.
        /// </summary>
        public PelveTroView()
        {
            InitializeComponent();

            // When the client mode RegKE exist this windows will be full screen
            WindowState = GlobalMethods.IsSurveyModeEnabledViaReg() ? WindowState.Maximized : WindowState.Normal;
        }
    }
}
