/*
 * Writes stored QoS settings for a base station back to a device: the mode, the VLAN and DiffServ
 * priority lists, and the VoIP state. Only writes whose values differ from the device's current
 * QoS model are issued. Backup records the agent version and, for IBts devices, the Qos model, and
 * Restore replays SetModelData. BuildPriorities turns a priority list into the comma-separated
 * string the priority attributes take. A single RestoreAllValuesToDefaults request follows when
 * anything was written.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxDALCommon;
using WmuxDALIntefaces;
using ZalmeRio;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    [DataContract(Name = "QosConfiguration", Namespace = "")]
    public class QosConfigurationFeature : FeatureBase5K
    {
        public QosConfigurationFeature()
        {
            VersionHistory = new List<FeatureVersion5K>
            {
                FeatureVersion5K._3_0_5_0,
                FeatureVersion5K.Soft3_1_3_0
            };
            SerializationKnowTypes.Add(typeof(QosBtsData));
            SerializationKnowTypes.Add(typeof(QosPriority));
        }

        public override string Name
        {
            get { return  GlobalResource.qosFrmTitle; }
        }

        public override bool Validate(IDevice device)
        {
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }

            var dirty = false;
            foreach (var model in DataHolders)
            {
                if (model is IQosBtsData && device is IBts)
                {
                    IQosBtsData qosData = model as IQosBtsData;
                    // buQosData is read from the device's current Qos, while qosData is the stored
                    // holder.
                    IQosBtsData buQosData = (device as IBts).Qos;

                    if (buQosData.Mode != qosData.Mode)
                    {
                        dirty = true;
                        device.SetAttributeData(MibAttributes.QosMode,
                            (int)qosData.Mode,
                            0);
                    }
                    
                    // Both priority attributes are rewritten when any current priority is missing
                    // from the stored list; Contains relies on how IQosPriority instances compare
                    // for equality.
                    if (buQosData.PrioritiesData.Any(p => !qosData.PrioritiesData.Contains(p)))
                    {
                        dirty = true;
                        device.SetAttributeData(MibAttributes.QosVlanPriorities,
                            BuildPriorities(qosData.PrioritiesData, GlobalConsts.eQoSMode.VlanTagging),
                            0);
                        device.SetAttributeData(MibAttributes.QosDiffServPriorities,
                            BuildPriorities(qosData.PrioritiesData, GlobalConsts.eQoSMode.DiffServ),
                            0);
                    }

                    // VoIP state is written as 2 for enabled and 1 for disabled, and only when the
                    // device supports voice over IP.
                    if ((device as IBts).Support.VoiceOverIp)
                    {
                        if (buQosData.IsVoIpEnabled != qosData.IsVoIpEnabled)
                        {
                            dirty = true;
                            device.SetAttributeData(MibAttributes.QoSVoIPState,
                                qosData.IsVoIpEnabled ? 2 : 1,
                                0);
                        }

                    }

                }
            }
            // With no difference, success is reported without sending any request.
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

        /// <summary>
        /// Appends each priority's value followed by a comma, then removes the trailing comma:
        /// VlanPriority values 0, 3 and 7 give "0,3,7," and then "0,3,7". An empty list, or a mode
        /// other than the two handled, leaves the builder empty, and Remove(-1, 1) then throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private string BuildPriorities(IEnumerable<IQosPriority> prioritiesData, GlobalConsts.eQoSMode mode)
        {
            var strBuilder = new StringBuilder();
            switch (mode)
            {
                case GlobalConsts.eQoSMode.VlanTagging:
                    foreach (var prior in prioritiesData)
                    {
                        strBuilder.Append(prior.VlanPriority).Append(",");
                    }
                    break;
                
                case GlobalConsts.eQoSMode.DiffServ:
                    foreach (var prior in prioritiesData)
                    {
                        strBuilder.Append(prior.DiffServPriotrity).Append(",");
                    }
                    break;
            }
            strBuilder.Remove(strBuilder.Length - 1, 1);
            return strBuilder.ToString();
        }
        
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new System.NotImplementedException();
        }

        public override void Backup(IDevice device, object data = null)
        {
            // The cast requires Support to be the Support class; Version becomes the device's
            // agent version.
            Version = (FeatureVersion5K)((Support)device.Support).AgentVersion;
            if (device is IBts)
            {
                DataHolders.Add((device as IBts).Qos);
            }
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            // Restore reuses SetModelData, so it writes only fields that differ from the device.
            SetModelData(device, callback);
        }
    }
}
