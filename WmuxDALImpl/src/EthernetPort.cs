/*
 * Models an Ethernet port with a name, an index, desired and current status, an enabled flag, a
 * CRC error count and measured properties. EthernetPort2K adds a failure action state and a fixed
 * list of failure mode labels. CrcErrors reports the raw device count minus
 * CrcErrorsZeroBasedCounter, so setting the baseline to the current raw count makes the shown
 * count read zero. Equality compares only the desired state, plus the failure action for
 * EthernetPort2K, ignoring name, index and current status.
 */
using System;

namespace WmuxDALImpl
{
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    using WmuxCommonCS;
    using static WmuxCommonCS.GlobalConsts;
    using WmuxDALIntefaces;
    using LogoFX.Data;

    [DataContract(Name = "EthernetPort", Namespace = "")]
    internal class EthernetPort : Model, IEthernetPort
    {
        private eLanCurrentStatus _currentState;

		[EnumMember]
        protected eLanDesiredStatus _desiredState;

        private int _crcErrors;
        /// <summary>
        /// This baseline is subtracted from the raw count in CrcErrors.
        /// </summary>
        private int _crcErrorsZeroBasedCounter;

        /// <summary>
        /// Each port starts enabled and gets its own empty properties object.
        /// </summary>
        internal EthernetPort(string name, int index)
        {
            IsEnabled = true;
            PortName = name;
            PortIndex = index;

            PortProperties = new EthernetPortProperties();
        }

        public bool IsEnabled
        {
            get; internal set;
        }

        #region Implementation of IEthernetPort

		public string PortName
        {
            get; internal set;
        }

        [DataMember]
        public int PortIndex
        {
            get; private set;
        }

        public eLanCurrentStatus CurrentState
        {
            get
            {
                return _currentState;
            }
            internal set
            {
                _currentState = value;
                OnPropertyChanged(() => CurrentState);
            }
        }

        [DataMember]
        public eLanDesiredStatus DesiredState
        {
            get
            {
                return _desiredState;
            }
            set
            {
                _desiredState = value;
                OnPropertyChanged(() => DesiredState);
            }
        }

        /// <summary>
        /// If the raw count falls below the baseline, say raw 3 against baseline 10, the getter
        /// resets the baseline to 0 without a notification and returns 3, so the shown count never
        /// goes negative.
        /// </summary>
        public int CrcErrors
        {
            get
            {
                if (_crcErrors - _crcErrorsZeroBasedCounter < 0)
                    _crcErrorsZeroBasedCounter = 0;
                return _crcErrors - _crcErrorsZeroBasedCounter;
            }
            internal set
            {
                _crcErrors = value;
                OnPropertyChanged(() => CrcErrors);
            }
        }

        public int CrcErrorsZeroBasedCounter
        {
            get
            {
                return _crcErrorsZeroBasedCounter;
            }
            // Raises CrcErrors rather than its own name, because moving the baseline changes the
            // shown count.
            set
            {
                _crcErrorsZeroBasedCounter = value;
                OnPropertyChanged(() => CrcErrors);
            }
        }
        #endregion
        #region Implementation of IEthernetPort2K

        public IEthernetPortProperties PortProperties { get; private set; }

        public bool HasProperties
        {
            // Only a port named exactly "POE" has properties; the comparison is case-sensitive and
            // throws if PortName is null.
            get { return PortName.Equals("POE"); }
        }

        #endregion

        #region Implementation of IClonable<out IEthernetPort>

        /// <summary>
        /// Copies the raw count through _crcErrors, not the adjusted getter, so the copy applies
        /// the same baseline. The properties object is shared with the original, not duplicated.
        /// </summary>
        public IEthernetPort Clone()
        {
            return new EthernetPort(PortName, PortIndex)
                       {
                           IsEnabled = IsEnabled,
                           CurrentState = CurrentState,
                           DesiredState = DesiredState,
                           PortProperties = PortProperties,
                           CrcErrors = _crcErrors, 
                           CrcErrorsZeroBasedCounter = CrcErrorsZeroBasedCounter
                       };
        }

        #endregion
        #region Implementation of IEquatable<IEthernetPort>

        public bool Equals(IEthernetPort other)
        {
			if (other == null)
				return false;

			return other.DesiredState == this._desiredState;
		}

        #endregion
    }

    internal class EthernetPort2K : EthernetPort, IEthernetPort2K
    {
        private eLanFAStatus _failureActionState;

        public EthernetPort2K(string name, int index)
            : base(name, index)
        {
			// Failure mode labels come from localized resources in this fixed order.
			AvailableFailureModes = new List<string>
			{
				GlobalResource.genMsg_WmuxLANNoAction, 
				GlobalResource.genMsg_WmuxLAN10_HD,
				GlobalResource.genMsg_WmuxLAN10_FD,
				GlobalResource.genMsg_WmuxLANDisabled
			};
        }

        #region Implementation of IEthernetPort2K

        public eLanFAStatus FailureActionState
        {
            get
            {
                return _failureActionState;
            }
            set
            {
				// Skips the notification when the value does not change.
				if (_failureActionState == value)
					return;

                _failureActionState = value;
                OnPropertyChanged(() => FailureActionState);
            }
        }

        public IList<string> AvailableFailureModes
        {
            get; private set;
        }

        #endregion        
        #region Implementation of IClonable<out IEthernetPort>

		/// <summary>
		/// This method hides the base Clone rather than overriding it, so a call through an
		/// EthernetPort-typed reference runs the base version. This copy takes no CRC counts and
		/// gets new empty properties from the constructor.
		/// </summary>
		public new IEthernetPort2K Clone()
		{
			return new EthernetPort2K(PortName, PortIndex)
			{
				IsEnabled = IsEnabled,
				CurrentState = CurrentState,
				DesiredState = DesiredState,
				FailureActionState = FailureActionState
			};
		}

        #endregion

		#region Implementation of IEquatable<IEthernetPort2K>

		public bool Equals(IEthernetPort2K other)
		{
			if (other == null)
				return false;

			return other.DesiredState == this._desiredState && other.FailureActionState == this._failureActionState;
		}

		#endregion
    }
}
