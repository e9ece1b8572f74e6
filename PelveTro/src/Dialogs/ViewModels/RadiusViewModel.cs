/*
 * Backs a RADIUS settings page. It loads stored values into editable properties, compares them
 * with those stored values to decide whether the page is dirty or in error, and writes only the
 * changed attributes to the device. The InitialValues setter must run first, because
 * InitPageFields and every dirty and error check read _initialValues. SharedDataHelper carries the
 * NAS identifier convention and the authorization choice between pages, so the NasIdentifier
 * getter can take a value chosen elsewhere. Two RadiusServersPresenterViewModel instances hold the
 * authentication and accounting server lists, and UpdateRadiusServersIfNeed reloads them on
 * activation when the device's sector list no longer matches.
 */
using System.Collections.Generic;
using System.Linq;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels.ServiceCategory;
using BraveRo;
using Caliburn.Micro;
using System.Linq.Expressions;
using System.Windows.Input;
using static WmuxCommonCS.GlobalConsts;

namespace PelveTro.Dialogs.ViewModels
{
	public class RadiusViewModel : PageViewModel
	{
		/// <summary>
		/// Masked value shown in place of the real password; any other Password value counts as a
		/// newly typed password to validate and send.
		/// </summary>
		private const string INIT_PASSWORD = "********";
		/// <summary>
		/// Minimum length passed to UIMethods.PasswordValidation for a newly typed password.
		/// </summary>
		private const int MIN_PASS_LENTH = 6;

		/// <summary>
		/// False while InitPageFields or UpdateInitialValues assign fields, so the Password setter
		/// keeps the mask's '*' characters; true otherwise.
		/// </summary>
		private bool _isInitialized;
		private bool _authorizationEnabled;
		private bool _installConfirmRequired;
		private string _userName;
		private string _password;
		/// <summary>
		/// Snapshot of the last loaded or saved values; every dirty and error check compares the
		/// properties against it.
		/// </summary>
		private IRadius _initialValues;
		public NasIdentifierConvention _nasIdentifier;
		private readonly IList<string> _nasIdentifierList;
		private bool _radiusHsuAccountingMode;

		public RadiusServersPresenterViewModel RadiusServersComponent { get; private set; }
		public RadiusServersPresenterViewModel RadiusAccountingServersComponent { get; private set; }

		#region Commands

		public ICommand ShowServiceCategoriesCommand
		{
			get { return new ActionCommand(ShowServiceConfigurationsDialog); }
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets and sets the Radius Username.
		/// </summary>
		public string UserName
		{
			get { return _userName; }

			set
			{
				_userName = value;
				NotifyOfPropertyChange(() => UserName);
			}
		}

		/// <summary>
		/// Gets and sets the Radius Password.
		/// </summary>
		public string Password
		{
			get { return _password; }

			set
			{
				_password = value;

				// remove '*' char from password
				if (_isInitialized)
				{
					// Once initialized, every '*' is stripped from user input, so the mask can
					// only be set by code; for example typing "ab*cdef" stores "abcdef".
					_password = _password.Replace("*", "");
				}
				NotifyOfPropertyChange(() => Password);
			}
		}

		public bool AuthorizationEnabled
		{
			get { return _authorizationEnabled; }

			set
			{
				_authorizationEnabled = value;

				// Turning authorization off also turns accounting mode off, which clears the
				// accounting servers' error flag in that setter.
				if (!_authorizationEnabled)
				{
					RadiusHsuAccountingMode = false;
				}

				// Published so other pages see the choice; the warning property depends on
				// AuthorizationEnabled, so it is re-announced too.
				SharedDataHelper.IsAuthorizaionSelected = _authorizationEnabled;
				NotifyOfPropertyChange(() => AuthorizationEnabled);
				NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
			}
		}

		public bool IsNasIdentifierChangeWarningNeeded
		{
			get
			{
                // True only when authorization is on, the device is an IBts whose support reports
                // NAS identifier support, and the shared state shows an 802.1X authenticator or
                // active RADIUS authentication.
                return AuthorizationEnabled && m_device is IBts &&
                    ((ISupportBts)m_device.Support).NasIdetifierSupported &&
                    (SharedDataHelper.IsAuthenticator8021X || SharedDataHelper.IsRadiusAuthenticationActive);
			}

			// dummy method to force update
			set
			{
				NotifyOfPropertyChange(() => IsNasIdentifierChangeWarningNeeded);
			}

		}

		public bool IsNasConventionIdentifierVisible
		{
			get 
			{ 
				return m_device is IBts && 
					((ISupportBts)m_device.Support).NasIdetifierSupported;
			}
		}

		public bool InstallConfirmRequired
		{
			get { return _installConfirmRequired; }

			set
			{
				_installConfirmRequired = value;
				NotifyOfPropertyChange(() => InstallConfirmRequired);
			}
		}
		
		/// <summary>
		/// Gets and sets the RadiusHsuAccountingMode.
		/// </summary>
		public bool RadiusHsuAccountingMode
		{
			get { return _radiusHsuAccountingMode; }

			set
			{
				_radiusHsuAccountingMode = value;
				NotifyOfPropertyChange(() => RadiusHsuAccountingMode);

				// Enabling accounting mode re-runs the accounting servers' configuration check;
				// disabling it clears their error flag so no earlier error remains.
				if (_radiusHsuAccountingMode)
				{
					RadiusAccountingServersComponent.IsConfigError();
				}
				else
				{
					RadiusAccountingServersComponent.IsErrorOnServerConfig = false;
				}
			}
		}
		
		/// <summary>
		///  Is Radius accounting supported
		/// </summary>
		public bool IsAccountingSupported { 
			get 
			{ 
				return m_device is IBts &&
					((ISupportBts)m_device.Support).RadiusAccountingSupported;
			}
		}

        public bool EnhancedAccountingControlsVisible
        {
            get
            {
                return m_device.Support.EnhancedRadiusAuthorizationSupported;
            }
        }

        public BLConsts.NasIdentifierConvention NasIdentifier
        {
            get
            {
                // when NasId is set on sector connect page
                if (SharedDataHelper.NasIdentifier != NasIdentifierConvention.None && _nasIdentifier != SharedDataHelper.NasIdentifier)
                {
                    // A convention chosen on another page overrides the local one, and the
                    // snapshot is aligned too; for example a shared Location while the local value
                    // differs leaves both at Location, so FindDirtyAttributes sees no change.
                    _nasIdentifier = SharedDataHelper.NasIdentifier;
                    // update initial
                    if (_initialValues != null)
                        _initialValues.NasIdentifier = SharedDataHelper.NasIdentifier;
                }

                return _nasIdentifier;
            }

            set
            {
                _nasIdentifier = value;
                // update SharedDataHelper when NasId is changed 
                SharedDataHelper.NasIdentifier = _nasIdentifier;
                NotifyOfPropertyChange(() => NasIdentifier);

            }
        }

		#endregion Properties

		public override void OnActivate()
		{
			base.OnActivate();
			// Reloads the server lists when the device's sector servers differ from the loaded
			// ones.
			UpdateRadiusServersIfNeed();
		}    

		#region PageViewModel Implemented

		internal override bool IsPageDirty
		{
			// Called without isSetRequired, so nothing is sent, but changed authorization and
			// accounting modes are still copied into the sector's Radius model.
			get { return FindDirtyAttributes(); }
		}

		internal override bool IsErrorOnPage
		{
			get
			{
				// With authorization disabled the page never reports an error, whatever the field
				// contents.
				if (AuthorizationEnabled == false)
				{
					return false;
				}

				string errDescription;

				if(!UIMethods.UserNameValidation(UserName, out errDescription))
					return true;

                // The mask means the password was not retyped, so only a new password is
                // validated.
                if (!Password.Equals(INIT_PASSWORD) && !UIMethods.PasswordValidation(Password, out errDescription, MIN_PASS_LENTH))
                    return true;

				// If the initial authorization selection was disabled then there is no need to check the
				// radius servers configuration, as they are disabled.
				// Only if there is a change from disable to enable then the servers configuration
				// should be checked
				if (AuthorizationEnabled && AuthorizationEnabled != _initialValues.AuthorizationEnabled)
				{
					bool isAuthenticationServersHaveError = RadiusServersComponent.IsConfigError();
					bool isAccountingServersHaveError;

					// Accounting servers are checked only while accounting mode is on.
					if (RadiusHsuAccountingMode)
					{
						isAccountingServersHaveError = RadiusAccountingServersComponent.IsConfigError();
					}
					else
					{
						isAccountingServersHaveError = false;
					}

					return isAuthenticationServersHaveError || isAccountingServersHaveError;
				}

				return false;
			}
		}

		internal override bool ValidationEnabled
		{
			get { return m_beginValidation; }

			set
			{
				// Re-announcing UserName and Password makes bound views query the indexer again,
				// which now returns messages instead of empty strings.
				m_beginValidation = value;

				NotifyOfPropertyChange(() => UserName);
				NotifyOfPropertyChange(() => Password);
			}
		}

		internal override Dictionary<eConfigPages, IModel> InitialValues
		{
			set
			{
				IRadius initData;

				// A missing RADIUS_SETUP entry, or one that is not an IRadius, leaves the page
				// unchanged.
				if (value.ContainsKey(eConfigPages.RADIUS_SETUP) == false ||
					((initData = value[eConfigPages.RADIUS_SETUP] as IRadius) == null))
				{
					return;
				}

				// The snapshot must be stored before InitPageFields, which reads every field from
				// it.
				_initialValues = initData;
				InitPageFields();
			}
		}

		#endregion

		public RadiusViewModel(IDevice device) : base(device)
		{
			Name = GlobalResource.RadiusTitle;
			_nasIdentifierList = new List<string> { GlobalResource.NasIdentifierDeviceName, GlobalResource.NasIdentifierDeviceLocation };            

			// init page name objects
            List<IRadiusServer> authenticationServers = null;
            List<IRadiusServer> accountingServers = null;

            // Use radius objects from IBtsSector, because server's order(1,2,3) is relevant there.
            if (device is IBtsSector)
            {
                // Only a sector device supplies server lists; for any other device both components
                // get null lists.
                authenticationServers = ((IBtsSector)device).Radius.Servers;
                accountingServers = ((IBtsSector)device).Radius.AccountingServers;
            }

            RadiusServersComponent = new RadiusServersPresenterViewModel(
            	device, RadiusServerType.Authentication, authenticationServers); 
            RadiusAccountingServersComponent = new RadiusServersPresenterViewModel(
            	device, RadiusServerType.Accounting, accountingServers); 
		}

		protected override void InitPageFields()
		{
			// Cleared so that assigning the mask to Password keeps it intact; set again at the
			// end.
			_isInitialized = false;
			UserName = _initialValues.UserName ?? string.Empty;
			Password = INIT_PASSWORD;
			AuthorizationEnabled = _initialValues.AuthorizationEnabled;
			InstallConfirmRequired = _initialValues.IsInstallConfirmationRequired;
			RadiusHsuAccountingMode = _initialValues.IsRadiusHsuAccountingMode;

			// A None shared convention means no other page chose one, so the stored value is used
			// and published; otherwise the shared choice wins.
			if (SharedDataHelper.NasIdentifier == NasIdentifierConvention.None)
			{
				NasIdentifier = _initialValues.NasIdentifier;
				SharedDataHelper.NasIdentifier = NasIdentifier;
			}
			else
				NasIdentifier = SharedDataHelper.NasIdentifier;

			// True when any service category has DHCP filtering other than None, except the pair
			// DHCP AllowDhcp with PPPoE AllowDhcp; for example one category with DHCP AllowDhcp
			// and any other PPPoE filtering makes it true. Model is cast to IBtsSector here.
			SharedDataHelper.IsServiceCategoryFilteringConfigured = !((IBtsSector)Model).HsuCategories.ServiceCategories.All(
				a =>
					a.DhcpFiltering == DhcpPpoeFiltering.None ||
					(a.DhcpFiltering == DhcpPpoeFiltering.AllowDhcp && PpoeFiltering.AllowDhcp == a.PppoeFiltering));
			
			// Cleared before reloading so repeated initialization does not duplicate servers.
			RadiusServersComponent.Servers.Clear();
			RadiusServersComponent.AddServers(_initialValues.Servers);                

			if (EnhancedAccountingControlsVisible) // Device is BHS
			{
				RadiusAccountingServersComponent.Servers.Clear();
				RadiusAccountingServersComponent.AddServers(_initialValues.AccountingServers);
			}

			_isInitialized = true;
		}

		// in case of error while using the device Resync,
		//    insert back last radius servers configured
		private void UpdateRadiusServersIfNeed()
		{
			bool isResyncHaveBeenDone = false;
			var btsFromConnect = Device as IBtsSector;
			if (btsFromConnect != null)
			{
				// Compares the device's servers with the stored ones position by position; the
				// first mismatch means the device list changed.
				for (int x = 0; x < btsFromConnect.Radius.Servers.Count; x++)
				{
					if (false == SameServerValues(btsFromConnect.Radius.Servers[x],
					                              _initialValues.Servers[x]))
					{
						isResyncHaveBeenDone = true;
						break;
					}
				}

				// Restore servers
				if (isResyncHaveBeenDone)
				{
					// The stored list is replaced with the device's servers and the page is
					// reinitialized, which also resets unsaved edits in the other fields.
					_initialValues.Servers.Clear();
					_initialValues.Servers.AddRange(btsFromConnect.Radius.Servers);

					// Refresh radius page
					InitPageFields();
				}
			}
		}

		#region Private Implementation

		/// <summary>
		/// True when the six listed fields are equal; other members are not compared.
		/// </summary>
		private static bool SameServerValues(IRadiusServer radiusServer1, IRadiusServer radiusServer2)
		{
			return radiusServer1.ServerType == radiusServer2.ServerType &&
				   radiusServer1.Ip == radiusServer2.Ip &&
				   radiusServer1.Port == radiusServer2.Port &&
				   radiusServer1.Retries == radiusServer2.Retries &&
				   radiusServer1.Timeout == radiusServer2.Timeout &&
				   radiusServer1.Secret == radiusServer2.Secret;
		}

		private bool FindDirtyAttributes(bool isSetRequired = false)
		{
			// Reset on each call so the result reflects only the current comparison.
			m_isPageDirty = false;

			// Authorization is sent as 2 when enabled and 1 when disabled; the sector's Radius
			// model is updated even when nothing is sent.
			if (AuthorizationEnabled != _initialValues.AuthorizationEnabled)
			{
				if (isSetRequired)
					m_device.SetAttributeData((MibAttributes.RadiusAuthorizationMode),
						(AuthorizationEnabled ? 2 : 1), 0);
				((IBtsSector)m_device).Radius.AuthorizationEnabled = AuthorizationEnabled;
				m_isPageDirty = true;
			}


			// Uses the same 2/1 encoding as authorization.
			if (RadiusHsuAccountingMode != _initialValues.IsRadiusHsuAccountingMode)
			{
				if (isSetRequired)
					m_device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuAccountingMode,
						(RadiusHsuAccountingMode ? 2 : 1), 0);
				((IBtsSector)m_device).Radius.IsRadiusHsuAccountingMode = RadiusHsuAccountingMode;
				m_isPageDirty = true;
			}

			if (!UserName.Equals(_initialValues.UserName))
			{
				if (isSetRequired)
					m_device.SetAttributeData(MibAttributes.RadiusUserName, UserName, 0);

				m_isPageDirty = true;
			}
		
			// Here the encoding is reversed: required is sent as 1, not required as 2.
			if(InstallConfirmRequired!= _initialValues.IsInstallConfirmationRequired)
			{
				if (isSetRequired)
					m_device.SetAttributeData(MibAttributes.HbsInstallationConfirmationRequired,
 						(InstallConfirmRequired ? 1 : 2), 0);
				
				m_isPageDirty = true;
			}

			// Location is sent as 1 and any other convention as 2; under an 802.1X authenticator
			// UpdateIsResyncIfNeed also runs, but only on the send path.
			if (NasIdentifier != _initialValues.NasIdentifier)
			{
				if (isSetRequired)
				{
					m_device.SetAttributeData(MibAttributes.HbsServiceRadiusHsuNasIdentifierConvention,
						  (NasIdentifier == NasIdentifierConvention.Location
						  ? 1
						  : 2), 0);

                    if (SharedDataHelper.IsAuthenticator8021X)
                    {
                        UpdateIsResyncIfNeed();
                    }
				}

				m_isPageDirty = true;
			}

            // Any value other than the mask, including an empty one, is treated as a new password.
            if (!Password.Equals(INIT_PASSWORD))
            {
                if (isSetRequired)
                    m_device.SetAttributeData(MibAttributes.RadiusPassword, Password, 0);

                m_isPageDirty = true;
            }

			return m_isPageDirty;
		}

        internal override void CreateWarningMessage()
        {
            // Uses the same condition as the send path in FindDirtyAttributes, so
            // UpdateIsResyncIfNeed can run before saving.
            if (NasIdentifier != _initialValues.NasIdentifier)
            {
                if (SharedDataHelper.IsAuthenticator8021X)
                {
                    UpdateIsResyncIfNeed();
                }
            }
        }
        
		internal override void UpdateInitialValues()
		{
			// Cleared so the Password mask keeps its '*' characters; afterwards the page matches
			// the snapshot and is no longer dirty. Server lists are not copied here.
			_isInitialized = false;

			_initialValues.UserName = UserName;
			Password = INIT_PASSWORD;
			_initialValues.AuthorizationEnabled = AuthorizationEnabled;
			_initialValues.IsInstallConfirmationRequired = InstallConfirmRequired;
			_initialValues.IsRadiusHsuAccountingMode = RadiusHsuAccountingMode;

			_initialValues.NasIdentifier = NasIdentifier;
			SharedDataHelper.NasIdentifier = NasIdentifier;
			SharedDataHelper.IsAuthorizaionSelected = AuthorizationEnabled;

			_isInitialized = true;
		}

		internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
		{
			// When nothing is dirty, no request is made and callback is not called.
			if (FindDirtyAttributes(true))
			{
				m_device.SetDataRequest(eMPBLInterrupts.None,
					(AsyncResponceEventArgs<IUIResponse> response) =>
					{
						// The snapshot is updated only when the device accepted the values, so a
						// failed save leaves the page dirty.
						if (response != null && response.Error == null)
						{
							UpdateInitialValues();
						}

						callback(response);
					});
			}
		}

		private void ShowServiceConfigurationsDialog()
		{
			// A residential HBS operation type selects the residential dialog; every other type
			// uses the standard one, which also receives SharedDataHelper.
			ServiceCategoriesViewModel scViewModel =
				IoC.Get<IDataAccess>().Sector.Bts.HbsType == HbsOperationType.Residential
					? (ServiceCategoriesViewModel) new ResidentialServiceCategoriesViewModel(this)
					: new ServiceCategoriesViewModel(this, SharedDataHelper);

			IoC.Get<IWindowManager>().ShowDialog(scViewModel);
		}

		#endregion Private Implementation

        #region Error Handling

        public override string this[string columnName]
        {
            get
            {
                // Until validation is enabled, every field reports no error.
                if (ValidationEnabled == false)
                {
                    return string.Empty;
                }

                m_isErrorOnPage = false;
                string ans = string.Empty;

                switch (columnName)
                {
                    case "UserName":
                        UIMethods.UserNameValidation(UserName, out ans);
                        break;
                    case "Password":
                        // An unchanged mask is not validated; a failing new password returns its
                        // message, otherwise the result is empty.
                        if (!Password.Equals(INIT_PASSWORD) && !UIMethods.PasswordValidation(Password, out ans, MIN_PASS_LENTH))
                            return ans;
                        ans = string.Empty;
                        break;
                }
                return ans;
            }
        }

        #endregion
        /// <summary>
        /// Two entries in order: device name, then device location.
        /// </summary>
        public IList<string> NasIdentifierList
		{
			get { return _nasIdentifierList; }
		}
    }
}
