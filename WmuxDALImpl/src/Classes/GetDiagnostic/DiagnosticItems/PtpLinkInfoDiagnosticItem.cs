/*
 * Writes the local PTP device's link information as one diagnostic section: sector id, frequency,
 * band, channel bandwidth and status. It then reports completion through the callback.
 */
using Caliburn.Micro;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALImpl.Classes.GetDiagnostic.DiagnosticItems
{
    class PtpLinkInfoDiagnosticItem : DiagnosticItemBase
    {
        public PtpLinkInfoDiagnosticItem() : base("Link Information")
        {
        }

        /// <summary>
        /// Collect Link Info data from device.
        /// </summary>
        /// <param name="resultCallback"></param>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;

            var localDevice = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;

            if (localDevice.IsAccessible)
            {
                CreateDiagnosticItemHeader();
                AddLine("Link Id:", localDevice.SectorId);
                AddLine("Frequency:", localDevice.ChannelManager.Frequency.ToString());
                // The converter takes the band description and the device itself in one values
                // array, and its result is shown as text.
                AddLine("Band:", new BandDescriptionConverter().Convert(new object[] { localDevice.BandDescription, localDevice }, null, null, null).ToString());
                AddLine("Channel BW:", localDevice.ChannelManager.ChannelBW.ToString());
                AddLine("Status:", localDevice.Status.ToString());

                OperationStatus = WriteDataToFile();
            }
            else
            {
                // An inaccessible device writes nothing, but the item is still marked finished and
                // successful, and the shared IsEmptyData flag is set.
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
            }

            // Both branches reach this call, so the caller always gets its callback.
            SendFinishReport(_reportCallback);
        }
    }
}
