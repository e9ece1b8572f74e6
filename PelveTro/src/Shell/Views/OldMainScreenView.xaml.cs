using System.Windows.Controls;

namespace PelveTro.Shell.Views
{
    /// <summary>
    /// The Link (2K) main screen: 011's frmMDI (OldMainScreenViewModel.MainForm, an IfrmMDI) shown
    /// inside the WPF shell through a WindowsFormsHost.
    /// </summary>
    public partial class OldMainScreenView : UserControl
    {
        public OldMainScreenView()
        {
            InitializeComponent();
            DataContextChanged += (s, e) =>
            {
                var vm = e.NewValue as ViewModels.OldMainScreenViewModel;
                WFHostScreenView.HostForm(wfh, vm != null ? vm.MainForm : null);
            };
        }
    }
}
