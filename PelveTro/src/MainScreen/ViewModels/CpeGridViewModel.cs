/*
 * Backs the CPE grid, wrapping a SelectorPresenterViewModel that owns the rows, selection,
 * filtering and clipboard copy. The BTS and runtime settings are fetched once at construction and
 * feed the column headers and support flags. LocateOnMap shows the map and asks the sector to
 * refresh the selected device's position, then centres the map on it. Keyboard copy takes two
 * calls in order: CatchCopyOnKeyBoard records whether Ctrl+C was pressed, and
 * ReactionToKeyboardCopy copies only if it was.
 */
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.ViewModels;
using LogoFX.Infra;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using PelveTro.Extensions;
using BraveRo;
using PelveTro.Dialogs.ViewModels;

namespace PelveTro.MainScreen.ViewModels
{
    public class CpeGridViewModel : Model, IHaveHelpId
    {
        readonly SelectorPresenterViewModel _presenter;
        private bool _correctCopy;
        private IBts _bts;
        private IRuntimeSettings _settings;

        #region Commands

        public SelectorPresenterViewModel Presenter
        {
            get { return _presenter; }
        }

        public ICommand LocateOnMapCommand
        {
            get
            {
                // Enabled only when exactly one row is selected and that row has a model; a new
                // command is built on each get.
                return ActionCommand.When(() => _presenter.SelectedItems != null && _presenter.SelectedItems.Count == 1 && _presenter.SelectedItem.Model != null).Do(LocateOnMap);
            }
        }

        public string HelpID
        {
            // Uses the runtime type name, so a subclass reports its own id.
            get { return GetType().ToString(); }
        }

        public string MinRssValue
        {
            get { return "-95"; }
        }

        public ISupportBts BtsSupport
        {
            get
            {
                return _bts.Support;
            }
        }

        public IBts Bts
        {
            get
            {
                return _bts;
            }
        }

        public IRuntimeSettings Settings
        {
            get
            {
                return _settings;
            }
        }

        public string ResourcesDownlink
        {
            get
            {
                // Header text depends on the captured BTS: resources in percent for Gen4-capable
                // stations, time slots otherwise.
                return _bts.Support.Gen4Supported ? "Resources DL [%]" : "Time Slots DL";
            }
        }

        public string ResourcesUplink
        {
            get
            {
                return _bts.Support.Gen4Supported ? "Resources UL [%]" : "Time Slots UL";
            }
        }

        public ICommand SelectColumnsCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    // Opens the column chooser as a modal dialog; the call blocks until it closes.
                    IoC.Get<IWindowManager>().ShowDialog(new SelectGridColumnsViewModel(true));
                });
            }
        }
        
        #endregion

        #region Constructor
        public CpeGridViewModel(SelectorPresenterViewModel presentor)
        {
            _presenter = presentor;
            // The sector's BTS is read once here, and BtsSupport, Bts and both resource headers
            // all use this instance.
            _bts= IoC.Get<IDataAccess>().Sector.Bts;
            _settings = IoC.Get<IRuntimeSettings>();
        }
        #endregion

        #region Private Methods

        private void LocateOnMap()
        {
            var sector = IoC.Get<IDataAccess>().Sector;

            if (sector == null)
                return;

            var mapService = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();

            mapService.EnableMapView();

            // The callback reads the selection when geo data arrives, not when the request was
            // made.
            sector.UpdateDeviceGeoInformation(_presenter.SelectedItem.Model, result => mapService.LocateOnMap(_presenter.SelectedItem.Model.GeoInformation.DeviceLatitude, _presenter.SelectedItem.Model.GeoInformation.DeviceLongitude));
        }

        #endregion

    
        #region Public Methods

        public void ReactionToKeyboardCopy(object o)
        {
            // Copies only if the preceding key event was Ctrl+C, then clears the flag so one key
            // press yields at most one copy.
            if (_correctCopy)
            {
                _presenter.SetClipboardData();
            }
            _correctCopy = false;
        }

        public void CatchCopyOnKeyBoard(object o)
        {
            var e = o as KeyEventArgs;

            _correctCopy = false;

            // Modifiers must equal Control exactly, so Ctrl+Shift+C does not arm the copy; a
            // non-key argument leaves the flag false.
            if (e != null && e.Key == Key.C && Keyboard.Modifiers == ModifierKeys.Control)
            {
                _correctCopy = true;
            }
            else
                _correctCopy = false;
        }

        public void UpdateFilter()
        {
            Presenter.UpdateFilter();
        }
        #endregion
    }
}
