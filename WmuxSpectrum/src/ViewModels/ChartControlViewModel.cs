/*
 * Turns one spectrum chart's channel list into axis bounds and six point collections (layers) that
 * a chart view binds to. Each layer getter rebuilds its own collection on every read. It clears
 * the same ObservableCollection instance, then refills it from CloneChannels() only when a chart
 * is set and that layer's show flag is on, so reading a layer property is what refreshes it.
 * Update swaps in a new chart and raises change notifications for the title, timestamp, X axis
 * values and every layer, which makes the view read them again. ShowLayer changes a flag and reads
 * the matching getter, so the shared collection empties or refills in place.
 */
using Caliburn.Micro;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Media;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSpectrum.ViewModels
{
    /// <summary>
    /// Represent data binding helper class to spectrum chart
    /// </summary>
    public class ChartControlViewModel : LogoFX.ViewModels.ObjectViewModel
    {
        #region Consts
        private const int AXIS_Y_LABELS_INTERVAL = 5;
        private const int AXIS_Y_MIN = 0;
        private const int AXIS_Y_MAX = 60;
        /// <summary>
        /// Added to most plotted readings; for example a reading of -70 plots at 30, inside the 0
        /// to 60 Y range.
        /// </summary>
        private const int AXIS_Y_OFFSET = 100;

        /// <summary>
        /// Fixed height for ACS markers, independent of the channel reading.
        /// </summary>
        private const double ACS_Y_VALUE = 1;
        #endregion


        #region Members

        /// <summary>
        /// Null until a chart is given; every getter then returns its empty or default value.
        /// </summary>
        private WmuxDALIntefaces.ISpectrumChart _spectrumChart;

        /// <summary>
        /// Each layer collection is created once and never replaced; getters clear and refill this
        /// same instance, so a view bound to it keeps the same object.
        /// </summary>
        private readonly ObservableCollection<ChartValue> _channelsLayer = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _averagesLayer = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _acsLayer = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _cbwLayer = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _maxLayer = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _beaconRssLayer = new ObservableCollection<ChartValue>();

        /// <summary>
        /// Created by the constructor also when it gets no chart, since Update may give it one later.
        /// </summary>
        private readonly ChannelToColorConverter _channelToColorConverter;
        
        /// <summary>
        /// All layers start visible and ShowLayer changes these flags. _showDfsInfo hides no layer;
        /// it is passed to the color converter instead.
        /// </summary>
        private bool _showAcs = true;
        private bool _showChannels = true;
        private bool _showAverages = true;
        private bool _showCbw = true;
        private bool _showMax = true;
        private bool _showBeaconRss = true;
        private bool _tooltipEnabled = true;
        private bool _showDfsInfo = true;
        #endregion

        #region properties

        #region Header

        /// <summary>
        /// Chart title property to be shown at the header of the graph
        /// </summary>
        public String ChartTitle
        {
            get
            {
                if (_spectrumChart != null)
                {
                    return _spectrumChart.Title;
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Property indicating show/hide chart tooltips
        /// </summary>
        public bool TooltipEnabled
        {
            get { return _tooltipEnabled; }
            set
            {
                _tooltipEnabled = value;
                OnPropertyChanged(() => TooltipEnabled);
            }
        }

        /// <summary>
        /// Timestamp showing when was the last update taken
        /// </summary>
        public string TimeStamp
        {
            get
            {
                // The first channel's timestamp stands for the whole chart.
                if (_spectrumChart == null || _spectrumChart.Channels.Count == 0)
                    return string.Empty;

                return _spectrumChart.Channels[0].TimeStamp.ToString();
            }
        }
        #endregion

        #region Axis X properties
        public Double AxisXMinimum
        {
            get
            {
                // The axis is padded by one resolution step on each side of the channels; with no
                // chart or no channels it falls back to the range 0 to 1. Example: channels at
                // 5180 and 5185 give resolution 5, so the minimum is 5175.
                if (_spectrumChart == null || _spectrumChart.Channels.Count == 0)
                    return 0;
                
                return _spectrumChart.Channels.First().Frequency - Resolution;
            }
        }

        public Double AxisXMaximum
        {
            get
            {
                // Example: a last channel at 5320 with resolution 5 gives a maximum of 5325.
                if(_spectrumChart == null || _spectrumChart.Channels.Count == 0)
                    return 1;

                return _spectrumChart.Channels.Last().Frequency + Resolution;
            }
        }

        public Double AxisXInterval
        {
            get
            {
                // Counts the resolution steps the axis spans. For 60 channels 5 apart the span is
                // (295 + 10) / 5 = 61, which is over 50, so labels go every 20. For 30 channels
                // the span is 155 / 5 = 31, so labels go every 10.
                int diff = (int)((AxisXMaximum - AxisXMinimum) / Resolution);
                if (diff > 50)
                {
                    return Resolution * 4;
                }
                if (diff > 25)
                {
                    return Resolution * 2;
                }

                return Resolution;
            }
        }

        /// <summary>
        /// Frequency step between two neighbouring channels
        /// </summary>
        private Double Resolution
        {
            get
            {
                // Taken from the first two channels only; with fewer than two channels the step
                // defaults to 1.
                if (_spectrumChart != null && _spectrumChart.Channels.Count >= 2)
                    return _spectrumChart.Channels[1].Frequency - _spectrumChart.Channels[0].Frequency;

                return 1;
            }
        }
        #endregion 
        
        #region AxisY properties

        /// <summary>
        /// minimalynii y value - currently set as contant 0
        /// </summary>
        public int AxisYMinimum
        {
            get { return AXIS_Y_MIN; }
        }

        /// <summary>
        /// Maximal y value - currently set as static constant of 60
        /// </summary>
        public int AxisYMaximum
        {
            get { return AXIS_Y_MAX; }
        }

        /// <summary>
        /// Y axis lables interval - shuld be devidtble by y axis length
        /// </summary>
        public int AxisYLabelsInterval
        {
            get { return AXIS_Y_LABELS_INTERVAL; }
        }
        #endregion

        #region Layer properties

        public ObservableCollection<ChartValue> CBWLayer
        {
            get
            {
                // Builds a four-point outline that rises from the axis floor to CBWHeight plus the
                // offset, centered on the working frequency and CBW wide. Example: a working
                // frequency of 5500 and a CBW of 20 give points at 5490 and 5510. A working
                // frequency of 0, or one outside the current X axis range, leaves the layer empty.
                _cbwLayer.Clear();
                if (_spectrumChart != null && _showCbw)
                {
                    if (!_spectrumChart.WorkingFrequency.Equals(0) && 
                        _spectrumChart.WorkingFrequency >= AxisXMinimum &&
                        _spectrumChart.WorkingFrequency <= AxisXMaximum)
                    {
                        double halfCBWOffset = _spectrumChart.CBW/2;
                        var left = _spectrumChart.WorkingFrequency - halfCBWOffset;
                        var right = _spectrumChart.WorkingFrequency + halfCBWOffset;
                        var height = _spectrumChart.CBWHeight + AXIS_Y_OFFSET;

                        var tooltipText = string.Format("Channel BW = {0} [MHz]", _spectrumChart.CBW);

                        _cbwLayer.Add(new ChartValue { XValue = left, YValue = AxisYMinimum, TooltipText = tooltipText });
                        _cbwLayer.Add(new ChartValue { XValue = left, YValue = height, TooltipText = tooltipText });
                        _cbwLayer.Add(new ChartValue { XValue = right, YValue = height, TooltipText = tooltipText });
                        _cbwLayer.Add(new ChartValue { XValue = right, YValue = AxisYMinimum, TooltipText = tooltipText });
                    }
                }
                
                return _cbwLayer;
            }
        }


        public ObservableCollection<ChartValue> ChannelsLayer
        {
            get
            {
                // Adds one point per channel, with the frequency as both X value and label.
                _channelsLayer.Clear();
                if (_spectrumChart != null && _showChannels)
                {
                    _spectrumChart.CloneChannels().ForEach(channel =>
                    {
                        var chartValue = new ChartValue();
                        chartValue.XLabel = channel.Frequency.ToString();
                        chartValue.XValue = channel.Frequency;
                        chartValue.YValue = channel.CurrentValue + AXIS_Y_OFFSET;
                        // Tooltip priority: radar detection time first, then the channel's own
                        // Text, and otherwise "frequency, reading".
                        if (channel.IsRadarDetected)
                        {
                            chartValue.TooltipText = "Radar Detected: " + channel.RadarDetectedTimeStamp;
                        }
                        else if (!string.IsNullOrEmpty(channel.Text))
                        {
                            chartValue.TooltipText = channel.Text;
                        }
                        else
                        {
                            chartValue.TooltipText = channel.Frequency + ", " + channel.CurrentValue;
                        }
                        // The color comes from the converter with _showDfsInfo as its parameter,
                        // which is why toggling DfsInfo rebuilds this layer.
                        chartValue.ColorBrush = (Brush)_channelToColorConverter.Convert(channel, null, _showDfsInfo, null);

                        _channelsLayer.Add(chartValue);
                    });
                }
                return _channelsLayer;
            }
        }
        
        public ObservableCollection<ChartValue> ACSLayer
        {
            get
            {
                _acsLayer.Clear();
                if (_spectrumChart != null && _showAcs)
                {
                    // When no channel is flagged ACS the layer stays empty without cloning;
                    // flagged channels get a marker at the fixed ACS height rather than at their
                    // reading.
                    if (_spectrumChart.Channels.Any(channel => channel.IsAcs))
                    {
                        _spectrumChart.CloneChannels().ForEach(channel =>
                        {
                            if (channel.IsAcs)
                            {
                                _acsLayer.Add(new ChartValue
                                {
                                    XValue = channel.Frequency,
                                    YValue = ACS_Y_VALUE,
                                    TooltipText = channel.Frequency + ", " + channel.CurrentValue
                                });
                            }
                        });
                    }
                }

                return _acsLayer;
            }
        }

        public ObservableCollection<ChartValue> AveragesLayer
        {
            get
            {
                _averagesLayer.Clear();
                if (_spectrumChart != null && _showAverages)
                {
                    _spectrumChart.CloneChannels().ForEach(channel =>
                    {
                        var avg = channel.AverageValue + AXIS_Y_OFFSET;
                        // Averages whose offset value is not positive (an average of -100 or
                        // lower) are left out instead of being drawn at or below the axis floor.
                        if (avg > 0)
                        {
                            _averagesLayer.Add(new ChartValue
                            {
                                XValue = channel.Frequency,
                                YValue = avg,
                                TooltipText = !string.IsNullOrEmpty(channel.AvgText) ? channel.AvgText : "Average = " + channel.AverageValue
                            });
                        }
                    });
                }

                return _averagesLayer;
            }
        }
        
        public ObservableCollection<ChartValue> MaxLayer
        {
            get
            {
                _maxLayer.Clear();
                if (_spectrumChart != null && _showMax)
                {
                    // Unlike averages and beacon RSS, every channel gets a max point here, even
                    // one whose value falls below the axis floor.
                    _spectrumChart.CloneChannels().ForEach(channel => 
                        _maxLayer.Add(new ChartValue
                        {
                            XValue = channel.Frequency,
                            YValue = channel.MaxValue + AXIS_Y_OFFSET,
                            TooltipText = "Max = " + channel.MaxValue
                        }));
                }
                return _maxLayer;
            }
        }

        public ObservableCollection<ChartValue> BeaconRSSLayer
        {
            get
            {
                _beaconRssLayer.Clear();
                if (_spectrumChart != null && _showBeaconRss)
                {
                    _spectrumChart.CloneChannels().ForEach(channel => 
                        {
                            var maxBtsRss = channel.MaxBtsRss + AXIS_Y_OFFSET;
                            // Same rule as averages: a beacon RSS of -100 or lower is skipped.
                            if (maxBtsRss > 0)
                            {
                                _beaconRssLayer.Add(new ChartValue
                                    {
                                        XValue = channel.Frequency,
                                        YValue = maxBtsRss,
                                        TooltipText = SignalTitle + " = " + channel.MaxBtsRss
                                    });
                            }
                        });
                }
                return _beaconRssLayer;
            }
        }

        /// <summary>
        /// Prefix for beacon RSS tooltips; while it is unset, those tooltips start with " = ".
        /// </summary>
        public string SignalTitle { get; set; }
        #endregion
        #endregion

        #region Public methods

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="spectrumChart">spectrum chart to map to chart control</param>
        public ChartControlViewModel(WmuxDALIntefaces.ISpectrumChart spectrumChart)
        {
            _channelToColorConverter = new ChannelToColorConverter();
            // A null chart leaves the chart unset.
            if (spectrumChart == null)
            {
                return;
            }

            _spectrumChart = spectrumChart;
        }
        
        /// <summary>
        /// Show or hide layer
        /// </summary>
        /// <param name="layer">requested layer to be changed</param>
        /// <param name="show">true to show, false to hide</param>
        public void ShowLayer(Layers layer, bool show)
        {
            // Each case records whether the flag actually changes, stores the new value and picks
            // the matching layer getter.
            ObservableCollection<ChartValue> coll = null;
            Func<ObservableCollection<ChartValue>> func = null;
            bool needToUpdate = false;
            switch (layer)
            {
                case Layers.Acs:
                    needToUpdate = _showAcs != show;
                    _showAcs = show;
                    coll = _acsLayer;
                    func = () => ACSLayer;
                    break;
                case Layers.Averages:
                    needToUpdate = _showAverages != show;
                    _showAverages = show;
                    coll = _averagesLayer;
                    func = () => AveragesLayer;
                    break;
                case Layers.Cbw:
                    needToUpdate = _showCbw != show;
                    _showCbw = show;
                    coll = _cbwLayer;
                    func = () => CBWLayer;
                    break;
                case Layers.Channels:
                    needToUpdate = _showChannels != show;
                    _showChannels = show;
                    coll = _channelsLayer;
                    func = () => ChannelsLayer;
                    break;
                case Layers.Max:
                    needToUpdate = _showMax != show;
                    _showMax = show;
                    coll = _maxLayer;
                    func = () => MaxLayer;
                    break;
                // Tooltips have no layer collection, so coll stays null and nothing is rebuilt.
                case Layers.Tooltips:
                    TooltipEnabled = show;
                    break;
                // DfsInfo changes only channel colors, so it rebuilds the channels layer.
                case Layers.DfsInfo:
                    needToUpdate = _showDfsInfo != show;
                    _showDfsInfo = show;
                    coll = _channelsLayer;
                    func = () => ChannelsLayer;
                    break;
                case Layers.BeaconRss:
                    needToUpdate = _showBeaconRss != show;
                    _showBeaconRss = show;
                    coll = _beaconRssLayer;
                    func = () => BeaconRSSLayer;
                    break;
                default:
                    // An unknown layer is logged, and no flag or collection changes.
                    ErrorLogger.addToLog("Incorrect Layer was passed ({0})", layer.ToString(), LogLevel.ERROR);
                    break;
            }
            
            // Rebuilds only when the flag really changed. Calling the getter clears and refills
            // the shared collection in place, emptying it when hidden, and raises no
            // property-change notification.
            if (coll != null && needToUpdate)
            {
                func();
            }
        }

        /// <summary>
        /// Updates specturm data
        /// </summary>
        /// <param name="spectrumChart">The data to update
        /// <remarks>returns means that the underlying object has changed, and should notify update</remarks>
        /// </param>
        public void Update(WmuxDALIntefaces.ISpectrumChart spectrumChart)
        {
            // A null chart is accepted; the next reads then return empty layers, an empty title
            // and timestamp, and an X axis from 0 to 1.
            _spectrumChart = spectrumChart;
            // notify underlying property changes
            OnPropertyChanged(()=>ChartTitle);
            OnPropertyChanged(() => TimeStamp);
            OnPropertyChanged(() => AxisXMinimum);
            OnPropertyChanged(() => AxisXMaximum);
            OnPropertyChanged(() => AxisXInterval);
            // These notifications make the view read the layer getters again, and that read is
            // what rebuilds each collection from the new chart.
            OnPropertyChanged(() => ACSLayer);
            OnPropertyChanged(() => MaxLayer);
            OnPropertyChanged(() => AveragesLayer);
            OnPropertyChanged(() => CBWLayer);
            OnPropertyChanged(() => ChannelsLayer);
            OnPropertyChanged(() => BeaconRSSLayer);
        }
        #endregion

        #region ChartValue class

        /// <summary>
        /// Chart value class representing values of the charts
        /// </summary>
        public class ChartValue : LogoFX.ViewModels.ObjectViewModel
        {
            #region Members
            /// <summary>
            /// XLabel and ColorBrush are filled in only by the channels layer; the other layers
            /// leave them unset.
            /// </summary>
            private string _xLabel;
            private double _xValue;
            private double _yValue;
            private string _tooltipText;
            private Brush _brush;
            #endregion

            #region Properities
            /// <summary>
            /// label of the X axis
            /// </summary>
            public string XLabel
            {
                get { return _xLabel; }
                set 
                {
                    _xLabel = value;
                    OnPropertyChanged(() => XLabel);
                }
            }

            /// <summary>
            /// value for X axis
            /// </summary>
            public double XValue
            {
                get { return _xValue; }
                set
                {
                    _xValue = value;
                    OnPropertyChanged(() => XValue);
                }
            }

            /// <summary>
            /// Value for Y axis
            /// </summary>
            public double YValue
            {
                get { return _yValue; }
                set
                {
                    _yValue = value;
                    OnPropertyChanged(() => YValue);
                }
            }

            public string TooltipText
            {
                get { return _tooltipText; }
                set 
                { 
                    _tooltipText = value;
                    OnPropertyChanged(() => TooltipText);
                }
            }

            public Brush ColorBrush
            {
                get { return _brush; }
                set
                {
                    _brush = value;
                    OnPropertyChanged(() => ColorBrush);
                }
            }
            #endregion
        }
        #endregion
    }
}
