using System.Collections.Generic;
using System.ComponentModel;
using WmuxDALIntefaces.SpectrumView;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    /// <summary>
    /// One spectrum session for the current data layer (sector, direct terminal or point-to-point):
    /// the devices that can be scanned, the scan settings and the scan itself. It is also the
    /// external provider (ISpectrumExternalDataProvider) that 005 declares for other tools.
    /// </summary>
    public interface ISpectrumDataProvider : ISpectrumExternalDataProvider, INotifyPropertyChanged
    {
        SpectrumCommunicationService Communication { get; }

        DeviceElementViewModel MainDeviceElement { get; }
        List<DeviceElementViewModel> RemoteDeviceList { get; }

        string MainDeviceTitle { get; }
        string RemoteDeviceTitle { get; }
        double MaxWindowHeight { get; }
        double MinWindowHeight { get; }
        bool IsRemoteDevicesCollectionVisible { get; }
        bool IsSpectrumSwitchVisible { get; }

        bool IsMaxNumberOfElementsReached { get; set; }
        bool EntireSectorChecked { get; set; }
        bool IsSpectrumConfigValid { get; set; }
        int MinBandFrequency { get; set; }
        int MaxBandFrequency { get; set; }
        bool IsUserCanceled { get; set; }

        bool IsSpectrumInProcess { get; }
        bool CanStartSpectrum { get; }
        bool CanCalculateMaxInterference { get; }

        void CalculateMaxInterference();
        void RefreshData();

        /// <summary>Ends the session: handlers off, device elements released, next open starts anew.</summary>
        void CleanUp();
    }
}
