/*
 * Edits the QoS settings of one remote CPE by reading and writing attributes on the sector BTS.
 * Activation requests the CPE's current QoS data by its id and loads it into the inherited
 * _qosCpeConfiguration. Applying checks that something changed, asks for confirmation for car and
 * bicycle mobility types, then writes only the dirty attributes. Writes go to this CPE's id alone,
 * or for mobility CPEs to every CPE id the sector returns for the same mobility type and level. A
 * final BL set-data request closes the dialog on success.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Threading;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;

namespace PelveTro.Dialogs.ViewModels
{
    public class QosBtsConfigurationDialogViewModel : QosConfigurationDialogBaseViewModel, IHaveHelpId
    {
        /// <summary>
        /// String values written to the VoIP support attribute: "2" when VoIP is on and "1" when it
        /// is off.
        /// </summary>
        private const string VOIP_ENABLED = "2";
        private const string VOIP_DISABLED = "1";

        #region Members

        private readonly IBts _bts;
        private readonly ICpe _cpe;
        private readonly int _cpeId;
        private readonly string _cpeName;
        private readonly BLConsts.MobilityTypes _cpeMobilityType;
        private readonly BLConsts.MobilityLevels _cpeMobilityLevel;

        /// <summary>
        /// A snapshot taken from the get-data response; it is only used to initialise the view.
        /// </summary>
        private IQosCpeData _initQosConfig;
        #endregion
        #region Private Properties

        /// <summary>
        /// Dirty tracking lives in the shared configuration object, so any edited field makes the
        /// dialog dirty.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                return _qosCpeConfiguration.IsDirty;
            }
        }

        public bool IsReadOnly { get; private set; }

        #endregion

        #region Constructor

        public QosBtsConfigurationDialogViewModel(ICpeRemote cpe, IBts bts)
            : base (cpe, bts)
        {
            _cpeId = cpe.CpeId;
            _cpeName = cpe.Name;
            _cpe = cpe;
            _cpeMobilityType = cpe.MobilityType;
            _cpeMobilityLevel = cpe.MobilityLevel;
            // All reads and writes use the sector BTS from the data layer, not the bts argument,
            // which only goes to the base constructor.
            _bts = IoC.Get<IDataAccess>().Sector.Bts;

            // The dialog is read-only and its BTS section is hidden; both values are set only
            // here.
            IsReadOnly = true;
            IsQosBtsConfigurationVisible = false;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// This is also the normal close path after a successful apply, so a dirty TTL there adds a
        /// one-second block on the calling thread before the dialog closes.
        /// </summary>
        private void Cancel()
        {
            // if Timeout management supported required to 'stretch' TTL setting action 
            if (_bts.Support.StrictQosSupported)
            {
                if (_qosCpeConfiguration.UpQosData.IsTtlDirty || _qosCpeConfiguration.DownQosData.IsTtlDirty)
                {
                    Thread.Sleep(1000);
                }
            }

            TryClose();
        }

        #endregion


        #region Overrided Methods

        protected override void ApplyChanges()
        {
            // When nothing was edited the dialog closes through Cancel and no attributes are
            // written.
            if (!IsDirty)
            {
                Cancel();
                return;
            }

            // Car and bicycle CPEs need a Yes answer; answering No leaves the dialog open with the
            // edits kept.
            if (_cpeMobilityType == BLConsts.MobilityTypes.Car || _cpeMobilityType == BLConsts.MobilityTypes.Bicycle)
            {
                if (MessageBoxViewModel.Show(GlobalResource.updateQosForMobility + Environment.NewLine + GlobalResource.genMsg_IF_CONTINUE,
                    DisplayName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.No)
                {
                    return;
                }
            }

            SetParameters();
        }

        protected override void SetParameters()
        {
            // Fixed and residential HSUs get a one-element list holding this CPE's id. Any other
            // mobility type gets every CPE id the sector returns for this type and level, so the
            // change applies to that whole group.
            var cpeIds = (!GlobalMethods.IsFixedHsu(_cpeMobilityType) && !GlobalMethods.IsResidentialHsu(_cpeMobilityType))
                ? IoC.Get<IDataAccess>().Sector.GetMobilityCpeIds(_cpeMobilityType, _cpeMobilityLevel)
                : new List<int> (1) { _cpeId };


            // Admin state and VoIP are written on their own dirty flags, before and apart from the
            // MIR and weight block.
            if (_qosCpeConfiguration.AdminStateDirty)
            {
                _bts.SetAttributeData(MibAttributes.QosCpeAdminState, (int)_qosCpeConfiguration.AdminState, cpeIds);
            }

            if (_qosCpeConfiguration.VoipStateDirty)
            {
                _bts.SetAttributeData(MibAttributes.QoSConfVoIPSupport, _qosCpeConfiguration.IsVoIpEnabled ? VOIP_ENABLED : VOIP_DISABLED, cpeIds);
            }

            //local params should be set for Sector only if there are some changes
            if ((_qosCpeConfiguration.AdminState == GlobalConsts.eAdminState.Enabled && _qosCpeConfiguration.UpQosData.IsDirty) || _qosCpeConfiguration.DownQosData.IsDirty)
            {
                //Downlink/Uplink QoS - MIR & Weight configuration 
                //ALLWAYS start to set MIR for every direction, now we can be sure that "No lockout" MIR rule was applied!
                if (_qosCpeConfiguration.UpQosData.IsDirty)
                {
                    // The outer test groups as (Enabled and uplink dirty) or downlink dirty, so
                    // this uplink branch can also run when the admin state is not Enabled but the
                    // downlink data changed.
                    if (_qosCpeConfiguration.UpQosData.IsMirDirty)
                        _bts.SetAttributeData(MibAttributes.QosUpMir, _qosCpeConfiguration.UpQosData.GetMirValues(), cpeIds);

                    //change order of parameters when total weight = 100%
                    if (_qosCpeConfiguration.UpQosData.IsWeightExceeds100)
                    {
                        // When the weights exceed 100, strict and TTL are written before the
                        // weights; otherwise the weights go first, then strict and TTL.
                        SetUpQosTtl(cpeIds);
                        SetUpWeight(cpeIds);
                    }
                    else
                    {
                        SetUpWeight(cpeIds);
                        SetUpQosTtl(cpeIds);
                    }

                }

                if (_qosCpeConfiguration.DownQosData.IsDirty)
                {
                    if (_qosCpeConfiguration.DownQosData.IsMirDirty)
                        _bts.SetAttributeData(MibAttributes.QosDownMir, _qosCpeConfiguration.DownQosData.GetMirValues(), cpeIds);
                    //change order of parametersm when total weight = 100%
                    if (_qosCpeConfiguration.DownQosData.IsWeightExceeds100)
                    {
                        // Downlink keeps the same order rule as uplink, with the weight write
                        // inline rather than through a helper.
                        SetDownQosTtl(cpeIds);
                        if (_qosCpeConfiguration.DownQosData.IsWeightDirty)
                            _bts.SetAttributeData(MibAttributes.QosDownWeight, _qosCpeConfiguration.DownQosData.GetWeightValues(), cpeIds);
                    }
                    else
                    {
                        if (_qosCpeConfiguration.DownQosData.IsWeightDirty)
                            _bts.SetAttributeData(MibAttributes.QosDownWeight, _qosCpeConfiguration.DownQosData.GetWeightValues(), cpeIds);
                        SetDownQosTtl(cpeIds);
                    }
                }
            }
            //in all cases need to run BL:
            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.qosCPESetData, e =>
            {
                // On failure the dialog stays open with the edits; attributes already written are
                // not reverted here.
                if (e == null || e.Error != null)
                {
                    CommunicationProblemMessage();
                    return;
                }

                // Success closes through Cancel, which may block for a second when a TTL was
                // dirty.
                Cancel();
            });
        }

        private void SetDownQosTtl(List<int> cpeIds)
        {
            // Each write needs both BTS support and its dirty flag; an unsupported feature is
            // skipped without any message.
            if (_bts.Support.StrictQosSupported && _qosCpeConfiguration.DownQosData.IsStrictQosDirty)
                _bts.SetAttributeData(MibAttributes.QoSDownStrict, _qosCpeConfiguration.DownQosData.GetStrictQosValues(), cpeIds);
            if (_bts.Support.TtlSupported && _qosCpeConfiguration.DownQosData.IsTtlDirty)
                _bts.SetAttributeData(MibAttributes.QoSDownTtlMs, _qosCpeConfiguration.DownQosData.GetTtlValues(), cpeIds);
        }

        private void SetUpWeight(List<int> cpeIds)
        {
            if (_qosCpeConfiguration.UpQosData.IsWeightDirty)
            {
                //set UP Strict only wegith set for SU/UCD
                if (_bts.Support.StrictQosSupported && !_cpe.Support.StrictQosSupported)
                    _bts.SetAttributeData(MibAttributes.QoSUpStrict, "0,0,0,0", cpeIds);
                // When the BTS supports strict QoS but the CPE does not, all four uplink strict
                // flags are cleared before the weights are written.
                _bts.SetAttributeData(MibAttributes.QosUpWeight, _qosCpeConfiguration.UpQosData.GetWeightValues(), cpeIds);
            }
        }

        private void SetUpQosTtl(List<int> cpeIds)
        {
            if (_bts.Support.StrictQosSupported && _qosCpeConfiguration.UpQosData.IsStrictQosDirty)
                _bts.SetAttributeData(MibAttributes.QoSUpStrict, _qosCpeConfiguration.UpQosData.GetStrictQosValues(), cpeIds);
            if (_bts.Support.TtlSupported && _qosCpeConfiguration.UpQosData.IsTtlDirty)
                _bts.SetAttributeData(MibAttributes.QoSUpTtlMs, _qosCpeConfiguration.UpQosData.GetTtlValues(), cpeIds);
        }

        protected override void OnActivate()
        {
            DisplayName = "QoS Configuration  - " + _cpeName;
            IsBusy = true;

            // The request carries _cpeId, and the callback clears IsBusy first so every outcome
            // ends the busy state.
            _bts.GetDataRequest(BLConsts.eMPBLInterrupts.qosCPEGetData, e =>
            {
                IsBusy = false;
                if (e == null || e.Error != null)
                {
                    CommunicationProblemMessage();
                    return;
                }
                // A DataObject that is absent or of another type yields null, which shows the
                // communication message instead of filling the view.
                _initQosConfig = (e.Responce.DataObject as IQosCpeData);
                if (_initQosConfig == null)
                {
                    CommunicationProblemMessage();
                    return;
                }

                InitView(_initQosConfig);
            }, _cpeId);


            // base.OnActivate runs right after the request is issued, not after its callback.
            base.OnActivate();
        }


        public string HelpID
        {
            get
            {
                // The full type name, e.g.
                // "PelveTro.Dialogs.ViewModels.QosBtsConfigurationDialogViewModel".
                return GetType().ToString();
            }
        }

        /// <summary>
        /// Initial values of single Button View
        /// </summary>
        /// <param name="initQosConfig"></param>
        private void InitView(IQosCpeData initQosConfig)
        {
            _qosCpeConfiguration.InitView(initQosConfig);
        }


        #endregion

        #region Properties

        public override bool IsConfigurationValid
        {
            get
            {
                return _qosCpeConfiguration.IsQosCpeConfigurationValid;
            }
        }
        #endregion

        #region IHaveService
        public IDevice Device
        {
            // Exposes the sector BTS, not the CPE, as the dialog's device.
            get { return _bts; }
        }
        #endregion
    }

}
