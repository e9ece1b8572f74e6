// Stands in for the WPF Toolkit's chart DataPoint, which a part names in a using alias only.
namespace System.Windows.Controls.DataVisualization.Charting
{
    public abstract class DataPoint : Control
    {
    }
}
