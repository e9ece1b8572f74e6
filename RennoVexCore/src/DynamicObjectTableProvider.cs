/*
 * Lets TypeDescriptor-based binding see a dictionary's keys as properties. The provider wraps the
 * type's default descriptor in a TableDescriptor, which lists the type's own properties followed
 * by one KeyDescriptor per dictionary key. Each KeyDescriptor reads and writes its entry by name.
 * The keys are read again on every GetProperties call, so keys added later show up on the next
 * query.
 */
namespace RennoVex.Core
{
	using System;
	using System.Collections;
	using System.ComponentModel;

	/// <summary>
	/// Shows the keys of a dictionary as properties, so that property-based binding reaches its
	/// entries by key (DynamicObjectTable, Application.Properties).
	/// </summary>
	public class DynamicObjectTableProvider : TypeDescriptionProvider
	{
		private readonly IDictionary m_dic;

		/// <summary>
		/// With a null parent the provider of object is used, so base.GetTypeDescriptor still has a
		/// descriptor to delegate to.
		/// </summary>
		public DynamicObjectTableProvider(IDictionary dic, TypeDescriptionProvider parent)
			: base(parent ?? TypeDescriptor.GetProvider(typeof(object)))
		{
			m_dic = dic;
		}

		public override ICustomTypeDescriptor GetTypeDescriptor(Type objectType, object instance)
		{
			return new TableDescriptor(base.GetTypeDescriptor(objectType, instance), m_dic);
		}

		private class TableDescriptor : CustomTypeDescriptor
		{
			private readonly IDictionary m_dic;

			public TableDescriptor(ICustomTypeDescriptor parent, IDictionary dic) : base(parent)
			{
				m_dic = dic;
			}

			public override PropertyDescriptorCollection GetProperties()
			{
				return GetProperties(null);
			}

			public override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
			{
				var props = new PropertyDescriptorCollection(null);
				foreach (PropertyDescriptor p in base.GetProperties(attributes)) props.Add(p);
				// Each key becomes a property named by its string form, so key 5 gives property
				// "5", and its descriptor indexes the dictionary by that name.
				foreach (object key in m_dic.Keys) props.Add(new KeyDescriptor(m_dic, Convert.ToString(key)));
				return props;
			}
		}

		private class KeyDescriptor : PropertyDescriptor
		{
			private readonly IDictionary m_dic;

			public KeyDescriptor(IDictionary dic, string key) : base(key, null)
			{
				m_dic = dic;
			}

			public override Type ComponentType { get { return m_dic.GetType(); } }
			public override bool IsReadOnly { get { return m_dic.IsReadOnly; } }
			public override Type PropertyType
			{
				// The reported type follows the current value, so it can change as the entry is
				// rewritten; a null entry reports object.
				get { object v = m_dic[Name]; return v == null ? typeof(object) : v.GetType(); }
			}
			public override bool CanResetValue(object component) { return false; }
			public override object GetValue(object component) { return m_dic[Name]; }
			public override void ResetValue(object component) { }
			/// <summary>
			/// The dictionary is written before listeners are notified, so handlers read the new
			/// value; component is ignored because the dictionary was fixed at construction.
			/// </summary>
			public override void SetValue(object component, object value) { m_dic[Name] = value; OnValueChanged(component, EventArgs.Empty); }
			public override bool ShouldSerializeValue(object component) { return false; }
		}
	}
}
