/*
 * Observable model of one SNMP user (index, name, password, profile, last access time) that raises
 * change notifications through Caliburn.Micro's PropertyChangedBase for data binding. The profile
 * is kept as a raw int in _profileAttrValue, so SnmpUserNew can read the same number through a
 * different enum.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class SnmpUser : Caliburn.Micro.PropertyChangedBase, ISnmpUser
    {
        /// <summary>
        /// Display texts returned by SnmpUserNew.GetStringValueOldVersion for the matching
        /// old-style profiles.
        /// </summary>
        public const string READWRITE_PROFILE = "Read Write";
        public const string READONLY_PROFILE = "Read Only";
        public const string DISABLED_PROFILE = "Disabled";

        public int Index
        {
            get
            {
                return _index;
            }

            set
            {
                // Unlike the other setters, Index notifies on every assignment, even when the
                // value does not change.
                _index = value;
                NotifyOfPropertyChange(() => Index);
            }
        }

        public SnmpUserProfile Profile
        {
            get
            {
                // Casts the stored int back; a number with no named SnmpUserProfile member still
                // comes back as that numeric enum value.
                return (SnmpUserProfile)_profileAttrValue;
            }

            set
            {
                int val = (int)value;

                // Compares as ints so that re-assigning the current profile raises no
                // notification.
                if (val != _profileAttrValue)
                {
                    _profileAttrValue = val;
                    NotifyOfPropertyChange(() => Profile);
                }
            }
        }

        public string LastAccessTime
        {
            get
            {
                return _lastAccessTime;
            }

            set
            {
                // String inequality compares values ordinally and case-sensitively, so only a real
                // text change notifies; null to null counts as unchanged.
                if (value != _lastAccessTime)
                {
                    _lastAccessTime = value;
                    NotifyOfPropertyChange(() => LastAccessTime);
                }
            }
        }

        public string UserName
        {
            get
            {
                return _userName;
            }

            set
            {
                if (value != _userName)
                {
                    _userName = value;
                    NotifyOfPropertyChange(() => UserName);
                }
            }
        }

        public string Password
        {
            get
            {
                return _password;
            }

            set
            {
                if (value != _password)
                {
                    _password = value;
                    NotifyOfPropertyChange(() => Password);
                }
            }
        }

        private int _index;
        private string _userName;
        private string _password;
        /// <summary>
        /// Protected so SnmpUserNew can read and write the raw number; writes through its
        /// ProfileAttrValue notify only that property, not Profile.
        /// </summary>
        protected int _profileAttrValue;
        private string _lastAccessTime;
    }
}
