/*
 * Builds the point-to-multipoint sector screen anew on each activation from the sector held by the
 * data access service, with one selector presenter shared by the grid, cards, map and utilization
 * children so they all work on the same HSUs. Deactivation disposes those listed children that
 * implement IDisposable. For software upgrade, these overrides give the base class SNMP data for
 * each device: the BTS at the configured address, then every accessible HSU that has IP
 * parameters.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using static WmuxCommonCS.BLConsts;
using PelveTro.Dialogs.ViewModels;
using PelveTro.MainScreen.ViewModels;

namespace PelveTro.Shell.ViewModels
{
    /// <summary>
    /// Main screen of a point-to-multipoint sector (IMainScreenPtMp): the BTS panel, the HSU grid
    /// and cards over one selector of the sector's HSUs, the map, the utilization graph and the
    /// sector info. The children are made on each activation and disposed on deactivation.
    /// </summary>
    public class MainScreenSectorViewModel : MainScreenBase, IHaveHelpId, IMainScreenPtMp
    {
        private ISector _sector;

        public BtsViewModel Bts { get; private set; }
        public SelectorPresenterViewModel Presenter { get; private set; }
        public CpeGridViewModel CpeGrid { get; private set; }
        public CpeCardsViewModel CpeCards { get; private set; }
        public MapControlViewModel Map { get; private set; }
        public SectorUtilizationViewModel Utilization { get; private set; }
        public SectorInfoViewModel SectorInfo { get; private set; }
        public UpdatesViewModel Updates { get; private set; }

        public string HelpID { get { return GetType().ToString(); } }

        public ICommand DiagnosticsCommand
        {
            get { return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new GetDiagnosticsViewModel(), null)); }
        }

        protected override void OnActivate()
        {
            _sector = IoC.Get<IDataAccess>().Sector;
            Bts = new BtsViewModel(_sector.Bts);
            // The presenter is made first because the grid, cards, map and utilization all take
            // it, and Init links utilization to it after construction.
            Presenter = new SelectorPresenterViewModel(_sector.Cpes);
            CpeGrid = new CpeGridViewModel(Presenter);
            CpeCards = new CpeCardsViewModel(Presenter);
            Map = new MapControlViewModel(Presenter);
            Utilization = new SectorUtilizationViewModel();
            Utilization.Init(Presenter);
            SectorInfo = new SectorInfoViewModel(_sector.Bts);
            SectorInfo.CreateSectorAllocation();
            Updates = new UpdatesViewModel(_sector);
            StatusBarData = new MainScreenStatusBarViewModel(_sector.Bts);
            // Every child was replaced above, so one notification for all properties lets the view
            // rebind them together.
            NotifyOfPropertyChange(string.Empty);
            // A trap catcher failure is only logged, so the screen still activates and
            // base.OnActivate runs.
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager.Init();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("Failed to init Trap catcher. " + ex.Message, ex.StackTrace);
            }
            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            // The cast skips children that are null or not disposable, such as when deactivation
            // comes before any activation.
            foreach (var child in new object[] { Bts, Presenter, Map, Utilization, SectorInfo, Updates, _eventsData })
            {
                (child as IDisposable)?.Dispose();
            }
            // Cleared so that a later deactivation does not dispose it again.
            _eventsData = null;
            base.OnDeactivate(close);
        }

        protected override List<IpCommunityPair> CollectDevicesDataForSwu()
        {
            // Before activation _sector is null, and the list holds only the BTS pair with empty
            // device fields. Example: three HSUs, two of them accessible with IP parameters, give
            // three pairs, BTS first.
            var bts = _sector != null ? _sector.Bts : null;
            var list = new List<IpCommunityPair> { Pair(m_settings.IpAddress, bts) };
            if (_sector != null)
            {
                list.AddRange(_sector.Cpes.Where(c => c.IsAccessible && c.IpParams != null)
                                          .Select(c => Pair(c.IpParams.IPAddress, c)));
            }
            return list;
        }

        private IpCommunityPair Pair(string ip, IDevice device)
        {
            // A local device gives its own channel manager, and otherwise the current band's is
            // used. With a null device every field falls back: empty serial, frequency and sector,
            // unknown CPU and bandwidth 0.
            var band = device is IHaveAntenna ? ((IHaveAntenna)device).CurrentBand : null;
            var channels = device is ILocalDevice ? ((ILocalDevice)device).ChannelManager : band != null ? band.ChannelManager : null;
            return new IpCommunityPair(ip, m_settings.ReadWriteCommunity,
                m_settings.SnmpUserName, m_settings.SnmpPassword, m_settings.AuthenticationMode, m_settings.PrivacyMode,
                device != null && device.Product != null ? device.Product.SerialNumber : string.Empty,
                band != null ? band.FreqId : string.Empty,
                device != null && device.Product != null ? device.Product.CpuId : GlobalConsts.eCPUId.UNKNOWN,
                device != null ? device.SectorId : string.Empty,
                channels != null ? channels.ChannelBW : 0);
        }

        protected override List<IpCommunityPair> CollectDeviceBaseDataForIndirectSwu()
        {
            // Indirect upgrade needs only the configured address and credentials, without device
            // details.
            return new List<IpCommunityPair> { new IpCommunityPair(m_settings.IpAddress, m_settings.ReadWriteCommunity,
                m_settings.SnmpUserName, m_settings.SnmpPassword, m_settings.AuthenticationMode, m_settings.PrivacyMode) };
        }

        protected override void ShowHelp()
        {
        }

        protected override bool IsSwuAvailable(eReadOnlyStates st)
        {
            // The upgrade is unavailable if any flag in st is also set in the BTS read-only state.
            // For example, an st with two flags fails when either one is set.
            return _sector != null && _sector.Bts != null && _sector.Bts.IsAccessible && (_sector.Bts.ReadOnlyModeState & st) == 0;
        }

        protected override bool IsBulkBackupAvailable(eReadOnlyStates st)
        {
            // Bulk backup is allowed in every read-only state.
            return true;
        }
    }
}
