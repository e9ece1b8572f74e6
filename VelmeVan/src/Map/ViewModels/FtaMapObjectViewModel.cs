using Caliburn.Micro;
using LogoFX.ViewModels;
using Telerik.Windows.Controls.Map;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;

namespace VelmeVan.Map.ViewModels
{
    /// <summary>
    /// One working order on the map: the line from its donor site to its small cell. Selecting it on
    /// the map (MapSelectionBehavior) makes the order the current one of the shared data; clearing
    /// the selection lets it go again.
    /// </summary>
    public class FtaMapObjectViewModel : ObjectViewModel
    {
        private bool _isOrderSelected;

        public FtaMapObjectViewModel(IWorkingOrder order)
        {
            Order = order;
            DonorLocation = new Location(order.DonorLatitude, order.DonorLongitude);
            SmallCellLocation = new Location(order.SmallCellLatitude, order.SmallCellLongitude);
        }

        public IWorkingOrder Order { get; private set; }
        public Location DonorLocation { get; private set; }
        public Location SmallCellLocation { get; private set; }

        public bool IsOrderSelected
        {
            get { return _isOrderSelected; }
            set
            {
                _isOrderSelected = value;
                NotifyOfPropertyChange(() => IsOrderSelected);
                var sharedData = IoC.Get<IFtaSharedDataService>();
                if (sharedData == null)
                {
                    return;
                }
                if (value)
                {
                    sharedData.CurrentOrder = Order;
                }
                else if (sharedData.CurrentOrder == Order)
                {
                    sharedData.CurrentOrder = null;
                }
            }
        }
    }

    /// <summary>Map item for a donor site.</summary>
    public class DonorViewModel : MapObject
    {
        public DonorViewModel(Location location)
            : base(location)
        {
        }
    }

    /// <summary>Map item for the user's own position.</summary>
    public class CurrentLocationViewModel : MapObject
    {
        public CurrentLocationViewModel(Location location)
            : base(location)
        {
        }
    }

    /// <summary>The string test the search calls as an extension.</summary>
    internal static class StringExtensions
    {
        public static bool IsNullOrEmpty(this string value)
        {
            return string.IsNullOrEmpty(value);
        }
    }
}
