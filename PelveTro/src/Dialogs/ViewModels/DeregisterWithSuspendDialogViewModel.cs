/*
 * Asks the user to confirm deregistering a remote terminal from its base station, with options to
 * suspend it for a chosen time or to preserve its ID. The constructor builds the warning text and
 * decides which options are enabled. OK turns the choices into a service command string, stages it
 * on the base station and sends it. The response then closes the dialog, after showing an error
 * message if the request failed.
 */
using System;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System.Windows.Input;
using System.Windows.Media.Imaging;
using System.Windows;
using System.Diagnostics;
using System.Linq.Expressions;
using System.Globalization;

namespace PelveTro.Dialogs.ViewModels
{
    public class DeregisterWithSuspendDialogViewModel : Screen
    {
        private string _warningMessage;

        #region Const

        /// <summary>
        /// Suspend time bounds and step offered to the view; the value sent is the chosen time
        /// divided by the step.
        /// </summary>
        private const int MAX_SUSPEND_TIME = 2500;
        private const int MIN_SUSPEND_TIME = 10;
        private const int INCREMENT_SUSPEND_TIME = 10;
        private const string FEATURE_NAME = "Deregister HSU";

        #endregion

        #region Constructor

        public DeregisterWithSuspendDialogViewModel(IBts bts, ICpeRemote cpeRemote)
        {
            // The suspend time starts at the 10 minimum.
            DesiredSuspendTime = MIN_SUSPEND_TIME;

            _bts = bts;
            _cpeRemote = cpeRemote;

            InitData();
        }

        #endregion Constructor

        #region Public Properties

        public int DesiredSuspendTime { get; set; }

        public int MaxSuspendTime { get { return MAX_SUSPEND_TIME; } }

        public int MinSuspendTime { get { return MIN_SUSPEND_TIME; } }

        public int IncrementSuspendTime { get { return INCREMENT_SUSPEND_TIME; } }

        public string WarningMessage
        {
            get { return _warningMessage; }
            set 
            { 
                _warningMessage = value;
                NotifyOfPropertyChange(() => WarningMessage);
            }
        }

        public bool IsSuspendEnabled
        {
            get;
            set;
        }

        public bool IsSuspendSelected
        {
            get;
            set;
        }

        public bool IsPreserveIdSelected
        {
            get;
            set;
        }

        public bool IsPreserveIdEnabled
        {
            get;
            set;
        }

        /// <summary>
        /// True when the antenna state is neither NotAligned nor Aligning. Where BSA mode is
        /// supported, the unit must also be in HBS operation mode. The result selects the warning
        /// that says alignment will be required.
        /// </summary>
        public  bool AlignmentSupported
        {
            get
            {
                // If it is in HBS mode then aligned should be checked in addition to other checks
                bool aligned;
                if (_cpeRemote.Support.BsaModeSupported)
                    aligned = (_cpeRemote.GlobalData.BsaOperationMode == BsaOperationModes.Hbs && (_cpeRemote.Antenna.AntennaAlignmentState != AntennaAligmentState.NotAligned && _cpeRemote.Antenna.AntennaAlignmentState != AntennaAligmentState.Aligning));
                else
                    aligned = (_cpeRemote.Antenna.AntennaAlignmentState != AntennaAligmentState.NotAligned && _cpeRemote.Antenna.AntennaAlignmentState != AntennaAligmentState.Aligning);

                return aligned;
            }
        }

        public BitmapImage ImageToDisplay
        {
            get
            {
                return MessageBoxViewModel.ConvertIconToBitmapImage(System.Drawing.SystemIcons.Question);
            }
        }

        #endregion Public Properties

        #region Commands

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(ExecuteDeregistration);
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(CloseDialog);
            }
        }
        #endregion Commands

        #region PrivateProperties and Methods

        #region PrivateData Members

        private readonly IBts _bts;
        private readonly ICpeRemote _cpeRemote;

        #endregion PrivateData Members

        #region OP Methods

        /// <summary>
        /// Suspend is offered only for a sector base station that supports RADIUS and has
        /// authorization enabled; any other base station type leaves it disabled.
        /// </summary>
        private void InitData()
        {
            WarningMessage = GetMessageToDisplay();
            var bts = _bts as IBtsSector;
            IsSuspendEnabled = bts != null && (bts.Support.RadiusSupported && bts.Radius.AuthorizationEnabled);

            // There is no more preserving because preserving can be done for individual HSU
            IsPreserveIdEnabled = true;
        }
        #endregion

        #region Dlg Overriden Methods

        /// <summary>
        /// OnActivate
        /// </summary>
        protected override void OnActivate()
        {
            DisplayName = FEATURE_NAME;
        }
        #endregion

        /// <summary>
        /// The secured sync warning is appended on a new line only when the base station supports
        /// secured sync, has it enabled, and the terminal's agent version is below 3310.
        /// </summary>
        private string GetMessageToDisplay()
        {
            string messageToDisplay = AlignmentSupported ? GlobalResource.SureWantToDeregisterAlignmentWillBeRequired : GlobalResource.SureWantToDeregister;
            var gd = _bts.GlobalData as IGlobalDataBts;

            if (_bts.Support.SecuredSyncSupported && gd != null && gd.SecuritySyncType == GlobalConsts.SecuritySyncTypes.Enabled && _cpeRemote.AgentVersion < 3310)
            {
                messageToDisplay += "\n" + GlobalResource.SecuredSyncDeregisterWarning;
            }

            return messageToDisplay;
        }

        /// <summary>
        /// The command string must be staged with SetAttributeData before the SERVICE_CONTROL_CMD
        /// request that sends it.
        /// </summary>
        private void ExecuteDeregistration()
        {
            // A suspend sends an empty CpeId, so the unit is identified by MAC address. A
            // deregistration also sends the numeric ID, formatted with the invariant culture so
            // the digits don't vary by locale.
            var cmd = new BLConsts.CpeOperationCmd
            {
                Operation = IsSuspendSelected ? GlobalConsts.CpeOperation.Suspend : GlobalConsts.CpeOperation.UnRegister,
                CpeId = IsSuspendSelected ? string.Empty : _cpeRemote.CpeId.ToString(CultureInfo.InvariantCulture),
                MacAddress = _cpeRemote.Product.MacAddress,
                Parameter = UiHelper.GetDeregisterCommandParam(_bts, _cpeRemote, IsPreserveIdSelected)
            };

            if (IsSuspendSelected)
            {
                // Integer division by the step: 2500 gives 250, and 15 gives 1.
                cmd.Time = DesiredSuspendTime / IncrementSuspendTime;
            }

            //Set the command
            _bts.SetAttributeData(MibAttributes.ServiceCommandStr, cmd.ToString());

            //Send the command
            _bts.SetDataRequest(
                BLConsts.eMPBLInterrupts.SERVICE_CONTROL_CMD, AsyncResponce);
        }

        /// <summary>
        /// A null or failed response shows the failure message, and the dialog is closed in every
        /// case.
        /// </summary>
        private void AsyncResponce(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                MessageBoxViewModel.Show(GlobalResource.genMsg_SET_FAILED, FEATURE_NAME, MessageBoxButton.OK);

                if (e != null) Trace.WriteLine("ERROR: Callback received with an Error. " + e.Error.Exception);
            }
            // Close the dialog
            CloseDialog();
        }

        private void CloseDialog()
        {
            TryClose();
        }
        #endregion PrivateProperties and Methods
    }
}
