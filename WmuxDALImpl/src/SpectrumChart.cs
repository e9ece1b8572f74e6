/*
 * One antenna's spectrum chart: a channel list guarded by a private lock, plus working frequency,
 * channel bandwidth, height and title values that raise change notifications. ClearChannels,
 * CloneChannels and AddChannelsRange work on the list under the same lock, so a copy taken through
 * CloneChannels never sees a half-done clear or add made through these methods.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	public class SpectrumChart : LogoFX.Data.Model, ISpectrumChart
	{
		private object lockObj = new object();
		private double _workingFrequency;
		private List<ISpectrumChannel> _channels;
		private double _cbw;
		private double _cbwHeight;
		private string _title;

		public SpectrumChart()
		{
			_channels = new List<ISpectrumChannel>();
		}

		/// <summary>
		/// The getter hands out the live list, not a copy, so the lock covers only the read of the
		/// field; CloneChannels gives a snapshot.
		/// </summary>
		public List<ISpectrumChannel> Channels
		{
			get
			{
				lock (lockObj)
				{
					return _channels;
				}
			}

			set
			{
				lock (lockObj)
				{
					_channels = value;
					OnPropertyChanged(() => this.Channels);
				}
			}
		}

		public void ClearChannels()
		{
			lock (lockObj)
			{
				_channels.Clear();
			}
		}

		public List<ISpectrumChannel> CloneChannels()
		{
			// The array is sized from Count inside the lock, so it matches the list being copied.
			ISpectrumChannel[] tmpChannels;
			lock (lockObj)
			{
				tmpChannels = new ISpectrumChannel[_channels.Count];
				_channels.CopyTo(tmpChannels);
			}

			return tmpChannels.ToList();
		}


		/// <summary>
		/// The given list is appended as is, so an empty list leaves the channels unchanged.
		/// </summary>
		public void AddChannelsRange(List<ISpectrumChannel> channelsList)
		{
			lock (lockObj)
			{
				_channels.AddRange(channelsList);
			}
		}

		public double WorkingFrequency
		{
			get => _workingFrequency;
			set
			{
				_workingFrequency = value;
				OnPropertyChanged(() => this.Channels);
			}
		}

		public double CBW
		{
			get => _cbw;

			set
			{
				_cbw = value;
				OnPropertyChanged(() => this.CBW);
			}
		}

		public double CBWHeight
		{
			get => _cbwHeight;

			set
			{
				_cbwHeight = value;
				OnPropertyChanged(() => this.CBWHeight);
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

		public bool IsHighResolution { get; set; }
	}
}
