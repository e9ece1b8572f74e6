using System.Windows.Controls;

namespace VelmeVan.AntAlignment.Views
{
    /// <summary>The view of one aim of the alignment page.</summary>
    public partial class AlignmentAimView : UserControl
    {
        public AlignmentAimView()
        {
            InitializeComponent();
        }
    }
}
