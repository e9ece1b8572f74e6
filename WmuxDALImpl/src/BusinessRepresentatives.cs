/*
 * Model objects for the data-access layer that raise change notifications or carry data-contract
 * names for serialization. TimeSlot and TimeSlotR share one IThroughput and turn its upload and
 * download figures into per-slot values capped by its capacity limit. They re-raise Upload and
 * Download when the throughput object reports a change. MultipleAlertsManager collects alerts
 * keyed by id and maps node enums to localized names through a static table. GetAlerts then folds
 * the collected alerts into one confirmation message.
 */
using LogoFX.Data;
using System;
using System.CodeDom.Compiler;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Text;
using System.Windows.Media;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Math = System.Math;

namespace WmuxDALImpl
{
	/// <summary>
	/// Rate model that adds a rate index, a bandwidth index and an SGI flag to CTxRxRate; each
	/// setter raises PropertyChanged even when the value is unchanged.
	/// </summary>
	public class TxRxRatePtP : CTxRxRate, ITxRxRateExtended
	{
		private int _rateIndex;
		/// <summary>
		/// Starts at -1 rather than 0, so a new instance reports no bandwidth index chosen.
		/// </summary>
		private int _currentCbwInd = -1;
		private bool _isSgi;
		
		public int RateIndex
		{
			get
			{
				return _rateIndex;
			}
			set
			{
				_rateIndex = value;
				OnPropertyChanged(() => RateIndex);
			}
		}

		public int CurrentCbwInd 
		{
			get
			{
				return _currentCbwInd;
			}
			set
			{
				_currentCbwInd = value;
				OnPropertyChanged(() => CurrentCbwInd);
			}
		}

		public bool IsSgi
		{
			get
			{
				return _isSgi;
			}
			set
			{
				_isSgi = value;
				OnPropertyChanged(() => IsSgi);
			}
		}

		/// <summary>
		/// Resets RateIndex to 0 after the base state; CurrentCbwInd and IsSgi keep their values.
		/// </summary>
		public override void Clear()
		{
			base.Clear();
			RateIndex = 0;
		}

	}

	/// <summary>
	/// Contract name and empty namespace fix the serialized form, so renaming the class or
	/// properties does not change stored data.
	/// </summary>
	[DataContract(Name = "PortConnections", Namespace = "")]
	internal class PortConnections : IPortConnections
	{
		/// <summary>
		/// Static, so every PortConnections instance shares this one dictionary.
		/// </summary>
		internal static Dictionary<Int32, String> SInfoList = new Dictionary<Int32, String>();

		[DataMember]
		public String Name
		{
			get;
			private set;
		}

		[DataMember]
		public Int32 Index
		{
			get;
			private set;
		}

		[DataMember]
		public IList<Boolean> Connections
		{
			get;
			set;
		}

		[DataMember]
		public IList<Boolean> WholeConnections
		{
			get;
			internal set;
		}

		public PortConnections(String name, Int32 index, IList<Boolean> connections)
		{
			Name = name;
			Index = index;
			Connections = connections;
		}

		/// <summary>
		/// The Connections and WholeConnections lists are copied with ToList, so editing the
		/// clone's flags leaves this instance untouched. WholeConnections must be set before
		/// cloning, because ToList needs a non-null source.
		/// </summary>
		public IPortConnections Clone()
		{
			return new PortConnections(Name, Index, Connections.ToList())
			{
				ReadOnlyConnection = ReadOnlyConnection,
				WholeConnections = WholeConnections.ToList()
			};
		}

		[DataMember]
		public Int32 ReadOnlyConnection
		{
			get;
			internal set;
		}
	}

	/// <summary>
	/// One time slot whose throughput values follow the shared IThroughput; the enabled flags are
	/// fixed at construction.
	/// </summary>
	public class TimeSlot : Model, ITimeSlot, IDisposable
	{
		protected readonly IThroughput m_thput;
		protected readonly Int32 m_index;
		private readonly Boolean m_isEnabled;
		private readonly Boolean m_isEnabledUL;

		public TimeSlot(Int32 index, Boolean isEnabled, Boolean isEnabledUL, IThroughput thput)
		{
			m_index = index;
			m_isEnabled = isEnabled;
			m_isEnabledUL = isEnabledUL;
			m_thput = thput;
			// Subscribing here means the throughput object holds a reference to this slot until
			// Dispose detaches the handler.
			m_thput.PropertyChanged += ThputPropertyChanged;
		}

		~TimeSlot()
		{
			Dispose();
		}

		/// <summary>
		/// Property names are matched as literal strings, so renaming ULThroughput or DLThroughput
		/// on the throughput type silently stops these notifications.
		/// </summary>
		private void ThputPropertyChanged(object sender, PropertyChangedEventArgs e)
		{
			if (e.PropertyName == "ULThroughput")
			{
				OnPropertyChanged<Double>(() => Upload);
			}
			else if (e.PropertyName == "DLThroughput")
			{
				OnPropertyChanged<Double>(() => Download);
			}
		}

		public Int32 Index
		{
			get { return m_index; }
		}

		public virtual Double Upload
		{
			get
			{
				// A negative throughput is passed on as the sentinel -1, not scaled.
				if (m_thput.ULThroughput < 0)
				{
					return -1;
				}
				// The throughput is scaled by the slot index and capped by CapacityLimit/1000,
				// rounded to one decimal. For example, ULThroughput 2.5 with index 4 gives 10, and
				// CapacityLimit 8345 gives a cap of 8.3, so the result is 8.3.
				return Math.Min(m_thput.ULThroughput * m_index, Math.Round(m_thput.CapacityLimit/1000.0, 1));
			}
		}

		public virtual Double Download
		{
			get
			{
				if (m_thput.DLThroughput < 0)
				{
					return -1;
				}
                return Math.Min(m_thput.DLThroughput * m_index, Math.Round(m_thput.CapacityLimit / 1000.0, 1));
			}
		}

		public Boolean IsEnabled
		{
			get { return m_isEnabled; }
		}

		public Boolean IsEnabledUL
		{
			get { return m_isEnabledUL; }
		}

		public void Dispose()
		{
			if (m_thput != null)
				m_thput.PropertyChanged -= ThputPropertyChanged;
		}
	}
	/// <summary>
	/// Variant that rescales a throughput measured at the current slot count to this slot's index.
	/// </summary>
	public class TimeSlotR : TimeSlot
	{
		private readonly Int32 m_currentIndex;
		private readonly Int32 m_currentIndexUL;
		
		public TimeSlotR(Int32 index, Boolean isEnabled, Boolean isEnabledUL, IThroughput thput, Int32 currentIndex, Int32 currentIndexUL)
			: base(index, isEnabled, isEnabledUL, thput)
		{
			m_currentIndex = currentIndex;
			m_currentIndexUL = currentIndexUL;
		}

		public override Double Upload
		{
			get
			{
				// Throughput per current slot times this index. For example, ULThroughput 12 with
				// currentIndexUL 4 and index 3 gives 9.
				Double result = m_thput.ULThroughput / m_currentIndexUL * m_index;
				// Values of 1 or more keep one decimal and smaller values keep two, so 0.456
				// becomes 0.46 instead of collapsing to 0.5.
				Double roundedResult = Math.Round(result, result >= 1 ? 1 : 2);

				// The negative check runs after rounding, so any negative rounded result maps to
				// -1.
				if (roundedResult < 0)
				{
					return -1;
				}
                return Math.Min(roundedResult, Math.Round(m_thput.CapacityLimit / 1000.0, 1));
			}
		}

		public override Double Download
		{
			get
			{
				// Same rescaling as Upload, but it uses the downlink current index.
				Double result = m_thput.DLThroughput / m_currentIndex * m_index;
				Double roundedResult = Math.Round(result, result >= 1 ? 1 : 2);

				if (roundedResult < 0)
				{
					return -1;
				}
                return Math.Min(roundedResult, Math.Round(m_thput.CapacityLimit / 1000.0, 1));
			}
		}
	}

    [DataContract]
    public class TrapSeverityColor : Model, ITrapSeverityColor, IEquatable<TrapSeverityColor>
    {
        /// <summary>
        /// Private fields carry the serialized names "Foreground" and "Severity", so renaming the
        /// fields does not change the contract.
        /// </summary>
        [DataMember(Name = "Foreground")]
        private Color m_foreColor;
        [DataMember(Name = "Severity")]
        private GlobalConsts.eTrapType m_severity;

        public TrapSeverityColor()
        {
            
        }

        public GlobalConsts.eTrapType Severity 
        {
            get
            {
                return m_severity;
            }
            set 
            {
                m_severity = value;
            }
        }

        public Color ForeColor
        {
            get
            {
                return m_foreColor;
            }
            set
            {
                m_foreColor = value;
                OnPropertyChanged(() => ForeColor);
            }
        }

        /// <summary>
        /// Equality compares only color and severity; Name is ignored even though Clone copies it.
        /// </summary>
        public bool Equals(TrapSeverityColor other)
        {
            if (ReferenceEquals(other, null))
            {
                return false;
            }

            if (ReferenceEquals(this, other))
            {
                return true;
            }

            return other.m_foreColor.Equals(m_foreColor) && Equals(other.m_severity, m_severity);
        }

        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }

            if (ReferenceEquals(this, obj))
            {
                return true;
            }

            // An exact type check, so an instance of a derived type never equals a
            // TrapSeverityColor.
            if (obj.GetType() != typeof(TrapSeverityColor))
            {
                return false;
            }

            return Equals((TrapSeverityColor)obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // The multiplier 397 mixes the color hash before the XOR. unchecked lets the
                // product wrap on overflow instead of throwing.
                return (m_foreColor.GetHashCode() * 397) ^ m_severity.GetHashCode();
            }
        }

        /// <summary>
        /// The static object.Equals handles null on either side before it calls the overridden
        /// Equals, so two nulls compare equal.
        /// </summary>
        public static bool operator ==(TrapSeverityColor left, TrapSeverityColor right)
        {
            return Equals(left, right);
        }

        public static bool operator !=(TrapSeverityColor left, TrapSeverityColor right)
        {
            return !Equals(left, right);
        }

        public TrapSeverityColor Clone()
        {
            return new TrapSeverityColor
            {
                Name = Name,
                Severity = Severity,
                ForeColor = ForeColor
            };
        }
    }

    /// <summary>
    /// The contract name is spelled "VlanManagement" while the class name is not, so the serialized
    /// name stays stable.
    /// </summary>
    [DataContract(Name = "VlanManagement", Namespace = "")]
    public class VlanManagment : Model, IVlanManagement
    {
        [DataMember]
        public int VlanId 
        {
            get; 
            set; 
        }

        [DataMember]
        public int VlanPriorityId
        {
            get; 
            set; 
        }

        public IVlanManagement Clone()
        {
            return new VlanManagment
                       {
                           VlanId = this.VlanId,
                           VlanPriorityId = this.VlanPriorityId
                       };
        }
    }

    public class MultipleAlertsManager : Model, IDisposable, IMultipleAlertsManager
    {
        /// <summary>Raised when listeners should read the alerts again (RequestAllMibsData).</summary>
        public event Action OnAlertUpdated;

        /// <summary>The manager keeps no device of its own: it tells its listeners to read the current alerts again.</summary>
        public void RequestAllMibsData()
        {
            if (OnAlertUpdated != null)
                OnAlertUpdated();
        }

        private bool m_disposed;
        readonly string CONFIG_SITE_APPLY_GENERAL = GlobalResource.multiGeneralMsg;
        readonly string CONFIG_SITE_APPLY_QUESTION = GlobalResource.genMsg_IF_CONTINUE;
        readonly string CONFIG_SITE_SECURITY_NODE = "- " + GlobalResource.frmCnfgMilRTTxt_tpSecurity + " -";
        /// <summary>
        /// Advanced node name
        /// </summary>
        readonly string CONFIG_SITE_ADVANCED_NODE = "- " + GlobalResource.frmOptionsTxt_TP2 + " -";   

        List<Alert> _alerts;
        /// <summary>
        /// Static and built by the first constructor call, so NodesTable returns null until an
        /// instance exists.
        /// </summary>
        static Dictionary<GlobalConsts.eNodeNames, string> _nodes;
        string _deviceType;

        public MultipleAlertsManager(string deviceType)
        {
            _alerts = new List<Alert>();
            _deviceType = deviceType;

            // Only the first construction fills the table; later device types reuse the same
            // localized names.
            if (_nodes == null)
            {
            _nodes = new Dictionary<GlobalConsts.eNodeNames, string>();
            _nodes.Add(GlobalConsts.eNodeNames.e_NONE, "");
            _nodes.Add(GlobalConsts.eNodeNames.e_RF, GlobalResource.frmPMDialogTxt_grpAir);
            _nodes.Add(GlobalConsts.eNodeNames.e_HSS, GlobalResource.frmCnfgMilRTMsg_HSSHeading);
            _nodes.Add(GlobalConsts.eNodeNames.e_Advanced_Ethernet, GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet);
            _nodes.Add(GlobalConsts.eNodeNames.e_MNG, GlobalResource.frmCnfgMilRTTxt_tpManagement);
            _nodes.Add(GlobalConsts.eNodeNames.e_Mobility, GlobalResource.MobilityPageName);
            _nodes.Add(GlobalConsts.eNodeNames.e_Wifi, GlobalResource.WifiPageTitle);
            _nodes.Add(GlobalConsts.eNodeNames.e_SyncService, GlobalResource.SyncServicePageTitle);
            }
        }

        ~MultipleAlertsManager()
        {
            Dispose();
        }

        /// <summary>
        /// Silently ignores an alert whose id is already present or whose node has no table entry.
        /// The alert stores the localized node name and the severity as an int. Exceptions are
        /// logged, not rethrown.
        /// </summary>
        public void AddAlert(GlobalConsts.eAlertIds alertId, GlobalConsts.eNodeNames nodeName, GlobalConsts.eSeverities severity, string alertMessage = "")
        {
            try
            {
                if (_alerts == null || (_alerts.Any(a => a.AlertId == alertId) || !_nodes.ContainsKey(nodeName)))
                {
                    return;
                }
                var alert = new Alert(alertId, _nodes[nodeName], (int)severity, alertMessage);
                _alerts.Add(alert);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message); 
            }
        }

        public void AddAlerts(List<IAlert> alerts)
        {
            try
            {
                if (_alerts != null && alerts != null && alerts.Count > 0)
                {
                    // Each item is cast to Alert and added in order, with no duplicate-id check.
                    // If an item is not an Alert, the cast throws, the exception is logged, and
                    // the items before it stay added.
                    alerts.ForEach(a => _alerts.Add((Alert)a));
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message); 
            }
        }

        public void RemoveAlert(GlobalConsts.eAlertIds alertId)
        {
            try
            {
                if(_alerts.Any(a => a.AlertId == alertId))
                {
                    // Removes only the first alert with this id.
                    Alert alert = _alerts.First(a => a.AlertId == alertId);
                    _alerts.Remove(alert);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message); 
            }
        }

        public void ClearAlerts()
        {
            try
            {
                if (_alerts != null)
                {
                    _alerts.Clear(); 
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message); 
            }
        }

        /// <summary>
        /// Consumes the alert it picks: the top alert is removed from the list, so a second call
        /// returns a different message. With no alerts, mainMessage is "" and alerts is null.
        /// </summary>
        public void GetAlerts(out string mainMessage, out List<IAlert> alerts)
        {
            mainMessage = "";
            alerts = null;

            try
            {
                if (_alerts == null || _alerts.Count == 0)
                {
                    return;
                }

                // Ascending sort, so the lowest severity value becomes the main message. For
                // example, severities 2, 0, 1 sort to 0, 1, 2; the severity-0 text leads and 1 and
                // 2 remain. List.Sort is not stable, so alerts with equal severities have no fixed
                // order.
                _alerts.Sort((a, b) => a.Severity.CompareTo(b.Severity));
                mainMessage = _alerts[0].AlertStr;
                _alerts.RemoveAt(0);
                StringBuilder sb = new StringBuilder(string.Format(GlobalResource.multiGeneralMsg, _deviceType) + "\r\n" + mainMessage);

                // Adds the text of only the first security, alarm-port or MTU alert still in the
                // list, placed between the header and the closing question.
                if (_alerts.Any(a => (a.AlertId == GlobalConsts.eAlertIds.e_ALERT_SECURITY || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ALARM_PORT || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_FROM_JUMBO || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_TO_JUMBO)))
                {
                    sb.AppendLine().Append(_alerts.First(a => a.AlertId == GlobalConsts.eAlertIds.e_ALERT_SECURITY || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_FROM_JUMBO || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_TO_JUMBO || a.AlertId == GlobalConsts.eAlertIds.e_ALERT_CHANGE_ALARM_PORT).AlertStr);
                }

                sb.AppendLine().Append(GlobalResource.genMsg_IF_CONTINUE);

                mainMessage = sb.ToString();
                // Security and MTU alerts are left out of the returned list because their text is
                // already in the message; alarm-port alerts stay in the list.
                alerts = _alerts.Where(a => a.AlertId != GlobalConsts.eAlertIds.e_ALERT_SECURITY && a.AlertId != GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_FROM_JUMBO && a.AlertId != GlobalConsts.eAlertIds.e_ALERT_CHANGE_ETH_MTU_TO_JUMBO).Cast<IAlert>().ToList(); 
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message); 
            }
        }

        public static Dictionary<GlobalConsts.eNodeNames, string> NodesTable
        {
            get
            {
                return _nodes;
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// The m_disposed flag makes repeated calls no-ops. The list is cleared, not set to null,
        /// so AddAlert still works afterwards.
        /// </summary>
        public void Dispose(bool disposing)
        {
            if (!m_disposed)
            {
                if (disposing)
                {
                    if (_alerts != null)
                    {
                        _alerts.Clear();
                    }
                }
                m_disposed = true;
            }
        }
    }
}
