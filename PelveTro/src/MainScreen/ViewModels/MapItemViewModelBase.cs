/*
 * Abstract base for map item view models that pairs a map hotspot with the device view model it
 * stands for. Its commands act through that child. Zoom locates the child's device latitude and
 * longitude through the map service resolved from the service locator. Show/hide toggles the
 * details flag on the child's map data. Runtime settings are resolved once at construction.
 */
namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives

    using System.Linq.Expressions;
    using System.Windows.Input;

    using Caliburn.Micro;
    using LogoFX.Infra;
    using Telerik.Windows.Controls;

    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using PelveTro.Extensions;

    #endregion

    /// <summary>
    /// Represents an base item used as map item view model
    /// </summary>
    public abstract class MapItemViewModelBase : NotifyPropertyChangedBase<MapItemViewModelBase>
    {
        #region Constants
        #endregion

        #region Members
        #region Private        
        private Telerik.Windows.Controls.HotSpot _hotspot;
        /// <summary>
        /// Assigned by derived types or through CorrespondChild. Both commands dereference it, so
        /// it must be set before either runs.
        /// </summary>
        protected DeviceViewModel<IDevice> _correspondChild;
        private readonly IRuntimeSettings _settings;
        #endregion

        #endregion

        #region Properties

        public IRuntimeSettings RuntimeSettings
        {
            get { return _settings; }
        }

        public Telerik.Windows.Controls.HotSpot ItemHotSpot
        {
            get
            {
                return _hotspot;
            }
            set
            {
                _hotspot = value;
                OnPropertyChanged(() => ItemHotSpot);
            }
        }

        public virtual DeviceViewModel<IDevice> CorrespondChild
        {
            get
            {
                return _correspondChild;
            }
            set
            {
                // Setting it raises no change notification, unlike ItemHotSpot.
                _correspondChild = value;
            }
        }
        public ICommand ZoomInCommand
        {
            get
            {
                return LogoFX.Infra.ActionCommand.Do(ZoomIn);
            }
        }

        public ICommand ShowHideDetailsCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                    {
                        // Flips ShowDetailsEnabled on the child's MapData each time the command
                        // runs.
                        CorrespondChild.MapData.ShowDetailsEnabled = !CorrespondChild.MapData.ShowDetailsEnabled;
                    });
            }
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="MapItemViewModelBase"/> class.
        /// </summary>
        protected MapItemViewModelBase()
        {
            _settings = IoC.Get<IRuntimeSettings>();
        }
        #endregion

        #region Methods
        #region Internal
        protected void ZoomIn()
        {
            // Centres on the device's own latitude and longitude, not on the base location.
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>().LocateOnMap(_correspondChild.Model.GeoInformation.DeviceLatitude, _correspondChild.Model.GeoInformation.DeviceLongitude);
        }
        #endregion
        #endregion
    }
}
