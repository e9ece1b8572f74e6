using System;
using System.Dynamic;
using LogoFX.Async;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALImpl
{
    /// <summary>
    /// Backs up the device's IP address, subnet mask and default gateway, and on restore sends only
    /// the ones that differ.
    /// </summary>
    public class IpManagementFeature : FeatureBase5K
    {
        #region Ctor
        public IpManagementFeature()
        {
            Version = FeatureVersion5K.Release_3_5_0;
            SerializationKnowTypes.Add(typeof(CIPParams));
        }
        #endregion


        #region Public Methods
        public override string Name
        {
            get
            {
                return GlobalResource.IpManagementTitle;
            }
        }
        public override bool Validate(IDevice device)
        {
            return true;
        }
        /// <summary>
        /// Left empty, so the callback is never invoked on this path; restore uses SetModelEc
        /// instead.
        /// </summary>
        public override void SetModelData(IDevice device, ResultCallback callback)
        {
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
            // One command gathers every changed field so that a single apply request covers them
            // all.
            SetEcCommandStr cmd = new SetEcCommandStr();

            foreach (IModel model in DataHolders)
            {
                if (model is IIpParams)
                {
                    IIpParams currentDataHolder = model as IIpParams;
                    if ((device.IpParams.IPAddress != currentDataHolder.IPAddress))
                    {
                        cmd.ChangeEcValues.Add(EcAttributes.IpAddress, currentDataHolder.IPAddress);
                    }
                    if (device.IpParams.SubnetMask != currentDataHolder.SubnetMask)
                    {
                        cmd.ChangeEcValues.Add(EcAttributes.SubnetMask, currentDataHolder.SubnetMask);
                    }
                    if (device.IpParams.DefaultGateway != currentDataHolder.DefaultGateway)
                    {
                        cmd.ChangeEcValues.Add(EcAttributes.DefaultGateway, currentDataHolder.DefaultGateway);
                    }                    
                }
            }
            // An empty command means the saved values match the device, so no request is sent.
            if (cmd.ChangeEcValues.Count > 0)
                ok = true;
            if (ok)     //any sunc parameters were changed
            {
                // The collected command is written to the device before this request is sent,
                // as the other EC paths do with SetAttributeData.
                device.SetAttributeData(MibAttributes.SetEcCommandStr, cmd.ToString());
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_UCSERVICEd_INT, (AsyncResponceEventArgs<IUIResponse> result) =>
                {
                    AsyncResponceEventArgs error = result.Error != null ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception) : new AsyncResponceEventArgs();
                    callback(error);
                });
                return;
            }
            callback(new AsyncResponceEventArgs());
        }
        //this function is called for backing up the current feature data from the device
        public override void Backup(IDevice device, object data = null)
        {
            // Holds the device's own IpParams object, so a later comparison against the same
            // device sees its live values.
            DataHolders.Add(device.IpParams);
        }
        //this function is called for restoring the data from saved file to (online/offline)device
        public override void Restore(IDevice device, ResultCallback callback)
        {
            SetModelEc(device, callback);
        }
        #endregion        
    }
}
