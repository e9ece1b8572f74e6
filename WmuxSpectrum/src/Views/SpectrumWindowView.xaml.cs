using System.Windows;

namespace WmuxSpectrum.Views
{
    /// <summary>
    /// Interaction logic for SpectrumWindowView.xaml
    /// </summary>
    public partial class SpectrumWindowView : Window
    {
        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public SpectrumWindowView()
        {
            // Loads the layout defined in the XAML; named elements stay null until this runs.
            InitializeComponent();
        }
        #endregion
    }
}
