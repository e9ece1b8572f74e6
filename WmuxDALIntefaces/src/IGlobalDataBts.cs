/*
 * Declares a bindable, cloneable model of sector-level settings: mobility distance, delay
 * sensitivity, sharing percentage, minimum CS length, remote trap mode, Gen4 backwards
 * compatibility and security sync type. All are writable except UserAuthenticationRadiusEnabled.
 */
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IGlobalDataBts : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IGlobalDataBts>
    {
        int MobilityMaxDistance { get; set; }
        GlobalConsts.DelaySensitivities DelaySensitivity { get; set; }
        int SharingPercentage { get; set; }
        int MinCSLength { get; set; }
        bool RemoteTrapMode { get; set; }
        bool Gen4BackwardsCompatibilityState { get; set; }
        bool UserAuthenticationRadiusEnabled { get; }
        GlobalConsts.SecuritySyncTypes SecuritySyncType { get; set; }
    }
}
