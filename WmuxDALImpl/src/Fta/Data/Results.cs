/*
 * Models the XML results document. Results is the root holding one site-walk and one commissioning
 * result set. SiteWalkResults.InitData fills the site-walk header from shared services and turns
 * each throughput channel record into a Channel.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;

namespace WmuxDALImpl.Fta.Data
{
    [XmlInclude(typeof(SiteWalkResults))]
    [XmlInclude(typeof(CommissioningResults))]
    [XmlRoot]
    public class Results
    {
        /// <summary>
        /// Both parts are created up front so each is non-null before any results are added.
        /// </summary>
        public Results()
        {
            SiteWalkResults = new SiteWalkResults();
            CommissioningResults = new CommissioningResults();
        }

        public SiteWalkResults SiteWalkResults { get; set; }
        public CommissioningResults CommissioningResults { get; set; }
    }

    [XmlInclude(typeof (Channel))]
    public class SiteWalkResults : GeneralResults
    {
        public List<Channel> Channels { get; set; }

        public SiteWalkResults()
        {
            Channels = new List<Channel>();
        }

        /// <summary>
        /// Resolves the FTA shared data and the site surveyor from the IoC container on each call,
        /// so both must be registered first. An unknown altitude is stored as 0, and channels are
        /// appended, so a second call adds to those already held.
        /// </summary>
        internal void InitData(List<ITputChannelData> dataList, int testId)
        {
            IFtaSharedDataService ftaData = IoC.Get<IFtaSharedDataService>();
            ISiteSurveyor siteSurveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            ProjectID = ftaData.ProjectId;
            WorkingOrderID = ftaData.CurrentOrder.ID;
            InterfaceVersion = ftaData.InterfaceVersion;
            Date = System.DateTime.Now.ToString(ftaData.TimeFormat);
            HostName = ftaData.HostName;
            Latitude = siteSurveyor.Latitude;
            Longitude = siteSurveyor.Longitude;
            Altitude = siteSurveyor.Altitude ?? 0;
            dataList.ForEach(
                a => Channels.Add(new Channel(a, testId))
                );
        }
    }
}
