/*
 * Backs up and restores a device's management VLAN ID and priority. Backup adds
 * device.VlanManagement to DataHolders. Restore calls SetModelEc, which puts the values that
 * differ from the device into one encoded SetEcCommandStr attribute and sends SET_MANAGEMENT_VLAN
 * only if at least one value changed. SetModelData is not supported.
 */
using System;
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    [DataContract(Name = "VlanManagementFeature", Namespace = "")]
    public class VlanManagementFeature : FeatureBase5K
    {
        public VlanManagementFeature()
        {
            Version = FeatureVersion5K.Version3050;
            SerializationKnowTypes.Add(typeof(VlanManagment));
        }

        public override string Name
        {
            get { return GlobalResource.VlanManagementTitle; }
        }

        public override bool Validate(IDevice device)
        {
            return true;
        }

        /// <summary>
        /// Throws NotSupportedException, so callers must use SetModelEc or Restore.
        /// </summary>
        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            throw new NotSupportedException();
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            // A single command collects both VLAN values, so changes to the ID and the priority go
            // out in one attribute write.
            var tempCommand = new SetEcCommandStr();
            bool isDataWasSet = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IVlanManagement)
                {
                    IVlanManagement modelObj = model as IVlanManagement;
                    // Only values that differ from the device's current VlanManagement are added.
                    // A second differing IVlanManagement model would make Dictionary.Add throw on
                    // the repeated key.
                    if (device.VlanManagement.VlanId != modelObj.VlanId)
                        tempCommand.ChangeEcValues.Add(EcAttributes.VlanId, modelObj.VlanId);
                    if (device.VlanManagement.VlanPriorityId != modelObj.VlanPriorityId)
                        tempCommand.ChangeEcValues.Add(EcAttributes.VlanPriority, modelObj.VlanPriorityId);
                }
            }
            // With no differences, nothing is written and isDataWasSet stays false.
            if(tempCommand.ChangeEcValues.Count > 0)
            {
                device.SetAttributeData(MibAttributes.SetEcCommandStr, tempCommand.ToString());
                isDataWasSet = true;
            }
            // This request is sent only after the command attribute was written; otherwise success
            // is reported without contacting the device.
            if(isDataWasSet)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_MANAGEMENT_VLAN, result =>
                                                                                        {
                                                                                            AsyncResponceEventArgs resultObj;
                                                                                            if (result.Error != null)
                                                                                                resultObj =
                                                                                                    new AsyncResponceEventArgs(
                                                                                                        result.Error.
                                                                                                            Description,
                                                                                                        result.Error.
                                                                                                            Exception);
                                                                                            else
                                                                                                resultObj =
                                                                                                    new AsyncResponceEventArgs();
                                                                                            callback(resultObj);
                                                                                        });
                
            }
            else
            {
                callback(new AsyncResponceEventArgs());
            }
        }

        /// <summary>
        /// Stores the device's VlanManagement object as the single model that Restore compares
        /// against.
        /// </summary>
        public override void Backup(IDevice device, object data = null)
        {
            DataHolders.Add(device.VlanManagement);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            SetModelEc(device, callback);
        }
    }
    
}
