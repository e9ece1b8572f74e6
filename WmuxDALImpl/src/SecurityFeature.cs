/*
 * Backs up and restores the 802.1X and RADIUS security settings of a BTS sector. Backup records
 * the agent version and stores the sector's security data in DataHolders, adding its RADIUS
 * authentication data where 802.1X authentication is supported. Restore walks those holders and
 * writes each security attribute that differs from the device, plus every held RADIUS server
 * entry. It then sends one commit request, and the result goes to the callback. SetModelData and
 * SetModelEc are empty here, so Restore is the only method in this class that writes.
 */
using System.Runtime.Serialization;
using LogoFX.Async;
using WmuxDALIntefaces; 
using System.Collections.Generic;
using WmuxDALIntefaces.Interfaces;
using WmuxCommonCS;
using WmuxDALCommon;
using LogoFX.Data;
using System;

namespace WmuxDALImpl
{

    [DataContract(Name = "SecurityFeature", Namespace = "")]
    public class SecurityFeature : FeatureBase5K
    {
        public SecurityFeature()
        {
            VersionHistory = new List<FeatureVersion5K> { FeatureVersion5K.Release_4_6_0, FeatureVersion5K.Release_4_6_5 };
            SerializationKnowTypes.Add(typeof(Security));
            SerializationKnowTypes.Add(typeof(SecurityBts));
        }

        public override string Name
        {
            get
            {
                return GlobalResource.frmCnfgMilRTTxt_tpSecurity;
            }
        }

        public override bool Validate(IDevice device)
        {
            return true;
        }

        public override void SetModelData(IDevice device, ResultCallback callback)
        {
        }

        public override void SetModelEc(IDevice device, ResultCallback callback)
        {

        }

        //this function is called for backing up the current feature data from the device
        public override void Backup(IDevice device, object data = null)
        {
            Version = (FeatureVersion5K)((Support)device.Support).AgentVersion;
            // Only BTS sectors contribute data; for any other device only Version changes and
            // DataHolders stays as it was.
            if (device is IBtsSector)
            {
                // The security object is stored through its ISecurityBts cast, which is the type
                // Restore tests each holder for.
                DataHolders.Add((ISecurityBts)((IBtsSector)device).Security);
                    
                if (device.Support.Athenticator8021XSupported)
                    DataHolders.Add(((IBtsSector) device).RadiusAuthenticationDotx);
                   
            }
        }
        //this function is called for restoring the data from saved file to (online/offline)device
        public override void Restore(IDevice device, ResultCallback callback)
        {
            if (device == null)
            {
                callback(new AsyncResponceEventArgs("No device was set"));
                return;
            }
            // SetModelEc is empty here, so this call neither writes nor invokes the callback; the
            // callback is invoked further down.
            SetModelEc(device, callback);
            bool ok = false;
            foreach (IModel model in DataHolders)
            {
                // For a device that is not an IBtsSector, no holder matches, ok stays false and
                // the callback reports success without any write.
                if (device is IBtsSector)
                {
                    if (model is ISecurityBts)
                    {
                        var local = model as ISecurityBts;
                        var bts = device.Security as ISecurityBts;
                        // The authenticator, re-authentication period and NAS identifier are
                        // written only on devices supporting 802.1X authentication; the accounting
                        // mode below has its own support check.
                        if (device.Support.Athenticator8021XSupported)
                        {
                            if (bts.Authenticator8021X != local.Authenticator8021X)
                            {
                                ok = true;
                                device.SetAttributeData(MibAttributes.HbsServicedotXEnable, (int)local.Authenticator8021X);
                            }
                            if (bts.ServicedotXReAuthenticatePeriod != local.ServicedotXReAuthenticatePeriod)
                            {
                                ok = true;
                                device.SetAttributeData(MibAttributes.HbsServicedotXReAuthenticatePeriod, local.ServicedotXReAuthenticatePeriod);
                            }
                            if (bts.NasIdentifier != local.NasIdentifier)
                            {
                                ok = true;
                                // The NAS identifier convention encodes Mac as 1 and any other
                                // value as 2.
                                device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention, local.NasIdentifier == BLConsts.NasIdentifierConvention.Mac ? 1 : 2);
                            }
                        }
                        if (((ISupportBts)device.Support).RadiusAccountingSupported
                               && bts.AccountingMode8021x != local.AccountingMode8021x)
                        {
                            ok = true;
                            // Accounting mode uses the opposite order from the Gen4 flag in
                            // ProtocolFeature: true writes 2 and false writes 1.
                            device.SetAttributeData(MibAttributes.HbsServiceRadiusDotXAccountingMode, local.AccountingMode8021x ? 2 : 1);
                        }
                    }
                    if (model is IRadiusBase && device is IBtsSector)
                    {
                        // Every held server is written without comparing it to the device, each
                        // attribute indexed by server.Index. A server with Index 2 sets the row 2
                        // address and port, plus the accounting port when accounting is supported.
                        foreach (IRadiusServer server in ((IRadiusBase)model).Servers)
                        {
                            try
                            {
                                device.SetAttributeData(MibAttributes.HbsServicedotXRadiusServerIPAddr, server.Ip, server.Index);
                                device.SetAttributeData(MibAttributes.HbsServicedotXRadiusServerPort, server.Port, server.Index);
                                if (((ISupportBts)device.Support).RadiusAccountingSupported)
                                    device.SetAttributeData(MibAttributes.HbsServicedotXRadiusServerAccountingPort, server.AccountingPort, server.Index);

                            }
                            catch (Exception ex)
                            {
                                // A failed write for one server is logged and the loop moves on to
                                // the next server; ok is still set afterwards, so the commit
                                // request goes out anyway.
                                ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                            }
                            ok = true;
                        }
                    }
                }
            }
            if (ok)
            {
                // A single request on the SECURITY interrupt commits all the writes above; a
                // reported error is passed to the callback with its description and exception.
                device.SetDataRequest(BLConsts.eMPBLInterrupts.BL_SECURITYd_INT, (AsyncResponceEventArgs<IUIResponse> result) =>
                                                                                       {
                                                                                           AsyncResponceEventArgs error = result.Error != null
                    ? new AsyncResponceEventArgs(result.Error.Description, result.Error.Exception)
                    : new AsyncResponceEventArgs();
                                                                                           callback(error);
                });
                return;
            }
            callback.Invoke(new AsyncResponceEventArgs());            
        }
    }
}
