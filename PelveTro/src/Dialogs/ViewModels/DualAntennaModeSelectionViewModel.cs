using System;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The Tx mode of a dual antenna (MIMO, diversity, or automatic selection where the device
    /// supports it), chosen on the antenna and link pages; AntennaModeChanged tells the owner.
    /// </summary>
    public class DualAntennaModeSelectionViewModel : PropertyChangedBase
    {
        private readonly IDevice _device;
        private GlobalConsts.eAntennaTxMode _antennaMode;

        public DualAntennaModeSelectionViewModel(IDevice device, bool isAutoSelectSupported)
        {
            _device = device;
            IsAutoSelectSupported = isAutoSelectSupported;
        }

        public event Action<GlobalConsts.eAntennaTxMode> AntennaModeChanged;

        public bool IsAutoSelectSupported { get; private set; }

        public GlobalConsts.eAntennaTxMode AntennaMode
        {
            get { return _antennaMode; }
            set
            {
                if (_antennaMode == value)
                    return;
                _antennaMode = value;
                NotifyOfPropertyChange(() => AntennaMode);
                var handler = AntennaModeChanged;
                if (handler != null)
                    handler(value);
            }
        }
    }
}
