/*
 * Edits the Ethernet page of a point-to-point CPE. It loads port, bridging and WiFi values from
 * m_initialValues, lets the view change working entries, and splits the writes between two
 * targets. Bridging goes to the base station object _bts, while port admin states and WiFi power
 * mode go to m_device. IsPageDirty and AddDirtyValuestToSetList use the same comparisons.
 * SetDirtyAttributes resets the two dirty flags, lets AddDirtyValuestToSetList set the attributes
 * and flags, then sends the requests; when both sides changed, the CPE request is sent only after
 * the base station request returns without error.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using LogoFX.Core;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using System.Collections.Extensions;
using System.Collections.ObjectModel;
using LogoFX.Client.Mvvm.ViewModel.Messages;
using LogoFX.Client.Core.Server;
using Telerik.Windows;
using static WmuxCommonCS.BLConsts;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("CpeEthernetView")]
    class CpeEthernetPtPViewModel : CpeEthernetViewModel
    {
        /// <summary>
        /// Base station data access taken from the PtP data layer in the constructor; it carries
        /// the bridging attribute, which is not set on m_device.
        /// </summary>
        IBtsPtp _bts;

        internal override bool IsPageDirty
        {
            get
            {
                // With no initial values loaded, the page counts as clean.
                if (m_initialValues == null)
                {
                    return false;
                }

                var cpe = m_initialValues as IEthernetCpe;

                // Bridging is compared only when Lan2Supported is true.
                if (m_device.Support.Lan2Supported == true && EthernetPortsData.IsBridgingEnabled != cpe.LanPortsConnection)
                {
                    return true;
                }

                // A port counts as changed when an initial port with the same PortIndex is not
                // Equal to it; ports whose index has no initial match are ignored.
                if (EthernetPorts.Any(a => m_initialValues.Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
                {
                    return true;
                }

                // _initialWiFiState is true for both On and Standby, so a Standby device still
                // shown as enabled is not dirty.
                if (IsWiFiEnabled != _initialWiFiState)
                {
                    return true;
                }

                return false;
            }
        }

        public override bool EthernetPortsVisibility
        {
            get { return true; }
        }

        /// <summary>
        /// Initializes a new instance of CPE Ethernet PtP View Model.
        /// </summary>
        /// <param name="device"></param>
        public CpeEthernetPtPViewModel(IDevice device)
            : base(device)
        {
            // Resolved through IoC, so the IDataAccess service must be registered before this page
            // is built.
            _bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
        }

        protected override void InitPageFields()
        {
            if (EthernetPorts != null)
            {
                // An existing collection is cleared and refilled, keeping the same instance that
                // EthernetPortsData was built with.
                EthernetPorts.Clear();
            }
            else
            {
                EthernetPorts = new ObservableCollection<IEthernetPort>();
            }

            // The view edits the entries returned by Clone(), and m_initialValues.Ports stays the
            // baseline that the dirty checks compare against by PortIndex.
            EthernetPorts.AddRange(m_initialValues.Ports.Select(port => port.Clone()).ToList());

            if (EthernetPortsData == null)
            {
                EthernetPortsData = new EthernetPortsViewModel(EthernetPorts, m_device);
            }
            else
            {
                EthernetPortsData.UpdateInternalData(EthernetPorts);
            }

            if (m_device.Support.Lan2Supported == true && m_initialValues is IEthernetCpe)
            {
                EthernetPortsData.UpdateBridging((m_initialValues as IEthernetCpe).LanPortsConnection);
            }

            // Standby maps to enabled. For example, an initial Standby gives _initialWiFiState
            // true; saving with WiFi still enabled writes nothing, while disabling it writes Off.
            _initialWiFiState = m_initialValues.WiFiPowerMode == WiFiPowerModes.WifiPowerModeOn || m_initialValues.WiFiPowerMode == WiFiPowerModes.WifiPowerModeStandby;
            IsWiFiEnabled = _initialWiFiState;
        }

        protected override void AddDirtyValuestToSetList()
        {
            var cpe = m_initialValues as IEthernetCpe;

            if (m_device.Support.Lan2Supported == true && EthernetPortsData.IsBridgingEnabled != cpe.LanPortsConnection)
            {
                // The bridging attribute gets 1 when enabled and 2 when disabled, indexed by the
                // BTS bridging flavor.
                _bts.SetAttributeData(MibAttributes.LanPortsConnection,
                    EthernetPortsData.IsBridgingEnabled ? 1 : 2, (int)eBridgingFlavors.BtsBridgingFlavor);
                _isBtsDataDirty = true;
            }

            foreach (var port in EthernetPorts.Where(a => m_initialValues.Ports.Any(b => b.PortIndex.Equals(a.PortIndex) && !b.Equals(a))))
            {
                // Only DesiredState is written, as PortAdminStatus; a port that differs in any
                // other field still marks the CPE side dirty below without writing an attribute.
                if (m_initialValues.Ports.First(a => a.PortIndex == port.PortIndex).DesiredState != port.DesiredState)
                {
                    m_device.SetAttributeData(MibAttributes.PortAdminStatus, (int)(port.DesiredState), port.PortIndex);
                }
                
                _isCpeDataDirty = true;
            }

            if (IsWiFiEnabled != _initialWiFiState)
            {
                // Enabled writes On and disabled writes Off; Standby is never written back.
                m_device.SetAttributeData(MibAttributes.WiFiPowerMode, IsWiFiEnabled ? (int)WiFiPowerModes.WifiPowerModeOn : (int)WiFiPowerModes.WifiPowerModeOff);
                _isCpeDataDirty = true;
            }
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // Both flags are reset here because AddDirtyValuestToSetList only sets them; if
            // neither ends up set, no request is sent and callback is not called.
            _isCpeDataDirty = false;
            _isBtsDataDirty = false;

            AddDirtyValuestToSetList();

            if (_isBtsDataDirty && _isCpeDataDirty)
            {
                // When both sides changed, the base station request runs first and the CPE request
                // is chained in its completion.
                _bts.SetDataRequest(eMPBLInterrupts.MsgConfigurationOperation, (btsArgs) =>
                    {
                        if (btsArgs != null && btsArgs.Error != null)
                        {
                            // A base station error is reported through callback, and the CPE
                            // request is not sent.
                            callback(btsArgs);
                            return;
                        }

                        // If succeeded in bts data set, update bts data.
                        UpdateBtsInitialValues();
                        // The bridging initial value is already updated at this point, so if the
                        // CPE request fails, the next dirty check sees only the CPE changes.
                        m_device.SetDataRequest(eMPBLInterrupts.MsgConfigurationOperation, (cpeArgs) =>
                            {
                                if (cpeArgs != null && cpeArgs.Error == null)
                                {
                                    // Only if we succeeded in performing the action, then we update the Initial Values. from the cpe data.
                                    UpdateInitialValues();
                                }
                                // The callback reports the CPE result once the CPE request
                                // completes, after the base station set has succeeded.
                                callback(cpeArgs);
                            });
                    });
            }
            else
            {
                if (_isBtsDataDirty)
                {
                    _bts.SetDataRequest(eMPBLInterrupts.MsgConfigurationOperation, (btsArgs) =>
                    {
                        if (btsArgs != null && btsArgs.Error == null)
                        {
                            // Only if we succeeded in performing the action, then we update the Initial Values. from the bts data.
                            UpdateBtsInitialValues();
                        }
                        callback(btsArgs);
                    });
                }
                else
                {
                    if (_isCpeDataDirty)
                    {
                        m_device.SetDataRequest(eMPBLInterrupts.MsgConfigurationOperation, (cpeArgs) =>
                        {
                            if (cpeArgs != null && cpeArgs.Error == null)
                            {
                                // Only if we succeeded in performing the action, then we update the Initial Values. from the cpe data.
                                UpdateInitialValues();
                            }
                            callback(cpeArgs);
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Copies the current bridging choice into the initial values so later dirty checks no
        /// longer see it as changed; does nothing when the initial values are not an IEthernetCpe.
        /// </summary>
        private void UpdateBtsInitialValues()
        {
            var cpe = m_initialValues as IEthernetCpe;
            if (cpe == null)
            {
                return;
            }

            cpe.LanPortsConnection = EthernetPortsData.IsBridgingEnabled;
        }
    }
}
