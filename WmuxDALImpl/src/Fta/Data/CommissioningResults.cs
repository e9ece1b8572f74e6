/*
 * Builds the XML-serializable result of a commissioning test. InitData combines three sources:
 * project, order and host details from the shared FTA data service, position and current frequency
 * from the site surveyor, and throughput, signal and text from the commission output. It then
 * splits the raw monitor samples into per-side measurement data for HBS and HSU. Create the object
 * through the constructor before calling InitData, because InitData fills the MeasuringData
 * objects the constructor creates.
 */
namespace WmuxDALImpl.Fta.Data
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Xml.Serialization;
    using Caliburn.Micro;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Fta;
    using WmuxDALIntefaces.SiteSurveyor;

    [XmlRoot]
    [XmlInclude(typeof(MeasuringData))]
    public class CommissioningResults : GeneralResults
    {
        public int TestID { get; set; }

        public double TputDown { get; set; }

        public double TputUp { get; set; }

        public double RssHSU { get; set; }

        public double RssHBS { get; set; }

        public double Frequency { get; set; }

        public string TextData { get; set; }

        public MeasuringData MeasuringHbs { get; set; }

        public MeasuringData MeasuringHsu { get; set; }

        /// <summary>
        /// Creates empty MeasuringData instances. The serializer then always has both elements, and
        /// InitData has targets to fill.
        /// </summary>
        public CommissioningResults()
        {
            this.MeasuringHbs = new MeasuringData();
            this.MeasuringHsu = new MeasuringData();
        }

        /// <summary>
        /// Both services are resolved from the Caliburn IoC container on every call, so they must
        /// be registered first. TestID and WorkingOrderID both take the current order's ID.
        /// </summary>
        internal void InitData(ICommissionOutputData outputData)
        {
            IFtaSharedDataService sharedData = IoC.Get<IFtaSharedDataService>();
            ISiteSurveyor siteSurveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            this.ProjectID = sharedData.ProjectId;
            this.WorkingOrderID = sharedData.CurrentOrder.ID;
            this.InterfaceVersion = sharedData.InterfaceVersion;
            this.Date = System.DateTime.Now.ToString(sharedData.TimeFormat);
            this.HostName = sharedData.HostName;
            this.Latitude = siteSurveyor.Latitude;
            this.Longitude = siteSurveyor.Longitude;
            // A missing altitude is stored as 0 because the serialized field is a non-nullable
            // double.
            this.Altitude = siteSurveyor.Altitude ?? 0;
            this.Frequency = siteSurveyor.LocalDevice.ChannelManager.Frequency;
            this.TestID = sharedData.CurrentOrder.ID;
            this.TputDown = outputData.TputDown;
            this.TputUp = outputData.TputUp;
            this.RssHSU = outputData.RssLocal;
            this.RssHBS = outputData.RssRemote;

            this.TextData = outputData.TextData;

            // Failures while building the measurement data are logged, not thrown. The base fields
            // set above are kept, and the measurement objects stay as far as they were filled.
            // Failing to index the first sample is one such case.
            try
            {
                // The first sample's IsBtsLocal decides the mapping for the whole series. When it
                // is true, local data is the HBS side and remote data is the HSU side; when it is
                // false, the two are swapped.
                bool isBtsLocal = outputData.MonitoRawData[0].IsBtsLocal;

                List<ISiteMonitorData> localData = outputData.MonitoRawData.Select(a => a.LocalData).ToList();
                List<ISiteMonitorData> remoteData = outputData.MonitoRawData.Select(a => a.RemoteData).ToList();

                MeasuringData.GenerateMeasuringData(this.MeasuringHbs, isBtsLocal ? localData : remoteData);
                MeasuringData.GenerateMeasuringData(this.MeasuringHsu, isBtsLocal ? remoteData : localData);
            }
            catch (System.Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
