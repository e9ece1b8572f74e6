/*
 * Represents a WMUX_GSU sync unit built on SyncDevice. The constructor fixes its project type and
 * MIB device type, and the IGeoposiotionSyncDevice members are served by the base device's
 * members.
 */
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Managers
{
   internal class Gsu : SyncDevice, IGeoposiotionSyncDevice
    {
        public Gsu(IBLService snmpService) : base(snmpService)
        {
            m_projectType = GlobalConsts.eProjectType.WMUX_GSU;
            _mibDeviceType = MibDeviceTypes.WMUX_GSU;
        }

        /// <summary>
        /// The unit is accessible unless its status is STATUS_UPDATE or STATUS_NON; the value is
        /// worked out from Status on every read.
        /// </summary>
        public override bool IsAccessible
        {
            get
            {
                return Status != BLConsts.eBtsStates.STATUS_UPDATE && Status != BLConsts.eBtsStates.STATUS_NON;
            }

            // A set stores nothing. It only raises change notifications for IsAccessible and
            // ReadOnlyModeState, so bound views read both again.
            protected set
            {
                OnPropertyChanged(() => IsAccessible);
                OnPropertyChanged(()=>ReadOnlyModeState);
            }
        }

        /// <summary>
        /// This member and the IDeviceBase members below pass straight to the SyncDevice member of
        /// the same name, so calls made through the interface reach the base behaviour.
        /// </summary>
        string IDeviceBase.SessionId
        {
            get
            {
                return base.SessionId;
            }
        }
        string IDeviceBase.Location
        {
            get
            {
                return base.Location;
            }
        }
        bool IDeviceBase.HasDataToSet
        {
            get
            {
                return base.HasDataToSet;
            }
        }
        void IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, LogoFX.Async.ResultCallback<IUIResponse> callback, int mibIndex)
        {
            base.GetDataRequest(interrupt, callback, mibIndex);
        }

        void IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            base.SetHexDataRequest(type, variable, index, bytesString, callback);
        }
        void IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
        {
            base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
        }
    }
}
