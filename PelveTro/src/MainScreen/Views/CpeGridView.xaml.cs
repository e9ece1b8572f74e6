using System.Windows.Controls;

namespace PelveTro.MainScreen.Views
{
    /// <summary>
    /// Interaction logic for CpeGridView.xaml
    /// </summary>
    public partial class CpeGridView : UserControl
    {
        /// <summary>
        /// Toolbar buttons bind the Presenter's commands, which act on the selected unit.
        /// </summary>
        public CpeGridView()
        {
            InitializeComponent();
        }
    }
}
