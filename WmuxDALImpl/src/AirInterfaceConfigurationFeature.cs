/*
 * Captures a base station's sector id and channel settings into DataHolders and writes them back
 * to a device through MIB attribute sets followed by a re-setup request. Backup fills DataHolders
 * from the live device, and Validate checks that a stored channel bandwidth is one the target
 * device offers. SetModelData writes every stored value unconditionally, while Restore writes only
 * values that differ and skips the re-setup when nothing changed. Both paths turn a channel
 * manager's channel list into a string of '0'/'1' flags through BuildAllowableChannelsString, and
 * both report the outcome once through the callback.
 */
using System.Linq;
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "AirInterface", Namespace = "")]
    public class AirInterfaceConfigurationFeature : FeatureBase5K
    {
        /// <summary>
        /// Flag character for a channel slot that is not allowable; every slot starts with it
        /// before allowable channels are marked.
        /// </summary>
        private const char NOT_ALLOWABLE_CHANNEL_CHAR = '0';
        /// <summary>
        /// Flag character for an allowable channel; a flag string that lacks it is never written to
        /// the device.
        /// </summary>
        private const char ALLOWABLE_CHANNEL_CHAR = '1';

        /// <summary>
        /// Registers the concrete channel manager types in SerializationKnowTypes alongside the
        /// fixed Version, so stored holders of those types are known for serialization.
        /// </summary>
        public AirInterfaceConfigurationFeature()
        {
            Version = FeatureVersion5K._3_0_5_0;
            SerializationKnowTypes.Add(typeof(ChannelManagerBts));
            SerializationKnowTypes.Add(typeof(ChannelManagerBtsHR));
        }

        [DataMember]
        public override string Name
        {
            get { return  GlobalResource.ConfigPageAirInterface; }
        }

        public override bool Validate(IDevice device)
        {
            if (device == null)
            {
                return false;
            }

            // Only channel-manager holders on an IBts device are checked; a null device fails,
            // while any other device or holder kind passes.
            foreach (var model in DataHolders)
            {
                if (model is IChannelManager)
                {
                    var channelManager = model as IChannelManager;
                    if (device is IBts)
                    {
                        var bts = device as IBts;
                        // Fails when no entry of the device's CbwList equals the stored ChannelBW;
                        // an empty CbwList therefore always fails, because All is true on an empty
                        // sequence.
                        if (bts.ChannelManager.CbwList.All(cbw => cbw.CbwValue != channelManager.ChannelBW))
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }

            foreach (var model in DataHolders)
            {
                // The checks form an else-if chain, so a holder implementing IChannelManagerCommon
                // is never also handled as IChannelManagerHR.
                if (model is ISystem)
                {
                    device.SetAttributeData(MibAttributes.SectorId,
                        (model as ISystem).SectorId, 0);
                }
                else if (model is IChannelManagerCommon)
                {
                    var chManager = model as IChannelManagerCommon;
                    var allowableChannels = BuildAllowableChannelsString(chManager);
                    // The allowability string is sent only if at least one channel is marked
                    // allowable, so an all-'0' string never overwrites the device's list.
                    if (!string.IsNullOrEmpty(allowableChannels) && allowableChannels.Contains(ALLOWABLE_CHANNEL_CHAR))
                    {
                        device.SetAttributeData(MibAttributes.ChannelAllowabilityStr,
                            allowableChannels, 0);
                    }
                    // Bandwidth is scaled by 1000 before writing; for example, a stored 10 becomes
                    // 10000.
                    device.SetAttributeData(MibAttributes.ChannelBW,
                        chManager.ChannelBW * 1000, 0);
                }
                else if (model is IChannelManagerHR)
                {
                    var chManager = model as IChannelManagerHR;
                    device.SetAttributeData(MibAttributes.OperationChannel,
                        chManager.Frequency, 0);
                    device.SetAttributeData(MibAttributes.ChannelBW,
                        chManager.ChannelBW * 1000, 0);
                }
            }

            // The re-setup request is always sent after the attribute writes, and the callback
            // receives its error description and exception, or an empty success result.
            device.SetDataRequest(BLConsts.eMPBLInterrupts.ReSetupRequest, result =>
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
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new System.NotImplementedException();
        }

        /// <summary>
        /// Each call appends to DataHolders without clearing it, so backing up twice stores
        /// duplicate holders that later writes process again.
        /// </summary>
        public override void Backup(IDevice device, object data = null)
        {
            DataHolders.Add(device.SystemParams);
            if (device is IBts)
            {
                var bts = device as IBts;
                DataHolders.Add(bts.ChannelManager);
            }
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }

            // Set whenever a write is issued; it decides whether the final re-setup request is
            // sent.
            var dirty = false;
            foreach (var model in DataHolders)
            {
                if (model is ISystem)
                {
                    var backupModel = model as ISystem;
                    if (device.SystemParams.SectorId != backupModel.SectorId)
                    {
                        device.SetAttributeData(MibAttributes.SectorId,
                            backupModel.SectorId, 0);
                        dirty = true;
                    }
                }
                else if (model is IChannelManager && device is IBts)
                {
                    var onDeviceChManager = (device as IBts).ChannelManager;
                    if (model is IChannelManagerCommon)
                    {
                        var backupChManager = model as IChannelManagerCommon;
                        // Both sides are rendered to flag strings so the allowability lists can be
                        // compared with plain string equality.
                        var onDeviceAllowableChannels = BuildAllowableChannelsString(onDeviceChManager as IChannelManagerCommon);
                        var backupAllowableChannels = BuildAllowableChannelsString(backupChManager);

                        // Writes the backup list only when it has an allowable channel and differs
                        // from the device's current list.
                        if (!string.IsNullOrEmpty(backupAllowableChannels) && backupAllowableChannels.Contains(ALLOWABLE_CHANNEL_CHAR)
                            && !onDeviceAllowableChannels.Equals(backupAllowableChannels))
                        {
                            device.SetAttributeData(MibAttributes.ChannelAllowabilityStr,
                                backupAllowableChannels, 0);
                            dirty = true;
                        }
                    }
                    else if (model is IChannelManagerHR)
                    {
                        var backupChManager = model as IChannelManagerHR;
                        if (!onDeviceChManager.Frequency.Equals(backupChManager.Frequency))
                        {
                            device.SetAttributeData(MibAttributes.OperationChannel,
                                backupChManager.Frequency, 0);
                            dirty = true;
                        }
                    }
                    // Holds the backup holder viewed as IChannelManager; its ChannelBW is compared
                    // with the device's and, if different, sent scaled by 1000 inside an EC
                    // command string rather than through the ChannelBW attribute.
                    var onDeviceChannelManager = model as IChannelManager;
                    if ((onDeviceChManager.ChannelBW != onDeviceChannelManager.ChannelBW))
                    {
                        var setEcStr = new SetEcCommandStr();
                        setEcStr.ChangeEcValues.Add(EcAttributes.ChannelBandwidth, onDeviceChannelManager.ChannelBW * 1000);
                        device.SetAttributeData(MibAttributes.SetEcCommandStr, setEcStr.ToString());
                        dirty = true;
                    }
                }
            }

            // With no differences, the callback reports success at once and no request reaches the
            // device.
            if (dirty)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.ReSetupRequest, result =>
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
            }
            else
            {
                callback(new AsyncResponceEventArgs());
            }
        }

        /// <summary>
        /// The slot count is one more than the frequency span divided by Resolution, truncated to
        /// int: MinFrequency 5000, MaxFrequency 5020 and Resolution 5 give 1 + 4 = 5 slots,
        /// "00000", and an allowable channel with Index 2 turns that into "00100". Each channel
        /// Index must lie between 0 and the slot count minus one, otherwise the array write throws
        /// IndexOutOfRangeException.
        /// </summary>
        private string BuildAllowableChannelsString(IChannelManagerCommon channelManager)
        {
            var possibleChannelsNum = (int)(1d + (channelManager.MaxFrequency - channelManager.MinFrequency) / channelManager.Resolution);
            var allowableChannels = new string(NOT_ALLOWABLE_CHANNEL_CHAR, possibleChannelsNum).ToCharArray();
            foreach (var channel in channelManager.ChannelsList)
            {
                if (channel.IsAllowable)
                {
                    allowableChannels[channel.Index] = ALLOWABLE_CHANNEL_CHAR;
                }
            }
            return new string(allowableChannels);
        }
        
    }
}
