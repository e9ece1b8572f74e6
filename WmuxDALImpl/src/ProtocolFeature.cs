/*
 * Carries a device's protocol and management-access settings through backup and restore. Backup
 * records the device's agent version and adds the device's global data to DataHolders. Restore
 * replays that data through SetModelData, which compares each held value with the device's current
 * one and writes only the attributes that differ. Several of these writes also depend on device
 * support flags and on the version recorded at backup. If any attribute was written, one commit
 * request is sent and its outcome goes to the callback; otherwise the callback reports success
 * right away.
 */
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using WmuxDALCommon;
using System.Collections.Generic;
using LogoFX.Data;
using Caliburn.Micro;

namespace WmuxDALImpl
{
    /// <summary>
    /// Serialized under the contract name Protocol with an empty namespace, so serialized data
    /// carries that name rather than the class name.
    /// </summary>
    [DataContract(Name = "Protocol", Namespace = "")]
    public class ProtocolFeature : FeatureBase5K
    {
        public ProtocolFeature()
        {
            // Version history lists two releases, but Backup replaces Version with the device's
            // agent version before the version checks in SetModelData use it.
            VersionHistory = new List<FeatureVersion5K> { FeatureVersion5K.Release_4_3_0, FeatureVersion5K.Release_4_7_0 };
            SerializationKnowTypes.Add(typeof(CGlobalData));
            SerializationKnowTypes.Add(typeof(GlobalDataBts));
        }


        #region Public Methods
        public override string Name
        {
            get
            {
                return GlobalResource.ProtocolTitle;
            }
        }
        public override bool Validate(IDevice device)
        {
            return true;
        }
        //this function is called for updating the device's settings from the realtime settings panel
        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            // Turns true on the first attribute written and decides whether the single commit
            // request is sent at the end; every write is batched before that request.
            bool ok = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IGlobalData)    //handle local data
                {
                    IGlobalData currentDataHolder = model as IGlobalData;
                    // Telnet state is written only when it differs and
                    // BLMethods.CanModifyTelnetState allows it for this device; otherwise the held
                    // value is left unapplied with no error.
                    if ((device.GlobalData.TelnetProtocolState != currentDataHolder.TelnetProtocolState && BLMethods.CanModifyTelnetState(device)))
                    {
                        ok = true;
                        device.SetAttributeData(MibAttributes.TelnetProtocol, (int)currentDataHolder.TelnetProtocolState);
                    }

                    if (device.GlobalData.SysLogIpAddress != currentDataHolder.SysLogIpAddress)
                    {
                        ok = true;
                        device.SetAttributeData(MibAttributes.SyslogServerIp, currentDataHolder.SysLogIpAddress);
                    }
                    if (device.GlobalData.WebProtocolState != currentDataHolder.WebProtocolState)
                    {
                        ok = true;
                        device.SetAttributeData(MibAttributes.WebProtocol, (int)currentDataHolder.WebProtocolState);
                    }
                    if (device.Support.StrictHttpsSupported && device.GlobalData.StrictHttpsState != currentDataHolder.StrictHttpsState)
                    {
                        ok = true;
                        device.SetAttributeData(MibAttributes.GeneralStrictHTTPS, (int)currentDataHolder.StrictHttpsState);
                    }

                    // The SNMP security model is written only if the device supports SNMPv3 and
                    // Version is at least 7.5.17. allowTransaction permits a change only to
                    // SnmpOff or to the application's runtime SNMP mode. For example, a held model
                    // equal to the runtime mode is written, while a different mode that is not off
                    // is skipped even though it differs.
                    if (device.Support.SnmpV3Supported && Version >= FeatureVersion5K.Release_7_5_17)
                    {
                        var runtimeSettings = IoC.Get<IRuntimeSettings>();
                        GlobalConsts.SnmpMode snmpMode = runtimeSettings.SnmpWorkingMode;
                        var allowTransaction = currentDataHolder.SecutityModel == GlobalConsts.SnmpMode.SnmpOff
                            || currentDataHolder.SecutityModel == snmpMode;
                        if ((device.GlobalData.SecutityModel != currentDataHolder.SecutityModel && allowTransaction))
                        {
                            ok = true;
                            device.SetAttributeData(MibAttributes.SecurityModel, (int)currentDataHolder.SecutityModel);
                        }
                    }
                    if (device.Support.She1Supported && device.GlobalData.AuthenticationMode != currentDataHolder.AuthenticationMode)
                    {
                        ok = true;
                        device.SetAttributeData(MibAttributes.OduAgnSNMPV3AuthenticationMode, (int)currentDataHolder.AuthenticationMode);
                    }
                }
                // This is a separate if, not an else-if, so a holder can match both branches. The
                // device's GlobalData is read through IGlobalDataBts to get its current values.
                if (model is IGlobalDataBts)    //handle local data
                {
                    IGlobalDataBts currentDataHolder = model as IGlobalDataBts;
                    if (device.Support.SnmpV3Supported && Version >= FeatureVersion5K.Release_7_5_17)
                    {
                        if ((device.GlobalData as IGlobalDataBts).DelaySensitivity != currentDataHolder.DelaySensitivity)
                        {
                            ok = true;
                            device.SetAttributeData(MibAttributes.DelaySensitivity, (int)currentDataHolder.DelaySensitivity);
                        }
                    }
                    if (device.Support.Gen4Supported && Version >= FeatureVersion5K.Release_8_1_0)
                    {
                        if ((device.GlobalData as IGlobalDataBts).Gen4BackwardsCompatibilityState != currentDataHolder.Gen4BackwardsCompatibilityState)
                        {
                            ok = true;
                            // The boolean maps to the device's two-value encoding: true writes 1
                            // and false writes 2.
                            device.SetAttributeData(MibAttributes.Gen4BackwardsSupport, currentDataHolder.Gen4BackwardsCompatibilityState ? 1 : 2);
                        }
                    }
                }
            }


            // One request on the UCSERVICE interrupt commits all attributes set above; its error,
            // if any, becomes the callback's error arguments.
            if (ok)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_UCSERVICEd_INT, (AsyncResponceEventArgs<IUIResponse> result) =>
                {
                    AsyncResponceEventArgs error = result.Error != null ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception) : new AsyncResponceEventArgs();
                    callback(error);
                });
                return;
            }
            // Nothing differed, so success is reported at once and the callback is still called
            // exactly once.
            callback(new AsyncResponceEventArgs());
        }
        //this function is called for backing up the current feature data from the device
        // Nothing calls SetModelEc; the feature restores through SetModelData.
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
        }

        public override void Backup(IDevice device, object data = null)
        {
            // Records the device's agent version as the feature version, which later gates the
            // SNMPv3, delay sensitivity and Gen4 writes in SetModelData.
            Version = (FeatureVersion5K)((Support)device.Support).AgentVersion;
            DataHolders.Add(device.GlobalData);
        }
        //this function is called for restoring the data from saved file to (online/offline)device
        public override void Restore(IDevice device, ResultCallback callback)
        {
            // Restore replays the held data through the same compare-and-write path that the
            // realtime panel uses.
            this.SetModelData(device, callback);
        }
        #endregion
    }
}
