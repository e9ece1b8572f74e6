using System.Windows.Controls;

namespace BraveRo.Dialogs.Views.ConfigurationRestore
{
    /// <summary>
    /// Interaction logic for FeatureDataView.xaml
    /// </summary>
    public partial class FeatureDataView : UserControl
    {
        public FeatureDataView()
        {
            // Builds the empty grid declared in FeatureDataView.xaml for this control.
            InitializeComponent();
        }
    }
}
