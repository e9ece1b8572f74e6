/*
 * Gathers a 5K device's configuration before backup by chaining asynchronous data requests. It
 * requests the frequency bands, then the HSU connection table, then the HSU categories when the
 * sector supports RADIUS, and ends with the base class's CollectDeviceData. Each request starts
 * inside the previous request's completion handler, so the order is fixed and only one request is
 * pending at a time. An error from any request ends the chain and passes its description and
 * exception to the caller's callback. CreateFeatures builds the feature set this provider backs
 * up.
 */
using System.Collections.Generic;
using WmuxDALIntefaces;
using LogoFX.Async;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class ConfigurationUploadProvider5K : ConfigurationUploadProvider
    {

        #region ConfigurationUploadProvider Members

        /// <summary>
        /// First step of the chain: the device is cast to IHaveAntenna to store the bands, so it
        /// must implement that interface.
        /// </summary>
        protected override void GetBands(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.eMPToOI_BLGetFrequencies, e =>
            {
                // On error the callback receives the failure and the chain stops here, so neither
                // the HSU steps nor CollectDeviceData run.
                if (e.Error != null)
                {
                    callback.Invoke
                        (new AsyncResponceEventArgs<IBackupConfiguration>
                             (e.Error.Description, e.Error.Exception));
                    return;
                }
                
                ((IHaveAntenna) device).Bands = e.Responce.DataObject as List<IBand>;
                               
                // The next request starts only after the bands are stored, keeping the steps
                // strictly sequential.
                GetHsuConnectionTable(device, callback);
            });
        }
     
        protected void GetHsuConnectionTable(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.eMPToOI_BLHSUtable, e =>
            {
                if (e.Error != null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<IBackupConfiguration>(e.Error.Description, e.Error.Exception));
                    return;
                }
                
                // The `as` cast gives a null PortConnections list if the response data is not a
                // List<IPortConnections>.
                var connectionTable = new HsuConnectionTable {PortConnections = e.Responce.DataObject as List<IPortConnections>};

                var sector = device as IBtsSector;

                // The table is kept on the sector only when Gen4 is not supported; otherwise it is
                // built but not stored, and the chain still continues.
                if (sector != null && !sector.Support.Gen4Supported)
                {
                     sector.HsuConnectionTable = connectionTable;
                }

                // RADIUS-capable sectors take the extra categories step; devices that are not
                // sectors, or lack RADIUS support, go straight to collection.
                if (sector != null && sector.Support.RadiusSupported)
                {
                    GetHsuCategories(device, callback);
                }
                else
                {
                    CollectDeviceData(device, callback);
                }
            });        
        }

        protected void GetHsuCategories(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.eMPToOI_BLHsuCategories, e =>
            {
                if (e.Error != null)
                {
                    callback.Invoke(new AsyncResponceEventArgs<IBackupConfiguration>(e.Error.Description, e.Error.Exception));
                    return;
                }

                var sector = device as IBtsSector;
                // For a device that is not a sector the categories are dropped, but collection
                // still proceeds.
                if (sector != null)
                {
                    sector.HsuCategories = e.Responce.DataObject as IHsuCategories;
                }
                CollectDeviceData(device, callback); 
            });
        }

        protected override void CreateFeatures()
        {
          // Each call assigns a new list to _features, replacing any earlier set.
          _features = new List<IFeature>
                           {
                               new SystemConfigurationFeature(),
                               new TrapDestinationConfigurationFeature(),
                               new ProtocolFeature(),
                               new DateTimeConfigurationFeature(),
                               new QosConfigurationFeature(),
                               new HbsTerminalsFeature(),
                               new MobilityConfigurationFeature(),
                               new HsuConnectionTableFeature(),
                               new HsuCategoriesFeature(),
                               new RadiusFeature(),
                               new SecurityFeature(),
                               new EthernetConfigurationFeature(),
                               // Air interface, HSS, antenna, TX ratio and VLAN settings of the base unit;
                               // the management IP last, since changing it ends the session.
                               new AirInterfaceConfigurationFeature(),
                               new HssConfigurationFeature(),
                               new TxAntennaConfigurationFeature(),
                               new TxRatioConfigurationFeature(),
                               new VlanManagementFeature(),
                               new IpManagementFeature()
                           };
        }

        #endregion
    }
}
