/*
 * View model for a directly connected CPE device that lets the user confirm its installation. The
 * confirm command builds a CPE operation command and writes its text into the model's
 * service-command attribute. It then issues an operation request, and the request's callback shows
 * a failure message on the UI thread when the response is missing or carries an error. A
 * successful response gives no visible feedback here.
 */
namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives
    using System.Linq.Expressions;
    using System.Windows.Input;
    using System.Windows.Threading;

    using Caliburn.Micro;

    using LogoFX.Async;
    using LogoFX.Infra;

    using Telerik.Windows.Controls.Map;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    #endregion

    /// <summary>
    /// View model of a device
    /// </summary>
    public class CpeDirectViewModel : DeviceViewModel<ICpeDirect>
    {
        /// <summary>
        /// Returns the runtime type's full name, so each view model type gets its own help
        /// identifier.
        /// </summary>
        public string HelpID { get { return GetType().ToString(); } }

        /// <summary>
        /// Gets the command to confirm cpe installation
        /// </summary>
        public ICommand ConfirmInstallationCommand
        {
            get
            {
                // A new command is built every time the property is read, and it has no
                // can-execute condition.
                return LogoFX.Infra.ActionCommand.Do(SendInstallationConfirmation);
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CpeDirectViewModel"/> class.
        /// </summary>
        /// <param name="cpeDirect">The cpe.</param>
        public CpeDirectViewModel(ICpeDirect cpeDirect)
            : base(cpeDirect)
        {
        }        

        /// <summary>
        /// Sends the installation confirmation.
        /// </summary>
        public void SendInstallationConfirmation()
        {
            var cmd = new BLConsts.CpeOperationCmd { Operation = GlobalConsts.CpeOperation.ConfirmInstallation };
            // The command text is staged on the model before the operation request below is
            // issued.
            Model.SetAttributeData(MibAttributes.HsuServiceCommandStr, cmd.ToString());
            Model.SetDataRequest(BLConsts.eMPBLInterrupts.OperationCpe, ConfirmationCallBack);
        }

        private void ConfirmationCallBack(AsyncResponceEventArgs<IUIResponse> e)
        {
            // A null response is handled the same way as an error. The message box is marshalled
            // to the UI thread because the callback may arrive on another thread.
            if (e == null || e.Error != null)
            {
                Dispatch.OnUiThread(
                    () =>
                    BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(
                        GlobalResource.genMsg_SET_FAILED,
                        "Internal Error"));
            }
        }
    }
}
