/*
 * Holds per-device state for configuration pages. It keeps a dictionary of pending SetDataObj
 * entries keyed by MIB key, filled by AddObjectToSetDictionary and drained one at a time by
 * GetObjectToSet. It also exposes bindable flags and address fields, each of which raises a
 * property-change notification on every set. CleanUp empties the pending dictionary, while Dispose
 * only drops the device reference. The constructor must run first, because it creates the
 * dictionary that the other methods use.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxCommonCS;
using Caliburn.Micro;
using static WmuxCommonCS.BLConsts;

namespace PelveTro
{
    public class PageDataHelper : LogoFX.Data.Model, IPageDataHelper, IDisposable
    {
        #region Properties

        private bool _isRadiusAuthenticationActive;

        public bool IsRadiusAuthenticationActive
        {
            get { return _isRadiusAuthenticationActive; }
            set 
            { 
                _isRadiusAuthenticationActive = value;
                NotifyOfPropertyChange(() => IsRadiusAuthenticationActive);
            }
        }

        #endregion 

        #region Members 

        private Dictionary<string, SetDataObj> _setDataObjs;
        /// <summary>
        /// Device passed in at construction; Dispose sets it to null.
        /// </summary>
        protected IDevice _device;

        #endregion

        public bool HasObjectToSet(string mibKey)
        {
            // Returns true only for a key that is still pending; a key already taken by
            // GetObjectToSet is reported as absent.
            return _setDataObjs.Count > 0 && _setDataObjs.ContainsKey(mibKey);
        }

        public PageDataHelper(IDevice device)
        {
            _device = device;
            WifiIpAddress = "0.0.0.0";
            _setDataObjs = new Dictionary<string, SetDataObj>();
        }

        public void AddObjectToSetDictionary(string mibKey, SetDataObj mibToSet)
        {
            // Duplicates are judged by MibName across all stored values, not by key. A second
            // object with the same MibName is logged and dropped, even under a different key.
            if(_setDataObjs.Values.Any(mib => mib.MibName.Equals(mibToSet.MibName)))
            {
                ErrorLogger.AddToLog("MIB {0} already in dictionary, PageDataHelper", mibToSet.MibName);
                return;
            }

            // A repeated key with a different MibName reaches Dictionary.Add, which throws
            // ArgumentException.
            _setDataObjs.Add(mibKey, mibToSet);
        }

        /// <summary>
        /// Take semantics: a found entry is removed before it is returned, so a second call with
        /// the same key returns null.
        /// </summary>
        public SetDataObj GetObjectToSet(string mibKey)
        {
            if (_setDataObjs.ContainsKey(mibKey))
            {
                SetDataObj data = _setDataObjs[mibKey];
                _setDataObjs.Remove(mibKey);
                return data;
            }

            return null;
        }

        bool _isSecureMode;
        public bool IsSecureMode
        {
            get { return _isSecureMode; }
            set 
            { 
                _isSecureMode = value;
                base.NotifyOfPropertyChange(() => IsSecureMode);
            }
        }

        bool _isDhcpRelaySelected;
        public bool IsDhcpRelaySelected
        {
            get { return _isDhcpRelaySelected; }
            set 
            { 
                _isDhcpRelaySelected = value;
                base.NotifyOfPropertyChange(() => IsDhcpRelaySelected);
            }
        }

        bool _isAuthenticator8021X;
        public bool IsAuthenticator8021X
        {
            get { return _isAuthenticator8021X; }
            set 
            { 
                _isAuthenticator8021X = value;
                base.NotifyOfPropertyChange(() => IsAuthenticator8021X);
            }
        }

        bool _isAuthorizaionSelected;
        public bool IsAuthorizaionSelected
        {
            get { return _isAuthorizaionSelected; }
            set 
            { 
                _isAuthorizaionSelected = value;
                base.NotifyOfPropertyChange(() => IsAuthorizaionSelected);
            }
        }

        NasIdentifierConvention _nasIdentifier;
        public NasIdentifierConvention NasIdentifier
        {
            get { return _nasIdentifier; }
            set
            {
                _nasIdentifier = value;
                base.NotifyOfPropertyChange(() => NasIdentifier);
            }
        }
        string _wifiIpAddress;
        public string WifiIpAddress
        {
            get { return _wifiIpAddress; }
            set
            {
                _wifiIpAddress = value;
                base.NotifyOfPropertyChange(() => WifiIpAddress);
            }
        }

        bool _isServiceCategoryFilteringConfigured;
        public bool IsServiceCategoryFilteringConfigured
        {
            get { return _isServiceCategoryFilteringConfigured; }
            set
            {
                _isServiceCategoryFilteringConfigured = value;
                base.NotifyOfPropertyChange(() => IsServiceCategoryFilteringConfigured);
            }
        }
        string _subnetMask;
        public string SubnetMask
        {
            get { return _subnetMask; }
            set
            {
                _subnetMask = value;
                base.NotifyOfPropertyChange(() => SubnetMask);
            }
        }

        string _ipAddress;
        public string IpAddress
        {
            get { return _ipAddress; }
            set
            {
                _ipAddress = value;
                base.NotifyOfPropertyChange(() => IpAddress);
            }
        }

        /// <summary>
        /// Writing this public field directly skips the change notification that the property
        /// setter raises.
        /// </summary>
        public GlobalConsts.SnmpMode _currentSnmpMode;
        public GlobalConsts.SnmpMode CurrentSnmpMode
        {
            get { return _currentSnmpMode; }
            set
            {
                _currentSnmpMode = value;
                NotifyOfPropertyChange(() => CurrentSnmpMode);
            }
        }

        /// <summary>
        /// Derived only from CurrentSnmpMode and true only for Secure. The CurrentSnmpMode setter
        /// raises no notification for this property, so bindings see the new value only when they
        /// read it again.
        /// </summary>
        public bool CurrentSnmpModeSupportHighSecurity
        {
            get
            {
                return CurrentSnmpMode == GlobalConsts.SnmpMode.Secure;
            }
        }
       
        #region Page Cleanup

        /// <summary>
        /// Clears pending set objects but leaves the device and the flag values as they are.
        /// </summary>
        public void CleanUp()
        {
            if (_setDataObjs != null)
            {
                _setDataObjs.Clear();
            }
        }

        public void Dispose()
        {
            // The pending dictionary is not cleared here, so CleanUp is the call that discards
            // pending entries.
            _device = null;
        }

        #endregion
    }

}
