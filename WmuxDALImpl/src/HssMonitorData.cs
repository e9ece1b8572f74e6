/*
 * Holds the latest monitored status of an HSS unit. Private setters mean it changes only through
 * UpdateHssMonitorData, UpdateHssCurrentState or Clone. UpdateHssMonitorData copies a raw status
 * record field by field, casting numeric codes to enums, then signals the changes.
 */
using System;
using LogoFX.Data;
using WmuxDALIntefaces;
using WmuxCommonCS;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALImpl
{
	/// <summary>
	/// HSS monitor data
	/// </summary>
	public class HssMonitorData : Model, IHssMonitorData
	{
        private eHSSOperatingStates _currentOperatingState;

        public eHSSOperatingStates CurrentOperatingState
        {
            get { return _currentOperatingState; }

            private set
            {
                // Notifies only on a real change, so repeated updates with the same state stay
                // silent.
                if ((_currentOperatingState != value))
                {
                    _currentOperatingState = value;
                    OnPropertyChanged(() => CurrentOperatingState);
                }
            }
        }

		public eHSSSynchronizationStatus SynchronizationStatus
		{
			get;
			private set;
		}

        public eHSSExtPulsesDetectionStatus ExternalPulsesDetectionStatus
		{
            get;
            private set;
		}

        public HssEthernetSyncStatuses SynchronizationStatusEth
        {
            get;
            private set;
        }

		public string EhsmIpAddress
		{
			get;
			private set;
		}

        public string EhsmIpv6Address { get; private set; }

		public int DelayToEhsm 
		{
            get;
            private set;
		}

        public int SyncSeconds
        {
            get;
            private set;
        }

		internal void UpdateHssMonitorData(SHssMonitorData data)
		{
			try
			{
                // Casting an integer to an enum never throws; a code with no named member is kept
                // as its number.
                CurrentOperatingState = (eHSSOperatingStates)data.CurrentState;
                SynchronizationStatus = (eHSSSynchronizationStatus)data.SyncStatus;
                ExternalPulsesDetectionStatus = (eHSSExtPulsesDetectionStatus)data.PulsesStatus;
                SynchronizationStatusEth = (HssEthernetSyncStatuses)data.SyncStatusEth;
                EhsmIpAddress = data.HsmIpAddress;
                EhsmIpv6Address = data.HsmIpv6Address;
                
			    DelayToEhsm = data.DelayToHsm;
			    SyncSeconds = data.AcquisitionSeconds;

			    // The auto-properties set above raise nothing themselves, so this call is what
			    // tells listeners they changed.
			    NotifyOfPropertiesChange();
			}
			catch (Exception e)
			{
				ErrorLogger.addToLog(e.StackTrace, e.Message);
			}
		}

        /// <summary>
        /// Changes only the operating state, and notifies only when it differs.
        /// </summary>
        internal void UpdateHssCurrentState(eHSSOperatingStates state)
        {
            this.CurrentOperatingState = state;
        }
        #region IClone Members

        /// <summary>
        /// Copies the operating state and the three status values. IP addresses, delay and sync
        /// seconds stay at their defaults in the copy.
        /// </summary>
        public IHssMonitorData Clone()
        {
            return new HssMonitorData()
            {
                CurrentOperatingState = this.CurrentOperatingState,
                SynchronizationStatus = this.SynchronizationStatus,
                ExternalPulsesDetectionStatus = this.ExternalPulsesDetectionStatus,
                SynchronizationStatusEth = this.SynchronizationStatusEth
            };
        }

        #endregion
    }
}
