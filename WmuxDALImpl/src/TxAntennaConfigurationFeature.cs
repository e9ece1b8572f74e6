/*
 * Backs up a device's antenna settings and writes them back. Backup adds the device's Antenna
 * object to DataHolders, and Validate checks each IAntenna model's desired Tx power and gain
 * against the device's ranges. SetModelData writes each changed value as a MIB attribute and
 * always sends SET_ANTENNA_PARAMS. Restore writes connection type and antenna type through an
 * encoded SetEcCommandStr and the other values as plain attributes, and sends the request only
 * when something changed. In both paths the antenna type, feeder loss and gain are skipped for the
 * H, H2 and V connection types. SetModelEc is not supported.
 */
using System;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Data;

namespace WmuxDALImpl
{
    public class TxAntennaConfigurationFeature : FeatureBase5K
    {
        public TxAntennaConfigurationFeature()
        {
            Version = FeatureVersion5K.Version3050;
            SerializationKnowTypes.Add(typeof(CAntenna));
        }
        public override string Name
        {
            get { return GlobalResource.TxAntennaFeatureTitle; }
        }

        /// <summary>
        /// A null device fails validation, and models that are not IAntenna are ignored.
        /// </summary>
        public override bool Validate(IDevice device)
        {
            if(device == null)
                return false;
            foreach (IModel model in DataHolders)
            {
                if (model is IAntenna)
                {
                    IAntenna modelObj = model as IAntenna;
                    // The bounds are inclusive: with a device range of 0 to 25, a desired power of
                    // 25 passes and 26 fails. The device must implement IHaveAntenna, or reading
                    // Antenna throws.
                    if (modelObj.DesiredTxPower < (device as IHaveAntenna).Antenna.MinTxPower ||
                        modelObj.DesiredTxPower > (device as IHaveAntenna).Antenna.MaxTxPower)
                        return false;
                    if (modelObj.AntennaGain < (device as IHaveAntenna).Antenna.MinAntennaGain ||
                        modelObj.AntennaGain > (device as IHaveAntenna).Antenna.MaxAntennaGain)
                        return false;
                }
            }
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
            // A device that is not IHaveAntenna is rejected the same way as a null device.
            var deviceWithAntenna = device as IHaveAntenna;
            if (device == null || deviceWithAntenna == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            foreach (IModel model in DataHolders)
            {
                if (model is IAntenna)
                {
                    IAntenna modelObj = model as IAntenna;
                    // Each value is written only if it differs from the device's current Antenna,
                    // so equal values produce no attribute write.
                    if (deviceWithAntenna.Antenna.AntennaConnectionType != modelObj.AntennaConnectionType)
                        device.SetAttributeData(MibAttributes.AntennaConnectionType, (int)modelObj.AntennaConnectionType);
                    if (deviceWithAntenna.Antenna.DesiredTxPower != modelObj.DesiredTxPower)
                        device.SetAttributeData(MibAttributes.DesiredTxPower, modelObj.DesiredTxPower);
                    // For the H, H2 and V connection types, antenna type, feeder loss and gain are
                    // left untouched.
                    if (modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.H &&
                        modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.H2 &&
                        modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.V)
                    {
                        if (deviceWithAntenna.Antenna.AntennaType != modelObj.AntennaType)
                            device.SetAttributeData(MibAttributes.AntennaType, (int)modelObj.AntennaType);
                        if (deviceWithAntenna.Antenna.FeederLoss != modelObj.FeederLoss)
                            device.SetAttributeData(MibAttributes.FeederLoss, modelObj.FeederLoss);
                        if (deviceWithAntenna.Antenna.AntennaGain != modelObj.AntennaGain)
                            device.SetAttributeData(MibAttributes.AntennaGain, modelObj.AntennaGain);
                    }
                }
            }
            // This request is sent even when no attribute was written; the callback gets the error
            // description and exception, or an empty success result.
            device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_ANTENNA_PARAMS, result =>
                                                                                   {
                                                                                       AsyncResponceEventArgs resultObj;
                                                                                       if (result.Error != null)
                                                                                       {
                                                                                           resultObj = new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                                                                                       }
                                                                                       else
                                                                                       {
                                                                                           resultObj = new AsyncResponceEventArgs();
                                                                                       }
                                                                                       callback(resultObj);
                                                                                   });
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
            throw new NotSupportedException();
        }

        /// <summary>
        /// The device must implement IHaveAntenna, or the cast yields null and reading Antenna
        /// throws.
        /// </summary>
        public override void Backup(IDevice device, object data = null)
        {
            DataHolders.Add((device as IHaveAntenna).Antenna);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            var deviceWithAntenna = device as IHaveAntenna;
            if (device == null || deviceWithAntenna == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            // This collects the values that go through the encoded EC command, while requestSend
            // tracks whether anything at all was queued for sending.
            var tempCommand = new SetEcCommandStr();
            bool requestSend = false;
            foreach (IModel model in DataHolders)
            {
                if (model is IAntenna)
                {
                    IAntenna modelObj = model as IAntenna;
                    // Connection type and antenna type go into the EC command. Desired power,
                    // feeder loss and gain are written directly as MIB attributes. ChangeEcValues
                    // is a Dictionary, so Add throws on a duplicate key if two IAntenna models
                    // differ in the same field.
                    if (deviceWithAntenna.Antenna.AntennaConnectionType != modelObj.AntennaConnectionType)
                        tempCommand.ChangeEcValues.Add(EcAttributes.AntennaConnectionType, (int)modelObj.AntennaConnectionType);
                    if (deviceWithAntenna.Antenna.DesiredTxPower != modelObj.DesiredTxPower)
                    {
                        device.SetAttributeData(MibAttributes.DesiredTxPower, modelObj.DesiredTxPower);
                        requestSend = true;
                    }
                    if (modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.H &&
                        modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.H2 &&
                        modelObj.AntennaConnectionType != GlobalConsts.eAntennaConnectionType.V)
                    {
                        if (deviceWithAntenna.Antenna.AntennaType != modelObj.AntennaType)
                            tempCommand.ChangeEcValues.Add(EcAttributes.AntennaType, (int)modelObj.AntennaType);
                        if (deviceWithAntenna.Antenna.FeederLoss != modelObj.FeederLoss)
                        {
                            device.SetAttributeData(MibAttributes.FeederLoss, modelObj.FeederLoss);
                            requestSend = true;
                        }
                        if (deviceWithAntenna.Antenna.AntennaGain != modelObj.AntennaGain)
                        {
                            device.SetAttributeData(MibAttributes.AntennaGain, modelObj.AntennaGain);
                            requestSend = true;
                        }
                    }
                }
            }
            // The command is encoded into a single SetEcCommandStr attribute only when at least
            // one EC value changed.
            if (tempCommand.ChangeEcValues.Count > 0)
            {
                device.SetAttributeData(MibAttributes.SetEcCommandStr, tempCommand.ToString());
                requestSend = true;
            }
            // If nothing differs, no request is made and success is reported at once.
            if (requestSend)
            {
                device.SetDataRequest(BLConsts.eMPBLInterrupts.SET_ANTENNA_PARAMS, result =>
                                                                                       {
                                                                                           AsyncResponceEventArgs resultObj;
                                                                                           if (result.Error != null)
                                                                                           {
                                                                                               resultObj = new AsyncResponceEventArgs
                                                                                                               (result.
                                                                                                                    Error
                                                                                                                    .
                                                                                                                    Description,
                                                                                                                result.
                                                                                                                    Error
                                                                                                                    .
                                                                                                                    Exception);
                                                                                           }
                                                                                           else
                                                                                           {
                                                                                               resultObj = new AsyncResponceEventArgs();
                                                                                           }
                                                                                           callback(resultObj);
                                                                                       });
            }
            else
            {
                callback(new AsyncResponceEventArgs());
            }
        }
    }
}
