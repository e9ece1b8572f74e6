/*
 * Pushes stored date and time settings to a device. The NTP server address and offset are written
 * when they differ from the device's values, and the real date and time are then written as
 * octets. A save request follows only if an NTP setting changed. Backup records the device's agent
 * version and date-time parameters, and Restore replays SetModelData.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Runtime.Serialization;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "DateTimeConfiguration", Namespace = "")]
    public class DateTimeConfigurationFeature : FeatureBase5K
    {
        public DateTimeConfigurationFeature()
        {
            // Lists the version this feature applies to; Version itself is set from the device in
            // Backup.
            VersionHistory = new List<FeatureVersion5K>
            {
                FeatureVersion5K.Soft3_1_3_0
            };
            SerializationKnowTypes.Add(typeof(CDateTime));
        }

        public override string Name
        {
            get { return GlobalResource.genDateTime; }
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
            // Falls back to the current local time when no IDateTime holder exists; with several
            // holders, the last one's RealDateTime wins.
            DateTime setDateTime = DateTime.Now;
            foreach (var model in DataHolders)
            {
                if (model is IDateTime)
                {
                    var dtParams = model as IDateTime;
                    if (device.DateTimeParams.IpNtpServer != dtParams.IpNtpServer)
                    {
                        // dirty is set before parsing, so a changed address that is neither IPv4
                        // nor IPv6 still leads to a save although no address attribute is written.
                        dirty = true;
                        IPAddress ipServ;
                        IPAddress.TryParse(dtParams.IpNtpServer, out ipServ);

                        // A failed parse leaves ipServ null, which maps to AddressFamily.Unknown
                        // and matches neither case.
                        switch (ipServ != null ? ipServ.AddressFamily : System.Net.Sockets.AddressFamily.Unknown)
                        {
                            case (System.Net.Sockets.AddressFamily.InterNetwork):
                                device.SetAttributeData(MibAttributes.NtpServerIp,
                                    dtParams.IpNtpServer, 0);
                                break;
                            case (System.Net.Sockets.AddressFamily.InterNetworkV6):
                                device.SetAttributeData(MibAttributes.NtpServerIpv6,
                                    dtParams.IpNtpServer, 0);
                                break;
                        }
                    }
                    if (device.DateTimeParams.Offset != dtParams.Offset)
                    {
                        dirty = true;
                        device.SetAttributeData(MibAttributes.NtpOffset,
                            dtParams.Offset, 0);
                    }
                    setDateTime = dtParams.RealDateTime;
                }
            }

            // The date and time are always written, whether or not anything else changed; if this
            // write fails, the operation ends with its error and the save is skipped.
            device.SetHexDataRequest(BLConsts.eMPBLInterrupts.GenInd, MibAttributes.RealTimeAndDate,
                0, GlobalMethods.ConvertDateToOctet(setDateTime),
                hexResult =>
                {
                    AsyncResponceEventArgs asyncResponce;
                    if (hexResult.Error != null)
                    {
                        asyncResponce = new AsyncResponceEventArgs(hexResult.Error.Description, hexResult.Error.Exception);
                        callback(asyncResponce);
                        return;
                    }

                    // Save is requested only after the time write succeeded and an NTP field was
                    // changed; otherwise success is reported directly.
                    if (dirty)
                    {
                        device.SetDataRequest(BLConsts.eMPBLInterrupts.Save, result =>
                        {
                            if (result.Error != null)
                            {
                                asyncResponce = new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                            }
                            else
                            {
                                asyncResponce = new AsyncResponceEventArgs();
                            }
                            callback(asyncResponce);
                        });
                        return;
                    }
                    callback(new AsyncResponceEventArgs());
                });
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new NotImplementedException();
        }

        public override void Backup(IDevice device, object data = null)
        {
            // Version is taken by casting the device's agent version, so the stored feature
            // carries the agent version of the device it was backed up from.
            Version = (FeatureVersion5K)((Support)device.Support).AgentVersion;
            DataHolders.Add(device.DateTimeParams);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            // Restore has no comparison logic of its own; it replays the stored holders through
            // SetModelData.
            SetModelData(device, callback);
        }
    }
}
