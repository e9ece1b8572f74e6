/*
 * Extends SnmpUser so the same raw profile number can be read under either SnmpUserProfile or
 * SnmpUserProfileNew, chosen by IsNewVersion. ProfileAttrStringValue computes its text on every
 * read and stores nothing; its setter only raises a notification so bound views read it again.
 * GetProfileIntValueFromString goes the other way, from a name to a SnmpUserProfileNew number,
 * folding old names onto new profiles.
 */
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public class SnmpUserNew : SnmpUser, ISnmpUser2
    {
        public const string ADMIN_PROFILE = "Admin";
        public const string OBSERVER_PROFILE = "Observer";
        public const string INSTALLER_PROFILE = "Installer";
        public const string OPERATOR_PROFILE = "Operator";

        private string _profileAttrStringValue;

        /// <summary>
        /// Shares _profileAttrValue with the inherited Profile property; a change here notifies
        /// ProfileAttrValue only, so listeners on Profile or ProfileAttrStringValue are not told.
        /// </summary>
        public int ProfileAttrValue
        {
            get
            {
                return _profileAttrValue;
            }
            set
            {
                if (value != _profileAttrValue)
                {
                    _profileAttrValue = value;
                    NotifyOfPropertyChange(() => ProfileAttrValue);
                }
            }
        }

        public string ProfileAttrStringValue
        {
            get
            {
                // The same stored number can yield different text depending on IsNewVersion,
                // because each branch casts it to a different enum.
                return (!IsNewVersion) ? GetStringValueOldVersion() : GetStringValueNewVersion();
            }
            set
            {
                // The assigned value is ignored; the setter exists only to trigger a refresh of
                // the computed text.
                NotifyOfPropertyChange(() => ProfileAttrStringValue);
            }
        }

        /// <summary>
        /// Plain auto-property: changing it raises no notification, so a view showing
        /// ProfileAttrStringValue keeps the old text until something else notifies.
        /// </summary>
        public bool IsNewVersion  { get; set; }
               
        public static int GetProfileIntValueFromString(string profileStringValue)
        {
            // Any name not listed below returns 0; a null argument throws on ToLower.
            int profileIntValue = 0;

            switch (profileStringValue.ToLower())
            {
                case "admin":
                    profileIntValue = (int)SnmpUserProfileNew.Admin;
                    break;
                case "operator":
                    profileIntValue = (int)SnmpUserProfileNew.Operator;
                    break;
                case "installer":
                    profileIntValue = (int)SnmpUserProfileNew.Installer;
                    break;
                case "observer":
                    profileIntValue = (int)SnmpUserProfileNew.Observer;
                    break;
                // Old-style names map onto new profiles: "Read Write" lowercases to "read write"
                // and becomes Admin, and "Read Only" becomes Observer.
                case "read write":
                    profileIntValue = (int)SnmpUserProfileNew.Admin;
                    break;
                case "read only":
                    profileIntValue = (int)SnmpUserProfileNew.Observer;
                    break;
                case "disabled":
                    profileIntValue = (int)SnmpUserProfileNew.Disabled;
                    break;
            }

            return profileIntValue;

        }

        private string GetStringValueOldVersion()
        {
            // Numbers without a matching old profile fall to the default and give an empty string.
            switch ((SnmpUserProfile)_profileAttrValue)
            {
                case SnmpUserProfile.Read_Write:
                    return READWRITE_PROFILE;
                case SnmpUserProfile.Read_Only:
                    return READONLY_PROFILE;
                case SnmpUserProfile.Disabled:
                    return DISABLED_PROFILE;
                default:
                    return string.Empty;
            }
        }

        private string GetStringValueNewVersion()
        {
            // As with the old enum, an unmatched number gives an empty string rather than
            // throwing.
            switch ((SnmpUserProfileNew)_profileAttrValue)
            {
                case SnmpUserProfileNew.Observer:                    
                    return OBSERVER_PROFILE;
                case SnmpUserProfileNew.Admin:
                    return ADMIN_PROFILE;
                case SnmpUserProfileNew.Installer:
                    return INSTALLER_PROFILE;
                case SnmpUserProfileNew.Operator:                    
                    return OPERATOR_PROFILE;
                case SnmpUserProfileNew.Disabled:
                    return DISABLED_PROFILE;
                default:
                    return string.Empty;
            }
        }
    }
}
