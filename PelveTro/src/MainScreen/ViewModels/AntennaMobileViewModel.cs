/*
 * Map item view model for a mobile device; assigning CorrespondChild also gives the child's map
 * data a commands service built for its model as a remote CPE.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// ViewModel for map single Mobile item.
    /// </summary>
    public class AntennaMobileViewModel : MapItemViewModelBase
    {
        #region Override Properties

        public override DeviceViewModel<IDevice> CorrespondChild
        {
            get { return _correspondChild; }
            set
            {
                _correspondChild = value;
                // Each assignment creates a new service instance, so the service always matches
                // the child's current model.
                _correspondChild.MapData.CommandsService = Caliburn.Micro.IoC.Get<IServiceLocator>().ServiceFactory<ICommandsServiceFactory>().CreateInstance<ICpeRemote>(_correspondChild.Model);
            }
        }
        #endregion 
    }
}
