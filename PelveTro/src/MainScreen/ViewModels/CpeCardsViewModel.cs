/*
 * Backs the CPE cards view. It wraps a selector presenter whose children are CPE card view models,
 * and it exposes commands that act on that presenter's selection or on all of its children.
 * Runtime settings and the sector BTS are resolved from the IoC container once, in the
 * constructor. The view-size commands push one size to every CPE child and also store it in
 * runtime settings. The map command refreshes the selected device's geo information before
 * centering the map on it.
 */
using System;
using System.Linq;
using System.Windows.Input;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Extensions;


namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// Cpe Cards View Model
    /// </summary>
    public class CpeCardsViewModel : LogoFX.Data.Model, IHaveHelpId
    {
        private readonly IRuntimeSettings _settings;
        
        private readonly SelectorPresenterViewModel _presenter;
       
        /// <summary>
        /// Assigned only in the constructor, so Bts keeps the sector's BTS as it was at
        /// construction.
        /// </summary>
        private IBtsSector _bts;

        /// <summary>
        /// Gets the presenter.
        /// </summary>
        /// <value>The presenter.</value>
        public SelectorPresenterViewModel Presenter
        {
            get { return _presenter; }
        }

        /// <summary>
        /// Gets the model.
        /// </summary>
        /// <value>The bts.</value>
        public IBts Bts
        {
            get { return _bts; }
        }

        #region IHaveHelpId

        /// <summary>
        /// Gets the help ID.
        /// </summary>
        /// <value>
        /// The help ID.
        /// </value>
        public string HelpID
        {
            get
            {
                // The runtime type's full name, so each derived view model gets its own help ID.
                return GetType().ToString();
            }
        }

        #endregion

        /// <summary>
        /// Locate device on Map command
        /// </summary>
        public ICommand LocateOnMapCommand
        {
            get
            {
                // A new command is built on each read. It is enabled only when exactly one item is
                // selected and that item has a model.
                return LogoFX.Infra.ActionCommand.When(
                    () => _presenter.SelectedItems != null &&
                        _presenter.SelectedItems.Count == 1 &&
                        _presenter.SelectedItem.Model != null
                    ).Do(LocateOnMap);
            }
        }

        public ICommand IncreaseView
        {
            get
            {
                return LogoFX.Infra.ActionCommand.Do(
                    SetCpeLargeView
                    );
            }
        }

        public ICommand DecreaseView
        {
            get
            {
                return LogoFX.Infra.ActionCommand.Do(
                   SetCpeSmallView
                    );
            }
        }

        public CpeCardsViewModel(SelectorPresenterViewModel presentor)
        {
            _presenter = presentor;
            _settings = Caliburn.Micro.IoC.Get<IRuntimeSettings>();
            _bts = Caliburn.Micro.IoC.Get<IDataAccess>().Sector.Bts;
        }

        private void LocateOnMap()
        {
            // Does nothing when the data access has no sector layer; the map view is enabled only
            // after this check passes.
            var sectorLayer = Caliburn.Micro.IoC.Get<IDataAccess>().Sector;

            if (sectorLayer == null)
                return;
            var mapService = Caliburn.Micro.IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();
                    mapService.EnableMapView();

            // The map is centered from the callback, after the geo information update has run,
            // using the latitude and longitude then stored on the selected item's model; the
            // result argument is not used.
            sectorLayer.UpdateDeviceGeoInformation(_presenter.SelectedItem.Model, result =>
                                                                                       {
                                                                                           mapService.LocateOnMap(
                                                                                               _presenter.SelectedItem.Model.GeoInformation.DeviceLatitude,
                                                                                               _presenter.SelectedItem.Model.GeoInformation.DeviceLongitude);
                                                                                       });
         }


        private void SetCpeSmallView()
        {
            // Only children of type CpeViewModel change, and other child types are skipped. The
            // size is then written to runtime settings so the chosen mode is kept there too.
            _presenter.Children.OfType<CpeViewModel>().ForEach(a => a.CpeViewMode = CpeCardViews.Small);
            _settings.CpeViewMode = CpeCardViews.Small;
        }

        private void SetCpeLargeView()
        {
            _presenter.Children.OfType<CpeViewModel>().ForEach(a => a.CpeViewMode = CpeCardViews.Large);
            _settings.CpeViewMode = CpeCardViews.Large;
        }
        
        public void UpdateFilter()
        {
            Presenter.UpdateFilter();
        }
    }
}
