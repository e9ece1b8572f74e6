/*
 * Provides the Ethernet configuration page for a CPE. A shared base builds the maximum information
 * rate (MIR) editor and opens the VLAN and QoS dialogs, and a concrete page serves a CPE that is
 * out of sync. That page records the CPE's uplink and downlink MIR as its baseline when
 * InitialValues is set, shows them in the editor, and treats any difference as dirty.
 * SetDirtyAttributes writes changed rates to the BTS for the CPE, or for its whole mobility group,
 * then sends the Ethernet QoS table write and, on success, adopts the edited rates as the new
 * baseline.
 */
using System.Collections.Generic;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Services;
using PelveTro.Dialogs.ViewModels;

namespace PelveTro.Config.ViewModel
{
    internal abstract class CpeEthernetBase : PageViewModel
    {
        #region Memebers

        /// <summary>
        /// AddDirtyValuestToSetList sets this when any MIR value was queued on the BTS.
        /// SetDirtyAttributes resets it before each pass and sends a request only when it ends up
        /// true.
        /// </summary>
        protected bool _isBtsDataDirty;

        protected EthernetPortsViewModel m_ethernetPortsData;
        protected MaximumInformationRateViewModel _mir;

        #endregion

        #region Properties

        public MaximumInformationRateViewModel MaximumInformationRate
        {
            get { return _mir; }
        }

        public EthernetPortsViewModel EthernetPortsData
        {
            get { return m_ethernetPortsData; }
            set
            {
                if (ReferenceEquals(m_ethernetPortsData, value))
                {
                    return;
                }
                m_ethernetPortsData = value;
                this.NotifyOfPropertyChange(() => EthernetPortsData);
            }
        }


        #endregion

        #region ctor

        protected CpeEthernetBase(IDevice device) : base(device)
        {
            Name = GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet;
                // A directly connected CPE gets the editor's default limits. Otherwise the limits
                // come from resource strings chosen by whether the sector's BTS supports MIR 250.
                // They are parsed with the invariant culture, so the decimal separator does not
                // depend on the user's locale.
                if ((device is ICpeDirect))
                {
                    _mir = new MaximumInformationRateViewModel(device) { IsExpanderExpanded = true };
                }
                else
                {
                    var bts = IoC.Get<IDataAccess>().Sector.Bts;
                    var maxMirDownLink = bts.Support.Mir250Supported ? GlobalResource.MaxMirDownLink250 : GlobalResource.MaxMirDownLink100;
                    var maxMirUpLink = bts.Support.Mir250Supported ? GlobalResource.MaxMirUpLink250 : GlobalResource.MaxMirUpLink100;
                    _mir = new MaximumInformationRateViewModel(device) { IsExpanderExpanded = true, MaxMIRDownLink = double.Parse(maxMirDownLink, System.Globalization.CultureInfo.InvariantCulture), MaxMIRUpLink = double.Parse(maxMirUpLink, System.Globalization.CultureInfo.InvariantCulture) };
                }
        }
        #endregion

        #region Commands

        /// <summary>
        /// Command for openning VlanConfigDialog Dialog Window
        /// Create new VlanConfigDialog instance on each open
        /// </summary>
        public ICommand VlanConfigCommand
        {
            get
            {
                return ActionCommand.Do(VlanConfigDialog);
            }
        }
        /// <summary>
        /// Command for openning QosConfigDialog Dialog Window
        /// Create new QosConfigDialog instance on each open
        /// </summary>
        public ICommand QosConfigCommand
        {
            get
            {
                return ActionCommand.Do(QosConfigDialog);
            }
        }

        /// <summary>
        /// VLAN sprint PPC sync
        /// </summary>
        private void VlanConfigDialog()
        {
            // The cast requires the page's device to be an ICpeRemote; any other device throws
            // InvalidCastException when this dialog or the QoS dialog is opened.
            var cpe = (ICpeRemote)m_device;
            var bts = IoC.Get<IDataAccess>().Sector.Bts;

             var vlanConfigModel = new VlanConfigurationViewModel( bts, cpe.CpeId,cpe,cpe.MobilityType, cpe.MobilityLevel);

            IoC.Get<IWindowManager>().ShowDialog(vlanConfigModel);
        }

        private void QosConfigDialog()
        {

            var cpe = (ICpeRemote)m_device;
            var bts = IoC.Get<IDataAccess>().Sector.Bts;

            var qosConfigModel = new QosBtsConfigurationDialogViewModel(cpe, bts);
            IoC.Get<IWindowManager>().ShowDialog(qosConfigModel);
        }
        #endregion
    }

    internal class CpeEthernetOutOfSyncViewModel : CpeEthernetBase
    {

        #region Properties

        internal override bool IsPageDirty
        {
            get
            {
                if (IsMirDirty) // MIR algoritem different
                    return true;

                return false;
            }
        }

        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            // The supplied dictionary is not read. The baseline rates come straight from the
            // device's Ethernet data, which must be an IEthernetCpe for the casts to succeed.
            set
            {
                #region NetworkProfile

                _initialMirUp = ((IEthernetCpe)m_device.Ethernet).MIRUpLink;
                _initialMirDown = ((IEthernetCpe)m_device.Ethernet).MIRDownLink;
     
                #endregion

                InitPageFields();
            }
        }
        #endregion

        #region Members

        private double _initialMirUp;
        private double _initialMirDown;
        private readonly ISector _sector;



        #endregion

        #region ctor

        public CpeEthernetOutOfSyncViewModel(IDevice device) : base(device)
        {
            // MIR editing is switched on for this page whatever the device type.
            MaximumInformationRate.IsMIRConfigurationEnabled = true;
            _sector = IoC.Get<IDataAccess>().Sector;
        }
        #endregion
        #region Member Functions

		protected override  void InitPageFields()
		{
            MaximumInformationRate.CurrentMIRDownLink = _initialMirDown;
            MaximumInformationRate.CurrentMIRUpLink = _initialMirUp;
            // The ports view model is created once, with null arguments, and reused on later
            // initialisations.
            if(EthernetPortsData == null)
            {
                EthernetPortsData = new EthernetPortsViewModel(null,null);
            }
		}

        protected override void AddDirtyValuestToSetList()
        {
            #region MIR

            if ((MaximumInformationRate.CurrentMIRUpLink != _initialMirUp)
                || (MaximumInformationRate.CurrentMIRDownLink != _initialMirDown))
            {
                _isBtsDataDirty = true;
                // A mobility CPE's write targets every CPE of the same mobility type and level, as
                // returned by the sector. Any other CPE is addressed by its own id only.
                var ids = new List<int>();

                if (((ICpeRemote)m_device).IsMobilityDevice)
                {
                    ids = _sector.GetMobilityCpeIds(((ICpeRemote)m_device).MobilityType, ((ICpeRemote)m_device).MobilityLevel);
                }
                else
                {
                    ids.Add(((ICpe)m_device).CpeId);
                }

                // Only the direction that changed is written. The cast truncates the rate to an
                // integer, so 12.7 is sent as 12.
                if (MaximumInformationRate.CurrentMIRUpLink != _initialMirUp)
                     _sector.Bts.SetAttributeData(MibAttributes.MirUpLink, (int)MaximumInformationRate.CurrentMIRUpLink, ids);
                        
                if (MaximumInformationRate.CurrentMIRDownLink != _initialMirDown)
                    _sector.Bts.SetAttributeData(MibAttributes.MirDownLink, (int)(MaximumInformationRate.CurrentMIRDownLink), ids);
            }
            
        #endregion
        }

        internal override void CreateWarningMessage()
        {
                        
            if (IsMirDirty)
            {
                // The informational alert is raised only for a mobility CPE whose MIR changed, the
                // case where the write reaches a whole mobility group.
                if (((ICpeRemote)m_device).IsMobilityDevice)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlert(GlobalConsts.eAlertIds.CONFIG_MIR_CHANGE, GlobalConsts.eNodeNames.TYPE_MOPMP, GlobalConsts.eSeverities.INFO, "");
                }
            }
        }
        #endregion

        #region New Architecture

        bool IsMirDirty
        {
            get
            {
                return ((MaximumInformationRate.CurrentMIRUpLink != _initialMirUp)
                        || (MaximumInformationRate.CurrentMIRDownLink != _initialMirDown));
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {

            // The flag is cleared before rebuilding the set list, so an earlier pass cannot
            // trigger a request. If nothing changed, or the sector is missing, no request is sent
            // and the callback is never called.
            _isBtsDataDirty = false;
            AddDirtyValuestToSetList();

            if (_isBtsDataDirty)
            {
                if (_sector == null) 
                {
                    return;
                }
                _sector.Bts.SetDataRequest(eMPBLInterrupts.INT_QOS_ETHERNET_TABLE_WRITE,
                                              btsArgs =>
                                                  {
                                                      if ((btsArgs != null) && (btsArgs.Error == null))
                                                      {
                                                          // The edited rates become the baseline only after an
                                                          // error-free response, so a failed write leaves the
                                                          // page dirty for another attempt.
                                                          UpdateBtsInitialValues();
                                                      }
                                                      callback(btsArgs);
                                                  }
                    );
            }
        }

        void UpdateBtsInitialValues()
        {
            _initialMirDown = MaximumInformationRate.CurrentMIRDownLink;
            _initialMirUp = MaximumInformationRate.CurrentMIRUpLink;
        }
        #endregion

    }
}
