using System;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// Checks the subscriber unit's link before a page that needs it. LinkDown asks only for a unit
    /// that answers; ScanOrLinkUp also for a link that is up or scanning (any state but Idle, the
    /// state of a unit without sync). For the antenna alignment the unit must support alignment.
    /// The callback gets (true, null) or (false, the message to show).
    /// </summary>
    public static class FtaLinkStateResolver
    {
        public const string ERROR_NO_CONNECTION = "No connectivity to the equipment";
        public const string ERROR_NO_LINK = "No link to the base station. Verify the antenna direction and the base station";
        public const string ERROR_ALIGNMENT_NOT_SUPPORTED = "Antenna alignment is not supported by the equipment";

        public static void Resolve(BLConsts.eCpeStates requiredState, bool isAlignment, Action<bool, string> callback)
        {
            string error = Check(requiredState, isAlignment);
            if (callback != null)
            {
                callback(error == null, error);
            }
        }

        private static string Check(BLConsts.eCpeStates requiredState, bool isAlignment)
        {
            var dataAccess = IoC.Get<IDataAccess>();
            var dataLayer = dataAccess == null ? null : dataAccess.DataLayer;
            if (dataLayer == null || !dataLayer.IsConnected)
            {
                return ERROR_NO_CONNECTION;
            }

            ICpe cpe = null;
            if (dataLayer is ICpeDataLayer)
            {
                cpe = ((ICpeDataLayer)dataLayer).CpeDirect;
            }
            else if (dataLayer is IPtpDataLayer)
            {
                cpe = ((IPtpDataLayer)dataLayer).Cpe;
            }
            else
            {
                cpe = dataLayer.LocalDevice as ICpe;
            }
            if (cpe == null || cpe.LinkState == BLConsts.eCpeStates.NotResponding)
            {
                return ERROR_NO_CONNECTION;
            }
            if (isAlignment && cpe.Antenna != null &&
                cpe.Antenna.AntennaAlignmentState == DeviceAlignmentStatuses.NotSupported)
            {
                return ERROR_ALIGNMENT_NOT_SUPPORTED;
            }
            if (requiredState == BLConsts.eCpeStates.ScanOrLinkUp && cpe.LinkState == BLConsts.eCpeStates.Idle)
            {
                return ERROR_NO_LINK;
            }
            return null;
        }
    }
}
