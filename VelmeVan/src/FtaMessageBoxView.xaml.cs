using System.Windows.Controls;

namespace VelmeVan
{
    /// <summary>The view of FtaMessageBoxViewModel (found by name by IWindowManager).</summary>
    public partial class FtaMessageBoxView : UserControl
    {
        public FtaMessageBoxView()
        {
            InitializeComponent();
        }
    }
}
