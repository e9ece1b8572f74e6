/*
 * IGMP page that edits the snooping mode, robustness variable and VLAN ID against an IIgmp
 * baseline. Setting InitialValues stores that model, asynchronously requests the HSU connection
 * table to decide whether snooping may be changed, and copies the values into the fields. Saving
 * stages only the changed attributes, adding VLAN ID only where the device supports it. It then
 * sends the IGMP set request and copies the fields back into the same model on success.
 */
using System.Collections.Generic;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.ComponentModel;
using System.Diagnostics;
using LogoFX.Core;

namespace PelveTro.Dialogs.ViewModels
{
    internal class IGMPViewModel : PageViewModel
    {
        private BLConsts.IGMPSnoopingMode _snoopingEnable;

        private int _robustnessVariable;
        private IIgmp _mInitialValues;

        public IGMPViewModel(IDevice device)
            : base(device)
        {
            Name = "IGMP";

        }

        public override void OnActivate()
        {
            base.OnActivate();
        }

        /// <summary>
        /// False until the connection-table callback runs, which sets it to true and then back to
        /// false if an active connection is found.
        /// </summary>
        bool _isSnoopingEnableChangeable;

        public bool IsSnoopingEnableChangeable
        {
            get { return _isSnoopingEnableChangeable; }
            set
            {
                _isSnoopingEnableChangeable = value;
                NotifyOfPropertyChange(() => IsSnoopingEnableChangeable);
            }
        }

        public BLConsts.IGMPSnoopingMode SnoopingEnable
        {
            get { return _snoopingEnable; }
            set
            {
                _snoopingEnable = value;
                NotifyOfPropertyChange(() => SnoopingEnable);
            }
        }

        public int RobustnessVariable
        {
            get { return _robustnessVariable; }
            set
            {
                _robustnessVariable = value;
                NotifyOfPropertyChange(() => RobustnessVariable);
            }
        }

        private int _vlanId;

        public int VlanId
        {
            get { return _vlanId; }
            set
            {
                _vlanId = value;
                NotifyOfPropertyChange(() => VlanId);
            }
        }

        private const int MIN_VLAN_ID_VAL = 1;
        private const int MAX_VLAN_ID_VAL = 4094;

        public string CpeInterconnectionIsActiveMessage
        {
            get { return GlobalResource.CPEtoCPEconnectionIsEnabledError; }
        }

        internal override bool IsPageDirty
        {
            get
            {
                // Dirty when any of the three values differs from the model, whether or not VLAN
                // is supported.
                return _mInitialValues.SnoopingEnable != SnoopingEnable ||
                       _mInitialValues.RobustnessVariable != RobustnessVariable ||
                       _vlanId != _mInitialValues.VlanId;
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // When nothing changed, no request is sent and the callback is not invoked.
            if (!IsPageDirty)
            {
                return;
            }
            if (_mInitialValues.SnoopingEnable != SnoopingEnable)
            {
                m_device.SetAttributeData(MibAttributes.IGMPSnoopingEnable, (int)SnoopingEnable);
            }
            if (_mInitialValues.RobustnessVariable != RobustnessVariable)
            {
                m_device.SetAttributeData(MibAttributes.IGMPSnoopingRobustnesVariable, RobustnessVariable);
            }
            // The VLAN ID is written only when the device supports VLAN in IGMP.
            if (_mInitialValues.VlanId != _vlanId && Device.Support.IsVlanInIGMP)
            {
                m_device.SetAttributeData(MibAttributes.IGMPVlanId, VlanId);
            }

            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.IGMPSet, arg =>
            {
                if (arg != null && arg.Error == null)
                {
                    UpdateInitialValues();
                }
                // The callback runs whether the request succeeded or failed.
                callback(arg);
            });
        }

        internal override void UpdateInitialValues()
        {
            // The baseline is updated in place on the same model object passed through
            // InitialValues.
            _mInitialValues.SnoopingEnable = SnoopingEnable;
            _mInitialValues.RobustnessVariable = RobustnessVariable;
            _mInitialValues.VlanId = _vlanId;
        }


        public bool IsVlanVisible { get { return Device.Support.IsVlanInIGMP; } }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // Ignored unless an IGMPConfig entry exists and is an IIgmp.
                if (value.ContainsKey(BLConsts.eConfigPages.IGMPConfig))
                {
                    IIgmp igmp = value[BLConsts.eConfigPages.IGMPConfig] as IIgmp;

                    if (igmp != null)
                    {
                        _mInitialValues = igmp;
                        // The table request is only issued here, so its callback may run after the
                        // fields are copied.
                        InitializeTable();
                        InitPageFields();
                    }
                }
            }
        }

        protected override void InitPageFields()
        {
            // Backing fields are assigned directly, so no change notifications are raised.
            _snoopingEnable = _mInitialValues.SnoopingEnable;
            _robustnessVariable = _mInitialValues.RobustnessVariable;
            _vlanId = _mInitialValues.VlanId;
        }

        private void InitializeTable()
        {
            m_device.GetDataRequest(BLConsts.eMPBLInterrupts.HsuConnectionTable_Get, InitializeCallback);
        }

        private void InitializeCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            // Set to true first, so an error or missing table leaves snooping changeable.
            IsSnoopingEnableChangeable = true;

            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback returned with an Error.\n");
                return;
            }
            // Expects the response data to be an IList of IPortConnections.
            var hsuConnectionTable = e.Responce.DataObject as IList<IPortConnections>;
            if (hsuConnectionTable == null)
            {
                ErrorLogger.AddToLog(GlobalResource.HsuConnectionTableError, DisplayName);
                return;
            }
            // Scans every row except the last three, and every column except the last three in
            // each row. Any set entry disables snooping changes. For example, with 5 rows only
            // rows 0 and 1 are checked; with 3 or fewer rows nothing is checked.
            for (int i = 0; i < hsuConnectionTable.Count - 3; i++)
            {
                for (int k = 0; k < hsuConnectionTable[i].Connections.Count - 3; k++)
                {
                    if (hsuConnectionTable[i].Connections[k])
                    {
                        IsSnoopingEnableChangeable = false;
                        return;
                    }
                }
            }
        }

    }
}
