/*
 * Part of the order collection contract that exposes site-walk and commissioning orders as
 * separate lists of the shared working-order type.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces.Fta.Data
{
  public partial interface IWorkingOrdersCollection
  {
    List<IWorkingOrder> SiteWalkWorkingOrders { get; }
    List<IWorkingOrder> CommissioningWorkingOrders { get; }
  }
}
