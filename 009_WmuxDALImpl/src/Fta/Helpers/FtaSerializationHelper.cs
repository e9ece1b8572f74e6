using System.Windows;
using WmuxCommonCS;
using WmuxDALImpl.Fta.Data;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using IoC = Caliburn.Micro.IoC;

namespace WmuxDALImpl.Fta.Helpers
{
    /// <summary>
    /// Maps between working orders and result files, and chooses the result file name for the
    /// current mode.
    /// </summary>
    public class FtaSerializationHelper
    {
        private readonly IFtaSharedDataService _sharedData;
        public const string PASSWORD = "<RESULTS_ARCHIVE_PASSWORD>";

        private const string SITE_WALK_ZIP_FILE_NAME = "SiteWalkResult.data";
        private const string INSTALLATION_ZIP_FILE_NAME = "InstallationResult.data";

        private readonly IRuntimeSettings _settings;

        public string OrdersDate { get; private set; }
        public string FtaProjectName { get; private set; }
        public bool IsDebugMode { get; private set; }

        /// <summary>
        /// Every mode except SiteWalk, including Online and Viewer, maps to the installation file
        /// name.
        /// </summary>
        public string ZipFileName
        {
            get
            {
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

        public IWorkingOrdersCollection ReadWorkingOrder(out bool isUpdated)
        {
            isUpdated = false;
            return null;
        }

        #region Private methods

        /// <summary>
        /// Returns false when either side is null, so a first download never counts as an update.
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

        internal void StoreDataToFile(Results result)
        {
        }

        internal void UpdateCurrentOrderStatus()
        {
        }

        #endregion
    }
}
