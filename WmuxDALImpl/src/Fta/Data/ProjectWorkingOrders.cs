/*
 * Groups a project's working orders for XML serialization in two lists, one for site-walk orders
 * and one for commissioning orders. The XmlInclude attributes let the serializer handle the
 * derived order types held in those WorkingOrder-typed lists.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace WmuxDALImpl.Fta.Data
{
    [XmlInclude(typeof(CommissioningWorkingOrder))]
    [XmlInclude(typeof(SiteWalkWorkingOrder))]
    [XmlInclude(typeof(WorkingOrder))]
    public class ProjectWorkingOrders
    {
        public int ProjectID { get; set; }
        public string ProjectName { get; set; }
        public string Date { get; set; }
        public bool DebugMode { get; set; }

        public List<WorkingOrder> SiteWalkWorkingOrders { get; set; }
        public List<WorkingOrder> CommissioningWorkingOrders { get; set; }

        /// <summary>
        /// Both lists start empty, so a fresh instance never has null lists.
        /// </summary>
        public ProjectWorkingOrders()
        {
            SiteWalkWorkingOrders = new List<WorkingOrder>();
            CommissioningWorkingOrders = new List<WorkingOrder>();
        }
    }
}
