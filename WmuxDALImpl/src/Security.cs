/*
 * Holds a security mode that notifies listeners when set, and copies itself through a copy
 * constructor that Clone calls.
 */
using System.Runtime.Serialization;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    [DataContract]
    [KnownType(typeof(SecurityBts))]
    public class Security : LogoFX.Data.Model, ISecurity
    {
        private SecurityMode _securityMode;

        public Security()
        {
        }

        public Security(Security security) : this()
        {
            SecurityMode = security._securityMode;
        }

        public SecurityMode SecurityMode
        {
            get { return _securityMode; }
            set
            {
                _securityMode = value;
                NotifyOfPropertyChange(()=>SecurityMode);
            }
        }
        /// <summary>
        /// Virtual, so a derived instance cloned through ISecurity comes back as its own type.
        /// </summary>
        public virtual ISecurity Clone()
        {
            return new Security(this);
        }
    }
}
