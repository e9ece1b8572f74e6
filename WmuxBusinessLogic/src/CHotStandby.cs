/*
 * Holds a link's hot-standby support flag, mode and status, and turns the mode and status pair
 * into a display string taken from GlobalResource.
 */
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CHotStandby
    {
        /// <summary>
        /// none (-1) is the default for m_mode; each capitalised alias shares the value of its
        /// lower-case name.
        /// </summary>
        public enum eHotStandbyModes
        {
            none = -1,
            primary = 1,
            secondary = 2,
            disabled = 3,
            // 025's names.
            Unknown = none, Primary = primary, Secondary = secondary, Disabled = disabled,
        }

        public enum eHotStandbyStatuses
        {
            none = -1,
            active = 1,
            notActive = 2,
        }

        public enum eHotStandbySupport
        {
            supported = 1,
            notSupported = 2,
        }

        private bool m_supported;

        /// <summary>
        /// Both start at none, so HotStandbyDisplayValue is empty until Mode and Status are set.
        /// </summary>
        private eHotStandbyModes m_mode = eHotStandbyModes.none;
        private eHotStandbyStatuses m_status = eHotStandbyStatuses.none;

        /// <summary>
        /// Read from GlobalResource once per instance, when the object is built, so later resource
        /// changes are not seen by an existing instance.
        /// </summary>
        private readonly string HOT_STANDBY_PRIMARY_LINK_ACTIVE = GlobalResource.opoPrimaryActive;
        private readonly string HOT_STANDBY_PRIMARY_LINK_NOT_ACTIVE = GlobalResource.opoPrimaryNotActive;
        private readonly string HOT_STANDBY_SECONDARY_LINK_ACTIVE = GlobalResource.opoSecondaryActive;
        private readonly string HOT_STANDBY_SECONDARY_LINK_NOT_ACTIVE = GlobalResource.opoSecondaryNotActive;


        public CHotStandby()
        { 
        }

        public bool Supported
        {
            get
            {
                return m_supported;
            }
            set
            {
                m_supported = value;
            }
        }

        public eHotStandbyModes Mode
        {
            get
            {
                return m_mode;
            }
            set
            {
                m_mode = value;
            }
        }

        public eHotStandbyStatuses Status
        {
            get
            {
                return m_status;
            }
            set
            {
                m_status = value;
            }
        }


        /// <summary>
        /// Empty unless the mode is primary or secondary and the status is active or notActive. For
        /// example, primary with active gives the primary-active text, while primary with none, or
        /// a disabled mode, gives an empty string. Supported is not consulted.
        /// </summary>
        public string HotStandbyDisplayValue
        {
            get
            {
                string hotStandbyDisplayValue = string.Empty;

                switch (m_mode)
                {
                    case eHotStandbyModes.primary:
                        if (m_status == eHotStandbyStatuses.active)
                        {
                            hotStandbyDisplayValue = HOT_STANDBY_PRIMARY_LINK_ACTIVE;
                        }
                        else if (m_status == eHotStandbyStatuses.notActive)
                        {
                            hotStandbyDisplayValue = HOT_STANDBY_PRIMARY_LINK_NOT_ACTIVE;
                        }

                        break;

                    case eHotStandbyModes.secondary:

                        if (m_status == eHotStandbyStatuses.active)
                        {
                            hotStandbyDisplayValue = HOT_STANDBY_SECONDARY_LINK_ACTIVE;
                        }
                        else if (m_status == eHotStandbyStatuses.notActive)
                        {
                            hotStandbyDisplayValue = HOT_STANDBY_SECONDARY_LINK_NOT_ACTIVE;
                        }

                        break;

                    default:
                        return hotStandbyDisplayValue;
                }

                return hotStandbyDisplayValue;
            }
        }
    }
}
