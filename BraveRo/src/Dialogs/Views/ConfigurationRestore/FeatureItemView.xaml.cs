using System.Windows.Controls;

namespace BraveRo.Dialogs.Views.ConfigurationRestore
{
    /// <summary>
    /// Interaction logic for FeatureItemView.xaml
    /// </summary>
    public partial class FeatureItemView : UserControl
    {
        public FeatureItemView()
        {
            // Builds the empty grid declared in FeatureItemView.xaml for this control.
            InitializeComponent();
        }
    }
}
