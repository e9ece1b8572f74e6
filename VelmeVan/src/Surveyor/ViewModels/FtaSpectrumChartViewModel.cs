/*
 * Turns two spectrum sources, one per antenna, into bindable chart points and axis settings for a
 * spectrum chart. Source A alone drives the X axis and the time stamp. The resolution is the
 * spacing of its first two channels, and the axis extends one resolution step beyond its first and
 * last channel. Each layer getter clears and refills its collection from the current source on
 * every read, so the view gets fresh points whenever a change notification for that layer is
 * raised. Update swaps both sources and raises those notifications, and ShowLayer toggles the
 * channel layers in the same way.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Media;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Linq;

namespace VelmeVan.Surveyor.ViewModels
{
    public class FtaSpectrumChartViewModel : ObjectViewModel
    {
        #region Constants
        /// <summary>
        /// Y-axis label step, used with the fixed 0 to 60 range below.
        /// </summary>
        private const int AXIS_Y_LABELS_INTERVAL = 40;
        private const int AXIS_Y_MIN = 0;
        /// <summary>
        /// With AXIS_Y_OFFSET at 100, the 0 to 60 range shows average values from -100 to -40; an
        /// average of -70 is drawn at 30.
        /// </summary>
        private const int AXIS_Y_MAX = 60;
        private const int AXIS_Y_OFFSET = 100;//Value is added to the signals so that the lover signal is displayed in the bottom.
        /// <summary>
        /// Also returned as AxisXMaximum when source A has no channels, so an empty chart spans 0
        /// to 1.
        /// </summary>
        private const double ACS_Y_VALUE = 1; // It doesn't really matter the value because we don't display values where x axis passes
        #endregion

        #region Private members
        /// <summary>
        /// Both sources are replaced by Update; a null source empties its layer, and a null source
        /// A makes every X-axis value fall back to its default.
        /// </summary>
        private ISpectrumChart _spectrumChartA;
        private ISpectrumChart _spectrumChartB;
        /// <summary>
        /// The collection instances stay the same for the life of the object, so the view stays
        /// bound to them; the getters only clear and refill them.
        /// </summary>
        private readonly ObservableCollection<ChartValue> _channelsLayerA = new ObservableCollection<ChartValue>();
        private readonly ObservableCollection<ChartValue> _channelsLayerB = new ObservableCollection<ChartValue>();
        #endregion

        #region Properties
        public string ChartTitle { get; private set; }

        /// <summary>
        /// When false, both layer getters return empty collections; only ShowLayer changes it.
        /// </summary>
        bool _showChannels = true;

        private bool _tooltipEnabled = true;
        /// <summary>
        /// Raises a change notification on every set, even when the value is unchanged.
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
        #endregion

        #region Dependency Properties

        #region Axis X

        public string TimeStamp
        {
            // Uses the first channel of source A; gives an empty string when A is null or has no
            // channels.
            get { return _spectrumChartA == null || _spectrumChartA.Channels.Count == 0 ? string.Empty : _spectrumChartA.Channels[0].TimeStamp.ToString(); }
        }

        public double AxisXMinimum
        {
            get
            {
                // Example: channels at 5180 and 5200 give a resolution of 20, so the minimum is
                // 5160.
                return _spectrumChartA == null || _spectrumChartA.Channels.Count == 0 ? 0 : (_spectrumChartA.Channels.First().Frequency - Resolution);
            }
        }

        public double AxisXMaximum
        {
            // Example: a last channel at 5760 with resolution 20 gives 5780.
            get { return _spectrumChartA == null || _spectrumChartA.Channels.Count == 0 ? ACS_Y_VALUE : (_spectrumChartA.Channels.Last().Frequency + Resolution); }
        }


        public double AxisXInterval
        {
            get
            {
                // Counts resolution steps across the axis to thin out the labels. Example: 30
                // channels 20 apart starting at 5180 give (5780 - 5160) / 20 = 31 columns; that is
                // over 25, so labels go every 40.
                var numberOfCols = (int)((AxisXMaximum - AxisXMinimum) / Resolution);
                if (numberOfCols > 50)
                {
                    return Resolution * 4;
                }
                if (numberOfCols > 25)
                {
                    return Resolution * 2;
                }
                return Resolution;
            }
        }

        private double Resolution
        {
            get
            {
                // Takes only the first two channels of A, so it holds only if the channels are
                // evenly spaced; a null source or fewer than two channels gives 1.
                return (_spectrumChartA == null || _spectrumChartA.Channels.Count < 2) ? 1 : _spectrumChartA.Channels[1].Frequency - _spectrumChartA.Channels[0].Frequency;
            }
        }
        #endregion

        #region Axis Y
        public int AxisYMinimum
        {
            get { return AXIS_Y_MIN; }
        }

        public int AxisYMaximum
        {
            get{return AXIS_Y_MAX;}
        }

        public int AxisYLabelsInterval
        {
            get { return AXIS_Y_LABELS_INTERVAL; }
        }
        #endregion

        /// <summary>
        /// Rebuilt on every read: each channel becomes one point at its frequency, with its average
        /// plus AXIS_Y_OFFSET as the height, and the same instance is returned each time.
        /// </summary>
        public ObservableCollection<ChartValue> ChannelsLayerA
        {
            get
            {
                _channelsLayerA.Clear();

                if (_spectrumChartA != null)
                {
                    // Channels
                    if (_showChannels)
                    {
                        _spectrumChartA.Channels.ForEach(channel =>
                        {
                            var chartValue = new ChartValue
                            {
                                XLabel = channel.Frequency.ToString(),
                                XValue = channel.Frequency,
                                YValue = channel.AverageValue + AXIS_Y_OFFSET
                            };

                            // Tooltip priority: a radar detection wins over the channel text, and
                            // the text wins over a plain "frequency, current value" pair; the
                            // tooltip shows CurrentValue while the height uses AverageValue.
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
                            _channelsLayerA.Add(chartValue);
                        });
                    }
                }

                return _channelsLayerA;
            }
        }

        /// <summary>
        /// Built the same way as ChannelsLayerA but from source B, so points from the two layers
        /// line up only where both sources list the same frequencies.
        /// </summary>
        public ObservableCollection<ChartValue> ChannelsLayerB
        {
            get
            {
                _channelsLayerB.Clear();

                if (_spectrumChartB != null)
                {
                    // Channels
                    if (_showChannels)
                    {
                        _spectrumChartB.Channels.ForEach(channel =>
                        {
                            var chartValue = new ChartValue
                            {
                                XLabel = channel.Frequency.ToString(),
                                XValue = channel.Frequency,
                                YValue = channel.AverageValue + AXIS_Y_OFFSET
                            };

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
                            _channelsLayerB.Add(chartValue);
                        });
                    }
                }

                return _channelsLayerB;
            }
        }

        #endregion

        public string SignalTitle { get; set; }

        #region Constructors
        /// <summary>
        /// The first sources come from the element's model, AntenaA for layer A and AntenaB for
        /// layer B; the element is also kept as Parent.
        /// </summary>
        public FtaSpectrumChartViewModel(FtaSpectrumElementViewModel ftaSpectrumElement, string title)
        {
            Parent = ftaSpectrumElement;

            ChartTitle = title;

            _spectrumChartA = ftaSpectrumElement.Model.AntenaA;
            _spectrumChartB = ftaSpectrumElement.Model.AntenaB;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Only Layers.Channels is handled; any other value is logged as a warning and ignored.
        /// </summary>
        public void ShowLayer(Layers layer, bool show)
        {
            if (layer == Layers.Channels)
            {
                // Notifications are raised only when the flag actually changes, so repeating the
                // same call does not rebuild the layers.
                var updateLayer = _showChannels != show;
                _showChannels = show;
                if ((_channelsLayerA != null) & (_channelsLayerB != null) & updateLayer)
                {
                    NotifyOfPropertyChange(() => ChannelsLayerA);
                    NotifyOfPropertyChange(() => ChannelsLayerB);
                }
            }
            else
            {
                ErrorLogger.addToLog("Incorrect Layer was passed ({0})", layer.ToString(), LogLevel.warn);
            }
        }


        /// <summary>
        /// The first argument feeds layer A and every axis value; the second feeds only layer B.
        /// </summary>
        public void Update(ISpectrumChart spectrumChart1,ISpectrumChart spectrumChart2)
        {
            _spectrumChartA = spectrumChart1;
            _spectrumChartB = spectrumChart2;

            OnPropertyChanged(() => ChartTitle);
            OnPropertyChanged(() => TimeStamp);
            OnPropertyChanged(() => AxisXMinimum);
            OnPropertyChanged(() => AxisXMaximum);
            OnPropertyChanged(() => AxisXInterval);
            // These notifications make bound views read the layer getters again, which is what
            // rebuilds the point collections.
            OnPropertyChanged(() => ChannelsLayerA);
            OnPropertyChanged(() => ChannelsLayerB);
        }
        #endregion

        #region Utils

        /// <summary>
        /// One bindable chart point; each setter raises a change notification for its own property.
        /// </summary>
        public class ChartValue : ObjectViewModel
        {
            #region Private members

            private string _xLabel;
            private double _xValue;
            private double _yValue;
            private string _tooltipText;
            private Brush _brush;

            #endregion
            #region Properties

            public string XLabel
            {
                get
                {
                    return _xLabel;
                }
                set
                {
                    _xLabel = value;
                    OnPropertyChanged(() => XLabel);
                }
            }


            public double XValue
            {
                get
                {
                    return _xValue;
                }
                set
                {
                    _xValue = value;
                    OnPropertyChanged(() => XValue);
                }
            }

            public double YValue
            {
                get
                {
                    return _yValue;
                }
                set
                {
                    _yValue = value;
                    OnPropertyChanged(() => YValue);
                }
            }

            public string TooltipText
            {
                get
                {
                    return _tooltipText;
                }
                set
                {
                    _tooltipText = value;
                    OnPropertyChanged(() => TooltipText);
                }
            }

            public Brush ColorBrush
            {
                get
                {
                    return _brush;
                }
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
