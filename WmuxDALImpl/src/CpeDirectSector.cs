/*
 * Provides the data layer for a direct-sector CPE, extending the base CPE manager with the remote
 * end of the link. Init registers for results under the monitor-only session "-1", and
 * IsMyResponse accepts both that session and the device's own. The overridden update hooks call
 * their base versions, first in most cases but last in UpdateInitValues. They then read mobility
 * settings from Results, or parse remote rate bytes into m_txRxRateRemote, which ClearMonitorData
 * resets. The mobility properties raise change notifications, and HideRssBalanceNotification
 * combines antenna types, mobility type and a runtime setting.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Documents;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using LogoFX.Client.Core;

namespace WmuxDALImpl
{
	public sealed class CpeDirectSector : CCpeManagerDirect, ICpeDirectSector
	{
		// Monitor results come back tagged with this session as well as the device's own (IsMyResponse).
		private const string sSessionIdMonitorOnly = "-1";
		#region ICpeDirectSector

		/// <summary>
		/// Remote bts direct data
		/// </summary>
		private readonly TxRxRatePtP m_txRxRateRemote;		

		/// <summary>
		/// Backing fields for the four mobility properties below; the setters raise notifications,
		/// so assign through the properties.
		/// </summary>
		private WmuxCommonCS.BLConsts.MobilityTypes _mobilityType;
		private WmuxCommonCS.BLConsts.MobilityLevels _mobilityLevel;
		private WmuxCommonCS.BLConsts.MobilityTypes _mobilityTypeInCpe;
		private WmuxCommonCS.BLConsts.MobilityLevels _mobilityLevelInCpe;

		/// <summary>
		/// This is the mobility type that exists in the device. It can not be changed at the UI.
		/// </summary>
		public WmuxCommonCS.BLConsts.MobilityTypes MobilityType
		{
            get
            {
                return _mobilityType;
            }
            internal set
            {
                _mobilityType = value;
                this.OnPropertyChanged(() => MobilityType);
            }
		}

		/// <summary>
		/// This is the mobility level that exists in the device. It can not be changed at the UI.
		/// </summary>
		public WmuxCommonCS.BLConsts.MobilityLevels MobilityLevel
		{
            get
            {
                return _mobilityLevel;
            }
            internal set 
            {
                _mobilityLevel = value;
                this.OnPropertyChanged(() => MobilityLevel);
            }
		}

		/// <summary>
		/// This is the mobility type that exists in the device, but controlled by the UI.
		/// </summary>
		public WmuxCommonCS.BLConsts.MobilityTypes MobilityTypeInCpe
		{
            get
            {
                return _mobilityTypeInCpe;
            }
            internal set 
            {
                if (_mobilityTypeInCpe != value)
                {
                    // SectorId is notified only when the value really changes, so bindings that
                    // depend on mobility type re-read it. MobilityTypeInCpe itself is notified on
                    // every assignment, even an unchanged one.
                    this.OnPropertyChanged(() => SectorId);                    
                }
                _mobilityTypeInCpe = value;
                this.OnPropertyChanged(() => MobilityTypeInCpe);
            }
		}

		/// <summary>
		/// This is the mobility level that exists in the device, but controlled by the UI.
		/// </summary>
		public WmuxCommonCS.BLConsts.MobilityLevels MobilityLevelInCpe
		{
            get
            {
                return _mobilityLevelInCpe;
            }
            internal set
            {
                _mobilityLevelInCpe = value;
                this.OnPropertyChanged(() => MobilityLevelInCpe);
            }
		}

		public int AirRate
		{
			get; internal set;
		}

        protected override bool HideRssBalanceNotification
        {
            get
            {
                // The notification is hidden whenever either the remote or the local antenna is
                // not Integral, whatever the mobility.
                if (m_antennaTypeRemote != WmuxCommonCS.GlobalConsts.eAntennaType.Integral || m_antenna.AntennaType != WmuxCommonCS.GlobalConsts.eAntennaType.Integral)
                {
                    return true;
                }

                //If the mobiliy is of remote
                if (MobilityTypeInCpe == WmuxCommonCS.BLConsts.MobilityTypes.Remote)
                {
                    // IRuntimeSettings is resolved from the IoC container on every read. A Remote
                    // mobility device shows the notification only when the setting is enabled.
                    var enabled = Caliburn.Micro.IoC.Get<IRuntimeSettings>().IsRssBalanceIndicationEnabled;
                    return enabled == false;
                }

                return false;
            }
        }

		public SupportBts SupportBts { get { return m_supportRemote; } }
		public ITxRxRate TxRxRateRemote { get { return m_txRxRateRemote; } }

        /// <summary>
        /// True for the Remote and Hub mobility types; every other value counts as non-mobile.
        /// </summary>
        public bool IsMobilityDevice { get { return MobilityTypeInCpe == BLConsts.MobilityTypes.Remote || MobilityTypeInCpe == BLConsts.MobilityTypes.Hub; } }

		#endregion

		#region Initialization Methods

		public CpeDirectSector(IBLService service)
			: base(service, "0")
		{
			// Marks this instance's MIB device type, set before any Init call.
			_mibDeviceType = MibDeviceTypes.CpeDirectSector;

			m_txRxRateRemote = new TxRxRatePtP();
		}

		public override void Init()
		{
			base.Init();

			// With a proxy, results arrive keyed by the proxy address, so the registration must
			// use that address.
			string ipAddress = m_settings.WithProxy ? m_settings.ProxyIpAddress : m_settings.IpAddress;

			// Runs after base.Init, so base registration comes first; this one adds the
			// monitor-only session.
			m_service.ResultsRegistration(Results, ipAddress, sSessionIdMonitorOnly, DeviceDataUpdated);
		}

		/// <summary>
		/// Indicate if the msg is for this dal.
		/// In this dal, this function return true if sSessionId = realSessionID.
		/// </summary>
		/// <param name="sessionId">mesage session id</param>
		/// <returns>True if the msg is for this dal</returns>
		protected override bool IsMyResponse(string sessionId)
		{
			// The literal "-1" is the same value as sSessionIdMonitorOnly. Equals is called on
			// sessionId, so a null session id would throw.
			return sessionId.Equals(SessionId) ||
				   sessionId.Equals("-1");
		}

		#endregion
		#region Update Methods

		protected override void UpdateInitValues()
        {
			int val;
            // Reads MobilTypeInCpe at index 0 before base.UpdateInitValues runs, so the base sees
            // the updated mobility type. A missing or unreadable entry leaves the property
            // unchanged.
            if (TryExtractIntVal(Results, MibAttributes.MobilTypeInCpe + "0", out val))
            {
                MobilityTypeInCpe = (WmuxCommonCS.BLConsts.MobilityTypes)val;
            }

			base.UpdateInitValues();
		}

        protected override void UpdateSiteConfigValues()
        {
            base.UpdateSiteConfigValues();
            string key = MibAttributes.MobilTypeInCpe + "0";
            if (Results.ContainsKey(key))
            {
                // Unlike the init path this uses int.Parse, which throws on a non-numeric value.
                // An absent key simply skips the update.
                MobilityTypeInCpe = (WmuxCommonCS.BLConsts.MobilityTypes)int.Parse(Results[key].Value);
            }

            key = MibAttributes.MobilLevelInCpe + "0";
            if (Results.ContainsKey(key))
            {
                MobilityLevelInCpe = (WmuxCommonCS.BLConsts.MobilityLevels)int.Parse(Results[key].Value);
            }
        }

		protected override void UpdateRxTxValues(byte[] resValues)
		{
			base.UpdateRxTxValues(resValues);
			CTxRxRate d;
			// Both ends must support a feature for its layout to be used, and Lan2 is checked
			// first so it wins over asymmetric. Lan2 reads the combined rate at offset 30, Lan1 at
			// 63 and Lan2 at 79. Asymmetric reads both combined and Lan1 from offset 30. Any other
			// case falls back to CalculateTrafficCounters.
			if (Support.Lan2Supported && m_supportRemote.Lan2Supported)
			{
				d = Helpers.BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                    {
                        new EthPortRates {ParseIndex = 30,Port = EthPorts.Both},
                        new EthPortRates { ParseIndex = 63, Port = EthPorts.Lan1 },
                        new EthPortRates { ParseIndex = 79, Port = EthPorts.Lan2 }
                    }, resValues);
			}
			else if (Support.AsymmetricSupported && m_supportRemote.AsymmetricSupported)
			{
				d = Helpers.BtsSnmpParseHelper.ParseRxTxValues(new List<EthPortRates>
                    {
                        new EthPortRates {ParseIndex = 30, Port = EthPorts.Both},
                        new EthPortRates {ParseIndex = 30, Port = EthPorts.Lan1}
                    }, resValues);
			}
			else
			{
				d = Helpers.BtsSnmpParseHelper.CalculateTrafficCounters(resValues);
			}
			// Only the remote rate object is updated here; the local rates are handled by the base
			// call above.
			m_txRxRateRemote.UpdateData(d);
		}

		protected override void UpdateRateValues(byte[] resValues)
		{
			base.UpdateRateValues(resValues);

			// Needs indexes 59 and 60. Each byte becomes two hex digits, concatenated high byte
			// first and parsed in base 16. For example, 0x01 and 0x2C give "012c", which is 300.
			if (resValues.Length > 60)
			{
				var s = string.Format("{0:x2}",
				                      Convert.ToUInt32(resValues[59].ToString(CultureInfo.InvariantCulture)));
				s += string.Format("{0:x2}",
				                   Convert.ToUInt32(resValues[60].ToString(CultureInfo.InvariantCulture)));
				m_txRxRateRemote.RateIndex = Convert.ToInt32(s, 16);
			}
			// Needs indexes 61 and 62. Byte 61 becomes CurrentCbwInd unchanged, since its
			// two-digit hex round trip yields the byte's value. IsSgi is true only when byte 62 is
			// exactly 1, so 2 gives false.
			if (resValues.Length > 62)
			{
				var s = string.Format("{0:x2}",
				                      Convert.ToUInt32(resValues[61].ToString(CultureInfo.InvariantCulture)));
				m_txRxRateRemote.CurrentCbwInd = Convert.ToInt32(s, 16);
				s = string.Format("{0:x2}",
				                  Convert.ToUInt32(resValues[62].ToString(CultureInfo.InvariantCulture)));

				m_txRxRateRemote.IsSgi = (Convert.ToInt32(s, 16) == 1);
			}
		}

		protected override void ClearMonitorData()
		{
			base.ClearMonitorData();
			// Clears the remote rates as well, so stale remote values do not outlive the base
			// monitor data.
			m_txRxRateRemote.Clear();
		}
		#endregion
		///Members implementation of <see cref="IDeviceBase"/>
		string IDeviceBase.SessionId { get { return base.SessionId; } }
		/// <summary>
		/// These explicit IDeviceBase members forward straight to the inherited base members.
		/// </summary>
		string WmuxDALIntefaces.IDeviceBase.Location { get { return base.Location; } }
		bool WmuxDALIntefaces.IDeviceBase.HasDataToSet { get { return base.HasDataToSet; } }
#pragma warning disable 618
		/// <summary>
		/// Warning 618 (use of an obsolete member) is suppressed only around this forwarding call
		/// to base.GetDataRequest.
		/// </summary>
		void WmuxDALIntefaces.IDeviceBase.GetDataRequest(BLConsts.eMPBLInterrupts interrupt, LogoFX.Async.ResultCallback<IUIResponse> callback, int mibIndex)
		{
			base.GetDataRequest(interrupt, callback, mibIndex);
		}
#pragma warning restore 618

		void WmuxDALIntefaces.IDeviceBase.SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, LogoFX.Async.ResultCallback<IUIResponse> callback)
		{
			base.SetHexDataRequest(type, variable, index, bytesString, callback);
		}
		void WmuxDALIntefaces.IDeviceBase.InsertAttributeData(string mibName, object mibValue, int mibIndex, int insertIndex)
		{
			base.InsertAttributeData(mibName, mibValue, mibIndex, insertIndex);
		}
	}
}
