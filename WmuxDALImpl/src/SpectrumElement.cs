/*
 * Pairs two SpectrumChart instances, one per antenna, with scan timing and display text, and
 * renders both as a text report. The high-resolution flag is pushed down to both charts, setting
 * Updated raises SpectrumElementUpdated, and Clear empties both charts. Reading NeedsToUpdate
 * changes state, so each read consumes the pending change.
 */
using System;
using System.Linq;
using System.Text;
using WmuxDALIntefaces;
using WmuxCommonCS;

namespace WmuxDALImpl
{
	public class SpectrumElement : LogoFX.Data.Model, ISpectrumElement
	{
		private ISpectrumChart _antenaA;
		private ISpectrumChart _antenaB;
		private string _title;
		private string _notificationMessage;
		private bool _isHighResolution;
		private bool _updated;

		/// <summary>
		/// Raised each time Updated is assigned, whether or not the value changes.
		/// </summary>
		public event Action SpectrumElementUpdated;
		public int NumOfChannels { get; set; }

		public DateTime SysUpTime { get; set; }

		public double TimeStamp { get; set; }

		public double LastTimeStamp { get; set; }

		public string AllowableChannelsString { get; set; }

		/// <summary>
		/// Compares TimeStamp with the stamp seen at the last read and then stores it, so only the
		/// first read after a TimeStamp change returns true. Example: TimeStamp 5.0 and
		/// LastTimeStamp 4.0 give true once, then false until TimeStamp moves again.
		/// </summary>
		public bool NeedsToUpdate
		{
			get
			{
				bool needsToUpdate = (LastTimeStamp == TimeStamp ? false : true);
				LastTimeStamp = TimeStamp;
				return needsToUpdate;
			}
		}

		/// <summary>
		/// The setter writes the flag into whichever charts AntenaA and AntenaB hold at that
		/// moment, so charts assigned later keep their own value until this is set again.
		/// </summary>
		public bool IsHighResolution
		{
			get => _isHighResolution;

			set
			{
				_isHighResolution = value;
				_antenaA.IsHighResolution = _isHighResolution;
				_antenaB.IsHighResolution = _isHighResolution;
				OnPropertyChanged(() => this.IsHighResolution);
			}
		}

		/// <summary>
		/// Both charts are created here, so AntenaA, AntenaB and the IsHighResolution setter have
		/// objects to work on from the start.
		/// </summary>
		public SpectrumElement()
		{
			UniqueName = string.Empty;
			_antenaA = new SpectrumChart();
			_antenaB = new SpectrumChart();
		}

		public string UniqueName { get; set; }

		public bool DualMode { get; set; }

		public ISpectrumChart AntenaA
		{
			get => _antenaA;

			set
			{
				_antenaA = value;
				OnPropertyChanged(() => this.AntenaA);
			}
		}

		public ISpectrumChart AntenaB
		{
			get => _antenaB;

			set
			{
				_antenaB = value;
				OnPropertyChanged(() => this.AntenaB);
			}
		}

		public string Title
		{
			get => _title;

			set
			{
				_title = value;
				OnPropertyChanged(() => this.Title);
			}
		}

		public string NotificationMessage
		{
			get => _notificationMessage;

			set
			{
				_notificationMessage = value;
				OnPropertyChanged(() => this.NotificationMessage);
			}
		}

		public bool Updated
		{
			get => _updated;

			set
			{
				_updated = value;
				OnPropertyChanged(() => this.Updated);
				// The event goes out after the property change notice, and is skipped when there
				// are no subscribers.
				if (SpectrumElementUpdated != null) this.SpectrumElementUpdated();
			}
		}

		/// <summary>
		/// Empties the channel lists through ClearChannels, under the chart lock. CBWHeight is
		/// reset to -100.
		/// </summary>
		public void Clear()
		{
			AntenaA.ClearChannels();
			AntenaB.ClearChannels();
			AntenaA.CBWHeight = -100;
			AntenaB.CBWHeight = -100;
		}

		public override string ToString()
		{
			// Same report as ToRawString, with commas between the header labels instead of tabs.
			return this.ToRawString(",");
		}

		/// <summary>
		/// Builds a title line, then for each antenna a label line, a header row of localized
		/// labels joined by the delimiter, one line per channel from its own ToString, and a blank
		/// line. An antenna with no channels still gets its label, header and blank line.
		/// </summary>
		public string ToRawString(string delimeter = "\t")
		{
			var strB = new StringBuilder();
			strB.Append(GlobalResource.frmSpectrumViewTitle).Append(" - ").Append(Title).Append(Environment.NewLine);

			strB.Append(GlobalResource.frmSpectrumViewTxt_mnuAntennaA).Append(Environment.NewLine);
			strB.Append(GlobalResource.frmInventoryMsg_Frequency).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_IsScanned).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastScanTimestamp).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastNFAntennaA).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_AverageNFAntennaA).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_MaxNFAntennaA).Append(delimeter)

				.Append(GlobalResource.frmSpectrumViewMsg_CACpefrormed).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastCACTimestamp).Append(delimeter)

				.Append(GlobalResource.frmSpectrumViewMsg_RadarDetected).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_RadarDetectionTimestamp).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_IsAvailable)
				.Append(Environment.NewLine);
			_antenaA.Channels.ForEach(channel =>
			{
				strB.Append(channel).Append(Environment.NewLine);
			});
			strB.Append(Environment.NewLine);

			strB.Append(GlobalResource.frmSpectrumViewTxt_mnuAntennaB).Append(Environment.NewLine);
			strB.Append(GlobalResource.frmInventoryMsg_Frequency).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_IsScanned).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastScanTimestamp).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastNFAntennaB).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_AverageNFAntennaB).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_MaxNFAntennaB).Append(delimeter)

				.Append(GlobalResource.frmSpectrumViewMsg_CACpefrormed).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_LastCACTimestamp).Append(delimeter)

				.Append(GlobalResource.frmSpectrumViewMsg_RadarDetected).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_RadarDetectionTimestamp).Append(delimeter)
				.Append(GlobalResource.frmSpectrumViewMsg_IsAvailable)
				.Append(Environment.NewLine);

			_antenaB.Channels.ForEach(channel =>
			{
				strB.Append(channel).Append(Environment.NewLine);
			});
			strB.Append(Environment.NewLine);

			return strB.ToString();
		}
	}
}
