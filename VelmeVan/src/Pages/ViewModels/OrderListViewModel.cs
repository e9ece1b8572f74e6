/*
 * Sort keys and completion filters for the order list.
 */
namespace VelmeVan.Pages.ViewModels
{
    public enum OrdersSortTypes
    {
        Undefined,
        SmallCellName,
        Distance,
        DonorSite,
        OrderStatus
    }

    public enum ShowOrdersFilters
    {
        Undefined,
        All,
        Done,
        NotDone,
        /// <summary>
        /// An alias of Undefined with the same underlying value.
        /// </summary>
        None = Undefined
    }
}
