/*
 * Holds one spectrum channel's noise readings, scan, CAC and radar status, and writes them out as
 * one comma-separated row. Properties backed by fields raise change notifications through the
 * LogoFX model base; the auto-properties, such as AvgText, CacPerformed and MaxBtsRss, do not.
 */
using System;
using System.Linq;
using System.Text;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	public class SpectrumChannel : LogoFX.Data.Model, ISpectrumChannel
	{
		private double _currentValue;
		private double _averageValue;
		private double _maxValue;
		private bool _isAcs;
		private DateTime _timeStamp;
		private double _frequency;
		private string _text;
		private bool _isScanned;

		public double CurrentValue
		{
			get => _currentValue;
			set
			{
				_currentValue = value;
				OnPropertyChanged(() => this.CurrentValue);
			}
		}

		public double AverageValue
		{
			get => _averageValue;
			set
			{
				_averageValue = value;
				OnPropertyChanged(() => this.AverageValue);
			}
		}

		public double MaxValue
		{
			get => _maxValue;
			set
			{
				_maxValue = value;
				OnPropertyChanged(() => this.MaxValue);
			}
		}

		public bool IsAcs
		{
			get => _isAcs;
			set
			{
				_isAcs = value;
				OnPropertyChanged(() => this.IsAcs);
			}
		}

		public DateTime TimeStamp
		{
			get => _timeStamp;
			set
			{
				_timeStamp = value;
				OnPropertyChanged(() => this.TimeStamp);
			}
		}

		public double Frequency
		{
			get => _frequency;
			set
			{
				_frequency = value;
				OnPropertyChanged(() => this.Frequency);
			}
		}

		public string Text
		{
			get => _text;
			set
			{
				_text = value;
				OnPropertyChanged(() => this.Text);
			}
		}

		public string AvgText { get; set; }

		public bool IsScanned
		{
			get => _isScanned;
			set
			{
				_isScanned = value;
				OnPropertyChanged(() => this.IsScanned);
			}
		}

		public bool CacPerformed { get; set; }

		public DateTime LastCacTimeStamp { get; set; }

		public bool IsRadarDetected { get; set; }

		public DateTime RadarDetectedTimeStamp { get; set; }

		public bool IsAvailable { get; set; }

		public double MaxBtsRss { get; set; }

		/// <summary>
		/// Fields go out as Frequency, IsScanned, TimeStamp, the three values, the CAC flag and
		/// time, the radar flag and time, then IsAvailable, which lines up with the header row in
		/// SpectrumElement.ToRawString. Every field, the last included, is followed by a comma, and
		/// Text, AvgText and MaxBtsRss are not written. Numbers and dates take the current
		/// culture's default format.
		/// </summary>
		public override string ToString()
		{
			var strB = new StringBuilder();
			strB.Append(Frequency).Append(",");
			strB.Append(IsScanned).Append(",");
			strB.Append(TimeStamp).Append(",");

			strB.Append(CurrentValue).Append(",");
			strB.Append(AverageValue).Append(",");
			strB.Append(MaxValue).Append(",");

			strB.Append(CacPerformed).Append(",");
			strB.Append(LastCacTimeStamp).Append(",");

			strB.Append(IsRadarDetected).Append(",");
			strB.Append(RadarDetectedTimeStamp).Append(",");
			strB.Append(IsAvailable).Append(",");

			return strB.ToString();
		}
	}
}
