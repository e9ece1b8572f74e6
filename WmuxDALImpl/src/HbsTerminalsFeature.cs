/*
 * Backs up and restores the fixed devices registered on a sector device and, on Gen4 sectors, its
 * BeRatio downlink percentage. Backup records the version and collects the models to restore in
 * DataHolders. Restore first pushes a changed ratio, then registers each saved device one at a
 * time. It then reads back the ids the device assigned and pushes QoS, VLAN and Ethernet settings
 * for each of those ids. Every device request is asynchronous, so each step continues inside the
 * previous request's callback, with timer waits in between, and the outcome reaches the caller
 * only through the final callback.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Timers;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// The serialized element takes its name from this attribute, not from the class name, so
    /// changing Name changes which saved data maps to this type.
    /// </summary>
    [System.Runtime.Serialization.DataContract(Name = "HbsTerminals", Namespace = "")]
    public class HbsTerminalsFeature : FeatureBase5K
    {
        public  HbsTerminalsFeature()
        {
            VersionHistory = new List<FeatureVersion5K>() 
            {
                FeatureVersion5K.Release16,
                FeatureVersion5K.Release39
            };

            // DataHolders is typed as IModel, so the concrete model types it may hold are
            // registered here for DataContract serialization to read them back.
            SerializationKnowTypes.Add(typeof(EthernetCpe));
            SerializationKnowTypes.Add(typeof(FixDevices));
            SerializationKnowTypes.Add(typeof(BeRatio));
        }

        public override string Name
        {
            get
            {
                return GlobalResource.WindowNameRegister;
            }
        }

        /// <summary>
        /// Fails when a saved IFixDevices model has no entries, or has an entry whose MacAddress is
        /// null or empty; registration uppercases that MAC, so a null one would throw later. With
        /// no such model, or no holders at all, the check passes, and the device argument is not
        /// consulted.
        /// </summary>
        public override bool Validate(IDevice device)
        {
            foreach (IModel model in DataHolders)
            {
                if (model is IFixDevices)
                {
                    IFixDevices fixDevices = model as IFixDevices;
                    if (fixDevices.FixDevicesSettings.Count == 0 || fixDevices.FixDevicesSettings.Any(fixDevice => String.IsNullOrEmpty(fixDevice.Value.MacAddress)))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            throw new NotImplementedException();
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Milliseconds to wait in SetData after one CPE's Ethernet settings succeed, before the
        /// next CPE is configured.
        /// </summary>
        private const int WAIT_BETWEEN_CONFIG_SETS = 500;
        /// <summary>
        /// Records the agent version as this feature's Version and keeps data when it is an IModel.
        /// On a Gen4 sector it also keeps the sector's current BeRatio, which Restore later looks
        /// for to choose the UpdateBeRatio path. Each call appends, so repeated backups add more
        /// holders.
        /// </summary>
        public override void Backup(IDevice device, object data = null)
        {
            Version = (FeatureVersion5K)device.Support.AgentVersion;
            if (data != null && data is IModel)
            {
                DataHolders.Add(data as IModel);
            }
            if (device is IBtsSector && ((IBtsSector)device).Support.Gen4Supported)
            {
                DataHolders.Add(((IBtsSector) device).BeRatio);
            }

        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback.Invoke(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            // Only a Gen4 sector with a saved IBeRatio goes through UpdateBeRatio, which itself
            // ends with RegisterFixDevices. Every other case registers directly, so either path
            // runs registration once.
            if (device is IBtsSector && ((IBtsSector)device).Support.Gen4Supported)
            {
                bool validData = DataHolders.Any(a => a is IBeRatio);
                if (validData)
                {
                    UpdateBeRatio(device, callback);
                    return;
                }
            }
            
            // The bool from RegisterFixDevices becomes an empty response on success or a fixed
            // error message on failure.
            RegisterFixDevices(device, a =>
            {
                if (a)
                {
                    callback.Invoke(new AsyncResponceEventArgs());
                }
                else
                {
                    callback.Invoke(new AsyncResponceEventArgs("Failed to register devices."));
                }
            });
        }
        
        /// <summary>
        /// Sends a BTS set request only when the saved downlink percentage differs from the
        /// sector's current one. A request error goes to the caller with its description and
        /// exception and skips registration; otherwise, and when nothing changed, registration
        /// follows.
        /// </summary>
        private void UpdateBeRatio(IDevice device, ResultCallback callback)
        {
             bool isUpdated = false;
             // First cannot come up empty here, because Restore calls this method only after
             // finding an IBeRatio holder.
             int downlinkPercentage = ((IBeRatio)DataHolders.First(a => a is IBeRatio)).DownlinkPercentage;
             if (((IBtsSector)device).BeRatio.DownlinkPercentage != downlinkPercentage)
             {
                 isUpdated = true;
                 // The same percentage fills both fields, so a saved 60 is written as "60|60|".
                 device.SetAttributeData(MibAttributes.BEPercentage, string.Format("{0}|{1}|", downlinkPercentage, downlinkPercentage));
             }

            if(isUpdated)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BTS, result =>
                {
                    if (result.Error != null)
                    {
                        callback.Invoke(new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception));
                    }
                    else
                    {
                        RegisterFixDevices(device, a =>
                        {
                            if (a)
                            {
                                callback.Invoke(new AsyncResponceEventArgs());
                            }
                            else
                            {
                                callback.Invoke(new AsyncResponceEventArgs("Failed to register devices."));
                            }
                       });
                    }
                });
            }
            else
            {
                RegisterFixDevices(device, a =>
                {
                    if (a)
                    {
                        callback.Invoke(new AsyncResponceEventArgs());
                    }
                    else
                    {
                        callback.Invoke(new AsyncResponceEventArgs("Failed to register devices."));
                    }
                });
            }
        }

        /// <summary>
        /// Reports false when nothing was backed up and true when no IFixDevices model exists.
        /// Otherwise each IFixDevices model is registered through RegisterOperation, and after a
        /// one-second wait the device's NEW_CPES_IDS list drives SetData.
        /// </summary>
        private void RegisterFixDevices(IDevice device,Action<bool> callback)
        {
            if (DataHolders.Count == 0)
            {
                callback.Invoke(false);
                return;
            }
            if (!DataHolders.Any(m => m is IFixDevices))
            {
                callback.Invoke(true);
                return;
            }
            foreach (IModel model in DataHolders)
            {
                if (model is IFixDevices)
                {
                    IFixDevices fixDevicesSettings = model as IFixDevices;
                    // ToList copies the keys, so RegisterOperation can consume this list without
                    // modifying the dictionary.
                    var ids = fixDevicesSettings.FixDevicesSettings.Keys.ToList();
                    RegisterOperation(device, fixDevicesSettings.FixDevicesSettings, ids, success =>
                    {
                        if (!success)
                        {
                            callback.Invoke(false);
                            return;
                        }
                        // Wait before reading the registered CPE ids
                        var timer = new Timer(1000);
                        timer.Elapsed += (s, e) =>
                        {
                            // A System.Timers.Timer repeats by default, so it is stopped before
                            // doing the work; otherwise the id read would fire again every second.
                            timer.Stop();
                            timer.Close();
                            timer.Dispose();
                            device.GetDataRequest(BLConsts.eMPBLInterrupts.NEW_CPES_IDS, new ResultCallback<IUIResponse>(result =>
                            {
                                if (result.Error != null)
                                {
                                    callback.Invoke(false);
                                    return;
                                }
                                // A payload that is not a List<int>, including a null one, counts
                                // as failure.
                                var newCpesIds = result.Responce.DataObject as List<int>;
                                if (newCpesIds == null)
                                {
                                    callback.Invoke(false);
                                    return;
                                }
                                // The ids returned by the device, not the saved dictionary keys,
                                // choose which saved settings SetData applies.
                                SetData(device, fixDevicesSettings, newCpesIds, callback);
                            }), 0);
                        };
                        timer.Start();
                    });
                }
            }
        }
        /// <summary>
        /// Registers CPEs one at a time: it takes the head of ids, sends its command and waits one
        /// second after the device answers, then recurses on the shortened list. The list is
        /// mutated, and the first request error ends the chain with false. Example: ids [5, 7]
        /// sends 5, waits, sends 7, waits, then the empty list reports true.
        /// </summary>
        private void RegisterOperation(IDevice device, Dictionary<int, IFixDeviceSettings> fixDevicesSettings, List<int> ids, Action<bool> callback)
        {
            if (ids.Count == 0)
            {
                callback.Invoke(true);
                return;
            }
            int id = ids[0];
            ids.RemoveAt(0);
            var fixSettings = fixDevicesSettings[id];
            BLConsts.CpeOperationCmd cmd;
            // Gen4 sectors receive a Create command; all other devices receive an Add command with
            // the older field set.
            if (device is IBtsSector && ((IBtsSector)device).Support.Gen4Supported)
            {
                cmd = BuildCpeOperationCmd(fixSettings, true);
            }
            else
            {
                cmd = BuildCpeOperationCmd(fixSettings, false);
            }
            
            // The command text is staged as the ServiceCommandStr attribute before the CPE set
            // request is issued.
            device.SetAttributeData(MibAttributes.ServiceCommandStr, cmd.ToString());
            device.SetDataRequest(BLConsts.eMPBLInterrupts.CPE, new ResultCallback<IUIResponse>(e => 
            {
                if (e.Error != null)
                {
                    callback.Invoke(false);
                    return;
                }
                // Wait to allow MIP to complete processing 
                var timer = new Timer(1000);
                timer.Elapsed += (o, eh) =>
                {
                    // Stopping and disposing makes the timer fire once per step before the next id
                    // is processed.
                    timer.Stop();
                    timer.Dispose();
                    RegisterOperation(device, fixDevicesSettings, ids, callback);
                };

                timer.Start();
            }));
        }

        /// <summary>
        /// BuildCpeOperationCmd - Builds the command for creating a CPE
        /// </summary>
        /// <param name="isGen4">
        /// Boolean that chooses the CPE operation and any parameters that needs
        /// to match in order for the registration of the CPE to be successful
        /// </param>
        private static BLConsts.CpeOperationCmd BuildCpeOperationCmd(IFixDeviceSettings fixSettings, bool isGen4)
        {
            // Both branches uppercase the MAC, so a null MacAddress throws here, the case Validate
            // rejects. The Gen4 command puts the time slots into ResourcesDl and ResourcesUl and
            // adds HsuResourceType and DelaySensitivity. The other command puts the same values
            // into NumOfTS and NumOfTSUL.
            return isGen4 ? 
                    new BLConsts.CpeOperationCmd
                    {
                        Operation = GlobalConsts.CpeOperation.Create,
                        MacAddress = fixSettings.MacAddress.ToUpper(),
                        AntTxMode = (int) fixSettings.AntennaMode,
                        MirUL = (int) fixSettings.EthernetData.MIRUpLink,
                        MirDL = (int) fixSettings.EthernetData.MIRDownLink,
                        ResourcesDl = fixSettings.TimeSlots,
                        Name = fixSettings.Name, Location = fixSettings.Location, GeoLocation = fixSettings.GeoLocation,
                        CpeId = fixSettings.CpeId.ToString(), Parameter = 2,
                        ResourcesUl = fixSettings.TimeSlotsUL,
                        HsuResourceType = fixSettings.HsuResourceType,
                        DelaySensitivity = fixSettings.DelaySensitivity
                    }
                    :
                    new BLConsts.CpeOperationCmd
                    {
                        Operation = GlobalConsts.CpeOperation.Add,
                        MacAddress = fixSettings.MacAddress.ToUpper(),
                        AntTxMode = (int)fixSettings.AntennaMode,
                        MirUL = (int)fixSettings.EthernetData.MIRUpLink,
                        MirDL = (int)fixSettings.EthernetData.MIRDownLink,
                        NumOfTS = fixSettings.TimeSlots,
                        Name = fixSettings.Name, Location = fixSettings.Location,
                        GeoLocation = fixSettings.GeoLocation, CpeId = fixSettings.CpeId.ToString(),
                        Parameter = 2, NumOfTSUL = fixSettings.TimeSlotsUL
                   };
        }

        /// <summary>
        /// For each id taken from the head of newCpesIds, looks up that id in the saved settings
        /// and sends QoS, VLAN and Ethernet parameters as three BTS set requests. Each request
        /// starts only after the previous one succeeds, and after the Ethernet step it waits
        /// WAIT_BETWEEN_CONFIG_SETS, then recurses. Any request error ends the chain with false,
        /// and an empty list reports true.
        /// </summary>
        private void SetData(IDevice device, IFixDevices fixDevicesSettings, List<int> newCpesIds,Action<bool> callback)
        {
            try
            {
                if (newCpesIds.Count == 0)
                {
                    callback.Invoke(true);
                    return;
                }
                int cpeId = newCpesIds[0];
                newCpesIds.RemoveAt(0);

                // A returned id with no saved entry throws KeyNotFoundException. Because each
                // recursive call runs inside its own try, that is logged and reported as false.
                var fixSettings = fixDevicesSettings.FixDevicesSettings[cpeId];
                // sets the qos
                device.SetModelParameters(fixSettings.QosData, new List<int> { cpeId });
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BTS, qosResult =>
                {
                    if (qosResult.Error != null)
                    {
                        callback.Invoke(false);
                        return;
                    }
                    device.SetModelParameters(fixSettings.VlanData, new List<int> { cpeId });// sets the vlan

                    device.SetDataRequest(BLConsts.eMPBLInterrupts.BTS, vlanResult =>
                    {
                        if (vlanResult.Error != null)
                        {
                            callback.Invoke(false);
                            return;
                        }
                        device.SetModelParameters(fixSettings.EthernetData, new List<int> { cpeId });
                        device.SetDataRequest(BLConsts.eMPBLInterrupts.BTS, ethernetResult =>
                        {
                            if (ethernetResult.Error != null) 
                            {
                                callback.Invoke(false);
                                return;
                            }

                            // Wait to allow MIP to complete processing
                            var timer = new Timer(WAIT_BETWEEN_CONFIG_SETS);
                            timer.Elapsed += (o, eh) =>
                            {
                                timer.Stop();
                                timer.Dispose();
                                SetData(device, fixDevicesSettings, newCpesIds, callback);
                            };
                            timer.Start();
                        });
                    });
                });
            }
            catch (Exception ex)
            {
                // The stack trace and message are logged, and the chain reports false to the
                // caller.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                callback.Invoke(false);
            }
        }
    }
}
