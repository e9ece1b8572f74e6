namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of MapControlViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MapControlView : System.Windows.Controls.UserControl
    {
        public MapControlView()
        {
            InitializeComponent();
            // The model's load-time setup runs when the view is loaded.
            Loaded += (sender, e) => ((ViewModels.MapControlViewModel)DataContext).OnLoaded();
        }
    }
}
