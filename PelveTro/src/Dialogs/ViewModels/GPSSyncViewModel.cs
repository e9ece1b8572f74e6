/*
 * Runs the GPS sync page: a TxRatio child plus transmit phase and external pulse type, compared
 * against an IHssData baseline. The InitialValues setter takes the asymmetric config and the clock
 * sync data, subscribes to HSS monitor changes so TxRatio follows the operating state, then copies
 * the baseline into the UI fields. SetDirtyAttributes queues changed attributes, sends one
 * HSSChange request and, on success, rebuilds the baseline from the current fields before calling
 * the caller back. The pulse type picks which of two fixed RFP tables Items returns.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using WmuxCommonCS;
using WmuxDALCommon.Holders;
using WmuxDALIntefaces;
using LogoFX.Async;
using LogoFX.Data;
using Caliburn.Micro;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALCommon;

namespace PelveTro.Dialogs.ViewModels
{
    class GpsSyncViewModel : PageViewModel
    {
        #region Fields
        private TxRatioViewModel _txRatio;

        private eTxPhase _txPhase;
        private eHSSExtPulseTypes _rfpType;
        private IHssData _initialHssValues;
        #endregion

        #region Properties

        public TxRatioViewModel TxRatio
        {
            get { return _txRatio; }
        }

        public eHSSOperatingStates CurrentHssState
        {
            // With no device the state reads as NOT_SUPPORTED instead of going through a null
            // device.
            get { return m_device != null ? Device.HssData.HssMonitorData.CurrentOperatingState : eHSSOperatingStates.NOT_SUPPORTED; }
        }

        public eTxPhase TxPhase
        {
            get { return _txPhase; }
            set
            {
                _txPhase = value;
                NotifyOfPropertyChange(() => TxPhase);
                // Only Normal phase marks TxRatio as normal; this needs _txRatio, which the
                // constructor creates first.
                TxRatio.IsTxPhaseNormal = _txPhase == eTxPhase.Normal;
            }
        }

        public eHSSExtPulseTypes RfpType
        {
            get { return _rfpType; }
            set
            {
                _rfpType = value;
                NotifyOfPropertyChange(() => RfpType);
                // Items depends on RfpType, so bound views are told to re-read it as well.
                NotifyOfPropertyChange(() => Items);
            }
        }

        public List<RfpTableValue5K> Items
        {
            // TypeB selects the B table; every other pulse type shows the E table.
            get { return RfpType == eHSSExtPulseTypes.TypeB ? RfpValuesForB : RfpValuesForE; }
        }

        public List<RfpTableValue5K> RfpValuesForB { get; set; }

        public List<RfpTableValue5K> RfpValuesForE { get; set; }

        internal override bool IsPageDirty
        {
            get
            {
                if (TxRatio.IsDirty) return true;
                // Reads the baseline stored by the InitialValues setter; any one of the three
                // tests alone makes the page dirty.
                if (_txPhase != _initialHssValues.TransmissionPhase) return true;
                if (_rfpType != _initialHssValues.ExternalPulseType) return true;
                return false;
            }
        }

        public bool IsPhaseShiftSupported
        {
            get { return ((ISupportSync)Device.Support).PhaseShiftSupported; }
        }

        private ISyncDevice Device
        {
            get { return (ISyncDevice)m_device; }
        }

        public bool IsPhaseChangeEnabled
        {
            // Phase change is enabled only when the TX ratio value equals 500 exactly.
            get { return TxRatio.CurrentAtddValue == 500; }
        }
        #endregion

        public GpsSyncViewModel(IDevice device)
            : base(device)
        {
            Name = GlobalResource.GpsSyncPageTitle;
            // Created before any InitPageFields call, because the TxPhase setter writes to it.
            _txRatio = new TxRatioViewModel(device);
            InitialApplicableRfpTable();
        }

        protected override void InitPageFields()
        {
            TxPhase = _initialHssValues.TransmissionPhase;
            RfpType = _initialHssValues.ExternalPulseType;

        }

        protected override void AddDirtyValuestToSetList()
        {
            if (TxRatio.IsDirty)
            {
                m_device.SetAttributeData(MibAttributes.AsymmetricDesiredTxRatio, TxRatio.CurrentAtddValue, 0);
                // Only a TX ratio change marks the set as delayed, with 2000 as the maximum
                // delayed interval; phase or pulse changes alone do not.
                HasDelayedSet = true;
                SetMaxDalayedInterval(2000);
            }
            if (TxPhase != _initialHssValues.TransmissionPhase)
            {
                m_device.SetAttributeData(MibAttributes.HssRfpPhase, (int)TxPhase, 0);
            }
            if (RfpType != _initialHssValues.ExternalPulseType)
            {
                m_device.SetAttributeData(MibAttributes.HssDesiredPulseType, (int)RfpType, 0);
            }
        }

        private void InitialApplicableRfpTable()
        {
            SFamilyNames familyNames = IoC.Get<IRuntimeSettings>().FamilyNames;
            RfpValuesForB = new List<RfpTableValue5K>();
            RfpValuesForE = new List<RfpTableValue5K>();
            // Each table holds one row per product family, named from the runtime settings; the
            // two tables differ only in their flag values.
            RfpValuesForE.Add(new RfpTableValue5K(familyNames.WL1000, false, false, true, false, true, true, false));
            RfpValuesForE.Add(new RfpTableValue5K(familyNames.EVNELIA2000, true, false, true, false, true, true, false));
            RfpValuesForE.Add(new RfpTableValue5K(familyNames.EVNELIA5000, true, true, true, true, true, true, true));

            RfpValuesForB.Add(new RfpTableValue5K(familyNames.WL1000, true, false, true, false, false, false, false));
            RfpValuesForB.Add(new RfpTableValue5K(familyNames.EVNELIA2000, true, false, true, false, true, true, false));
            RfpValuesForB.Add(new RfpTableValue5K(familyNames.EVNELIA5000, false, false, false, false, false, false, false));
        }


        private void InitAsymmetricConfigurations()
        {
            TxRatio.UpdateFromAsymmetricConfiguration(CurrentHssState);
            AddEvents();
        }

        private void AddEvents()
        {
            // Unsubscribing first keeps a single handler attached when InitialValues is set more
            // than once.
            RemoveEvents();
            Device.HssData.HssMonitorData.PropertyChanged += HssDataPropertyChangedHandler;
        }

        private void RemoveEvents()
        {
            if (m_device != null) Device.HssData.HssMonitorData.PropertyChanged -= HssDataPropertyChangedHandler;
        }

        internal override void UpdateInitialValues()
        {
            TxRatio.SyncAssymetricConfigRatios();
            // The supported protocol and hardware flag carry over from the old baseline while
            // phase and pulse take the current UI values, so IsPageDirty compares against what was
            // just sent.
            _initialHssValues = new HssDataUI(_initialHssValues.SupportedSyncProto, _initialHssValues.IsHssEthSupportedHw)
            {
                ExternalPulseType = RfpType,
                TransmissionPhase = TxPhase,
            };
        }

        internal override Dictionary<eConfigPages, IModel> InitialValues
        {
            set
            {
                // The asymmetric entry is applied first and starts the HSS subscription; a missing
                // or differently typed entry skips that part.
                if (value.ContainsKey(eConfigPages.Asymmetric))
                {
                    IAsymmetric asymmetric = value[eConfigPages.Asymmetric] as IAsymmetric;
                    if (asymmetric != null)
                    {
                        TxRatio.AsymmetricConfig = asymmetric;
                        InitAsymmetricConfigurations();
                    }
                }
                if (value.ContainsKey(eConfigPages.ClockSync))
                {
                    IHssData hssData = value[eConfigPages.ClockSync] as IHssData;
                    if (hssData != null)
                    {
                        _initialHssValues = hssData;
                    }
                }
                // Runs even when neither key was present, then copying from the baseline stored
                // earlier.
                InitPageFields();
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            AddDirtyValuestToSetList();
            // The baseline is rebuilt only when a response arrives without error; the caller's
            // callback runs in every case.
            m_device.SetDataRequest(eMPBLInterrupts.HSSChange, delegate(AsyncResponceEventArgs<IUIResponse> e)
            {
                if (e != null && e.Error == null) UpdateInitialValues();
                callback(e);
            });
        }

        private void HssDataPropertyChangedHandler(object sender, PropertyChangedEventArgs e)
        {
            // Only operating state changes refresh the TX ratio; other monitor properties are
            // ignored.
            if (e.PropertyName.Equals("CurrentOperatingState"))
            {
                TxRatio.UpdateFromAsymmetricConfiguration(CurrentHssState);
            }
        }
    }
}
