/*
 * Backs up a device's IP parameters and restores their SNMP trap destinations. Backup records the
 * agent version into Version and adds device.IpParams to DataHolders. Restore and SetModelData
 * then write per-slot trap attributes for each IIpParams model and send one SET_SNMP_TRAP_PARAMS
 * request, whose outcome is passed to the callback. SetModelEc is not supported.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    [DataContract(Name = "TrapDestination",Namespace = "")]
    public class TrapDestinationConfigurationFeature:FeatureBase5K
    {
        public TrapDestinationConfigurationFeature()
        {
            // VersionHistory holds 3050 and 3130; Version itself is set only by Backup.
            VersionHistory = new List<FeatureVersion5K>() { FeatureVersion5K.Version3050, FeatureVersion5K.Version3130 };
	        SerializationKnowTypes.Add(typeof(CIPParams));
        }
        public override string Name
        {
            get { return GlobalResource.genTrapDestination; }
        }

        public override bool Validate(IDevice device)
        {
            return true;
        }
      
        public override void SetModelData(IDevice device, ResultCallback callback)
        {

            // A null device is reported through the callback with a message; no exception is
            // thrown.
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            bool flag = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IIpParams)
                {
                    IIpParams modelObj = model as IIpParams;
                    // There are ten trap slots. The attribute index i runs from 1 to 10 while
                    // TrapHosts is read at i - 1, so TrapHosts needs at least ten entries. Slots
                    // whose mode is Disabled get no writes at all.
                    for (int i = 1; i <= 10; i++)
                    {
                        if (modelObj.TrapHosts[i - 1].Model != GlobalConsts.SnmpTrapMode.Disabled)
                        {
                            device.SetAttributeData(MibAttributes.TrapDestination, "0.0.0.0", i);
                            device.SetAttributeData(MibAttributes.TrapPort, modelObj.TrapHosts[i - 1].Port, i);
                            device.SetAttributeData(MibAttributes.TrapDestination, modelObj.TrapHosts[i - 1].IP, i);
                            // The security model is written only when the device supports SNMPv3
                            // and the backed-up Version is at least 3065.
                            if (device.Support.SnmpV3Supported && Version >= FeatureVersion5K.Version3065)
                            {
                                device.SetAttributeData(MibAttributes.TrapSecurityModel, (int)modelObj.TrapHosts[i - 1].Model, i);
                            }
                        }
                    }
                    flag = true;
                }
            }
            // With no IIpParams model in DataHolders, no request is sent and success is reported.
            if (flag)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_SNMP_TRAP_PARAMS, result =>
                                                                                         {
                                                                                             AsyncResponceEventArgs resultObj;
                                                                                             if (result.Error != null)
                                                                                             {
                                                                                                 resultObj = new AsyncResponceEventArgs(result.Error.Description,result.Error.Exception);
                                                                                             }
                                                                                             else
                                                                                             {
                                                                                                 resultObj = new AsyncResponceEventArgs();
                                                                                             }
                                                                                             callback(resultObj);
                                                                                         });
            }
            else
            {
                callback(new AsyncResponceEventArgs());
            }
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new NotSupportedException();
        }


        public override void Backup(IDevice device, object data = null)
        {
            // device.Support must be a WmuxDALCommon.Support, because otherwise the cast yields
            // null and reading AgentVersion throws. The agent version number is taken directly as
            // a FeatureVersion5K value.
            Version = (FeatureVersion5K)(device.Support as WmuxDALCommon.Support).AgentVersion;
            DataHolders.Add(device.IpParams);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            SetModelData(device, callback);
        }
    }
}
