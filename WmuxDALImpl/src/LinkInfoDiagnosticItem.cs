/*
 * Writes a short link summary for the directly connected CPE, taken from the IoC container rather
 * than from DesiredCpesList: link id, frequency, band, channel bandwidth and status.
 */
namespace WmuxDALImpl
{
    using System;
    using System.Text;
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxDALIntefaces;

    internal class LinkInfoDiagnosticItem : DiagnosticItemBase
    {
        public LinkInfoDiagnosticItem()
            : base("Link Information")
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;

            var currentDevice = IoC.Get<IDataAccess>().CpeDataLayer.CpeDirect;
            // An unreachable CPE gets no header and no file. The item still reports success and
            // flags the run as having empty data.
            if (currentDevice.IsAccessible)
            {
                CreateDiagnosticItemHeader();
                AddLine("Link Id:", currentDevice.SectorId);
                AddLine("Frequency:", currentDevice.ChannelManager.Frequency.ToString());
                AddLine("Band:",
                    new BandDescriptionConverter().Convert(new object[] { currentDevice.BandDescription, currentDevice }, null, null, null).ToString());
                AddLine("Channel BW:", currentDevice.ChannelManager.ChannelBW.ToString());
                AddLine("Status:", currentDevice.Status.ToString());
                OperationStatus = WriteDataToFile();
            }
            else
            {
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
            }
            // Completion is reported synchronously in both branches.
            SendFinishReport(_reportCallback);
        }

        
    }
}
