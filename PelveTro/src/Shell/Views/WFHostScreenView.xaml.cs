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
            DataContextChanged += (s, e) => HostForm(wfh, e.NewValue is ViewModels.WFHostScreenViewModel ? ((ViewModels.WFHostScreenViewModel)e.NewValue).WFDialog : null);
        }

        /// <summary>
        /// Puts a Windows Forms form (the dialog of WFHostScreenViewModel, 011's frmMDI of
        /// OldMainScreenViewModel) into the host as a child control.
        /// </summary>
        internal static void HostForm(WindowsFormsHost host, object form)
        {
            var control = form as System.Windows.Forms.Control;
            if (control == null)
                return;
            var winForm = control as System.Windows.Forms.Form;
            if (winForm != null)
            {
                winForm.TopLevel = false;
                winForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                winForm.Visible = true;
            }
            host.Child = control;
        }
    }    
}
