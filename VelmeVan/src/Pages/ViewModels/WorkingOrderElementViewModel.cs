/*
 * Represents one row of the working-order list and map. A row holds either a single order or a
 * group of orders at one small cell; a group shows the first two donors and statuses as a summary.
 * Both constructors copy display text and small-cell coordinates from the order data and fix
 * IsWorkAllowed from the current working mode. A group holds child view models in ListOfOrders,
 * and choosing one through SelectedOrder copies its text into the group's fields. Continuing to
 * work stores the chosen order in the shared data and asks the controller to start the test.
 * CalculateDistance fills Distance in metres from a reference point.
 */
using System.Collections.Generic;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using VelmeVan.Common;

namespace VelmeVan.Pages.ViewModels
{
    public class WorkingOrderElementViewModel : ObjectViewModel
    {
        #region members

        /// <summary>
        /// Status texts derived from IWorkingOrder.ResultsExist: true gives Complete, false gives
        /// Incomplete.
        /// </summary>
        private const string NOT_DONE = "Incomplete";
        private const string DONE = "Complete";
        private readonly IFtaSharedDataService _sharedData;
        private double _distance;
        private WorkingOrderElementViewModel _selectedOrder;
        private string _smallCellName;
        private string _smallCellAddress;
        private string _donorName;
        private string _donorAddress;
        private string _status;
        private readonly IRuntimeSettings _settings;


        #endregion

        #region properties

        /// <summary>
        /// Set only by the single-order constructor. A group leaves it null and reaches its orders
        /// through ListOfOrders.
        /// </summary>
        public IWorkingOrder Order { get; private set; }
        public string SmallCellName
        {
            get { return _smallCellName; }
            set
            {
                _smallCellName = value;
                NotifyOfPropertyChange(() => SmallCellName);
            }
        }
        public string SmallCellAddress
        {
            get { return _smallCellAddress; }
            set
            {
                _smallCellAddress = value;
                NotifyOfPropertyChange(() => SmallCellAddress);
            }
        }
        public string DonorName
        {
            get { return _donorName; }
            set
            {
                _donorName = value;
                NotifyOfPropertyChange(() => DonorName);
            }
        }
        public string DonorAddress
        {
            get { return _donorAddress; }
            set
            {
                _donorAddress = value;
                NotifyOfPropertyChange(() => DonorAddress);
            }
        }
        public double Distance
        {
            get { return _distance; }
            set
            {
                _distance = value;
                NotifyOfPropertyChange(() => Distance);
            }
        }
        public string Status
        {
            get { return _status; }
            set
            {
                _status = value;
                NotifyOfPropertyChange(() => Status);
            }
        }
        public double Longitude { get; private set; }
        public double Latitude { get; private set; }
        public double Altitude { get; private set; }
        public bool IsMultipleView { get; private set; }

        /// <summary>
        /// Child rows of a group, one per order. It is null in a single-order row; RemoveSelection
        /// and SetSelection check IsMultipleView before using it.
        /// </summary>
        public List<WorkingOrderElementViewModel> ListOfOrders { get; set; }

        /// <summary>
        /// Used on a group row. It clears IsSelected on every child, marks the chosen one and
        /// raises that child's change notification, then mirrors its names, address and status into
        /// this row. The value must be non-null, and ListOfOrders must exist.
        /// </summary>
        public WorkingOrderElementViewModel SelectedOrder
        {
            get { return _selectedOrder; }
            set
            {
                _selectedOrder = value;

                ListOfOrders.ForEach(a => a.IsSelected = false);
                _selectedOrder.IsSelected = true;
                _selectedOrder.NotifySelection();

                SmallCellName = _selectedOrder.SmallCellName;
                SmallCellAddress = _selectedOrder.SmallCellAddress;
                DonorAddress = _selectedOrder.DonorAddress;
                // Applies only when the chosen row is itself a group. Children built from single
                // orders take the plain branch.
                if (_selectedOrder.IsMultipleView)
                {
                    DonorName = string.Format("{0}, {1} ...", _selectedOrder.ListOfOrders[0].Order.DonorName,
                        _selectedOrder.ListOfOrders[1].DonorName);
                    Status = string.Format("{0}, {1} ...", _selectedOrder.ListOfOrders[0].Order.ResultsExist ? DONE : NOT_DONE,
                        _selectedOrder.ListOfOrders[1].Order.ResultsExist ? DONE : NOT_DONE);
                }
                else
                {
                    DonorName = _selectedOrder.DonorName;
                    Status = _selectedOrder.Order.ResultsExist
                        ? DONE
                        : NOT_DONE;
                }
                NotifyOfPropertyChange(() => SelectedOrder);
            }
        }
        public IRuntimeSettings Settings
        {
            get { return _settings; }
        }
        private void NotifySelection()
        {
            NotifyOfPropertyChange(() => IsSelected);
        }
        /// <summary>
        /// Computed once in each constructor from the working mode at that time; nothing here
        /// updates it afterwards.
        /// </summary>
        public bool IsWorkAllowed
        {
            get;
            set;
        }

        #endregion


        #region Commands

        public ICommand ContinueToWorkCommand
        {
            get
            {
                // Enabled only in SiteSurvey or Commissioning mode. A new command object is
                // created on each get.
                return ActionCommand.When(() => _sharedData.FtaWorkingMode == FtaModes.SiteSurvey || _sharedData.FtaWorkingMode == FtaModes.Commissioning).Do(ContinueWithWorkingOrder);
            }

        }

        #endregion

        #region CTor

        /// <summary>
        /// Group constructor. It needs at least two orders, because indexes 0 and 1 are read; fewer
        /// throw ArgumentOutOfRangeException. The row takes the first order's coordinates and name
        /// and leaves both addresses empty. Three orders give a summary such as "A, B ..." that
        /// names only the first two donors.
        /// </summary>
        public WorkingOrderElementViewModel(List<IWorkingOrder> orders)
        {
            _sharedData = IoC.Get<IFtaSharedDataService>();
            _settings = IoC.Get<IRuntimeSettings>();
            IsMultipleView = true;

            ListOfOrders = new List<WorkingOrderElementViewModel>();
            orders.ForEach(a => ListOfOrders.Add(new WorkingOrderElementViewModel(a)));
            Longitude = orders[0].SmallCellLongitude;
            Latitude = orders[0].SmallCellLatitude;
            Altitude = orders[0].SmallCellAltitude;
            
            SmallCellName = ListOfOrders[0].Order.SmallCellName;
            SmallCellAddress = "";
            DonorAddress = "";
            DonorName = string.Format("{0}, {1} ...", ListOfOrders[0].Order.DonorName, ListOfOrders[1].DonorName);
            Status = string.Format("{0}, {1} ...", ListOfOrders[0].Order.ResultsExist ? DONE : NOT_DONE,
                ListOfOrders[1].Order.ResultsExist ? DONE : NOT_DONE);

            IsWorkAllowed = _sharedData.FtaWorkingMode == FtaModes.SiteSurvey || _sharedData.FtaWorkingMode == FtaModes.Commissioning;
            // Distance stays 0 until CalculateDistance is called.
            Distance = 0;
        }
        public WorkingOrderElementViewModel(IWorkingOrder order)
        {
            _sharedData = IoC.Get<IFtaSharedDataService>();
            _settings = IoC.Get<IRuntimeSettings>();
            Order = order;

            SmallCellName = Order.SmallCellName;
            SmallCellAddress = Order.SmallCellAddress;
            DonorName = Order.DonorName;
            DonorAddress = Order.DonorAddress;
            Status = Order.ResultsExist
                ? DONE
                : NOT_DONE;

            Longitude = Order.SmallCellLongitude;
            Latitude = Order.SmallCellLatitude;
            Altitude = Order.SmallCellAltitude;
            
            IsWorkAllowed = _sharedData.FtaWorkingMode == FtaModes.SiteSurvey || _sharedData.FtaWorkingMode == FtaModes.Commissioning;
            Distance = 0;
        }
        #endregion

        #region Functions


        private void ContinueWithWorkingOrder()
        {
            // A group with a selected child continues with that child's order. Otherwise Order is
            // used, which is null for a group with nothing selected.
            _sharedData.CurrentOrder = IsMultipleView && SelectedOrder != null ? SelectedOrder.Order : Order;

            IoC.Get<IDataAccess>().FtaController.StartTest();
        }

        /// <summary>
        /// Returns a group to its summary text and unselects all its children as well as itself.
        /// </summary>
        internal void RemoveSelection()
        {
            if (IsMultipleView)
            {
                DonorName = string.Format("{0}, {1} ...", ListOfOrders[0].Order.DonorName,
                    ListOfOrders[1].DonorName);
                Status = string.Format("{0}, {1} ...", ListOfOrders[0].Order.ResultsExist ? DONE : NOT_DONE,
                    ListOfOrders[1].Order.ResultsExist ? DONE : NOT_DONE);
                ListOfOrders.ForEach(a => a.IsSelected = false);
            }
            IsSelected = false;
        }
        /// <summary>
        /// Selecting a group row also selects its first child, and the SelectedOrder setter then
        /// fills the row's detail fields.
        /// </summary>
        internal void SetSelection(WorkingOrderElementViewModel selectedOrder)
        {
            IsSelected = true;
            if (IsMultipleView)
            {
                SelectedOrder = ListOfOrders[0];
            }
        }

        /// <summary>
        /// The parameters are the reference point: x1 is used as longitude, y1 as latitude and z1
        /// as height in metres. The order's own small-cell coordinates are the other end.
        /// </summary>
        public void CalculateDistance(double x1, double y1, double z1)
        {
            //straight-line 3D distance (in m) between two points given by latitude/longitude
            //(in numeric degrees) and height (in m)
            double lat1 = Latitude;
            double lon1 = Longitude;
            double alt1 = Altitude;
            double rad_earth = 6335.437; // in km

            // Converts the reference point to Cartesian kilometres, using the radius plus the
            // height in km, with degrees turned into radians by 2π/360.
            double BB_X = (rad_earth + z1 / 1000) * System.Math.Cos(2 * System.Math.PI * y1 / 360) * System.Math.Cos(2 * System.Math.PI * x1 / 360);
            double BB_Y = (rad_earth + z1 / 1000) * System.Math.Cos(2 * System.Math.PI * y1 / 360) * System.Math.Sin(2 * System.Math.PI * x1 / 360);
            double BB_Z = (rad_earth + z1 / 1000) * System.Math.Sin(2 * System.Math.PI * y1 / 360);

            // Applies the same conversion to this order's small cell.
            double HSU_X = (rad_earth + alt1 / 1000) * System.Math.Cos(2 * System.Math.PI * lat1 / 360) * System.Math.Cos(2 * System.Math.PI * lon1 / 360);
            double HSU_Y = (rad_earth + alt1 / 1000) * System.Math.Cos(2 * System.Math.PI * lat1 / 360) * System.Math.Sin(2 * System.Math.PI * lon1 / 360);
            double HSU_Z = (rad_earth + alt1 / 1000) * System.Math.Sin(2 * System.Math.PI * lat1 / 360);

            double Distance_Direct3D = System.Math.Sqrt((BB_X - HSU_X) * (BB_X - HSU_X) + (BB_Y - HSU_Y) * (BB_Y - HSU_Y) + (BB_Z - HSU_Z) * (BB_Z - HSU_Z));

            // The chord length is in km, so multiplying by 1000 and rounding gives whole metres.
            // Example: the same latitude and longitude with heights 0 and 100 m give radii that
            // differ by 0.1 km, so Distance is 100.
            Distance = System.Math.Round(Distance_Direct3D * 1000);

        }


        #endregion

    }
}
