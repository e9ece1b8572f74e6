/*
 * Extends the security model with AES-256 state and 802.1X settings. The AES-256 properties notify
 * listeners on change, while the 802.1X and NAS identifier properties are plain auto-properties
 * marked for data-contract serialization. Clone goes through the copy constructor, which first
 * runs the default constructor and then copies every property, including the inherited security
 * mode.
 */
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    [DataContract]
    [KnownType(typeof(Authenticator8021X))]
    [KnownType(typeof(NasIdentifierConvention))]
    public class SecurityBts : Security, ISecurityBts
    {
        public SecurityBts()
        {
            Aes256Status = Aes256Statuses.Off;
        }

        /// <summary>
        /// Runs this() first, so Aes256Status is set to Off and then overwritten by the source's
        /// value.
        /// </summary>
        public SecurityBts(SecurityBts securityBts) : this()
        {
            Aes256Enabled = securityBts.Aes256Enabled;
            Aes256Status = securityBts.Aes256Status;
            Aes256Supported = securityBts.Aes256Supported;
            SecurityMode = securityBts.SecurityMode;
            Authenticator8021X = securityBts.Authenticator8021X;
            AccountingMode8021x = securityBts.AccountingMode8021x;
            ServicedotXReAuthenticatePeriod = securityBts.ServicedotXReAuthenticatePeriod;
            NasIdentifier = securityBts.NasIdentifier;
        }

        private bool _aes256Supported;

        private Aes256Statuses _aes256Status;
        private bool _aes256Enabled;

        public Aes256Statuses Aes256Status
        {
            get { return _aes256Status; }
            set
            {
                _aes256Status = value;
                NotifyOfPropertyChange(()=>Aes256Status);
            }
        }

        public bool Aes256Enabled
        {
            get { return _aes256Enabled; }
            set
            {
                _aes256Enabled = value;
                NotifyOfPropertyChange(()=>Aes256Enabled);
            }
        }

        public bool Aes256Supported {
            get { return _aes256Supported; }
            set
            {
                _aes256Supported = value;
                NotifyOfPropertyChange(() => Aes256Supported);
            }
        }

        /// <summary>
        /// Only members marked [DataMember] take part in data-contract serialization, and the
        /// AES-256 properties above are not marked.
        /// </summary>
        [DataMember]
        public Authenticator8021X Authenticator8021X { get; set; }

        [DataMember]
        public int ServicedotXReAuthenticatePeriod { get; set; }

        [DataMember]
        public bool AccountingMode8021x { get; set; }

        [DataMember]
        public NasIdentifierConvention NasIdentifier { get; set; }

        public override ISecurity Clone()
        {
            return new SecurityBts(this);
        }

        /// <summary>
        /// Resets only AES-256 support and status, while Aes256Enabled, the security mode and the
        /// 802.1X settings keep their values.
        /// </summary>
        internal void Clear()
        {
            Aes256Supported = false;
            Aes256Status = Aes256Statuses.Off;
        }
    }
}
