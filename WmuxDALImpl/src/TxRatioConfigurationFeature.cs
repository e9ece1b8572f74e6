/*
 * Backs up and restores the asymmetric Tx ratio of BTS devices. Backup stores the device's
 * AsymmetricConfig when the device is an IBts. SetModelData writes a changed ratio as a MIB
 * attribute. SetModelEc sends it inside an encoded SetEcCommandStr. Both end with a
 * SET_ASYM_CONFIGURATION request, and Restore goes through SetModelEc.
 */
using System;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    public class TxRatioConfigurationFeature : FeatureBase5K
    {
        public TxRatioConfigurationFeature()
	    {
	        Version = FeatureVersion5K.Version3050;
            SerializationKnowTypes.Add(typeof(CAsymmetric));
	    }
        public override string Name
        {
            get { return GlobalResource.ctlTxRatioConfigTxt_grpTxRatio; }
        }

        /// <summary>
        /// Always passes; no range check is made on the ratio.
        /// </summary>
        public override bool Validate(IDevice device)
        {
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            if(device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            foreach (IModel model in DataHolders)
            {
                if (model is IAsymmetric)
                {
                    IAsymmetric modelObj = model as IAsymmetric;
                    // Only IBts devices are compared and written. For any other device nothing is
                    // written, but the request below is still sent.
                    if(device is IBts)
                        if ((device as IBts).AsymmetricConfig.DesiredRatio != modelObj.DesiredRatio)
                            device.SetAttributeData(MibAttributes.AsymmetricDesiredTxRatio, modelObj.DesiredRatio);
                }
            }
            // Sent unconditionally; the callback receives the error description and exception, or
            // an empty success result.
            device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_ASYM_CONFIGURATION, result =>
                                                                                       {
                                                                                           AsyncResponceEventArgs resultObj;
                                                                                           if (result.Error != null)
                                                                                               resultObj = new AsyncResponceEventArgs(result.Error.Description,result.Error.Exception);
                                                                                           else
                                                                                               resultObj = new AsyncResponceEventArgs();
                                                                                           callback(resultObj);
                                                                                       });
        }
        

        /// <summary>
        /// A null device is reported through the callback with a message.
        /// </summary>
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            bool isDataWasSet = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IAsymmetric)
                {
                    IAsymmetric modelObj = model as IAsymmetric;
                    if (device is IBts)
                        if ((device as IBts).AsymmetricConfig.DesiredRatio != modelObj.DesiredRatio)
                        {
                            // A new single-entry command is built for each differing model and
                            // written to the SetEcCommandStr attribute.
                            var tempCommand = new SetEcCommandStr();
                            tempCommand.ChangeEcValues.Add(EcAttributes.TxRatio, modelObj.DesiredRatio);
                            device.SetAttributeData(MibAttributes.SetEcCommandStr, tempCommand.ToString());
                            isDataWasSet = true;
                        }
                }
            }
            // When the ratio already matches, or the device is not an IBts, no request is sent and
            // success is reported.
            if(isDataWasSet)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_ASYM_CONFIGURATION, result =>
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
        /// Non-IBts devices add nothing, so a later Restore finds no model and reports success
        /// without sending.
        /// </summary>
        public override void Backup(IDevice device, object data = null)
        {
            if (device is IBts)
                DataHolders.Add((device as IBts).AsymmetricConfig);
        }

        /// <summary>
        /// Restore uses the EC path, not SetModelData.
        /// </summary>
        public override void Restore(IDevice device, ResultCallback callback)
        {
            SetModelEc(device, callback);
        }
    }
}
