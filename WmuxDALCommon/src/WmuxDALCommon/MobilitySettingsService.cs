/*
 * Runs CPE deregistration and mobility registration on a device as chains of asynchronous steps,
 * each reporting true on completion or false at the first failure through a callback. Each chain
 * takes the first item of a list, removes it, and sends one command by storing its text with
 * SetAttributeData and then issuing an execute SetDataRequest. It continues from that request's
 * completion callback, often after a one-shot timer. Registration nests three chains: mobility
 * types, the levels of each type, and one command per device counted in a level's settings. After
 * a level's commands, results are read with GetDataRequest and applied with SetLevelData before
 * the next level starts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Timers;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class MobilitySettingsService : IMobilitySettingsService
    {
        /// <summary>
        /// Pause in milliseconds between deregistration commands, used as a System.Timers.Timer
        /// interval.
        /// </summary>
        private const int WAIT_BETWEEN_DEREGISTRATIONS = 600;

        /// <summary>
        /// Pause in milliseconds between successive registration commands of one level.
        /// </summary>
        private const int TIMER_INTERVAL = 1000;

        /// <summary>
        /// Removes ids from mobilityDevicesToDeregister one per step, so the caller's list is empty
        /// when callback(true) runs; an empty list reports success at once and synchronously. With
        /// ids 5 and 7, it deregisters 5, waits 600 ms, deregisters 7, waits 600 ms, then reports
        /// success.
        /// </summary>
        public void DeregisterMobilityDevices(IBtsUploadConfiguration device, List<int> mobilityDevicesToDeregister, Action<bool> callback)
        {
            if (mobilityDevicesToDeregister.Count == 0)
            {
                callback(true);
                return;
            }

            int index = mobilityDevicesToDeregister.First();
            // Remove drops only the first occurrence, so a duplicated id is deregistered once per
            // occurrence.
            mobilityDevicesToDeregister.Remove(index);

            var deRegisterOperation = new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.CpeDeregistration,
                CpeId = index.ToString(),
                Parameter = 2
            };

            // The command text is stored on the device before the execute request is made.
            device.SetAttributeData(MibAttributes.ServiceCommandStr, deRegisterOperation.ToString());

            device.SetDataRequest(BLConsts.eMPBLInterrupts.DRV_SRVC_ExecuteCommand,
                result =>
                {
                    // On error the chain stops, the remaining ids stay in the list, and the device
                    // is marked FinishWithError.
                    if (result.Error != null)
                    {
                        device.Status = BLConsts.UploadMobilitySettingsStatus.FinishWithError;
                        callback(false);
                        return;
                    }

                    // A new timer is made for each step and stopped and disposed in its own
                    // handler, so it fires once; the next step then runs on a timer thread.
                    var deviceTimer = new Timer(WAIT_BETWEEN_DEREGISTRATIONS);
                    deviceTimer.Elapsed += (s, e) =>
                    {
                        deviceTimer.Stop();
                        deviceTimer.Dispose();
                        DeregisterMobilityDevices(device, mobilityDevicesToDeregister, callback);
                    };
                    deviceTimer.Start();
                }
            );
        }

        /// <summary>
        /// Only types with at least one level whose Count is positive are registered. The filtered
        /// list is new, so the settings' own collections are not consumed.
        /// </summary>
        public void RegisterMobilityDevices(IMobilitySettings mobilitySettings, IDevice device, int mobilityCount, int registrationType, Action<bool> callback)
        {
            var typesList = mobilitySettings.MobilityTypeSettings.Keys.Where(type => mobilitySettings.MobilityTypeSettings[type].Any(level => level.Count > 0)).ToList();
            RegisterMobilityTypes(mobilitySettings, device, typesList, mobilityCount, registrationType, callback);
        }

        private void RegisterMobilityTypes(IMobilitySettings mobilitySettings, IDevice device, List<BLConsts.MobilityTypes> types, int mobilityCount, int registrationType, Action<bool> callback)
        {
            // Reached once every type has finished, which also covers settings with nothing to
            // register.
            if (types.Count == 0)
            {
                callback(true);
                return;
            }

            BLConsts.MobilityTypes type = types.First();
            types.Remove(type);

            // Ids of levels with a positive Count, in settings order; levels with Count 0 send no
            // commands.
            var levelsList = mobilitySettings.MobilityTypeSettings[type].Where(level => level.Count > 0).Select(level => level.Id).ToList();

            RegisterMobilityLevels(mobilitySettings, device, type, levelsList, mobilityCount, registrationType,
                success =>
                {
                    if (!success)
                    {
                        callback(false);
                        return;
                    }

                    RegisterMobilityTypes(mobilitySettings, device, types, mobilityCount, registrationType, callback);
                }
            );
        }

        private void RegisterMobilityLevels(IMobilitySettings mobilitySettings, IDevice device, BLConsts.MobilityTypes type, List<BLConsts.MobilityLevels> levels, int mobilityCount, int registrationType, Action<bool> callback)
        {
            if (levels.Count == 0)
            {
                callback(true);
                return;
            }

            BLConsts.MobilityLevels level = levels.First();
            levels.Remove(level);

            // Looks the settings up again by id; the id came from this same collection, so a match
            // is found.
            var levelSettings = mobilitySettings.MobilityTypeSettings[type].First(l => l.Id == level);

            BLConsts.CpeOperationCmd operation;
            // Only a sector reporting Gen4 support gets the resource-block form of the command.
            // Any other device, including one that is not an IBtsSector, gets the time-slot form.
            bool isGen4Supported = device is IBtsSector && (device as IBtsSector).Support.Gen4Supported;
            if (isGen4Supported)
            {
                operation = BuildCpeOperationCmd(type, registrationType, levelSettings, level, true);
            }
            else
            {
                operation = BuildCpeOperationCmd(type, registrationType, levelSettings, level, false);
            }

            // Sends one registration command per device counted in levelSettings.Count before the
            // results are read.
            RegisterMobilityOperation(device, levelSettings.Count, operation, mobilityCount,
                success =>
                {
                    if (!success)
                    {
                        callback(false);
                        return;
                    }

                    // After the level's commands succeed, the result command is read and its data
                    // for this type and level is passed to SetLevelData.
                    device.GetDataRequest(BLConsts.eMPBLInterrupts.DRV_SRVC_ResultCommand,
                        result =>
                        {
                            if (result.Error != null)
                            {
                                // A failed read is recorded as FtpFailureOnDeviceGet on
                                // upload-configuration devices, unlike the other failures here,
                                // which use FinishWithError.
                                if (device is IBtsUploadConfiguration)
                                {
                                    (device as IBtsUploadConfiguration).Status = BLConsts.UploadMobilitySettingsStatus.FtpFailureOnDeviceGet;
                                }
                                callback(false);
                                return;
                            }

                            // The response must be a map from type to level to a list of ints, and
                            // any other shape counts as an error. Indexing data[type][level] below
                            // throws if that pair is absent.
                            var data = result.Responce.DataObject as Dictionary<BLConsts.MobilityTypes, Dictionary<BLConsts.MobilityLevels, List<int>>>;
                            if (data == null)
                            {
                                if (device is IBtsUploadConfiguration)
                                {
                                    (device as IBtsUploadConfiguration).Status = BLConsts.UploadMobilitySettingsStatus.FinishWithError;
                                }
                                callback(false);
                                return;
                            }

                            // Upload-configuration devices report whether applying the data
                            // worked; sectors call back without a result, so their chain always
                            // continues.
                            if (device is IBtsUploadConfiguration)
                            {
                                var uploadConfBts = device as IBtsUploadConfiguration;
                                uploadConfBts.SetLevelData(levelSettings, data[type][level],
                                    (bool setSuccess) =>
                                    {
                                        if (!setSuccess)
                                        {
                                            uploadConfBts.Status = BLConsts.UploadMobilitySettingsStatus.FinishWithError;
                                            callback(false);
                                            return;
                                        }
                                        
                                        RegisterMobilityLevels(mobilitySettings, device, type, levels, mobilityCount, registrationType, callback);
                                    }
                                );
                            }
                            else
                            {
                                if (device is IBtsSector)
                                {
                                    var currentDevice = device as IBtsSector;
                                    currentDevice.SetLevelData(levelSettings, data[type][level], () =>
                                    {
                                        RegisterMobilityLevels(mobilitySettings, device, type, levels, mobilityCount, registrationType, callback);
                                    });
                                }
                            }
                        }
                    );
                }
            );
        }

        /// <summary>
        /// Sends numberOfDevicesToRegister copies of the command, renaming it each time and waiting
        /// one second after each success. With mobilityCount 10 and 3 devices, the names are
        /// Name_10, Name_9 and Name_8, and the fourth call sees 0 and reports success.
        /// </summary>
        private void RegisterMobilityOperation(IDevice device, int numberOfDevicesToRegister, BLConsts.CpeOperationCmd registerOperation, int mobilityCount, Action<bool> callback)
        {
            if (numberOfDevicesToRegister == 0)
            {
                callback(true);
                return;
            }

            // Name is set before the command text is built, so each send carries the current
            // count.
            registerOperation.Name = "Name_" + mobilityCount;
            // Both counters are local copies, decremented here and passed on through the timer
            // closure to the next step.
            mobilityCount--;
            numberOfDevicesToRegister--;

            device.SetAttributeData(MibAttributes.ServiceCommandStr, registerOperation.ToString());

            device.SetDataRequest(BLConsts.eMPBLInterrupts.DRV_SRVC_ExecuteCommand,
                result =>
                {
                    if (result.Error != null)
                    {
                        if (device is IBtsUploadConfiguration)
                        {
                            (device as IBtsUploadConfiguration).Status = BLConsts.UploadMobilitySettingsStatus.FinishWithError;
                        }
                        callback(false);
                        return;
                    }

                    // One-shot as in deregistration: stopped and disposed before the next send
                    // starts.
                    var deviceTimer = new Timer(TIMER_INTERVAL);
                    deviceTimer.Elapsed += (o, eh) =>
                    {
                        deviceTimer.Stop();
                        deviceTimer.Dispose();
                        RegisterMobilityOperation(device, numberOfDevicesToRegister, registerOperation, mobilityCount, callback);
                    };
                    deviceTimer.Start();
                }
            );
        }

        /// <summary>
        /// With isGen4 true the operation is CpeRegistrationGen3, with downlink and uplink
        /// resources given as resource blocks plus a delay sensitivity. Otherwise it is
        /// CpeRegistrationGen2 with time-slot counts. Both use fixed Location and GeoLocation text
        /// and pass registrationType as Parameter.
        /// </summary>
        private static BLConsts.CpeOperationCmd BuildCpeOperationCmd(BLConsts.MobilityTypes type, int registrationType, ILevelSettings levelSettings, BLConsts.MobilityLevels level, bool isGen4)
        {
            if (isGen4)
            {
                return new BLConsts.CpeOperationCmd
                {
                    Operation = GlobalConsts.CpeOperation.CpeRegistrationGen3,
                    AntTxMode = (int)levelSettings.AntennaMode,
                    ResourcesDl = levelSettings.TimeSlots,
                    ResourcesUl = levelSettings.TimeSlotsUL,
                    Location = "Location",
                    GeoLocation = "0,0",
                    MobilityType = type,
                    MobilityLevel = level,
                    Parameter = registrationType,
                    HsuResourceType = BLConsts.HsuResourceTypes.ResourceBlocks,
                    DelaySensitivity = levelSettings.DelaySensitivity
                };
            }

            return new BLConsts.CpeOperationCmd
            {
                Operation = GlobalConsts.CpeOperation.CpeRegistrationGen2,
                AntTxMode = (int)levelSettings.AntennaMode,
                NumOfTS = levelSettings.TimeSlots,
                NumOfTSUL = levelSettings.TimeSlotsUL,
                Location = "Location",
                GeoLocation = "0,0",
                MobilityType = type,
                MobilityLevel = level,
                Parameter = registrationType            
            };
        }
    }
}
