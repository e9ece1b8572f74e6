/*
 * Writes a stored set of service categories back to a device, and records which categories to keep
 * when a device is backed up. Backup reads the agent version and, for a sector, adds its category
 * holder to DataHolders. Restore hands straight to SetModelData, which walks each holder that is
 * an IHsuCategories, writes each category's attributes one by one, then sends a single CustomApply
 * request whose outcome reaches the caller's callback. The constructor fixes the two feature
 * versions and registers the data types the serializer needs for the stored holders.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Text;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// Implements HsuCategories feature handling
    /// </summary>
    [DataContract(Name = "HsuCategoriesFeature", Namespace = "")]
    public class HsuCategoriesFeature : FeatureBase5K
    {
        public HsuCategoriesFeature()
        {
            VersionHistory = new List<FeatureVersion5K>
                             {
                                 FeatureVersion5K.FeatureVersion3050,
                                 FeatureVersion5K.FeatureVersion3160
                             };

            // QosMpData, HsuCategories and ServiceCategory are the concrete types behind the
            // holder and its nested lists, so the data-contract serializer must be told of them to
            // read or write a backed-up feature.
            SerializationKnowTypes.Add(typeof(QosMpData));
            SerializationKnowTypes.Add(typeof(HsuCategories));
            SerializationKnowTypes.Add(typeof(ServiceCategory));
        }

        public override string Name
        {
            get { return "Service Categories"; }
        }

        public override bool Validate(IDevice device)
        {
            // A device that is not a sector passes at once; a sector passes only when its support
            // flags report Radius support.
            var btsDevice = device as IBtsSector;
            return btsDevice == null 
                   || (btsDevice as IBts).Support.RadiusSupported;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            // A null device ends at once with an error response, so no attribute is written and no
            // apply request is sent.
            if (device == null)
            {                
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }

            // flag becomes true once any holder is an IHsuCategories, even if every one of its
            // categories failed and was skipped. It decides whether the apply request is sent.
            var flag = false;
            foreach (var item in DataHolders)
            {
                if (item is IHsuCategories)
                {
                    // Each category's attributes are written with its CategoryId as the index. An
                    // exception anywhere in the body is logged and skips only the rest of that
                    // category, so a category can end up partly written.
                    foreach (var hsu in (item as IHsuCategories).ServiceCategories)
                    {
                        try
                        {
                            device.SetAttributeData(MibAttributes.ServiceCategoryName, hsu.CategoryName, hsu.CategoryId);
                            // Resource type and delay sensitivity are written only when the device
                            // reports Gen4 support. The filter pair below likewise depends on the
                            // PPPoE/DHCP filtering flag.
                            if (device.Support.Gen4Supported)
                            {
                                device.SetAttributeData(MibAttributes.ServiceCategoryResourceType, (int)hsu.HsuResourceType, hsu.CategoryId);
                                device.SetAttributeData(MibAttributes.ServiceCategoryDelaySensitivity, 2, hsu.CategoryId);
                            }
                            device.SetAttributeData(MibAttributes.ServiceCategoryULResources, hsu.CategoryUlResources, hsu.CategoryId);
                            device.SetAttributeData(MibAttributes.ServiceCategoryDLResources, hsu.CategoryDlResources, hsu.CategoryId);
                            device.SetAttributeData(MibAttributes.ServiceCategoryULMir, hsu.CategoryUlMir, hsu.CategoryId);
                            device.SetAttributeData(MibAttributes.ServiceCategoryDLMir, hsu.CategoryDlMir, hsu.CategoryId);

                            if (device.Support.PppoeAndDhcpFilteringSupported)
                            {
                                device.SetAttributeData(MibAttributes.ServiceCategoryPppoeFilter, (int)hsu.PppoeFiltering, hsu.CategoryId);
                                device.SetAttributeData(MibAttributes.ServiceCategoryDhcpFilter, (int)hsu.DhcpFiltering, hsu.CategoryId);
                            }

                            // Each QoS field of the uplink queues becomes one comma-separated
                            // string, with one entry per queue in list order. For example, two
                            // queues with Mir 512 and 1024, weights 30 and 70, and IsStrict true
                            // and false give "512,1024", "30,70" and "1,0". Mir is cast to int
                            // before it is appended.
                            StringBuilder mirStr = new StringBuilder();
                            StringBuilder weightStr = new StringBuilder();
                            StringBuilder strict = new StringBuilder();
                            StringBuilder ttl = new StringBuilder();

                            hsu.CategoryQosUl.ForEach(delegate(IQosMpData qos)
                            {
                                mirStr.Append((int)qos.Mir).Append(",");
                            });

                            hsu.CategoryQosUl.ForEach(delegate(IQosMpData qos)
                            {
                                weightStr.Append(qos.Weight).Append(",");
                            });

                            hsu.CategoryQosUl.ForEach(delegate(IQosMpData qos)
                            {
                                strict.Append(Convert.ToInt32(qos.IsStrict).ToString()).Append(",");
                            });

                            hsu.CategoryQosUl.ForEach(delegate(IQosMpData qos)
                            {
                                ttl.Append(qos.Ttl).Append(",");
                            });

                            // removing last comma
                            mirStr.Remove(mirStr.Length - 1, 1);
                            // Each trailing comma is trimmed by removing one character, which
                            // needs at least one queue in the list. With no queues, Length is 0
                            // and Remove throws, so control goes to the catch and the category is
                            // skipped.
                            weightStr.Remove(weightStr.Length - 1, 1);
                            strict.Remove(strict.Length - 1, 1);
                            ttl.Remove(ttl.Length - 1, 1);

                            device.SetAttributeData(MibAttributes.QosUpMir, mirStr.ToString(), hsu.CategoryId);
                            device.SetAttributeData(MibAttributes.QoSUpStrict, strict.ToString(), hsu.CategoryId);
                            // The TTL string is built for every device but written only when TTL
                            // is supported; MIR, strict and weight are always written.
                            if (device.Support.TtlSupported)
                            {
                                device.SetAttributeData(MibAttributes.QoSUpTtlMs, ttl.ToString(), hsu.CategoryId);
                            }
                            device.SetAttributeData(MibAttributes.QosUpWeight, weightStr.ToString(), hsu.CategoryId);

                            // The builders are cleared and reused so the downlink strings start
                            // empty. They are then built the same way from CategoryQosDl and
                            // written to the Down attributes.
                            mirStr.Clear();
                            weightStr.Clear();
                            strict.Clear();
                            ttl.Clear();

                            hsu.CategoryQosDl.ForEach(delegate(IQosMpData qos)
                            {
                                mirStr.Append((int)qos.Mir).Append(",");
                            });
                            
                            hsu.CategoryQosDl.ForEach(delegate(IQosMpData qos)
                            {
                                weightStr.Append(qos.Weight).Append(",");
                            });

                            hsu.CategoryQosDl.ForEach(delegate(IQosMpData qos)
                            {
                                strict.Append(Convert.ToInt32(qos.IsStrict).ToString()).Append(",");
                            });
                            
                            hsu.CategoryQosDl.ForEach(delegate(IQosMpData qos)
                            {
                                ttl.Append(qos.Ttl).Append(",");
                            });

                            // removing last comma
                            mirStr.Remove(mirStr.Length - 1, 1);
                            weightStr.Remove(weightStr.Length - 1, 1);
                            strict.Remove(strict.Length - 1, 1);
                            ttl.Remove(ttl.Length - 1, 1);

                            device.SetAttributeData(MibAttributes.QosDownMir, mirStr.ToString(), hsu.CategoryId);
                            device.SetAttributeData(MibAttributes.QoSDownStrict, strict.ToString(), hsu.CategoryId);
                            if (device.Support.TtlSupported)
                            {
                                device.SetAttributeData(MibAttributes.QoSDownTtlMs, ttl.ToString(), hsu.CategoryId);
                            }
                            device.SetAttributeData(MibAttributes.QosDownWeight, weightStr.ToString(), hsu.CategoryId);
                        }
                        catch (Exception exception)
                        {
                            ErrorLogger.addToLog(exception.Message, exception.StackTrace);
                            // this service category is not supported - we just go to the next one.
                            continue;
                        }
                    }

                    flag = true;
                }
            }

            if (flag)
            {
                // A single CustomApply request is sent only after all categories have been
                // written. An error in its result becomes an error response carrying the error's
                // description and exception; otherwise the response is an empty, successful one.
                device.SetDataRequest(BLConsts.eMPBLInterrupts.enMPBLActive_CustomApply, result => callback(result.Error != null ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception) : new AsyncResponceEventArgs()));
            }
            else
            {
                // No category holder was found, so nothing was written and the caller gets a
                // successful response without any apply request.
                callback(new AsyncResponceEventArgs());
            }
        }

        /// <summary>
        /// Creates Working copy of Hsu Categories model holder filled up with device data 
        /// (<see cref="DataHolders"/>)
        /// </summary>
        /// <param name="device">Device to create working copy for</param>
        /// <param name="data">Not in use.</param>
        // Nothing calls SetModelEc; the feature restores through SetModelData.
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
        }

        public override void Backup(IDevice device, object data = null)
        {
            // The feature version is taken from the agent version, which needs device.Support to
            // be a WmuxDALCommon.Support for the cast to succeed.
            Version = (FeatureVersion5K)((WmuxDALCommon.Support)device.Support).AgentVersion;

            // Only sectors contribute data. Backing up any other device adds no holder, so a later
            // Restore writes nothing and reports success.
            if (device is IBtsSector)
            {
                DataHolders.Add((device as IBtsSector).HsuCategories);
            }
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            // Restore adds nothing of its own and uses the holders collected by Backup.
            SetModelData(device, callback);
        }
    }
}
