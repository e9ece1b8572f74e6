using System.Windows.Controls;

namespace WmuxSpectrum.Views
{
    /// <summary>
    /// Interaction logic for SpectrumConfigView.xaml
    /// </summary>
    public partial class SpectrumConfigView : UserControl
    {
        public SpectrumConfigView()
        {
            // Loads the layout defined in the XAML; named elements stay null until this runs.
            InitializeComponent();
        }
    }
}
