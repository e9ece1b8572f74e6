/*
 * Backs up and restores a device's system identity and geographic location, plus IGMP snooping
 * settings on BTS sectors. Backup records the agent version and adds the device's system
 * parameters and geo information to DataHolders, plus IGMP data for sectors. SetModelData serves
 * both Restore and the realtime panel. It compares each holder with the device's current values
 * and writes each attribute that differs. It then sends one commit request on the management
 * interrupt whose result goes to the callback, or reports success at once when nothing differed.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Globalization;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using WmuxDALCommon;
using LogoFX.Data;

namespace WmuxDALImpl
{
    [DataContract(Name = "SystemConfiguration", Namespace = "")]
    public class SystemConfigurationFeature : FeatureBase5K
    {
        #region Ctor
        public SystemConfigurationFeature()
        {
            VersionHistory = new List<FeatureVersion5K> { FeatureVersion5K.Release_3_5_0, FeatureVersion5K.Release_5_1_0 };
            SerializationKnowTypes.Add(typeof(CSystem));
            SerializationKnowTypes.Add(typeof(GeoInformation));
            SerializationKnowTypes.Add(typeof(Igmp));
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Name is marked as a data member, so it is written out with the serialized feature.
        /// </summary>
        [DataMember]
        public override string Name
        {
            get
            {
                return GlobalResource.SystemFeatureTitle;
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
            // Set by any attribute write; decides whether the single commit request is sent at the
            // end or success is reported directly.
            bool snmpOngoingRequest = false;

            foreach (IModel model in DataHolders)
            {
                // Holder types are tested as an else-if chain, so each holder is handled only by
                // the first branch it matches.
                if (model is ISystem)    //handle local data
                {
                    ISystem currentDataHolder = model as ISystem;
                    // Text fields use string Equals on the device's value, which is
                    // case-sensitive, so a name differing only in letter case is still written.
                    if (!device.SystemParams.SysName.Equals(currentDataHolder.SysName))
                    {
                        device.SetAttributeData(MibAttributes.SysName, currentDataHolder.SysName);
                        snmpOngoingRequest = true;
                    }
                    if (!device.SystemParams.SysContact.Equals(currentDataHolder.SysContact))
                    {
                        device.SetAttributeData(MibAttributes.SysContact, currentDataHolder.SysContact);
                        snmpOngoingRequest = true;
                    }
                    if (!device.SystemParams.SysLocation.Equals(currentDataHolder.SysLocation))
                    {
                        device.SetAttributeData(MibAttributes.SysLocation, currentDataHolder.SysLocation);
                        snmpOngoingRequest = true;
                    }
                    if ((device.SystemParams.SectorId != currentDataHolder.SectorId))
                    {
                        device.SetAttributeData(MibAttributes.SectorId, currentDataHolder.SectorId);
                        snmpOngoingRequest = true;
                    }
                }
                else if (model is IGeoInformation)   
                {
                    IGeoInformation currentDataHolder = model as IGeoInformation;
                    // Azimuth and beamwidth are handled only when the device and its geo
                    // information are the BTS variants and the held data is a BTS geo object too.
                    // A plain geo holder skips them and goes straight to the location check.
                    if (device is IBts && device.GeoInformation is IBtsGeoInformation)
                    {
                        var deviceGeoInfo = device.GeoInformation as IBtsGeoInformation;
                        var btsGeoInfo = model as IBtsGeoInformation;
                        if (btsGeoInfo != null && deviceGeoInfo.Azimuth != btsGeoInfo.Azimuth)
                        {
                            device.SetAttributeData(MibAttributes.HbsAzimuth, btsGeoInfo.Azimuth);
                            snmpOngoingRequest = true;
                        }
                        if (btsGeoInfo != null && deviceGeoInfo.CenteralAngle != btsGeoInfo.CenteralAngle)
                        {
                            device.SetAttributeData(MibAttributes.HbsBeamwidth, btsGeoInfo.CenteralAngle);
                            snmpOngoingRequest = true;
                        }
                    }
                    // Latitude and longitude travel as one attribute, so if either differs both
                    // are written; a held pair of 32.5 and 34.8 writes the string 32.5,34.8.
                    if ((device.GeoInformation.DeviceLatitude.Equals(currentDataHolder.DeviceLatitude)) && (device.GeoInformation.DeviceLongitude.Equals(currentDataHolder.DeviceLongitude)))
                    {
                        continue;
                    }
                    else
                    {
                        // The numbers are formatted with the invariant culture, so the decimal
                        // separator is always a dot and the pair stays unambiguous.
                        device.SetAttributeData(MibAttributes.GeoLocation, string.Format(CultureInfo.InvariantCulture, "{0},{1}", currentDataHolder.DeviceLatitude, currentDataHolder.DeviceLongitude));
                        snmpOngoingRequest = true;
                        continue;
                    }
                }
                else if ((model is Igmp) && device.Support.IgmpSupported && Version >= FeatureVersion5K.Release_4_7_0 && device is IBtsSector)
                {
                    IBtsSector bts = device as IBtsSector;
                    Igmp curr = model as Igmp;
                    // If either the device or the held data is in EC snooping mode, the whole IGMP
                    // holder is skipped, robustness and VLAN included.
                    if ((BLConsts.IGMPSnoopingMode.EC == bts.Igmp.SnoopingEnable) ||
                        (BLConsts.IGMPSnoopingMode.EC == curr.SnoopingEnable))
                    {
                        continue;       // we don't manage ec igmpsnooping in this feature
                    }
                    if (bts.Igmp.SnoopingEnable != curr.SnoopingEnable)
                    {
                        device.SetAttributeData(MibAttributes.IGMPSnoopingEnable, (int)curr.SnoopingEnable);
                        snmpOngoingRequest = true;
                    }
                    if (bts.Igmp.RobustnessVariable != curr.RobustnessVariable)
                    {
                        device.SetAttributeData(MibAttributes.IGMPSnoopingRobustnesVariable, curr.RobustnessVariable);
                        snmpOngoingRequest = true;
                    }
                    if (bts.Igmp.VlanId != curr.VlanId)
                    {
                        device.SetAttributeData(MibAttributes.IGMPVlanId, curr.VlanId);
                        snmpOngoingRequest = true;
                    }
                }
            }

            if (snmpOngoingRequest)
            {
                // One request on the management interrupt commits all the writes above; its error,
                // if any, is handed to the callback.
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_MANAGEMENTd_INT, result =>
                {
                    AsyncResponceEventArgs error = result.Error != null
                                                       ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception)
                                                       : new AsyncResponceEventArgs();
                    callback(error);
                });
            }
            else
            {
                callback(new AsyncResponceEventArgs());
            }
        }

        //this function is called for backing up the current feature data from the device
        // Nothing calls SetModelEc; the feature restores through SetModelData.
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
        }

        public override void Backup(IDevice device, object data = null)
        {
            // The agent version read here becomes Version, which the IGMP branch of SetModelData
            // compares against.
            Version = (FeatureVersion5K)((Support)device.Support).AgentVersion;
            DataHolders.Add(device.SystemParams);
            DataHolders.Add(device.GeoInformation);
            
            if (device is IBtsSector)
            {
                // Only sectors add IGMP data, which matches the IBtsSector condition in
                // SetModelData.
                DataHolders.Add(((IBtsSector)device).Igmp);
            }

        }
        //this function is called for restoring the data from saved file to (online/offline)device
        public override void Restore(IDevice device, ResultCallback callback)
        {
            // Restore reuses the compare-and-write logic of SetModelData, so it too writes only
            // attributes that differ from the device.
            SetModelData(device, callback);
        }
        #endregion
    }
}
