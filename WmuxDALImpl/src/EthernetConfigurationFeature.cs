/*
 * Restores a base station's Ethernet bridge settings from a stored IEthernetBts snapshot by
 * comparing each field with the device's current value and writing only those that differ. Writes
 * are gated by device kind, with some fields applying only to IBtsSector, and by support flags for
 * storm protection, DHCP relay and concatenated sources. When any write happened, one
 * RestoreAllValuesToDefaults request follows and its result goes to the callback; otherwise
 * success is reported at once. Backup stores the device's Ethernet model, and SetModelData and
 * SetModelEc have empty bodies.
 */
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "EthernetConfiguration", Namespace = "")]
    public class EthernetConfigurationFeature : FeatureBase5K
    {
        /// <summary>
        /// The relay and concatenation on/off states are written as the strings "2" for enabled and
        /// "1" for disabled.
        /// </summary>
        private const string DHCP_RELAY_ENABLED = "2";
        private const string DHCP_RELAY_DISABLED = "1";
        private const string CONCATENATION_ENABLED = "2";
        private const string CONCATENATION_DISABLED = "1";

        /// <summary>
        /// Registers the Ethernet model types that a stored holder may have, for serialization.
        /// </summary>
        public EthernetConfigurationFeature()
        {
            Version = FeatureVersion5K._3_0_5_0;
            SerializationKnowTypes.Add(typeof(EthernetBts));
            SerializationKnowTypes.Add(typeof(CEthernet));
            SerializationKnowTypes.Add(typeof(EthernetPort));
        }

        public override string Name
        {
            get { return  GlobalResource.genMsg_WmuxEthernetOnly; }
        }

        public override bool Validate(IDevice device)
        {
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
        }

        public override void Backup(IDevice device, object data = null)
        {
            // Only the device's Ethernet model is captured, and each call appends another holder.
            DataHolders.Add(device.Ethernet);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            var dirty = false;
            var setEc = new SetEcCommandStr();
            foreach (var model in DataHolders)
            {
                // Holders are applied only to IBts devices; any other device leaves dirty false
                // and ends in immediate success.
                if (device is IBts && model is IEthernetBts)
                {
                    var backupModel = model as IEthernetBts;
                    var currentModel = device.Ethernet as IEthernetBts;
                    // Uses a cast rather than as, so a device whose Support is not ISupportBts
                    // throws InvalidCastException here.
                    var support = (ISupportBts)device.Support;

                    // Aging time is compared and written on every IBts device, sector or not.
                    if (currentModel.AgingTime != backupModel.AgingTime)
                    {
                        dirty = true;
                        device.SetAttributeData(MibAttributes.BtsAgingTime,
                            backupModel.AgingTime, 0);
                    }

                    // Flood protection, storm protection and the sector multicast MIR apply only
                    // to IBtsSector devices.
                    if (device is IBtsSector)
                    {
                        if (currentModel.FloodProtectEnabled != backupModel.FloodProtectEnabled)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.HbsFloodOverloadProtect,
                                (int)backupModel.FloodProtectEnabled,
                                0);
                        }

                        // The broadcast and multicast limits and the multicast protection flag are
                        // written only when the device reports storm protection support.
                        if (support.StormProtectionSupported)
                        {
                            if (currentModel.BroadcastProtectionValue != backupModel.BroadcastProtectionValue)
                            {
                                dirty = true;
                                // Broadcast and multicast limits are multiplied by 10 on write, so
                                // a stored 5 is written as 50.
                                device.SetAttributeData(MibAttributes.FloodBroadcastLimit,
                                    backupModel.BroadcastProtectionValue*10, 0);
                            }

                            if (currentModel.FloodMulticastProtectEnabled != backupModel.FloodMulticastProtectEnabled)
                            {
                                dirty = true;
                                device.SetAttributeData(MibAttributes.MulticastOverloadProtection,
                                    (int)backupModel.FloodMulticastProtectEnabled, 0);
                            }

                            if (currentModel.MulticastProtectionValue != backupModel.MulticastProtectionValue)
                            {
                                dirty = true;
                                device.SetAttributeData(MibAttributes.FloodMulticastLimit,
                                    backupModel.MulticastProtectionValue*10, 0);
                            }
                        }

                        if (currentModel.SectorMulticastMirValue != backupModel.SectorMulticastMirValue)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.HbsBridgeSectorMulticastMIR,
                                backupModel.SectorMulticastMirValue, 0);
                        }
                    }

                    // Relay state, circuit id source, remote id source and concatenation are all
                    // skipped when DHCP relay is unsupported.
                    if (support.DhcpRelaySupported)
                    {
                        if (currentModel.DhcpRelayState != backupModel.DhcpRelayState)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.DhcpRelay,
                                backupModel.DhcpRelayState ? DHCP_RELAY_ENABLED : DHCP_RELAY_DISABLED,
                                0);
                        }

                        // An unknown source in the backup is never written, so the device keeps
                        // its current setting.
                        if (currentModel.CircuitIdSource != backupModel.CircuitIdSource &&
                            backupModel.CircuitIdSource != BLConsts.CircuitIdSource.unknown)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.DhcpRelayAgentCircuitIdSource,
                                (int)backupModel.CircuitIdSource, 0);
                        }

                        if (currentModel.RemoteIdSource != backupModel.RemoteIdSource &&
                            backupModel.RemoteIdSource != BLConsts.RemoteIdSource.unknown)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.DhcpRelayAgentRemoteIdSource,
                                (int)backupModel.RemoteIdSource, 0);
                        }

                        // Concatenation needs its own support flag in addition to DHCP relay
                        // support.
                        if (support.DhcpConcatenatedSourcesSupported && 
                            currentModel.ConcatenateSources != backupModel.ConcatenateSources)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.ConcatenatedSources,
                                backupModel.ConcatenateSources ? CONCATENATION_ENABLED : CONCATENATION_DISABLED,
                                0);
                        }
                    }
                }
            }
            // Each differing field has already been written on its own; one
            // RestoreAllValuesToDefaults request then follows, and its error description and
            // exception, or an empty result, go to the callback.
            if (dirty)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.RestoreAllValuesToDefaults, result =>
                {
                    AsyncResponceEventArgs wte;
                    if (result.Error != null)
                    {
                        wte = new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                    }
                    else
                    {
                        wte = new AsyncResponceEventArgs();
                    }
                    callback(wte);
                });
                return;
            }
            callback(new AsyncResponceEventArgs());
        }
    }
}
