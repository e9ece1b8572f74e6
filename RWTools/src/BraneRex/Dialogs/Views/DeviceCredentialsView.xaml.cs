/*
 * Window of the device-credentials dialog, whose markup InitializeComponent loads.
 */
using System.Windows;

namespace BraneRex.Dialogs.Views
{
    /// <summary>The device-credentials dialog (DeviceCredentialsViewModel).</summary>
    public partial class DeviceCredentialsView : Window
    {
        public DeviceCredentialsView()
        {
            InitializeComponent();
        }
    }
}
