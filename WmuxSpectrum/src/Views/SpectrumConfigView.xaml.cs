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

        // The text boxes' input goes to the view model's handlers (digits only, max frequency capped).
        private void OnPreviewTextInput(object sender, System.Windows.Input.TextCompositionEventArgs e)
        {
            ((ViewModels.SpectrumConfigViewModel)DataContext).PreviewTextInputHandler(e);
        }

        private void OnTextChanged(object sender, TextChangedEventArgs e)
        {
            ((ViewModels.SpectrumConfigViewModel)DataContext).TextChangedHandler(e);
        }
    }
}
