/*
 * Pairs a map view model with an order-table view model for the working-order page. Init asks both
 * to read orders, while CleanUp releases only the map's state. The filter starts at All and
 * ignores assignments of None or of the current value.
 */
using LogoFX.ViewModels;
using VelmeVan.Common;
using Caliburn.Micro;
using VelmeVan.Map.ViewModels;
using WmuxDALIntefaces;
using System.Windows;
using LogoFX.Infra;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Fta;

namespace VelmeVan.Pages.ViewModels
{
    public class WorkingOrderHolderViewModel : ObjectViewModel
    {
        #region properties
        public FtaMapControlViewModel MapControl { get; private set; }
        public WorkingOrderListViewModel TableControl { get; private set; }
        private ShowOrdersFilters _showOrdersFilter;
        public ShowOrdersFilters ShowOrdersFilter
        {
            get
            {
                return _showOrdersFilter;
            }
            set
            {
                // None is refused, so the filter always holds a real choice. The setter only
                // stores the value and raises no change notification.
                if (_showOrdersFilter == value || value == ShowOrdersFilters.None)
                    return;

                _showOrdersFilter = value;
                
            }
        }
        #endregion

        public WorkingOrderHolderViewModel()
        {
            MapControl = new FtaMapControlViewModel();
            TableControl = new WorkingOrderListViewModel();
            _showOrdersFilter = ShowOrdersFilters.All;
        }
        #region functions

        /// <summary>
        /// Each control reads orders on its own: the map first, then the table.
        /// </summary>
        internal void Init()
        {
            MapControl.ReadOrder();
            TableControl.ReadOrder();
        }

        internal void CleanUp()
        {
            MapControl.CleanUp();
        }

        #endregion


    }

}
