/*
 * Map item view model for a stationary device; setting CorrespondChild attaches a remote-CPE
 * commands service and a lock/unlock check to the child's map data.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// ViewModel for map single Stationary item.
    /// </summary>
    public class MapAntennaViewModel : MapItemViewModelBase
    {
        #region Override Properties

        public override DeviceViewModel<IDevice> CorrespondChild
        {
            get { return _correspondChild; }
            set
            {
                _correspondChild = value;
                _correspondChild.MapData.CommandsService = Caliburn.Micro.IoC.Get<IServiceLocator>().ServiceFactory<ICommandsServiceFactory>().CreateInstance<ICpeRemote>(_correspondChild.Model);
                ((MapItemChild)(object)_correspondChild.MapData).IsLockUnlockAvailable = (states => ((IDeviceBase)_correspondChild.Model).IsAccessible && ((_correspondChild.Model.ReadOnlyModeState & states) == default(eReadOnlyStates)));
            }
        }
        #endregion 
    }
}
