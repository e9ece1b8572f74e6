/*
 * Writes configuration from interface-typed data objects to a device, one attribute at a time,
 * through the device's SetAttributeData call, with the same mibIndexes list passed to every write.
 * The QoS method writes the admin state first and, only when that state is Activate, builds
 * comma-separated per-queue lists for the upstream and then the downstream direction. The VLAN
 * methods send port one, and optionally port two, to separate attribute families, writing the
 * major mode before the attributes that mode needs. MIR and protocol-filter settings are two plain
 * writes each. The only shared state is the injected device.
 */
using System;
using System.Collections.Generic;
using System.Text;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Helpers
{
    /// <summary>
    /// Holds no state of its own beyond the device, so each call is independent and writes straight
    /// through to that device.
    /// </summary>
    internal class SetConfigHelper
    {
        /// <summary>
        /// Target of every write, and also the source of the capability flags (TTL, Link32, voice)
        /// that decide which optional attributes are sent.
        /// </summary>
        private readonly IDevice _device;

        public SetConfigHelper(IDevice device)
        {
            _device = device;
        }

        /// <summary>
        /// Writes the admin state for the given indexes. When the mode is Activate, it also writes
        /// the per-queue MIR, strict, TTL and weight lists for each direction.
        /// </summary>
        internal void SetCpeQosParameters(IQosCpeData qosCpeData, List<int> mibIndexes)
        {
            // The admin state is written whatever the mode, so Deactivate still reaches the
            // device, though no queue attributes follow it.
            _device.SetAttributeData(MibAttributes.QosCpeAdminState, (int)qosCpeData.Mode, mibIndexes);
            if (qosCpeData.Mode == GlobalConsts.eAdminState.Activate)
            {
                // Any failure while building or writing the per-queue lists is logged and
                // rethrown, so the caller is told. The admin state above has already been
                // written by then, so a failure can leave the device activated with only some of
                // its queue attributes set.
                try
                {
                    // The four builders are shared by both directions. They are filled from the
                    // upstream queues, written, cleared, and then refilled from the downstream
                    // queues.
                    var mirStr = new System.Text.StringBuilder();
                    var weightStr = new System.Text.StringBuilder();
                    var strict = new System.Text.StringBuilder();
                    var ttl = new System.Text.StringBuilder();

                    qosCpeData.QosUpData.ForEach(a => mirStr.Append((int)a.Mir).Append(","));
                    qosCpeData.QosUpData.ForEach(a => weightStr.Append(a.Weight).Append(","));
                    // Convert.ToInt32 turns true into 1 and false into 0, so queues with IsStrict
                    // true, false give "1,0," before the trim.
                    qosCpeData.QosUpData.ForEach(a => strict.Append(Convert.ToInt32(a.IsStrict).ToString()).Append(","));
                    qosCpeData.QosUpData.ForEach(a => ttl.Append(a.Ttl).Append(","));

                    // Each builder ends with one trailing comma, so dropping the last character
                    // leaves a list like "3,5,7". If the list is empty, Length - 1 is -1, so
                    // Remove throws. The catch below then logs and rethrows it, and none of that
                    // direction's attributes are written.
                    mirStr.Remove(mirStr.Length - 1, 1);
                    weightStr.Remove(weightStr.Length - 1, 1);
                    strict.Remove(strict.Length - 1, 1);
                    ttl.Remove(ttl.Length - 1, 1);

                    // Upstream write order is MIR, strict, optional TTL, then weight. The TTL list
                    // is always built but only sent when the device reports TTL support.
                    _device.SetAttributeData(MibAttributes.QosUpMir, mirStr.ToString(), mibIndexes);
                    _device.SetAttributeData(MibAttributes.QoSUpStrict, strict.ToString(), mibIndexes);
                    if (_device.Support.TtlSupported)
                        _device.SetAttributeData(MibAttributes.QoSUpTtlMs, ttl.ToString(), mibIndexes);
                    _device.SetAttributeData(MibAttributes.QosUpWeight, weightStr.ToString(), mibIndexes);

                    // Without these clears, the downstream values would be appended after the
                    // upstream ones and the downstream attributes would carry both lists.
                    mirStr.Clear();
                    weightStr.Clear();
                    strict.Clear();
                    ttl.Clear();

                    qosCpeData.QosDownData.ForEach(a => mirStr.Append((int)a.Mir).Append(","));
                    qosCpeData.QosDownData.ForEach(a => weightStr.Append(a.Weight).Append(","));
                    qosCpeData.QosDownData.ForEach(a => strict.Append(Convert.ToInt32(a.IsStrict).ToString()).Append(","));
                    qosCpeData.QosDownData.ForEach(a => ttl.Append(a.Ttl).Append(","));

                    mirStr.Remove(mirStr.Length - 1, 1);
                    weightStr.Remove(weightStr.Length - 1, 1);
                    strict.Remove(strict.Length - 1, 1);
                    ttl.Remove(ttl.Length - 1, 1);

                    // Downstream uses the same order and the same TTL condition as upstream.
                    _device.SetAttributeData(MibAttributes.QosDownMir, mirStr.ToString(), mibIndexes);
                    _device.SetAttributeData(MibAttributes.QoSDownStrict, strict.ToString(), mibIndexes);
                    if (_device.Support.TtlSupported)
                        _device.SetAttributeData(MibAttributes.QoSDownTtlMs, ttl.ToString(), mibIndexes);
                    _device.SetAttributeData(MibAttributes.QosDownWeight, weightStr.ToString(), mibIndexes);
                    // Voice support is written only for a device that is also an IBts (not for
                    // BtsUploadConfiguration), as 2 when enabled and 1 when disabled.
                    if (_device is IBts bts && bts.Support.VoiceOverIp)
                        _device.SetAttributeData(MibAttributes.QoSConfVoIPSupport,
                            qosCpeData.VoIpState ? 2 : 1, mibIndexes);
                }
                catch (Exception e)
                {
                    // The exception is rethrown unchanged after logging, so attributes already
                    // written stay on the device.
                    ErrorLogger.addToLog(e.Message, e.StackTrace);
                    throw;
                }
            }
        }

        /// <summary>
        /// Port one is always written from index 0. Port two is written only when there are exactly
        /// two ports, so any other count sends port one alone.
        /// </summary>
        internal void SetVlanParameters(IVlanConfig vlanConfig, List<int> mibIndexes)
        {
            SetVlanPortOne(vlanConfig.VlanPorts[0], mibIndexes);
            if (vlanConfig.VlanPorts.Count == 2)
                SetVlanPortTwo(vlanConfig.VlanPorts[1], mibIndexes);
        }

        /// <summary>
        /// Casts each enum to its numeric value before writing the uplink and then the downlink
        /// MIR.
        /// </summary>
        internal void SetCpeMirParameters(IEthernetCpe ethernetCpe, List<int> mibIndexes)
        {
            _device.SetAttributeData(MibAttributes.MirUpLink, (int)ethernetCpe.MIRUpLink, mibIndexes);
            _device.SetAttributeData(MibAttributes.MirDownLink, (int)ethernetCpe.MIRDownLink, mibIndexes);
        }

        /// <summary>
        /// Writes PPPoE filtering before DHCP filtering, each as the numeric value of its enum.
        /// </summary>
        internal void SetCpeFilteringParameters(IEthernetCpe ethernetCpe, List<int> mibIndexes)
        {
            _device.SetAttributeData(MibAttributes.ProtocolFilterPppoe, (int)ethernetCpe.PppoeFiltering, mibIndexes);
            _device.SetAttributeData(MibAttributes.ProtocolFilterDhcp, (int)ethernetCpe.DhcpFiltering, mibIndexes);
        }

        /// <summary>
        /// Chooses which VLAN table attributes to write from the port's mode. Every handled mode
        /// writes the major mode first, and each mode adds only the attributes it uses.
        /// </summary>
        private void SetVlanPortOne(IVlanPort portConfig, List<int> mibIndexes)
        {
            switch (portConfig.VlanMode)
            {
                case eVlanMode.Transparent:
                    _device.SetAttributeData(MibAttributes.VlanTblMajorMode, (int)portConfig.VlanMode, mibIndexes);
                    break;
                case eVlanMode.SingleTag:
                    _device.SetAttributeData(MibAttributes.VlanTblMajorMode, (int)portConfig.VlanMode, mibIndexes);
                    // In SingleTag mode the tag and priority come from the provider VLAN fields,
                    // not from the TagVlan fields used in CustomDefined mode.
                    _device.SetAttributeData(MibAttributes.VlanTableTag, portConfig.ProviderVlanId, mibIndexes);
                    _device.SetAttributeData(MibAttributes.VlanTabelPriority, portConfig.ProviderVlanPriority, mibIndexes);
                    // The TPID is gated by a flag on the port data, not by a device capability.
                    if (portConfig.VlanTpidSupported)
                        _device.SetAttributeData(MibAttributes.VlanProviderTPID, portConfig.VlanProviderTpid, mibIndexes);
                    break;
                case eVlanMode.CustomDefined:
                    _device.SetAttributeData(MibAttributes.VlanTblMajorMode, (int)portConfig.VlanMode, mibIndexes);
                    // The ingress mode is always written in CustomDefined mode. The tag and
                    // priority follow only for Network ingress.
                    _device.SetAttributeData(MibAttributes.VlanTblIngressMode, (int)portConfig.IngressMode, mibIndexes);
                    if (portConfig.IngressMode == eVlanIngressMode.Network)
                    {
                        _device.SetAttributeData(MibAttributes.VlanTableTag, portConfig.TagVlanId, mibIndexes);
                        _device.SetAttributeData(MibAttributes.VlanTabelPriority, portConfig.TagVlanPriority, mibIndexes);
                    }
                    // The egress mode is written regardless of which ingress branch ran.
                    _device.SetAttributeData(MibAttributes.VlanTblEgressMode, (int)portConfig.EgressMode, mibIndexes);

                    // All four egress filters are written for both Filtered and UntagFiltered.
                    // Other egress modes write no filters and no bitmap.
                    if (portConfig.EgressMode == eVlanEgressMode.Filtered ||
                        portConfig.EgressMode == eVlanEgressMode.UntagFiltered)
                    {
                        _device.SetAttributeData(MibAttributes.VlanTblEgressFilter1, portConfig.TagVlanFilter1, mibIndexes);
                        _device.SetAttributeData(MibAttributes.VlanTblEgressFilter2, portConfig.TagVlanFilter2, mibIndexes);
                        _device.SetAttributeData(MibAttributes.VlanTblEgressFilter3, portConfig.TagVlanFilter3, mibIndexes);
                        _device.SetAttributeData(MibAttributes.VlanTblEgressFilter4, portConfig.TagVlanFilter4, mibIndexes);

                        if (portConfig.EgressMode == eVlanEgressMode.UntagFiltered)
                        {
                            // Builds a 4-bit bitmap with filter 1 as bit 0 up to filter 4 as bit
                            // 3. For example, UntagFiltered1 and UntagFiltered3 set give 1 + 4 =
                            // 5, and none set give 0.
                            var egressFilterMapVal = 0;
                            if (portConfig.UntagFiltered1)
                                egressFilterMapVal += 1;
                            if (portConfig.UntagFiltered2)
                                egressFilterMapVal += 2;
                            if (portConfig.UntagFiltered3)
                                egressFilterMapVal += 4;
                            if (portConfig.UntagFiltered4)
                                egressFilterMapVal += 8;

                            // In plain Filtered mode the branch below writes a zero bitmap only on
                            // devices reporting Link32 support. Other devices get no bitmap write
                            // at all.
                            _device.SetAttributeData(MibAttributes.VlanTblUntagFilteredBitmap, egressFilterMapVal, mibIndexes);
                        }
                        else if (_device.Support.Link32Supported)
                            _device.SetAttributeData(MibAttributes.VlanTblUntagFilteredBitmap, 0, mibIndexes);
                    }
                    break;
                // An unhandled mode returns without writing anything, not even the major mode.
                default:
                    return;
            }
        }

        /// <summary>
        /// Same mode logic as SetVlanPortOne, step for step, but it writes the Vlan2 attribute
        /// family so the two ports do not overwrite each other.
        /// </summary>
        private void SetVlanPortTwo(IVlanPort portConfig, List<int> mibIndexes)
        {
            switch (portConfig.VlanMode)
            {
                case eVlanMode.Transparent:
                    _device.SetAttributeData(MibAttributes.Vlan2TblMajorMode,
                        (int)portConfig.VlanMode, mibIndexes);
                    break;
                case eVlanMode.SingleTag:
                    _device.SetAttributeData(MibAttributes.Vlan2TblMajorMode,
                        (int)portConfig.VlanMode, mibIndexes);
                    // As with port one, SingleTag takes the provider VLAN id and priority.
                    _device.SetAttributeData(MibAttributes.Vlan2TableTag,
                        portConfig.ProviderVlanId, mibIndexes);
                    _device.SetAttributeData(MibAttributes.Vlan2TabelPriority,
                        portConfig.ProviderVlanPriority, mibIndexes);
                    if (portConfig.VlanTpidSupported)
                        _device.SetAttributeData(MibAttributes.Vlan2ProviderTPID,
                            portConfig.VlanProviderTpid, mibIndexes);
                    break;
                case eVlanMode.CustomDefined:
                    _device.SetAttributeData(MibAttributes.Vlan2TblMajorMode,
                        (int)portConfig.VlanMode, mibIndexes);
                    _device.SetAttributeData(MibAttributes.Vlan2TblIngressMode,
                        (int)portConfig.IngressMode, mibIndexes);
                    // The tag and priority are written only for Network ingress, while the egress
                    // mode below is written in every case.
                    if (portConfig.IngressMode == eVlanIngressMode.Network)
                    {
                        _device.SetAttributeData(MibAttributes.Vlan2TableTag, portConfig.TagVlanId, mibIndexes);
                        _device.SetAttributeData(MibAttributes.Vlan2TabelPriority, portConfig.TagVlanPriority, mibIndexes);
                    }
                    _device.SetAttributeData(MibAttributes.Vlan2TblEgressMode, (int)portConfig.EgressMode, mibIndexes);

                    if (portConfig.EgressMode == eVlanEgressMode.Filtered ||
                        portConfig.EgressMode == eVlanEgressMode.UntagFiltered)
                    {
                        _device.SetAttributeData(MibAttributes.Vlan2TblEgressFilter1, portConfig.TagVlanFilter1, mibIndexes);
                        _device.SetAttributeData(MibAttributes.Vlan2TblEgressFilter2, portConfig.TagVlanFilter2, mibIndexes);
                        _device.SetAttributeData(MibAttributes.Vlan2TblEgressFilter3, portConfig.TagVlanFilter3, mibIndexes);
                        _device.SetAttributeData(MibAttributes.Vlan2TblEgressFilter4, portConfig.TagVlanFilter4, mibIndexes);

                        if (portConfig.EgressMode == eVlanEgressMode.UntagFiltered)
                        {
                            // Same bit layout as port one: filters 1 to 4 map to values 1, 2, 4
                            // and 8, so all four set give 15.
                            var egressFilterMapVal = 0;
                            if (portConfig.UntagFiltered1)
                                egressFilterMapVal += 1;
                            if (portConfig.UntagFiltered2)
                                egressFilterMapVal += 2;
                            if (portConfig.UntagFiltered3)
                                egressFilterMapVal += 4;
                            if (portConfig.UntagFiltered4)
                                egressFilterMapVal += 8;
                            _device.SetAttributeData(MibAttributes.Vlan2TblUntagFilteredBitmap, egressFilterMapVal, mibIndexes);
                        }
                        else if (_device.Support.Link32Supported)
                            _device.SetAttributeData(MibAttributes.Vlan2TblUntagFilteredBitmap, 0, mibIndexes);
                    }
                    break;
                default:
                    // An unhandled mode leaves every port-two attribute untouched.
                    return;
            }
        }
    }
}
