/*
 * Keeps named values in a string-keyed dictionary. The constructor registers a type description
 * provider for the instance. Writes through the string indexer raise PropertyChanged with the key
 * as the property name. The IDictionary members forward to the inner dictionary, and Add, Remove
 * and Clear raise no notification.
 */
namespace RennoVex.Core
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Dynamic;
	using System.Linq.Expressions;

	/// <summary>
	/// 具有雙重存取方式的容器
	/// 1.以指定键的方式讀取(類似於Dictionary)
	/// 2.以直接屬性的方式訪問(類似於DynamicObject)
	/// </summary>
	public class DynamicObjectTable : INotifyPropertyChanged, IDictionary
	{
		private readonly IDictionary m_dic = new Dictionary<String, Object>();
		private readonly bool m_Dyncreate;

		/// <summary>
		/// 默認的構造函數
		/// </summary>
		public DynamicObjectTable()
		{
			// The provider is attached only to this instance, so TypeDescriptor queries for other
			// objects are unaffected.
			TypeDescriptor.AddProvider(new DynamicObjectTableProvider(this, null), this);
		}

		/// <summary>
		/// 指定鍵來作用
		/// </summary>
		public Object this[String key]
		{
			get
			{
				// Reading a missing key stores it with a null value, so Count grows and a later
				// Add of that key throws.
				if (!m_dic.Contains(key))
				{
					m_dic.Add(key, null);
					return null;
				}
				return m_dic[key];
			}
			set
			{
				m_dic[key] = value;
				if (PropertyChanged != null) PropertyChanged(this, new PropertyChangedEventArgs(key));
			}
		}

		#region IDictionary實現區
		Object IDictionary.this[Object key]
		{
			// Object keys become strings, so key 5 and key "5" reach the same entry.
			get { return this[Convert.ToString(key)]; }
			set { this[Convert.ToString(key)] = value; }
		}

		ICollection IDictionary.Keys { get { return m_dic.Keys; } }

		public ICollection Values { get { return m_dic.Values; } }

		public bool IsReadOnly { get { return m_dic.IsReadOnly; } }

		public bool IsFixedSize { get { return m_dic.IsFixedSize; } }

		public event PropertyChangedEventHandler PropertyChanged;

		public bool Contains(Object key)
		{
			return m_dic.Contains(key);
		}

		public void Add(Object key, Object value)
		{
			// This skips PropertyChanged, and a non-string key throws because the inner dictionary
			// is keyed by String.
			m_dic.Add(key, value);
		}

		public void Clear()
		{
			m_dic.Clear();
		}

		public IDictionaryEnumerator GetEnumerator()
		{
			return m_dic.GetEnumerator();
		}

		public void Remove(Object key)
		{
			m_dic.Remove(key);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}

		public void CopyTo(Array array, int index)
		{
			m_dic.CopyTo(array, index);
		}

		public int Count { get { return m_dic.Count; } }

		public Object SyncRoot { get { return m_dic.SyncRoot; } }

		public bool IsSynchronized { get { return m_dic.IsSynchronized; } }
		#endregion
	}
}
