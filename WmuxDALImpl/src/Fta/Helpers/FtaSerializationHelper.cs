/*
 * Reads the project's working orders from an XML file and writes test results as gzip-compressed
 * XML files, both under folders taken from the shared data service. It remembers the last orders
 * read, so each read can report whether the project or its order counts changed, and it exposes
 * that read's date, project name and debug flag. The results file name and ZipFileName both depend
 * on the current working mode.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Windows;
using System.Xml.Serialization;
using WmuxCommonCS;
using WmuxDALImpl.Fta.Data;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using IoC = Caliburn.Micro.IoC;

namespace WmuxDALImpl.Fta.Helpers
{
    public class FtaSerializationHelper
    {
        private readonly IFtaSharedDataService _sharedData;
        public const string PASSWORD = "<RESULTS_ARCHIVE_PASSWORD>";

        private const string SITE_WALK_ZIP_FILE_NAME = "SiteWalkResult.data";
        private const string INSTALLATION_ZIP_FILE_NAME = "InstallationResult.data";

        private readonly IRuntimeSettings _settings;
        /// <summary>
        /// Last orders read; null until the first successful read, so that read never reports an
        /// update.
        /// </summary>
        private ProjectWorkingOrders _orders;

        public string OrdersDate { get; private set; }
        public string FtaProjectName { get; private set; }
        public bool IsDebugMode { get; private set; }

        public string ZipFileName
        {
            get
            {
                // Any mode other than SiteWalk, including Viewer and Online, gives the
                // installation name.
                return _sharedData.FtaWorkingMode != FtaModes.SiteWalk
                    ? INSTALLATION_ZIP_FILE_NAME
                    : SITE_WALK_ZIP_FILE_NAME;
            }
        }

        public FtaSerializationHelper()
        {
            _sharedData = IoC.Get<IFtaSharedDataService>();
            _settings = IoC.Get<IRuntimeSettings>();
        }

        /// <summary>
        /// Reads the project's working-order file as the HTTP helper stores the server's answer
        /// (WorkingOrdersPath\&lt;ProjectId&gt;.wo, ProjectWorkingOrders as XML). Null when there is
        /// none or it cannot be read; isUpdated is true when the project or the number of its
        /// orders differs from the last read.
        /// </summary>
        public IWorkingOrdersCollection ReadWorkingOrder(out bool isUpdated)
        {
            isUpdated = false;
            string path = Path.Combine(_sharedData.WorkingOrdersPath, _sharedData.ProjectId + ".wo");
            if (!File.Exists(path))
            {
                return null;
            }

            ProjectWorkingOrders orders;
            try
            {
                using (var file = File.OpenRead(path))
                {
                    orders = (ProjectWorkingOrders)new XmlSerializer(typeof(ProjectWorkingOrders)).Deserialize(file);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.AddToLog("WinTouch ERROR: Unable to read working orders file ({0}). {1}", path, ex.Message);
                return null;
            }

            // Compared with the previous read before that read is replaced; for example, 3
            // site-walk orders before and 4 now gives true.
            isUpdated = IsUpdateRequired(_orders, orders);
            _orders = orders;
            OrdersDate = orders.Date;
            FtaProjectName = orders.ProjectName;
            IsDebugMode = orders.DebugMode;
            // The project name is also published to the shared data, where viewer mode records it
            // under the project ID.
            _sharedData.ProjectName = orders.ProjectName;
            return new WorkingOrdersCollection(orders);
        }

        #region Private methods

        /// <summary>
        /// Only the project ID and the two order counts are compared, so orders edited without a
        /// change in count report no update.
        /// </summary>
        private bool IsUpdateRequired(ProjectWorkingOrders oldOne, ProjectWorkingOrders newOne)
        {
            if (oldOne == null || newOne == null)
            {
                return false;
            }

            if (oldOne.ProjectID != newOne.ProjectID)
            {
                return true;
            }

            if (oldOne.SiteWalkWorkingOrders.Count != newOne.SiteWalkWorkingOrders.Count)
            {
                return true;
            }

            if (oldOne.CommissioningWorkingOrders.Count != newOne.CommissioningWorkingOrders.Count)
            {
                return true;
            }

            return false;
        }

        #endregion

        #region Internal methods

        /// <summary>
        /// Writes the results into ResultsPath under the name the HTTP helper makes the upload's URL
        /// from (WOID_PID_MAJOR_MINOR_HOST_TYPE_TIME.jvts.gz, TYPE the working mode): the results as
        /// XML, gzip-compressed.
        /// </summary>
        internal void StoreDataToFile(Results result)
        {
            // Example: order 12, project 7, version 2.1, host PC1 and mode value 2 give
            // 12_7_2_1_PC1_2_ followed by the 14-digit local time and .jvts.gz; two saves for the
            // same order within one second overwrite each other.
            string fileName = string.Format("{0}_{1}_{2}_{3}_{4}_{5}_{6:yyyyMMddHHmmss}.jvts.gz", _sharedData.CurrentOrder.ID,
                _sharedData.ProjectId, _sharedData.MajorVersion, _sharedData.MinorVersion, _sharedData.HostName,
                (int)_sharedData.FtaWorkingMode, DateTime.Now);
            // The gzip stream is disposed before the file stream, so its trailer is written before
            // the file closes.
            using (var file = File.Create(Path.Combine(_sharedData.ResultsPath, fileName)))
            using (var zip = new GZipStream(file, CompressionMode.Compress))
            {
                new XmlSerializer(typeof(Results)).Serialize(zip, result);
            }
        }

        /// <summary>The current order (one of the orders read here) now has results.</summary>
        internal void UpdateCurrentOrderStatus()
        {
            ((WorkingOrder)_sharedData.CurrentOrder).ResultsExist = true;
        }

        #endregion
    }
}
