/*
 * Map item view model for a base station: setting CorrespondChild attaches a BTS commands service
 * to the child's map data and installs its lock/unlock availability check.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// ViewModel for map single Bts item.
    /// </summary>
    public class BtsMapAntennaViewModel : MapItemViewModelBase
    {
        #region Override Properties

        public override DeviceViewModel<IDevice> CorrespondChild
        {
            get { return _correspondChild; }
            set
            {
                _correspondChild = value;
                _correspondChild.MapData.CommandsService = Caliburn.Micro.IoC.Get<IServiceLocator>().ServiceFactory<ICommandsServiceFactory>().CreateInstance<IBts>(_correspondChild.Model);
                ((MapItemChild)(object)_correspondChild.MapData).IsLockUnlockAvailable = (states => ((IDeviceBase)_correspondChild.Model).IsAccessible && ((_correspondChild.Model.ReadOnlyModeState & states) == default(eReadOnlyStates)));
            }
        }
        #endregion 
    }
}
