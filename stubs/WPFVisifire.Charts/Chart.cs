// Stands in for Visifire's Chart (a control holding X axes and data series), Title and Legend.
using System.Collections.ObjectModel;
using System.Windows.Controls;

namespace Visifire.Charts
{
    public class Chart : Control
    {
        private readonly ObservableCollection<Axis> _axesX = new ObservableCollection<Axis>();
        private readonly ObservableCollection<DataSeries> _series = new ObservableCollection<DataSeries>();

        public ObservableCollection<Axis> AxesX
        {
            get { return _axesX; }
        }

        public ObservableCollection<DataSeries> Series
        {
            get { return _series; }
        }
    }

    public class Title
    {
        public string Text { get; set; }
    }

    public class Legend
    {
    }
}
