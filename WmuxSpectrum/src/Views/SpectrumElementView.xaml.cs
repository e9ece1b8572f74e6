using System.Windows.Controls;

namespace WmuxSpectrum.Views
{
    /// <summary>
    /// Interaction logic for SpectrumElementView.xaml
    /// </summary>
    public partial class SpectrumElementView : UserControl
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public SpectrumElementView()
        {
            // Loads the layout defined in the XAML; named elements stay null until this runs.
            InitializeComponent();
        }
    }
}
