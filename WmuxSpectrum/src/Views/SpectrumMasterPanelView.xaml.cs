using System.Windows.Controls;

namespace WmuxSpectrum.Views
{
    /// <summary>
    /// Interaction logic for SpectrumMasterPanelView.xaml
    /// </summary>
    public partial class SpectrumMasterPanelView : UserControl
    {
        #region Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        public SpectrumMasterPanelView()
        {
            // Loads the layout defined in the XAML; named elements stay null until this runs.
            InitializeComponent();
        }
        #endregion
    }
}
