/*
 * Writes a short summary of the current sector's base station; if the station is unreachable, it
 * instead marks the run as having empty data and reports success without writing.
 */
using Caliburn.Micro;
using LogoFX.Async;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    internal class SectorInfoDiagnosticItem : DiagnosticItemBase
    {
        public SectorInfoDiagnosticItem()
            : base("Sector Information")
        {
        }

        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;

            var bts = IoC.Get<IDataAccess>().Sector.Bts;
            if (bts.IsAccessible)
            {
                CreateDiagnosticItemHeader();
                AddLine("Sector Id:", bts.SectorId);
                AddLine("Frequency:", bts.ChannelManager.Frequency.ToString());
                // The band text comes from a converter given the band description and the base
                // station itself; its remaining arguments are passed as null.
                AddLine("Band:",
                    new BandDescriptionConverter().Convert(new object[] {bts.BandDescription, bts}, null, null, null).ToString());
                AddLine("Channel BW:", bts.ChannelManager.ChannelBW.ToString());
                AddLine("Status:", bts.Status.ToString());
                OperationStatus = WriteDataToFile();
            }
            else
            {
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
            }
            // Sent in both branches, so the caller always gets one response.
            SendFinishReport(_reportCallback);
        }
    }
}
