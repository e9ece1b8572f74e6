/*
 * Backs a search box over the points of the map's working orders. SetItems turns each order into
 * two entries, its small cell and its donor, and skips any entry whose key is already present.
 * UpdateStateInWork sorts the entries by distance from the GPS position and fills FoundItems with
 * up to five matches for SearchingText. Choosing FoundItem moves the owning map to that point at
 * zoom 18 and clears the results about 100 ms later on the UI thread.
 */
using System.Device.Location;
using System.Timers;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.Fta;
using WmuxDALIntefaces.Fta.Data;

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using LogoFX.ViewModels;
using Logofx = LogoFX.Core;
using LogoFX.Infra;

namespace VelmeVan.Map.ViewModels
{
	public class FtaMapSearchViewModel : ObjectViewModel
	{
		#region Fields
		private readonly FtaMapControlViewModel _map;
		private string _searchingText;
		private bool _isItemsFound;
		private SearchItemPresenter _foundItem;
		#endregion Fields

		#region Properties
		public ObservableCollection<SearchItemPresenter> ViewItems
		{
			get; private set;
		}

		public ObservableCollection<SearchItemPresenter> FoundItems
		{
			get; private set;
		}

		public SearchItemPresenter FoundItem
		{
			get { return _foundItem; }
			set
			{
				_foundItem = value;
				NotifyOfPropertyChange(() => FoundItem);
				if (_foundItem != null)
				{
					// The text is shown only for the length of this call and is reset to null once
					// the move has been started.
					SearchingText = "Moving to location...";
					LocateOnMap();
					UpdateStateNotInWork();
					SearchingText = null;
				}
			}
		}

		public string SearchingText
		{
			get
			{
				return _searchingText;
			}
			set
			{
				_searchingText = value;
				NotifyOfPropertyChange(() => SearchingText);
			}
		}

		public bool IsItemsFound
		{
			get
			{
				return _isItemsFound;
			}
			set
			{
				_isItemsFound = value;
				NotifyOfPropertyChange(() => IsItemsFound);
			}
		}

		public System.Windows.Input.ICommand LocateOnMapCommand
		{
			get
			{
				return ActionCommand
					.When(() => FoundItem != null)
					.Do(LocateOnMap)
					.RequeryOnPropertyChanged(this);
			}
		}
		#endregion Properties

		/// <summary>
		/// This orders entries by ascending Distance, nearest first.
		/// </summary>
		private readonly Comparison<SearchItemPresenter> _sortByDistance = (x, y) => x.Distance.CompareTo(y.Distance);
		public FtaMapSearchViewModel(FtaMapControlViewModel map)
		{
			_map = map;
			ViewItems = new ObservableCollection<SearchItemPresenter>();
			FoundItems = new ObservableCollection<SearchItemPresenter>();
		}

		internal void SetItems(List<FtaMapObjectViewModel> mapObjects)
		{
			// Setting FoundItem to null clears the selection without moving the map.
			FoundItem = null;
			var filledList = new List<SearchItemPresenter>();

			foreach (var item in mapObjects)
			{
				var presentSmallCell = new SearchItemPresenter(item.Order, true);
				var presentDonor = new SearchItemPresenter(item.Order, false);

				// Contains compares entries by PointKey through IEquatable, so orders that share a
				// donor name and address produce one donor entry.
				if (!filledList.Contains(presentSmallCell))
				{
					filledList.Add(presentSmallCell);
				}

				if (!filledList.Contains(presentDonor))
				{
					filledList.Add(presentDonor);
				}
			}

			ViewItems.Clear();
			ViewItems.AddRange(filledList);
		}

		private void SortElements()
		{
			var list = ViewItems.ToList();
			var currentLocation = IoC.Get<WmuxDALIntefaces.IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtaGpsLocationService>().GetCurrentGeoLocation();
			// Sorting happens only when both coordinates are non-zero; otherwise the existing
			// order is kept.
			if (currentLocation.Latitude != 0 && currentLocation.Longitude != 0)
			{
				// Longitude is passed as x, latitude as y and altitude as z.
				list.ForEach(order => order.CalculateDistance(currentLocation.Longitude, currentLocation.Latitude, currentLocation.Altitude));
				list.Sort(_sortByDistance);
			}
			ViewItems.Clear();
			ViewItems.AddRange(list);
		}

		public void LocateOnMap()
		{
			if (FoundItem == null)
			{
				return;
			}
			_map.ZoomInOnItem(FoundItem.Coordinate, 18);
		}

		public void UpdateSearchCollection()
		{
			// With no search text, the first five entries are shown as they are currently ordered.
			if (SearchingText.IsNullOrEmpty())
			{
				IsItemsFound = ViewItems.Any();
				FoundItems.Clear();
				for (var i = 0; i < Math.Min(ViewItems.Count, 5); i++)
				{
					FoundItems.Add(ViewItems[i]);
				}
				return;
			}

			// The match is a case-insensitive substring test on the name_address key.
			var filteredList = ViewItems.Where(a => a.PointKey.ToLower().Contains(SearchingText.ToLower())).ToList();
			IsItemsFound = filteredList.Any();
			// When nothing matches, FoundItems keeps its previous contents and only IsItemsFound
			// turns false.
			if (IsItemsFound)
			{
				FoundItems.Clear();
				for (var i = 0; i < Math.Min(filteredList.Count(), 5); i++)
				{
					FoundItems.Add(filteredList[i]);
				}
			}
		}

		public void UpdateStateNotInWork()
		{
			// The Elapsed handler runs off the UI thread, so the collection changes are sent to
			// the dispatcher. Disabling the timer there makes it fire once.
			var timer = new Timer(100);
			timer.Elapsed += (o, e) =>
			{
				Dispatch.OnUiThread(() =>
				{
					IsItemsFound = false;
					FoundItems.Clear();
					timer.Enabled = false;
				});
			};
			timer.Enabled = true;
		}

		public void UpdateStateInWork()
		{
			// Sorting comes before filtering so the five entries shown are the nearest ones.
			SortElements();
			UpdateSearchCollection();
		}

		#region Classes
		/// <summary>
		/// One searchable point of a working order, either its small cell or its donor. Two entries
		/// are equal when their PointKey matches.
		/// </summary>
		public class SearchItemPresenter : IEquatable<SearchItemPresenter>
		{
			public string PointName
			{
				get; set;
			}

			public string PointAddress
			{
				get; set;
			}

			public string PointKey
			{
				get; set;
			}

			public GeoCoordinate Coordinate
			{
				get; set;
			}

			public double Distance
			{
				get; private set;
			}

			public SearchItemPresenter(IWorkingOrder order, bool isSmallCell)
			{
				if (isSmallCell)
				{
					PointName = order.SmallCellName;
					PointAddress = order.SmallCellAddress;
					Coordinate = new GeoCoordinate(order.SmallCellLatitude, order.SmallCellLongitude);
				}
				else
				{
					PointName = order.DonorName;
					PointAddress = order.DonorAddress;
					Coordinate = new GeoCoordinate(order.DonorLatitude, order.DonorLongitude);
				}
				// For example, name A and address B give the key A_B.
				PointKey = string.Format("{0}_{1}", PointName, PointAddress);
			}

			public bool Equals(SearchItemPresenter other)
			{
				return PointKey.Equals(other.PointKey);
			}

			internal void CalculateDistance(double x1, double y1, double z1)
			{
				// Both points are converted to Cartesian coordinates on a sphere of this radius in
				// kilometres. L is the straight-line distance between them, and it is stored
				// multiplied by 1000 and rounded.
				const double ERad = 6335.437; // Earth`s raduis
				double x2 = Coordinate.Longitude; // Second point x coordinate
				double y2 = Coordinate.Latitude; // Second point y coordinate
				// The target point is treated as lying at altitude 0.
				double z2 = 0; // Second point z coordinate

				// z1 is divided by 1000 before it is added to the kilometre radius.
				double R1 = ERad + z1 / 1000; // A point’s orbit raduis
				double x1P = R1 * Math.Cos(2 * Math.PI * y1 / 360) * Math.Cos(2 * Math.PI * x1 / 360);
				double y1P = R1 * Math.Cos(2 * Math.PI * y1 / 360) * Math.Sin(2 * Math.PI * x1 / 360);
				double z1P = R1 * Math.Sin(2 * Math.PI * y1 / 360);

				double R2 = ERad + z2 / 1000; // B point’s orbit raduis
				double x2P = R2 * Math.Cos(2 * Math.PI * y2 / 360) * Math.Cos(2 * Math.PI * x2 / 360);
				double y2P = R2 * Math.Cos(2 * Math.PI * y2 / 360) * Math.Sin(2 * Math.PI * x2 / 360);
				double z2P = R2 * Math.Sin(2 * Math.PI * y2 / 360);

				double L = Math.Sqrt((x1P - x2P) * (x1P - x2P) + (y1P - y2P) * (y1P - y2P) + (z1P - z2P) * (z1P - z2P)); // Calculation
				// Example: two points on the equator at longitudes 0 and 1 give L of about
				// 110.573, stored as 110573.
				Distance = Math.Round(L * 1000);
			}
		}
		#endregion Classes
	}
}
