/*
 * Describes a BTS that is a local device with an antenna and can be restored. It exposes resource
 * counts, QoS, HSS, support flags, asymmetry, sync service, WiMax and realignment configuration.
 * RADIUS data is obtained per server type through GetRadius.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IBts : ILocalDevice, IHaveAntenna, Interfaces.IRestorable
    {
        INumOfResources NumOfResources { get; }
             
        IQosBtsData Qos { get; }

        IHssData HssData { get; }

        ISupportBts Support { get; }

        IAsymmetric AsymmetricConfig { get; }

        ISyncServiceBts SyncService { get; }

        IWiMax WiMax { get; }

        IAutomaticRealignmentConfig AutomaticRealignmentConfig { get; }

        HbsOperationType HbsType { get; }

        int NumberOfLinks { get; }

        bool RfpDSupported { get; }

        GlobalConsts.ExtendedImageSupportModes ExtendedImageMode { get; }
        IRadiusBase GetRadius(RadiusServerType radiusType);
        /// <summary>
        /// Monitoring is started and stopped per RadiusServerType, so each Start call pairs with a
        /// Stop call for the same type.
        /// </summary>
        void StartRadiusConfigMonitor(RadiusServerType radiusType);
        void StopRadiusConfigMonitor(RadiusServerType radiusType);
    }
}
