/*
 * Backs up and restores a sector's RADIUS settings as one feature. Backup adds the device's
 * current Radius object to DataHolders. Restore compares each stored IRadius with the device's
 * current values and writes only the differing authorization, NAS identifier and accounting modes.
 * It also writes every server's attributes through SetAttributeData, then sends one RADIUS
 * configuration update and reports through the callback. SetModelData and SetModelEc do nothing,
 * and Validate accepts any device.
 */
using System;
using System.Runtime.Serialization;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    /// <summary>
    /// Implements feature of Radius.
    /// </summary>
    [DataContract(Name = "Radius", Namespace = "")]
    public class RadiusFeature : FeatureBase5K
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RadiusFeature"/> class.
        /// </summary>
        public RadiusFeature()
        {
            Version = FeatureVersion5K.Version_3190;
            // Registers Radius as a known type for serializing the data holders.
            SerializationKnowTypes.Add(typeof(Radius));
        }

        #region FeatureBase5K

        /// <summary>
        /// Gets name.
        /// </summary>
        public override string Name
        {
            get { return GlobalResource.genMsg_WmuxRadiusOnly; }
        }

        /// <summary>
        /// Accepts every device, including null, so nothing is checked before Restore.
        /// </summary>
        public override bool Validate(IDevice device)
        {
            return true;
        }

        /// <summary>
        /// Set model data
        /// </summary>
        public override void SetModelData(IDevice device, ResultCallback callback)
        {

        }

        /// <summary>
        /// Set model Ec
        /// </summary>
        /// <param name="device">device</param>
        public override void SetModelEc(IDevice device, ResultCallback callback)
        {
           
        }

        public override void Backup(IDevice device, object data = null)
        {
            // The device must be an IBtsSector; its Radius reference is added as it stands and
            // later compared against the live values during Restore.
            var backupRadius = ((IBtsSector)device).Radius;
            DataHolders.Add(backupRadius);
        }

        public override void Restore(IDevice device, ResultCallback callback)
        {
            // With no device, the callback gets an error and nothing is written or sent.
            if (device == null)
            {
                callback.Invoke(new AsyncResponceEventArgs("No device was set", null));
                return;
            }

            // Decides whether the commit request is sent at the end.
            bool isRestoreNeeded = false;
            var commandStr = new SetEcCommandStr();
            
            // Get Objects To Restore
            foreach (IModel backupData in DataHolders)
            {
                // Only IRadius holders on devices that are both IBts and IBtsSector are restored;
                // any other holder is skipped without an error.
                if(device is IBts && backupData is IRadius && device is IBtsSector)
                {
                    var backupRadius = backupData as IRadius;
                    var currentRadius = ((IBtsSector) device).Radius;

                    // Check Radius Permission
                    if (currentRadius.AuthorizationEnabled != backupRadius.AuthorizationEnabled)
                    {
                        isRestoreNeeded = true;
                        // Written only when the value differs; the attribute takes 2 for enabled
                        // and 1 otherwise, so false or a null value both become 1.
                        device.SetAttributeData(MibAttributes.RadiusAuthorizationMode, backupRadius.AuthorizationEnabled == true ? 2 : 1);
                    }

                    // Check NAS Identifier
                    if (((ISupportBts)device.Support).Athenticator8021XSupported && currentRadius.NasIdentifier != backupRadius.NasIdentifier)
                    {
                        isRestoreNeeded = true;
                        // Needs 802.1X authenticator support; MacBased is written as 1 and any
                        // other convention as 2.
                        device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention,
                            backupRadius.NasIdentifier == BLConsts.NasIdentifierConvention.MacBased ? 1 : 2);
                    }

                    // Check Accounting Mode
                    if (((ISupportBts)device.Support).RadiusAccountingSupported && currentRadius.IsRadiusHsuAccountingMode != backupRadius.IsRadiusHsuAccountingMode)
                    {
                        isRestoreNeeded = true;
                        // Uses the same encoding as authorization: true becomes 2, anything else
                        // 1.
                        device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuAccountingMode, backupRadius.IsRadiusHsuAccountingMode == true ? 2 : 1);
                    }

                    // Set Radius servers
                    foreach (var backupServer in backupRadius.Servers)
                    {
                        // MibCommunicator.SetDataRequest doesnt act the same in two consecutive calls, so we use try/catch
                        try
                        {
                            // Set Ip
                            device.SetAttributeData(MibAttributes.RadiusServerIp, backupServer.Ip, backupServer.Index);

                            // Set Port
                            device.SetAttributeData(MibAttributes.RadiusServerPort, backupServer.Port, backupServer.Index);

                            // Set Retries
                            device.SetAttributeData(MibAttributes.RadiusServerNumberOfRetries, backupServer.Retries, backupServer.Index);

                            // Set Accounting Port
                            if (((ISupportBts)device.Support).RadiusAccountingSupported)
                            {
                                // Written only when accounting is supported; it sits inside the
                                // try block, so a throw here also skips Timeout for this server.
                                device.SetAttributeData(MibAttributes.RadiusServerAccountingPort, backupServer.AccountingPort, backupServer.Index);
                            }

                            // Set Timeout
                            device.SetAttributeData(MibAttributes.RadiusServerTimeout, backupServer.Timeout, backupServer.Index);
                        }
                        catch (Exception e)
                        {
                            // A failed attribute write skips the rest of that server's attributes,
                            // but the loop continues with the next server.
                            ErrorLogger.addToLog(e.Message, e.StackTrace);
                        }

                        // make sure restore will be called
                        isRestoreNeeded = true;
                    }

                }
            }

            // After all data holders: the commit request and the callback run once.
            if (isRestoreNeeded)
            {
                // The update request runs only after all attribute writes; its outcome, error or
                // success, is what the caller sees.
                device.SetDataRequest(BLConsts.eMPBLInterrupts.eMPToOI_BLRadiusConfigurationUpdate, result =>
                {
                    AsyncResponceEventArgs responceArgs;
                    if (result.Error != null)
                    {
                        responceArgs = new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception);
                    }
                    else
                    {
                        responceArgs = new AsyncResponceEventArgs();
                    }
                    callback.Invoke(responceArgs);
                });
            }
            else
            {
                // Nothing differed and there were no servers, so success is reported without
                // contacting the device.
                callback.Invoke(new AsyncResponceEventArgs());
            }
        }
        #endregion
    }
}
