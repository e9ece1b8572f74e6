/*
 * Backs a system configuration page with description, object id, site name, location, contact and
 * last power-up strings, each raising change notification. It also limits the CPE name length
 * according to device support for long names, and offers a command that opens a coordinates dialog
 * matched to the data layer. The constructor turns validation off, names the page "System" and
 * builds the CPE names list.
 */
#region using...

using System;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
#endregion using...

namespace PelveTro.Dialogs.ViewModels
{
    internal class SystemConfigBase : PageViewModel
    {
        #region fields
        
        /// <summary>
        /// Protected so derived classes can set the values directly without raising change
        /// notification.
        /// </summary>
        protected string m_description;
        protected string m_objectId;
        protected string m_sysContact;
        protected string m_lastPowerUp;
        protected string m_siteName;
        protected string m_sysLocation;
        
        #endregion fields


        #region properties
        
        public string Description
        {
            get
            {
                return m_description;
            }
            set
            {
                m_description = value;
                NotifyOfPropertyChange(() => Description);
            }
        }

        public string ObjectId
        {
            get
            {
                return m_objectId;
            }
            set
            {
                m_objectId = value;
                NotifyOfPropertyChange(() => ObjectId);
            }
        }

        public string SiteName
        {
            get
            {
                return m_siteName;
            }
            set
            {
                m_siteName = value;
                NotifyOfPropertyChange(() => SiteName);
            }
        }
		
	    /// <summary>
	    /// Name length limits: 30 without long-name support and 60 with it.
	    /// </summary>
	    private const int OLD_MAX_CPE_NAME_LENGTH = 30;
        private const int NEW_MAX_CPE_NAME_LENGTH = 60;

        public  int  MaxCpeNameLength
        {
            get
            {
                if ( m_device.Support.HsuLongNameSupported)
                {
                    return NEW_MAX_CPE_NAME_LENGTH;  
                }
                return OLD_MAX_CPE_NAME_LENGTH;
            }
        }

        public string SysLocation
        {
            get
            {
                return m_sysLocation;
            }
            set
            {
                m_sysLocation = value;
                NotifyOfPropertyChange(() => SysLocation);
            }
        }

        public string SysContact
        {
            get
            {
                return m_sysContact;
            }
            set
            {
                m_sysContact = value;
                NotifyOfPropertyChange(() => SysContact);
            }
        }
			
        public string LastPowerUp
        {
            get
            {
                return m_lastPowerUp;
            }
            set
            {
                m_lastPowerUp = value;
                NotifyOfPropertyChange(() => LastPowerUp);
            }
        }

        /// <summary>
        /// Each read builds both dialog actions but keeps only one, chosen by whether the current
        /// data layer is a PTP layer. GPS is shown as enabled unless the state is EnabledNotSync,
        /// and the command runs only while m_device is non-null.
        /// </summary>
        public ICommand ChangeCoordinatesCommand
        {
            get {
                var newPtp = new Action(() => IoC.Get<IWindowManager>().ShowDialog(
                    new PtpCoordinatesViewModel(m_device, false) { IsGpsEnabled = m_device.GeoInformation.GpsState != GpsStates.EnabledNotSync },
                    null));
                var newStandalone = new Action(() => IoC.Get<IWindowManager>().ShowDialog(
                    new CoordinatesViewModel(m_device, false, null) { IsGpsEnabled = m_device.GeoInformation.GpsState != GpsStates.EnabledNotSync },
                    null));
                var command = (IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer)
                                    ? newPtp
                                    : newStandalone;

                return ActionCommand.When(() => m_device != null).Do(command);
                
            }
        }

        #endregion properties
        
        #region constructor
        
        /// <summary>
        /// Validation is switched off and the page is named before CreateCpeNamesList runs.
        /// </summary>
        public SystemConfigBase(IDevice device)
            : base(device)
        {
            ValidationEnabled = false;
            Name = "System";
            CreateCpeNamesList();
        }
        #endregion
    }
}
