/*
 * Sync unit view model. It titles the device by kind and offers configuration and discovery
 * dialogs, each gated on the device's state. HelpID is the runtime type name.
 */
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;


namespace PelveTro.MainScreen.ViewModels
{
    public class SyncUnitViewModel : DeviceViewModel<ISyncDevice>, IHaveHelpId
    {
        #region Public Properties

        public string SyncUnitTitle
        {
            get
            {
                // Geoposition devices are titled GSU first. Otherwise a product ID containing OSU
                // (a case-sensitive match, e.g. "XOSU2") gives OSU. Any other ID, or a missing
                // product or ID, gives ISU.
                if (Model is IGeoposiotionSyncDevice)
                    return "GSU" + ":";

                if (Model.Product != null && Model.Product.ProductId != null)
                {
                    if (!Model.Product.ProductId.Contains("OSU"))
                        return "ISU" + ":";

                    return "OSU" + ":";
                }

                return "ISU" + ":";
            }
        }

        #endregion

        #region Constructor

        public SyncUnitViewModel(ISyncDevice device)
            : base(device)
        {
        }

        #endregion

        #region Commands

        public ICommand ConfigureIsuCommand
        {
            get
            {
                // Logs the dialog opening, then shows the modal configuration dialog.
                return ActionCommand.When(() => Model != null && Model.IsAccessible)
                    .Do(() =>
                        {
                            ErrorLogger.addToLog("Open dialog", "Sync Unit Configuration");
                            IoC.Get<IWindowManager>().ShowDialog(new SyncConfigurationViewModel(Model));
                        }
                    );
            }
        }

        public ICommand DiscoveryCommand
        {
            get
            {
                // Unlike the BTS checks, the read-only state must equal Supported exactly, with no
                // mask. The Optiway protocol also disables discovery. The command re-evaluates
                // when HssData raises a DesiredSyncProto change.
                return ActionCommand.When(() => (Model != null && Model.IsAccessible
                                                  && Model.ReadOnlyModeState == eReadOnlyStates.Supported)
                                                  && (Model.HssData.DesiredSyncProto != GlobalConsts.HssSyncProtocols.Optiway)
                                                  )
                    .Do(() =>
                            {
                                ErrorLogger.addToLog("Open dialog", "Sync Unit Discovery");
                                // The discovery dialog is opened with all discovery options.
                                IoC.Get<IWindowManager>().ShowDialog(new HssDiscoveryDataViewModel(Model, DiscoveryOptions.All));
                            }
                    )
                    .RequeryOnPropertyChanged(Model.HssData, "DesiredSyncProto");
            }
        }

        public ICommand ActivationCommand
        {
            get
            {
                return null;
            }
        }


        #endregion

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
                return GetType().ToString();
            }
        }

        #endregion
        
    }
}
