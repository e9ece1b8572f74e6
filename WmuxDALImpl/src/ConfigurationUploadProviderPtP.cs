/*
 * Point-to-point variant of the upload provider. Before backup it requests the frequency bands,
 * stores them on the device and then hands over to the base class's CollectDeviceData, with no HSU
 * or RADIUS steps in between. A request error ends the sequence and reports through the callback.
 * CreateFeatures defines the smaller feature set a point-to-point backup covers.
 */
using System.Collections.Generic;
using WmuxDALIntefaces;
using LogoFX.Async;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    public class ConfigurationUploadProviderPtP : ConfigurationUploadProvider
    {

        /// <summary>
        /// The device must implement IHaveAntenna, because the bands response is stored through
        /// that cast.
        /// </summary>
        protected override void GetBands(IDevice device, ResultCallback<IBackupConfiguration> callback)
        {
            device.GetDataRequest(BLConsts.eMPBLInterrupts.eMPToOI_BLGetFrequencies, e =>
                                                                                          {
                                                                                              // The error is passed to the caller's callback and
                                                                                              // collection is skipped entirely.
                                                                                              if (e.Error != null)
                                                                                              {
                                                                                                  callback.Invoke
                                                                                                      (new AsyncResponceEventArgs<IBackupConfiguration>
                                                                                                           (e.Error.Description, e.Error.Exception));
                                                                                                  return;
                                                                                              }

                                                                                              ((IHaveAntenna)device).Bands = e.Responce.DataObject as List<IBand>;

                                                                                              // Continues straight to collection once the bands
                                                                                              // are set, so the bands are already on the device
                                                                                              // when features read it.
                                                                                              CollectDeviceData(device, callback);                                                                                             
                                                                                          });
        }

        /// <summary>
        /// Each call replaces _features with a new list in this fixed order.
        /// </summary>
        protected override void CreateFeatures()
        {
          // A point-to-point backup covers these features; the 5K provider adds mobility, HSU,
          // RADIUS, security and Ethernet features.
          _features = new List<IFeature>
                           {
                               new SystemConfigurationFeature(),
                               new TrapDestinationConfigurationFeature(),
                               new ProtocolFeature(),
                               new DateTimeConfigurationFeature(),
                               new QosConfigurationFeature(),
                               new HbsTerminalsFeature(),
                               new AirInterfaceConfigurationFeature(),
                               new HssConfigurationFeature(),
                               new TxAntennaConfigurationFeature(),
                               new TxRatioConfigurationFeature(),
                               new VlanManagementFeature(),
                               // The management IP last, since changing it ends the session.
                               new IpManagementFeature(),
                           };
        }
    }
}
