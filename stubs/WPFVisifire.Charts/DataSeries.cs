// Stands in for Visifire's DataSeries, IDataPoint and DataPoint: a series holds data points whose
// YValue and LabelText raise PropertyChanged when they change.
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace Visifire.Charts
{
    public interface IDataPoint : INotifyPropertyChanged
    {
        double YValue { get; set; }
    }

    public class DataSeries
    {
        private readonly ObservableCollection<IDataPoint> _dataPoints = new ObservableCollection<IDataPoint>();

        public ObservableCollection<IDataPoint> DataPoints
        {
            get { return _dataPoints; }
        }
    }

    public class DataPoint : IDataPoint
    {
        private double _yValue;
        private string _labelText;

        public event PropertyChangedEventHandler PropertyChanged;

        public double YValue
        {
            get { return _yValue; }
            set { _yValue = value; OnPropertyChanged("YValue"); }
        }

        public string LabelText
        {
            get { return _labelText; }
            set { _labelText = value; OnPropertyChanged("LabelText"); }
        }

        private void OnPropertyChanged(string name)
        {
            var handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(name));
        }
    }
}
