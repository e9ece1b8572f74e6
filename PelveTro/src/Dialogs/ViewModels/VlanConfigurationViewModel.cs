/*
 * Edits the VLAN settings of one CPE through its BTS. On activation it requests the current
 * configuration and hands port 0, or ports 0 and 1, to VlanElementViewModel instances. Whether one
 * or two ports are edited is fixed at construction from the LAN2 support of the BTS and the CPE.
 * OK validates and skips the write when neither of two ports changed. It asks for confirmation in
 * the indirect-connection, mobility and non-standard TPID cases, then sends the settings and
 * closes once the BTS answers without error.
 */
using System;
using System.Windows;
using System.Windows.Input;
using LogoFX.Async;
using LogoFX.Infra;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class VlanConfigurationViewModel : Screen
    {
        private const string INVALID_CONFIGURATION_MESSAGE = "Incorrect VLAN configuration is set.";
        private readonly int _cpeId;
        private readonly BLConsts.MobilityTypes _cpeMobilityType;
        private readonly IBts m_bts;
        private readonly IRuntimeSettings m_settings;
        private readonly string _cpeName;
        /// <summary>
        /// Holds the configuration as received, from which the element view models are initialised.
        /// </summary>
        private IVlanConfig _initVlanConfig;

        public VlanElementViewModel LanOneConfig { get; set; }

        public VlanElementViewModel LanTwoConfig { get; set; }

        public VlanElementViewModel SingleLanConfig { get; set; }

        public bool IsSingleLanPort { get; set; }

        public bool IsReadOnly { get; set; }

        public bool IsBusy { get; set; }

        public VlanConfigurationViewModel(IBts bts, int cpeId, ICpe cpe)
            : this(bts, cpeId, cpe, BLConsts.MobilityTypes.NotApplicable, BLConsts.MobilityLevels.NotConnected)
        {

        }

        // Special ctor required for mobility updates
        public VlanConfigurationViewModel(IBts bts, int cpeId, ICpe cpe, BLConsts.MobilityTypes cpeMobilityType, BLConsts.MobilityLevels cpeMobilityLevel)
        {
            _cpeId = cpeId;
            _cpeName = cpe.Name;
            _cpeMobilityType = cpeMobilityType;
            // All three element view models are built, but only the single one or the pair is
            // filled and written, depending on IsSingleLanPort.
            LanOneConfig = new VlanElementViewModel(bts, _cpeId, cpeMobilityType, cpeMobilityLevel);
            LanTwoConfig = new VlanElementViewModel(bts, _cpeId, cpeMobilityType, cpeMobilityLevel);
            SingleLanConfig = new VlanElementViewModel(bts, _cpeId, cpeMobilityType, cpeMobilityLevel);
            m_bts = bts;
            IsSingleLanPort = !IsSecondLanSupported(bts, cpe);
            m_settings = IoC.Get<IRuntimeSettings>();
            IsReadOnly = true;
        }

        private bool IsSecondLanSupported(IBts bts, ICpe cpe)
        {
            // When the CPE is unreachable its own port data is not consulted, so BTS support alone
            // decides.
            if (!cpe.IsAccessible)
                return bts.Support.Lan2Supported;

            // Two ports need LAN2 support on both ends and a CPE reporting exactly two Ethernet
            // ports.
            return bts.Support.Lan2Supported && cpe.Support.Lan2Supported && cpe.Ethernet.NumberOfPorts == 2;
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => true)
                    .Do(a => Cancel()
                    );
            }
        }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand<object>
                    .When(a => !LanOneConfig.IsErrorOnPage && !LanTwoConfig.IsErrorOnPage && !SingleLanConfig.IsErrorOnPage)
                    .Do(a => ApplyChanges()
                    );
            }
        }

        protected override void OnActivate()
        {
            // All three show busy until the callback runs, whatever the outcome.
            LanOneConfig.IsBusy = true;
            LanTwoConfig.IsBusy = true;
            SingleLanConfig.IsBusy = true;

            // fatching init vlan configuration
            m_bts.GetDataRequest(BLConsts.eMPBLInterrupts.DeviceGetVlanConfig, new ResultCallback<IUIResponse>(e =>
            {
                LanOneConfig.IsBusy = false;
                LanTwoConfig.IsBusy = false;
                SingleLanConfig.IsBusy = false;
                // On failure the fields stay uninitialised and the dialog stays open after the
                // message.
                if (e == null || e.Error != null)
                {
                    GlobalMethods.Log("ERROR::VlanConfigurationViewModel - Callback received with an Error.", true);
                    CommunicationProblemMessage();
                    return;
                }

                // A response whose DataObject is not an IVlanConfig counts as a format error.
                _initVlanConfig = e.Responce.DataObject as IVlanConfig;
                if (_initVlanConfig == null)
                {
                    GlobalMethods.Log("ERROR::VlanConfigurationViewModel - Data type received with incorrect format.", true);
                    CommunicationProblemMessage();
                    return;
                }

                if (IsSingleLanPort)
                {
                    // A single port is filled from VlanPorts[0]; two ports are filled from
                    // VlanPorts[0] and VlanPorts[1] in that order.
                    SingleLanConfig.InitVlanConfig = _initVlanConfig.VlanPorts[0];
                    SingleLanConfig.InitViewFields(_initVlanConfig.VlanPorts[0]);
                }
                else
                {
                    LanOneConfig.InitVlanConfig = _initVlanConfig.VlanPorts[0];
                    LanOneConfig.InitViewFields(_initVlanConfig.VlanPorts[0]);

                    LanTwoConfig.InitVlanConfig = _initVlanConfig.VlanPorts[1];
                    LanTwoConfig.InitViewFields(_initVlanConfig.VlanPorts[1]);
                }
            }), _cpeId);

            // DisplayName is also the caption of every message box this dialog shows.
            DisplayName = "VLAN Configuration - " + _cpeName;

            base.OnActivate();
        }


        private void Cancel()
        {
            TryClose();
        }

        private void ApplyChanges()
        {
            // Single-port edits have no dirty check, so they always go on to the prompts and the
            // write.
            if (IsSingleLanPort)
            {
                SingleLanConfig.ValidationEnabled = true;
                if (SingleLanConfig.IsErrorOnPage)
                {
                    InvalidConfigurationMessage();
                    return;
                }
            }
            else
            {
                LanOneConfig.ValidationEnabled = true;
                LanTwoConfig.ValidationEnabled = true;
                if (LanOneConfig.IsErrorOnPage || LanTwoConfig.IsErrorOnPage)
                {
                    InvalidConfigurationMessage();
                    return;
                }

                // With nothing changed the dialog closes without the prompts or the write below.
                if (!LanOneConfig.IsDirty && !LanTwoConfig.IsDirty)
                {
                    Cancel();
                    return;
                }
            }

            // The prompt applies when the indirect connection runs through this CPE, identified as
            // its id plus 100: CPE 5 matches a ConnectionTypeCpeId of 105.
            if (m_settings.ConnectionType == GlobalConsts.eConnectionTypes.CONNECTION_TYPE_INDIRECT && m_settings.ConnectionTypeCpeId == _cpeId + 100)
            {
                string hsuName;
                string hbsName;
                // Point-to-point BTSs use the resource names, and others use "HSU" and "HBS".
                if (m_bts is IBtsPtp)
                {
                    hsuName = GlobalResource.PtPHsuName;
                    hbsName = GlobalResource.PtPHbsName;

                }
                else
                {
                    hsuName = "HSU";
                    hbsName = "HBS";
                }
                
                // Answering No returns with the dialog still open and nothing sent.
                if (MessageBoxViewModel.Show(
                        string.Format(GlobalResource.VlanIndirectConnectionWarning, hsuName, hbsName) + Environment.NewLine 
                        + GlobalResource.genMsg_IF_CONTINUE, DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No){
                            return;
                }
            }

            // Only the CPEl1 and CPEl2 mobility types get this prompt; the shorter constructor
            // passes NotApplicable, so it never prompts.
            if (_cpeMobilityType == BLConsts.MobilityTypes.CPEl1 || _cpeMobilityType == BLConsts.MobilityTypes.CPEl2)
            {
                if (MessageBoxViewModel.Show(
                        GlobalResource.updateVlanForMobility + Environment.NewLine 
                        + GlobalResource.genMsg_IF_CONTINUE, DisplayName,
                        MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
                {
                    return;
                }
            }

            if ((IsSingleLanPort && SingleLanConfig.IsNonStandartTpId) || (!IsSingleLanPort && (LanOneConfig.IsNonStandartTpId || LanTwoConfig.IsNonStandartTpId)))
            {
                // Any answer other than Yes stops here.
                if (MessageBoxViewModel.Show(
                        GlobalResource.NonStandartTpIdWarning,
                        DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Asterisk) != MessageBoxResult.Yes)
                {
                    return;
                }
            }

            // The non-short-circuit | runs SetVlanParameters on both ports, with indexes 0 and 1,
            // even when the first returns true. The write is sent if either returns true;
            // otherwise the dialog just closes.
            if ((IsSingleLanPort && SingleLanConfig.SetVlanParameters(false, 0)) ||
                (!IsSingleLanPort && (LanOneConfig.SetVlanParameters(false, 0) | LanTwoConfig.SetVlanParameters(false, 1))))
            {
                m_bts.SetDataRequest(BLConsts.eMPBLInterrupts.DeviceGetVlanConfig, new ResultCallback<IUIResponse>(e =>
                {
                    // A failed write shows the message and keeps the dialog open, and success
                    // closes it.
                    if (e == null || e.Error != null)
                    {
                        CommunicationProblemMessage();
                        return;
                    }

                    Cancel();
                }));
            }
            else
            {
                Cancel();
            }
        }

        private void CommunicationProblemMessage()
        {
            MessageBoxViewModel.Show(GlobalResource.genMsg_WmuxUnableToCommunicate, DisplayName);
        }

        private void InvalidConfigurationMessage()
        {
            MessageBoxViewModel.Show(INVALID_CONFIGURATION_MESSAGE, DisplayName);
        }
    }
}
