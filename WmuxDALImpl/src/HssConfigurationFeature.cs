using System;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALImpl
{
    /// <summary>
    /// Backs up the hub-site sync desired operating state of a BTS device and writes it back when
    /// it differs from the device's current value.
    /// </summary>
    public class HssConfigurationFeature : FeatureBase5K
    {
        #region Ctor
        public HssConfigurationFeature()
        {
            Version = FeatureVersion5K.Release_3_5_0;
            SerializationKnowTypes.Add(typeof(HssData));
        }
        #endregion


        #region Public Methods
        public override string Name
        {
            get
            {
                return GlobalResource.HssFeatureTitle;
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
            // Set only when a value was actually written, so the apply request goes out only for
            // real changes.
            bool ok = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IHssData)    //handle local data
                {
                    IHssData currentDataHolder = model as IHssData;
                    if (device is IBts && ((IBts)device).HssData.DesiredOperatingState != currentDataHolder.DesiredOperatingState)
                    {
                        device.SetAttributeData(MibAttributes.HssDesiredState, (int)currentDataHolder.DesiredOperatingState);
                        ok = true; 
                    }
                }
            }


            // When nothing changed the callback reports success right away, as in SetModelEc, so
            // a caller waiting on it always gets a reply.
            if (ok)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_HSSd_INT, (AsyncResponceEventArgs<IUIResponse> result) =>
                {
                    // A response with no error becomes a default AsyncResponceEventArgs, which the
                    // caller reads as success.
                    AsyncResponceEventArgs error = result.Error != null ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception) : new AsyncResponceEventArgs();
                    callback(error);
                });
                return;
            }
            callback(new AsyncResponceEventArgs());
        }
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            //this function is called for updating the device's settings from the realtime settings panel
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            bool ok = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IHssData)    //handle local data
                {
                    IHssData currentDataHolder = model as IHssData;
                    // Non-BTS devices are skipped entirely, since only IBts exposes HssData to
                    // compare against.
                    if (device is IBts && ((IBts)device).HssData.DesiredOperatingState != currentDataHolder.DesiredOperatingState)
                    {
                        // The change is wrapped in an EC command string and written as one
                        // attribute, rather than writing the HSS attribute directly as
                        // SetModelData does.
                        SetEcCommandStr cmd = new SetEcCommandStr();
                        cmd.ChangeEcValues.Add(EcAttributes.HssDesiredState, (int)currentDataHolder.DesiredOperatingState);
                        device.SetAttributeData(MibAttributes.SetEcCommandStr, cmd.ToString());
                        ok = true;
                    }
                }
            }
            if (ok)     //any sunc parameters were changed
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_HSSd_INT, (AsyncResponceEventArgs<IUIResponse> result) => 
                {
                    AsyncResponceEventArgs error = result.Error != null ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception) : new AsyncResponceEventArgs();
                    callback(error);
                });
                return;
            }
            // Reports success right away when no value differed, so the caller always gets exactly
            // one callback.
            callback(new AsyncResponceEventArgs());
        }
        //this function is called for backing up the current feature data from the device
        public override void Backup(IDevice device, object data = null)
        {
            // Only BTS devices contribute data; for others the feature backs up nothing and a
            // later restore sends nothing.
            if (device is IBts)
                DataHolders.Add((device as IBts).HssData);
        }
        //this function is called for restoring the data from saved file to (online/offline)device
        public override void Restore(IDevice device, ResultCallback callback)
        {

            // Restore goes through the EC path, not SetModelData.
            SetModelEc(device, callback);
        }
        #endregion
    }
}
