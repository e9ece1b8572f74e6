/*
 * Assigning a child device view model also gives its map data a command service created for
 * ICpeRemote from the service locator. It also sets a lock/unlock availability test that checks
 * the child's model state each time it is called.
 */
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class AntennaResidentialViewModel : MapItemViewModelBase
    {
        #region Properties
        public override DeviceViewModel<IDevice> CorrespondChild
        {
            get
            {
                return _correspondChild;
            }

            set
            {
                _correspondChild = value;
                // Set only a non-null child whose MapData is set, since both are used at once.
                // Example: an accessible model whose ReadOnlyModeState shares no bit with the flag
                // passed in allows lock/unlock; an inaccessible model never does.
                _correspondChild.MapData.CommandsService = Caliburn.Micro.IoC.Get<IServiceLocator>().ServiceFactory<ICommandsServiceFactory>().CreateInstance<ICpeRemote>(_correspondChild.Model);
                (_correspondChild.MapData as MapItemChild).IsLockUnlockAvailable = (a) => _correspondChild.Model.IsAccessible
                                                                                ? (_correspondChild.Model.ReadOnlyModeState & a) == eReadOnlyStates.None
                                                                                : false;
            }
        }

        #endregion

    }
}
