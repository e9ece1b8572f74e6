using System.Windows.Controls;

namespace PelveTro.MainScreen.Views
{
    /// <summary>
    /// Interaction logic for CpeGridView.xaml
    /// </summary>
    public partial class CpeGridView : UserControl
    {
        /// <summary>
        /// Toolbar buttons use x:Name, which Caliburn.Micro binds by convention to view-model
        /// actions of the same name.
        /// </summary>
        public CpeGridView()
        {
            InitializeComponent();
        }
    }
}
