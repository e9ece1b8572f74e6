/*
 * Code-behind for the bulk configuration window; its constructor only loads the XAML-defined
 * content through InitializeComponent.
 */
using Caliburn.Micro;
using System.Windows;

namespace PelveTro.Dialogs.Views.BulkConfig
{
    /// <summary>
    /// Interaction logic for BulkConfigurationView.xaml
    /// </summary>
    public partial class BulkConfigurationView : Window
    {
        public BulkConfigurationView()
        {
            InitializeComponent();
        }
    }
}
