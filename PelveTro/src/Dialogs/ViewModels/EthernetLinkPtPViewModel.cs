/*
 * Drives the Ethernet link settings page for point-to-point products through three child view
 * models for antenna transmit mode, TX ratio and MIR limits, all bound to the BTS object taken
 * from IoC. The InitialValuesList setter seeds the children and the shared BtsPageDataHelper from
 * the page's model list, and OnActivate later reads that helper to set the TxRatio flags.
 * IsPageDirty and SetDirtyAttributes apply the same three change tests, so whatever makes the page
 * dirty is what gets queued before one VtpPageTimer request is sent with the caller's callback.
 * The VLAN and QoS commands open modal dialogs over the same BTS and CPE objects.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Async;
using LogoFX.Infra;
using Caliburn.Micro;
using static WmuxCommonCS.BLConsts;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Proves basic functionality for Ethenret link P to P page (PtP products)
    /// </summary>
    public class EthernetLinkPtPViewModel : PageViewModel
    {
        #region Fields

        /// <summary>
        /// Both objects come from the PtP data layer in IoC, not from the device passed to the
        /// constructor, and every attribute write on this page goes through _bts.
        /// </summary>
        private readonly ICpePtp _cpe;
        private readonly IBtsPtp _bts;

        /// <summary>
        /// Passed unchanged to both the VLAN and the QoS dialog view models.
        /// </summary>
        private const int CPE_ID_INT = 1;

        #endregion

        #region Properties

        /// <summary>
        /// Antenna array mode selection
        /// </summary>
        public DualAntennaModeSelectionViewModel DualAntennaModeSelection { get; private set; }

        /// <summary>
        /// TX ratio view model
        /// </summary>
        public TxRatioViewModel TxRatio { get; private set; }

        /// <summary>
        /// MIR view model
        /// </summary>
        public MaximumInformationRateViewModel MaximumInformationRate { get; private set; }

        /// <summary>
        /// True only when both ends report a DualTx antenna and the CPE link is registered; for
        /// example a DualTx BTS with a single-antenna CPE gives false, which keeps antenna mode
        /// changes out of IsPageDirty and SetDirtyAttributes.
        /// </summary>
        public bool IsDual
        {
            get { return _bts.Antenna.AntennaType == eAntennaType.DualTx && LinkStateIsRegisteredOrRegPassive && _cpe.Antenna.AntennaType == eAntennaType.DualTx; }
        }
        #endregion

        #region Overrides
        internal override bool IsPageDirty
        {
            get
            {
                // The mode difference counts only while IsDual holds; on an unregistered link the
                // InitialValuesList setter sets the selection to None, which would otherwise
                // differ from the BTS value.
                if (_bts.Antenna.AntennaTxMode != DualAntennaModeSelection.AntennaMode && IsDual )
                {
                    return true;
                }
                if (TxRatio.IsDirty)
                {
                    return true;
                }
                if (MaximumInformationRate.IsDirty)
                {
                    return true;
                }
                return false;
            }
        }

        public override bool LinkStateIsRegisteredOrRegPassive
        {
            get
            {
                // A missing CPE is logged and treated as not registered, which also makes IsDual
                // false.
                if (_cpe == null)
                {
                    ErrorLogger.addToLog("Device is not of ICpe type", "Returning false");

                    return false;
                }
                // Any of the three registered states gives true; every other link state gives
                // false.
                return _cpe.LinkState == eCpeStates.Registered ||
                       _cpe.LinkState == eCpeStates.RegisteredPassive ||
                       _cpe.LinkState == eCpeStates.RegisteredActive;
            }
        }

        private BtsPageDataHelper SharedDataHelper
        {
            get
            {
                // A helper of another type makes this cast throw InvalidCastException, while null
                // passes through, which the InitialValuesList setter checks for.
                return (BtsPageDataHelper)base.SharedDataHelper;
            }
        }

        public EthernetLinkPtPViewModel(IDevice device)
            : base(device)
        {
            Name = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet;
            // The BTS must be resolved before the child view models below, since each of them is
            // built over it.
            _bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            _cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
            // The cast to ISupportMp throws InvalidCastException if the BTS support object does
            // not implement that interface.
            DualAntennaModeSelection = new DualAntennaModeSelectionViewModel(_bts, ((ISupportMp)_bts.Support).AntennaAutoSelectSupported);
            TxRatio = new TxRatioViewModel(_bts);
            // Both directions share one cap: 250 when Mir250Supported is set, otherwise 100, so a
            // unit without that support limits uplink and downlink to 100 each.
            double maximumInformationRateDownLink = _bts.Support.Mir250Supported ? 250 : 100;
            double maximumInformationRateUpLink = _bts.Support.Mir250Supported ? 250 : 100;
            MaximumInformationRate = new MaximumInformationRateViewModel(_bts)
            {
                IsMIRConfigurationEnabled = true,
                IsExpanderExpanded = true,
                MaxMIRDownLink = maximumInformationRateDownLink,
                MaxMIRUpLink = maximumInformationRateUpLink
            };
        }

        #endregion

        /// <summary>
        /// VLAN configuration command (binded to button command)
        /// </summary>
        public System.Windows.Input.ICommand VlanConfigCommand
        {
            // A new ActionCommand is built on each read of the property.
            get { return ActionCommand.Do(VlanConfigDialog); }
        }

        /// <summary>
        /// QOS configuration command (binded to button command)
        /// </summary>
        public System.Windows.Input.ICommand QosConfigCommand
        {
            get { return ActionCommand.Do(QosConfigDialog); }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // Same three tests as IsPageDirty, in the same order, so what is reported dirty is
            // what gets queued.
            if (_bts.Antenna.AntennaTxMode != DualAntennaModeSelection.AntennaMode && IsDual)
            {
                // The mode enum is sent as its integer value with 1 as the final argument, while
                // the TX ratio below passes 0.
                _bts.SetAttributeData(MibAttributes.AntennaAirTxMode, (int)DualAntennaModeSelection.AntennaMode, 1);
            }

            if (TxRatio.IsDirty)
            {
                _bts.SetAttributeData(MibAttributes.AsymmetricDesiredTxRatio, TxRatio.CurrentAtddValue, 0);
            }

            if (MaximumInformationRate.IsDirty)
            {
                // Only a direction whose value changed is queued; for example raising downlink
                // from 50 to 80 with uplink unchanged sends only MirDownLink. Values are cast to
                // int, so 79.6 would be sent as 79.
                if (!MaximumInformationRate.CurrentMIRUpLink.Equals(MaximumInformationRate.InitialMIRUpLink))
                {
                    _bts.SetAttributeData(MibAttributes.MirUpLink, (int)MaximumInformationRate.CurrentMIRUpLink, 1);
                }
                if (!MaximumInformationRate.CurrentMIRDownLink.Equals(MaximumInformationRate.InitialMIRDownLink))
                {
                    _bts.SetAttributeData(MibAttributes.MirDownLink, (int)MaximumInformationRate.CurrentMIRDownLink, 1);
                }
            }

            // The request is sent even when nothing above was queued, and the caller's callback is
            // handed on unchanged.
            _bts.SetDataRequest(eMPBLInterrupts.VtpPageTimer, callback);
        }

        internal override Dictionary<eConfigPages, List<IModel>> InitialValuesList
        {
            set
            {
                // A dictionary without an Ethernet_Link entry, or with a null list under it,
                // leaves the page untouched.
                if (!value.ContainsKey(eConfigPages.Ethernet_Link)) return;

                List<IModel> page = value[eConfigPages.Ethernet_Link];

                if (page == null) return;

                // Each model is found by interface type; if several entries match, only the first
                // is used.
                if (page.Any(iModel => iModel is IAntenna))
                {
                    //Note:DualAntennaModeSelectionViewModel initialized
                    IAntenna antenna = (IAntenna)page.First(iModel => iModel is IAntenna);
                    // When the link is not registered the selection becomes None whatever mode the
                    // model stores.
                    DualAntennaModeSelection.AntennaMode = LinkStateIsRegisteredOrRegPassive ? antenna.AntennaTxMode : eAntennaTxMode.None;
                }

                if (page.Any(iModel => iModel is IAsymmetric))
                {
                    //Note:TxRatioViewModel initialized
                    IAsymmetric asymmetricCfg = (IAsymmetric)(page.First(iModel => iModel is IAsymmetric));
                    TxRatio.AsymmetricConfig = asymmetricCfg;
                }
                // Runs even when the list held no IAsymmetric, in which case TxRatio keeps
                // whatever config it had before.
                TxRatio.UpdateFromAsymmetricConfiguration(_bts.HssData.HssMonitorData.CurrentOperatingState);

                if (page.Any(iModel => iModel is IEthernetCpe))
                {
                    //Note:MIRViewModel initialized
                    IEthernetCpe ethernetBits = (IEthernetCpe)page.First(iModel => iModel is IEthernetCpe);
                    // Current and initial rates are taken from the same source, so the Equals
                    // checks in SetDirtyAttributes find no change until the user edits a rate.
                    MaximumInformationRate.CurrentMIRDownLink = ethernetBits.MIRDownLink;
                    MaximumInformationRate.CurrentMIRUpLink = ethernetBits.MIRUpLink;
                    MaximumInformationRate.InitialMIRUpLink = ethernetBits.MIRUpLink;
                    MaximumInformationRate.InitialMIRDownLink = ethernetBits.MIRDownLink;
                }
                if (SharedDataHelper != null)
                {
                    // These values are read back in OnActivate to decide the TxRatio flags.
                    SharedDataHelper.TxPhase = _bts.HssData.TransmissionPhase;
                    SharedDataHelper.HssOperationState = _bts.HssData.HssMonitorData.CurrentOperatingState;
                    SharedDataHelper.SyncProtocol = ((IBts)_bts).HssData.DesiredSyncProto;
                }
            }
        }

        /// <summary>
        /// Show vlan configuration window
        /// </summary>
        private void VlanConfigDialog()
        {
            VlanConfigurationViewModel vlanConfigurationViewModel = new VlanConfigurationViewModel(_bts, CPE_ID_INT, _cpe)
            {
                DisplayName = "VLAN Configuration"
            };
            IoC.Get<IWindowManager>().ShowDialog(vlanConfigurationViewModel);
        }

        /// <summary>
        /// Show QoS configuration window
        /// </summary>
        private void QosConfigDialog()
        {
            PtpQosConfigurationDialogViewModel ptpQosConfiguration = new PtpQosConfigurationDialogViewModel(_bts, _cpe, CPE_ID_INT);
            IoC.Get<IWindowManager>().ShowDialog(ptpQosConfiguration);
        }

        public override void OnActivate()
        {
            base.OnActivate();

            // True unless all of these hold: the HSS state is neither DISABLED nor NOT_SUPPORTED,
            // SyncProtocol is None and TxPhase is Alternating. For example an active HSS state
            // with no sync protocol and Alternating phase gives false, while any other sync
            // protocol gives true.
            bool isTxPhaseNormal = SharedDataHelper.HssOperationState == eHSSOperatingStates.DISABLED || SharedDataHelper.HssOperationState == eHSSOperatingStates.NOT_SUPPORTED || SharedDataHelper.SyncProtocol != HssSyncProtocols.None || SharedDataHelper.TxPhase != eTxPhase.Alternating;
            TxRatio.IsTxPhaseNormal = isTxPhaseNormal;
            TxRatio.IsWiMaxEnabled = SharedDataHelper.WiMaxEnabled;
        }
    }
}
