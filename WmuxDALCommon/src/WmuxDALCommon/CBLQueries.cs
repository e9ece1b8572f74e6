/*
 * Defines an SNMP management query identified by a string Key, and a queue that holds at most one
 * pending item per Key. BLQueryMP builds its Key from the query stage, adds the session id for the
 * Extended2 community, and rebuilds the Key whenever IPAddress is set; equality compares Keys.
 * BLQueue pairs its base queue with a dictionary of pending keys under a lock, so enqueuing a
 * duplicate does nothing until the earlier item is dequeued.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;

using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;


namespace WmuxDALCommon
{
	public class BLQueryMP : IBLQueryMP
	{
        private string _ipAddress;

		/// <summary>
		/// Defaults are SNMP v2, direct upgrade and AES privacy. For example, stage S with
		/// Extended2 and session "7" gets Key "S7", while other communities give just "S".
		/// </summary>
		public BLQueryMP(GlobalConsts.eQueryStages queryType, GlobalConsts.eCommunityType community, List<string> variables, string sesId, GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.eNORMAL_TYPE)
		{
			SesId = sesId;
			Community = community;
			Variables = variables;
			QueryType = queryType;

			Key = queryType.ToString();
			if (community == GlobalConsts.eCommunityType.Extended2)
			{
				Key += sesId;
			}

			BLype = type;
			SnmpMode = GlobalConsts.SnmpMode.SnmpMode_V2;
            IndirectSoftwareUpgrade = false;
            PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.AES;
		}

		public string SesId { get; private set; }
		public GlobalConsts.eCommunityType Community { get; private set; }
		public List<string> Variables { get; private set; }
		public GlobalConsts.eQueryStages QueryType { get; private set; }
		public string Key { get; private set; }
		public GlobalConsts.eBusinessLogicTypes BLype { get; private set; }

        public string CommunityString { get; set; }
        public string SnmpUserName { get; set; }
        public string SnmpPassword { get; set; }

        public string IPAddress
        {
            get { return _ipAddress; }
            set
            {
                _ipAddress = value;
                // Setting the address replaces the Key with stage + address + "_" + session id,
                // dropping the constructor's community rule. Set IPAddress before the query is
                // queued or compared.
                this.Key = this.QueryType.ToString() + value + "_" + this.SesId;
            }
        }

		public bool IsLowTput
		{
			get;
			set;
		}

		public GlobalConsts.SnmpMode SnmpMode
		{
			get;
			set;
		}

        public bool IndirectSoftwareUpgrade
        {
            get;
            set;
        }

        public GlobalConsts.AuthenticationMode AuthMode
        {
            get;
            set;
        }

        public GlobalConsts.SnmpV3PrivacyMode PrivacyMode
        {
            get;
            set;
        }


		public bool Equals(IBLQueryMP other)
		{
			return Key.Equals(other.Key);
		}

		/// <summary>
		/// A null argument goes to base.Equals(null), which is false. Any object that is not a
		/// BLQueryMP throws InvalidCastException instead of returning false.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null)
			{
				return base.Equals(obj);
			}

			if (!(obj is BLQueryMP))
			{
				throw new InvalidCastException("The 'obj' argument is not a CBLQueryMP object.");
			}

			return Equals(obj as BLQueryMP);
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}

	public class BLQueue<T> : Queue<T> where T : CBLQueryObj
	{
		private Dictionary<string, T> m_queriesList;
		private readonly object m_lockObj = new object();
		/// <summary>
		/// 3 * 5 + 2 = 17 initial slots for both the queue and its key index.
		/// </summary>
		private const int DEFAULT_CAPACITY = 3 * 5 + 2;

		public BLQueue(int capacity)
			: base(capacity)
		{
			m_queriesList = new Dictionary<string, T>(capacity);
		}

		public BLQueue() : this(DEFAULT_CAPACITY) { }

		/// <summary>
		/// Returns null instead of throwing when empty, and frees the item's Key so an equal query
		/// can be queued again. These members hide Queue&lt;T&gt;'s with new, so calls made through
		/// a Queue&lt;T&gt; reference skip the lock and the key index.
		/// </summary>
		public new T Dequeue()
		{
			T returnValue = default(T);
			lock (m_lockObj)
			{
				if (this.Count > 0)
				{
					returnValue = base.Dequeue();
					if (returnValue != null)
					{
						this.m_queriesList.Remove(returnValue.Key);
					}
				}
			}

			return returnValue;
		}

		/// <summary>
		/// Null items, and items whose Key is already pending, are dropped silently.
		/// </summary>
		public new void Enqueue(T p_query)
		{
			lock (m_lockObj)
			{
				if (p_query != null && !m_queriesList.ContainsKey(p_query.Key))
				{
					base.Enqueue(p_query);
					m_queriesList.Add(p_query.Key, p_query);
				}
			}
        }

        /// <summary>
        /// Empties the key index together with the queue, so later Enqueue calls are not rejected
        /// by stale keys.
        /// </summary>
        public new void Clear()
        {
            this.m_queriesList.Clear();
            base.Clear();
        }
	}
}
