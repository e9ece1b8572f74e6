using System.Collections.Generic;
using WmuxDALIntefaces.Fta.Data;


namespace WmuxDALImpl.Fta.Data
{
   public class WorkingOrdersCollection : IWorkingOrdersCollection
    {
        public List<IWorkingOrder> SiteWalkWorkingOrders { get; private set; }

        public List<IWorkingOrder> CommissioningWorkingOrders { get; private set; }

        /// <summary>
        /// Copies the references from both lists of orders, so the same order objects are shared
        /// with orders, not cloned. A null orders or a null list throws.
        /// </summary>
        public WorkingOrdersCollection(ProjectWorkingOrders orders)
        {
            SiteWalkWorkingOrders = new List<IWorkingOrder>();
            CommissioningWorkingOrders = new List<IWorkingOrder>();

            orders.CommissioningWorkingOrders.ForEach(
                a => this.CommissioningWorkingOrders.Add(a)
                );

            orders.SiteWalkWorkingOrders.ForEach(
                a => this.SiteWalkWorkingOrders.Add(a)
                );
        }
    }
}
